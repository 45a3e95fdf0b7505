''' <summary>
''' A dialog for choosing a new document's canvas size and background from named presets, then
''' reporting the choice through read-only properties. The constructor fills the preset list and the
''' background choices and selects the first of each. Each selection change runs TemplateChanged,
''' which copies the preset's size into the width and height inputs. The properties read those
''' controls live, so edits the user makes after picking a preset are what callers receive.
''' </summary>
Public Class DocumentTemplateForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' An immutable preset record.
    ''' </summary>
    Private NotInheritable Class TemplatePreset
        Public ReadOnly Property Name As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property Height As Integer

        Public Sub New(name As String, description As String, width As Integer, height As Integer)
            Me.Name = name
            Me.Description = description
            Me.Width = width
            Me.Height = height
        End Sub

        ''' <summary>
        ''' The ListBox shows items through ToString, so this is the text users see.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' The list order is the display order, and the first entry is the default selection.
    ''' </summary>
    Private ReadOnly _presets As New List(Of TemplatePreset) From {
        New TemplatePreset("Full HD", "Video, desktop and presentation artwork", 1920, 1080),
        New TemplatePreset("Ultra HD 4K", "High-resolution video and display artwork", 3840, 2160),
        New TemplatePreset("Square Social", "Square social post", 1080, 1080),
        New TemplatePreset("Portrait Social", "Portrait social post", 1080, 1350),
        New TemplatePreset("Story / Reel", "Vertical story and short-form video artwork", 1080, 1920),
        New TemplatePreset("Web Hero", "Wide website hero artwork", 1920, 900),
        New TemplatePreset("Desktop Wallpaper", "16:9 desktop wallpaper", 2560, 1440),
        New TemplatePreset("Print Letter 300 DPI", "US Letter raster canvas at 300 DPI", 2550, 3300),
        New TemplatePreset("Print A4 300 DPI", "A4 raster canvas at 300 DPI", 2480, 3508),
        New TemplatePreset("Album Cover", "Square cover artwork", 3000, 3000)
    }

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' AddRange takes an Object array, hence the cast.
        Me.lstTemplates.Items.AddRange(Me._presets.Cast(Of Object)().ToArray())
        Me.cboBackground.Items.AddRange(New Object() {"Transparent", "White", "Black"})
        ' Index 0 is "Transparent", which BackgroundColor returns through Case Else.
        Me.cboBackground.SelectedIndex = 0
        ' Setting SelectedIndex raises SelectedIndexChanged, so TemplateChanged runs here and
        ' seeds the size inputs.
        If Me.lstTemplates.Items.Count > 0 Then Me.lstTemplates.SelectedIndex = 0
    End Sub

    Public ReadOnly Property DocumentWidth As Integer
        Get
            ' CInt on a Decimal rounds half to even.
            Return CInt(Me.nudWidth.Value)
        End Get
    End Property

    Public ReadOnly Property DocumentHeight As Integer
        Get
            Return CInt(Me.nudHeight.Value)
        End Get
    End Property

    Public ReadOnly Property TemplateName As String
        Get
            Dim preset = TryCast(Me.lstTemplates.SelectedItem, TemplatePreset)
            Return If(preset Is Nothing, "Untitled", preset.Name)
        End Get
    End Property

    Public ReadOnly Property BackgroundColor As Color
        Get
            ' The case numbers follow the order of the items added in the constructor, so
            ' reordering those items changes this mapping.
            Select Case Me.cboBackground.SelectedIndex
                Case 1 : Return Color.White
                Case 2 : Return Color.Black
                Case Else : Return Color.Transparent
            End Select
        End Get
    End Property

    Private Sub TemplateChanged(sender As Object, e As EventArgs) Handles lstTemplates.SelectedIndexChanged
        Dim preset = TryCast(Me.lstTemplates.SelectedItem, TemplatePreset)
        If preset Is Nothing Then Return

        ' Setting Value outside Minimum..Maximum throws, so the value is clamped first; with a
        ' Maximum of 2000, a width of 3840 becomes 2000.
        Me.nudWidth.Value = Math.Clamp(CDec(preset.Width), Me.nudWidth.Minimum, Me.nudWidth.Maximum)
        Me.nudHeight.Value = Math.Clamp(CDec(preset.Height), Me.nudHeight.Minimum, Me.nudHeight.Maximum)
        Me.lblTemplateTitle.Text = preset.Name
        Me.lblDescription.Text = preset.Description
        ' This label shows the preset's own size, which can differ from the clamped input values.
        Me.lblDimensions.Text = $"{preset.Width.ToString(Globalization.CultureInfo.InvariantCulture)} × {preset.Height.ToString(Globalization.CultureInfo.InvariantCulture)} px"
    End Sub

End Class

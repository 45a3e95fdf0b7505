' Collects settings for a light overlay (a light style, two colors, intensity, radius and center
' as whole percentages, and a layer name), which callers read back through read-only properties.
' The constructor seeds the controls, then wires the style box, the four numeric boxes and both
' color swatches to UpdatePreview. UpdatePreview asks CreativeOverlayService.CreateLight for a
' 640x340 bitmap and swaps it into the preview box. The colors are kept in fields because swatch
' clicks replace them, while the other values are read live from the controls.
Public Partial Class LightStudioForm
    Inherits SolveFen.CommercialFormBase

    Private _primaryColor As Color
    Private _secondaryColor As Color

    ''' <summary>
    ''' Adds a caption label in column 0 and the given control, stretched to fill its cell, in
    ''' column 1 of the same row.
    ''' </summary>
    Private Shared Sub AddSettingRow(layout As TableLayoutPanel, rowIndex As Integer, caption As String, target As Control)
        layout.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left, .ForeColor = System.Drawing.Color.FromArgb(194, 207, 232), .Margin = New Padding(0, 8, 8, 5)}, 0, rowIndex)
        target.Dock = DockStyle.Fill
        target.Margin = New Padding(0, 4, 0, 4)
        layout.Controls.Add(target, 1, rowIndex)
    End Sub

    Public Sub New(primaryColor As Color, secondaryColor As Color)
        _primaryColor = primaryColor
        _secondaryColor = secondaryColor

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' LightNames must have at least one entry, because setting SelectedIndex to 0 on an empty
        ' list throws.
        cboLight.Items.AddRange(CreativeOverlayService.LightNames.Cast(Of Object)().ToArray())
        cboLight.SelectedIndex = 0
        nudIntensity.Value = 72D
        nudRadius.Value = 42D
        nudCenterX.Value = 50D
        nudCenterY.Value = 50D
        txtLayerName.Text = "Creative Light"

        pnlPrimary.BackColor = _primaryColor
        pnlSecondary.BackColor = _secondaryColor

        ' Handlers are attached only after the defaults are set, so seeding the values triggers no
        ' previews, and the single call below draws the first one.
        AddHandler cboLight.SelectedIndexChanged, AddressOf PreviewChanged
        AddHandler nudIntensity.ValueChanged, AddressOf PreviewChanged
        AddHandler nudRadius.ValueChanged, AddressOf PreviewChanged
        AddHandler nudCenterX.ValueChanged, AddressOf PreviewChanged
        AddHandler nudCenterY.ValueChanged, AddressOf PreviewChanged
        AddHandler pnlPrimary.Click, AddressOf Primary_Click
        AddHandler pnlSecondary.Click, AddressOf Secondary_Click
        UpdatePreview()
    End Sub

    Public ReadOnly Property LightName As String
        Get
            ' Falls back to a fixed style name when nothing is selected.
            Return If(cboLight.SelectedItem IsNot Nothing, cboLight.SelectedItem.ToString(), "Softbox Glow")
        End Get
    End Property

    Public ReadOnly Property LightPrimaryColor As Color
        Get
            Return _primaryColor
        End Get
    End Property

    Public ReadOnly Property LightSecondaryColor As Color
        Get
            Return _secondaryColor
        End Get
    End Property

    Public ReadOnly Property IntensityPercent As Integer
        Get
            ' Decimal.ToInt32 truncates toward zero, so 72.9 becomes 72.
            Return Decimal.ToInt32(nudIntensity.Value)
        End Get
    End Property

    Public ReadOnly Property RadiusPercent As Integer
        Get
            Return Decimal.ToInt32(nudRadius.Value)
        End Get
    End Property

    Public ReadOnly Property CenterPercent As Point
        Get
            Return New Point(Decimal.ToInt32(nudCenterX.Value), Decimal.ToInt32(nudCenterY.Value))
        End Get
    End Property

    Public ReadOnly Property LayerName As String
        Get
            Dim value = txtLayerName.Text.Trim()
            ' A blank or whitespace-only name falls back to the default layer name.
            Return If(value.Length = 0, "Creative Light", value)
        End Get
    End Property

    Private Sub PreviewChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub Primary_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog With {.Color = _primaryColor, .FullOpen = True}
            ' Cancelling keeps the old color and skips the redraw.
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            _primaryColor = dialog.Color
            pnlPrimary.BackColor = _primaryColor
            UpdatePreview()
        End Using
    End Sub

    Private Sub Secondary_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog With {.Color = _secondaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            _secondaryColor = dialog.Color
            pnlSecondary.BackColor = _secondaryColor
            UpdatePreview()
        End Using
    End Sub

    Private Sub UpdatePreview()
        ' Skips rendering when the preview control is absent or no style is selected.
        If picPreview Is Nothing OrElse cboLight.SelectedIndex < 0 Then Return
        ' The old image is kept so it can be disposed after the picture box stops using it.
        ' Because this happens in Finally, it is released even when CreateLight throws and the
        ' preview is left blank.
        Dim oldImage As Image = picPreview.Image
        Try
            picPreview.Image = CreativeOverlayService.CreateLight(New Size(640, 340), LightName, _primaryColor, _secondaryColor, IntensityPercent, RadiusPercent, CenterPercent)
        Catch
            picPreview.Image = Nothing
        Finally
            If oldImage IsNot Nothing Then oldImage.Dispose()
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Releases the last preview, since UpdatePreview disposes only the images it replaces.
        If picPreview IsNot Nothing AndAlso picPreview.Image IsNot Nothing Then
            picPreview.Image.Dispose()
            picPreview.Image = Nothing
        End If
        MyBase.OnFormClosed(e)
    End Sub

End Class

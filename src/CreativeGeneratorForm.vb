' A dialog that collects the settings for a generated pattern layer and shows a live preview of
' them: pattern name, layer name, two colors, scale, opacity and seed. The constructor fills in
' defaults first and only then wires the change handlers, so it renders the first preview itself.
' After that, each setting change, color pick, shuffle or swap ends in UpdatePreview, which
' renders through CreativeGeneratorService.CreatePattern. The form owns each preview bitmap and
' disposes it when it is replaced and when the form closes. Public read-only properties expose the
' chosen values.
Partial Public Class CreativeGeneratorForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Used only for the "Target canvas" label; the preview is never rendered at this size.
    ''' </summary>
    Private ReadOnly _canvasSize As Size
    ''' <summary>
    ''' The colors live in these fields, and the panels only mirror them, so the color dialogs and
    ''' Swap must update both the field and the panel.
    ''' </summary>
    Private _primaryColor As Color
    Private _secondaryColor As Color

    Private Shared Function CreateSectionLabel(textValue As String) As Label
        Return New Label() With {
            .Text = textValue,
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 12.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(240, 214, 120),
            .Margin = New Padding(4, 4, 4, 14)
        }
    End Function

    ''' <summary>
    ''' Puts the caption in column 0 and the control in column 1 of the same row.
    ''' </summary>
    Private Shared Sub AddLabeledControl(layoutPanel As TableLayoutPanel, caption As String, target As Control, rowIndex As Integer)
        layoutPanel.Controls.Add(New Label() With {
            .Text = caption,
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .Margin = New Padding(4, 10, 4, 4)
        }, 0, rowIndex)

        target.Margin = New Padding(4, 6, 4, 4)
        layoutPanel.Controls.Add(target, 1, rowIndex)
    End Sub

    Private Shared Sub ConfigureColorPanel(panel As Panel)
        panel.Height = 30
        panel.Dock = DockStyle.Fill
        panel.BorderStyle = BorderStyle.FixedSingle
        panel.Cursor = Cursors.Hand
        panel.Margin = New Padding(4, 6, 4, 4)
    End Sub

    Public Sub New(canvasSize As Size, primaryColor As Color, secondaryColor As Color)
        _canvasSize = canvasSize
        _primaryColor = primaryColor
        _secondaryColor = secondaryColor

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' Handlers are not wired yet, so setting the defaults below does not trigger any preview
        ' renders.
        cboPattern.Items.AddRange(CreativeGeneratorService.PatternNames.Cast(Of Object)().ToArray())
        cboPattern.SelectedIndex = 0
        txtLayerName.Text = "Creative Generator"
        ' The value is clamped so that a designer range that excludes 32 cannot make the
        ' assignment throw.
        nudScale.Value = Math.Clamp(32D, nudScale.Minimum, nudScale.Maximum)
        nudOpacity.Value = 85D
        ' Mod keeps the tick count within ±999999, and Abs then gives 0–999999; for example, a
        ' tick count of -2000000123 gives -123, which becomes 123.
        nudSeed.Value = CDec(Math.Abs(Environment.TickCount Mod 1000000))
        pnlPrimary.BackColor = _primaryColor
        pnlSecondary.BackColor = _secondaryColor

        WirePreviewEvents()
        UpdatePreview()
    End Sub

    Public ReadOnly Property SelectedPattern As String
        Get
            ' Falls back to "Starfield" when nothing is selected or the selected item is not a
            ' String.
            Return If(TryCast(cboPattern.SelectedItem, String), "Starfield")
        End Get
    End Property

    Public ReadOnly Property LayerName As String
        Get
            Dim name = txtLayerName.Text.Trim()
            ' A blank or whitespace-only entry falls back to the default layer name.
            Return If(String.IsNullOrWhiteSpace(name), "Creative Generator", name)
        End Get
    End Property

    Public ReadOnly Property PrimaryPatternColor As Color
        Get
            Return _primaryColor
        End Get
    End Property

    Public ReadOnly Property SecondaryPatternColor As Color
        Get
            Return _secondaryColor
        End Get
    End Property

    Public ReadOnly Property PatternScale As Integer
        Get
            ' Decimal.ToInt32 truncates any fractional part toward zero.
            Return Decimal.ToInt32(nudScale.Value)
        End Get
    End Property

    Public ReadOnly Property PatternOpacity As Integer
        Get
            Return Decimal.ToInt32(nudOpacity.Value)
        End Get
    End Property

    Public ReadOnly Property PatternSeed As Integer
        Get
            Return Decimal.ToInt32(nudSeed.Value)
        End Get
    End Property

    Private Sub WirePreviewEvents()
        AddHandler cboPattern.SelectedIndexChanged, AddressOf PreviewSettingChanged
        AddHandler nudScale.ValueChanged, AddressOf PreviewSettingChanged
        AddHandler nudOpacity.ValueChanged, AddressOf PreviewSettingChanged
        AddHandler nudSeed.ValueChanged, AddressOf PreviewSettingChanged
        AddHandler pnlPrimary.Click, AddressOf PrimaryColor_Click
        AddHandler pnlSecondary.Click, AddressOf SecondaryColor_Click
        AddHandler btnShuffle.Click, AddressOf Shuffle_Click
        AddHandler btnSwap.Click, AddressOf Swap_Click
    End Sub

    Private Sub PreviewSettingChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub PrimaryColor_Click(sender As Object, e As EventArgs)
        Using dialog = New ColorDialog() With {.Color = _primaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                _primaryColor = dialog.Color
                pnlPrimary.BackColor = _primaryColor
                UpdatePreview()
            End If
        End Using
    End Sub

    Private Sub SecondaryColor_Click(sender As Object, e As EventArgs)
        Using dialog = New ColorDialog() With {.Color = _secondaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                _secondaryColor = dialog.Color
                pnlSecondary.BackColor = _secondaryColor
                UpdatePreview()
            End If
        End Using
    End Sub

    Private Sub Shuffle_Click(sender As Object, e As EventArgs)
        ' Setting the seed raises ValueChanged, which re-renders the preview, so no explicit
        ' UpdatePreview call is needed; if the new seed equals the old one, no event fires. The
        ' millisecond value times 7919 is XORed into the tick count, then reduced to 0–999999 as
        ' in the constructor.
        nudSeed.Value = CDec(Math.Abs((Environment.TickCount Xor (DateTime.UtcNow.Millisecond * 7919)) Mod 1000000))
    End Sub

    Private Sub Swap_Click(sender As Object, e As EventArgs)
        ' Swaps the two colors through a temporary, then refreshes both panels and the preview.
        Dim oldPrimary = _primaryColor
        _primaryColor = _secondaryColor
        _secondaryColor = oldPrimary
        pnlPrimary.BackColor = _primaryColor
        pnlSecondary.BackColor = _secondaryColor
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        ' Skips rendering when the preview box is missing or no pattern is selected.
        If picPreview Is Nothing OrElse cboPattern.SelectedIndex < 0 Then Return

        ' The preview is clamped to 320–720 by 180–420 pixels; for example, a client width of 1000
        ' gives 720 and a width of 200 gives 320.
        Dim previewWidth As Integer = Math.Max(320, Math.Min(720, picPreview.ClientSize.Width))
        Dim previewHeight As Integer = Math.Max(180, Math.Min(420, picPreview.ClientSize.Height))
        ' The old bitmap is kept so that Finally can dispose it after the new one is assigned,
        ' whether rendering succeeded or not; if rendering fails, the preview is left blank.
        Dim oldImage = picPreview.Image
        Try
            picPreview.Image = CreativeGeneratorService.CreatePattern(New Size(previewWidth, previewHeight), SelectedPattern, _primaryColor, _secondaryColor, PatternScale, PatternOpacity, PatternSeed)
        Catch
            picPreview.Image = Nothing
        Finally
            oldImage?.Dispose()
        End Try

        ' Invariant culture keeps the dimensions free of culture-specific digit grouping.
        lblCanvas.Text = "Target canvas: " & _canvasSize.Width.ToString(Globalization.CultureInfo.InvariantCulture) & " × " & _canvasSize.Height.ToString(Globalization.CultureInfo.InvariantCulture) & " px"
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Disposes the last preview bitmap, since UpdatePreview only disposes images that it
        ' replaces.
        If picPreview IsNot Nothing AndAlso picPreview.Image IsNot Nothing Then
            picPreview.Image.Dispose()
            picPreview.Image = Nothing
        End If
        MyBase.OnFormClosed(e)
    End Sub
End Class

' Dialog for choosing a gradient map's shadow and highlight colors plus midpoint and intensity
' percentages; the caller reads them back through the read-only properties. The two colors live in
' private fields that every assignment path keeps opaque through NormalizeGradientColor, while
' Midpoint and Intensity are read live from the up-down controls. Picking, swapping and numeric
' edits all end in UpdateSummary, which rebuilds the label from those fields and controls. The
' constructor normalizes colors before InitializeComponent, then sets defaults, wires handlers,
' and paints the previews and summary.
Imports System.Globalization

''' <summary>
''' Image creative dialog that exposes gradient-map controls.
''' </summary>
Partial Public Class GradientMapForm
    Inherits CommercialFormBase

    Private _shadowColor As Color
    Private _highlightColor As Color

    Public Sub New(shadowColor As Color, highlightColor As Color)
        ' Empty arguments fall back to black and white, and any alpha is replaced by 255 so
        ' previews and hex text show solid colors.
        _shadowColor = NormalizeGradientColor(shadowColor, Color.Black)
        _highlightColor = NormalizeGradientColor(highlightColor, Color.White)

        InitializeComponent()

        FuturisticThemeService.ApplyStudioForm(Me)
        ' Defaults are assigned before the ValueChanged handlers are attached, so they raise no
        ' summary update; the constructor builds the summary explicitly at the end.
        nudMidpoint.Value = 50D
        nudIntensity.Value = 100D

        ' Each preview panel and its pick button share one handler, so either opens the same
        ' picker.
        AddHandler pnlShadow.Click, AddressOf ShadowColor_Click
        AddHandler pnlHighlight.Click, AddressOf HighlightColor_Click
        AddHandler btnShadowPick.Click, AddressOf ShadowColor_Click
        AddHandler btnHighlightPick.Click, AddressOf HighlightColor_Click
        AddHandler btnSwap.Click, AddressOf Swap_Click
        AddHandler nudMidpoint.ValueChanged, AddressOf GradientSettingChanged
        AddHandler nudIntensity.ValueChanged, AddressOf GradientSettingChanged

        RefreshColorPreviews()
        UpdateSummary()
    End Sub

    Public ReadOnly Property ShadowColor As Color
        Get
            Return _shadowColor
        End Get
    End Property

    Public ReadOnly Property HighlightColor As Color
        Get
            Return _highlightColor
        End Get
    End Property

    ''' <summary>
    ''' Decimal.ToInt32 truncates toward zero, so a value of 50.7 would report 50.
    ''' </summary>
    Public ReadOnly Property Midpoint As Integer
        Get
            Return Decimal.ToInt32(nudMidpoint.Value)
        End Get
    End Property

    Public ReadOnly Property Intensity As Integer
        Get
            Return Decimal.ToInt32(nudIntensity.Value)
        End Get
    End Property

    ''' <summary>
    ''' TabStop and the PushButton accessible role let a panel act as a keyboard-reachable button.
    ''' </summary>
    Private Shared Sub ConfigureColorPanel(panel As Panel)
        panel.Height = 34
        panel.Dock = DockStyle.Fill
        panel.BorderStyle = BorderStyle.FixedSingle
        panel.Cursor = Cursors.Hand
        panel.Margin = New Padding(3, 6, 3, 3)
        panel.TabStop = True
        panel.AccessibleRole = AccessibleRole.PushButton
        panel.AccessibleDescription = "Click to choose a gradient map color"
    End Sub

    Private Sub ShadowColor_Click(sender As Object, e As EventArgs)
        PickGradientColor(_shadowColor, pnlShadow, Color.Black, "Choose Shadow Color")
    End Sub

    Private Sub HighlightColor_Click(sender As Object, e As EventArgs)
        PickGradientColor(_highlightColor, pnlHighlight, Color.White, "Choose Highlight Color")
    End Sub

    ''' <summary>
    ''' targetColor is ByRef so the chosen color is written straight into the caller's field
    ''' (_shadowColor or _highlightColor).
    ''' </summary>
    Private Sub PickGradientColor(ByRef targetColor As Color, previewPanel As Panel, fallbackColor As Color, dialogTitle As String)
        If previewPanel Is Nothing OrElse previewPanel.IsDisposed Then
            Return
        End If

        Try
            ' The dialog opens on the current opaque color, or on the fallback if the field is
            ' empty.
            Dim currentColor = NormalizeGradientColor(targetColor, fallbackColor)

            Using dlg As New ColorDialog
                dlg.Color = currentColor
                dlg.FullOpen = True
                dlg.AnyColor = True
                dlg.SolidColorOnly = False

                ' On cancel the field, preview and summary stay unchanged; Using still disposes
                ' the dialog.
                If dlg.ShowDialog(Me) <> DialogResult.OK Then
                    Return
                End If

                targetColor = NormalizeGradientColor(dlg.Color, fallbackColor)
            End Using

            previewPanel.BackColor = targetColor
            previewPanel.Invalidate()
            UpdateSummary()
        Catch ex As Exception
            ' Any failure is logged under the dialog title and shown to the user rather than
            ' propagated to the click event.
            AppLogger.LogException(dialogTitle & " failed", ex)
            MessageBox.Show(Me, "The color picker could not apply that color." & Environment.NewLine & Environment.NewLine & ex.Message, "Gradient Map Color", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Swap_Click(sender As Object, e As EventArgs)
        ' A temporary holds the shadow color during the swap; both previews and the summary are
        ' then redrawn to match.
        Dim cachedColor = _shadowColor
        _shadowColor = _highlightColor
        _highlightColor = cachedColor
        RefreshColorPreviews()
        UpdateSummary()
    End Sub

    Private Sub GradientSettingChanged(sender As Object, e As EventArgs)
        UpdateSummary()
    End Sub

    Private Sub RefreshColorPreviews()
        ' Re-normalizing here keeps both fields opaque and non-empty before they are painted.
        _shadowColor = NormalizeGradientColor(_shadowColor, Color.Black)
        _highlightColor = NormalizeGradientColor(_highlightColor, Color.White)

        If pnlShadow IsNot Nothing AndAlso Not pnlShadow.IsDisposed Then
            pnlShadow.BackColor = _shadowColor
            pnlShadow.Invalidate()
        End If

        If pnlHighlight IsNot Nothing AndAlso Not pnlHighlight.IsDisposed Then
            pnlHighlight.BackColor = _highlightColor
            pnlHighlight.Invalidate()
        End If
    End Sub

    Private Sub UpdateSummary()
        If lblSummary IsNot Nothing AndAlso Not lblSummary.IsDisposed Then
            ' With black, white and the defaults this yields "Shadows #000000 → Highlights #FFFFFF
            ' • Midpoint 50% • Intensity 100%"; InvariantCulture keeps digits culture-independent.
            lblSummary.Text = "Shadows " & ColorToHex(_shadowColor) & "  →  Highlights " & ColorToHex(_highlightColor) & "  •  Midpoint " & Midpoint.ToString(CultureInfo.InvariantCulture) & "%  •  Intensity " & Intensity.ToString(CultureInfo.InvariantCulture) & "%"
        End If
    End Sub

    Private Shared Function NormalizeGradientColor(value As Color, fallbackColor As Color) As Color
        ' Only Color.Empty counts as empty; a transparent color is kept with its RGB and made
        ' opaque, e.g. FromArgb(128, 10, 20, 30) becomes (255, 10, 20, 30).
        If value.IsEmpty Then
            Return Color.FromArgb(255, fallbackColor.R, fallbackColor.G, fallbackColor.B)
        End If

        Return Color.FromArgb(255, value.R, value.G, value.B)
    End Function

    Private Shared Function ColorToHex(value As Color) As String
        Dim normalizedColor = NormalizeGradientColor(value, Color.Black)
        ' X2 gives two uppercase hex digits per channel, so RGB (255, 128, 0) becomes "#FF8000".
        Return "#" & normalizedColor.R.ToString("X2", CultureInfo.InvariantCulture) &
               normalizedColor.G.ToString("X2", CultureInfo.InvariantCulture) &
               normalizedColor.B.ToString("X2", CultureInfo.InvariantCulture)
    End Function

End Class

' Lets the user choose a source color, a target color and a tolerance, which the caller reads back
' through read-only properties taken directly from the two swatch panels and the numeric control.
' Clicking a swatch opens a color dialog seeded with that swatch's color. Accepted picks and
' tolerance edits both refresh the summary label.
Imports System.Globalization

Public Partial Class ColorReplaceForm
    Inherits CommercialFormBase

    Public Sub New(initialSourceColor As System.Drawing.Color, initialTargetColor As System.Drawing.Color)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        pnlSourceColor.BackColor = initialSourceColor
        pnlTargetColor.BackColor = initialTargetColor
        ' If the control already holds 42, setting it raises no ValueChanged event, so the
        ' explicit UpdateSummary call after this line is what first fills the label.
        nudTolerance.Value = 42D
        UpdateSummary()
    End Sub

    Public ReadOnly Property SourceColor As System.Drawing.Color
        Get
            Return pnlSourceColor.BackColor
        End Get
    End Property

    Public ReadOnly Property TargetColor As System.Drawing.Color
        Get
            Return pnlTargetColor.BackColor
        End Get
    End Property

    Public ReadOnly Property Tolerance As Integer
        Get
            Return CInt(nudTolerance.Value)
        End Get
    End Property

    Private Sub SourceColor_Click(sender As Object, e As EventArgs) Handles pnlSourceColor.Click
        PickSwatch(pnlSourceColor)
    End Sub

    Private Sub TargetColor_Click(sender As Object, e As EventArgs) Handles pnlTargetColor.Click
        PickSwatch(pnlTargetColor)
    End Sub

    Private Sub ToleranceChanged(sender As Object, e As EventArgs) Handles nudTolerance.ValueChanged
        UpdateSummary()
    End Sub

    Private Sub PickSwatch(targetPanel As System.Windows.Forms.Panel)
        Using picker As New System.Windows.Forms.ColorDialog() With {.Color = targetPanel.BackColor, .FullOpen = True}
            ' On cancel, the Return still disposes the dialog and also skips the summary refresh,
            ' since no color changed.
            If picker.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
            targetPanel.BackColor = picker.Color
        End Using
        ' This runs after the dialog is disposed and only for an accepted pick.
        UpdateSummary()
    End Sub

    Private Sub UpdateSummary()
        ' ToArgb formatted as X8 always gives eight hex digits with alpha first, so opaque red
        ' shows as FFFF0000. The invariant culture keeps the text the same under any locale.
        lblSummary.Text = "Source #" & SourceColor.ToArgb().ToString("X8", CultureInfo.InvariantCulture) &
                          "  →  Target #" & TargetColor.ToArgb().ToString("X8", CultureInfo.InvariantCulture) &
                          "  •  Tolerance " & Tolerance.ToString(CultureInfo.InvariantCulture)
    End Sub

End Class

' Dialog that reports its two slider positions as read-only Brightness and Contrast values. The
' constructor applies the theme and fills both labels once, and any later slider move refreshes
' both labels together.
Imports System.Globalization

Public Class AdjustmentDialog

Public ReadOnly Property Brightness As Integer
    Get
        Return trkBrightness.Value
    End Get
End Property

Public ReadOnly Property Contrast As Integer
    Get
        Return trkContrast.Value
    End Get
End Property

Public Sub New()
    InitializeComponent()
    FuturisticThemeService.ApplyToForm(Me)
    UpdateLabels()
End Sub

Private Sub sliders_ValueChanged(sender As Object, e As EventArgs) Handles trkBrightness.ValueChanged, trkContrast.ValueChanged
    UpdateLabels()
End Sub

Private Sub UpdateLabels()

    ' Invariant culture keeps the label numbers free of locale-specific formatting.
    lblBrightness.Text = "Brightness: " & trkBrightness.Value.ToString(CultureInfo.InvariantCulture)

    lblContrast.Text = "Contrast: " & trkContrast.Value.ToString(CultureInfo.InvariantCulture)

End Sub

End Class

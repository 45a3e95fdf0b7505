' Collects frame settings (style, colour, thickness, opacity and layer name) and exposes them as
' read-only properties that read the controls whenever they are accessed. The constructor seeds
' the defaults, and clicking the colour swatch opens a picker that updates the stored colour and
' the swatch together.
Public Partial Class FrameStudioForm

    Private _frameColor As Color

    Public Sub New(defaultColor As Color)
        _frameColor = defaultColor
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        cboStyle.Items.AddRange(CreativeGeneratorService.FrameStyleNames.Cast(Of Object)().ToArray())
        ' Throws if FrameStyleNames supplied no items.
        cboStyle.SelectedIndex = 0
        nudThickness.Value = 36
        nudOpacity.Value = 100
        txtLayerName.Text = "Creative Frame"
        pnlColor.BackColor = _frameColor

        AddHandler pnlColor.Click, AddressOf FrameColor_Click
    End Sub

    Public ReadOnly Property FrameStyleName As String
        Get
            ' Falls back to "Solid" when nothing is selected.
            Return If(TryCast(cboStyle.SelectedItem, String), "Solid")
        End Get
    End Property

    Public ReadOnly Property FrameColor As Color
        Get
            Return _frameColor
        End Get
    End Property

    Public ReadOnly Property FrameThickness As Integer
        Get
            ' Decimal.ToInt32 truncates toward zero, so 36.7 becomes 36.
            Return Decimal.ToInt32(nudThickness.Value)
        End Get
    End Property

    Public ReadOnly Property FrameOpacity As Integer
        Get
            Return Decimal.ToInt32(nudOpacity.Value)
        End Get
    End Property

    Public ReadOnly Property LayerName As String
        Get
            Dim value = txtLayerName.Text.Trim()
            ' An empty or all-space entry yields the default name.
            Return If(String.IsNullOrWhiteSpace(value), "Creative Frame", value)
        End Get
    End Property

    Private Sub FrameColor_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog() With {.Color = _frameColor, .FullOpen = True}
            ' Cancelling leaves the previous colour in place.
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                _frameColor = dialog.Color
                pnlColor.BackColor = _frameColor
            End If
        End Using
    End Sub

End Class

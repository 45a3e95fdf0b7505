''' <summary>Collects watermark settings for the dedicated text layer command.</summary>
Public Class WatermarkForm

    ''' <summary>Gets the watermark string.</summary>
    Public ReadOnly Property WatermarkText As String
        Get
            ' Surrounding spaces are dropped; whitespace-only input yields an empty string.
            Return txtText.Text.Trim()
        End Get
    End Property
    ''' <summary>Gets the font size in points.</summary>
    Public ReadOnly Property FontSizePoints As Single
        Get
            Return CSng(nudSize.Value)
        End Get
    End Property
    ''' <summary>Gets the opacity percentage.</summary>
    Public ReadOnly Property OpacityPercent As Integer
        Get
            ' The designer range is 1 to 100, so this is never zero.
            Return CInt(nudOpacity.Value)
        End Get
    End Property
    ''' <summary>Gets the watermark placement name.</summary>
    Public ReadOnly Property Placement As String
        Get
            ' Returns the display text, so callers must match these exact item captions.
            Return cboPlacement.Text
        End Get
    End Property
    ''' <summary>Gets the selected watermark color.</summary>
    Public ReadOnly Property WatermarkColor As Color
        Get
            Return _selectedColor
        End Get
    End Property
    ''' <summary>Gets the edge margin in pixels.</summary>
    Public ReadOnly Property MarginPixels As Integer
        Get
            Return CInt(nudMargin.Value)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' Index 4 is "Bottom Right" in the designer's item order, so reordering those items
        ' changes the default.
        cboPlacement.SelectedIndex = 4
        UpdateColorPanel()
        AddHandler btnColor.Click, AddressOf ChooseColor
    End Sub

    Private _selectedColor As Color = Color.White

    Private Sub ChooseColor(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog With {.Color = _selectedColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                ' Cancelling the dialog leaves the previous colour and swatch unchanged.
                _selectedColor = dialog.Color : UpdateColorPanel()
            End If
        End Using
    End Sub

    Private Sub UpdateColorPanel()
        pnlColor.BackColor = _selectedColor
    End Sub
End Class

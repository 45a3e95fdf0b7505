''' <summary>
''' Exposes drop-shadow and stroke settings as read-only properties that read the form's controls
''' directly, so each value reflects the control at the moment it is queried. The stroke color is
''' kept in a panel's BackColor, which clicking the panel changes through a color picker.
''' </summary>
Public Class LayerEffectsDialog

  Public ReadOnly Property EnableShadow As Boolean
    Get
      Return chkShadow.Checked
    End Get
  End Property

  Public ReadOnly Property ShadowDistance As Integer
    Get
      ' CInt rounds any fractional spinner value to the nearest integer, with ties going to the
      ' even number.
      Return CInt(nudShadowDistance.Value)
    End Get
  End Property

  Public ReadOnly Property ShadowOpacity As Integer
    Get
      Return CInt(nudShadowOpacity.Value)
    End Get
  End Property

  Public ReadOnly Property EnableStroke As Boolean
    Get
      Return chkStroke.Checked
    End Get
  End Property

  Public ReadOnly Property StrokeWidth As Integer
    Get
      Return CInt(nudStrokeWidth.Value)
    End Get
  End Property

  Public ReadOnly Property StrokeColor As Color
    Get
      Return pnlStrokeColor.BackColor
    End Get
  End Property

  Public Sub New()
    InitializeComponent()
    FuturisticThemeService.ApplyToForm(Me)
    AddHandler pnlStrokeColor.Click, AddressOf PnlStrokeColor_Click
  End Sub

  Private Sub PnlStrokeColor_Click(sender As Object, e As EventArgs)
    Using dialog As New ColorDialog With {
      .Color = pnlStrokeColor.BackColor,
      .FullOpen = True
    }
      ' If the picker is cancelled, the swatch and therefore StrokeColor stay unchanged.
      If dialog.ShowDialog(Me) = DialogResult.OK Then
        pnlStrokeColor.BackColor = dialog.Color
      End If
    End Using
  End Sub

End Class

' A dialog for picking a texture layer's settings: texture type, two colours, intensity, scale,
' seed and layer name. It shows a live preview and exposes the choices through read-only
' properties for the caller to read afterwards. Each change to the texture, numeric fields or
' colours goes through UpdatePreview. UpdatePreview asks CreativeOverlayService for a fresh
' 640x340 bitmap and disposes the one it replaces. The two colours live in fields, not controls,
' so the colour dialogs and the properties share them.
Partial Public Class TextureStudioForm

    Private _primaryColor As Color
    Private _secondaryColor As Color

    Public Sub New(primaryColor As Color, secondaryColor As Color)
        _primaryColor = primaryColor
        _secondaryColor = secondaryColor

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        cboTexture.Items.AddRange(CType(CreativeOverlayService.TextureNames.Cast(Of Object)().ToArray(), Object()))
        cboTexture.SelectedIndex = 0
        nudIntensity.Value = 52
        nudScale.Value = 32
        ' VB's Mod keeps the sign of a negative TickCount, so Abs maps the result into 0 to
        ' 999999.
        nudSeed.Value = Math.Abs(Environment.TickCount Mod 1000000)
        txtLayerName.Text = "Creative Texture"
        pnlPrimary.BackColor = _primaryColor
        pnlSecondary.BackColor = _secondaryColor

        AddHandler cboTexture.SelectedIndexChanged, AddressOf PreviewChanged
        AddHandler nudIntensity.ValueChanged, AddressOf PreviewChanged
        AddHandler nudScale.ValueChanged, AddressOf PreviewChanged
        AddHandler nudSeed.ValueChanged, AddressOf PreviewChanged
        AddHandler pnlPrimary.Click, AddressOf Primary_Click
        AddHandler pnlSecondary.Click, AddressOf Secondary_Click
        AddHandler btnShuffle.Click, AddressOf Shuffle_Click

        UpdatePreview()
    End Sub

    Public ReadOnly Property TextureName() As String
        Get
            ' Falls back to "Canvas Weave" when nothing is selected.
            Return If(cboTexture.SelectedItem Is Nothing, "Canvas Weave", cboTexture.SelectedItem.ToString())
        End Get
    End Property

    Public ReadOnly Property TexturePrimaryColor() As Color
        Get
            Return _primaryColor
        End Get
    End Property

    Public ReadOnly Property TextureSecondaryColor() As Color
        Get
            Return _secondaryColor
        End Get
    End Property

    Public ReadOnly Property IntensityPercent() As Integer
        Get
            Return Decimal.ToInt32(nudIntensity.Value)
        End Get
    End Property

    Public ReadOnly Property TextureScale() As Integer
        Get
            Return Decimal.ToInt32(nudScale.Value)
        End Get
    End Property

    Public ReadOnly Property TextureSeed() As Integer
        Get
            Return Decimal.ToInt32(nudSeed.Value)
        End Get
    End Property

    Public ReadOnly Property LayerName() As String
        Get
            Dim candidate As String = txtLayerName.Text.Trim()
            ' Whitespace-only input trims to empty, so "   " yields "Creative Texture".
            Return If(candidate.Length = 0, "Creative Texture", candidate)
        End Get
    End Property

    Private Sub PreviewChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub Primary_Click(sender As Object, e As EventArgs)
        ' The dialog opens on the current colour, and Cancel leaves it unchanged.
        Using dialog As New ColorDialog With {.Color = _primaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                _primaryColor = dialog.Color
                pnlPrimary.BackColor = _primaryColor
                UpdatePreview()
            End If
        End Using
    End Sub

    Private Sub Secondary_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog With {.Color = _secondaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                _secondaryColor = dialog.Color
                pnlSecondary.BackColor = _secondaryColor
                UpdatePreview()
            End If
        End Using
    End Sub

    Private Sub Shuffle_Click(sender As Object, e As EventArgs)
        ' Millisecond (0–999) times 3571 spreads bits before the Xor; Mod and Abs keep the seed
        ' within 0 to 999999.
        nudSeed.Value = Math.Abs((Environment.TickCount Xor DateTime.UtcNow.Millisecond * 3571) Mod 1000000)
    End Sub

    Private Sub UpdatePreview()
        ' Skips drawing while the picture box doesn't exist yet or no texture is chosen.
        If picPreview Is Nothing OrElse cboTexture.SelectedIndex < 0 Then Return

        ' The old image is disposed only after a replacement, or Nothing, is assigned, so the box
        ' never holds a disposed image.
        Dim previous As Image = picPreview.Image
        Try
            picPreview.Image = CreativeOverlayService.CreateTexture(New Size(640, 340), TextureName, _primaryColor, _secondaryColor, IntensityPercent, TextureScale, TextureSeed)
        Catch ex As Exception
            picPreview.Image = Nothing
        Finally
            If previous IsNot Nothing Then previous.Dispose()
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Frees the last preview bitmap, which no later UpdatePreview call will replace.
        If picPreview IsNot Nothing AndAlso picPreview.Image IsNot Nothing Then
            picPreview.Image.Dispose()
            picPreview.Image = Nothing
        End If

        MyBase.OnFormClosed(e)
    End Sub

End Class

' Builds a five-color palette from one base color using the harmony scheme chosen in the combo
' box, shows each color as a card with its hex code, and can copy those codes to the clipboard.
' The base color is converted to hue, saturation and lightness, then shifted or scaled per scheme
' and converted back to RGB. The constructor, the combo box handler and the color picker all call
' RefreshHarmony, which rebuilds the shared color list first and then rebuilds the swatch cards
' from it.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class ColorHarmonyForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Returns the live list rather than a copy, so callers see the palette from the most recent
    ''' refresh.
    ''' </summary>
    Public ReadOnly Property HarmonyColors As IReadOnlyList(Of Color)
        Get
            Return _colors
        End Get
    End Property

    Private _baseTone As Color
    Private ReadOnly _colors As New List(Of Color)()

    Public Sub New(initialTone As Color)
        _baseTone = initialTone
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        cboHarmony.SelectedIndex = 0
        RefreshHarmony()
    End Sub

    Private Sub cboHarmony_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboHarmony.SelectedIndexChanged
        ' Skips the refresh if the handler fires before InitializeComponent has created the base
        ' panel and swatch flow.
        If pnlBase IsNot Nothing AndAlso swatchFlow IsNot Nothing Then
            RefreshHarmony()
        End If
    End Sub

    Private Sub btnPickBase_Click(sender As Object, e As EventArgs) Handles btnPickBase.Click
        Using dialog As New ColorDialog() With {
            .Color = _baseTone,
            .FullOpen = True
        }
            ' Cancelling the dialog leaves the base color and the palette unchanged.
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            _baseTone = dialog.Color
            RefreshHarmony()
        End Using
    End Sub

    Private Sub btnCopyHex_Click(sender As Object, e As EventArgs) Handles btnCopyHex.Click
        If _colors.Count = 0 Then
            Return
        End If

        ' Writes each color as uppercase #RRGGBB with alpha dropped, and puts one code per line in
        ' the clipboard text.
        Dim hexTones = _colors.Select(Function(tone) $"#{tone.R:X2}{tone.G:X2}{tone.B:X2}")
        Clipboard.SetText(String.Join(Environment.NewLine, hexTones))
    End Sub

    Private Sub RefreshHarmony()
        pnlBase.BackColor = _baseTone
        _colors.Clear()

        Dim hue As Double
        Dim saturation As Double
        Dim lightness As Double
        RgbToHsl(_baseTone, hue, saturation, lightness)

        ' With no selection, and with any item text not matched below, the Case Else branch builds
        ' the complementary palette.
        Dim harmonyType As String = If(cboHarmony.SelectedItem Is Nothing, "Complementary", cboHarmony.SelectedItem.ToString())

        Select Case harmonyType
            Case "Analogous"
                ' Offsets may go below zero, and AddTone wraps them. For example, a base hue of 20
                ' gives -40, which becomes 320.
                AddTone(hue - 60, saturation, lightness)
                AddTone(hue - 30, saturation, lightness)
                AddTone(hue, saturation, lightness)
                AddTone(hue + 30, saturation, lightness)
                AddTone(hue + 60, saturation, lightness)

            Case "Triadic"
                AddTone(hue, saturation, lightness)
                AddTone(hue + 120, saturation, lightness)
                AddTone(hue + 240, saturation, lightness)
                ' The last two tones are muted variants: saturation is floored at 0.2, and
                ' lightness is kept at or below 0.88 and at or above 0.12.
                AddTone(hue, Math.Max(0.2, saturation * 0.65), Math.Min(0.88, lightness + 0.16))
                AddTone(hue + 180, Math.Max(0.2, saturation * 0.55), Math.Max(0.12, lightness - 0.14))

            Case "Split Complementary"
                AddTone(hue, saturation, lightness)
                AddTone(hue + 150, saturation, lightness)
                AddTone(hue + 210, saturation, lightness)
                AddTone(hue + 150, saturation * 0.7, Math.Min(0.85, lightness + 0.12))
                AddTone(hue + 210, saturation * 0.7, Math.Max(0.15, lightness - 0.12))

            Case "Monochrome"
                ' Keeps the hue and steps lightness by up to 0.3 each way. For a base lightness of
                ' 0.2, the first tone is max(0.1, -0.1) = 0.1 and the second is max(0.12, 0.05) =
                ' 0.12.
                AddTone(hue, saturation, Math.Max(0.1, lightness - 0.3))
                AddTone(hue, saturation, Math.Max(0.12, lightness - 0.15))
                AddTone(hue, saturation, lightness)
                AddTone(hue, saturation * 0.82, Math.Min(0.9, lightness + 0.15))
                AddTone(hue, saturation * 0.6, Math.Min(0.95, lightness + 0.3))

            Case Else
                AddTone(hue, saturation, lightness)
                AddTone(hue + 180, saturation, lightness)
                AddTone(hue, saturation * 0.62, Math.Min(0.88, lightness + 0.18))
                AddTone(hue + 180, saturation * 0.62, Math.Min(0.88, lightness + 0.18))
                AddTone(hue, Math.Min(1.0, saturation * 1.1), Math.Max(0.12, lightness - 0.2))
        End Select

        swatchFlow.SuspendLayout()
        Try
            ' Works backwards because disposing a control removes it from its parent's collection,
            ' which would shift forward indices.
            For index = swatchFlow.Controls.Count - 1 To 0 Step -1
                swatchFlow.Controls(index).Dispose()
            Next
            swatchFlow.Controls.Clear()
            For Each tone In _colors
                Dim card As New FuturisticCardPanel() With {
                    .Width = 118,
                    .Height = 94,
                    .Margin = New Padding(6),
                    .Padding = New Padding(8)
                }

                Dim preview As New Panel() With {
                    .Dock = DockStyle.Top,
                    .Height = 48,
                    .BackColor = tone
                }

                Dim hexLabel As New Label() With {
                    .Dock = DockStyle.Bottom,
                    .Height = 26,
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .Text = $"#{tone.R:X2}{tone.G:X2}{tone.B:X2}",
                    .ForeColor = Color.White
                }

                card.Controls.Add(hexLabel)
                card.Controls.Add(preview)
                swatchFlow.Controls.Add(card)
            Next
        Finally
            swatchFlow.ResumeLayout()
        End Try
    End Sub

    Private Sub AddTone(hue As Double, saturation As Double, lightness As Double)
        ' Wraps the hue into 0 to 360 and clamps saturation and lightness into 0 to 1 before
        ' conversion, since HslToRgb's sector choice depends on those ranges.
        _colors.Add(HslToRgb(NormalizeHue(hue), Math.Clamp(saturation, 0.0, 1.0), Math.Clamp(lightness, 0.0, 1.0)))
    End Sub

    Private Shared Function NormalizeHue(hue As Double) As Double
        ' Mod keeps the sign of the dividend, so -40 Mod 360 is -40, and adding 360 gives 320.
        Dim normalized = hue Mod 360.0
        If normalized < 0 Then normalized += 360.0
        Return normalized
    End Function

    Private Shared Sub RgbToHsl(inputTone As Color, ByRef hue As Double, ByRef saturation As Double, ByRef lightness As Double)
        Dim r = inputTone.R / 255.0
        Dim g = inputTone.G / 255.0
        Dim b = inputTone.B / 255.0

        Dim maxChannel = Math.Max(r, Math.Max(g, b))
        Dim minChannel = Math.Min(r, Math.Min(g, b))
        lightness = (maxChannel + minChannel) / 2.0

        ' When all channels are equal (a grey), hue and saturation are both zero and only
        ' lightness matters.
        If Math.Abs(maxChannel - minChannel) < 0.000001 Then
            hue = 0
            saturation = 0
            Return
        End If

        Dim delta = maxChannel - minChannel
        ' Pure red (1, 0, 0) gives lightness 0.5 and delta 1, so saturation is 1 / (1 + 0) = 1.
        saturation = If(lightness > 0.5, delta / (2.0 - maxChannel - minChannel), delta / (maxChannel + minChannel))

        If Math.Abs(maxChannel - r) < 0.000001 Then
            ' Adding 6 keeps red-dominant hues positive. For (1, 0, 0.5), the result is -0.5 + 6 =
            ' 5.5, which becomes 330 degrees.
            hue = (g - b) / delta + If(g < b, 6, 0)
        ElseIf Math.Abs(maxChannel - g) < 0.000001 Then
            hue = (b - r) / delta + 2
        Else
            hue = (r - g) / delta + 4
        End If

        hue *= 60
    End Sub

    Private Shared Function HslToRgb(hue As Double, saturation As Double, lightness As Double) As Color
        ' c is the chroma, x is the second-largest component, and m lifts all channels to the
        ' target lightness. For hue 120, saturation 1 and lightness 0.5: c is 1, sector is 2, x is
        ' 0 and m is 0, so the color is (0, 255, 0).
        Dim c = (1 - Math.Abs(2 * lightness - 1)) * saturation
        Dim sector = hue / 60.0
        Dim x = c * (1 - Math.Abs(sector Mod 2 - 1))
        Dim m = lightness - c / 2.0

        Dim rPrime As Double
        Dim gPrime As Double
        Dim bPrime As Double

        Select Case sector
            Case Is < 1
                rPrime = c : gPrime = x : bPrime = 0
            Case Is < 2
                rPrime = x : gPrime = c : bPrime = 0
            Case Is < 3
                rPrime = 0 : gPrime = c : bPrime = x
            Case Is < 4
                rPrime = 0 : gPrime = x : bPrime = c
            Case Is < 5
                rPrime = x : gPrime = 0 : bPrime = c
            Case Else
                rPrime = c : gPrime = 0 : bPrime = x
        End Select

        ' CInt rounds to the nearest integer instead of truncating, and the clamp absorbs
        ' floating-point drift just outside 0 to 255.
        Return Color.FromArgb(255,
                              Math.Clamp(CInt((rPrime + m) * 255.0), 0, 255),
                              Math.Clamp(CInt((gPrime + m) * 255.0), 0, 255),
                              Math.Clamp(CInt((bPrime + m) * 255.0), 0, 255))
    End Function
End Class

' Builds transparent 32-bit ARGB overlay bitmaps in two families: procedural textures and light
' effects. Each public factory validates and clamps its inputs, turns intensity into an alpha
' value, and clears a new bitmap to transparent. It then picks one private drawing routine by
' matching the trimmed, upper-cased effect name. Texture routines take a seeded Random, so equal
' inputs redraw the same random pattern. Light routines receive a centre and radius already
' converted from percentages to pixels, and most build on the shared radial-glow helper.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Only has shared members; the private constructor means no instance is ever created.
''' </summary>
Public NotInheritable Class CreativeOverlayService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Display names for the texture family; upper-cased, each matches one Case label in
    ''' CreateTexture, and "Nebula Grain" is also what any unmatched name falls back to.
    ''' </summary>
    Public Shared ReadOnly Property TextureNames As String()
        Get
            Return {
                "Canvas Weave",
                "Paper Grain",
                "Film Dust",
                "Holographic Lines",
                "Metal Grid",
                "Chromatic Noise",
                "Ink Speckle",
                "Nebula Grain"
            }
        End Get
    End Property

    ''' <summary>
    ''' Display names for the light family; "Softbox Glow" has no Case label of its own and is
    ''' reached through the Case Else branch of CreateLight.
    ''' </summary>
    Public Shared ReadOnly Property LightNames As String()
        Get
            Return {
                "Softbox Glow",
                "Neon Light Leak",
                "Prismatic Flare",
                "Horizon Glow",
                "Spotlight",
                "Aurora Sweep",
                "Solar Burst",
                "Edge Glow"
            }
        End Get
    End Property

    ''' <summary>
    ''' Returns a new bitmap that the caller owns and must dispose; the Graphics used to draw on it
    ''' is disposed before returning.
    ''' </summary>
    Public Shared Function CreateTexture(
        canvasSize As Size,
        textureName As String,
        primary As Color,
        secondary As Color,
        intensityPercent As Integer,
        scale As Integer,
        seed As Integer) As Bitmap

        ValidateCanvas(canvasSize)
        ' Clamping happens before the alpha is derived, so alpha never exceeds 215 and
        ' Color.FromArgb calls downstream stay in range.
        intensityPercent = Math.Clamp(intensityPercent, 0, 100)
        ' A scale of 2 to 256 keeps the integer divisions in the routines nonzero and bounds line
        ' spacing and blob sizes.
        scale = Math.Clamp(scale, 2, 256)

        Dim result As New Bitmap(canvasSize.Width, canvasSize.Height, PixelFormat.Format32bppArgb)
        ' One Random is shared by whichever routine runs, so the seed fixes the whole sequence of
        ' positions and sizes for that texture.
        Dim randomizer As New Random(seed)
        ' Maps intensity 0–100 to alpha 0–215, e.g. 40 gives 86; each routine further caps it with
        ' its own ceiling.
        Dim alpha As Integer = CInt(intensityPercent * 2.15)

        Using graphics As Graphics = Graphics.FromImage(result)
            graphics.SmoothingMode = SmoothingMode.AntiAlias
            graphics.Clear(Color.Transparent)

            ' A null name becomes empty, fails every Case and draws Nebula Grain; matching ignores
            ' case and surrounding spaces.
            Select Case If(textureName, String.Empty).Trim().ToUpperInvariant()
                Case "CANVAS WEAVE"
                    DrawCanvasWeave(graphics, canvasSize, primary, secondary, alpha, scale)
                Case "PAPER GRAIN"
                    DrawPaperGrain(graphics, canvasSize, primary, alpha, randomizer, scale)
                Case "FILM DUST"
                    DrawFilmDust(graphics, canvasSize, primary, secondary, alpha, randomizer, scale)
                Case "HOLOGRAPHIC LINES"
                    DrawHolographicLines(graphics, canvasSize, primary, secondary, alpha, scale)
                Case "METAL GRID"
                    DrawMetalGrid(graphics, canvasSize, primary, secondary, alpha, scale)
                Case "CHROMATIC NOISE"
                    DrawChromaticNoise(graphics, canvasSize, alpha, randomizer, scale)
                Case "INK SPECKLE"
                    DrawInkSpeckle(graphics, canvasSize, primary, alpha, randomizer, scale)
                Case Else
                    DrawNebulaGrain(graphics, canvasSize, primary, secondary, alpha, randomizer, scale)
            End Select
        End Using

        Return result
    End Function

    Public Shared Function CreateLight(
        canvasSize As Size,
        lightName As String,
        primary As Color,
        secondary As Color,
        intensityPercent As Integer,
        radiusPercent As Integer,
        centerPercent As Point) As Bitmap

        ' Rejects bad sizes before any bitmap is allocated.
        ValidateCanvas(canvasSize)
        intensityPercent = Math.Clamp(intensityPercent, 0, 100)
        ' The 5% floor keeps the glow visible; the pixel radius also has a 10 px floor below.
        radiusPercent = Math.Clamp(radiusPercent, 5, 100)

        ' Centre percentages are clamped to 0–100, so the centre always lies on the canvas; e.g.
        ' X=50 on an 800 px width gives 400.
        Dim centerX As Single = CSng(canvasSize.Width * Math.Clamp(centerPercent.X, 0, 100) / 100)
        Dim centerY As Single = CSng(canvasSize.Height * Math.Clamp(centerPercent.Y, 0, 100) / 100)
        ' Radius is a percentage of the shorter side, e.g. 800×600 at 50% gives 300, but never
        ' less than 10 px on tiny canvases.
        Dim radius As Single = CSng(Math.Max(10.0R, Math.Min(canvasSize.Width, canvasSize.Height) * radiusPercent / 100))
        ' Light alpha tops out at 235 (100 × 2.35), slightly brighter than the texture ceiling.
        Dim alpha As Integer = CInt(intensityPercent * 2.35)
        Dim result As New Bitmap(canvasSize.Width, canvasSize.Height, PixelFormat.Format32bppArgb)

        Using graphics As Graphics = Graphics.FromImage(result)
            graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' SourceOver makes overlapping glows drawn by one routine blend onto each other
            ' instead of replacing earlier pixels.
            graphics.CompositingMode = CompositingMode.SourceOver
            graphics.Clear(Color.Transparent)

            Select Case If(lightName, String.Empty).Trim().ToUpperInvariant()
                Case "NEON LIGHT LEAK"
                    DrawLightLeak(graphics, canvasSize, primary, secondary, alpha, centerX, centerY, radius)
                Case "PRISMATIC FLARE"
                    DrawPrismaticFlare(graphics, canvasSize, alpha, centerX, centerY, radius)
                Case "HORIZON GLOW"
                    DrawHorizonGlow(graphics, canvasSize, primary, secondary, alpha, centerY, radius)
                Case "SPOTLIGHT"
                    DrawSpotlight(graphics, primary, alpha, centerX, centerY, radius)
                Case "AURORA SWEEP"
                    DrawAuroraSweep(graphics, canvasSize, primary, secondary, alpha, centerY, radius)
                Case "SOLAR BURST"
                    DrawSolarBurst(graphics, primary, secondary, alpha, centerX, centerY, radius)
                Case "EDGE GLOW"
                    DrawEdgeGlow(graphics, canvasSize, primary, secondary, alpha, radius)
                Case Else
                    DrawSoftboxGlow(graphics, primary, alpha, centerX, centerY, radius)
            End Select
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Non-positive sizes throw ArgumentOutOfRangeException; anything over 16384 on either side
    ''' throws InvalidOperationException. The cap also keeps Width*Height (at most 268,435,456)
    ''' within Int32 for the count formulas.
    ''' </summary>
    Private Shared Sub ValidateCanvas(canvasSize As Size)
        If canvasSize.Width < 1 OrElse canvasSize.Height < 1 Then
            Throw New ArgumentOutOfRangeException(NameOf(canvasSize))
        End If

        If canvasSize.Width > 16384 OrElse
           canvasSize.Height > 16384 Then
            Throw New InvalidOperationException("Creative overlay canvas exceeds the 16,384 pixel safety limit.")
        End If
    End Sub

    Private Shared Sub DrawCanvasWeave(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, scale As Integer)
        ' Grid pitch is a quarter of the scale with a 3 px minimum, e.g. scale 40 gives 10, so a
        ' 100 px width gets vertical lines at 0,10,…,100.
        Dim [step] = Math.Max(3, scale \ 4)

        ' Vertical threads use the primary colour and horizontal ones the secondary, with separate
        ' alpha caps of 210 and 170.
        Using primaryPen As New Pen(Color.FromArgb(Math.Min(210, alpha), primary), 1.0F),
              secondaryPen As New Pen(Color.FromArgb(Math.Min(170, alpha), secondary), 1.0F)

            For x As Integer = 0 To canvasSize.Width Step [step]
                graphics.DrawLine(primaryPen, x, 0, x, canvasSize.Height)
            Next

            For y As Integer = 0 To canvasSize.Height Step [step]
                graphics.DrawLine(secondaryPen, 0, y, canvasSize.Width, y)
            Next
        End Using
    End Sub

    Private Shared Sub DrawPaperGrain(graphics As Graphics, canvasSize As Size, primary As Color, alpha As Integer, randomizer As Random, scale As Integer)
        ' Dot count scales with area: 800×600 at scale 40 is 480000 \ 120 = 4000 single-pixel
        ' dots, held between 500 and 120000.
        Dim count = Math.Clamp(canvasSize.Width * canvasSize.Height \ Math.Max(60, scale * 3), 500, 120000)
        Using brush As New SolidBrush(Color.FromArgb(Math.Min(130, alpha), primary))
            For i = 0 To count - 1
                graphics.FillRectangle(brush, randomizer.Next(canvasSize.Width), randomizer.Next(canvasSize.Height), 1, 1)
            Next
        End Using
    End Sub

    Private Shared Sub DrawFilmDust(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, randomizer As Random, scale As Integer)
        ' Count follows the perimeter: (800+600)*4 \ 4 = 1400 specks at scale 40, clamped to
        ' 300–18000.
        Dim count = Math.Clamp((canvasSize.Width + canvasSize.Height) * 4 \ Math.Max(2, scale \ 10), 300, 18000)
        For i = 0 To count - 1
            ' Diameter ranges from 0.5 to 0.5 plus scale/10 (at least 1), so 0.5–4.5 px at scale
            ' 40.
            Dim size = CSng(0.5R + randomizer.NextDouble() * Math.Max(1.0R, scale / 10.0R))
            ' Even iterations use primary and odd ones secondary, splitting the specks roughly in
            ' half.
            Dim color As Color = If((i And 1) = 0, primary, secondary)
            ' Each speck gets a random opacity of 120–219, still capped by the intensity alpha.
            Using brush As New SolidBrush(Color.FromArgb(Math.Min(alpha, 120 + randomizer.Next(100)), color))
                graphics.FillEllipse(brush, CSng(randomizer.NextDouble() * canvasSize.Width), CSng(randomizer.NextDouble() * canvasSize.Height), size, size)
            End Using
        Next
    End Sub

    Private Shared Sub DrawHolographicLines(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, scale As Integer)
        ' Scale 40 gives 20 px between diagonals; pen width is 12% of that, at least 1 px.
        Dim spacing = Math.Max(4, scale \ 2)
        ' Each line runs at 45 degrees from (0,offset) to (W,offset+W); starting at -W makes the
        ' first line end at the top-right corner and ending at H makes the last start at the
        ' bottom-left, so the diagonals cover the whole canvas.
        For offset = -canvasSize.Width To canvasSize.Height Step spacing
            ' Ratio climbs from 0 at the first line to 1 at offset H, fading the stripes from
            ' primary to secondary.
            Dim ratio = (offset + canvasSize.Width) / CDbl(Math.Max(1, canvasSize.Width + canvasSize.Height))
            Dim color = Interpolate(primary, secondary, ratio)
            Using pen As New Pen(Color.FromArgb(Math.Min(210, alpha), color), Math.Max(1.0F, spacing * 0.12F))
                graphics.DrawLine(pen, 0, offset, canvasSize.Width, offset + canvasSize.Width)
            End Using
        Next
    End Sub

    Private Shared Sub DrawMetalGrid(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, scale As Integer)
        Dim [step] = Math.Max(8, scale)
        Using gridPen As New Pen(Color.FromArgb(Math.Min(alpha, 170), primary), 1.0F),
              highlightPen As New Pen(Color.FromArgb(Math.Min(alpha, 110), secondary), 1.0F)
            For x As Integer = 0 To canvasSize.Width Step [step]
                graphics.DrawLine(gridPen, x, 0, x, canvasSize.Height)
                ' The offset highlight is skipped when it would fall on or past the right edge.
                If x + 2 < canvasSize.Width Then graphics.DrawLine(highlightPen, x + 2, 0, x + 2, canvasSize.Height)
            Next
            For y As Integer = 0 To canvasSize.Height Step [step]
                graphics.DrawLine(gridPen, 0, y, canvasSize.Width, y)
                If y + 2 < canvasSize.Height Then graphics.DrawLine(highlightPen, 0, y + 2, canvasSize.Width, y + 2)
            Next
        End Using
    End Sub

    Private Shared Sub DrawChromaticNoise(graphics As Graphics, canvasSize As Size, alpha As Integer, randomizer As Random, scale As Integer)
        ' Scale 40 divides area by 200, e.g. 480000 gives 2400 flecks, clamped to 600–80000.
        Dim count = Math.Clamp(canvasSize.Width * canvasSize.Height \ Math.Max(120, scale * 5), 600, 80000)
        For i = 0 To count - 1
            Dim color As Color
            ' Colours cycle cyan-like, magenta-like, yellow-like by index, ignoring the caller's
            ' primary and secondary.
            Select Case i Mod 3
                Case 0 : color = Color.FromArgb(Math.Min(alpha, 130), 40, 210, 255)
                Case 1 : color = Color.FromArgb(Math.Min(alpha, 130), 255, 50, 180)
                Case Else : color = Color.FromArgb(Math.Min(alpha, 130), 255, 220, 60)
            End Select

            Using brush As New SolidBrush(color)
                ' Random.Next(2) yields 0 or 1, so each fleck is 1 or 2 px on each side.
                graphics.FillRectangle(brush, randomizer.Next(canvasSize.Width), randomizer.Next(canvasSize.Height), 1 + randomizer.Next(2), 1 + randomizer.Next(2))
            End Using
        Next
    End Sub

    Private Shared Sub DrawInkSpeckle(graphics As Graphics, canvasSize As Size, primary As Color, alpha As Integer, randomizer As Random, scale As Integer)
        ' Scale 40 gives divisor (40\8)*3 = 15, so 800+600 yields 93, which the 200 floor raises
        ' to 200 speckles.
        Dim count = Math.Clamp((canvasSize.Width + canvasSize.Height) \ (Math.Max(2, scale \ 8) * 3), 200, 12000)
        For i = 0 To count - 1
            ' Radius spans 1 to 1 plus max(2, scale/8), e.g. 1–6 px at scale 40.
            Dim radius = CSng(1.0R + randomizer.NextDouble() * Math.Max(2.0R, scale / 8.0R))
            Dim x = CSng(randomizer.NextDouble() * canvasSize.Width)
            Dim y = CSng(randomizer.NextDouble() * canvasSize.Height)
            ' A brush is created per speckle even though its colour never changes within the loop.
            Using brush As New SolidBrush(Color.FromArgb(Math.Min(alpha, 175), primary))
                graphics.FillEllipse(brush, x - radius, y - radius, radius * 2.0F, radius * 2.0F)
            End Using
        Next
    End Sub

    Private Shared Sub DrawNebulaGrain(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, randomizer As Random, scale As Integer)
        ' Few large blobs: (800+600) \ 40 = 35 at scale 40, kept between 20 and 240.
        Dim count = Math.Clamp((canvasSize.Width + canvasSize.Height) \ Math.Max(18, scale), 20, 240)
        For index = 0 To count - 1
            ' Radius is 0.5× to 2.7× the scale, so 20–108 px at scale 40, and blobs may spill past
            ' the edges.
            Dim radius = CSng(scale * (0.5R + randomizer.NextDouble() * 2.2R))
            Dim x = CSng(randomizer.NextDouble() * canvasSize.Width)
            Dim y = CSng(randomizer.NextDouble() * canvasSize.Height)
            Dim color As Color = If((index And 1) = 0, primary, secondary)
            Using path As New GraphicsPath()
                path.AddEllipse(x - radius, y - radius, radius * 2.0F, radius * 2.0F)
                Using brush As New PathGradientBrush(path)
                    brush.CenterColor = Color.FromArgb(Math.Min(alpha, 125), color)
                    ' A single surround colour with alpha 0 makes each blob fade from its capped
                    ' centre alpha to fully clear at the rim.
                    brush.SurroundColors = {Color.FromArgb(0, color)}
                    graphics.FillPath(brush, path)
                End Using
            End Using
        Next
    End Sub

    Private Shared Sub DrawSoftboxGlow(graphics As Graphics, glowColor As Color, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        DrawRadialGlow(graphics, glowColor, alpha, centerX, centerY, radius)
    End Sub

    Private Shared Sub DrawLightLeak(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        DrawRadialGlow(graphics, primary, alpha, centerX, centerY, radius)
        ' The second glow sits right of and above the first (0.75r, −0.25r), 1.35× larger, at half
        ' alpha but at least 20.
        DrawRadialGlow(graphics, secondary, Math.Max(20, alpha \ 2), centerX + radius * 0.75F, centerY - radius * 0.25F, radius * 1.35F)
    End Sub

    Private Shared Sub DrawPrismaticFlare(graphics As Graphics, canvasSize As Size, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        Dim flareColors As Color() = {Color.Cyan, Color.Magenta, Color.Gold, Color.DeepSkyBlue, Color.Violet}
        For index = 0 To flareColors.Length - 1
            ' Index 0–4 gives offsets −1, −0.5, 0, 0.5, 1, spreading the five glows along a
            ' shallow diagonal through the centre.
            Dim offset = (index - 2) / 2.0F
            ' Radii grow from 0.42r to 0.74r, so later colours are drawn larger over earlier ones.
            DrawRadialGlow(graphics, flareColors(index), Math.Max(20, alpha \ 2), centerX + radius * 0.36F * offset, centerY + radius * 0.08F * offset, radius * CSng(0.42 + index * 0.08))
        Next
        ' A small white core at 0.22r is drawn last, its alpha lifted by 30 and capped at 255.
        DrawRadialGlow(graphics, Color.White, Math.Min(255, alpha + 30), centerX, centerY, radius * 0.22F)
    End Sub

    Private Shared Sub DrawHorizonGlow(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, centerY As Single, radius As Single)
        ' The band spans the full width and 2r vertically, centred on centerY; centerX is not used
        ' for this effect.
        Dim rect As New RectangleF(0, centerY - radius, canvasSize.Width, radius * 2.0F)
        Using brush As New LinearGradientBrush(rect, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)
            Dim blend As New ColorBlend With {
                .Colors = {Color.Transparent, Color.FromArgb(Math.Min(alpha, 190), primary), Color.FromArgb(Math.Min(alpha, 150), secondary), Color.Transparent},
                .Positions = {0.0F, 0.42F, 0.58F, 1.0F}
            }
            brush.InterpolationColors = blend
            graphics.FillRectangle(brush, rect)
        End Using
    End Sub

    Private Shared Sub DrawSpotlight(graphics As Graphics, spotlightColor As Color, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        Using conePath As New GraphicsPath()
            ' The cone is a trapezoid 0.5r wide at the top and 1.4r at the bottom, 2r tall around
            ' the centre.
            conePath.AddPolygon({
                New PointF(centerX - radius * 0.25F, centerY - radius),
                New PointF(centerX + radius * 0.25F, centerY - radius),
                New PointF(centerX + radius * 0.7F, centerY + radius),
                New PointF(centerX - radius * 0.7F, centerY + radius)
            })
            Using brush As New PathGradientBrush(conePath)
                brush.CenterColor = Color.FromArgb(Math.Min(alpha, 180), spotlightColor)
                ' One surround colour per polygon vertex, so all four corners fade to transparent
                ' from the centre colour.
                brush.SurroundColors = {Color.Transparent, Color.Transparent, Color.Transparent, Color.Transparent}
                graphics.FillPath(brush, conePath)
            End Using
        End Using
    End Sub

    Private Shared Sub DrawAuroraSweep(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, centerY As Single, radius As Single)
        Using pen1 As New Pen(Color.FromArgb(Math.Min(alpha, 170), primary), Math.Max(3.0F, radius * 0.08F)),
              pen2 As New Pen(Color.FromArgb(Math.Min(alpha, 130), secondary), Math.Max(2.0F, radius * 0.05F))
            Dim points1 As New List(Of PointF)
            Dim points2 As New List(Of PointF)
            ' Sampling every max(4, W\180) px keeps the curve to about 180 points on wide
            ' canvases, e.g. 1800 px gives a 10 px step.
            Dim [step] = Math.Max(4, canvasSize.Width \ 180)
            For x = 0 To canvasSize.Width Step [step]
                ' The primary wave has amplitude 0.25r and a period of about 349 px (2π/0.018).
                points1.Add(New PointF(x, centerY + CSng(Math.Sin(x * 0.018R) * radius * 0.25R)))
                ' The second wave sits 0.22r lower with a 0.18r amplitude and a longer period of
                ' about 419 px.
                points2.Add(New PointF(x, centerY + radius * 0.22F + CSng(Math.Cos(x * 0.015R) * radius * 0.18R)))
            Next
            ' DrawCurve needs at least two points; a canvas under 4 px wide yields only one.
            If points1.Count > 1 Then graphics.DrawCurve(pen1, points1.ToArray(), 0.35F)
            If points2.Count > 1 Then graphics.DrawCurve(pen2, points2.ToArray(), 0.35F)
        End Using
    End Sub

    Private Shared Sub DrawSolarBurst(graphics As Graphics, primary As Color, secondary As Color, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        DrawRadialGlow(graphics, primary, alpha, centerX, centerY, radius * 0.55F)
        ' Angles 0–345 in 15-degree steps produce 24 rays.
        For angle = 0 To 345 Step 15
            Dim radians = angle * Math.PI / 180.0R
            Dim innerRadius = radius * 0.2R
            ' Rays on multiples of 30 degrees reach 1.45r and the rest 0.95r, alternating long and
            ' short rays.
            Dim outerRadius = radius * (If(angle Mod 30 = 0, 1.45R, 0.95R))
            Using pen As New Pen(Color.FromArgb(Math.Min(alpha, 165), secondary), Math.Max(1.0F, radius * 0.012F))
                graphics.DrawLine(pen,
                                  centerX + CSng(Math.Cos(radians) * innerRadius),
                                  centerY + CSng(Math.Sin(radians) * innerRadius),
                                  centerX + CSng(Math.Cos(radians) * outerRadius),
                                  centerY + CSng(Math.Sin(radians) * outerRadius))
            End Using
        Next
    End Sub

    Private Shared Sub DrawEdgeGlow(graphics As Graphics, canvasSize As Size, primary As Color, secondary As Color, alpha As Integer, radius As Single)
        ' With a 300 px radius the unit thickness is 24, so the four strokes are 96, 72, 48 and 24
        ' px wide.
        Dim thickness = Math.Max(2.0F, radius * 0.08F)
        ' The widest, faintest ring is drawn first so each narrower, brighter ring lands on top of
        ' it.
        For ring = 4 To 1 Step -1
            Dim color As Color = If((ring And 1) = 0, primary, secondary)
            ' Alpha is divided by ring+1 (alpha\5 for the outer ring, alpha\2 for the inner) with
            ' a floor of 12; even rings use primary and odd rings secondary.
            Using pen As New Pen(Color.FromArgb(Math.Max(12, alpha \ (ring + 1)), color), thickness * ring)
                ' Each wide stroke is kept inside the rectangle instead of centred on the border.
                CreativeGeneratorService.DrawInsetRectangle(graphics, pen, New Rectangle(1, 1, Math.Max(1, canvasSize.Width - 3), Math.Max(1, canvasSize.Height - 3)))
            End Using
        Next
    End Sub

    Private Shared Sub DrawRadialGlow(graphics As Graphics, glowColor As Color, alpha As Integer, centerX As Single, centerY As Single, radius As Single)
        ' Keeps the ellipse at least 4 px across so the gradient path is never degenerate.
        radius = Math.Max(2.0F, radius)
        Using path As New GraphicsPath()
            path.AddEllipse(centerX - radius, centerY - radius, radius * 2.0F, radius * 2.0F)
            Using brush As New PathGradientBrush(path)
                ' Clamping here lets callers pass raised or unclamped alphas, such as alpha + 30,
                ' without going outside 0–255.
                brush.CenterColor = Color.FromArgb(Math.Clamp(alpha, 0, 255), glowColor)
                brush.SurroundColors = {Color.FromArgb(0, glowColor)}
                graphics.FillPath(brush, path)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Linear blend per channel including alpha; amount is clamped so out-of-range ratios return an
    ''' endpoint colour.
    ''' </summary>
    Private Shared Function Interpolate(a As Color, b As Color, amount As Double) As Color
        amount = Math.Clamp(amount, 0.0R, 1.0R)
        ' Converting to Integer before subtracting keeps a negative Byte difference from
        ' overflowing; e.g. R 200 to 100 at 0.5 gives 150.
        Return Color.FromArgb(
            CInt(a.A + (CInt(b.A) - a.A) * amount),
            CInt(a.R + (CInt(b.R) - a.R) * amount),
            CInt(a.G + (CInt(b.G) - a.G) * amount),
            CInt(a.B + (CInt(b.B) - a.B) * amount))
    End Function

End Class

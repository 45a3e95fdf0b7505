''' <summary>
''' Lightweight procedural pattern and frame generators.
''' </summary>
Public NotInheritable Class CreativeGeneratorService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each call builds a new array. After trimming and upper-casing, each entry matches a case in
    ''' CreatePattern's Select.
    ''' </summary>
    Public Shared ReadOnly Property PatternNames As String()
        Get
            Return New String() {
                "Starfield",
                "Cosmic Dust",
                "Checkerboard",
                "Halftone Dots",
                "Scanlines",
                "Radial Rays",
                "Diagonal Stripes",
                "Grid Glow"
            }
        End Get
    End Property

    ''' <summary>
    ''' "Solid" has no case of its own in CreateFrame; it reaches Case Else, which draws the single
    ''' solid outline.
    ''' </summary>
    Public Shared ReadOnly Property FrameStyleNames As String()
        Get
            Return New String() {
                "Solid",
                "Double",
                "Neon",
                "Film Matte"
            }
        End Get
    End Property

    ''' <summary>
    ''' Returns a new canvas-sized 32-bit ARGB bitmap that the caller owns. Scale is clamped to
    ''' 4..512 and opacity to 0..100. Alpha is opacity × 2.55 rounded by CInt: 100 gives 255, and 50
    ''' gives 127.5, which rounds to 128. Both colours keep their RGB but take this alpha, so the
    ''' secondary colour's own alpha is discarded.
    ''' </summary>
    Public Shared Function CreatePattern(canvasSize As Size, patternName As String, primary As Color, secondary As Color, scale As Integer, opacityPercent As Integer, seed As Integer) As Bitmap
        If canvasSize.Width < 1 OrElse canvasSize.Height < 1 Then
            Throw New ArgumentOutOfRangeException(NameOf(canvasSize))
        End If

        scale = Math.Max(4, Math.Min(512, scale))
        opacityPercent = Math.Max(0, Math.Min(100, opacityPercent))
        Dim alpha As Integer = CInt(opacityPercent * 2.55)
        Dim colorA As Color = Color.FromArgb(alpha, primary)
        Dim colorB As Color = Color.FromArgb(alpha, secondary)

        Dim bitmap As New Bitmap(canvasSize.Width, canvasSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Using graphics As Graphics = Graphics.FromImage(bitmap)
            graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            graphics.Clear(Color.Transparent)

            ' Matching trims and ignores case, and Nothing becomes an empty string. Any unknown
            ' name falls back to the starfield, so this method never fails on the pattern name.
            Select Case (If(patternName, String.Empty)).Trim().ToUpperInvariant()
                Case "STARFIELD"
                    DrawStarfield(graphics, canvasSize, colorA, colorB, scale, seed)
                Case "COSMIC DUST"
                    DrawCosmicDust(graphics, canvasSize, colorA, colorB, scale, seed)
                Case "CHECKERBOARD"
                    DrawCheckerboard(graphics, canvasSize, colorA, colorB, scale)
                Case "HALFTONE DOTS"
                    DrawHalftoneDots(graphics, canvasSize, colorA, colorB, scale)
                Case "SCANLINES"
                    DrawScanlines(graphics, canvasSize, colorA, colorB, scale)
                Case "RADIAL RAYS"
                    DrawRadialRays(graphics, canvasSize, colorA, colorB, scale)
                Case "DIAGONAL STRIPES"
                    DrawDiagonalStripes(graphics, canvasSize, colorA, colorB, scale)
                Case "GRID GLOW"
                    DrawGridGlow(graphics, canvasSize, colorA, colorB, scale)
                Case Else
                    DrawStarfield(graphics, canvasSize, colorA, colorB, scale, seed)
            End Select
        End Using

        Return bitmap
    End Function

    ''' <summary>
    ''' Thickness is clamped to between 1 and a third of the shorter side. On a 300×200 canvas a
    ''' request of 100 becomes 66. Every style returns from inside the Using, so the Graphics is
    ''' disposed while the bitmap goes to the caller.
    ''' </summary>
    Public Shared Function CreateFrame(canvasSize As Size, styleName As String, frameColor As Color, thickness As Integer, opacityPercent As Integer) As Bitmap
        If canvasSize.Width < 1 OrElse canvasSize.Height < 1 Then
            Throw New ArgumentOutOfRangeException(NameOf(canvasSize))
        End If

        thickness = Math.Max(1, Math.Min(thickness, Math.Max(1, Math.Min(canvasSize.Width, canvasSize.Height) \ 3)))
        opacityPercent = Math.Max(0, Math.Min(100, opacityPercent))
        Dim alpha As Integer = CInt(opacityPercent * 2.55)
        Dim solidColor As Color = Color.FromArgb(alpha, frameColor)

        Dim bitmap As New Bitmap(canvasSize.Width, canvasSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Using graphics As Graphics = Graphics.FromImage(bitmap)
            graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            graphics.Clear(Color.Transparent)
            ' The rectangle is one pixel short on each axis because DrawRectangle covers Width + 1
            ' pixels. Together with DrawInsetRectangle, the outline lands exactly on the canvas
            ' edge.
            Dim outerRect As New Rectangle(0, 0, canvasSize.Width - 1, canvasSize.Height - 1)

            Select Case (If(styleName, String.Empty)).Trim().ToUpperInvariant()
                Case "DOUBLE"
                    ' For thickness 20, the outer stroke is 11 px wide. The inner one is 4.4 px
                    ' wide, set 20 px in from the edge; the inner inset is never less than 2.
                    Using pen As New Pen(solidColor, Math.Max(1.0F, CSng(thickness * 0.55F)))
                        DrawInsetRectangle(graphics, pen, outerRect)
                    End Using

                    Dim innerInset = Math.Max(2, thickness)
                    Dim innerRect As New Rectangle(
                        innerInset,
                        innerInset,
                        Math.Max(1, canvasSize.Width - (innerInset * 2) - 1),
                        Math.Max(1, canvasSize.Height - (innerInset * 2) - 1))

                    Using pen As New Pen(solidColor, Math.Max(1.0F, CSng(thickness * 0.22F)))
                        DrawInsetRectangle(graphics, pen, innerRect)
                    End Using
                    Return bitmap
                Case "NEON"
                    ' Three glow passes run from widest to narrowest, so narrower, stronger
                    ' strokes land on top. Widths are 1.9×, 1.45× and 1.0× the thickness. With
                    ' alpha 255 the pass alphas are 63, 85 and 127, each kept within 12..160.
                    For i As Integer = 3 To 1 Step -1
                        Dim glowThickness As Single = thickness * CSng(0.55 + i * 0.45)
                        Dim glowAlpha = Math.Max(12, Math.Min(160, alpha \ (i + 1)))
                        Using pen As New Pen(Color.FromArgb(glowAlpha, frameColor), Math.Max(1.0F, glowThickness))
                            DrawInsetRectangle(graphics, pen, outerRect)
                        End Using
                    Next

                    ' A core line at 0.28× the thickness is drawn last, 40 alpha brighter than the
                    ' base and capped at 255.
                    Using pen As New Pen(Color.FromArgb(Math.Min(255, alpha + 40), frameColor), Math.Max(1.0F, thickness * 0.28F))
                        DrawInsetRectangle(graphics, pen, outerRect)
                    End Using
                    Return bitmap
                Case "FILM MATTE"
                    ' The top and bottom bars use the full thickness; the side bars use a third of
                    ' it, at least 1. Thickness 60 gives 20 px sides.
                    Using brush As New SolidBrush(solidColor)
                        graphics.FillRectangle(brush, 0, 0, canvasSize.Width, thickness)
                        graphics.FillRectangle(brush, 0, canvasSize.Height - thickness, canvasSize.Width, thickness)
                        Dim sideThickness = Math.Max(1, thickness \ 3)
                        graphics.FillRectangle(brush, 0, 0, sideThickness, canvasSize.Height)
                        graphics.FillRectangle(brush, canvasSize.Width - sideThickness, 0, sideThickness, canvasSize.Height)
                    End Using
                    Return bitmap
                Case Else
                    Using pen As New Pen(solidColor, CSng(thickness))
                        DrawInsetRectangle(graphics, pen, outerRect)
                    End Using
                    Return bitmap
            End Select
        End Using
    End Function

    Private Shared Sub DrawStarfield(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer, seed As Integer)
        ' Random is seeded, so the same seed, size and scale reproduce the same stars.
        Dim random As New Random(seed)
        ' Density is one star per max(900, 2·scale²) pixels, clamped to 50..18000. At 1920×1080
        ' with scale 24 that is 2,073,600 \ 1152 = 1800 stars.
        Dim count As Integer = Math.Max(50, Math.Min(18000, (canvasSize.Width * canvasSize.Height) \ Math.Max(900, scale * scale * 2)))
        For index As Integer = 0 To count - 1
            Dim x = CSng(random.NextDouble() * canvasSize.Width)
            Dim y = CSng(random.NextDouble() * canvasSize.Height)
            ' Radius is 0.7 plus up to max(1.2, scale/18); at scale 24 that is up to about 2.03
            ' px. Even-indexed stars use the primary colour and odd ones the secondary.
            Dim radius = CSng(0.7 + random.NextDouble() * Math.Max(1.2, scale / 18.0))
            Dim starColor = If((index And 1) = 0, colorA, colorB)
            Using brush As New SolidBrush(starColor)
                graphics.FillEllipse(brush, x - radius, y - radius, radius * 2, radius * 2)
            End Using
        Next
    End Sub

    Private Shared Sub DrawCosmicDust(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer, seed As Integer)
        Dim random As New Random(seed)
        ' Blob count grows with the perimeter rather than the area. For 1920+1080 at scale 24 it
        ' is 3000 \ 24 = 125, clamped to 10..180.
        Dim count As Integer = Math.Max(10, Math.Min(180, (canvasSize.Width + canvasSize.Height) \ Math.Max(20, scale)))
        For index As Integer = 0 To count - 1
            Dim x As Single = CSng(random.NextDouble() * canvasSize.Width)
            Dim y As Single = CSng(random.NextDouble() * canvasSize.Height)
            Dim radius As Single = CSng(scale * (0.6 + random.NextDouble() * 2.8))
            Dim baseColor As Color = If((index And 1) = 0, colorA, colorB)
            ' The path gradient fades from the centre colour, capped at alpha 190, to a fully
            ' transparent rim, which gives each blob a soft edge.
            Dim softColor As Color = Color.FromArgb(Math.Min(190, CInt(baseColor.A)), baseColor)
            Dim transparent As Color = Color.FromArgb(0, baseColor)
            Using path As New Drawing2D.GraphicsPath()
                path.AddEllipse(x - radius, y - radius, radius * 2, radius * 2)
                Using brush As New Drawing2D.PathGradientBrush(path)
                    brush.CenterColor = softColor
                    brush.SurroundColors = New Color() {transparent}
                    graphics.FillPath(brush, path)
                End Using
            End Using
        Next
    End Sub

    Private Shared Sub DrawCheckerboard(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        Dim cell As Integer = Math.Max(4, scale)
        Using brushA As New SolidBrush(colorA)
            Using brushB As New SolidBrush(colorB)
                For y As Integer = 0 To canvasSize.Height - 1 Step cell
                    For x As Integer = 0 To canvasSize.Width - 1 Step cell
                        ' Colour alternates with the parity of the cell's column plus row. The
                        ' last row and column are trimmed to the canvas so partial cells stay
                        ' inside it.
                        Dim brush As Brush = If(((x \ cell) + (y \ cell)) Mod 2 = 0, brushA, brushB)
                        graphics.FillRectangle(brush, x, y, Math.Min(cell, canvasSize.Width - x), Math.Min(cell, canvasSize.Height - y))
                    Next
                Next
            End Using
        End Using
    End Sub

    Private Shared Sub DrawHalftoneDots(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        Dim cell As Integer = Math.Max(6, scale)
        ' The background uses the secondary colour at a third of its alpha; the dots use the full
        ' primary colour.
        Using backgroundBrush As New SolidBrush(Color.FromArgb(Math.Max(0, colorB.A \ 3), colorB))
            graphics.FillRectangle(backgroundBrush, 0, 0, canvasSize.Width, canvasSize.Height)
        End Using
        Using dotBrush As New SolidBrush(colorA)
            For y As Integer = 0 To canvasSize.Height - 1 Step cell
                For x As Integer = 0 To canvasSize.Width - 1 Step cell
                    ' Sine plus cosine spans −2..2, so wave runs 0..1. Dot diameter is then 0.2 to
                    ' 0.82 of the cell, never under 2 px, centred in the cell. A 20 px cell at
                    ' wave 1 gives a 16.4 px dot.
                    Dim wave As Double = (Math.Sin(x * 0.03) + Math.Cos(y * 0.03) + 2.0) / 4.0
                    Dim size As Single = CSng(Math.Max(2.0, cell * (0.2 + wave * 0.62)))
                    graphics.FillEllipse(dotBrush, x + ((cell - size) / 2.0F), y + ((cell - size) / 2.0F), size, size)
                Next
            Next
        End Using
    End Sub

    Private Shared Sub DrawScanlines(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        ' At scale 24 the spacing is 12 px and the lines are 2.16 px thick. The background is the
        ' secondary colour at a quarter of its alpha.
        Dim spacing As Integer = Math.Max(4, scale \ 2)
        Using bgBrush As New SolidBrush(Color.FromArgb(Math.Max(0, colorB.A \ 4), colorB))
            graphics.FillRectangle(bgBrush, 0, 0, canvasSize.Width, canvasSize.Height)
        End Using
        Using pen As New Pen(colorA, Math.Max(1.0F, spacing * 0.18F))
            For y As Integer = 0 To canvasSize.Height - 1 Step spacing
                graphics.DrawLine(pen, 0, y, canvasSize.Width, y)
            Next
        End Using
    End Sub

    Private Shared Sub DrawRadialRays(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        Dim center As New PointF(canvasSize.Width / 2.0F, canvasSize.Height / 2.0F)
        ' The full diagonal is used as the wedge length. It is twice the centre-to-corner
        ' distance, so every wedge runs past the canvas edges and no corner is left unfilled.
        Dim radius As Double = Math.Sqrt(CDbl(canvasSize.Width) * canvasSize.Width + CDbl(canvasSize.Height) * canvasSize.Height)
        ' Ray count is 720 \ max(4, scale \ 3), clamped to 12..96. Scale 24 gives 90 rays, any
        ' scale under 15 hits the cap of 96, and scale 512 gives 12.
        Dim rays As Integer = Math.Max(12, Math.Min(96, 720 \ Math.Max(4, scale \ 3)))
        Dim [step] As Double = (2.0 * Math.PI) / rays
        For index As Integer = 0 To rays - 1
            Dim startAngle As Double = index * [step]
            Dim endAngle As Double = startAngle + [step]
            Dim points As PointF() = {
                center,
                New PointF(center.X + CSng(Math.Cos(startAngle) * radius), center.Y + CSng(Math.Sin(startAngle) * radius)),
                New PointF(center.X + CSng(Math.Cos(endAngle) * radius), center.Y + CSng(Math.Sin(endAngle) * radius))
            }
            Using brush As New SolidBrush(If((index And 1) = 0, colorA, colorB))
                graphics.FillPolygon(brush, points)
            End Using
        Next
    End Sub

    Private Shared Sub DrawDiagonalStripes(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        Dim stripeWidth As Integer = Math.Max(4, scale)
        Using bgBrush As New SolidBrush(colorB)
            graphics.FillRectangle(bgBrush, 0, 0, canvasSize.Width, canvasSize.Height)
        End Using
        Using pen As New Pen(colorA, CSng(stripeWidth))
            ' Each line rises at 45° from (x, Height) to (x + Height, 0). Starting x at −Height
            ' lets the stripes also cover the lower-left corner. The horizontal step of 2 × width
            ' is about 1.41 × width measured across the stripes, so the secondary background shows
            ' in gaps about 0.41 × width wide.
            For x As Integer = -canvasSize.Height To canvasSize.Width + canvasSize.Height Step stripeWidth * 2
                graphics.DrawLine(pen, x, canvasSize.Height, x + canvasSize.Height, 0)
            Next
        End Using
    End Sub

    Private Shared Sub DrawGridGlow(graphics As Graphics, canvasSize As Size, colorA As Color, colorB As Color, scale As Integer)
        Dim spacing As Integer = Math.Max(8, scale)
        ' The background is the secondary colour at a fifth of its alpha.
        Using bgBrush As New SolidBrush(Color.FromArgb(Math.Max(0, colorB.A \ 5), colorB))
            graphics.FillRectangle(bgBrush, 0, 0, canvasSize.Width, canvasSize.Height)
        End Using

        ' Glow pens are 6, 4 and 2 px wide, drawn widest first. With primary alpha 255 their
        ' alphas are 63, 85 and 100 (127 capped at 100).
        For glowStep As Integer = 3 To 1 Step -1
            Dim glowAlpha = Math.Max(8, Math.Min(100, colorA.A \ (glowStep + 1)))
            Using glowPen As New Pen(Color.FromArgb(glowAlpha, colorA), Math.Max(1.0F, glowStep * 2.0F))
                ' The loops include the far edge when the size is a multiple of spacing, so that
                ' edge also gets a line.
                For x As Integer = 0 To canvasSize.Width Step spacing
                    graphics.DrawLine(glowPen, x, 0, x, canvasSize.Height)
                Next
                For y As Integer = 0 To canvasSize.Height Step spacing
                    graphics.DrawLine(glowPen, 0, y, canvasSize.Width, y)
                Next
            End Using
        Next

        ' A 1 px line in the full primary colour is drawn over the glow passes as the sharp core.
        Using pen As New Pen(colorA, 1.0F)
            For x As Integer = 0 To canvasSize.Width Step spacing
                graphics.DrawLine(pen, x, 0, x, canvasSize.Height)
            Next
            For y As Integer = 0 To canvasSize.Height Step spacing
                graphics.DrawLine(pen, 0, y, canvasSize.Width, y)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Outlines bounds, a DrawRectangle rectangle that covers Width + 1 by Height + 1 pixels, with
    ''' the whole pen width inside it. libgdiplus ignores PenAlignment.Inset and centres the pen on
    ''' the path, so the path runs through the pixel centres (pen width - 1) / 2 in from the edge.
    ''' </summary>
    Friend Shared Sub DrawInsetRectangle(graphics As Graphics, pen As Pen, bounds As Rectangle)
        ' With a 5 px pen and bounds (0, 0, 99, 99), the path runs from 2 to 97. The stroke then
        ' spans pixels 0..99, which is exactly Width + 1. Max(0) keeps the size non-negative when
        ' the pen is wider than the bounds.
        Dim inset = (pen.Width - 1.0F) / 2.0F
        graphics.DrawRectangle(pen, bounds.X + inset, bounds.Y + inset, Math.Max(0.0F, bounds.Width + 1 - pen.Width), Math.Max(0.0F, bounds.Height + 1 - pen.Width))
    End Sub

End Class

' Applies one of a fixed set of named visual effects to a bitmap and returns a new 32-bit ARGB
' bitmap that the caller owns. Apply maps the effect name to a private effect function, and two
' names chain two effects. Every effect starts from a Copy32 copy. It then either paints
' translucent shapes onto that copy with GDI+, or runs per-pixel arithmetic through Transform,
' which locks the bits, edits a managed byte buffer and writes it back. Effects that scatter
' shapes use fixed Random seeds, so the same image size always gives the same pattern.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public NotInheritable Class UniverseEffectService
    Private Sub New()
    End Sub
    ''' <summary>
    ''' A new array is built on each read; its strings match the Case labels in Apply one for one,
    ''' so a new effect needs an entry in both places.
    ''' </summary>
    Public Shared ReadOnly Property EffectNames() As String()
        Get
            Return {"Nebula Forge", "Starfield Genesis", "Cosmic Glow", "Galactic Vortex", "Aurora Dimension",
                    "Quantum Chromatic", "Event Horizon", "Supernova Core", "Meteor Shower", "Cosmic Dust",
                    "Deep Space Grade", "Holographic Wave", "Wormhole Lens", "Pulsar Rings", "Dark Matter", "Celestial Prism"}
        End Get
    End Property
    ''' <summary>
    ''' Source is checked before dispatch; any name not listed, Nothing included, reaches Case Else
    ''' and throws ArgumentException.
    ''' </summary>
    Public Shared Function Apply(effectName As String, source As Bitmap) As Bitmap
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        Select Case effectName
            Case "Nebula Forge" : Return NebulaForge(source)
            Case "Starfield Genesis" : Return StarfieldGenesis(source)
            Case "Cosmic Glow" : Return CosmicGlow(source)
            Case "Galactic Vortex" : Return GalacticVortex(source)
            Case "Aurora Dimension" : Return AuroraDimension(source)
            Case "Quantum Chromatic" : Return QuantumChromatic(source)
            Case "Event Horizon" : Return EventHorizon(source)
            Case "Supernova Core" : Return SupernovaCore(source)
            Case "Meteor Shower" : Return MeteorShower(source)
            Case "Cosmic Dust" : Return CosmicDust(source)
            Case "Deep Space Grade" : Return DeepSpaceGrade(source)
            Case "Holographic Wave" : Return HolographicWave(source)
            ' EventHorizon copies its input through Copy32, so the intermediate vortex bitmap can
            ' be disposed here without affecting the returned image.
            Case "Wormhole Lens" : Using first = GalacticVortex(source) : Return EventHorizon(first) : End Using
            Case "Pulsar Rings" : Return PulsarRings(source)
            Case "Dark Matter" : Using first = DeepSpaceGrade(source) : Return EventHorizon(first) : End Using
            Case "Celestial Prism" : Return CelestialPrism(source)
            Case Else : Throw New ArgumentException("Unknown Universe FX: " & effectName, NameOf(effectName))
        End Select
    End Function
    Private Shared Function NebulaForge(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source)
        Using g = Graphics.FromImage(bitmap)
            g.SmoothingMode = SmoothingMode.HighQuality : g.CompositingMode = CompositingMode.SourceOver
            ' The ellipse overhangs every edge so its transparent rim falls mostly outside the
            ' picture, e.g. 1000x800 gives (-200,-160,1400,1040); drawing is clipped to the
            ' bitmap.
            Dim orbit = New Rectangle(CInt(-bitmap.Width / 5), CInt(-bitmap.Height / 5), CInt(bitmap.Width * 1.4), CInt(bitmap.Height * 1.3))
            Using path As New GraphicsPath()
                path.AddEllipse(orbit)
                Using brush As New PathGradientBrush(path)
                    ' The gradient centre is moved off the ellipse centre to 42%/48% of the image,
                    ' which skews the glow.
                    brush.CenterColor = Color.FromArgb(115, 170, 70, 255) : brush.SurroundColors = {Color.FromArgb(0, 30, 0, 80)} : brush.CenterPoint = New PointF(bitmap.Width * 0.42F, bitmap.Height * 0.48F)
                    g.FillRectangle(brush, orbit)
                End Using
            End Using
            Using path As New GraphicsPath()
                Dim inner = New Rectangle(CInt(bitmap.Width * 0.25), CInt(bitmap.Height * 0.05), CInt(bitmap.Width * 0.9), CInt(bitmap.Height * 0.9))
                path.AddEllipse(inner)
                Using brush As New PathGradientBrush(path)
                    brush.CenterColor = Color.FromArgb(90, 255, 55, 150) : brush.SurroundColors = {Color.FromArgb(0, 20, 30, 90)}
                    g.FillRectangle(brush, inner)
                End Using
            End Using
        End Using
        ' Star count is area/18000 clamped to 40..250000, e.g. 1000x800 gives 44; CLng keeps the
        ' area from overflowing Integer on very large images.
        AddStars(bitmap, CInt(Math.Min(250000L, Math.Max(40L, CLng(bitmap.Width) * bitmap.Height \ 18000L))), 73) : Return bitmap
    End Function
    Private Shared Function StarfieldGenesis(source As Bitmap) As Bitmap
        ' Denser field: area/8000 clamped to 90..300000, so 1000x800 gives 100 stars.
        Dim bitmap = Copy32(source) : AddStars(bitmap, CInt(Math.Min(300000L, Math.Max(90L, CLng(bitmap.Width) * bitmap.Height \ 8000L))), 26001) : Return bitmap
    End Function
    Private Shared Function CosmicGlow(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source)
        ' The blurred copy is disposed together with the Graphics when this block ends; it is
        ' stretched to the full bitmap size when drawn.
        Using blur = ImageFilterService.Blur(source, 4), g = Graphics.FromImage(bitmap)
            g.CompositingMode = CompositingMode.SourceOver
            Using attrs As New ImageAttributes()
                ' Rows are input R,G,B,A and a constant row, so red is scaled 1.18, green 0.82 and
                ' blue 1.35. The glow layer's alpha drops to 42%, and the last row adds 0.03 red
                ' and 0.05 blue, roughly 8 and 13 out of 255.
                Dim matrix As New ColorMatrix(New Single()() {New Single() {1.18F, 0, 0, 0, 0}, New Single() {0, .82F, 0, 0, 0}, New Single() {0, 0, 1.35F, 0, 0}, New Single() {0, 0, 0, .42F, 0}, New Single() {.03F, 0, .05F, 0, 1}})
                attrs.SetColorMatrix(matrix) : g.DrawImage(blur, New Rectangle(0, 0, bitmap.Width, bitmap.Height), 0, 0, blur.Width, blur.Height, GraphicsUnit.Pixel, attrs)
            End Using
        End Using : Return bitmap
    End Function
    ''' <summary>
    ''' Inverse mapping: each output pixel samples the input at its own radius, but rotated by a
    ''' twist of 1.7 radians at the centre. The twist falls linearly to zero at the corner distance,
    ''' so a pixel halfway out is rotated 0.85 radians. Sampling is nearest-neighbour.
    ''' </summary>
    Private Shared Function GalacticVortex(source As Bitmap) As Bitmap
        Using working = Copy32(source)
            Dim result = New Bitmap(working.Width, working.Height, PixelFormat.Format32bppArgb) : Dim rect = New Rectangle(0, 0, working.Width, working.Height)
            Dim readData = working.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim writeData = result.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Try
                ' Buffers span stride times height, so row padding is included and a pixel sits at
                ' y*stride + x*4.
                Dim readStride As Integer = Math.Abs(readData.Stride), writeStride As Integer = Math.Abs(writeData.Stride)
                Dim input(readStride * working.Height - 1) As Byte, output(writeStride * working.Height - 1) As Byte : Marshal.Copy(readData.Scan0, input, 0, input.Length)
                ' maxRadius is kept at least 1 so a 1x1 image does not divide by zero.
                Dim cx As Double = (working.Width - 1) / 2.0, cy As Double = (working.Height - 1) / 2.0, maxRadius As Double = Math.Max(1.0, Math.Sqrt(cx * cx + cy * cy))
                For y As Integer = 0 To working.Height - 1
                    For x As Integer = 0 To working.Width - 1
                        Dim dx As Double = x - cx, dy As Double = y - cy, radius As Double = Math.Sqrt(dx * dx + dy * dy), angle As Double = Math.Atan2(dy, dx) + (1.0 - Math.Min(1.0, radius / maxRadius)) * 1.7
                        ' Rounding can land just outside the image, so coordinates are clamped
                        ' back into range.
                        Dim sourceX As Integer = Math.Clamp(CInt(cx + Math.Cos(angle) * radius), 0, working.Width - 1), sourceY As Integer = Math.Clamp(CInt(cy + Math.Sin(angle) * radius), 0, working.Height - 1)
                        Dim sourceIndex As Integer = sourceY * readStride + sourceX * 4, targetIndex As Integer = y * writeStride + x * 4
                        ' All four bytes are copied, so alpha moves with the colour.
                        output(targetIndex) = input(sourceIndex) : output(targetIndex + 1) = input(sourceIndex + 1) : output(targetIndex + 2) = input(sourceIndex + 2) : output(targetIndex + 3) = input(sourceIndex + 3)
                    Next
                Next
                Marshal.Copy(output, 0, writeData.Scan0, output.Length)
            Finally
                ' Unlocking in Finally frees both bitmaps even if the loop throws; working is then
                ' disposed by Using while result is returned.
                result.UnlockBits(writeData) : working.UnlockBits(readData)
            End Try : Return result
        End Using
    End Function
    Private Shared Function AuroraDimension(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index, x, y, w, h)
                                     ' wave runs about 1.6 sine periods across the width with a
                                     ' small shift per row. vertical is 1 on the middle row and 0
                                     ' on the top and bottom rows. Where both are 1, amount is
                                     ' 0.58, which adds 49 blue, 75 green and 20 red.
                                     Dim wave = (Math.Sin(x / Math.Max(1.0, w) * 10.0 + y * 0.018) + 1.0) / 2.0 : Dim vertical = 1.0 - (Math.Abs(y / Math.Max(1.0, h - 1) - 0.5) * 2.0) : Dim amount = wave * vertical * 0.58
                                     ' Format32bppArgb stores bytes as blue, green, red, alpha, so
                                     ' index is blue and index+2 is red.
                                     buffer(index) = ClampByte(buffer(index) + CInt(85 * amount)) : buffer(index + 1) = ClampByte(buffer(index + 1) + CInt(130 * amount)) : buffer(index + 2) = ClampByte(buffer(index + 2) + CInt(35 * amount))
                                 End Sub)
    End Function
    Private Shared Function QuantumChromatic(source As Bitmap) As Bitmap
        Using working = Copy32(source)
            ' result starts as a copy and output is preloaded from it, so green and alpha, which
            ' the loop never writes, keep their original values.
            Dim result = Copy32(source) : Dim rect = New Rectangle(0, 0, working.Width, working.Height)
            Dim readData = working.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim writeData = result.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
            Try
                Dim readStride As Integer = Math.Abs(readData.Stride), writeStride As Integer = Math.Abs(writeData.Stride)
                Dim input(readStride * working.Height - 1) As Byte, output(writeStride * result.Height - 1) As Byte : Marshal.Copy(readData.Scan0, input, 0, input.Length) : Marshal.Copy(writeData.Scan0, output, 0, output.Length)
                ' Split distance is width\150 clamped to 2..12, e.g. 900 wide gives 6 and 3000
                ' wide gives 12.
                Dim offset As Integer = Math.Max(2, Math.Min(12, working.Width \ 150))
                For y As Integer = 0 To working.Height - 1
                    For x As Integer = 0 To working.Width - 1
                        Dim targetIndex As Integer = y * writeStride + x * 4, redX As Integer = Math.Clamp(x + offset, 0, working.Width - 1), blueX As Integer = Math.Clamp(x - offset, 0, working.Width - 1)
                        ' Red comes from offset pixels to the right and blue from offset pixels to
                        ' the left, clamped at the edges.
                        output(targetIndex + 2) = input(y * readStride + redX * 4 + 2) : output(targetIndex) = input(y * readStride + blueX * 4)
                    Next
                Next
                Marshal.Copy(output, 0, writeData.Scan0, output.Length)
            Finally
                result.UnlockBits(writeData) : working.UnlockBits(readData)
            End Try : Return result
        End Using
    End Function
    Private Shared Function EventHorizon(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source)
        Using g = Graphics.FromImage(bitmap)
            ' radius is used as the diameter: 54% of the shorter side, at least 40, e.g. 1000x800
            ' gives 432 at (284,184).
            g.SmoothingMode = SmoothingMode.HighQuality : Dim radius As Integer = Math.Max(40, CInt(Math.Min(bitmap.Width, bitmap.Height) * 0.54)) : Dim ring = New Rectangle((bitmap.Width - radius) \ 2, (bitmap.Height - radius) \ 2, radius, radius)
            ' The gradient goes from near-opaque black at the centre to fully transparent at the
            ' rim, darkening the middle of the image.
            Using path As New GraphicsPath() : path.AddEllipse(ring) : Using brush As New PathGradientBrush(path) : brush.CenterColor = Color.FromArgb(245, 0, 0, 0) : brush.SurroundColors = {Color.FromArgb(0, 0, 0, 0)} : g.FillEllipse(brush, ring) : End Using : End Using
            Using pen As New Pen(Color.FromArgb(210, 255, 120, 35), Math.Max(3, radius * 0.025F)) : g.DrawEllipse(pen, ring) : End Using
            ' The violet ring is drawn 8 pixels outside the orange one on each side.
            Using pen As New Pen(Color.FromArgb(130, 130, 80, 255), Math.Max(2, radius * 0.04F)) : g.DrawEllipse(pen, Rectangle.Inflate(ring, 8, 8)) : End Using
        End Using : Return bitmap
    End Function
    Private Shared Function SupernovaCore(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source)
        Using g = Graphics.FromImage(bitmap)
            ' The core diameter is 70% of the shorter side, centred.
            g.SmoothingMode = SmoothingMode.HighQuality : Dim radius As Integer = CInt(Math.Min(bitmap.Width, bitmap.Height) * 0.7) : Dim core = New Rectangle((bitmap.Width - radius) \ 2, (bitmap.Height - radius) \ 2, radius, radius)
            Using path As New GraphicsPath() : path.AddEllipse(core) : Using brush As New PathGradientBrush(path) : brush.CenterColor = Color.FromArgb(235, 255, 255, 245) : brush.SurroundColors = {Color.FromArgb(0, 255, 50, 150)} : g.FillEllipse(brush, core) : End Using : End Using
            ' Full-width horizontal and full-height vertical lines, plus one diagonal across the
            ' core's bounding box from top-left to bottom-right; pen width grows with width/900
            ' but stays at least 1.
            Dim center As New Point(bitmap.Width \ 2, bitmap.Height \ 2) : Using pen As New Pen(Color.FromArgb(150, 255, 225, 160), Math.Max(1.0F, bitmap.Width / 900.0F)) : g.DrawLine(pen, 0, center.Y, bitmap.Width, center.Y) : g.DrawLine(pen, center.X, 0, center.X, bitmap.Height) : g.DrawLine(pen, center.X - radius \ 2, center.Y - radius \ 2, center.X + radius \ 2, center.Y + radius \ 2) : End Using
        End Using : Return bitmap
    End Function
    Private Shared Function MeteorShower(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source) : Dim random As New Random(2600105)
        Using g = Graphics.FromImage(bitmap)
            g.SmoothingMode = SmoothingMode.HighQuality
            ' The upper bound is inclusive, so there are max(12, width\120)+1 streaks, e.g. 13 for
            ' a 1200-pixel width.
            For index As Integer = 0 To Math.Max(12, bitmap.Width \ 120)
                ' Start X can lie up to a fifth of the width left of the image, so streaks can
                ' enter from the edge. tail's lower bound never exceeds its upper bound, because
                ' width\40 never exceeds width\12.
                Dim startX As Integer = random.Next(-bitmap.Width \ 5, bitmap.Width), startY As Integer = random.Next(0, Math.Max(1, bitmap.Height * 3 \ 4)), tail As Integer = random.Next(Math.Max(35, bitmap.Width \ 40), Math.Max(55, bitmap.Width \ 12))
                ' Each streak runs down-right with slope 1/3; its alpha and width are drawn from
                ' the same seeded sequence.
                Using pen As New Pen(Color.FromArgb(random.Next(80, 190), 210, 235, 255), CSng(random.NextDouble() * 2.2 + 0.8)) : pen.StartCap = LineCap.Round : pen.EndCap = LineCap.Round : g.DrawLine(pen, startX, startY, startX + tail, startY + tail \ 3) : End Using
            Next
        End Using : Return bitmap
    End Function
    Private Shared Function CosmicDust(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source) : Dim random As New Random(99173)
        Using g = Graphics.FromImage(bitmap)
            g.SmoothingMode = SmoothingMode.HighQuality
            ' Dot count is area/4500 clamped to 120..350000.
            For index As Integer = 0 To CInt(Math.Min(350000L, Math.Max(120L, CLng(bitmap.Width) * bitmap.Height \ 4500L))) - 1
                ' Every third dot is pink and the rest are blue, each with alpha 20..114 and a
                ' size of 0.5..4 pixels.
                Dim size As Single = CSng(0.5 + random.NextDouble() * 3.5), alpha As Integer = random.Next(20, 115), tint As Color = If(index Mod 3 = 0, Color.FromArgb(alpha, 255, 115, 210), Color.FromArgb(alpha, 100, 170, 255))
                Using brush As New SolidBrush(tint) : g.FillEllipse(brush, CSng(random.NextDouble() * bitmap.Width), CSng(random.NextDouble() * bitmap.Height), size, size) : End Using
            Next
        End Using : Return bitmap
    End Function
    Private Shared Function DeepSpaceGrade(source As Bitmap) As Bitmap
        Dim graded = Transform(source, Sub(buffer, index, x, y, w, h)
                                           ' Blue is lifted and red and green reduced: a grey
                                           ' 100,100,100 becomes blue 132, green 92 and red 87.
                                           buffer(index) = ClampByte(CInt(buffer(index) * 1.18) + 14) : buffer(index + 1) = ClampByte(CInt(buffer(index + 1) * .92)) : buffer(index + 2) = ClampByte(CInt(buffer(index + 2) * .82) + 5)
                                       End Sub)
        Using vignette = ImageFilterService.Vignette(graded, 48)
            ' graded is disposed only after Vignette has returned; the vignette result is copied
            ' into a new bitmap before the Using disposes it.
            graded.Dispose() : Return New Bitmap(vignette)
        End Using
    End Function
    Private Shared Function HolographicWave(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index, x, y, w, h)
                                     ' Diagonal bands in which blue adds 0..70 and red 0..60 in
                                     ' opposite phase; at wave 1, blue gains 70, green 32 and red
                                     ' 0.
                                     Dim wave = Math.Sin(x * 0.035 + y * 0.018) : Dim blue = CInt(35 * (wave + 1.0)) : Dim red = CInt(30 * (1.0 - wave))
                                     buffer(index) = ClampByte(buffer(index) + blue) : buffer(index + 1) = ClampByte(buffer(index + 1) + CInt(blue * .45)) : buffer(index + 2) = ClampByte(buffer(index + 2) + red)
                                 End Sub)
    End Function
    Private Shared Function PulsarRings(source As Bitmap) As Bitmap
        Dim bitmap = Copy32(source)
        Using g = Graphics.FromImage(bitmap)
            ' maxRadius is half the shorter side, at least 24.
            g.SmoothingMode = SmoothingMode.HighQuality : Dim centerX As Integer = bitmap.Width \ 2, centerY As Integer = bitmap.Height \ 2, maxRadius As Integer = Math.Max(24, Math.Min(bitmap.Width, bitmap.Height) \ 2)
            ' For 1000x800, maxRadius is 400, the first ring is 50 and the step is 44, giving 8
            ' rings from 50 to 358.
            For radius As Integer = Math.Max(18, maxRadius \ 8) To maxRadius Step Math.Max(16, maxRadius \ 9)
                ' Alpha fades outward, 150 at radius 50 when maxRadius is 400, never below 25.
                ' Colour alternates cyan and pink on the parity of radius\(maxRadius\9), so radius
                ' 50 is pink and 94 is cyan.
                Dim alpha As Integer = Math.Max(25, 165 - CInt(radius / maxRadius * 120.0)), tint As Color = If((radius \ Math.Max(1, maxRadius \ 9)) Mod 2 = 0, Color.FromArgb(alpha, 65, 220, 255), Color.FromArgb(alpha, 255, 75, 215))
                Using pen As New Pen(tint, Math.Max(1.2F, maxRadius / 260.0F)) : g.DrawEllipse(pen, centerX - radius, centerY - radius, radius * 2, radius * 2) : End Using
            Next
        End Using : Return bitmap
    End Function
    Private Shared Function CelestialPrism(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index, x, y, w, h)
                                     ' Two independent sine fields, each scaled to 0..1, with
                                     ' different directions and a phase offset.
                                     Dim first = (Math.Sin(x * 0.022 + y * 0.009) + 1.0) / 2.0 : Dim second = (Math.Sin(y * 0.028 - x * 0.012 + 2.1) + 1.0) / 2.0
                                     ' Blue and red use first and 1-first, so where one is strong
                                     ' the other is weak; green follows the second field.
                                     buffer(index) = ClampByte(buffer(index) + CInt(55 * first)) : buffer(index + 1) = ClampByte(buffer(index + 1) + CInt(38 * second)) : buffer(index + 2) = ClampByte(buffer(index + 2) + CInt(52 * (1.0 - first)))
                                 End Sub)
    End Function
    ''' <summary>
    ''' Draws count dots onto the given bitmap in place; a count of zero or less draws nothing. The
    ''' same seed and size always repeat the same pattern.
    ''' </summary>
    Private Shared Sub AddStars(bitmap As Bitmap, count As Integer, seed As Integer)
        Dim random As New Random(seed)
        Using g = Graphics.FromImage(bitmap)
            g.SmoothingMode = SmoothingMode.HighQuality
            For index As Integer = 0 To count - 1
                ' Sizes range from 0.6 to 3.8 pixels and alpha from 90 to 255.
                Dim x As Single = CSng(random.NextDouble() * bitmap.Width), y As Single = CSng(random.NextDouble() * bitmap.Height), size As Single = CSng(0.6 + random.NextDouble() * 3.2), alpha As Integer = random.Next(90, 256)
                Using brush As New SolidBrush(Color.FromArgb(alpha, 235, 242, 255)) : g.FillEllipse(brush, x, y, size, size) : End Using
                ' Only stars larger than 2.6 pixels get cross-shaped flare lines, about five times
                ' their size.
                If size > 2.6F Then
                    Using pen As New Pen(Color.FromArgb(Math.Min(220, alpha), 220, 230, 255), 0.8F) : g.DrawLine(pen, x - size * 2.2F, y + size / 2.0F, x + size * 2.8F, y + size / 2.0F) : g.DrawLine(pen, x + size / 2.0F, y - size * 2.2F, x + size / 2.0F, y + size * 2.8F) : End Using
                End If
            Next
        End Using
    End Sub
    Private Shared Function Copy32(source As Bitmap) As Bitmap
        Dim result = New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        ' SourceCopy writes source alpha as it is instead of blending onto transparent black, and
        ' the rectangle keeps the copy at the source's pixel size.
        Using g = Graphics.FromImage(result) : g.CompositingMode = CompositingMode.SourceCopy : g.DrawImage(source, New Rectangle(0, 0, result.Width, result.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel) : End Using : Return result
    End Function
    ''' <summary>
    ''' The callback receives the buffer, the index of the pixel's blue byte, x, y, width and
    ''' height, and edits the buffer in place. Pixels are visited row by row on a fresh copy.
    ''' </summary>
    Private Shared Function Transform(source As Bitmap, operation As Action(Of Byte(), Integer, Integer, Integer, Integer, Integer)) As Bitmap
        Dim bitmap = Copy32(source)
        Dim rect = New Rectangle(0, 0, bitmap.Width, bitmap.Height) : Dim data = bitmap.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Try
            Dim stride As Integer = Math.Abs(data.Stride) : Dim pixels(stride * bitmap.Height - 1) As Byte : Marshal.Copy(data.Scan0, pixels, 0, pixels.Length)
            For y As Integer = 0 To bitmap.Height - 1
                For x As Integer = 0 To bitmap.Width - 1
                    operation(pixels, y * stride + x * 4, x, y, bitmap.Width, bitmap.Height)
                Next
            Next
            Marshal.Copy(pixels, 0, data.Scan0, pixels.Length)
        Finally : bitmap.UnlockBits(data) : End Try : Return bitmap
    End Function
    Private Shared Function ClampByte(value As Integer) As Byte
        ' Saturates instead of letting CByte throw OverflowException: 300 becomes 255 and -5
        ' becomes 0.
        Return CByte(Math.Clamp(value, 0, 255))
    End Function
End Class

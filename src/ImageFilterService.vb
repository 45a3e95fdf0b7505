Option Strict On
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' The raster filters of the adjustment, filter and creative menus, the batch processor and the
''' effect services. Each call returns a new 32bpp bitmap of the source's size that the caller
''' must dispose; the source is never written to. Every filter keeps each pixel's alpha except
''' Blur, which blurs alpha too. No state is shared, so filters may run on worker threads.
''' </summary>
Public NotInheritable Class ImageFilterService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Stretches each colour channel so that its darkest and brightest 0.5% of opaque pixels
    ''' reach 0 and 255. Example: a channel spanning 40..200 maps 40 to 0 and 200 to 255.
    ''' </summary>
    Public Shared Function SmartAutoTone(source As Bitmap) As Bitmap
        Dim pixels = ReadPixels(source)
        Dim luts(2)() As Byte
        For channel = 0 To 2
            Dim offset = channel
            luts(channel) = StretchLut(Histogram(pixels, Function(p, i) p(i + offset)))
        Next
        Return MapChannels(source, pixels, Function(value, channel) luts(channel)(value))
    End Function

    ''' <summary>
    ''' Stretches luminance with one curve for all channels, so hues stay, then adds 15% saturation.
    ''' </summary>
    Public Shared Function AutoEnhance(source As Bitmap) As Bitmap
        Dim pixels = ReadPixels(source)
        Dim lut = StretchLut(Histogram(pixels, Function(p, i) Luminance(p, i)))
        Using stretched = MapChannels(source, pixels, Function(value, channel) lut(value))
            Return Saturation(stretched, 15)
        End Using
    End Function

    Public Shared Function Grayscale(source As Bitmap) As Bitmap
        Return MapPixels(source, Sub(p, i)
                                     Dim l = Luminance(p, i)
                                     p(i) = l : p(i + 1) = l : p(i + 2) = l
                                 End Sub)
    End Function

    Public Shared Function Sepia(source As Bitmap) As Bitmap
        Return MapPixels(source, Sub(p, i)
                                     Dim r As Double = p(i + 2), g As Double = p(i + 1), b As Double = p(i)
                                     p(i + 2) = ToByte(r * 0.393 + g * 0.769 + b * 0.189)
                                     p(i + 1) = ToByte(r * 0.349 + g * 0.686 + b * 0.168)
                                     p(i) = ToByte(r * 0.272 + g * 0.534 + b * 0.131)
                                 End Sub)
    End Function

    Public Shared Function Invert(source As Bitmap) As Bitmap
        Return MapChannels(source, Function(value, channel) CByte(255 - value))
    End Function

    ''' <summary>
    ''' Gamma above 1 brightens the midtones: with gamma 2, value 64 becomes 255 * (64/255)^0.5 = 128.
    ''' </summary>
    Public Shared Function Gamma(source As Bitmap, gammaValue As Double) As Bitmap
        Dim lut = BuildLut(Function(v) 255.0 * Math.Pow(v / 255.0, 1.0 / Math.Max(0.01, gammaValue)))
        Return MapChannels(source, Function(value, channel) lut(value))
    End Function

    ''' <summary>
    ''' Both values run from -100 to 100. Brightness adds up to 255 levels; contrast scales the
    ''' distance from mid-grey by ((100 + contrast) / 100)².
    ''' </summary>
    Public Shared Function BrightnessContrast(source As Bitmap, brightness As Integer, contrast As Integer) As Bitmap
        Dim factor = Math.Pow((100.0 + Math.Clamp(contrast, -100, 100)) / 100.0, 2.0)
        Dim offset = Math.Clamp(brightness, -100, 100) * 2.55
        Dim lut = BuildLut(Function(v) (v - 128.0) * factor + 128.0 + offset)
        Return MapChannels(source, Function(value, channel) lut(value))
    End Function

    ''' <summary>
    ''' Leaves exactly the given number of evenly spaced levels per channel (2 to 256).
    ''' </summary>
    Public Shared Function Posterize(source As Bitmap, levels As Integer) As Bitmap
        Dim stepSize = 255.0 / (Math.Clamp(levels, 2, 256) - 1)
        Dim lut = BuildLut(Function(v) Math.Round(v / stepSize) * stepSize)
        Return MapChannels(source, Function(value, channel) lut(value))
    End Function

    ''' <summary>
    ''' Amount is a percent change: -100 gives grey, 100 doubles each channel's distance from grey.
    ''' </summary>
    Public Shared Function Saturation(source As Bitmap, amount As Integer) As Bitmap
        Dim scale = 1.0 + Math.Clamp(amount, -100, 100) / 100.0
        Return MapPixels(source, Sub(p, i) Saturate(p, i, scale))
    End Function

    Public Shared Function Threshold(source As Bitmap, level As Integer) As Bitmap
        Return MapPixels(source, Sub(p, i)
                                     Dim v = If(Luminance(p, i) >= level, CByte(255), CByte(0))
                                     p(i) = v : p(i + 1) = v : p(i + 2) = v
                                 End Sub)
    End Function

    Public Shared Function Solarize(source As Bitmap, thresholdLevel As Integer) As Bitmap
        Return MapChannels(source, Function(value, channel) If(value > thresholdLevel, CByte(255 - value), value))
    End Function

    ''' <summary>
    ''' An S-curve: positive amounts darken shadows and brighten highlights, negative ones flatten.
    ''' y = x - a·sin(2πx)/2π stays monotonic for |a| ≤ 1.
    ''' </summary>
    Public Shared Function ToneCurve(source As Bitmap, amount As Integer) As Bitmap
        Dim a = Math.Clamp(amount, -100, 100) / 100.0
        Dim lut = BuildLut(Function(v)
                               Dim x = v / 255.0
                               Return 255.0 * (x - a * Math.Sin(2.0 * Math.PI * x) / (2.0 * Math.PI))
                           End Function)
        Return MapChannels(source, Function(value, channel) lut(value))
    End Function

    ''' <summary>
    ''' Each value runs from -100 to 100 and shifts its channel by up to 50 levels: cyan-red moves
    ''' red, magenta-green moves green and yellow-blue moves blue.
    ''' </summary>
    Public Shared Function ColorBalance(source As Bitmap, cyanRed As Integer, magentaGreen As Integer, yellowBlue As Integer) As Bitmap
        Dim shifts = {yellowBlue * 0.5, magentaGreen * 0.5, cyanRed * 0.5}
        Return MapChannels(source, Function(value, channel) ToByte(value + shifts(channel)))
    End Function

    ''' <summary>
    ''' Lifts dark tones by up to half of the shadow amount and pulls bright tones down by up to
    ''' half of the highlight amount (both 0 to 100), weighted by the pixel's luminance.
    ''' </summary>
    Public Shared Function ShadowsHighlights(source As Bitmap, shadowLift As Integer, highlightRecovery As Integer) As Bitmap
        Return MapPixels(source, Sub(p, i)
                                     Dim l = Luminance(p, i) / 255.0
                                     Dim shift = 127.5 * (shadowLift / 100.0 * (1.0 - l) * (1.0 - l) - highlightRecovery / 100.0 * l * l)
                                     For c = 0 To 2
                                         p(i + c) = ToByte(p(i + c) + shift)
                                     Next
                                 End Sub)
    End Function

    ''' <summary>
    ''' Exposure ±100 is ±2 stops; temperature ±100 warms or cools by 30 levels; tint ±100 moves
    ''' green by 30 levels (positive is magenta); vibrance (-100 to 200) saturates dull colours more
    ''' than saturated ones.
    ''' </summary>
    Public Shared Function AdvancedColor(source As Bitmap, exposure As Integer, temperature As Integer, tint As Integer, vibrance As Integer) As Bitmap
        Dim gain = Math.Pow(2.0, exposure / 50.0)
        Return MapPixels(source, Sub(p, i)
                                     p(i + 2) = ToByte(p(i + 2) * gain + temperature * 0.3)
                                     p(i + 1) = ToByte(p(i + 1) * gain - tint * 0.3)
                                     p(i) = ToByte(p(i) * gain - temperature * 0.3)
                                     Dim high = Math.Max(p(i), Math.Max(p(i + 1), p(i + 2)))
                                     Dim low = Math.Min(p(i), Math.Min(p(i + 1), p(i + 2)))
                                     Dim currentSaturation = If(high = 0, 0.0, (high - low) / CDbl(high))
                                     Saturate(p, i, 1.0 + vibrance / 100.0 * (1.0 - currentSaturation))
                                 End Sub)
    End Function

    ''' <summary>
    ''' Pixels within the RGB distance tolerance of sourceColor take targetColor, keeping their
    ''' own difference from sourceColor so that shading survives.
    ''' </summary>
    Public Shared Function ReplaceColor(source As Bitmap, sourceColor As Color, targetColor As Color, tolerance As Integer) As Bitmap
        Dim from = {sourceColor.B, sourceColor.G, sourceColor.R}
        Dim [to] = {targetColor.B, targetColor.G, targetColor.R}
        Return MapPixels(source, Sub(p, i)
                                     Dim distance = 0.0
                                     For c = 0 To 2
                                         distance += CDbl(p(i + c) - CInt(from(c))) ^ 2
                                     Next
                                     If Math.Sqrt(distance) > tolerance Then Return
                                     For c = 0 To 2
                                         p(i + c) = ToByte(CInt([to](c)) + p(i + c) - CInt(from(c)))
                                     Next
                                 End Sub)
    End Function

    ''' <summary>
    ''' Maps luminance onto shadowColor..highlightColor, with the midpoint (10 to 90 percent) as
    ''' the luminance that lands halfway, blended over the source by intensity percent.
    ''' </summary>
    Public Shared Function GradientMap(source As Bitmap, shadowColor As Color, highlightColor As Color, midpoint As Integer, intensity As Integer) As Bitmap
        Dim m = Math.Clamp(midpoint, 1, 99) / 100.0
        Dim k = Math.Clamp(intensity, 0, 100) / 100.0
        Dim low = {shadowColor.B, shadowColor.G, shadowColor.R}
        Dim high = {highlightColor.B, highlightColor.G, highlightColor.R}
        Return MapPixels(source, Sub(p, i)
                                     Dim l = Luminance(p, i) / 255.0
                                     Dim t = If(l < m, 0.5 * l / m, 0.5 + 0.5 * (l - m) / (1.0 - m))
                                     For c = 0 To 2
                                         Dim mapped = low(c) + (CInt(high(c)) - low(c)) * t
                                         p(i + c) = ToByte(p(i + c) + (mapped - p(i + c)) * k)
                                     Next
                                 End Sub)
    End Function

    ''' <summary>
    ''' Darkens towards the corners: strength percent of the light is taken at the corners, and the
    ''' loss grows with the square of the distance from the centre.
    ''' </summary>
    Public Shared Function Vignette(source As Bitmap, strength As Integer) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim k = Math.Clamp(strength, 0, 100) / 100.0
        Return MapPositions(source, Sub(p, i, x, y)
                                        Dim dx = (x + 0.5 - w / 2.0) / (w / 2.0), dy = (y + 0.5 - h / 2.0) / (h / 2.0)
                                        Dim factor = 1.0 - k * Math.Min(1.0, (dx * dx + dy * dy) / 2.0)
                                        For c = 0 To 2
                                            p(i + c) = ToByte(p(i + c) * factor)
                                        Next
                                    End Sub)
    End Function

    ''' <summary>
    ''' Adds monochrome noise of up to amount percent of 64 levels. The generator is seeded from the
    ''' image size, so the same image always gets the same grain.
    ''' </summary>
    Public Shared Function FilmGrain(source As Bitmap, amount As Integer) As Bitmap
        Dim random As New Random(source.Width * 7919 + source.Height)
        Dim spread = Math.Clamp(amount, 0, 100) / 100.0 * 64.0
        Return MapPixels(source, Sub(p, i)
                                     Dim noise = (random.NextDouble() * 2.0 - 1.0) * spread
                                     For c = 0 To 2
                                         p(i + c) = ToByte(p(i + c) + noise)
                                     Next
                                 End Sub)
    End Function

    ''' <summary>
    ''' Red is taken offset pixels to the right and blue offset pixels to the left, clamped at the
    ''' edges.
    ''' </summary>
    Public Shared Function ChromaticAberration(source As Bitmap, offset As Integer) As Bitmap
        Dim pixels = ReadPixels(source)
        Dim w = source.Width
        Return MapPositions(source, Sub(p, i, x, y)
                                        p(i + 2) = pixels((y * w + Math.Min(w - 1, x + offset)) * 4 + 2)
                                        p(i) = pixels((y * w + Math.Max(0, x - offset)) * 4)
                                    End Sub)
    End Function

    ''' <summary>
    ''' A box blur over (2·radius+1)² pixels on premultiplied colour, so alpha is blurred too and
    ''' transparent pixels add no colour of their own.
    ''' </summary>
    Public Shared Function Blur(source As Bitmap, radius As Integer) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim pixels = ReadPixels(source)
        Dim values(pixels.Length - 1) As Double
        For i = 0 To pixels.Length - 1 Step 4
            Dim a = pixels(i + 3) / 255.0
            values(i) = pixels(i) * a : values(i + 1) = pixels(i + 1) * a : values(i + 2) = pixels(i + 2) * a : values(i + 3) = pixels(i + 3)
        Next
        values = BoxPass(BoxPass(values, w, h, Math.Max(0, radius), True), w, h, Math.Max(0, radius), False)
        For i = 0 To pixels.Length - 1 Step 4
            Dim a = values(i + 3)
            pixels(i + 3) = ToByte(a)
            For c = 0 To 2
                pixels(i + c) = If(a < 0.5, CByte(0), ToByte(values(i + c) * 255.0 / a))
            Next
        Next
        Return WritePixels(w, h, pixels)
    End Function

    Public Shared Function Sharpen(source As Bitmap) As Bitmap
        Return Convolve(source, {0, -1, 0, -1, 5, -1, 0, -1, 0}, 0)
    End Function

    Public Shared Function Emboss(source As Bitmap) As Bitmap
        Using gray = Grayscale(source)
            Return Convolve(gray, {-1, -1, 0, -1, 0, 1, 0, 1, 1}, 128)
        End Using
    End Function

    ''' <summary>
    ''' Sobel edges as grey levels on black: flat areas give 0 and strong edges approach 255.
    ''' </summary>
    Public Shared Function EdgeDetect(source As Bitmap) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim pixels = ReadPixels(source)
        Dim lum(w * h - 1) As Double
        For n = 0 To lum.Length - 1
            lum(n) = Luminance(pixels, n * 4)
        Next
        Return MapPositions(source, Sub(p, i, x, y)
                                        Dim at = Function(dx As Integer, dy As Integer) lum(Math.Clamp(y + dy, 0, h - 1) * w + Math.Clamp(x + dx, 0, w - 1))
                                        Dim gx = at(1, -1) + 2 * at(1, 0) + at(1, 1) - at(-1, -1) - 2 * at(-1, 0) - at(-1, 1)
                                        Dim gy = at(-1, 1) + 2 * at(0, 1) + at(1, 1) - at(-1, -1) - 2 * at(0, -1) - at(1, -1)
                                        Dim v = ToByte(Math.Sqrt(gx * gx + gy * gy))
                                        p(i) = v : p(i + 1) = v : p(i + 2) = v
                                    End Sub)
    End Function

    ''' <summary>
    ''' A 3×3 median of each colour channel.
    ''' </summary>
    Public Shared Function NoiseReduction(source As Bitmap) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim pixels = ReadPixels(source)
        Return MapPositions(source, Sub(p, i, x, y)
                                        Dim window(8) As Byte
                                        For c = 0 To 2
                                            Dim n = 0
                                            For dy = -1 To 1
                                                For dx = -1 To 1
                                                    window(n) = pixels((Math.Clamp(y + dy, 0, h - 1) * w + Math.Clamp(x + dx, 0, w - 1)) * 4 + c)
                                                    n += 1
                                                Next
                                            Next
                                            Array.Sort(window)
                                            p(i + c) = window(4)
                                        Next
                                    End Sub)
    End Function

    ''' <summary>
    ''' Adds amount percent of the difference between the source and a radius-2 blur.
    ''' </summary>
    Public Shared Function UnsharpMask(source As Bitmap, amount As Integer) As Bitmap
        Return AddDetail(source, 2, amount / 100.0)
    End Function

    ''' <summary>
    ''' Local contrast: adds amount percent of the difference from a wide (radius 8) blur.
    ''' </summary>
    Public Shared Function Clarity(source As Bitmap, amount As Integer) As Bitmap
        Return AddDetail(source, 8, amount / 100.0)
    End Function

    ''' <summary>
    ''' A per-pixel dark-channel dehaze with white haze: the darkest channel estimates the haze,
    ''' which is removed by amount percent (transmission never below 0.1).
    ''' </summary>
    Public Shared Function Dehaze(source As Bitmap, amount As Integer) As Bitmap
        Dim k = Math.Clamp(amount, 0, 100) / 100.0
        Return MapPixels(source, Sub(p, i)
                                     Dim dark = Math.Min(p(i), Math.Min(p(i + 1), p(i + 2))) / 255.0
                                     Dim transmission = Math.Max(0.1, 1.0 - 0.95 * k * dark)
                                     For c = 0 To 2
                                         p(i + c) = ToByte((p(i + c) - 255.0) / transmission + 255.0)
                                     Next
                                 End Sub)
    End Function

    ''' <summary>
    ''' Replaces each square cell with the alpha-weighted average colour of its pixels.
    ''' </summary>
    Public Shared Function Pixelate(source As Bitmap, cellSize As Integer) As Bitmap
        Dim averages = CellAverages(source, cellSize)
        Dim cell = Math.Max(1, cellSize)
        Return MapPositions(source, Sub(p, i, x, y)
                                        Dim average = averages(y \ cell)(x \ cell)
                                        p(i) = average.B : p(i + 1) = average.G : p(i + 2) = average.R
                                    End Sub)
    End Function

    ''' <summary>
    ''' A dot per cell in the cell's average colour on white; the darker the cell, the larger the
    ''' dot, and a black cell is covered entirely.
    ''' </summary>
    Public Shared Function Halftone(source As Bitmap, cellSize As Integer) As Bitmap
        Dim averages = CellAverages(source, cellSize)
        Dim cell = Math.Max(1, cellSize)
        Return MapPositions(source, Sub(p, i, x, y)
                                        Dim average = averages(y \ cell)(x \ cell)
                                        Dim darkness = 1.0 - (average.R * 0.299 + average.G * 0.587 + average.B * 0.114) / 255.0
                                        Dim radius = cell / Math.Sqrt(2.0) * Math.Sqrt(darkness)
                                        Dim dx = (x Mod cell) + 0.5 - cell / 2.0, dy = (y Mod cell) + 0.5 - cell / 2.0
                                        Dim inside = dx * dx + dy * dy <= radius * radius
                                        p(i) = If(inside, average.B, CByte(255)) : p(i + 1) = If(inside, average.G, CByte(255)) : p(i + 2) = If(inside, average.R, CByte(255))
                                    End Sub)
    End Function

    ''' <summary>
    ''' Glow from the bright parts: levels above 180 are blurred (radius 6) and screened over the
    ''' source at strength percent.
    ''' </summary>
    Public Shared Function Bloom(source As Bitmap, strength As Integer) As Bitmap
        Dim k = Math.Clamp(strength, 0, 100) / 100.0
        Using bright = MapChannels(source, Function(value, channel) ToByte((value - 180) * 255.0 / 75.0)), glow = Blur(bright, 6)
            Dim glowPixels = ReadPixels(glow)
            Return MapPixels(source, Sub(p, i)
                                         For c = 0 To 2
                                             Dim screen = 255.0 - (255.0 - p(i + c)) * (255.0 - glowPixels(i + c) * k) / 255.0
                                             p(i + c) = ToByte(screen)
                                         Next
                                     End Sub)
        End Using
    End Function

    Private Shared Function AddDetail(source As Bitmap, radius As Integer, amount As Double) As Bitmap
        Using blurred = Blur(source, radius)
            Dim blurPixels = ReadPixels(blurred)
            Return MapPixels(source, Sub(p, i)
                                         For c = 0 To 2
                                             p(i + c) = ToByte(p(i + c) + (CInt(p(i + c)) - blurPixels(i + c)) * amount)
                                         Next
                                     End Sub)
        End Using
    End Function

    Private Shared Function Convolve(source As Bitmap, kernel As Integer(), offset As Integer) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim pixels = ReadPixels(source)
        Return MapPositions(source, Sub(p, i, x, y)
                                        For c = 0 To 2
                                            Dim sum = offset
                                            For k = 0 To 8
                                                sum += kernel(k) * pixels((Math.Clamp(y + k \ 3 - 1, 0, h - 1) * w + Math.Clamp(x + k Mod 3 - 1, 0, w - 1)) * 4 + c)
                                            Next
                                            p(i + c) = CByte(Math.Clamp(sum, 0, 255))
                                        Next
                                    End Sub)
    End Function

    Private Shared Function CellAverages(source As Bitmap, cellSize As Integer) As Color()()
        Dim w = source.Width, h = source.Height, cell = Math.Max(1, cellSize)
        Dim pixels = ReadPixels(source)
        Dim rows((h - 1) \ cell)() As Color
        For cy = 0 To rows.Length - 1
            rows(cy) = New Color((w - 1) \ cell) {}
            For cx = 0 To rows(cy).Length - 1
                Dim sums(3) As Double
                For y = cy * cell To Math.Min(h, (cy + 1) * cell) - 1
                    For x = cx * cell To Math.Min(w, (cx + 1) * cell) - 1
                        Dim i = (y * w + x) * 4, a = pixels(i + 3) + 1.0
                        sums(0) += pixels(i) * a : sums(1) += pixels(i + 1) * a : sums(2) += pixels(i + 2) * a : sums(3) += a
                    Next
                Next
                rows(cy)(cx) = Color.FromArgb(ToByte(sums(2) / sums(3)), ToByte(sums(1) / sums(3)), ToByte(sums(0) / sums(3)))
            Next
        Next
        Return rows
    End Function

    Private Shared Function BoxPass(values As Double(), w As Integer, h As Integer, radius As Integer, horizontal As Boolean) As Double()
        Dim result(values.Length - 1) As Double
        Dim lines = If(horizontal, h, w), length = If(horizontal, w, h)
        For line = 0 To lines - 1
            For c = 0 To 3
                Dim sum = 0.0
                For k = -radius To radius
                    sum += values(Index(line, Math.Clamp(k, 0, length - 1), w, horizontal) + c)
                Next
                For n = 0 To length - 1
                    result(Index(line, n, w, horizontal) + c) = sum / (2 * radius + 1)
                    sum += values(Index(line, Math.Min(length - 1, n + radius + 1), w, horizontal) + c) - values(Index(line, Math.Max(0, n - radius), w, horizontal) + c)
                Next
            Next
        Next
        Return result
    End Function

    Private Shared Function Index(line As Integer, n As Integer, w As Integer, horizontal As Boolean) As Integer
        Return If(horizontal, line * w + n, n * w + line) * 4
    End Function

    Private Shared Sub Saturate(p As Byte(), i As Integer, scale As Double)
        Dim l As Double = Luminance(p, i)
        For c = 0 To 2
            p(i + c) = ToByte(l + (p(i + c) - l) * scale)
        Next
    End Sub

    Private Shared Function Histogram(pixels As Byte(), value As Func(Of Byte(), Integer, Byte)) As Integer()
        Dim counts(255) As Integer
        For i = 0 To pixels.Length - 1 Step 4
            If pixels(i + 3) > 0 Then counts(value(pixels, i)) += 1
        Next
        Return counts
    End Function

    Private Shared Function StretchLut(counts As Integer()) As Byte()
        Dim total = counts.Sum(), clip = total \ 200
        Dim low = 0, high = 255, seen = 0
        While low < 255 AndAlso seen + counts(low) <= clip
            seen += counts(low) : low += 1
        End While
        seen = 0
        While high > 0 AndAlso seen + counts(high) <= clip
            seen += counts(high) : high -= 1
        End While
        If high <= low Then Return BuildLut(Function(v) v)
        Return BuildLut(Function(v) (v - low) * 255.0 / (high - low))
    End Function

    Private Shared Function BuildLut(curve As Func(Of Double, Double)) As Byte()
        Dim lut(255) As Byte
        For v = 0 To 255
            lut(v) = ToByte(curve(v))
        Next
        Return lut
    End Function

    Private Shared Function Luminance(p As Byte(), i As Integer) As Byte
        Return ToByte(p(i + 2) * 0.299 + p(i + 1) * 0.587 + p(i) * 0.114)
    End Function

    Private Shared Function ToByte(value As Double) As Byte
        Return CByte(Math.Clamp(Math.Round(value), 0.0, 255.0))
    End Function

    Private Shared Function MapChannels(source As Bitmap, map As Func(Of Byte, Integer, Byte)) As Bitmap
        Return MapChannels(source, ReadPixels(source), map)
    End Function

    ''' <summary>
    ''' Applies map to the blue (0), green (1) and red (2) byte of every pixel; alpha is kept.
    ''' </summary>
    Private Shared Function MapChannels(source As Bitmap, pixels As Byte(), map As Func(Of Byte, Integer, Byte)) As Bitmap
        For i = 0 To pixels.Length - 1 Step 4
            For c = 0 To 2
                pixels(i + c) = map(pixels(i + c), c)
            Next
        Next
        Return WritePixels(source.Width, source.Height, pixels)
    End Function

    Private Shared Function MapPixels(source As Bitmap, operation As Action(Of Byte(), Integer)) As Bitmap
        Return MapPositions(source, Sub(p, i, x, y) operation(p, i))
    End Function

    ''' <summary>
    ''' Runs operation on a copy of the pixels, in BGRA order, with the offset of each pixel's blue
    ''' byte and its position.
    ''' </summary>
    Private Shared Function MapPositions(source As Bitmap, operation As Action(Of Byte(), Integer, Integer, Integer)) As Bitmap
        Dim pixels = ReadPixels(source)
        For y = 0 To source.Height - 1
            For x = 0 To source.Width - 1
                operation(pixels, (y * source.Width + x) * 4, x, y)
            Next
        Next
        Return WritePixels(source.Width, source.Height, pixels)
    End Function

    ''' <summary>
    ''' The pixels of any bitmap as packed BGRA bytes, 4 per pixel with no row padding.
    ''' </summary>
    Private Shared Function ReadPixels(source As Bitmap) As Byte()
        Using copy As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(copy)
                g.CompositingMode = Drawing2D.CompositingMode.SourceCopy
                g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height))
            End Using
            Dim data = copy.LockBits(New Rectangle(0, 0, copy.Width, copy.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Try
                Dim pixels(copy.Width * copy.Height * 4 - 1) As Byte
                For y = 0 To copy.Height - 1
                    Marshal.Copy(data.Scan0 + y * data.Stride, pixels, y * copy.Width * 4, copy.Width * 4)
                Next
                Return pixels
            Finally
                copy.UnlockBits(data)
            End Try
        End Using
    End Function

    Private Shared Function WritePixels(width As Integer, height As Integer, pixels As Byte()) As Bitmap
        Dim result As New Bitmap(width, height, PixelFormat.Format32bppArgb)
        Dim data = result.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Try
            For y = 0 To height - 1
                Marshal.Copy(pixels, y * width * 4, data.Scan0 + y * data.Stride, width * 4)
            Next
        Finally
            result.UnlockBits(data)
        End Try
        Return result
    End Function
End Class

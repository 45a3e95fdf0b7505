' Applies a named colour-grading preset to a bitmap and returns a new bitmap. Apply maps each name
' in EffectNames to a pipeline. A pipeline either chains ImageFilterService calls or runs a
' per-pixel routine through Transform, which copies the image to 32bpp, locks it, hands each
' pixel's byte offset to a lambda and writes the buffer back. Grade and GradeChannel hold the
' shared contrast-scale-offset formula that most presets use. Intermediate bitmaps are disposed
' through Using blocks, and the caller owns the result.
Option Strict On
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public NotInheritable Class LegendaryEffectService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each get builds a fresh array, so callers may change it freely. Every entry has a matching
    ''' Case label in Apply, and any name added here needs one there too.
    ''' </summary>
    Public Shared ReadOnly Property EffectNames As String()
        Get
            Return New String() _
            {
                "Legendary Gold",
                "Cinematic Gold",
                "Teal & Orange",
                "Midnight Noir",
                "Dream Bloom",
                "Neon Pulse",
                "Retro Chrome",
                "Matte Film",
                "HDR Legend",
                "Infrared Vision",
                "Comic Ink",
                "Arctic Glass",
                "Inferno Grade",
                "Emerald Dream",
                "Royal Purple",
                "Platinum Mono",
                "Rose Gold",
                "Cyberpunk City",
                "Sapphire Night",
                "Bronze Age",
                "Vaporwave Legend",
                "Lunar Silver",
                "Desert Heat",
                "Oceanic Cinema"
            }
        End Get
    End Property

    ''' <summary>
    ''' Names are matched against the literal Case labels, and a Nothing name falls through to Case
    ''' Else. Returning inside a Using is sound for the Grade-based cases because Transform builds
    ''' its own copy before the intermediate is disposed.
    ''' </summary>
    Public Shared Function Apply(effectName As String, source As Bitmap) As Bitmap
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))

        Select Case effectName
            Case "Legendary Gold"
                ' Grade takes blue first because Format32bppArgb stores blue at byte 0. This
                ' preset lifts blue and cuts red.
                Return Grade(source, blueScale:=1.12F, greenScale:=0.97F, redScale:=0.72F, blueOffset:=18, greenOffset:=8, redOffset:=-8, contrastScale:=1.08F)
            Case "Cinematic Gold"
                Using warmedSource As Bitmap = ImageFilterService.BrightnessContrast(source, -2, 18)
                    Return Grade(warmedSource, blueScale:=1.16F, greenScale:=1.02F, redScale:=0.82F, blueOffset:=12, greenOffset:=4, redOffset:=-5, contrastScale:=1.02F)
                End Using
            Case "Teal & Orange"
                Return TealOrange(source)
            Case "Midnight Noir"
                Using grayscale As Bitmap = ImageFilterService.Grayscale(source)
                    Return ImageFilterService.BrightnessContrast(grayscale, -8, 34)
                End Using
            Case "Dream Bloom"
                Return DreamBloom(source)
            Case "Neon Pulse"
                Return NeonPulse(source)
            Case "Retro Chrome"
                Using warmedSource As Bitmap = ImageFilterService.Posterize(source, 7)
                    Return Grade(warmedSource, blueScale:=1.13F, greenScale:=0.94F, redScale:=1.18F, blueOffset:=4, greenOffset:=-2, redOffset:=8, contrastScale:=1.08F)
                End Using
            Case "Matte Film"
                Return MatteFilm(source)
            Case "HDR Legend"
                Using sharpened As Bitmap = ImageFilterService.Sharpen(source)
                    Using saturated As Bitmap = ImageFilterService.Saturation(sharpened, 24)
                        Return ImageFilterService.BrightnessContrast(saturated, 2, 20)
                    End Using
                End Using
            Case "Infrared Vision"
                Return Infrared(source)
            Case "Comic Ink"
                Return ComicInk(source)
            Case "Arctic Glass"
                Using smoothed As Bitmap = ImageFilterService.Blur(source, 2)
                    Return Grade(smoothed, blueScale:=1.12F, greenScale:=1.06F, redScale:=0.82F, blueOffset:=16, greenOffset:=10, redOffset:=-6, contrastScale:=1.04F)
                End Using
            Case "Inferno Grade"
                Return Grade(source, blueScale:=0.62F, greenScale:=0.82F, redScale:=1.28F, blueOffset:=-12, greenOffset:=8, redOffset:=25, contrastScale:=1.06F)
            Case "Emerald Dream"
                Return Grade(source, blueScale:=0.86F, greenScale:=1.19F, redScale:=0.8F, blueOffset:=-3, greenOffset:=14, redOffset:=-5, contrastScale:=1.02F)
            Case "Royal Purple"
                Return Grade(source, blueScale:=1.22F, greenScale:=0.78F, redScale:=1.14F, blueOffset:=15, greenOffset:=-6, redOffset:=12, contrastScale:=1.06F)
            Case "Platinum Mono"
                Using grayscale As Bitmap = ImageFilterService.Grayscale(source)
                    Return Grade(grayscale, blueScale:=1.04F, greenScale:=1.04F, redScale:=1.04F, blueOffset:=8, greenOffset:=8, redOffset:=12, contrastScale:=1.12F)
                End Using
            Case "Rose Gold"
                Return Grade(source, blueScale:=1.02F, greenScale:=0.92F, redScale:=1.18F, blueOffset:=6, greenOffset:=5, redOffset:=18, contrastScale:=1.03F)
            Case "Cyberpunk City"
                Return Grade(source, blueScale:=1.24F, greenScale:=0.86F, redScale:=1.22F, blueOffset:=20, greenOffset:=-8, redOffset:=18, contrastScale:=1.12F)
            Case "Sapphire Night"
                Return Grade(source, blueScale:=1.34F, greenScale:=0.92F, redScale:=0.72F, blueOffset:=18, greenOffset:=-2, redOffset:=-12, contrastScale:=1.09F)
            Case "Bronze Age"
                Return Grade(source, blueScale:=0.76F, greenScale:=0.96F, redScale:=1.18F, blueOffset:=-8, greenOffset:=4, redOffset:=12, contrastScale:=1.06F)
            Case "Vaporwave Legend"
                Return Grade(source, blueScale:=1.24F, greenScale:=0.86F, redScale:=1.26F, blueOffset:=18, greenOffset:=0, redOffset:=25, contrastScale:=1.02F)
            Case "Lunar Silver"
                Using grayscale As Bitmap = ImageFilterService.Grayscale(source)
                    Return Grade(grayscale, blueScale:=1.14F, greenScale:=1.08F, redScale:=1.02F, blueOffset:=12, greenOffset:=8, redOffset:=4, contrastScale:=1.04F)
                End Using
            Case "Desert Heat"
                Return Grade(source, blueScale:=0.72F, greenScale:=0.96F, redScale:=1.24F, blueOffset:=-12, greenOffset:=8, redOffset:=22, contrastScale:=1.08F)
            Case "Oceanic Cinema"
                Return Grade(source, blueScale:=1.22F, greenScale:=1.08F, redScale:=0.78F, blueOffset:=16, greenOffset:=8, redOffset:=-10, contrastScale:=1.08F)
            ' An unrecognised name throws rather than returning the image unchanged.
            Case Else
                Throw New ArgumentException("Unknown Legendary FX: " & effectName, NameOf(effectName))
        End Select
    End Function

    ''' <summary>
    ''' Pixels are split by luminance: shadows are pushed toward blue-green and highlights toward
    ''' red. For B=40, G=60, R=80 the luminance is 64, which is below 128, so blue becomes
    ''' 40*1.22+12 = 61 and red becomes 66.
    ''' </summary>
    Private Shared Function TealOrange(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index)
             Dim blue As Integer = buffer(index)
             Dim green As Integer = buffer(index + 1)
             Dim red As Integer = buffer(index + 2)
             ' These are the standard Rec. 601 luma weights applied to the B, G and R bytes.
             Dim luminance As Integer = CInt((0.114 * blue) + (0.587 * green) + (0.299 * red))

             If luminance < 128 Then
                 blue = ClampInt(CInt(blue * 1.22) + 12)
                 green = ClampInt(CInt(green * 1.08) + 5)
                 red = ClampInt(CInt(red * 0.83))
             Else
                 red = ClampInt(CInt(red * 1.18) + 10)
                 green = ClampInt(CInt(green * 1.04) + 4)
                 blue = ClampInt(CInt(blue * 0.82))
             End If

             buffer(index) = CByte(blue)
             buffer(index + 1) = CByte(green)
             buffer(index + 2) = CByte(red)
         End Sub)
    End Function

    ''' <summary>
    ''' The sharp copy stays underneath, and a blurred copy is laid over it at reduced alpha, which
    ''' gives a glow.
    ''' </summary>
    Private Shared Function DreamBloom(source As Bitmap) As Bitmap
        Dim result As Bitmap = Copy32(source)
        Using blurred As Bitmap = ImageFilterService.Blur(source, 5)
            Using g As Graphics = Graphics.FromImage(result)
                Using attributes As New ImageAttributes()
                    ' The alpha row scales the blurred layer to 38% of its alpha. The translation
                    ' row adds small normalised lifts, for example 0.035 on blue adds about 9 of
                    ' 255, before SourceOver blends it onto the copy.
                    Dim matrix As New ColorMatrix(New Single()() _
                    {
                        New Single() {1.08F, 0.0F, 0.0F, 0.0F, 0.0F},
                        New Single() {0.0F, 1.02F, 0.0F, 0.0F, 0.0F},
                        New Single() {0.0F, 0.0F, 1.12F, 0.0F, 0.0F},
                        New Single() {0.0F, 0.0F, 0.0F, 0.38F, 0.0F},
                        New Single() {0.025F, 0.018F, 0.035F, 0.0F, 1.0F}
                    })
                    attributes.SetColorMatrix(matrix)
                    g.DrawImage(blurred, New Rectangle(0, 0, result.Width, result.Height), 0, 0, blurred.Width, blurred.Height, GraphicsUnit.Pixel, attributes)
                End Using
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The edge map is recoloured so that each pixel's brightest channel drives a magenta-leaning
    ''' tint. A channel maximum of 200 gives B=250, G=104 and R=216.
    ''' </summary>
    Private Shared Function NeonPulse(source As Bitmap) As Bitmap
        Using edges As Bitmap = ImageFilterService.EdgeDetect(source)
            Return Transform(edges, Sub(buffer, index)
                 Dim luminance As Integer = Math.Max(buffer(index), Math.Max(buffer(index + 1), buffer(index + 2)))
                 buffer(index) = CByte(Math.Clamp(CInt(luminance * 1.25), 0, 255))
                 buffer(index + 1) = CByte(Math.Clamp(CInt(luminance * 0.52), 0, 255))
                 buffer(index + 2) = CByte(Math.Clamp(CInt(luminance * 1.08), 0, 255))
             End Sub)
        End Using
    End Function

    ''' <summary>
    ''' Each colour channel is compressed into a raised range. 0 maps to 22 and 255 maps to 22+209 =
    ''' 231, which flattens blacks and whites. Blue and red then gain 5 and 6 for a slight cool-warm
    ''' tint.
    ''' </summary>
    Private Shared Function MatteFilm(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index)
             For channel = 0 To 2
                 Dim value As Integer = buffer(index + channel)
                 value = 22 + CInt(value * 0.82)
                 buffer(index + channel) = CByte(Math.Clamp(value, 0, 245))
             Next
             buffer(index) = CByte(Math.Clamp(buffer(index) + 5, 0, 255))
             buffer(index + 2) = CByte(Math.Clamp(buffer(index + 2) + 6, 0, 255))
         End Sub)
    End Function

    ''' <summary>
    ''' All three channels are read before any are written, so the order of the writes below does
    ''' not change the result.
    ''' </summary>
    Private Shared Function Infrared(source As Bitmap) As Bitmap
        Return Transform(source, Sub(buffer, index)
             Dim blue As Integer = buffer(index)
             Dim green As Integer = buffer(index + 1)
             Dim red As Integer = buffer(index + 2)
             buffer(index + 2) = CByte(Math.Clamp(CInt((green * 0.9) + (red * 0.45)), 0, 255))
             buffer(index + 1) = CByte(Math.Clamp(CInt((blue * 0.42) + (green * 0.3)), 0, 255))
             ' Blue is the inverse of red. Full red (255) gives 255-140.25, which rounds to 115.
             buffer(index) = CByte(Math.Clamp(CInt(255 - (red * 0.55)), 0, 255))
         End Sub)
    End Function

    ''' <summary>
    ''' Flat posterized colour is combined with dark outlines. Edges are found on the original
    ''' source, not on the posterized copy, and strong edges are painted near-black with alpha left
    ''' unchanged.
    ''' </summary>
    Private Shared Function ComicInk(source As Bitmap) As Bitmap
        Using posterized As Bitmap = ImageFilterService.Posterize(source, 6)
            Using edges As Bitmap = ImageFilterService.EdgeDetect(source)
                Dim result As Bitmap = Copy32(posterized)
                Dim edgeBitmap As Bitmap = Copy32(edges)
                Dim bounds As New Rectangle(0, 0, result.Width, result.Height)
                Dim resultData As BitmapData = result.LockBits(bounds, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
                ' The edge bitmap is locked with the result's bounds, so the two bitmaps must have
                ' the same dimensions.
                Dim edgeData As BitmapData = edgeBitmap.LockBits(bounds, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Try
                    Dim resultStride As Integer = Math.Abs(resultData.Stride)
                    Dim edgeStride As Integer = Math.Abs(edgeData.Stride)
                    Dim resultBytes(resultStride * result.Height - 1) As Byte
                    Dim edgeBytes(edgeStride * edgeBitmap.Height - 1) As Byte
                    Marshal.Copy(resultData.Scan0, resultBytes, 0, resultBytes.Length)
                    Marshal.Copy(edgeData.Scan0, edgeBytes, 0, edgeBytes.Length)

                    For y = 0 To result.Height - 1
                        For x = 0 To result.Width - 1
                            Dim resultOffset As Integer = y * resultStride + x * 4
                            Dim edgeOffset As Integer = y * edgeStride + x * 4
                            ' A pixel counts as an edge when its strongest channel exceeds 70.
                            Dim edgeLuma As Integer = Math.Max(edgeBytes(edgeOffset), Math.Max(edgeBytes(edgeOffset + 1), edgeBytes(edgeOffset + 2)))
                            If edgeLuma > 70 Then
                                resultBytes(resultOffset) = 12
                                resultBytes(resultOffset + 1) = 12
                                resultBytes(resultOffset + 2) = 12
                            End If
                        Next
                    Next

                    Marshal.Copy(resultBytes, 0, resultData.Scan0, resultBytes.Length)
                Finally
                    edgeBitmap.UnlockBits(edgeData)
                    result.UnlockBits(resultData)
                    edgeBitmap.Dispose()
                End Try
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Alpha at byte 3 is never touched, so transparency passes through every Grade preset
    ''' unchanged.
    ''' </summary>
    Private Shared Function Grade(source As Bitmap, blueScale As Single, greenScale As Single, redScale As Single, blueOffset As Integer, greenOffset As Integer, redOffset As Integer, contrastScale As Single) As Bitmap
        Return Transform(source, Sub(buffer, index)
                                     buffer(index) = GradeChannel(buffer(index), blueScale, blueOffset, contrastScale)
                                     buffer(index + 1) = GradeChannel(buffer(index + 1), greenScale, greenOffset, contrastScale)
                                     buffer(index + 2) = GradeChannel(buffer(index + 2), redScale, redOffset, contrastScale)
                                 End Sub)
    End Function

    Private Shared Function GradeChannel(value As Byte, scale As Single, offset As Integer, contrastScale As Single) As Byte
        ' Contrast pivots around 128, and then scale and offset apply. For value 200 with contrast
        ' 1.08, scale 0.72 and offset -8: (72*1.08+128)*0.72-8 ≈ 140.2, which becomes 140. Results
        ' outside 0..255 are clamped.
        Return CByte(Math.Clamp(CInt((((value - 128.0) * contrastScale + 128.0) * scale) + offset), 0, 255))
    End Function

    ''' <summary>
    ''' Each callback receives the shared buffer and the offset of a pixel's blue byte. The callback
    ''' edits B, G, R (and A, if it wants) in place, and the whole buffer is copied back once after
    ''' the loop. The returned bitmap is a new copy, and the source is never modified.
    ''' </summary>
    Private Shared Function Transform(source As Bitmap, operation As Action(Of Byte(), Integer)) As Bitmap
        Dim result As Bitmap = Copy32(source)
        Dim bounds As New Rectangle(0, 0, result.Width, result.Height)
        Dim data As BitmapData = result.LockBits(bounds, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Try
            Dim stride As Integer = Math.Abs(data.Stride)
            Dim bytes(stride * result.Height - 1) As Byte
            Marshal.Copy(data.Scan0, bytes, 0, bytes.Length)
            For y = 0 To result.Height - 1
                For x = 0 To result.Width - 1
                    ' Rows are addressed as y times the absolute stride, which skips any row
                    ' padding past Width*4 bytes.
                    operation(bytes, y * stride + x * 4)
                Next
            Next
            Marshal.Copy(bytes, 0, data.Scan0, bytes.Length)
        Finally
            result.UnlockBits(data)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Copy32 gives Transform and the other methods a 32bpp ARGB bitmap of the source's size. This
    ''' lets their byte-offset arithmetic assume four bytes per pixel.
    ''' </summary>
    Private Shared Function Copy32(source As Bitmap) As Bitmap
        Dim result As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(result)
            g.DrawImage(source, New Rectangle(0, 0, result.Width, result.Height))
        End Using
        Return result
    End Function

    Private Shared Function ClampInt(value As Integer) As Integer
        Return Math.Clamp(value, 0, 255)
    End Function
End Class

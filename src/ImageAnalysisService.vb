''' <summary>
''' Snapshot of composite image analysis results.
''' </summary>
Public NotInheritable Class ImageAnalysisResult
    Public ReadOnly Property RedHistogram As Integer()
    Public ReadOnly Property GreenHistogram As Integer()
    Public ReadOnly Property BlueHistogram As Integer()
    Public ReadOnly Property LuminanceHistogram As Integer()
    Public ReadOnly Property DominantColors As IReadOnlyList(Of Color)
    Public ReadOnly Property AverageColor As Color
    Public ReadOnly Property SampledPixels As Integer
    Public ReadOnly Property TransparentPercent As Double

    Public Sub New(red As Integer(),
                   green As Integer(),
                   blue As Integer(),
                   luminance As Integer(),
                   dominant As IReadOnlyList(Of Color),
                   average As Color,
                   sampledPixels As Integer,
                   transparentPercent As Double)
        Me.RedHistogram = red
        Me.GreenHistogram = green
        Me.BlueHistogram = blue
        Me.LuminanceHistogram = luminance
        Me.DominantColors = dominant
        Me.AverageColor = average
        Me.SampledPixels = sampledPixels
        Me.TransparentPercent = transparentPercent
    End Sub
End Class

''' <summary>
''' Computes lightweight image statistics from the composited result.
''' </summary>
Public NotInheritable Class ImageAnalysisService
    Private Sub New()
    End Sub

    Public Shared Function Analyze(source As Bitmap, Optional paletteSize As Integer = 10) As ImageAnalysisResult
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        ' Out-of-range requests are pulled into 3..24; for example, 50 becomes 24 and 0 becomes 3.
        paletteSize = Math.Clamp(paletteSize, 3, 24)

        Dim redHistogram(255) As Integer
        Dim greenHistogram(255) As Integer
        Dim blueHistogram(255) As Integer
        Dim luminanceHistogram(255) As Integer
        Dim paletteBuckets As New Dictionary(Of Integer, Integer)()

        Const SampleBudget As Long = 400000L
        ' The step is floor(sqrt(pixels / 400000)) and at least 1, and it applies to both rows and
        ' columns. A 4000x3000 image gives a ratio of 30 and a step of 5, which samples 800x600 =
        ' 480000 pixels, so the budget is only approximate. Images up to 400000 pixels are read in
        ' full.
        Dim [step] As Integer = Math.Max(1, CInt(Math.Floor(Math.Sqrt(Math.Max(1.0, CDbl(CLng(source.Width) * CLng(source.Height)) / CDbl(SampleBudget))))))
        Dim sampledPixels As Integer = 0
        Dim transparentPixels As Integer = 0
        Dim opaquePixels As Integer = 0
        Dim redSum As Long = 0
        Dim greenSum As Long = 0
        Dim blueSum As Long = 0

        For y = 0 To source.Height - 1 Step [step]
            For x = 0 To source.Width - 1 Step [step]
                Dim pixel = source.GetPixel(x, y)
                sampledPixels += 1

                ' Fully transparent pixels count toward sampledPixels but are kept out of the
                ' histograms, the average and the palette. Partially transparent pixels are
                ' treated as opaque at their raw RGB values.
                If pixel.A = 0 Then
                    transparentPixels += 1
                    Continue For
                End If

                opaquePixels += 1
                redSum += pixel.R
                greenSum += pixel.G
                blueSum += pixel.B

                redHistogram(pixel.R) += 1
                greenHistogram(pixel.G) += 1
                blueHistogram(pixel.B) += 1

                ' The weighted sum is rounded to the nearest integer by CInt; the weights add up
                ' to 1, so the result stays within 0..255, and the clamp only guards the array
                ' index.
                Dim luminance = Math.Clamp(CInt(0.2126 * pixel.R + 0.7152 * pixel.G + 0.0722 * pixel.B), 0, 255)
                luminanceHistogram(luminance) += 1

                ' Each channel is cut into 8 bands of 32 values, and the three band numbers are
                ' packed 3 bits apiece into a key from 0 to 511. For example, RGB (200, 100, 10)
                ' gives bands 6, 3, 0 and key 384 + 24 + 0 = 408.
                Dim rBucket = pixel.R \ 32
                Dim gBucket = pixel.G \ 32
                Dim bBucket = pixel.B \ 32
                Dim bucketKey = (rBucket << 6) Or (gBucket << 3) Or bBucket
                If paletteBuckets.ContainsKey(bucketKey) Then
                    paletteBuckets(bucketKey) += 1
                Else
                    paletteBuckets(bucketKey) = 1
                End If
            Next
        Next

        Dim dominant As New List(Of Color)()
        ' Buckets are ranked by sample count, highest first. When fewer buckets exist than
        ' paletteSize, fewer colors are returned, and none when no opaque pixel was sampled.
        For Each pair In paletteBuckets.OrderByDescending(Function(p) p.Value).Take(paletteSize)
            Dim rBucket = (pair.Key >> 6) And 7
            Dim gBucket = (pair.Key >> 3) And 7
            Dim bBucket = pair.Key And 7
            ' Each key is unpacked into its band centre, so band 6 becomes 6 * 32 + 16 = 208.
            dominant.Add(Color.FromArgb(255,
                                        Math.Min(255, rBucket * 32 + 16),
                                        Math.Min(255, gBucket * 32 + 16),
                                        Math.Min(255, bBucket * 32 + 16)))
        Next

        ' The average stays Color.Transparent when no opaque pixel was sampled; otherwise each
        ' channel is the truncated integer mean over opaque samples only.
        Dim averageColor = Color.Transparent
        If opaquePixels > 0 Then
            averageColor = Color.FromArgb(255,
                                          CInt(redSum \ opaquePixels),
                                          CInt(greenSum \ opaquePixels),
                                          CInt(blueSum \ opaquePixels))
        End If

        ' The percentage is taken over sampled pixels, not over every pixel in the image.
        Dim transparentPercent = If(sampledPixels = 0, 0.0, (transparentPixels * 100.0) / sampledPixels)
        Return New ImageAnalysisResult(redHistogram,
                                       greenHistogram,
                                       blueHistogram,
                                       luminanceHistogram,
                                       dominant,
                                       averageColor,
                                       sampledPixels,
                                       transparentPercent)
    End Function
End Class

' Builds a composited copy of a layer with an optional soft drop shadow and an optional outline
' drawn behind the original pixels. ApplyEffects creates a transparent 32-bit canvas and paints
' onto it in a fixed back-to-front order: the shadow, then the stroke, then the source itself. The
' shadow comes from a black, alpha-scaled silhouette that ImageFilterService blurs. The stroke is
' computed byte by byte from a locked 32bpp copy of the source. Every intermediate bitmap is
' disposed inside the method, and the caller owns the returned bitmap.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public NotInheritable Class LayerEffectService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The output always has the source's size, so a shadow offset past the edge is clipped rather
    ''' than growing the canvas. The source is drawn last, which keeps it above both effects and
    ''' hides any stroke or shadow under its opaque pixels.
    ''' </summary>
    Public Shared Function ApplyEffects(source As Bitmap, enableShadow As Boolean, shadowDistance As Integer, shadowOpacity As Integer, enableStroke As Boolean, strokeWidth As Integer, strokeColor As Color) As Bitmap
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))

        Dim result As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(result)
            g.Clear(Color.Transparent)
            g.SmoothingMode = SmoothingMode.HighQuality
            g.CompositingMode = CompositingMode.SourceOver

            If enableShadow Then
                ' The opacity percentage becomes an alpha multiplier. For example, 60 gives 0.6,
                ' so a source pixel with alpha 200 yields shadow alpha 120.
                Using shadowMask As Bitmap = BuildTintedAlpha(source, Color.Black, Math.Clamp(shadowOpacity, 0, 100) / 100.0F)
                    ' The blur amount is half the offset's magnitude plus 2, limited to 1..8. A
                    ' distance of 6 gives 6\2+2 = 5, and a distance of 20 gives 12, which is
                    ' capped to 8.
                    Using blurredShadow As Bitmap = ImageFilterService.Blur(shadowMask, Math.Max(1, Math.Min(8, (Math.Abs(shadowDistance) \ 2) + 2)))
                        ' Negative distances are drawn at 0,0, so the shadow only ever moves down
                        ' and right.
                        g.DrawImage(blurredShadow, Math.Max(0, shadowDistance), Math.Max(0, shadowDistance), blurredShadow.Width, blurredShadow.Height)
                    End Using
                End Using
            End If

            If enableStroke AndAlso strokeWidth > 0 Then
                Using strokeMask As Bitmap = BuildStroke(source, Math.Clamp(strokeWidth, 1, 20), strokeColor)
                    g.DrawImageUnscaled(strokeMask, 0, 0)
                End Using
            End If

            ' The destination rectangle pins the source to the canvas size at 1:1, whatever DPI it
            ' carries.
            g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height))
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The matrix zeroes the source colour rows, scales alpha by alphaScale and sets the
    ''' translation row to the tint. Every pixel comes out in the tint colour, and only the source's
    ''' alpha shape (times alphaScale) survives.
    ''' </summary>
    Private Shared Function BuildTintedAlpha(source As Bitmap, tint As Color, alphaScale As Single) As Bitmap
        Dim result As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(result)
            Using attrs As New ImageAttributes()
                Dim cm As New ColorMatrix(New Single()() _
                {
                    New Single(4) {},
                    New Single(4) {},
                    New Single(4) {},
                    New Single() {0.0F, 0.0F, 0.0F, alphaScale, 0.0F},
                    New Single() {tint.R / 255.0F, tint.G / 255.0F, tint.B / 255.0F, 0.0F, 1.0F}
                })
                attrs.SetColorMatrix(cm)
                g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, attrs)
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' A pixel gets the stroke only if it is fully transparent and some pixel within a disc of
    ''' radius width has alpha above 20. Pixels with any alpha stay zero, so the outline grows
    ''' outward from the shape and never covers it. The work per transparent pixel grows with width
    ''' squared, and the clamp to 20 bounds that cost.
    ''' </summary>
    Private Shared Function BuildStroke(source As Bitmap, width As Integer, strokeColor As Color) As Bitmap
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        width = Math.Clamp(width, 1, 20)
        ' SourceCopy in CreateArgb32Copy copies alpha as-is, so the scan sees the true
        ' transparency of any input pixel format.
        Using input As Bitmap = CreateArgb32Copy(source)
            Dim bounds As New Rectangle(0, 0, input.Width, input.Height)
            Dim sourceData As BitmapData = Nothing
            Dim sourceBytes As Byte() = Nothing
            Dim sourceStride As Integer = 0

            Try
                sourceData = input.LockBits(bounds, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                sourceStride = Math.Abs(sourceData.Stride)
                Dim sourceLength As Long = CLng(sourceStride) * input.Height
                ' Array lengths are Integer, so a buffer past Integer.MaxValue bytes is refused
                ' before ReDim.
                If sourceLength <= 0 OrElse sourceLength > Integer.MaxValue Then Throw New OverflowException("The layer is too large for the stroke buffer.")
                ReDim sourceBytes(CInt(sourceLength - 1))
                Marshal.Copy(sourceData.Scan0, sourceBytes, 0, sourceBytes.Length)
            Finally
                If sourceData IsNot Nothing Then input.UnlockBits(sourceData)
            End Try

            Dim result As New Bitmap(input.Width, input.Height, PixelFormat.Format32bppArgb)
            Dim resultData As BitmapData = Nothing
            Dim resultCreated = False
            Try
                resultData = result.LockBits(bounds, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                Dim resultStride As Integer = Math.Abs(resultData.Stride)
                Dim resultLength As Long = CLng(resultStride) * result.Height
                If resultLength <= 0 OrElse resultLength > Integer.MaxValue Then Throw New OverflowException("The layer is too large for the stroke output buffer.")
                ' A new byte array is all zeros, so any pixel not written below stays transparent
                ' black.
                Dim resultBytes(CInt(resultLength - 1)) As Byte

                For y = 0 To input.Height - 1
                    Dim sourceRow As Integer = y * sourceStride
                    Dim resultRow As Integer = y * resultStride
                    For x = 0 To input.Width - 1
                        ' Format32bppArgb stores each pixel as B, G, R, A bytes in memory, so
                        ' offset +3 is alpha.
                        Dim sourceOffset As Integer = sourceRow + (x * 4)
                        If sourceBytes(sourceOffset + 3) = 0 Then
                            Dim nearOpaque As Boolean = False
                            For dy = -width To width
                                If nearOpaque Then Exit For
                                Dim yy As Integer = y + dy
                                If yy < 0 OrElse yy >= input.Height Then Continue For
                                For dx = -width To width
                                    ' This skips corners outside the circle. With width 3, offset
                                    ' (2,2) gives 8 ≤ 9 and is tested, while (3,1) gives 10 and is
                                    ' skipped.
                                    If dx * dx + dy * dy > width * width Then Continue For
                                    Dim xx As Integer = x + dx
                                    If xx < 0 OrElse xx >= input.Width Then Continue For
                                    Dim neighborOffset As Integer = yy * sourceStride + xx * 4
                                    ' Alpha 20 or less does not count as shape, so faint
                                    ' antialiased fringes do not start a stroke.
                                    If sourceBytes(neighborOffset + 3) > 20 Then
                                        nearOpaque = True
                                        Exit For
                                    End If
                                Next
                            Next
                            If nearOpaque Then
                                Dim outputOffset As Integer = resultRow + x * 4
                                resultBytes(outputOffset) = strokeColor.B
                                resultBytes(outputOffset + 1) = strokeColor.G
                                resultBytes(outputOffset + 2) = strokeColor.R
                                resultBytes(outputOffset + 3) = strokeColor.A
                            End If
                        End If
                    Next
                Next

                ' Only when the whole buffer has been copied back is the bitmap marked as handed
                ' to the caller.
                Marshal.Copy(resultBytes, 0, resultData.Scan0, resultBytes.Length)
                resultCreated = True
                Return result
            Finally
                If resultData IsNot Nothing Then
                    Try
                        result.UnlockBits(resultData)
                    Catch
                    End Try
                End If
                ' On any exception the half-built result is disposed, and an UnlockBits failure is
                ' swallowed so that it cannot mask the original error.
                If Not resultCreated Then result.Dispose()
            End Try
        End Using
    End Function

    Private Shared Function CreateArgb32Copy(source As Bitmap) As Bitmap
        Dim output As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(output)
            g.CompositingMode = CompositingMode.SourceCopy
            g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height))
        End Using
        Return output
    End Function
End Class

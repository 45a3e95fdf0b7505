' Turns a bitmap into a symmetric image of the same size, chosen by a mode name. Each routine
' first redraws the source into a fresh 32bpp ARGB copy through EnsureArgb, builds a new result
' bitmap from it, and disposes the copy, so the source itself is never modified. The mirror modes
' take the top or left half, rounded up, and draw flipped clones of it over the rest of the image.
' The kaleidoscope instead reads every output pixel from a source pixel whose angle around the
' centre has been folded into one wedge. The caller owns the returned bitmap.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Symmetry and kaleidoscope transforms.
''' </summary>
Public NotInheritable Class CreativeTransformService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Mode names are matched after trimming and ignoring case; a null or unrecognised name falls
    ''' back to quadrant mirroring, and rotationDegrees only affects the kaleidoscope modes.
    ''' </summary>
    Public Shared Function ApplySymmetry(source As Bitmap, modeName As String, rotationDegrees As Double) As Bitmap
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        Select Case (If(modeName, String.Empty)).Trim.ToUpperInvariant
            Case "MIRROR HORIZONTAL" : Return MirrorHorizontal(source)
            Case "MIRROR VERTICAL" : Return MirrorVertical(source)
            Case "MIRROR QUADRANTS" : Return MirrorQuadrants(source)
            Case "KALEIDOSCOPE 6" : Return Kaleidoscope(source, 6, rotationDegrees)
            Case "KALEIDOSCOPE 8" : Return Kaleidoscope(source, 8, rotationDegrees)
            Case "KALEIDOSCOPE 12" : Return Kaleidoscope(source, 12, rotationDegrees)
            Case Else : Return MirrorQuadrants(source)
        End Select
    End Function

    Private Shared Function MirrorHorizontal(source As Bitmap) As Bitmap
        Using image = EnsureArgb(source)
            Dim result As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
            ' Rounding up makes odd widths share the middle column: width 5 gives leftWidth 3 and
            ' the mirror drawn at x 2, so column 2 is covered twice; Math.Max keeps at least one
            ' column.
            Dim leftWidth = Math.Max(1, (image.Width + 1) \ 2)
            Using left = image.Clone(New Rectangle(0, 0, leftWidth, image.Height), PixelFormat.Format32bppArgb)
                ' A clone, not New Bitmap(left): Mono's libgdiplus does not flip a bitmap that
                ' has been drawn on.
                Using mirroredLeft = CType(left.Clone(), Bitmap)
                    mirroredLeft.RotateFlip(RotateFlipType.RotateNoneFlipX)
                    Using g = Graphics.FromImage(result)
                        g.DrawImageUnscaled(left, 0, 0)
                        ' Drawn after the left half, so on odd widths the mirrored copy's first
                        ' column overwrites the shared middle column.
                        g.DrawImageUnscaled(mirroredLeft, image.Width - leftWidth, 0)
                    End Using
                End Using
            End Using
            Return result
        End Using
    End Function

    Private Shared Function MirrorVertical(source As Bitmap) As Bitmap
        Using image = EnsureArgb(source)
            Dim result As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
            ' Same rounding as the horizontal mirror, applied to rows: height 5 gives topHeight 3
            ' and the flipped copy starts at row 2.
            Dim topHeight = Math.Max(1, (image.Height + 1) \ 2)
            Using top = image.Clone(New Rectangle(0, 0, image.Width, topHeight), PixelFormat.Format32bppArgb)
                Using mirroredTop = CType(top.Clone(), Bitmap)
                    mirroredTop.RotateFlip(RotateFlipType.RotateNoneFlipY)
                    Using g = Graphics.FromImage(result)
                        g.DrawImageUnscaled(top, 0, 0)
                        g.DrawImageUnscaled(mirroredTop, 0, image.Height - topHeight)
                    End Using
                End Using
            End Using
            Return result
        End Using
    End Function

    Private Shared Function MirrorQuadrants(source As Bitmap) As Bitmap
        Using image = EnsureArgb(source)
            Dim result As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
            Dim tileWidth = Math.Max(1, (image.Width + 1) \ 2)
            Dim tileHeight = Math.Max(1, (image.Height + 1) \ 2)
            ' The top-left quarter is the only source; its three flipped clones make the result
            ' symmetric about both centre lines, with odd sizes overlapping on the middle row and
            ' column.
            Using tile = image.Clone(New Rectangle(0, 0, tileWidth, tileHeight), PixelFormat.Format32bppArgb)
                Using topRight = CType(tile.Clone(), Bitmap), bottomLeft = CType(tile.Clone(), Bitmap), bottomRight = CType(tile.Clone(), Bitmap)
                    topRight.RotateFlip(RotateFlipType.RotateNoneFlipX)
                    bottomLeft.RotateFlip(RotateFlipType.RotateNoneFlipY)
                    bottomRight.RotateFlip(RotateFlipType.RotateNoneFlipXY)
                    Using g = Graphics.FromImage(result)
                        g.DrawImageUnscaled(tile, 0, 0)
                        g.DrawImageUnscaled(topRight, image.Width - tileWidth, 0)
                        g.DrawImageUnscaled(bottomLeft, 0, image.Height - tileHeight)
                        g.DrawImageUnscaled(bottomRight, image.Width - tileWidth, image.Height - tileHeight)
                    End Using
                End Using
            End Using
            Return result
        End Using
    End Function

    Private Shared Function Kaleidoscope(source As Bitmap, segmentCount As Integer, rotationDegrees As Double) As Bitmap
        ' A no-op for the 6, 8 and 12 passed here, but it keeps other counts between 3 and 24
        ' wedges.
        segmentCount = Math.Clamp(segmentCount, 3, 24)
        Using original = EnsureArgb(source)
            Dim width = original.Width
            Dim height = original.Height
            Dim result As New Bitmap(width, height, PixelFormat.Format32bppArgb)
            Dim rect = New Rectangle(0, 0, width, height)
            ' Both bitmaps are locked as 32bpp ARGB so every pixel is exactly 4 bytes; the Finally
            ' block unlocks both even if the loop throws.
            Dim sourceData = original.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim destinationData = result.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Try
                Dim sourceStride = Math.Abs(sourceData.Stride), destinationStride = Math.Abs(destinationData.Stride)
                ' Buffers cover whole rows including stride padding; Math.Abs keeps the sizes
                ' positive if a stride is negative.
                Dim sourceBytes(sourceStride * height - 1) As Byte, destinationBytes(destinationStride * height - 1) As Byte
                Marshal.Copy(sourceData.Scan0, sourceBytes, 0, sourceBytes.Length)
                ' The centre sits between pixels for even sizes, for example width 100 gives cx
                ' 49.5.
                Dim cx = (width - 1) / 2.0, cy = (height - 1) / 2.0
                Dim segment = Math.PI * 2 / segmentCount, halfSegment = segment / 2
                Dim rotation = rotationDegrees * Math.PI / 180.0
                For y = 0 To height - 1
                    Dim dy = y - cy
                    For x = 0 To width - 1
                        Dim dx = x - cx, radius = Math.Sqrt(dx * dx + dy * dy)
                        ' The angle is taken relative to the rotation and normalised to 0 up to
                        ' 2π, then folded: modulo one segment, and reflected past the half segment
                        ' so neighbouring wedges mirror each other. With 6 segments (60°), 100°
                        ' becomes 40°, then 20°.
                        Dim angle = Math.Atan2(dy, dx) - rotation
                        While angle < 0 : angle += Math.PI * 2 : End While
                        Dim folded = angle Mod segment
                        If folded > halfSegment Then folded = segment - folded
                        ' Adding the rotation back means every wedge samples the source wedge that
                        ' starts at the rotation angle.
                        folded += rotation
                        ' The sample keeps the same radius; corner pixels can land outside the
                        ' image, so the coordinates are clamped to its edge.
                        Dim sx = Math.Clamp(CInt(cx + Math.Cos(folded) * radius), 0, width - 1)
                        Dim sy = Math.Clamp(CInt(cy + Math.Sin(folded) * radius), 0, height - 1)
                        ' Byte offsets use each buffer's own stride, and all four channels are
                        ' copied unchanged.
                        Dim s = sy * sourceStride + sx * 4, d = y * destinationStride + x * 4
                        destinationBytes(d) = sourceBytes(s) : destinationBytes(d + 1) = sourceBytes(s + 1)
                        destinationBytes(d + 2) = sourceBytes(s + 2) : destinationBytes(d + 3) = sourceBytes(s + 3)
                    Next
                Next
                Marshal.Copy(destinationBytes, 0, destinationData.Scan0, destinationBytes.Length)
            Finally
                original.UnlockBits(sourceData)
                result.UnlockBits(destinationData)
            End Try
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Returns a new bitmap drawn at the source's size, which the callers dispose, so the source
    ''' can be in any pixel format.
    ''' </summary>
    Private Shared Function EnsureArgb(source As Bitmap) As Bitmap
        Dim converted As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(converted) : g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height)) : End Using
        Return converted
    End Function
End Class

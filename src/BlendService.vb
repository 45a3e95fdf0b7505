''' <summary>
''' Composites one image layer onto a destination bitmap in place. Normal-mode layers go through
''' GDI+ drawing with an opacity color matrix. Every other mode is blended per pixel on byte copies
''' of both bitmaps, with the layer first redrawn as 32-bit ARGB. The mode's channel formula comes
''' from BlendChannel and is then mixed in by source and destination alpha.
''' </summary>
Public NotInheritable Class BlendService
    Private Sub New()
    End Sub

    Public Shared Sub CompositeLayer(destination As Bitmap, layer As ImageLayer)
        If destination Is Nothing Then Throw New ArgumentNullException(NameOf(destination))
        If layer Is Nothing OrElse layer.Bitmap Is Nothing OrElse Not layer.Visible OrElse layer.Opacity <= 0F Then Return

        If layer.BlendMode = LayerBlendMode.Normal Then
            DrawNormal(destination, layer)
            Return
        End If

        ' Clips the layer rectangle to the destination; offset (-10, 5) with a 50x40 layer on a
        ' 100x100 canvas gives x 0..39 and y 5..44, and sourceX below skips the layer's hidden
        ' columns.
        Dim x0 = Math.Max(0, layer.OffsetX)
        Dim y0 = Math.Max(0, layer.OffsetY)
        Dim x1 = Math.Min(destination.Width, layer.OffsetX + layer.Bitmap.Width)
        Dim y1 = Math.Min(destination.Height, layer.OffsetY + layer.Bitmap.Height)
        If x1 <= x0 OrElse y1 <= y0 Then Return

        ' The copy is locked and disposed here, so the caller's layer bitmap is never locked.
        Using normalizedLayer = NormalizeBitmap(layer.Bitmap)
            Dim destinationRect = New Rectangle(0, 0, destination.Width, destination.Height)
            Dim sourceRect = New Rectangle(0, 0, normalizedLayer.Width, normalizedLayer.Height)
            ' Both locks use Format32bppArgb, so each pixel is four bytes in B, G, R, A order,
            ' which the index arithmetic below relies on.
            Dim destinationData = destination.LockBits(destinationRect, Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppArgb)
            Dim sourceData = normalizedLayer.LockBits(sourceRect, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)

            Try
                Dim destinationStride = Math.Abs(destinationData.Stride)
                Dim sourceStride = Math.Abs(sourceData.Stride)
                Dim destinationBytes(destinationStride * destination.Height - 1) As Byte
                Dim sourceBytes(sourceStride * normalizedLayer.Height - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(destinationData.Scan0, destinationBytes, 0, destinationBytes.Length)
                Runtime.InteropServices.Marshal.Copy(sourceData.Scan0, sourceBytes, 0, sourceBytes.Length)

                Dim opacity = CDbl(Math.Clamp(layer.Opacity, 0.0F, 1.0F))
                For y = y0 To y1 - 1
                    Dim sourceY = y - layer.OffsetY
                    For x = x0 To x1 - 1
                        Dim sourceX = x - layer.OffsetX
                        Dim di = y * destinationStride + x * 4
                        Dim si = sourceY * sourceStride + sourceX * 4

                        ' Opacity scales per-pixel source alpha: alpha 128 at opacity 0.5 gives
                        ' about 0.25, and fully transparent pixels are skipped, leaving the
                        ' destination bytes unchanged.
                        Dim sourceAlpha = sourceBytes(si + 3) / 255.0R * opacity
                        If sourceAlpha <= 0.0R Then Continue For

                        Dim destinationAlpha = destinationBytes(di + 3) / 255.0R
                        ' Source-over alpha: source 0.25 over destination 1.0 gives 0.25 + 1.0 *
                        ' 0.75 = 1.0.
                        Dim outputAlpha = sourceAlpha + destinationAlpha * (1.0R - sourceAlpha)

                        If outputAlpha <= 0.0R Then
                            destinationBytes(di) = 0
                            destinationBytes(di + 1) = 0
                            destinationBytes(di + 2) = 0
                            destinationBytes(di + 3) = 0
                            Continue For
                        End If

                        For channel = 0 To 2
                            Dim sourceChannel = sourceBytes(si + channel)
                            Dim destinationChannel = CInt(destinationBytes(di + channel))
                            ' The mode result counts where both layers have alpha, the raw source
                            ' where only it covers, and the destination shows through the
                            ' uncovered share; the sum is divided back by outputAlpha. For an
                            ' opaque destination this is the mode result times sourceAlpha plus
                            ' destination times one minus sourceAlpha.
                            Dim blended = (CDbl(sourceChannel) * (1.0R - destinationAlpha) + CDbl(BlendChannel(sourceChannel, destinationChannel, layer.BlendMode)) * destinationAlpha) * sourceAlpha + CDbl(destinationChannel) * destinationAlpha * (1.0R - sourceAlpha)
                            destinationBytes(di + channel) = CByte(Math.Clamp(CInt(blended / outputAlpha), 0, 255))
                        Next

                        destinationBytes(di + 3) = CByte(Math.Clamp(CInt(outputAlpha * 255.0R), 0, 255))
                    Next
                Next

                Runtime.InteropServices.Marshal.Copy(destinationBytes, 0, destinationData.Scan0, destinationBytes.Length)
            Finally
                normalizedLayer.UnlockBits(sourceData)
                destination.UnlockBits(destinationData)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Draws at the layer's offset and native size with source-over compositing; GDI+ clips
    ''' anything outside the destination.
    ''' </summary>
    Private Shared Sub DrawNormal(destination As Bitmap, layer As ImageLayer)
        Using g As Graphics = Graphics.FromImage(destination)
            g.CompositingMode = Drawing2D.CompositingMode.SourceOver
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

            Dim target = New Rectangle(layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height)
            If layer.Opacity >= 0.999F Then
                g.DrawImage(layer.Bitmap, target)
                Return
            End If

            Using attributes As New Imaging.ImageAttributes()
                ' A default ColorMatrix is the identity, so setting Matrix33 scales only alpha;
                ' 0.5 halves each pixel's alpha before compositing.
                Dim matrix As New Imaging.ColorMatrix() With {.Matrix33 = Math.Clamp(layer.Opacity, 0.0F, 1.0F)}
                attributes.SetColorMatrix(matrix, Imaging.ColorMatrixFlag.Default, Imaging.ColorAdjustType.Bitmap)
                g.DrawImage(layer.Bitmap, target, 0, 0, layer.Bitmap.Width, layer.Bitmap.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Redraws any pixel format into a same-sized 32-bit ARGB bitmap; SourceCopy writes alpha as-is
    ''' instead of blending. The caller disposes the result.
    ''' </summary>
    Private Shared Function NormalizeBitmap(source As Bitmap) As Bitmap
        Dim result As New Bitmap(source.Width, source.Height, Imaging.PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(result)
            g.CompositingMode = Drawing2D.CompositingMode.SourceCopy
            g.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Returns the mode's color for one 0-255 channel pair before alpha; adding 127 before dividing
    ''' by 255 rounds, so Multiply of 200 and 100 gives (20000 + 127) \ 255 = 78.
    ''' </summary>
    Private Shared Function BlendChannel(sourceValue As Integer, destinationValue As Integer, mode As LayerBlendMode) As Integer
        Select Case mode
            Case LayerBlendMode.Multiply
                Return (sourceValue * destinationValue + 127) \ 255
            Case LayerBlendMode.Screen
                Return 255 - ((255 - sourceValue) * (255 - destinationValue) + 127) \ 255
            Case LayerBlendMode.Overlay
                ' Overlay chooses doubled multiply or doubled screen by the destination channel;
                ' HardLight below makes the same choice by the source channel.
                Return If(destinationValue < 128, Math.Clamp((2 * sourceValue * destinationValue + 127) \ 255, 0, 255), Math.Clamp(255 - (2 * (255 - sourceValue) * (255 - destinationValue) + 127) \ 255, 0, 255))
            Case LayerBlendMode.Darken
                Return Math.Min(sourceValue, destinationValue)
            Case LayerBlendMode.Lighten
                Return Math.Max(sourceValue, destinationValue)
            Case LayerBlendMode.Difference
                Return Math.Abs(destinationValue - sourceValue)
            Case LayerBlendMode.ColorDodge
                If sourceValue >= 255 Then Return 255
                ' The divisor is kept at least 1; source 200 and destination 100 give 100 * 255 /
                ' 55, about 464, capped at 255.
                Return Math.Min(255, CInt(destinationValue * 255.0R / Math.Max(1, 255 - sourceValue)))
            Case LayerBlendMode.ColorBurn
                If sourceValue <= 0 Then Return 0
                Return 255 - Math.Min(255, CInt((255 - destinationValue) * 255.0R / sourceValue))
            Case LayerBlendMode.HardLight
                Return If(sourceValue < 128, Math.Clamp((2 * sourceValue * destinationValue + 127) \ 255, 0, 255), Math.Clamp(255 - (2 * (255 - sourceValue) * (255 - destinationValue) + 127) \ 255, 0, 255))
            Case LayerBlendMode.SoftLight
                Dim source = sourceValue / 255.0R
                Dim destination = destinationValue / 255.0R
                Return Math.Clamp(CInt(((1.0R - 2.0R * source) * destination * destination + 2.0R * source * destination) * 255.0R), 0, 255)
            Case LayerBlendMode.Exclusion
                Return Math.Clamp(sourceValue + destinationValue - (2 * sourceValue * destinationValue + 127) \ 255, 0, 255)
            Case LayerBlendMode.LinearDodge
                Return Math.Min(255, sourceValue + destinationValue)
            Case LayerBlendMode.LinearBurn
                Return Math.Max(0, sourceValue + destinationValue - 255)
            Case LayerBlendMode.Average
                Return (sourceValue + destinationValue) \ 2
            ' Returning the source color makes the alpha mix in CompositeLayer reduce to plain
            ' source-over.
            Case Else
                Return sourceValue
        End Select
    End Function
End Class

' Writes raster exports of a project document to disk: per-layer PNGs, a multi-size web set, a
' contact sheet of layer thumbnails, and a single resized composite in PNG or JPEG. The
' layer-based exports redraw each layer onto a transparent canvas-sized bitmap at its offset. The
' web and composite exports start instead from document.RenderComposite(True).
' CalculateExportRectangle supplies the placement ExportFlagshipComposite uses for its fit, fill
' and stretch modes. Every bitmap and Graphics object lives inside Using blocks within one call,
' so nothing is kept between calls.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO

Public NotInheritable Class ExportService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Treats Nothing as empty, trims it, and replaces each character the platform forbids in file
    ''' names with an underscore. It falls back to "Layer" when nothing is left; for example, "  "
    ''' becomes "Layer" and "a/b" becomes "a_b".
    ''' </summary>
    Public Shared Function SafeFileName(value As String) As String
        Dim name = If(value, String.Empty).Trim()
        For Each invalid In Path.GetInvalidFileNameChars()
            name = name.Replace(invalid, "_"c)
        Next
        Return If(String.IsNullOrWhiteSpace(name), "Layer", name)
    End Function

    ''' <summary>
    ''' Returns the number of visible layers written. Files are numbered by position in the full
    ''' layer list, so hidden layers leave gaps: visible layers 1 and 3 produce files prefixed 001_
    ''' and 003_. The prefix also stops layers with identical names from overwriting each other.
    ''' </summary>
    Public Shared Function ExportVisibleLayers(document As ProjectDocument, directoryPath As String) As Integer
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        If String.IsNullOrWhiteSpace(directoryPath) Then Throw New ArgumentException("Export folder is required.", NameOf(directoryPath))
        Directory.CreateDirectory(directoryPath)

        Dim exported As Integer
        For i = 0 To document.Layers.Count - 1
            Dim layer = document.Layers(i)
            If Not layer.Visible Then Continue For
            ' Each layer is placed at its offset on a canvas-sized bitmap, so pixels outside the
            ' canvas are clipped and every PNG matches the canvas dimensions.
            Using bitmap As New Bitmap(document.CanvasSize.Width, document.CanvasSize.Height, PixelFormat.Format32bppArgb)
                Using graphics = Drawing.Graphics.FromImage(bitmap)
                    graphics.Clear(Color.Transparent)
                    graphics.DrawImage(layer.Bitmap, layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height)
                End Using
                ' The "000" format pads the number to three digits; positions from 1000 upward
                ' simply print with four.
                Dim fileName = (i + 1).ToString("000", CultureInfo.InvariantCulture) & "_" & SafeFileName(layer.Name) & ".png"
                bitmap.Save(Path.Combine(directoryPath, fileName), ImageFormat.Png)
            End Using
            exported += 1
        Next
        Return exported
    End Function

    ''' <summary>
    ''' Writes three PNG scales plus one JPEG preview and returns 4 when all succeed. An exception
    ''' partway through leaves the files already written on disk.
    ''' </summary>
    Public Shared Function ExportWebPack(document As ProjectDocument, directoryPath As String) As Integer
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        If String.IsNullOrWhiteSpace(directoryPath) Then Throw New ArgumentException("Export folder is required.", NameOf(directoryPath))
        Directory.CreateDirectory(directoryPath)

        Dim exported As Integer
        Using composite = document.RenderComposite(True)
            Dim scales() As Double = {1.0, 0.5, 0.25}
            For Each scale In scales
                ' Math.Max keeps tiny images at least 1 pixel: a 3 x 3 composite at 0.25 rounds
                ' 0.75 up to 1. A width of 101 at 0.5 gives 50.5, which Math.Round takes to 50 by
                ' banker's rounding.
                Dim width = Math.Max(1, CInt(Math.Round(composite.Width * scale)))
                Dim height = Math.Max(1, CInt(Math.Round(composite.Height * scale)))
                Using scaled As New Bitmap(width, height, PixelFormat.Format32bppArgb)
                    Using graphics = Drawing.Graphics.FromImage(scaled)
                        graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                        graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
                        graphics.DrawImage(composite, New Rectangle(0, 0, width, height))
                    End Using
                    ' The suffix becomes "100", "50" and "25", giving the files web_100pct.png,
                    ' web_50pct.png and web_25pct.png.
                    Dim suffix = If(Math.Abs(scale - 1.0R) < 0.001R, "100", CInt(Math.Round(scale * 100)).ToString(CultureInfo.InvariantCulture))
                    scaled.Save(Path.Combine(directoryPath, "web_" & suffix & "pct.png"), ImageFormat.Png)
                End Using
                exported += 1
            Next

            ' JPEG has no alpha channel, so the composite is flattened onto white in a 24-bit
            ' bitmap before saving, and transparent areas come out white.
            Using preview As New Bitmap(composite.Width, composite.Height, PixelFormat.Format24bppRgb)
                Using graphics = Drawing.Graphics.FromImage(preview)
                    graphics.Clear(Color.White)
                    graphics.DrawImageUnscaled(composite, 0, 0)
                End Using
                preview.Save(Path.Combine(directoryPath, "web_preview.jpg"), ImageFormat.Jpeg)
            End Using
            exported += 1
        End Using
        Return exported
    End Function

    ''' <summary>
    ''' Lays the visible layers out in document order, left to right and then top to bottom, on a
    ''' grid of 320 x 230 slots. Throws when no layer is visible.
    ''' </summary>
    Public Shared Sub ExportContactSheet(document As ProjectDocument, outputPath As String)
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        Dim layers = document.Layers.Where(Function(layer) layer.Visible).ToList()
        If layers.Count = 0 Then Throw New InvalidOperationException("There are no visible layers to export.")

        ' Columns is the ceiling of the square root of the layer count, and rows is the ceiling of
        ' count divided by columns. For example, 5 layers give 3 columns and 2 rows, a 960 x 460
        ' sheet.
        Dim columns = Math.Max(1, CInt(Math.Ceiling(Math.Sqrt(layers.Count))))
        Dim rows = CInt(Math.Ceiling(layers.Count / CDbl(columns)))
        Dim thumbnailWidth = 320
        Dim captionHeight = 34
        Dim thumbnailHeight = 230
        Using sheet As New Bitmap(columns * thumbnailWidth, rows * thumbnailHeight, PixelFormat.Format32bppArgb)
            Using graphics = Drawing.Graphics.FromImage(sheet)
                graphics.Clear(Color.FromArgb(30, 32, 37))
                graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                Using font As New Font("Segoe UI", 10.0F, FontStyle.Bold)
                    For index = 0 To layers.Count - 1
                        Dim column = index Mod columns
                        Dim row = index \ columns
                        Dim slot As New Rectangle(column * thumbnailWidth, row * thumbnailHeight, thumbnailWidth, thumbnailHeight)
                        ' Each thumbnail area is inset 10 pixels and leaves the bottom 34 pixels
                        ' for the caption, giving 300 x 176. The canvas-sized render is stretched
                        ' into it without keeping its aspect ratio.
                        Dim thumbnailBounds As New Rectangle(slot.X + 10, slot.Y + 10, slot.Width - 20, slot.Height - captionHeight - 20)
                        Using thumbnail As New Bitmap(document.CanvasSize.Width, document.CanvasSize.Height, PixelFormat.Format32bppArgb)
                            Using tg = Drawing.Graphics.FromImage(thumbnail)
                                tg.Clear(Color.Transparent)
                                Dim layer = layers(index)
                                tg.DrawImage(layer.Bitmap, layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height)
                            End Using
                            graphics.DrawImage(thumbnail, thumbnailBounds)
                        End Using
                        ' Captions wider than the 300-pixel strip are cut off with an ellipsis.
                        TextRenderer.DrawText(graphics, layers(index).Name, font, New Rectangle(slot.X + 10, slot.Bottom - captionHeight, slot.Width - 20, captionHeight), Color.White, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                    Next
                End Using
            End Using
            sheet.Save(outputPath, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Renders the composite into a bitmap of exactly targetSize. It saves as JPEG when formatName
    ''' is "JPEG" in any letter case, and as PNG otherwise; the extension of outputPath is left as
    ''' given. Quality is clamped to 30 through 100 and is used only for JPEG.
    ''' </summary>
    Public Shared Sub ExportFlagshipComposite(document As ProjectDocument, outputPath As String, targetSize As Size, scaleMode As String, formatName As String, jpegQuality As Integer)
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        If String.IsNullOrWhiteSpace(outputPath) Then Throw New ArgumentException("Output path is required.", NameOf(outputPath))
        If targetSize.Width < 1 OrElse targetSize.Height < 1 Then Throw New ArgumentOutOfRangeException(NameOf(targetSize))
        jpegQuality = Math.Clamp(jpegQuality, 30, 100)

        Dim encodeJpeg = String.Equals(formatName, "JPEG", StringComparison.OrdinalIgnoreCase)
        Dim pixelFormat = If(encodeJpeg, Imaging.PixelFormat.Format24bppRgb, Imaging.PixelFormat.Format32bppArgb)
        Using composite = document.RenderComposite(True)
            Using output As New Bitmap(targetSize.Width, targetSize.Height, pixelFormat)
                Using graphics = Drawing.Graphics.FromImage(output)
                    graphics.SmoothingMode = SmoothingMode.HighQuality
                    graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                    graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
                    graphics.CompositingQuality = CompositingQuality.HighQuality
                    ' JPEG output uses a 24-bit bitmap cleared to white because JPEG cannot store
                    ' transparency. PNG keeps a transparent background in any margin left by fit
                    ' mode.
                    graphics.Clear(If(encodeJpeg, Color.White, Color.Transparent))
                    Dim destination = CalculateExportRectangle(composite.Size, targetSize, scaleMode)
                    graphics.DrawImage(composite, destination, New Rectangle(Point.Empty, composite.Size), GraphicsUnit.Pixel)
                End Using
                If encodeJpeg Then
                    ' If no JPEG encoder is registered, the image is still saved as JPEG through
                    ' ImageFormat, but with the default quality instead of jpegQuality.
                    Dim jpeg = Imaging.ImageCodecInfo.GetImageEncoders().FirstOrDefault(Function(codec) String.Equals(codec.MimeType, "image/jpeg", StringComparison.OrdinalIgnoreCase))
                    If jpeg Is Nothing Then
                        output.Save(outputPath, Imaging.ImageFormat.Jpeg)
                    Else
                        Using encoder As New EncoderParameters(1)
                            encoder.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, CLng(jpegQuality))
                            output.Save(outputPath, jpeg, encoder)
                        End Using
                    End If
                Else
                    output.Save(outputPath, Imaging.ImageFormat.Png)
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns where the source is drawn inside the target, centred. "Stretch" fills the target
    ''' exactly, and "Fill" covers it and may overflow with negative offsets. Any other value,
    ''' including Nothing, fits the whole source inside the target, leaving margins.
    ''' </summary>
    Private Shared Function CalculateExportRectangle(sourceSize As Size, targetSize As Size, scaleMode As String) As Rectangle
        If String.Equals(scaleMode, "Stretch", StringComparison.OrdinalIgnoreCase) Then Return New Rectangle(0, 0, targetSize.Width, targetSize.Height)
        Dim sourceAspect = sourceSize.Width / CDbl(sourceSize.Height)
        Dim targetAspect = targetSize.Width / CDbl(targetSize.Height)
        Dim fill = String.Equals(scaleMode, "Fill", StringComparison.OrdinalIgnoreCase)
        Dim drawWidth As Integer
        Dim drawHeight As Integer
        ' Comparison binds tighter than Xor, so this reads as (source wider than target) Xor fill.
        ' In fit mode, a 200 x 100 source in a 100 x 100 target compares aspect 2 with 1 and gets
        ' width 100 and height 50.
        If sourceAspect > targetAspect Xor fill Then
            drawWidth = targetSize.Width : drawHeight = Math.Max(1, CInt(Math.Round(targetSize.Width / sourceAspect)))
        Else
            drawHeight = targetSize.Height : drawWidth = Math.Max(1, CInt(Math.Round(targetSize.Height * sourceAspect)))
        End If
        If fill Then
            ' In fill mode, the same 200 x 100 source in a 100 x 100 target gets height 100 and
            ' width 200, so the wider axis is the one that overflows.
            If sourceAspect > targetAspect Then drawHeight = targetSize.Height : drawWidth = Math.Max(1, CInt(Math.Round(targetSize.Height * sourceAspect))) Else drawWidth = targetSize.Width : drawHeight = Math.Max(1, CInt(Math.Round(targetSize.Width / sourceAspect)))
        End If
        ' Integer division centres the rectangle: fit gives (0, 25, 100, 50) and fill gives (-50,
        ' 0, 200, 100), where the negative x crops equally from both sides.
        Return New Rectangle((targetSize.Width - drawWidth) \ 2, (targetSize.Height - drawHeight) \ 2, drawWidth, drawHeight)
    End Function
End Class

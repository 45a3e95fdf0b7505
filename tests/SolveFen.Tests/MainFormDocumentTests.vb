''' <summary>
''' Checks that commands which generate, copy, resize, crop, transform, flatten or describe content
''' change the whole document as expected. The tests drive the main window's menus and answer each
''' dialog through the callback given to Run. They work on the 48×32 document that OpenStudio
''' yields, painted by PaintSample where content is needed. Several tests chain commands, so each
''' later assertion depends on the canvas size or layer state left by the one before.
''' </summary>
Public Class MainFormDocumentTests
    <Fact>
    Public Sub GeneratedLayersAreAddedAboveTheActiveLayer()
        ' Each entry pairs a menu path with the responder handed to Run; only the watermark sets
        ' text, size and margin.
        Dim items As (Path As String(), Respond As Action(Of Form))() = {
            ({"Creative", "Creative Generator Studio..."}, Answer()),
            ({"Creative", "Frame & Border Studio..."}, Answer()),
            ({"Creative", "Texture Overlay Studio..."}, Answer()),
            ({"Creative", "Futuristic Light Studio..."}, Answer()),
            ({"Creative", "Create Palette Swatch Layer"}, Answer()),
            ({"Creative", "Quantum Color Harmony..."}, Answer()),
            ({"Studio", "Layers && Document", "Watermark & Branding..."}, Answer("txtText", "S", "nudSize", 12, "nudMargin", 2))}
        Using studio = OpenStudio()
            PaintSample(studio)
            For Each item In items
                ' The count is taken per item, so each command must add exactly one layer, and its
                ' active result must hold a pixel with non-zero alpha; the path joined with " > "
                ' names the failing command.
                Dim count = Document(studio).Layers.Count
                Run(studio, item.Respond, item.Path)
                Assert.Equal(count + 1, Document(studio).Layers.Count)
                Assert.True(FilterTests.Pixels(Document(studio).ActiveLayer.Bitmap).Any(Function(c) c.A > 0), String.Join(" > ", item.Path))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ASolidFrameIsAsThickAsChosenOnEveryEdge()
        Using studio = OpenStudio()
            ' A solid 10-pixel frame at full opacity leaves a clear middle of 48 − 20 = 28 pixels
            ' across row 16 and 32 − 20 = 12 down column 24.
            Run(studio, Answer("cboStyle", "Solid", "nudThickness", 10, "nudOpacity", 100), "Creative", "Frame & Border Studio...")
            Dim frame = Document(studio).ActiveLayer.Bitmap
            Dim across = Enumerable.Range(0, 48).Select(Function(x) frame.GetPixel(x, 16).A).ToArray()
            Dim down = Enumerable.Range(0, 32).Select(Function(y) frame.GetPixel(24, y).A).ToArray()
            Assert.Equal(Enumerable.Repeat(CByte(255), 10).Concat(Enumerable.Repeat(CByte(0), 28)).Concat(Enumerable.Repeat(CByte(255), 10)), across)
            Assert.Equal(Enumerable.Repeat(CByte(255), 10).Concat(Enumerable.Repeat(CByte(0), 12)).Concat(Enumerable.Repeat(CByte(255), 10)), down)
        End Using
    End Sub

    <Fact>
    Public Sub CopyMergedThenPasteAddsTheCompositeAsALayer()
        Using studio = OpenStudio()
            PaintSample(studio)
            ' With one layer the composite equals that layer, so the pasted canvas-sized layer
            ' matches the bottom layer at (40,20).
            Run(studio, "Edit", "Copy Merged to Clipboard")
            Run(studio, "Edit", "Paste Clipboard as New Layer")
            Dim doc = Document(studio)
            Assert.Equal(2, doc.Layers.Count)
            Assert.Equal(doc.CanvasSize, doc.ActiveLayer.Bitmap.Size)
            Assert.Equal(doc.Layers(0).Bitmap.GetPixel(40, 20).ToArgb(), doc.ActiveLayer.Bitmap.GetPixel(40, 20).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub GeometryCommandsChangeTheWholeDocument()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            ' The bottom-left pixel (0,31) is traced through the flips: vertical moves it to
            ' (0,0), then horizontal to (47,0); Assert.Empty expects the flip to show no message.
            doc.ActiveLayer.Bitmap.SetPixel(0, 31, Color.Red)
            Dim corner = Color.Red.ToArgb()
            Assert.Empty(Run(studio, "Image", "Transform", "Flip Vertical"))
            Assert.Equal(corner, doc.ActiveLayer.Bitmap.GetPixel(0, 0).ToArgb())
            Run(studio, "Image", "Transform", "Flip Horizontal")
            Assert.Equal(corner, doc.ActiveLayer.Bitmap.GetPixel(47, 0).ToArgb())
            ' A clockwise turn swaps the canvas to 32×48, and the counterclockwise turn restores
            ' 48×32.
            Run(studio, "Image", "Transform", "Rotate 90° Clockwise")
            Assert.Equal(New Size(32, 48), doc.CanvasSize)
            Run(studio, "Image", "Transform", "Rotate 90° Counterclockwise")
            Assert.Equal(New Size(48, 32), doc.CanvasSize)
            ' With the constraint off, width and height are set independently, and the active
            ' layer's bitmap is resized along with the canvas.
            Run(studio, Answer("chkConstrain", False, "nudWidth", 24, "nudHeight", 20), "Image", "Resize Image...")
            Assert.Equal(New Size(24, 20), doc.CanvasSize)
            Assert.Equal(New Size(24, 20), doc.ActiveLayer.Bitmap.Size)
            Run(studio, Answer("nudWidth", 40, "nudHeight", 30), "Image", "Canvas Size...")
            Assert.Equal(New Size(40, 30), doc.CanvasSize)
            ' A 1:1 square with no margin on a 40×30 canvas is 30×30, centred across: (40 − 30) /
            ' 2 = 5. The preset only selects that area.
            Run(studio, Answer("cboPreset", "1:1 Square", "nudMargin", 0), "Image", "Crop Preset Studio...")
            Assert.Equal(New Rectangle(5, 0, 30, 30), Canvas(studio).SelectionRectangle)
            ' Cropping clears the selection, so the second crop has no selection and leaves the
            ' size at 30×30.
            Run(studio, "Image", "Crop to Selection")
            Assert.Equal(New Size(30, 30), doc.CanvasSize)
            Assert.True(Canvas(studio).SelectionRectangle.IsEmpty)
            Run(studio, "Image", "Crop to Selection")
            Assert.Equal(New Size(30, 30), doc.CanvasSize)
        End Using
    End Sub

    <Fact>
    Public Sub LayerCommandsTransformBlendFlattenAndDescribeTheDocument()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            PaintSample(studio)
            ' The transform resizes only the active layer's bitmap to 10×8; the canvas stays
            ' 48×32, as the information text confirms.
            Run(studio, Answer("chkKeepAspect", False, "nudWidth", 10, "nudHeight", 8), "Image", "Transform", "Smart Layer Transform...")
            Assert.Equal(New Size(10, 8), doc.ActiveLayer.Bitmap.Size)
            Run(studio, "Layer", "Blend Mode", "Multiply")
            Assert.Equal(LayerBlendMode.Multiply, doc.ActiveLayer.BlendMode)
            ' The pixel is read before an empty layer is added and the image flattened; flattening
            ' to one layer must leave it unchanged.
            Dim colour = doc.ActiveLayer.Bitmap.GetPixel(5, 4).ToArgb()
            Run(studio, "Layer", "New Layer")
            Run(studio, "Layer", "Flatten Image")
            Assert.Equal(1, doc.Layers.Count)
            Assert.Equal(colour, doc.ActiveLayer.Bitmap.GetPixel(5, 4).ToArgb())
            Run(studio, Answer("txtTitle", "Launch Poster", "txtAuthor", "Studio"), "Image", "Document Metadata...")
            Assert.Equal("Launch Poster", doc.Metadata.Title)
            Dim info = Run(studio, "Image", "Document Information...")
            Assert.Contains("Launch Poster", info.Single())
            Assert.Contains("48 × 32", info.Single())
        End Using
    End Sub

    <Fact>
    Public Sub NearestNeighborTransformGivesHardPixelBlocks()
        Using studio = OpenStudio()
            Dim layer = Document(studio).ActiveLayer
            Dim background = layer.Bitmap
            ' The layer's bitmap is replaced with a fresh 48×32 one, and the old one is disposed
            ' only after the swap. Index maps to x = index Mod 48 and y = index \ 48, black where
            ' x + y is even.
            layer.Bitmap = New Bitmap(48, 32)
            background.Dispose()
            For index = 0 To 48 * 32 - 1
                layer.Bitmap.SetPixel(index Mod 48, index \ 48, If((index Mod 48 + index \ 48) Mod 2 = 0, Color.Black, Color.White))
            Next
            ' Doubling to 96×64 with nearest neighbour must make each source pixel a 2×2 block, so
            ' target (x,y) takes the colour of (x\2, y\2); for example (3,1) maps to (1,0), which
            ' is white.
            Run(studio, Answer("chkKeepAspect", False, "nudWidth", 96, "nudHeight", 64, "cboResampling", "Nearest Neighbor"), "Image", "Transform", "Smart Layer Transform...")
            Dim scaled = Document(studio).ActiveLayer.Bitmap
            Dim wrong = Enumerable.Range(0, 96 * 64).Count(Function(index) scaled.GetPixel(index Mod 96, index \ 96).ToArgb() <> If(((index Mod 96) \ 2 + (index \ 96) \ 2) Mod 2 = 0, Color.Black, Color.White).ToArgb())
            Assert.Equal(0, wrong)
        End Using
    End Sub

    <Fact>
    Public Sub LayerCompsCapturedInTheDialogCanBeUndone()
        Using studio = OpenStudio()
            ' Capture adds one comp before the dialog is closed; any other window raised goes to
            ' Ok.
            Run(studio, Sub(dialog)
                            If TypeOf dialog Is LayerCompsForm Then
                                Field(Of Button)(dialog, "btnCapture").PerformClick()
                                Field(Of Button)(dialog, "btnClose").PerformClick()
                            Else
                                Ok(dialog)
                            End If
                        End Sub, "Layer", "Layer Comps...")
            Assert.Equal(1, Document(studio).LayerComps.Count)
            ' Undo removes the captured comp, so capturing is recorded in history.
            Run(studio, "Edit", "Undo")
            Assert.Empty(Document(studio).LayerComps)
        End Using
    End Sub
End Class

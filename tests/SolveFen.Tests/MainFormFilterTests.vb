''' <summary>
''' Runs the main window's filter and adjustment commands and compares the active layer's pixels
''' before and after each one. MainFormFilterTests checks that every command needing no dialog
''' changes the layer and that Undo restores it exactly. MainFormAdjustmentTests feeds values and
''' settings to prompted and studio dialogs, then checks a stroke effect, a locked layer and
''' cancelled dialogs. PaintSample is called again before each item, so no command works on the
''' previous command's output.
''' </summary>
Public Class MainFormFilterTests
    ''' <summary>
    ''' Menu paths of commands that run without a dialog, shared and public so the list is readable
    ''' from outside the class.
    ''' </summary>
    Public Shared ReadOnly OneShotItems As String()() = {
        New String() {"Image", "Adjustments", "Smart Auto Tone"}, New String() {"Image", "Adjustments", "Auto Enhance"},
        New String() {"Image", "Adjustments", "Grayscale"}, New String() {"Image", "Adjustments", "Sepia"},
        New String() {"Image", "Adjustments", "Invert"}, New String() {"Filter", "Enhance", "Noise Reduction"},
        New String() {"Filter", "Enhance", "Sharpen"}, New String() {"Filter", "Enhance", "Soft Blur"},
        New String() {"Filter", "Stylize", "Edge Detect"}, New String() {"Filter", "Stylize", "Emboss"},
        New String() {"Creative", "Mirror Quadrants"}}

    <Fact>
    Public Sub EveryOneShotFilterChangesTheActiveLayerAndUndoGivesItBack()
        Using studio = OpenStudio()
            For Each path In OneShotItems
                PaintSample(studio)
                Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
                Run(studio, path)
                ' The whole pixel list is compared, so Undo must give back every pixel, not only
                ' most of them.
                Assert.NotEqual(before, Pixels(Document(studio).ActiveLayer.Bitmap))
                Run(studio, "Edit", "Undo")
                Assert.Equal(before, Pixels(Document(studio).ActiveLayer.Bitmap))
            Next
        End Using
    End Sub
End Class

''' <summary>
''' Each prompted or studio command must visibly change the painted sample; the remaining tests
''' cover effects, locking and cancellation.
''' </summary>
Public Class MainFormAdjustmentTests
    <Fact>
    Public Sub PromptedFiltersApplyTheValueAskedFor()
        ' The test fails on any item whose value leaves the sample's pixels as they were.
        Dim items As (Path As String(), Value As Decimal)() = {
            ({"Image", "Adjustments", "Tone Curves Studio..."}, 60D), ({"Image", "Adjustments", "Color Balance..."}, 40D),
            ({"Image", "Adjustments", "Shadows / Highlights..."}, 60D), ({"Image", "Adjustments", "Clarity..."}, 80D),
            ({"Image", "Adjustments", "Dehaze..."}, 80D), ({"Image", "Adjustments", "Saturation..."}, -80D),
            ({"Image", "Adjustments", "Gamma..."}, 2D), ({"Filter", "Enhance", "Unsharp Mask..."}, 200D),
            ({"Filter", "Stylize", "Pixelate..."}, 4D), ({"Filter", "Stylize", "Posterize..."}, 3D),
            ({"Filter", "Stylize", "Threshold..."}, 128D), ({"Filter", "Stylize", "Vignette..."}, 90D),
            ({"Filter", "Stylize", "Chromatic Aberration..."}, 3D), ({"Filter", "Stylize", "Film Grain..."}, 60D),
            ({"Creative", "Solarize..."}, 100D), ({"Creative", "Halftone..."}, 4D), ({"Creative", "Bloom..."}, 90D)}
        Using studio = OpenStudio()
            For Each item In items
                PaintSample(studio)
                Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
                Run(studio, Answer("nudValue", item.Value), item.Path)
                Assert.NotEqual(before, Pixels(Document(studio).ActiveLayer.Bitmap))
            Next
            PaintSample(studio)
            ' Posterize with 2 levels must leave exactly two distinct red values across the layer.
            Run(studio, Answer("nudValue", 2D), "Filter", "Stylize", "Posterize...")
            Assert.Equal(2, FilterTests.Pixels(Document(studio).ActiveLayer.Bitmap).Select(Function(c) c.R).Distinct().Count())
        End Using
    End Sub

    <Fact>
    Public Sub StudioDialogsApplyTheirSettingsToTheActiveLayer()
        Dim items As (Path As String(), Respond As Action(Of Form))() = {
            ({"Image", "Adjustments", "Brightness / Contrast..."}, Answer("trkBrightness", 40)),
            ({"Image", "Adjustments", "Advanced Color Lab..."}, Answer("nudExposure", 30)),
            ({"Image", "Adjustments", "Replace Color Studio..."}, Answer("nudTolerance", 255)),
            ({"Creative", "Gradient Map Studio..."}, Answer()),
            ({"Creative", "Symmetry & Kaleidoscope Studio..."}, Answer())}
        Using studio = OpenStudio()
            For Each item In items
                PaintSample(studio)
                Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
                Run(studio, item.Respond, item.Path)
                Assert.NotEqual(before, Pixels(Document(studio).ActiveLayer.Bitmap))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LayerEffectsDrawAStrokeAroundTheLayerContent()
        Using studio = OpenStudio()
            Dim layer = Document(studio).ActiveLayer
            Using graphics = Drawing.Graphics.FromImage(layer.Bitmap)
                ' The red block spans x 16–27 and y 10–19. A 2-pixel stroke reaches x 15, one
                ' column to its left, while (2,2), far from the block, stays transparent with the
                ' shadow turned off.
                graphics.FillRectangle(Brushes.Red, 16, 10, 12, 10)
            End Using
            Run(studio, Answer("chkStroke", True, "nudStrokeWidth", 2, "chkShadow", False), "Layer", "Layer Effects...")
            Assert.True(Document(studio).ActiveLayer.Bitmap.GetPixel(15, 15).A > 0)
            Assert.Equal(0, Document(studio).ActiveLayer.Bitmap.GetPixel(2, 2).A)
        End Using
    End Sub

    <Fact>
    Public Sub ALockedLayerIsLeftUnchangedWithTheLockMessageAndNoPrompt()
        Using studio = OpenStudio()
            PaintSample(studio)
            Document(studio).ActiveLayer.IsLocked = True
            Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
            ' Both commands' returned messages are gathered into one list. Two commands giving two
            ' messages, each the lock message, allows one message per command and nothing more.
            Dim messages = Run(studio, "Image", "Adjustments", "Invert")
            messages.AddRange(Run(studio, "Filter", "Stylize", "Pixelate..."))
            Assert.Equal(2, messages.Count)
            Assert.All(messages, Sub(m) Assert.Contains("Unlock the active layer", m))
            Assert.Equal(before, Pixels(Document(studio).ActiveLayer.Bitmap))
        End Using
    End Sub

    <Fact>
    Public Sub ACancelledDialogChangesNothingAndAddsNoHistory()
        Using studio = OpenStudio()
            PaintSample(studio)
            Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
            ' History is read from the private _history field; comparing UndoLabel checks that no
            ' new entry became the latest.
            Dim history = Field(Of HistoryManager)(studio, "_history")
            Dim undoLabel = history.UndoLabel
            ' Both dialogs are opened with no responder, and neither may change the pixels or the
            ' undo label.
            Run(studio, "Filter", "Stylize", "Threshold...")
            Run(studio, "Image", "Adjustments", "Brightness / Contrast...")
            Assert.Equal(before, Pixels(Document(studio).ActiveLayer.Bitmap))
            Assert.Equal(undoLabel, history.UndoLabel)
        End Using
    End Sub
End Class

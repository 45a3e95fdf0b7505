Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Globalization

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' The Creative and Classic categories of the Effects browser, each name with the menu
    ''' handler that runs it, so a parameterised filter still asks for its value.
    ''' </summary>
    Private ReadOnly _creativeFilters As New Dictionary(Of String, EventHandler) From {
        {"Solarize", AddressOf mnuSolarize_Click}, {"Halftone", AddressOf mnuHalftone_Click},
        {"Bloom", AddressOf mnuBloom_Click}, {"Mirror Quadrants", AddressOf mnuMirrorQuadrants_Click}}
    ''' <summary>
    ''' Keys are looked up with the dictionary's default ordinal, case-sensitive comparer. The
    ''' browser lists these same keys, so a name picked from the Classic Filters list is found by
    ''' TryGetValue in ApplySelectedEffect_Click.
    ''' </summary>
    Private ReadOnly _classicFilters As New Dictionary(Of String, EventHandler) From {
        {"Smart Auto Tone", AddressOf mnuSmartAutoTone_Click}, {"Auto Enhance", AddressOf mnuAutoEnhance_Click},
        {"Grayscale", AddressOf mnuGrayscale_Click}, {"Sepia", AddressOf mnuSepia_Click}, {"Invert", AddressOf mnuInvert_Click},
        {"Noise Reduction", AddressOf mnuNoiseReduction_Click}, {"Sharpen", AddressOf mnuSharpen_Click}, {"Soft Blur", AddressOf mnuBlur_Click},
        {"Unsharp Mask", AddressOf mnuUnsharpMask_Click}, {"Clarity", AddressOf mnuClarity_Click}, {"Dehaze", AddressOf mnuDehaze_Click},
        {"Edge Detect", AddressOf mnuEdgeDetect_Click}, {"Emboss", AddressOf mnuEmboss_Click}, {"Pixelate", AddressOf mnuPixelate_Click},
        {"Posterize", AddressOf mnuPosterize_Click}, {"Threshold", AddressOf mnuThreshold_Click}, {"Vignette", AddressOf mnuVignette_Click},
        {"Chromatic Aberration", AddressOf mnuChromaticAberration_Click}, {"Film Grain", AddressOf mnuFilmGrain_Click}}

    ' ---- Shared shapes -------------------------------------------------------------------------

    ''' <summary>
    ''' False, after the lock message, when the active layer is locked; False silently without a
    ''' document or active layer.
    ''' </summary>
    Private Function CanEditActiveLayer() As Boolean
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return False
        ' Handlers that call this before opening their dialog call it again through
        ' ApplyActiveLayerFilter. With an unlocked layer the second call shows nothing, so the
        ' lock message appears at most once per command.
        If _document.ActiveLayer.IsLocked Then
            MessageBox.Show(Me, "Unlock the active layer before editing it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs a filter on the whole active layer. The result is computed before the history entry,
    ''' so a failing filter leaves no undo step behind.
    ''' </summary>
    Private Sub ApplyActiveLayerFilter(historyLabel As String, filter As Func(Of Bitmap, Bitmap), statusMessage As String)
        ' The guard runs before the wait cursor is set, so a locked or missing layer never shows
        ' the busy cursor.
        If Not CanEditActiveLayer() Then Return
        ' The layer is read once, so the bitmap that is filtered, replaced and disposed below all
        ' belong to the same layer object.
        Dim layer = _document.ActiveLayer
        Try
            ' The cursor is set inside Try, so Finally restores it whether the filter, the history
            ' push or the swap throws.
            Cursor = Cursors.WaitCursor
            ' The filter receives the layer's live bitmap and must return a separate Bitmap. The
            ' input is disposed a few lines below, so a filter that returned its argument would
            ' leave the layer holding a disposed image.
            Dim result = filter(layer.Bitmap)
            ' The push runs while layer.Bitmap still holds the unfiltered pixels, so the undo
            ' entry records the state from before the filter.
            _history.Push(_document, historyLabel)
            Dim previous = layer.Bitmap
            ' The new bitmap is assigned before the old one is disposed, so the layer never refers
            ' to a disposed image.
            layer.Bitmap = result
            previous.Dispose()
            MarkDirty(statusMessage)
        Catch ex As Exception
            ' The history label also serves as the log prefix and the error caption. A failure in
            ' Gamma logs "Gamma failed" and shows a box titled "Gamma".
            AppLogger.LogException(historyLabel & " failed", ex)
            MessageBox.Show(Me, ex.Message, historyLabel, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Wraps one NumericValueDialog. The caller's value is written only on OK, and a False result
    ''' for any other outcome tells the caller to stop. Minimum, maximum, initial value, decimals
    ''' and increment are passed unchanged to the dialog's constructor.
    ''' </summary>
    Private Function PromptValue(title As String, prompt As String, minimum As Decimal, maximum As Decimal, initial As Decimal, decimals As Integer, increment As Decimal, ByRef value As Decimal) As Boolean
        Using dialog As New NumericValueDialog(title, prompt, minimum, maximum, initial, decimals, increment)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return False
            value = dialog.SelectedValue
            Return True
        End Using
    End Function

    ''' <summary>
    ''' The lock is checked before the prompt, so a locked layer is never asked about.
    ''' </summary>
    Private Sub PromptAndApplyLayerFilter(title As String, prompt As String, minimum As Decimal, maximum As Decimal, initial As Decimal, decimals As Integer, increment As Decimal, filter As Func(Of Bitmap, Decimal, Bitmap))
        If Not CanEditActiveLayer() Then Return
        Dim value As Decimal
        ' Cancelling the prompt returns with no filter run and no history entry.
        If Not PromptValue(title, prompt, minimum, maximum, initial, decimals, increment, value) Then Return
        ' The lambda captures the entered value, which lets the two-argument filter fit
        ' ApplyActiveLayerFilter's one-argument shape. The title becomes the history label, and
        ' with " applied" added, the status text. For Pixelate the undo entry is "Pixelate" and
        ' the status reads "Pixelate applied".
        ApplyActiveLayerFilter(title, Function(source) filter(source, value), title & " applied")
    End Sub

    ''' <summary>
    ''' Adds a copy of source as a new active layer at 0,0; the caller disposes source.
    ''' </summary>
    Private Sub AddGeneratedLayer(source As Image, layerName As String, historyLabel As String, statusMessage As String)
        ' No lock check is made here, so generated and pasted layers can be added while the active
        ' layer is locked.
        If _document Is Nothing Then Return
        ' The history entry is pushed before the layer is added, so undo returns to the document
        ' without it.
        _history.Push(_document, historyLabel)
        _document.AddImageLayer(source, layerName)
        MarkDirty(statusMessage)
    End Sub

    ''' <summary>
    ''' Document-wide geometry. The marquee is in the old coordinates, so it is cleared.
    ''' </summary>
    Private Sub ApplyDocumentChange(historyLabel As String, change As Action, statusMessage As String, Optional refit As Boolean = True)
        ' Unlike ApplyActiveLayerFilter, this pushes history before the change runs, because the
        ' change edits the document in place rather than returning a new result. If the change
        ' throws, the pushed entry stays.
        If _document Is Nothing Then Return
        Try
            Cursor = Cursors.WaitCursor
            _history.Push(_document, historyLabel)
            change()
        Catch ex As Exception
            AppLogger.LogException(historyLabel & " failed", ex)
            MessageBox.Show(Me, ex.Message, historyLabel, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Return inside Catch still runs Finally first. It then skips clearing the selection,
            ' refitting and marking dirty.
            Return
        Finally
            Cursor = Cursors.Default
        End Try
        canvas.ClearSelection()
        ' Flips and Flatten pass False because they keep the canvas dimensions, so the current
        ' view is left alone. Resizes, crops and 90° rotations change the size and refit.
        If refit Then canvas.FitToWindow()
        MarkDirty(statusMessage)
    End Sub

    ''' <summary>
    ''' A CheckOnClick item has already flipped itself; any other sender toggles the current state.
    ''' </summary>
    Private Shared Function ToggledState(sender As Object, current As Boolean) As Boolean
        Dim menuItem = TryCast(sender, ToolStripMenuItem)
        Return If(menuItem IsNot Nothing AndAlso menuItem.CheckOnClick, menuItem.Checked, Not current)
    End Function

    ''' <summary>
    ''' Handles only the menu check, the repaint and the status text. Each caller sets the canvas
    ''' property and the setting first. With caption "Grid" and isChecked True, the status reads
    ''' "Grid enabled".
    ''' </summary>
    Private Sub FinishViewToggle(itemName As String, isChecked As Boolean, caption As String)
        SetMenuCheck(itemName, isChecked)
        canvas.Invalidate()
        lblStatus.Text = caption & If(isChecked, " enabled", " disabled")
    End Sub

    Private Sub ApplyWorkspacePreset(toolsLogical As Single, inspectorLogical As Single, showTools As Boolean, showInspector As Boolean, statusMessage As String, Optional tabName As String = Nothing)
        ' Distraction-free mode zeroes the side columns and hides the toolbar. It is turned off
        ' first by calling its own toggle handler, which reapplies the workspace metrics.
        If _distractionFree Then mnuDistractionFree_Click(Me, EventArgs.Empty)
        _toolsPanelVisible = showTools
        _inspectorPanelVisible = showInspector
        ' These are the width fields that FormClosing clamps to the Min..Max ranges and saves. A
        ' preset width outside those ranges is stored clamped rather than as given.
        _savedToolsWidth = toolsLogical
        _savedInspectorWidth = inspectorLogical
        ' The toolbar and status bar are set visible unconditionally, so every preset leaves both
        ' shown.
        toolMain.Visible = True
        statusMain.Visible = True
        ' Only the Apex preset passes a tab name. It also sets the inspector visible above, so
        ' ShowInspectorTab finds the inspector shown and just selects the tab.
        If tabName IsNot Nothing Then ShowInspectorTab(tabName)
        PersistWorkspacePanelSettings(statusMessage)
        ResizeToolButtons()
        canvas.CenterView()
    End Sub

    ''' <summary>
    ''' The canvas colours and the two swatch panels are set together, so painting and the displayed
    ''' swatches agree. The toolbar swatches are refreshed afterwards.
    ''' </summary>
    Private Sub SetColors(primary As Color, secondary As Color, statusMessage As String)
        canvas.PrimaryColor = primary
        canvas.SecondaryColor = secondary
        pnlPrimaryColor.BackColor = primary
        pnlSecondaryColor.BackColor = secondary
        RefreshToolbarColorSwatches()
        lblStatus.Text = statusMessage
    End Sub

    ' ---- File and Edit -------------------------------------------------------------------------

    Private Sub mnuFlagshipExport_Click(sender As Object, e As EventArgs)
        If Not RequireCommercialFeature("Flagship Export Center") Then Return
        If _document Is Nothing Then Return

        Using form As New FlagshipExportForm(_document.CanvasSize)
            If form.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Only the exact, case-sensitive name "JPEG" selects the JPEG filter and extension,
            ' and any other name gets the PNG ones. The format name itself is still passed
            ' unchanged to the exporter.
            Dim isJpeg = form.ExportFormatName = "JPEG"
            Using dialog As New SaveFileDialog()
                dialog.Filter = If(isJpeg, "JPEG image (*.jpg)|*.jpg", "PNG image (*.png)|*.png")
                dialog.AddExtension = True
                ' The suggested name appends the export size in invariant digits. For a document
                ' whose safe name is "Poster", exported at 1920 × 1080 as PNG, it reads
                ' "Poster_1920x1080.png".
                dialog.FileName = SafeFileName(_document.Name) & "_" & form.ExportSize.Width.ToString(CultureInfo.InvariantCulture) & "x" & form.ExportSize.Height.ToString(CultureInfo.InvariantCulture) & If(isJpeg, ".jpg", ".png")
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                Try
                    Cursor = Cursors.WaitCursor
                    ' The export runs inside both Using blocks, so the export form's size, mode,
                    ' format and quality are read before that form is disposed.
                    ExportService.ExportFlagshipComposite(_document, dialog.FileName, form.ExportSize, form.ExportModeName, form.ExportFormatName, form.JpegQuality)
                    ' Only the file name, not its folder, appears in the status text.
                    lblStatus.Text = "Flagship export saved: " & IO.Path.GetFileName(dialog.FileName)
                Catch ex As Exception
                    AppLogger.LogException("Flagship export failed", ex)
                    MessageBox.Show(Me, ex.Message, "Flagship Export", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Cursor = Cursors.Default
                End Try
            End Using
        End Using
    End Sub

    Private Sub mnuCopyMerged_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Try
            ' A PNG copy keeps the alpha channel. The plain image is decoded from it and kept
            ' undisposed with its stream: Mono's clipboard reads it only when it is pasted.
            Using composite = _document.RenderComposite(True)
                Dim png As New IO.MemoryStream()
                composite.Save(png, ImageFormat.Png)
                Dim data As New DataObject("PNG", png)
                data.SetImage(Image.FromStream(New IO.MemoryStream(png.ToArray())))
                ' Passing True asks the clipboard to keep the data after the application exits.
                Clipboard.SetDataObject(data, True)
            End Using
            lblStatus.Text = "Merged composite copied to clipboard"
        Catch ex As Exception
            AppLogger.LogException("Copy merged failed", ex)
            MessageBox.Show(Me, ex.Message, "Copy Merged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuPasteLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        ' A PNG keeps the alpha channel, so it is taken before the plain image.
        Dim png = TryCast(Clipboard.GetData("PNG"), IO.Stream)
        ' TryCast yields Nothing for a PNG payload that is not a Stream, so that case falls back
        ' to GetImage. Using accepts a Nothing image, and the check below handles it.
        Using image = If(png IsNot Nothing, Drawing.Image.FromStream(png), Clipboard.GetImage())
            If image Is Nothing Then
                MessageBox.Show(Me, "The clipboard does not contain an image.", "Paste as Layer", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The image is disposed when the Using ends, after AddGeneratedLayer has made its copy
            ' from it.
            AddGeneratedLayer(image, "Pasted Layer", "Paste Layer", "Clipboard pasted as new layer")
        End Using
    End Sub

    ' ---- Image > Adjustments -------------------------------------------------------------------

    Private Sub mnuSmartAutoTone_Click(sender As Object, e As EventArgs)
        ' Parameterless filters pass the service method directly, because it already has the
        ' Func(Of Bitmap, Bitmap) shape that ApplyActiveLayerFilter expects.
        ApplyActiveLayerFilter("Smart Auto Tone", AddressOf ImageFilterService.SmartAutoTone, "Smart auto tone applied")
    End Sub

    Private Sub mnuAutoEnhance_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Auto Enhance", AddressOf ImageFilterService.AutoEnhance, "Auto enhance applied")
    End Sub

    Private Sub mnuGrayscale_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Grayscale", AddressOf ImageFilterService.Grayscale, "Grayscale applied")
    End Sub

    Private Sub mnuSepia_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Sepia", AddressOf ImageFilterService.Sepia, "Sepia applied")
    End Sub

    Private Sub mnuInvert_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Invert", AddressOf ImageFilterService.Invert, "Colors inverted")
    End Sub

    Private Sub mnuAdvancedColor_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        Using dialog As New AdvancedColorForm()
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' If all four values are zero, this returns before ApplyActiveLayerFilter, so a
            ' neutral dialog adds no history entry and no dirty mark.
            If dialog.Exposure = 0 AndAlso dialog.Temperature = 0 AndAlso dialog.Tint = 0 AndAlso dialog.Vibrance = 0 Then Return
            ' The lambda reads the dialog's properties. This works because ApplyActiveLayerFilter
            ' runs synchronously inside the Using block, before the dialog is disposed. Every
            ' dialog-backed filter below follows the same order.
            ApplyActiveLayerFilter("Advanced Color", Function(source) ImageFilterService.AdvancedColor(source, dialog.Exposure, dialog.Temperature, dialog.Tint, dialog.Vibrance), "Advanced color applied")
        End Using
    End Sub

    Private Sub mnuToneCurves_Click(sender As Object, e As EventArgs)
        ' Range -100 to 100, default 25, no decimals, step 1. The chosen Decimal is converted with
        ' CInt for the service.
        PromptAndApplyLayerFilter("Tone Curves Studio", "S-curve contrast (-100 to 100)", -100, 100, 25, 0, 1, Function(source, value) ImageFilterService.ToneCurve(source, CInt(value)))
    End Sub

    Private Sub mnuColorBalance_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        Dim cyanRed, magentaGreen, yellowBlue As Decimal
        ' The three prompts run in order, and cancelling any of them returns before anything is
        ' applied. Unlike Advanced Color, three zeros still run the filter and add an undo step.
        If Not PromptValue("Color Balance", "Cyan (-) to red (+)", -100, 100, 0, 0, 1, cyanRed) Then Return
        If Not PromptValue("Color Balance", "Magenta (-) to green (+)", -100, 100, 0, 0, 1, magentaGreen) Then Return
        If Not PromptValue("Color Balance", "Yellow (-) to blue (+)", -100, 100, 0, 0, 1, yellowBlue) Then Return
        ApplyActiveLayerFilter("Color Balance", Function(source) ImageFilterService.ColorBalance(source, CInt(cyanRed), CInt(magentaGreen), CInt(yellowBlue)), "Color balance applied")
    End Sub

    Private Sub mnuReplaceColor_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        ' The dialog is seeded with the current primary and secondary colours. Its source, target
        ' and tolerance go unchanged to the service.
        Using dialog As New ColorReplaceForm(canvas.PrimaryColor, canvas.SecondaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ApplyActiveLayerFilter("Replace Color", Function(source) ImageFilterService.ReplaceColor(source, dialog.SourceColor, dialog.TargetColor, dialog.Tolerance), "Color replaced")
        End Using
    End Sub

    Private Sub mnuShadowsHighlights_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        Dim shadowLift, highlightRecovery As Decimal
        ' Cancelling either prompt abandons the command. The defaults are 30 % lift and 20 %
        ' recovery, each limited to 0 to 100.
        If Not PromptValue("Shadows / Highlights", "Shadow lift (%)", 0, 100, 30, 0, 1, shadowLift) Then Return
        If Not PromptValue("Shadows / Highlights", "Highlight recovery (%)", 0, 100, 20, 0, 1, highlightRecovery) Then Return
        ApplyActiveLayerFilter("Shadows / Highlights", Function(source) ImageFilterService.ShadowsHighlights(source, CInt(shadowLift), CInt(highlightRecovery)), "Shadows / highlights applied")
    End Sub

    Private Sub mnuClarity_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Clarity", "Clarity amount (%)", 0, 100, 35, 0, 1, Function(source, value) ImageFilterService.Clarity(source, CInt(value)))
    End Sub

    Private Sub mnuDehaze_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Dehaze", "Dehaze strength (%)", 0, 100, 35, 0, 1, Function(source, value) ImageFilterService.Dehaze(source, CInt(value)))
    End Sub

    Private Sub mnuBrightnessContrast_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        Using dialog As New AdjustmentDialog()
            ' Cancelling, or leaving both values at zero, returns without running the filter or
            ' adding history.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse (dialog.Brightness = 0 AndAlso dialog.Contrast = 0) Then Return
            ApplyActiveLayerFilter("Brightness / Contrast", Function(source) ImageFilterService.BrightnessContrast(source, dialog.Brightness, dialog.Contrast), "Brightness / contrast applied")
        End Using
    End Sub

    Private Sub mnuSaturation_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Saturation", "Saturation change (%)", -100, 100, 25, 0, 1, Function(source, value) ImageFilterService.Saturation(source, CInt(value)))
    End Sub

    Private Sub mnuGamma_Click(sender As Object, e As EventArgs)
        ' This is the one prompt here that allows fractions: two decimals, steps of 0.05, range
        ' 0.1 to 5, default 1. CDbl keeps the fraction that CInt would round away.
        PromptAndApplyLayerFilter("Gamma", "Gamma", 0.1D, 5D, 1D, 2, 0.05D, Function(source, value) ImageFilterService.Gamma(source, CDbl(value)))
    End Sub

    ' ---- Image ---------------------------------------------------------------------------------

    Private Sub mnuResize_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New ResizeDialog(_document.CanvasSize)
            ' An unchanged size returns before ApplyDocumentChange, so it adds no history entry
            ' and keeps the current view.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse dialog.NewSize = _document.CanvasSize Then Return
            ' The size is copied into a local, so the lambda and the status text use the same
            ' value. For 1200 × 800 the status reads "Image resized to 1200 × 800".
            Dim newSize = dialog.NewSize
            ApplyDocumentChange("Resize Image", Sub() _document.ResizeImage(newSize), "Image resized to " & newSize.Width.ToString(CultureInfo.InvariantCulture) & " × " & newSize.Height.ToString(CultureInfo.InvariantCulture))
        End Using
    End Sub

    Private Sub mnuCanvasSize_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New CanvasSizeDialog(_document.CanvasSize)
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse dialog.NewSize = _document.CanvasSize Then Return
            Dim newSize = dialog.NewSize
            ' CenterContent is captured alongside the size and passed to ResizeCanvas with it.
            Dim center = dialog.CenterContent
            ApplyDocumentChange("Canvas Size", Sub() _document.ResizeCanvas(newSize, center), "Canvas resized to " & newSize.Width.ToString(CultureInfo.InvariantCulture) & " × " & newSize.Height.ToString(CultureInfo.InvariantCulture))
        End Using
    End Sub

    ''' <summary>
    ''' Marks the largest centred rectangle of the chosen ratio inside the margin; only the
    ''' selection changes, and Crop to Selection commits it.
    ''' </summary>
    Private Sub mnuCropPresets_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New CropPresetForm()
            ' A zero or negative ratio term returns before the scale calculation, which divides by
            ' both terms.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse dialog.RatioWidth <= 0 OrElse dialog.RatioHeight <= 0 Then Return
            Dim canvasSize = _document.CanvasSize
            ' Trace for a 1000 × 800 canvas, 10 % margin and ratio 16:9. The available space is
            ' 800 × 640, and the scale is Min(800 / 16, 640 / 9) = 50. The rectangle is 800 × 450
            ' at (100, 175). Taking the smaller scale makes the ratio fit in both dimensions.
            Dim availableWidth = canvasSize.Width * (1.0 - 2.0 * dialog.MarginPercent / 100.0)
            Dim availableHeight = canvasSize.Height * (1.0 - 2.0 * dialog.MarginPercent / 100.0)
            Dim scale = Math.Min(availableWidth / dialog.RatioWidth, availableHeight / dialog.RatioHeight)
            ' Math.Max keeps each side at least 1 pixel. At a 50 % margin the available space is
            ' 0, so the selection becomes a 1 × 1 square near the centre.
            Dim width = Math.Max(1, CInt(Math.Floor(dialog.RatioWidth * scale)))
            Dim height = Math.Max(1, CInt(Math.Floor(dialog.RatioHeight * scale)))
            ' Integer division centres the rectangle and puts any odd leftover pixel on the right
            ' or bottom. With 201 spare pixels of width, the left offset is 100 and 101 remain on
            ' the right.
            canvas.SetSelection(New Rectangle((canvasSize.Width - width) \ 2, (canvasSize.Height - height) \ 2, width, height))
            lblStatus.Text = String.Format(CultureInfo.InvariantCulture, "Crop selection {0} × {1} ({2}:{3}) — use Image > Crop to Selection", width, height, dialog.RatioWidth, dialog.RatioHeight)
        End Using
    End Sub

    Private Sub mnuCrop_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        ' The rectangle is read before ApplyDocumentChange, which clears the canvas selection
        ' after a successful crop. The lambda and the status text therefore use the value captured
        ' here.
        Dim selection = canvas.SelectionRectangle
        If selection.IsEmpty Then
            MessageBox.Show(Me, "Create a marquee selection first, or use Select All.", "Crop", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ApplyDocumentChange("Crop to Selection", Sub() _document.Crop(selection), "Cropped to " & selection.Width.ToString(CultureInfo.InvariantCulture) & " × " & selection.Height.ToString(CultureInfo.InvariantCulture))
    End Sub

    Private Sub mnuDocumentInfo_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Dim layers = _document.Layers
        ' Visible and locked layers are counted independently, so one layer can appear in both
        ' counts. A blank file path shows as "unsaved".
        MessageBox.Show(Me,
                        "Name: " & _document.Name & Environment.NewLine &
                        "Canvas: " & _document.CanvasSize.Width.ToString(CultureInfo.InvariantCulture) & " × " & _document.CanvasSize.Height.ToString(CultureInfo.InvariantCulture) & " px" & Environment.NewLine &
                        "Layers: " & layers.Count.ToString(CultureInfo.InvariantCulture) & " (" & Enumerable.Count(layers, Function(l) l.Visible).ToString(CultureInfo.InvariantCulture) & " visible, " & Enumerable.Count(layers, Function(l) l.IsLocked).ToString(CultureInfo.InvariantCulture) & " locked)" & Environment.NewLine &
                        "Active layer: " & If(_document.ActiveLayer Is Nothing, "none", _document.ActiveLayer.Name) & Environment.NewLine &
                        "Guides: " & _document.Guides.Count.ToString(CultureInfo.InvariantCulture) & " • Named selections: " & _document.NamedSelections.Count.ToString(CultureInfo.InvariantCulture) & " • Layer comps: " & _document.LayerComps.Count.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
                        "File: " & If(String.IsNullOrWhiteSpace(_document.FilePath), "unsaved", _document.FilePath) & Environment.NewLine &
                        "Modified: " & If(_dirty, "yes", "no") & Environment.NewLine &
                        "Title: " & _document.Metadata.Title & Environment.NewLine &
                        "Author: " & _document.Metadata.Author,
                        "Document Information",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
    End Sub

    Private Sub mnuMetadata_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New MetadataForm(_document.Metadata)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim current = _document.Metadata
            Dim updated = dialog.BuildMetadata()
            ' The five text fields are compared ordinally, so even a change of case counts as an
            ' edit. When none differ, OK adds no history entry and does not mark the document
            ' dirty.
            If String.Equals(current.Title, updated.Title, StringComparison.Ordinal) AndAlso String.Equals(current.Author, updated.Author, StringComparison.Ordinal) AndAlso
               String.Equals(current.Copyright, updated.Copyright, StringComparison.Ordinal) AndAlso String.Equals(current.Keywords, updated.Keywords, StringComparison.Ordinal) AndAlso
               String.Equals(current.Description, updated.Description, StringComparison.Ordinal) Then Return
            _history.Push(_document, "Document Metadata")
            _document.Metadata = updated
            MarkDirty("Document metadata updated")
        End Using
    End Sub

    ''' <summary>
    ''' This does its own lock check with a transform-specific message instead of calling
    ''' CanEditActiveLayer.
    ''' </summary>
    Private Sub mnuSmartTransform_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        Dim layer = _document.ActiveLayer
        If layer.IsLocked Then
            MessageBox.Show(Me, "Unlock the active layer before transforming it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Using dialog As New LayerTransformForm(layer)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Only size and offset are compared. If both are unchanged, the command stops here
            ' whichever resampling mode was picked, and no history entry is added.
            If dialog.LayerSize = layer.Bitmap.Size AndAlso dialog.LayerOffset = New Point(layer.OffsetX, layer.OffsetY) Then
                lblStatus.Text = "Layer transform unchanged"
                Return
            End If
            Try
                ' The entry is pushed before TransformActiveLayer, so undo restores the layer's
                ' old size and offset. If the transform throws, the entry remains.
                _history.Push(_document, "Smart Layer Transform")
                _document.TransformActiveLayer(dialog.LayerSize, dialog.LayerOffset, dialog.ResamplingMode)
                MarkDirty("Smart layer transform applied")
            Catch ex As Exception
                AppLogger.LogException("Smart layer transform failed", ex)
                MessageBox.Show(Me, ex.Message, "Smart Layer Transform", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub mnuRotateCW_Click(sender As Object, e As EventArgs)
        ApplyDocumentChange("Rotate 90° Clockwise", Sub() _document.Rotate90(True), "Rotated 90° clockwise")
    End Sub

    Private Sub mnuRotateCCW_Click(sender As Object, e As EventArgs)
        ApplyDocumentChange("Rotate 90° Counterclockwise", Sub() _document.Rotate90(False), "Rotated 90° counterclockwise")
    End Sub

    Private Sub mnuFlipH_Click(sender As Object, e As EventArgs)
        ApplyDocumentChange("Flip Horizontal", Sub() _document.Flip(True), "Flipped horizontally", False)
    End Sub

    Private Sub mnuFlipV_Click(sender As Object, e As EventArgs)
        ApplyDocumentChange("Flip Vertical", Sub() _document.Flip(False), "Flipped vertically", False)
    End Sub

    ' ---- Layer ---------------------------------------------------------------------------------

    Private Sub mnuLayerBlendMode_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        ' A missing tag, document or active layer ends the command with no message.
        If item Is Nothing OrElse item.Tag Is Nothing OrElse _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        Dim mode As LayerBlendMode
        ' The tag text is parsed case-insensitively into LayerBlendMode. An unparseable tag, or
        ' the mode already in use, returns without an undo entry.
        If Not [Enum].TryParse(CStr(item.Tag), True, mode) OrElse mode = _document.ActiveLayer.BlendMode Then Return
        _history.Push(_document, "Layer Blend Mode")
        _document.ActiveLayer.BlendMode = mode
        ' The status uses the enum member's own name, so its casing can differ from the tag's.
        MarkDirty("Blend mode: " & mode.ToString())
    End Sub

    Private Sub mnuLayerEffects_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        Using dialog As New LayerEffectsDialog()
            ' With neither shadow nor stroke enabled, the command returns. Otherwise every dialog
            ' value is passed, including those of an effect that is switched off.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse Not (dialog.EnableShadow OrElse dialog.EnableStroke) Then Return
            ApplyActiveLayerFilter("Layer Effects", Function(source) LayerEffectService.ApplyEffects(source, dialog.EnableShadow, dialog.ShadowDistance, dialog.ShadowOpacity, dialog.EnableStroke, dialog.StrokeWidth, dialog.StrokeColor), "Layer effects applied")
        End Using
    End Sub

    ''' <summary>
    ''' The dialog edits the document's comps in place, so the state before it is kept and pushed
    ''' only when something changed.
    ''' </summary>
    Private Sub mnuLayerComps_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using before = _document.DeepClone(), dialog As New LayerCompsForm(_document)
            ' The dialog result is not checked. Only the Changed flag decides whether the
            ' pre-dialog clone becomes a history entry.
            dialog.ShowDialog(Me)
            If Not dialog.Changed Then Return
            _history.Push(before, "Layer Comps")
            MarkDirty("Layer comps updated")
        End Using
    End Sub

    Private Sub mnuFlatten_Click(sender As Object, e As EventArgs)
        ApplyDocumentChange("Flatten Image", Sub() _document.Flatten(), "Image flattened", False)
    End Sub

    ' ---- Filter and Creative -------------------------------------------------------------------

    Private Sub mnuNoiseReduction_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Noise Reduction", AddressOf ImageFilterService.NoiseReduction, "Noise reduction applied")
    End Sub

    Private Sub mnuUnsharpMask_Click(sender As Object, e As EventArgs)
        ' Amount runs from 0 to 300 in steps of 5, default 80.
        PromptAndApplyLayerFilter("Unsharp Mask", "Amount (%)", 0, 300, 80, 0, 5, Function(source, value) ImageFilterService.UnsharpMask(source, CInt(value)))
    End Sub

    Private Sub mnuSharpen_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Sharpen", AddressOf ImageFilterService.Sharpen, "Sharpen applied")
    End Sub

    Private Sub mnuBlur_Click(sender As Object, e As EventArgs)
        ' Soft Blur has no prompt and always passes 2 to ImageFilterService.Blur.
        ApplyActiveLayerFilter("Soft Blur", Function(source) ImageFilterService.Blur(source, 2), "Soft blur applied")
    End Sub

    Private Sub mnuEdgeDetect_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Edge Detect", AddressOf ImageFilterService.EdgeDetect, "Edge detect applied")
    End Sub

    Private Sub mnuEmboss_Click(sender As Object, e As EventArgs)
        ApplyActiveLayerFilter("Emboss", AddressOf ImageFilterService.Emboss, "Emboss applied")
    End Sub

    Private Sub mnuPixelate_Click(sender As Object, e As EventArgs)
        ' Cell size runs from 2 to 256 pixels, default 12.
        PromptAndApplyLayerFilter("Pixelate", "Cell size (px)", 2, 256, 12, 0, 1, Function(source, value) ImageFilterService.Pixelate(source, CInt(value)))
    End Sub

    Private Sub mnuPosterize_Click(sender As Object, e As EventArgs)
        ' Levels per channel run from 2 to 64, default 6.
        PromptAndApplyLayerFilter("Posterize", "Levels per channel", 2, 64, 6, 0, 1, Function(source, value) ImageFilterService.Posterize(source, CInt(value)))
    End Sub

    Private Sub mnuThreshold_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Threshold", "Luminance threshold", 0, 255, 128, 0, 1, Function(source, value) ImageFilterService.Threshold(source, CInt(value)))
    End Sub

    Private Sub mnuVignette_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Vignette", "Strength (%)", 0, 100, 48, 0, 1, Function(source, value) ImageFilterService.Vignette(source, CInt(value)))
    End Sub

    Private Sub mnuChromaticAberration_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Chromatic Aberration", "Channel offset (px)", 1, 64, 4, 0, 1, Function(source, value) ImageFilterService.ChromaticAberration(source, CInt(value)))
    End Sub

    Private Sub mnuFilmGrain_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Film Grain", "Grain amount (%)", 0, 100, 20, 0, 1, Function(source, value) ImageFilterService.FilmGrain(source, CInt(value)))
    End Sub

    Private Sub mnuSolarize_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Solarize", "Threshold", 0, 255, 128, 0, 1, Function(source, value) ImageFilterService.Solarize(source, CInt(value)))
    End Sub

    Private Sub mnuHalftone_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Halftone", "Dot cell size (px)", 3, 64, 8, 0, 1, Function(source, value) ImageFilterService.Halftone(source, CInt(value)))
    End Sub

    Private Sub mnuBloom_Click(sender As Object, e As EventArgs)
        PromptAndApplyLayerFilter("Bloom", "Bloom strength (%)", 0, 100, 45, 0, 1, Function(source, value) ImageFilterService.Bloom(source, CInt(value)))
    End Sub

    Private Sub mnuMirrorQuadrants_Click(sender As Object, e As EventArgs)
        ' Reuses the Symmetry Studio service with the fixed mode "Mirror Quadrants" and rotation
        ' 0, so no dialog is shown.
        ApplyActiveLayerFilter("Mirror Quadrants", Function(source) CreativeTransformService.ApplySymmetry(source, "Mirror Quadrants", 0), "Mirror quadrants applied")
    End Sub

    Private Sub mnuGradientMap_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        ' The secondary colour is passed first and the primary second. The shadow colour,
        ' highlight colour, midpoint and intensity the form returns go unchanged to the filter.
        Using dialog As New GradientMapForm(canvas.SecondaryColor, canvas.PrimaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ApplyActiveLayerFilter("Gradient Map", Function(source) ImageFilterService.GradientMap(source, dialog.ShadowColor, dialog.HighlightColor, dialog.Midpoint, dialog.Intensity), "Gradient map applied")
        End Using
    End Sub

    Private Sub mnuSymmetryStudio_Click(sender As Object, e As EventArgs)
        If Not CanEditActiveLayer() Then Return
        ' The dialog is built only after the lock check and receives the layer's live bitmap.
        ' ApplyActiveLayerFilter later replaces that bitmap with the filtered result.
        Using dialog As New SymmetryStudioForm(_document.ActiveLayer.Bitmap)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ApplyActiveLayerFilter("Symmetry Studio", Function(source) CreativeTransformService.ApplySymmetry(source, dialog.SymmetryMode, dialog.RotationDegrees), "Symmetry applied: " & dialog.SymmetryMode)
        End Using
    End Sub

    Private Sub mnuCreativeGenerator_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New CreativeGeneratorForm(_document.CanvasSize, canvas.PrimaryColor, canvas.SecondaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' The pattern is sized to the canvas and disposed when its Using ends, after
            ' AddGeneratedLayer has taken its copy. The frame, texture and light layers below
            ' follow the same order.
            Using pattern = CreativeGeneratorService.CreatePattern(_document.CanvasSize, dialog.SelectedPattern, dialog.PrimaryPatternColor, dialog.SecondaryPatternColor, dialog.PatternScale, dialog.PatternOpacity, dialog.PatternSeed)
                AddGeneratedLayer(pattern, dialog.LayerName, "Creative Generator", "Creative pattern layer created")
            End Using
        End Using
    End Sub

    Private Sub mnuFrameStudio_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New FrameStudioForm(canvas.PrimaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Using frame = CreativeGeneratorService.CreateFrame(_document.CanvasSize, dialog.FrameStyleName, dialog.FrameColor, dialog.FrameThickness, dialog.FrameOpacity)
                AddGeneratedLayer(frame, dialog.LayerName, "Frame & Border", "Frame layer created")
            End Using
        End Using
    End Sub

    Private Sub mnuTextureStudio_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New TextureStudioForm(canvas.PrimaryColor, canvas.SecondaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Using texture = CreativeOverlayService.CreateTexture(_document.CanvasSize, dialog.TextureName, dialog.TexturePrimaryColor, dialog.TextureSecondaryColor, dialog.IntensityPercent, dialog.TextureScale, dialog.TextureSeed)
                AddGeneratedLayer(texture, dialog.LayerName, "Texture Studio", "Texture layer created")
            End Using
        End Using
    End Sub

    Private Sub mnuLightStudio_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New LightStudioForm(canvas.PrimaryColor, canvas.SecondaryColor)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Using light = CreativeOverlayService.CreateLight(_document.CanvasSize, dialog.LightName, dialog.LightPrimaryColor, dialog.LightSecondaryColor, dialog.IntensityPercent, dialog.RadiusPercent, dialog.CenterPercent)
                AddGeneratedLayer(light, dialog.LayerName, "Light Studio", "Light layer created")
            End Using
        End Using
    End Sub

    Private Sub mnuPaletteLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Dim colors As IReadOnlyList(Of Color)
        ' The composite is rendered only for analysis and is disposed before the swatch bitmap is
        ' built.
        Using composite = _document.RenderComposite(True)
            colors = ImageAnalysisService.Analyze(composite, 12).DominantColors
        End Using
        ' With no dominant colours, only the status text changes: no layer or history entry is
        ' created, and the swatch builder never receives an empty list.
        If colors.Count = 0 Then
            lblStatus.Text = "No opaque colors to sample"
            Return
        End If
        Using swatches = CreatePaletteSwatchBitmap(colors)
            AddGeneratedLayer(swatches, "Palette Swatches", "Palette Swatch Layer", "Palette swatch layer created")
        End Using
    End Sub

    Private Sub mnuColorHarmony_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New ColorHarmonyForm(canvas.PrimaryColor)
            ' An empty harmony list returns here, so the swatch builder again never sees zero
            ' colours.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse dialog.HarmonyColors.Count = 0 Then Return
            Using swatches = CreatePaletteSwatchBitmap(dialog.HarmonyColors)
                AddGeneratedLayer(swatches, "Color Harmony", "Color Harmony Palette", "Color harmony palette layer created")
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' One 96-pixel square per colour in a row, each with its hex code beneath.
    ''' </summary>
    Private Shared Function CreatePaletteSwatchBitmap(colors As IReadOnlyList(Of Color)) As Bitmap
        Const Cell As Integer = 96
        ' Each colour gets a 96-pixel cell plus a 28-pixel label strip, so five colours give a 480
        ' × 124 bitmap. An empty list would ask for a zero width, which the Bitmap constructor
        ' rejects, and both callers return before calling with one.
        Dim swatches As New Bitmap(colors.Count * Cell, Cell + 28, PixelFormat.Format32bppArgb)
        Using graphics = Drawing.Graphics.FromImage(swatches), font As New Font("Segoe UI", 10.0F, FontStyle.Bold, GraphicsUnit.Pixel), format As New StringFormat With {.Alignment = StringAlignment.Center}
            graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            For index = 0 To colors.Count - 1
                Dim tone = colors(index)
                ' Alpha is forced to 255, so a translucent colour still paints an opaque square.
                Using brush As New SolidBrush(Color.FromArgb(255, tone))
                    graphics.FillRectangle(brush, index * Cell, 0, Cell, Cell)
                End Using
                graphics.FillRectangle(Brushes.Black, index * Cell, Cell, Cell, 28)
                ' The label leaves out alpha. A colour with R 255, G 128, B 0 prints "#FF8000",
                ' centred in a 20-pixel-high box that starts 6 pixels into the strip.
                graphics.DrawString($"#{tone.R:X2}{tone.G:X2}{tone.B:X2}", font, Brushes.White, New RectangleF(index * Cell, Cell + 6, Cell, 20), format)
            Next
        End Using
        Return swatches
    End Function

    Private Sub mnuWatermark_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New WatermarkForm()
            ' Blank or whitespace-only text returns. Otherwise the text is trimmed, so leading and
            ' trailing spaces do not affect measuring or placement.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse String.IsNullOrWhiteSpace(dialog.WatermarkText) Then Return
            Using watermark = CreateWatermarkBitmap(_document.CanvasSize, dialog.WatermarkText.Trim(), dialog.FontSizePoints, dialog.WatermarkColor, dialog.OpacityPercent, dialog.Placement, dialog.MarginPixels)
                AddGeneratedLayer(watermark, "Watermark", "Watermark", "Watermark layer created")
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A transparent canvas-sized layer with the text placed by the dialog's placement caption
    ''' ("Top Left", "Top Right", "Center", "Bottom Left" or "Bottom Right") and the opacity baked
    ''' into its alpha.
    ''' </summary>
    Private Shared Function CreateWatermarkBitmap(canvasSize As Size, text As String, fontSizePoints As Single, textColor As Color, opacityPercent As Integer, placement As String, margin As Integer) As Bitmap
        Dim watermark As New Bitmap(canvasSize.Width, canvasSize.Height, PixelFormat.Format32bppArgb)
        ' Opacity maps 0 to 100 % onto alpha through CInt, which rounds half to even. 50 % gives
        ' 127.5, stored as 128, and 100 % gives 255. The clamp holds values outside 0 to 100
        ' within a valid alpha.
        Using graphics = Drawing.Graphics.FromImage(watermark), font As New Font("Segoe UI", fontSizePoints, FontStyle.Bold, GraphicsUnit.Point), brush As New SolidBrush(Color.FromArgb(Math.Clamp(CInt(opacityPercent * 2.55), 0, 255), textColor))
            graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Dim size = graphics.MeasureString(text, font)
            ' A caption ending in "Left" uses the margin, "Center" centres, and every other
            ' caption lands on the right. On a 1920 × 1080 canvas, with text measured at 300 × 60
            ' and a 24-pixel margin, "Bottom Right" gives x = 1596 and y = 996.
            Dim x = If(placement.EndsWith("Left", StringComparison.Ordinal), margin, If(placement = "Center", (canvasSize.Width - size.Width) / 2, canvasSize.Width - size.Width - margin))
            ' Vertical placement mirrors this: captions starting with "Top" sit at the margin,
            ' "Center" is centred, and all others are measured up from the bottom edge.
            Dim y = If(placement.StartsWith("Top", StringComparison.Ordinal), margin, If(placement = "Center", (canvasSize.Height - size.Height) / 2, canvasSize.Height - size.Height - margin))
            graphics.DrawString(text, font, brush, CSng(x), CSng(y))
        End Using
        Return watermark
    End Function

    ' ---- Universe FX, Legendary FX and the Effects inspector -----------------------------------

    Private Sub mnuUniverseEffect_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        ' The menu item's Tag carries the effect name, and items without a tag do nothing.
        If item Is Nothing OrElse item.Tag Is Nothing Then Return
        ApplyUniverseEffect(CStr(item.Tag))
    End Sub

    Private Sub mnuLegendaryEffect_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        If item Is Nothing OrElse item.Tag Is Nothing Then Return
        ApplyLegendaryEffect(CStr(item.Tag))
    End Sub

    Private Sub ApplyUniverseEffect(effectName As String)
        If Not RequireCommercialFeature("Universe FX") Then Return
        ' The commercial check runs first. Unknown names then return silently, so only names the
        ' service lists reach ApplyActiveLayerFilter.
        If Not UniverseEffectService.EffectNames.Contains(effectName) Then Return
        ' "Universe FX: " plus the name becomes the undo label, the log prefix and the error
        ' caption through ApplyActiveLayerFilter.
        ApplyActiveLayerFilter("Universe FX: " & effectName, Function(source) UniverseEffectService.Apply(effectName, source), "Universe FX applied: " & effectName)
    End Sub

    Private Sub ApplyLegendaryEffect(effectName As String)
        If Not RequireCommercialFeature("Legendary FX") Then Return
        If Not LegendaryEffectService.EffectNames.Contains(effectName) Then Return
        ApplyActiveLayerFilter("Legendary FX: " & effectName, Function(source) LegendaryEffectService.Apply(effectName, source), "Legendary FX applied: " & effectName)
    End Sub

    Private Sub mnuShowUniverseEffects_Click(sender As Object, e As EventArgs)
        ShowEffectsCategory("Universe FX")
    End Sub

    Private Sub mnuShowLegendaryEffects_Click(sender As Object, e As EventArgs)
        ShowEffectsCategory("Legendary FX")
    End Sub

    Private Sub mnuShowCreativeEffects_Click(sender As Object, e As EventArgs)
        ShowEffectsCategory("Creative Filters")
    End Sub

    Private Sub mnuShowEffectsTab_Click(sender As Object, e As EventArgs)
        ShowInspectorTab("Effects")
    End Sub

    Private Sub ShowEffectsCategory(category As String)
        ShowInspectorTab("Effects")
        ' The category is chosen only after the tab is shown. The string has to equal a combo box
        ' item for the selection to change.
        cboEffectCategory.SelectedItem = category
    End Sub

    Private Sub mnuShowTab_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        If item Is Nothing OrElse item.Tag Is Nothing Then Return
        ' Convert.ToString with the invariant culture turns the Tag into caption text.
        ' ShowInspectorTab ignores a caption that matches no tab.
        ShowInspectorTab(Convert.ToString(item.Tag, CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Selects the inspector tab whose caption matches, showing the inspector (and leaving
    ''' distraction-free mode) first when it is hidden. An unknown caption does nothing.
    ''' </summary>
    Private Sub ShowInspectorTab(tabName As String)
        Dim page = rightTabs.TabPages.Cast(Of TabPage)().FirstOrDefault(Function(p) String.Equals(p.Text, tabName, StringComparison.OrdinalIgnoreCase))
        If page Is Nothing Then Return
        ' Distraction-free mode is left through its toggle handler, which reapplies the workspace
        ' metrics before the tab is selected.
        If _distractionFree Then mnuDistractionFree_Click(Me, EventArgs.Empty)
        ' Metrics are reapplied only when the inspector was hidden. Selecting a tab in an
        ' inspector that is already shown does not reapply them.
        If Not _inspectorPanelVisible Then
            _inspectorPanelVisible = True
            ApplyFlagshipWorkspaceMetrics()
        End If
        rightTabs.SelectedTab = page
        lblStatus.Text = page.Text & " inspector"
    End Sub

    ''' <summary>
    ''' Fills the effect list from the chosen category and the search text. It runs from the
    ''' constructor as well, before any document exists.
    ''' </summary>
    Private Sub PopulateEffectsBrowser()
        ' An empty query matches every name, because IndexOf with an empty string returns 0 for
        ' any text.
        Dim query = txtEffectSearch.Text.Trim()
        ' BeginUpdate and EndUpdate sit in Try/Finally, so repainting is suspended while the list
        ' is rebuilt and resumes even if filling throws.
        lstEffects.BeginUpdate()
        Try
            lstEffects.Items.Clear()
            ' With no category selected, the Universe FX names are listed. This is the same
            ' default that ApplySelectedEffect_Click reaches through its Case Else.
            lstEffects.Items.AddRange(EffectNamesOf(CStr(If(cboEffectCategory.SelectedItem, "Universe FX"))).Where(Function(n) n.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0).Cast(Of Object)().ToArray())
            ' The first match is selected, so Apply has a target without an extra click.
            If lstEffects.Items.Count > 0 Then lstEffects.SelectedIndex = 0
        Finally
            lstEffects.EndUpdate()
        End Try
        ' The Apply button is enabled only when at least one name matched the search.
        btnApplyEffect.Enabled = lstEffects.Items.Count > 0
    End Sub

    Private Function EffectNamesOf(category As String) As IEnumerable(Of String)
        Select Case category
            Case "Legendary FX"
                Return LegendaryEffectService.EffectNames
            Case "Creative Filters"
                ' Creative and classic names come from the dictionary keys, so adding an entry to
                ' either dictionary both lists it and lets Apply dispatch it.
                Return _creativeFilters.Keys
            Case "Classic Filters"
                Return _classicFilters.Keys
            Case Else
                Return UniverseEffectService.EffectNames
        End Select
    End Function

    Private Sub EffectBrowserFilterChanged(sender As Object, e As EventArgs)
        PopulateEffectsBrowser()
    End Sub

    Private Sub ApplySelectedEffect_Click(sender As Object, e As EventArgs)
        Dim effectName = TryCast(lstEffects.SelectedItem, String)
        If String.IsNullOrWhiteSpace(effectName) Then
            lblStatus.Text = "Select an effect first"
            Return
        End If
        Dim handler As EventHandler = Nothing
        ' CStr of a missing selection gives Nothing, which falls to Case Else, matching the
        ' browser's default category.
        Select Case CStr(cboEffectCategory.SelectedItem)
            Case "Legendary FX"
                ApplyLegendaryEffect(effectName)
            Case "Creative Filters"
                ' Dispatch calls the stored menu handler with Me as sender. TryGetValue fills the
                ' handler variable declared above, and a name not in the dictionary is ignored.
                If _creativeFilters.TryGetValue(effectName, handler) Then handler(Me, EventArgs.Empty)
            Case "Classic Filters"
                If _classicFilters.TryGetValue(effectName, handler) Then handler(Me, EventArgs.Empty)
            Case Else
                ApplyUniverseEffect(effectName)
        End Select
    End Sub

    ' ---- Tools and colours ---------------------------------------------------------------------

    Private Sub mnuToolSelect_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        If item Is Nothing OrElse item.Tag Is Nothing Then Return
        ' The Tag must hold a boxed EditorTool, which CType unboxes. The status then shows the
        ' tool's enum name.
        canvas.Tool = CType(item.Tag, EditorTool)
        RefreshToolButtonHighlight()
        lblStatus.Text = canvas.Tool.ToString() & " tool"
    End Sub

    Private Sub mnuSwapColors_Click(sender As Object, e As EventArgs)
        ' A swap is SetColors called with the two current colours reversed.
        SetColors(canvas.SecondaryColor, canvas.PrimaryColor, "Foreground and background colors swapped")
    End Sub

    ''' <summary>
    ''' In the order of the caption: black foreground, white background.
    ''' </summary>
    Private Sub mnuResetColors_Click(sender As Object, e As EventArgs)
        SetColors(Color.Black, Color.White, "Colors reset to black / white")
    End Sub

    ' ---- View ----------------------------------------------------------------------------------

    Private Sub mnuFit_Click(sender As Object, e As EventArgs)
        canvas.FitToWindow()
    End Sub

    Private Sub mnuActual_Click(sender As Object, e As EventArgs)
        canvas.ActualPixels()
    End Sub

    Private Sub mnuZoomIn_Click(sender As Object, e As EventArgs)
        ' Zoom steps by a factor of 1.15 in each direction. Zooming in from 1.0 gives 1.15, and
        ' zooming out returns to 1.0 within float rounding.
        canvas.Zoom = canvas.Zoom * 1.15F
    End Sub

    Private Sub mnuZoomOut_Click(sender As Object, e As EventArgs)
        canvas.Zoom = canvas.Zoom / 1.15F
    End Sub

    Private Sub mnuCenterView_Click(sender As Object, e As EventArgs)
        canvas.CenterView()
    End Sub

    Private Sub mnuGrid_Click(sender As Object, e As EventArgs)
        ' Each view toggle updates the canvas and the in-memory settings. Those settings reach
        ' disk when FormClosing saves the whole _settings object.
        Dim isChecked = ToggledState(sender, canvas.ShowGrid)
        canvas.ShowGrid = isChecked
        _settings.ShowGrid = isChecked
        FinishViewToggle("mnuGrid", isChecked, "Grid")
    End Sub

    Private Sub mnuSnapGrid_Click(sender As Object, e As EventArgs)
        Dim isChecked = ToggledState(sender, canvas.SnapToGrid)
        canvas.SnapToGrid = isChecked
        _settings.SnapToGrid = isChecked
        FinishViewToggle("mnuSnapGrid", isChecked, "Snap to grid")
    End Sub

    Private Sub mnuCenterGuides_Click(sender As Object, e As EventArgs)
        Dim isChecked = ToggledState(sender, canvas.ShowCenterGuides)
        canvas.ShowCenterGuides = isChecked
        _settings.ShowCenterGuides = isChecked
        FinishViewToggle("mnuCenterGuides", isChecked, "Center guides")
    End Sub

    Private Sub mnuFuturisticFrame_Click(sender As Object, e As EventArgs)
        Dim isChecked = ToggledState(sender, canvas.FuturisticCanvasFrame)
        canvas.FuturisticCanvasFrame = isChecked
        _settings.ShowFuturisticFrame = isChecked
        FinishViewToggle("mnuFuturisticFrame", isChecked, "Futuristic canvas frame")
    End Sub

    ''' <summary>
    ''' Hides the side panels, dividers, toolbar and status bar; the menu stays so F11 brings them
    ''' back. Turning it off lets the workspace metrics restore the panels.
    ''' </summary>
    Private Sub mnuDistractionFree_Click(sender As Object, e As EventArgs)
        ' The flag is flipped first, and every step below reads the new value.
        _distractionFree = Not _distractionFree
        toolMain.Visible = Not _distractionFree
        statusMain.Visible = Not _distractionFree
        If _distractionFree Then
            ' Zeroing columns 0, 1, 3 and 4 removes their width, and hiding the hosts and dividers
            ' hides their controls. Column 2 is not touched.
            For Each column In {0, 1, 3, 4}
                rootLayout.ColumnStyles(column).SizeType = SizeType.Absolute
                rootLayout.ColumnStyles(column).Width = 0
            Next
            toolsHost.Visible = False
            toolsDivider.Visible = False
            inspectorDivider.Visible = False
            inspectorHost.Visible = False
        Else
            ' Turning the mode off does not reverse the steps above one by one. It reapplies the
            ' workspace metrics, resizes the tool buttons and queues an inspector reflow.
            ApplyFlagshipWorkspaceMetrics()
            ResizeToolButtons()
            QueueInspectorReflow()
        End If
        ' The canvas refits in both directions because its available area changes either way.
        canvas.FitToWindow()
        lblStatus.Text = If(_distractionFree, "Distraction-free canvas on", "Distraction-free canvas off")
    End Sub

    ' ---- Window --------------------------------------------------------------------------------

    Private Sub mnuWorkspaceBalanced_Click(sender As Object, e As EventArgs)
        ' Balanced and Reset Workspace pass identical arguments and differ only in their status
        ' text.
        ApplyWorkspacePreset(DefaultToolsPanelLogical, DefaultInspectorPanelLogical, True, True, "Balanced workspace")
    End Sub

    Private Sub mnuWorkspaceDockSafe_Click(sender As Object, e As EventArgs)
        ' Compact studio and Canvas focus share the minimum widths. Canvas focus differs only by
        ' hiding the inspector.
        ApplyWorkspacePreset(MinToolsPanelLogical, MinInspectorPanelLogical, True, True, "Compact studio workspace")
    End Sub

    Private Sub mnuWorkspaceCanvas_Click(sender As Object, e As EventArgs)
        ApplyWorkspacePreset(MinToolsPanelLogical, MinInspectorPanelLogical, True, False, "Canvas focus workspace")
    End Sub

    Private Sub mnuWorkspaceInspector_Click(sender As Object, e As EventArgs)
        ' Inspector focus keeps the minimum tool rail but asks for a 760 logical inspector. The
        ' wide and Apex presets add a 480 tool rail, and Apex also opens the "Apex" tab.
        ApplyWorkspacePreset(MinToolsPanelLogical, 760, True, True, "Inspector focus workspace")
    End Sub

    Private Sub mnuWorkspaceWidePanels_Click(sender As Object, e As EventArgs)
        ApplyWorkspacePreset(480, 760, True, True, "Studio wide panels workspace")
    End Sub

    Private Sub mnuWorkspaceApex_Click(sender As Object, e As EventArgs)
        ApplyWorkspacePreset(480, 760, True, True, "Studio production workspace", "Apex")
    End Sub

    Private Sub mnuResetWorkspace_Click(sender As Object, e As EventArgs)
        ApplyWorkspacePreset(DefaultToolsPanelLogical, DefaultInspectorPanelLogical, True, True, "Workspace layout reset")
    End Sub

    Private Sub mnuFitWorkspaceToMonitor_Click(sender As Object, e As EventArgs)
        ' Distraction-free mode is turned off first, as the presets do.
        If _distractionFree Then mnuDistractionFree_Click(Me, EventArgs.Empty)
        ' Screen.FromControl picks the monitor holding the largest part of the form. Its
        ' WorkingArea excludes the taskbar and docked bars.
        Dim area = Screen.FromControl(Me).WorkingArea
        ' The window is put in the Normal state first, so the Bounds assignment resizes a normal
        ' window rather than a maximised or minimised one.
        If WindowState <> FormWindowState.Normal Then WindowState = FormWindowState.Normal
        Bounds = area
        ' The panel snapshot is captured and then restored, in that order, only after the new
        ' bounds are in place.
        CaptureWorkspacePanelSnapshot()
        RestoreSavedWorkspacePanels()
        QueueInspectorReflow()
        canvas.FitToWindow()
        ' The status reports the working area in invariant digits, for example "(1920 × 1040)".
        lblStatus.Text = "Workspace fitted to current monitor (" & area.Width.ToString(CultureInfo.InvariantCulture) & " × " & area.Height.ToString(CultureInfo.InvariantCulture) & ")"
    End Sub

    Private Sub mnuReferenceBoard_Click(sender As Object, e As EventArgs)
        Using form As New ReferenceBoardForm()
            form.ShowDialog(Me)
        End Using
    End Sub
End Class

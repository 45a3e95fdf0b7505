' Adds the main window's studio menu commands: a manual recovery save, selection helpers (opaque
' bounds, info, refinement), workspace panel toggles, a safety copy, gated commercial dialogs, a
' saved-version compare, and a command catalog. Most handlers return early when no document is
' open, read `_document` or the canvas selection, and write results back to the canvas,
' `lblStatus` or settings. Dialogs are modal and disposed by `Using`, and their results are
' applied only when they return OK. The hub and the palette both show the list from
' `BuildCommandCatalog` and pass the picked key to `ExecuteCommand`. Panel toggles and the
' designer workspace share `_savedToolsWidth` and `_savedInspectorWidth` through
' `ApplyFlagshipWorkspaceMetrics`.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Text.Json

Partial Public Class MainForm
    Inherits CommercialFormBase

#Region "Release Readiness and Signature Workflows"

    ''' <summary>
    ''' Writes an extra copy of the open document into the autosave directory. The file name is the
    ''' sanitized document name, "-manual-recovery-", and a timestamp in seconds. Two saves within
    ''' the same second therefore target the same path.
    ''' </summary>
    Private Sub mnuSaveRecovery_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return

        Try
            ' The directory is ensured before the path is built and saved to, so a first-run or
            ' deleted autosave folder does not make the save fail.
            AppPaths.EnsureCreated()
            ' The invariant culture keeps the timestamp digits and format the same whatever the
            ' user's regional settings are.
            Dim fileName = String.Concat(SafeFileName(_document.Name), "-manual-recovery-", DateTime.Now.ToString("yyyyMMdd-HHmmss", CultureInfo.InvariantCulture), ".zdps")
            Dim recoveryPath = Path.Combine(AppPaths.AutosaveDirectory, fileName)
            _files.Save(_document, recoveryPath, False)
            lblStatus.Text = "Recovery copy saved"
            MessageBox.Show(Me, "Recovery copy saved to:" & Environment.NewLine & recoveryPath, "Recovery Save", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Any failure, including directory creation or the save itself, is logged and shown to
            ' the user. The status label keeps its previous text on this path.
            AppLogger.LogException("Manual recovery save failed", ex)
            MessageBox.Show(Me, ex.Message, "Recovery Save", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the tight bounding box of the active layer's visible pixels. The box is expressed in
    ''' document coordinates, not layer coordinates.
    ''' </summary>
    Private Sub mnuSelectOpaque_Click(sender As Object, e As EventArgs)
        If _document?.ActiveLayer Is Nothing Then Return

        Dim layer = _document.ActiveLayer
        Dim bounds = FindOpaqueBounds(layer.Bitmap)

        ' A fully transparent layer clears any existing selection instead of leaving the old one
        ' in place.
        If bounds.IsEmpty Then
            canvas.ClearSelection()
            lblStatus.Text = "Active layer contains no opaque pixels"
            Return
        End If

        ' `FindOpaqueBounds` works in the layer bitmap's own pixel space, so the layer offset is
        ' added to place the box on the canvas. Example: opaque pixels spanning local (0,0) to
        ' (9,9) on a layer offset by (100, 50) become a 10×10 selection at X 100, Y 50.
        bounds.Offset(layer.OffsetX, layer.OffsetY)
        canvas.SetSelection(bounds)
        lblStatus.Text = "Selected active layer opaque bounds"
    End Sub


    ''' <summary>
    ''' Visits every pixel with `GetPixel`, so the cost grows with width × height. Any pixel with
    ''' alpha above zero counts, so partly transparent edges are included. The minimums start past
    ''' the far edge and the maximums at -1, so an untouched pair signals that nothing was found.
    ''' </summary>
    Private Shared Function FindOpaqueBounds(bitmap As Bitmap) As Rectangle
        Dim minX = bitmap.Width
        Dim minY = bitmap.Height
        Dim maxX = -1
        Dim maxY = -1

        For y = 0 To bitmap.Height - 1
            For x = 0 To bitmap.Width - 1
                If bitmap.GetPixel(x, y).A = 0 Then Continue For

                minX = Math.Min(minX, x)
                minY = Math.Min(minY, y)
                maxX = Math.Max(maxX, x)
                maxY = Math.Max(maxY, y)
            Next
        Next

        ' With no visible pixel, `maxX` stays -1 while `minX` stays at the width, so the empty
        ' result is returned. A zero-sized bitmap skips both loops and ends the same way, because
        ' -1 < 0.
        If maxX < minX OrElse maxY < minY Then Return Rectangle.Empty
        ' The tracked maximums are inclusive, and `FromLTRB` treats right and bottom as exclusive,
        ' hence the +1. Example: a single visible pixel at (3,7) yields X 3, Y 7, width 1, height
        ' 1.
        Return Rectangle.FromLTRB(minX, minY, maxX + 1, maxY + 1)
    End Function

    ''' <summary>
    ''' Reports the current selection's position, size and pixel count in a message box, or says
    ''' that there is none.
    ''' </summary>
    Private Sub mnuSelectionInfo_Click(sender As Object, e As EventArgs)
        Dim bounds = canvas.SelectionRectangle

        If bounds.IsEmpty Then
            MessageBox.Show(Me, "There is no active selection.", "Selection Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Both sides are widened to `Long` before multiplying, so large selections (for example
        ' 50000 × 50000) do not overflow `Integer` arithmetic.
        Dim area = CLng(bounds.Width) * CLng(bounds.Height)

        MessageBox.Show(Me,
                        "X: " & bounds.X.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
                        "Y: " & bounds.Y.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
                        "Width: " & bounds.Width.ToString(CultureInfo.InvariantCulture) & " px" & Environment.NewLine &
                        "Height: " & bounds.Height.ToString(CultureInfo.InvariantCulture) & " px" & Environment.NewLine &
                        "Area: " & area.ToString("N0", CultureInfo.InvariantCulture) & " pixels",
                        "Selection Information",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The clicked item's `Tag` picks what to toggle. An unrecognized tag toggles nothing, but the
    ''' tool buttons are still resized and the view recentered.
    ''' </summary>
    Private Sub mnuToggleWorkspacePanel_Click(sender As Object, e As EventArgs)
        Dim item = TryCast(sender, ToolStripMenuItem)
        If item Is Nothing OrElse item.Tag Is Nothing Then Return

        Select Case item.Tag.ToString()
            Case "TOOLS"
                _toolsPanelVisible = Not _toolsPanelVisible
                If _toolsPanelVisible Then
                    ' When the rail is shown again, its remembered width is raised to at least the
                    ' minimum. This keeps a collapsed or too-small stored width from bringing it
                    ' back unusably narrow.
                    _savedToolsWidth = Math.Max(MinToolsPanelLogical, _savedToolsWidth)
                End If
                ApplyFlagshipWorkspaceMetrics()
            Case "INSPECTOR"
                _inspectorPanelVisible = Not _inspectorPanelVisible
                If _inspectorPanelVisible Then
                    _savedInspectorWidth = Math.Max(MinInspectorPanelLogical, _savedInspectorWidth)
                End If
                ApplyFlagshipWorkspaceMetrics()
            Case "TOOLBAR"
                ' The toolbar and status strip only flip their visibility. Unlike the side panels,
                ' they do not go through `ApplyFlagshipWorkspaceMetrics`.
                toolMain.Visible = Not toolMain.Visible
            Case "STATUS"
                statusMain.Visible = Not statusMain.Visible
        End Select

        ' These run after every branch, because showing or hiding any panel or strip changes the
        ' space left for the tool buttons and the canvas.
        ResizeToolButtons()
        canvas.CenterView()
    End Sub

    Private Sub mnuCreativeSafetyCopy_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return

        ' History is recorded before `DuplicateMerged` changes the document, so undo returns to
        ' the state before the copy.
        _history.Push(_document, "Creative Safety Copy")
        _document.DuplicateMerged()
        MarkDirty("Creative safety copy created")
        ShowInspectorTab("Effects")
    End Sub

    Private Sub mnuBatchProcessor_Click(sender As Object, e As EventArgs)
        ' Stops here unless the commercial feature check passes.
        If Not RequireCommercialFeature("Batch Processor") Then Return

        Using dialog As New BatchProcessorForm()
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuCommercialReleaseCenter_Click(sender As Object, e As EventArgs)
        ' Requires both the commercial feature and an open document. The dialog also receives the
        ' current unsaved-changes flag.
        If Not RequireCommercialFeature("Commercial Release Center") OrElse _document Is Nothing Then Return

        Using dialog As New CommercialReleaseCenterForm(_document, _dirty)
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuCompareSaved_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return

        ' The compare reads the project back from disk, so a never-saved document, or one whose
        ' file has since been removed, is turned away with guidance.
        If String.IsNullOrWhiteSpace(_document.FilePath) OrElse Not File.Exists(_document.FilePath) Then
            MessageBox.Show(Me,
                            "Save the document as a native .zdps project before using Saved Version Compare.",
                            "Compare Saved Version",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        Try
            ' The nested `Using` blocks dispose the dialog, both rendered images and the loaded
            ' document in reverse order after the dialog closes. A load or render failure goes to
            ' the `Catch` below.
            Using savedDocument = _files.Load(_document.FilePath)
                Using current = _document.RenderComposite(True)
                    Using saved = savedDocument.RenderComposite(True)
                        Using dialog As New CompareSavedForm(current, saved, "Saved Project")
                            dialog.ShowDialog(Me)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            AppLogger.LogException("Saved version comparison failed", ex)
            MessageBox.Show(Me, ex.Message, "Compare Saved Version", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user adjust an existing marquee selection through a dialog limited by the canvas
    ''' size.
    ''' </summary>
    Private Sub mnuRefineSelection_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return

        Dim current = canvas.SelectionRectangle
        If current.IsEmpty Then
            MessageBox.Show(Me,
                            "Create a marquee selection first, or use Select All.",
                            "Selection Refinement",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        Using dialog As New SelectionRefineForm(current, _document.CanvasSize)
            ' A cancelled dialog leaves the selection untouched.
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return

            Dim refined = dialog.ResultSelection
            ' A refinement that would leave nothing selected is rejected, and the previous
            ' selection is kept rather than cleared.
            If refined.IsEmpty Then
                MessageBox.Show(Me,
                                "The requested refinement would create an empty selection.",
                                "Selection Refinement",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                Return
            End If

            canvas.SetSelection(refined)
            ' The status text reports the new width × height in invariant digits.
            lblStatus.Text = "Selection refined to " & refined.Width.ToString(CultureInfo.InvariantCulture) & " × " & refined.Height.ToString(CultureInfo.InvariantCulture)
        End Using
    End Sub

#End Region

#Region "Flagship Command Center"

    ''' <summary>
    ''' Shows the command catalog in the hub. Only an OK result sends the picked key to
    ''' `ExecuteCommand`, and cancelling does nothing.
    ''' </summary>
    Private Sub mnuStudioHub_Click(sender As Object, e As EventArgs)
        Using dialog As New StudioHubForm(BuildCommandCatalog())
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ExecuteCommand(dialog.SelectedCommandKey)
        End Using
    End Sub

    Private Sub mnuDesignerWorkspace_Click(sender As Object, e As EventArgs)
        ' Settings are changed only on OK, copied one property at a time from the dialog. The
        ' dialog's `ShowCanvasFrame` is stored as `ShowFuturisticFrame`.
        Using dialog As New WorkspaceDesignerForm(_settings)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return

            _settings.InterfaceScalePercent = dialog.InterfaceScalePercent
            _settings.ToolRailWidth = dialog.ToolRailWidth
            _settings.InspectorWidth = dialog.InspectorWidth
            _settings.CompactToolbar = dialog.CompactToolbar
            _settings.ShowAmbientArtwork = dialog.ShowAmbientArtwork
            _settings.ShowFuturisticFrame = dialog.ShowCanvasFrame
            _settings.ReducedMotion = dialog.ReducedMotion
            ' `Normalize` runs before any value is read back. The saved panel widths and the
            ' canvas flags therefore use the normalized settings, not the raw dialog values.
            _settings.Normalize()

            _savedToolsWidth = _settings.ToolRailWidth
            _savedInspectorWidth = _settings.InspectorWidth
            canvas.ShowAmbientArtwork = _settings.ShowAmbientArtwork
            canvas.FuturisticCanvasFrame = _settings.ShowFuturisticFrame

            ' The layout and motion settings are applied before saving, so the screen reflects the
            ' new settings even if persisting them later fails.
            ApplyFlagshipWorkspaceMetrics()
            FuturisticThemeService.ConfigureMotion(Me, _settings.ReducedMotion)
            _settingsService.Save(_settings)
            canvas.Invalidate()
            lblStatus.Text = "Complete Designer workspace applied"
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same catalog and dispatch as the hub, only through a different picker dialog.
    ''' </summary>
    Private Sub mnuCommandPalette_Click(sender As Object, e As EventArgs)
        Using dialog As New CommandPaletteForm(BuildCommandCatalog())
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ExecuteCommand(dialog.SelectedCommandKey)
        End Using
    End Sub

    ''' <summary>
    ''' Builds (key, label) pairs. The key is what `ExecuteCommand` receives, and the label uses a
    ''' "Category • Name" form for display. Fixed commands come first, then generated entries for
    ''' tools and effects.
    ''' </summary>
    Private Function BuildCommandCatalog() As List(Of KeyValuePair(Of String, String))
        Dim catalog As New List(Of KeyValuePair(Of String, String)) From {
            New KeyValuePair(Of String, String)("STUDIO_HUB", "Studio • Flagship Studio Hub"),
            New KeyValuePair(Of String, String)("DESIGNER_CENTER", "Window • Complete Designer Workspace Center"),
            New KeyValuePair(Of String, String)("DESIGNER_MASTER", "Studio • Flagship Designer Master Center"),
            New KeyValuePair(Of String, String)("FILE_NEW", "File • New Document"),
            New KeyValuePair(Of String, String)("FILE_TEMPLATE", "File • New from Template Center"),
            New KeyValuePair(Of String, String)("FILE_OPEN", "File • Open Project"),
            New KeyValuePair(Of String, String)("FILE_SAVE", "File • Save Project"),
            New KeyValuePair(Of String, String)("FILE_EXPORT", "File • Export Composite"),
            New KeyValuePair(Of String, String)("EDIT_UNDO", "Edit • Undo"),
            New KeyValuePair(Of String, String)("EDIT_REDO", "Edit • Redo"),
            New KeyValuePair(Of String, String)("COPY_MERGED", "Edit • Copy Merged to Clipboard"),
            New KeyValuePair(Of String, String)("PASTE_LAYER", "Edit • Paste Clipboard as Layer"),
            New KeyValuePair(Of String, String)("SELECT_ALL", "Select • Select All"),
            New KeyValuePair(Of String, String)("DESELECT", "Select • Deselect"),
            New KeyValuePair(Of String, String)("SELECT_OPAQUE", "Select • Active Layer Opaque Bounds"),
            New KeyValuePair(Of String, String)("SELECT_REFINE", "Studio • Selection Refinement Studio"),
            New KeyValuePair(Of String, String)("LAYER_DUPLICATE", "Layer • Duplicate Layer"),
            New KeyValuePair(Of String, String)("LAYER_DETAILS", "Studio • Layer Details, Tags & Notes"),
            New KeyValuePair(Of String, String)("LAYER_BATCH_RENAME", "Studio • Layer Batch Rename Studio"),
            New KeyValuePair(Of String, String)("LAYER_ORGANIZER", "Studio • Layer Organizer Studio"),
            New KeyValuePair(Of String, String)("LAYER_ARRANGE", "Studio • Adaptive Layer Arrange Studio"),
            New KeyValuePair(Of String, String)("CROP_PRESETS", "Image • Crop Preset Studio"),
            New KeyValuePair(Of String, String)("LAYER_MERGED", "Layer • Duplicate Merged Composite"),
            New KeyValuePair(Of String, String)("SNAPSHOT", "Automation • Create Named Snapshot"),
            New KeyValuePair(Of String, String)("RECOVERY", "Automation • Save Recovery Copy Now"),
            New KeyValuePair(Of String, String)("RECOVERY_CENTER", "Automation • Recovery Center"),
            New KeyValuePair(Of String, String)("SMART_TONE", "Studio • Smart Auto Tone"),
            New KeyValuePair(Of String, String)("ADVANCED_COLOR", "Studio • Advanced Color Lab"),
            New KeyValuePair(Of String, String)("REPLACE_COLOR", "Studio • Replace Color Studio"),
            New KeyValuePair(Of String, String)("TONE_CURVES", "Studio • Tone Curves Studio"),
            New KeyValuePair(Of String, String)("COLOR_BALANCE", "Image • Color Balance"),
            New KeyValuePair(Of String, String)("CLARITY", "Filter • Clarity"),
            New KeyValuePair(Of String, String)("DEHAZE", "Filter • Dehaze"),
            New KeyValuePair(Of String, String)("LAYER_COMPS", "Layer • Layer Comps"),
            New KeyValuePair(Of String, String)("METADATA", "Image • Document Metadata"),
            New KeyValuePair(Of String, String)("WATERMARK", "Studio • Watermark & Branding"),
            New KeyValuePair(Of String, String)("SMART_TRANSFORM", "Studio • Smart Layer Transform"),
            New KeyValuePair(Of String, String)("NOISE_REDUCTION", "Filter • Noise Reduction"),
            New KeyValuePair(Of String, String)("UNSHARP_MASK", "Filter • Unsharp Mask"),
            New KeyValuePair(Of String, String)("CHROMATIC", "Filter • Chromatic Aberration"),
            New KeyValuePair(Of String, String)("FILM_GRAIN", "Filter • Film Grain"),
            New KeyValuePair(Of String, String)("CREATIVE_GENERATOR", "Creative • Creative Generator Studio"),
            New KeyValuePair(Of String, String)("PALETTE_LAYER", "Creative • Create Palette Swatch Layer"),
            New KeyValuePair(Of String, String)("COLOR_HARMONY", "Creative • Quantum Color Harmony"),
            New KeyValuePair(Of String, String)("REFERENCE_BOARD", "Window • Flagship Reference Board"),
            New KeyValuePair(Of String, String)("BRUSH_ENGINE", "Apex • Brush Engine"),
            New KeyValuePair(Of String, String)("ASSET_LIBRARY", "Apex • Asset Library"),
            New KeyValuePair(Of String, String)("PROJECT_HEALTH", "Apex • Project Health"),
            New KeyValuePair(Of String, String)("RULE_THIRDS", "Apex • Toggle Rule of Thirds Guides"),
            New KeyValuePair(Of String, String)("GOLDEN_GUIDES", "Apex • Toggle Golden Ratio Guides"),
            New KeyValuePair(Of String, String)("GUIDE_MANAGER", "View • Omniframe Guide Manager"),
            New KeyValuePair(Of String, String)("SAFE_AREA_GUIDES", "Studio • Safe Area Guides Studio"),
            New KeyValuePair(Of String, String)("APEX_WORKSPACE", "Window • Apex Production Workspace"),
            New KeyValuePair(Of String, String)("SAFE_WORKSPACE", "Window • Viewport Safe Workspace"),
            New KeyValuePair(Of String, String)("FIT_WORKSPACE_MONITOR", "Window • Fit Workspace to Current Monitor"),
            New KeyValuePair(Of String, String)("APEX_TAB", "Window • Apex Production Center"),
            New KeyValuePair(Of String, String)("WIDE_PANELS", "Window • Apex Wide Panels Workspace"),
            New KeyValuePair(Of String, String)("FLAGSHIP_EXPORT", "File • Flagship Export Center"),
            New KeyValuePair(Of String, String)("GRADIENT_MAP", "Creative • Gradient Map Studio"),
            New KeyValuePair(Of String, String)("FRAME_STUDIO", "Creative • Frame & Border Studio"),
            New KeyValuePair(Of String, String)("SYMMETRY_STUDIO", "Creative • Symmetry & Kaleidoscope Studio"),
            New KeyValuePair(Of String, String)("TEXTURE_STUDIO", "Creative • Texture Overlay Studio"),
            New KeyValuePair(Of String, String)("LIGHT_STUDIO", "Creative • Futuristic Light Studio"),
            New KeyValuePair(Of String, String)("SOLARIZE", "Creative • Solarize"),
            New KeyValuePair(Of String, String)("HALFTONE", "Creative • Halftone"),
            New KeyValuePair(Of String, String)("BLOOM", "Creative • Bloom"),
            New KeyValuePair(Of String, String)("MIRROR_QUADRANTS", "Creative • Mirror Quadrants"),
            New KeyValuePair(Of String, String)("CREATIVE_EFFECTS", "Window • Creative Filters Inspector"),
            New KeyValuePair(Of String, String)("CREATIVE_TAB", "Window • Create Lab"),
            New KeyValuePair(Of String, String)("STUDIO_TAB", "Window • Infinite Creative Studio Inspector"),
            New KeyValuePair(Of String, String)("BATCH_PROCESSOR", "Studio • Batch Processor"),
            New KeyValuePair(Of String, String)("HISTOGRAM", "Image • Histogram & Color Intelligence"),
            New KeyValuePair(Of String, String)("DIAGNOSTICS_CENTER", "Help • Diagnostics Center"),
            New KeyValuePair(Of String, String)("SELF_TEST", "Automation • Commercial Release Self-Test"),
            New KeyValuePair(Of String, String)("COMMERCIAL_RELEASE", "Studio • Commercial Release Center"),
            New KeyValuePair(Of String, String)("COMPARE_SAVED", "Studio • Compare with Saved Version"),
            New KeyValuePair(Of String, String)("FIT", "View • Fit to Window"),
            New KeyValuePair(Of String, String)("ACTUAL", "View • Actual Pixels"),
            New KeyValuePair(Of String, String)("FOCUS", "View • Distraction-Free Canvas"),
            New KeyValuePair(Of String, String)("FUTURE_FRAME", "View • Futuristic Canvas Frame"),
            New KeyValuePair(Of String, String)("EFFECTS", "Window • Open Effects Inspector")
        }

        ' Adds one entry per `EditorTool` value, keyed "TOOL:" plus the enum name. New enum
        ' members therefore appear without editing the fixed list.
        For Each tool As EditorTool In [Enum].GetValues(GetType(EditorTool))
            catalog.Add(New KeyValuePair(Of String, String)("TOOL:" & tool.ToString(), "Tools • " & tool.ToString()))
        Next

        ' Effect names are prefixed with the service they come from. This keeps "UNIVERSE:" and
        ' "LEGENDARY:" entries distinct from each other and from the fixed keys, even when two
        ' effects share a name.
        For Each effectName In UniverseEffectService.EffectNames
            catalog.Add(New KeyValuePair(Of String, String)("UNIVERSE:" & effectName, "Universe FX • " & effectName))
        Next

        ' Appended last, so these entries follow the Universe effects in the returned list.
        For Each effectName In LegendaryEffectService.EffectNames
            catalog.Add(New KeyValuePair(Of String, String)("LEGENDARY:" & effectName, "Legendary FX • " & effectName))
        Next

        Return catalog
    End Function


#End Region


End Class

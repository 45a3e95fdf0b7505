' Handles the main form's menu commands for exporting the document, undo and redo, selection
' editing and layer editing. Most editing commands follow the same order: check for a missing
' document or active layer, push the current document onto _history with a label, change
' _document, then call MarkDirty with a status message. Undo and redo work differently: they take
' a document returned by _history, hand it to canvas and dispose the one it replaced. Pixel edits
' on a selection go through TryGetEditableSelection, which converts the canvas selection into the
' active layer's bitmap coordinates. Export commands first check RequireCommercialFeature, then
' show a file or folder dialog, and report failures through AppLogger and a message box.
Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Removes the autosave recovery file for a document, if one exists. The path is built the same
    ''' way the recovery name is derived: the autosave directory plus the safe file name plus
    ''' "-recovery.zdps". A blank name returns at once because it has no recovery file to match.
    ''' </summary>
    Private Sub DeleteAutomaticRecovery(documentName As String)
        If String.IsNullOrWhiteSpace(documentName) Then Return

        Try
            Dim recoveryPath = IO.Path.Combine(AppPaths.AutosaveDirectory, SafeFileName(documentName) & "-recovery.zdps")
            If IO.File.Exists(recoveryPath) Then
                IO.File.Delete(recoveryPath)
            End If
        Catch ex As Exception
            AppLogger.LogException("Automatic recovery cleanup warning", ex)
        End Try
    End Sub

    Private Sub mnuSave_Click(sender As Object, e As EventArgs)
        SaveProject(False)
    End Sub

    Private Sub mnuSaveAs_Click(sender As Object, e As EventArgs)
        SaveProject(True)
    End Sub

    Private Sub mnuExport_Click(sender As Object, e As EventArgs)
        ' The feature check comes before the document check, so the commercial prompt appears even
        ' when nothing is open.
        If Not RequireCommercialFeature("Composite image export") Then Return
        If _document Is Nothing Then Return

        Using dialog As New SaveFileDialog()
            dialog.Filter = "PNG image (*.png)|*.png|JPEG image (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp|TIFF image (*.tif)|*.tif"
            dialog.DefaultExt = "png"
            dialog.AddExtension = True
            ' The suggested name passes through SafeFileName, so characters that are invalid in
            ' paths do not break the dialog's default.
            dialog.FileName = SafeFileName(_document.Name) & ".png"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Cursor = Cursors.WaitCursor
                ' The format is picked from the extension the user typed, not from the filter
                ' index. The extension is lowercased so that "Photo.JPG" still takes the JPEG
                ' branch.
                Dim extension As String = IO.Path.GetExtension(dialog.FileName).ToLowerInvariant()
                ' The flag is True only when the target is .png. The rendered bitmap is disposed
                ' when the Using block ends, after whichever save branch runs.
                Using image = _document.RenderComposite(extension = ".png")
                    If extension = ".jpg" OrElse extension = ".jpeg" Then
                        ' Quality 92 goes through SaveJpeg, which clamps it to 1..100 and falls
                        ' back to the default JPEG save when no encoder is found.
                        SaveJpeg(image, dialog.FileName, 92)
                    ElseIf extension = ".bmp" Then
                        image.Save(dialog.FileName, Imaging.ImageFormat.Bmp)
                    ElseIf extension = ".tif" OrElse extension = ".tiff" Then
                        image.Save(dialog.FileName, Imaging.ImageFormat.Tiff)
                    Else
                        image.Save(dialog.FileName, Imaging.ImageFormat.Png)
                    End If
                End Using
                lblStatus.Text = "Exported " & IO.Path.GetFileName(dialog.FileName)
            Catch ex As Exception
                AppLogger.LogException("Export failed", ex)
                MessageBox.Show(Me, ex.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The cursor is restored in Finally, so it returns to normal even when rendering
                ' or saving throws.
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub mnuExportLayers_Click(sender As Object, e As EventArgs)
        If Not RequireCommercialFeature("Visible layer export") Then Return
        If _document Is Nothing Then Return

        Using dialog As New FolderBrowserDialog()
            dialog.Description = "Choose a folder for visible layer PNG files"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Cursor = Cursors.WaitCursor
                ' The number of files written comes back from ExportService. It is formatted with
                ' the invariant culture so the status text does not pick up locale digit grouping.
                Dim exported = ExportService.ExportVisibleLayers(_document, dialog.SelectedPath)
                lblStatus.Text = exported.ToString(Globalization.CultureInfo.InvariantCulture) & " visible layers exported"
            Catch ex As Exception
                AppLogger.LogException("Visible layer export failed", ex)
                MessageBox.Show(Me, ex.Message, "Export Layers", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub mnuExportContactSheet_Click(sender As Object, e As EventArgs)
        If Not RequireCommercialFeature("Layer contact-sheet export") Then Return
        If _document Is Nothing Then Return

        Using dialog As New SaveFileDialog()
            dialog.Filter = "PNG image (*.png)|*.png"
            dialog.DefaultExt = "png"
            dialog.AddExtension = True
            ' The default name adds a suffix to the safe document name, for example
            ' "Poster_layers_contact_sheet.png", so it does not collide with the composite
            ' export's default.
            dialog.FileName = SafeFileName(_document.Name) & "_layers_contact_sheet.png"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Cursor = Cursors.WaitCursor
                ExportService.ExportContactSheet(_document, dialog.FileName)
                lblStatus.Text = "Layer contact sheet exported"
            Catch ex As Exception
                AppLogger.LogException("Contact sheet export failed", ex)
                MessageBox.Show(Me, ex.Message, "Contact Sheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub mnuExportWebPack_Click(sender As Object, e As EventArgs)
        If Not RequireCommercialFeature("Optimized web-pack export") Then Return
        If _document Is Nothing Then Return

        Using dialog As New FolderBrowserDialog()
            dialog.Description = "Choose a folder for the optimized web export pack"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Cursor = Cursors.WaitCursor
                ' As with layer export, the folder contents and the count come from ExportService;
                ' this handler only shows the count.
                Dim exported = ExportService.ExportWebPack(_document, dialog.SelectedPath)
                lblStatus.Text = exported.ToString(Globalization.CultureInfo.InvariantCulture) & " web assets exported"
            Catch ex As Exception
                AppLogger.LogException("Web pack export failed", ex)
                MessageBox.Show(Me, ex.Message, "Export Web Pack", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes a JPEG at an explicit quality by finding the encoder whose MIME type is image/jpeg.
    ''' </summary>
    Private Shared Sub SaveJpeg(bitmap As Bitmap, outputPath As String, quality As Long)
        Dim encoder = Imaging.ImageCodecInfo.GetImageEncoders().
            FirstOrDefault(Function(candidate) candidate.MimeType = "image/jpeg")
        ' Without a matching encoder, quality cannot be passed, so the bitmap is saved with GDI+'s
        ' default JPEG settings.
        If encoder Is Nothing Then
            bitmap.Save(outputPath, Imaging.ImageFormat.Jpeg)
            Return
        End If

        Using parameters As New Imaging.EncoderParameters(1)
            ' The requested quality is clamped to 1..100. For example, 150 becomes 100 and 0
            ' becomes 1. The value stays a Long, which is the type the Quality parameter expects.
            parameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, Math.Clamp(quality, 1L, 100L))
            bitmap.Save(outputPath, encoder, parameters)
        End Using
    End Sub

    ''' <summary>
    ''' The first filter entry joins every listed pattern, so all supported types show by default.
    ''' The "All files" entry lets any file be chosen, and an unreadable one then fails inside the
    ''' import's Try block.
    ''' </summary>
    Private Shared Function ImageOpenFilter() As String
        Return "Supported images|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff|PNG (*.png)|*.png|JPEG (*.jpg;*.jpeg)|*.jpg;*.jpeg|Bitmap (*.bmp)|*.bmp|TIFF (*.tif;*.tiff)|*.tif;*.tiff|All files (*.*)|*.*"
    End Function

    ''' <summary>
    ''' Delegates to ExportService so that dialog defaults and recovery file names use the same
    ''' sanitising rule as the exporters.
    ''' </summary>
    Private Shared Function SafeFileName(value As String) As String
        Return ExportService.SafeFileName(value)
    End Function

    Private Sub mnuUndo_Click(sender As Object, e As EventArgs)
        ' Undo requires both a document and an available undo step. Without the second guard,
        ' _history would be asked to undo from an empty stack.
        If _document Is Nothing OrElse Not _history.CanUndo Then Return
        Dim old = _document
        ' _history returns a separate document object, which replaces the current one rather than
        ' being changed in place.
        _document = _history.Undo(_document)
        ' The canvas is pointed at the new document before the old one is disposed, so the canvas
        ' never holds a disposed document.
        canvas.Document = _document
        old.Dispose()
        ' _dirty is set directly here instead of through MarkDirty; the views are then refreshed
        ' by the three explicit calls below.
        _dirty = True
        RefreshLayers()
        RefreshHistoryViews()
        UpdateTitle()
        lblStatus.Text = "Undo"
    End Sub

    Private Sub mnuRedo_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse Not _history.CanRedo Then Return
        Dim old = _document
        ' Mirrors undo: take the returned document, rebind the canvas, then dispose the previous
        ' instance.
        _document = _history.Redo(_document)
        canvas.Document = _document
        old.Dispose()
        _dirty = True
        RefreshLayers()
        RefreshHistoryViews()
        UpdateTitle()
        lblStatus.Text = "Redo"
    End Sub

    Private Sub mnuSelectAll_Click(sender As Object, e As EventArgs)
        canvas.SelectAll()
    End Sub

    Private Sub mnuDeselect_Click(sender As Object, e As EventArgs)
        canvas.ClearSelection()
    End Sub

    ''' <summary>
    ''' Returns True and the selection in the active layer's own pixel coordinates only if the layer
    ''' exists, is unlocked, and overlaps a non-empty marquee. Otherwise it shows a message and
    ''' returns False with an empty rectangle.
    ''' </summary>
    Private Function TryGetEditableSelection(ByRef localSelection As Rectangle) As Boolean
        ' The out value is reset first, so callers never see a stale rectangle when the function
        ' returns False.
        localSelection = Rectangle.Empty
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return False
        Dim layer = _document.ActiveLayer
        If layer.IsLocked Then
            MessageBox.Show(Me, "Unlock the active layer before editing it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim selection = canvas.SelectionRectangle
        If selection.IsEmpty Then
            MessageBox.Show(Me, "Create a marquee selection first, or use Select All.", "Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' The layer's bounds in document space are its offset plus its bitmap size.
        Dim layerBounds = New Rectangle(layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height)
        Dim visibleSelection = Rectangle.Intersect(selection, layerBounds)
        ' Rectangle.Intersect gives an empty rectangle when there is no overlap. Rectangles that
        ' only share an edge give zero width or height, so both cases are rejected here.
        If visibleSelection.Width < 1 OrElse visibleSelection.Height < 1 Then
            MessageBox.Show(Me, "The selection does not intersect the active layer.", "Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' Subtracts the layer offset to get bitmap coordinates. Example: selection (10,10,100,100)
        ' and a layer at (50,20) of size 40×200 intersect at (50,20,40,90), which becomes
        ' (0,0,40,90) in the bitmap.
        localSelection = New Rectangle(visibleSelection.X - layer.OffsetX, visibleSelection.Y - layer.OffsetY, visibleSelection.Width, visibleSelection.Height)
        Return True
    End Function

    Private Sub mnuNamedSelections_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return

        ' Builds a signature of all named selections, sorted by name case-insensitively. Each
        ' entry is written as "id:name:bounds", with the Id as 32 hex digits. Comparing signatures
        ' before and after the dialog detects any add, remove, rename or resize.
        Dim before = String.Join("|", _document.NamedSelections.
            OrderBy(Function(item) item.Name, StringComparer.OrdinalIgnoreCase).
            Select(Function(item) item.Id.ToString("N") & ":" & item.Name & ":" & item.Bounds.ToString()))
        ' The history entry is pushed before the dialog opens, because SelectionPresetsForm
        ' receives the live document and may edit it directly.
        _history.Push(_document, "Named Selections")
        Using dialog As New SelectionPresetsForm(_document, canvas.SelectionRectangle)
            Dim result = dialog.ShowDialog(Me)
            Dim after = String.Join("|", _document.NamedSelections.
                OrderBy(Function(item) item.Name, StringComparer.OrdinalIgnoreCase).
                Select(Function(item) item.Id.ToString("N") & ":" & item.Name & ":" & item.Bounds.ToString()))
            ' The presets count as changed whenever the signature differs, even if the dialog was
            ' cancelled after edits.
            If Not String.Equals(before, after, StringComparison.Ordinal) Then
                MarkDirty("Named selection presets updated")
            End If
            ' A selection is applied only on OK with a non-empty rectangle, so a preset can be
            ' saved without replacing the current marquee.
            If result = DialogResult.OK AndAlso Not dialog.SelectionToApply.IsEmpty Then
                canvas.SetSelection(dialog.SelectionToApply)
                lblStatus.Text = "Named selection applied"
            End If
        End Using
    End Sub

    Private Sub mnuFillSelection_Click(sender As Object, e As EventArgs)
        Dim localSelection As Rectangle
        If Not TryGetEditableSelection(localSelection) Then Return
        ' The history entry is pushed only after validation passes, so a rejected selection leaves
        ' history unchanged.
        _history.Push(_document, "Fill Selection")
        Using graphics = Drawing.Graphics.FromImage(_document.ActiveLayer.Bitmap)
            ' Fills with canvas.PrimaryColor using normal alpha blending, so a semi-transparent
            ' primary colour blends over the existing pixels.
            Using brush = New SolidBrush(canvas.PrimaryColor)
                graphics.FillRectangle(brush, localSelection)
            End Using
        End Using
        MarkDirty("Selection filled")
    End Sub

    Private Sub mnuClearSelectionPixels_Click(sender As Object, e As EventArgs)
        Dim localSelection As Rectangle
        If Not TryGetEditableSelection(localSelection) Then Return
        _history.Push(_document, "Clear Selection")
        Using graphics = Drawing.Graphics.FromImage(_document.ActiveLayer.Bitmap)
            ' SourceCopy makes the transparent brush overwrite pixels with alpha 0. Under the
            ' default SourceOver blending, a fully transparent fill would leave the pixels
            ' unchanged.
            graphics.CompositingMode = Drawing2D.CompositingMode.SourceCopy
            Using brush = New SolidBrush(Color.Transparent)
                graphics.FillRectangle(brush, localSelection)
            End Using
        End Using
        MarkDirty("Selection pixels cleared")
    End Sub

    Private Sub mnuNewLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        _history.Push(_document, "New Layer")
        ' AddBlankLayer receives the base name "Layer"; any numbering or placement is decided by
        ' the document.
        _document.AddBlankLayer("Layer")
        MarkDirty("Layer added")
    End Sub

    Private Sub mnuImportLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        Using dialog As New OpenFileDialog()
            dialog.Filter = ImageOpenFilter()
            dialog.Title = "Import Image as Layer"
            dialog.Multiselect = False
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                Try
                    _history.Push(_document, "Import Layer")
                    ' The loaded image is disposed as soon as AddImageLayer returns, which also
                    ' releases the file lock that Image.FromFile holds.
                    Using image = Drawing.Image.FromFile(dialog.FileName)
                        ' The new layer is named after the file without its extension, for example
                        ' "logo" for "logo.png".
                        _document.AddImageLayer(image, IO.Path.GetFileNameWithoutExtension(dialog.FileName))
                    End Using
                    MarkDirty("Layer imported")
                Catch ex As Exception
                    AppLogger.LogException("Import layer failed", ex)
                    MessageBox.Show(Me, ex.Message, "Import Layer", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub mnuDuplicateLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        _history.Push(_document, "Duplicate Layer")
        _document.DuplicateActiveLayer()
        MarkDirty("Layer duplicated")
    End Sub

    Private Sub mnuDeleteLayer_Click(sender As Object, e As EventArgs)
        ' The Count <= 1 guard means the last remaining layer can never be deleted.
        If _document Is Nothing OrElse _document.Layers.Count <= 1 OrElse _document.ActiveLayer Is Nothing Then Return
        _history.Push(_document, "Delete Layer")
        _document.DeleteActiveLayer()
        MarkDirty("Layer deleted")
    End Sub

    Private Sub mnuRenameLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        Using dialog As New TextPromptDialog("Rename Layer", "Layer name", _document.ActiveLayer.Name)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' The entered name is trimmed. A blank result, or one identical to the current name
            ' under an ordinal comparison, returns before any history entry. A change of case
            ' alone still counts as a rename.
            Dim newName = dialog.EnteredText.Trim()
            If String.IsNullOrWhiteSpace(newName) OrElse String.Equals(newName, _document.ActiveLayer.Name, StringComparison.Ordinal) Then Return
            _history.Push(_document, "Rename Layer")
            _document.ActiveLayer.Name = newName
            MarkDirty("Layer renamed")
        End Using
    End Sub

    Private Sub mnuLayerBatchRename_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.Layers.Count = 0 Then Return
        Using dialog As New LayerBatchRenameForm(_document.Layers)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim names = dialog.ResultNames
            ' Names are matched to layers by index, so a result list of a different length is
            ' ignored rather than applied partly.
            If names.Count <> _document.Layers.Count Then Return

            Dim hasChanges = False
            ' The loop stops at the first difference; a single renamed layer is enough to justify
            ' one history entry.
            For index = 0 To _document.Layers.Count - 1
                If Not String.Equals(_document.Layers(index).Name, names(index), StringComparison.Ordinal) Then
                    hasChanges = True
                    Exit For
                End If
            Next
            If Not hasChanges Then
                lblStatus.Text = "Layer names already match the preview"
                Return
            End If

            ' All names are applied under one history entry, so a single undo restores every layer
            ' name.
            _history.Push(_document, "Batch Rename Layers")
            For index = 0 To _document.Layers.Count - 1
                _document.Layers(index).Name = names(index)
            Next
            MarkDirty("Layer batch rename applied")
            RefreshLayers()
        End Using
    End Sub

    Private Sub mnuLayerOrganizer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.Layers.Count = 0 Then Return

        Dim activeLayerName = If(_document.ActiveLayer Is Nothing, String.Empty, _document.ActiveLayer.Name)
        Using dialog As New LayerOrganizerForm(_document.Layers.Count, activeLayerName)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return

            _history.Push(_document, "Layer Organizer")
            ' IsolateActive ignores the visible-only and unlocked-only filters and sets Visible to
            ' True only for the active layer, matched by reference.
            If dialog.SelectedAction = LayerOrganizerAction.IsolateActive Then
                Dim activeLayer = _document.ActiveLayer
                If activeLayer Is Nothing Then Return
                For Each targetLayer In _document.Layers
                    targetLayer.Visible = ReferenceEquals(targetLayer, activeLayer)
                Next
            Else
                For Each targetLayer In _document.Layers
                    ' For the other actions, the filters skip layers before the action runs. For
                    ' example, with VisibleLayersOnly set, InvertVisibility only hides the
                    ' currently visible layers.
                    If dialog.VisibleLayersOnly AndAlso Not targetLayer.Visible Then Continue For
                    If dialog.UnlockedLayersOnly AndAlso targetLayer.IsLocked Then Continue For
                    Select Case dialog.SelectedAction
                        Case LayerOrganizerAction.ShowTargets
                            targetLayer.Visible = True
                        Case LayerOrganizerAction.InvertVisibility
                            targetLayer.Visible = Not targetLayer.Visible
                        Case LayerOrganizerAction.LockTargets
                            targetLayer.IsLocked = True
                        Case LayerOrganizerAction.UnlockTargets
                            targetLayer.IsLocked = False
                        Case LayerOrganizerAction.SetOpacity
                            ' The dialog's opacity is clamped to 0..1, so 1.4 is stored as 1.0 and
                            ' -0.2 as 0.0.
                            targetLayer.Opacity = Math.Clamp(dialog.TargetOpacity, 0.0F, 1.0F)
                    End Select
                Next
            End If

            MarkDirty("Layer Organizer applied")
            RefreshLayers()
            ' Visibility, lock and opacity changes affect drawing, so the canvas is invalidated in
            ' addition to refreshing the layer list.
            canvas.Invalidate()
        End Using
    End Sub

    Private Sub mnuLayerDetails_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        Dim layer = _document.ActiveLayer
        Using dialog As New LayerDetailsForm(layer)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim newName = dialog.LayerName
            Dim newNotes = dialog.LayerNotes
            Dim newLabelColor = dialog.LabelColorArgb
            Dim newTags = dialog.LayerTags
            ' All four fields are compared ordinally, and the colour as a number. Nothing is
            ' pushed or marked dirty unless at least one of them differs.
            If String.Equals(layer.Name, newName, StringComparison.Ordinal) AndAlso String.Equals(layer.Notes, newNotes, StringComparison.Ordinal) AndAlso String.Equals(layer.Tags, newTags, StringComparison.Ordinal) AndAlso layer.LabelColorArgb = newLabelColor Then Return
            _history.Push(_document, "Layer Details")
            layer.Name = newName
            layer.Notes = newNotes
            layer.Tags = newTags
            layer.LabelColorArgb = newLabelColor
            MarkDirty("Layer details updated")
            RefreshLayers()
        End Using
    End Sub

    Private Sub mnuToggleLayerLock_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        _history.Push(_document, "Layer Lock")
        _document.ActiveLayer.IsLocked = Not _document.ActiveLayer.IsLocked
        ' The status message is chosen after the toggle, so it reports the new lock state.
        MarkDirty(If(_document.ActiveLayer.IsLocked, "Layer locked", "Layer unlocked"))
    End Sub

    Private Sub mnuCenterLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        ' Centering changes the layer's position, so a locked layer is refused before any history
        ' entry is made.
        If _document.ActiveLayer.IsLocked Then
            MessageBox.Show(Me, "Unlock the active layer before moving it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        _history.Push(_document, "Center Layer")
        _document.CenterActiveLayer()
        MarkDirty("Layer centered")
    End Sub

    Private Sub mnuLayerArrangeStudio_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        Using dialog As New LayerArrangeForm()
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Distribute actions skip the active-layer lock check; every other arrange action
            ' requires the active layer to be unlocked.
            If dialog.SelectedAction <> LayerArrangeAction.DistributeHorizontal AndAlso
               dialog.SelectedAction <> LayerArrangeAction.DistributeVertical AndAlso
               _document.ActiveLayer.IsLocked Then
                MessageBox.Show(Me, "Unlock the active layer before arranging it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            _history.Push(_document, "Layer Arrange")
            ' ArrangeLayers reports whether it applied anything. On False, only the message is
            ' shown and the document is not marked dirty.
            If Not _document.ArrangeLayers(dialog.SelectedAction) Then
                MessageBox.Show(Me, "This arrange action needs an unlocked active layer, or at least three unlocked layers for distribution.", "Layer Arrange", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            MarkDirty("Layer arrangement applied: " & dialog.SelectedAction.ToString())
            RefreshLayers()
            canvas.Invalidate()
        End Using
    End Sub

    Private Sub mnuTrimLayer_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        If _document.ActiveLayer.IsLocked Then
            MessageBox.Show(Me, "Unlock the active layer before trimming it.", "Layer Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        _history.Push(_document, "Trim Transparent Bounds")
        ' The trim result decides the message: only a real change marks the document dirty,
        ' otherwise the status bar says the bounds already fit.
        If _document.TrimActiveLayerTransparent() Then
            MarkDirty("Transparent layer bounds trimmed")
        Else
            lblStatus.Text = "Layer already uses its visible bounds"
        End If
    End Sub

    Private Sub mnuDuplicateMerged_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Return
        _history.Push(_document, "Duplicate Merged")
        ' Needs only a document, not an active layer.
        _document.DuplicateMerged()
        MarkDirty("Merged composite duplicated to a new layer")
    End Sub

    Private Sub MoveLayer(delta As Integer)
        If _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        ' The active index is saved so that a move which leaves the index where it was does not
        ' mark the document dirty.
        Dim previousIndex = _document.ActiveLayerIndex
        _history.Push(_document, "Reorder Layer")
        _document.MoveActiveLayer(delta)
        If previousIndex <> _document.ActiveLayerIndex Then MarkDirty("Layer reordered")
    End Sub

    Private Sub mnuMergeDown_Click(sender As Object, e As EventArgs)
        ' The guard requires an active index above 0, so a layer at a lower index exists when
        ' MergeDown runs.
        If _document Is Nothing OrElse _document.ActiveLayerIndex <= 0 Then Return
        _history.Push(_document, "Merge Down")
        _document.MergeDown()
        MarkDirty("Layers merged")
    End Sub

End Class

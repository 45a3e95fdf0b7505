' Event handlers on the main form for composition guides, guide and brush dialogs, the asset
' library, snapshots, help menus, shutdown and timed autosave. They share the form's state: the
' current _document, the _history undo stack, the _settings object with its _settingsService, the
' canvas and the _dirty flag. Handlers that change the document push a history entry first and
' then call MarkDirty and repaint the canvas. Guide visibility is held in four places (canvas,
' settings, checkbox, menu check), and each toggle handler writes all of them so they stay in
' step.
Imports System.Globalization
Imports System.IO

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Syncs both guide kinds from their checkboxes, whichever one raised the event. It returns
    ''' when the canvas has not been assigned yet, so a checkbox event raised before the canvas
    ''' exists does nothing.
    ''' </summary>
    Private Sub ApexGuideChanged(sender As Object, e As EventArgs)
        If canvas Is Nothing Then
            Return
        End If

        canvas.ShowRuleOfThirds = chkRuleOfThirds.Checked
        canvas.ShowGoldenRatioGuides = chkGoldenRatio.Checked
        _settings.ShowRuleOfThirds = canvas.ShowRuleOfThirds
        _settings.ShowGoldenRatioGuides = canvas.ShowGoldenRatioGuides
        SetMenuCheck("mnuRuleOfThirds", canvas.ShowRuleOfThirds)
        SetMenuCheck("mnuGoldenRatio", canvas.ShowGoldenRatioGuides)
        canvas.Invalidate()
    End Sub

    Private Sub mnuRuleOfThirds_Click(sender As Object, e As EventArgs)
        Dim menuItem = TryCast(sender, ToolStripMenuItem)
        ' A CheckOnClick menu item has already flipped its own Checked state by the time Click
        ' runs, so that value is used. Any other sender toggles the canvas's current state, so
        ' True becomes False.
        Dim isChecked = If(menuItem IsNot Nothing AndAlso menuItem.CheckOnClick, menuItem.Checked, Not canvas.ShowRuleOfThirds)
        canvas.ShowRuleOfThirds = isChecked
        _settings.ShowRuleOfThirds = isChecked
        If chkRuleOfThirds IsNot Nothing Then chkRuleOfThirds.Checked = isChecked
        SetMenuCheck("mnuRuleOfThirds", isChecked)
        canvas.Invalidate()
        lblStatus.Text = If(isChecked, "Rule-of-thirds guides enabled", "Rule-of-thirds guides disabled")
    End Sub

    Private Sub mnuGoldenRatio_Click(sender As Object, e As EventArgs)
        Dim menuItem = TryCast(sender, ToolStripMenuItem)
        ' Same rule as the rule-of-thirds toggle: use the CheckOnClick menu item's new state,
        ' otherwise invert what the canvas currently shows.
        Dim isChecked = If(menuItem IsNot Nothing AndAlso menuItem.CheckOnClick, menuItem.Checked, Not canvas.ShowGoldenRatioGuides)
        canvas.ShowGoldenRatioGuides = isChecked
        _settings.ShowGoldenRatioGuides = isChecked
        If chkGoldenRatio IsNot Nothing Then chkGoldenRatio.Checked = isChecked
        SetMenuCheck("mnuGoldenRatio", isChecked)
        canvas.Invalidate()
        lblStatus.Text = If(isChecked, "Golden-ratio guides enabled", "Golden-ratio guides disabled")
    End Sub

    Private Sub mnuGuideManager_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then
            Return
        End If

        ' The dialog is given the canvas size and the current guide list. On OK the whole list is
        ' replaced, and the history entry is pushed before Clear so it is taken ahead of the
        ' change.
        Using form As New GuideManagerForm(_document.CanvasSize, _document.Guides)
            If form.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            _history.Push(_document, "Edit Custom Guides")
            _document.Guides.Clear()
            For Each guide In form.ResultGuides
                _document.Guides.Add(guide.DeepClone())
            Next
            MarkDirty("Custom guides updated")
            canvas.Invalidate()
        End Using
    End Sub

    Private Sub mnuSafeAreaGuides_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then
            Return
        End If

        Using form As New SafeAreaGuidesForm(_document.CanvasSize)
            If form.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Dim suggestedGuides = form.GeneratedGuides
            ' An empty result returns before any history push, so nothing is recorded or marked
            ' dirty.
            If suggestedGuides.Count = 0 Then
                Return
            End If

            _history.Push(_document, "Safe Area Guides")
            ' Clearing happens after the history push, so replace mode can be undone like append
            ' mode.
            If form.ReplaceExistingGuides Then
                _document.Guides.Clear()
            End If

            For Each incoming In suggestedGuides
                ' A guide counts as a duplicate when the orientation matches and the positions
                ' differ by at most 1. A horizontal guide at 100 skips an incoming horizontal one
                ' at 101 but not one at 102 or a vertical one at 100. Guides added earlier in this
                ' loop are checked too.
                Dim duplicate = _document.Guides.Any(Function(existingGuide) existingGuide.Orientation = incoming.Orientation AndAlso Math.Abs(existingGuide.Position - incoming.Position) <= 1)
                If duplicate Then
                    Continue For
                End If

                _document.Guides.Add(incoming.DeepClone())
            Next

            MarkDirty("Safe-area guides updated")
            canvas.Invalidate()
        End Using
    End Sub

    Private Sub mnuBrushEngine_Click(sender As Object, e As EventArgs)
        ' The dialog is seeded from the size box and the canvas's current opacity, hardness and
        ' spacing.
        Using form As New BrushEngineForm(Convert.ToInt32(nudBrushSize.Value), canvas.BrushOpacity, canvas.BrushHardness, canvas.BrushSpacing)
            If form.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            ' Each result is clamped to its NumericUpDown's Minimum and Maximum before assignment,
            ' because a Value outside that range throws. With a Maximum of 500, a SelectedSize of
            ' 800 becomes 500.
            nudBrushSize.Value = CDec(Math.Clamp(form.SelectedSize, Convert.ToInt32(nudBrushSize.Minimum), Convert.ToInt32(nudBrushSize.Maximum)))
            nudBrushOpacity.Value = CDec(Math.Clamp(form.SelectedOpacity, Convert.ToInt32(nudBrushOpacity.Minimum), Convert.ToInt32(nudBrushOpacity.Maximum)))
            nudBrushHardness.Value = CDec(Math.Clamp(form.SelectedHardness, Convert.ToInt32(nudBrushHardness.Minimum), Convert.ToInt32(nudBrushHardness.Maximum)))
            nudBrushSpacing.Value = CDec(Math.Clamp(form.SelectedSpacing, Convert.ToInt32(nudBrushSpacing.Minimum), Convert.ToInt32(nudBrushSpacing.Maximum)))
            ' Only the size is written to the canvas here. BrushParameterChanged is then invoked
            ' directly, with Me as sender, to act on the other boxes.
            canvas.BrushSize = CSng(nudBrushSize.Value)
            BrushParameterChanged(Me, EventArgs.Empty)
            Try
                ' A failed save is only logged, so the brush values stay applied for this session.
                _settingsService.Save(_settings)
            Catch ex As Exception
                AppLogger.LogException("Brush settings persistence warning", ex)
            End Try
            lblStatus.Text = "Apex brush profile applied"
        End Using
    End Sub

    Private Sub mnuAssetLibrary_Click(sender As Object, e As EventArgs)
        Using form As New AssetLibraryForm()
            If form.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Dim assetPath = form.SelectedAssetPath
            ' A blank path, a missing file or no open document returns before the history push,
            ' leaving no undo entry.
            If String.IsNullOrWhiteSpace(assetPath) OrElse Not File.Exists(assetPath) OrElse _document Is Nothing Then
                Return
            End If

            Try
                _history.Push(_document, "Add Asset Library Layer")
                ' The image is disposed as soon as AddImageLayer returns, so the layer must not
                ' keep using it. The layer is named after the file without its extension, so
                ' "paper.png" gives "paper".
                Using assetImage As Image = Image.FromFile(assetPath)
                    _document.AddImageLayer(assetImage, Path.GetFileNameWithoutExtension(assetPath))
                End Using
                MarkDirty("Asset added as layer")
            Catch ex As Exception
                AppLogger.LogException("Asset Library add-layer failed", ex)
                MessageBox.Show(Me, ex.Message, "Apex Asset Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub mnuProjectHealth_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then
            Return
        End If

        Using form As New ProjectHealthForm(_document)
            ' The dialog result is ignored, and the document is not marked dirty.
            form.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuDesignerMasterCenter_Click(sender As Object, e As EventArgs)
        Using form As New DesignerMasterCenterForm()
            form.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuPreferences_Click(sender As Object, e As EventArgs)
        Using form As New PreferencesForm(_settings)
            If form.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            ' The settings object is replaced by the dialog's copy and saved before ApplySettings
            ' runs. This save has no Try, so a failure propagates out of the handler.
            _settings = form.UpdatedSettings
            _settingsService.Save(_settings)
            ApplySettings()
            canvas.Invalidate()
            lblStatus.Text = "Preferences saved"
        End Using
    End Sub

    Private Sub CreateSnapshot_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then
            Return
        End If

        ' The default name is the snapshot count plus one, with invariant digits. With two
        ' snapshots it is "Snapshot 3".
        Dim defaultName = "Snapshot " & (_snapshots.Count + 1).ToString(CultureInfo.InvariantCulture)
        Using dialog As New TextPromptDialog("Create Snapshot", "Snapshot name", defaultName)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            _snapshots.Add(_document, dialog.EnteredText)
            RefreshHistoryViews()
            lblStatus.Text = "Snapshot created"
        End Using
    End Sub

    Private Sub RestoreSnapshot_Click(sender As Object, e As EventArgs)
        If _document Is Nothing OrElse lstSnapshots.SelectedIndex < 0 Then
            Return
        End If

        Try
            ' The current document goes onto the undo stack before being swapped out. The list box
            ' index is passed straight to Restore, so list order must match snapshot order.
            _history.Push(_document, "Restore Snapshot")
            Dim restored = _snapshots.Restore(lstSnapshots.SelectedIndex)
            Dim previous = _document
            _document = restored
            ' The canvas is pointed at the restored document before the old one is disposed, so it
            ' never holds a disposed document. _dirty is set directly rather than through
            ' MarkDirty.
            canvas.Document = _document
            previous.Dispose()
            _dirty = True
            RefreshLayers()
            RefreshHistoryViews()
            UpdateTitle()
            lblStatus.Text = "Snapshot restored"
        Catch ex As Exception
            AppLogger.LogException("Snapshot restore failed", ex)
            MessageBox.Show(Me, ex.Message, "Snapshot", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuManual_Click(sender As Object, e As EventArgs)
        Dim manualCandidates As String() =
        {
            Path.Combine(AppContext.BaseDirectory, "Documentation", "USER_MANUAL.md"),
            Path.Combine(AppContext.BaseDirectory, "USER_MANUAL.md")
        }
        ' The Documentation subfolder is tried first. FirstOrDefault yields Nothing when neither
        ' file exists, which the blank check below catches.
        Dim manualPath = manualCandidates.FirstOrDefault(Function(candidatePath) File.Exists(candidatePath))
        If String.IsNullOrWhiteSpace(manualPath) Then
            MessageBox.Show(Me, "The complete user manual is included under Documentation\USER_MANUAL.md in the source package.", "User Manual", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            ShellLauncher.Open(manualPath)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "User Manual", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuShortcuts_Click(sender As Object, e As EventArgs)
        Dim shortcutText = "V Move   M Marquee   B Brush   E Eraser   L Line   R Rectangle" & Environment.NewLine &
            "U Ellipse   G Gradient   T Text   I Eyedropper   C Crop   H Hand" & Environment.NewLine &
            "[ / ] Brush size   X Swap colors   D Reset colors   Mouse Wheel Zoom" & Environment.NewLine &
            "Ctrl+Alt+B Apex Brush Engine   Ctrl+Alt+A Asset Library   Ctrl+Alt+Q Project Health" & Environment.NewLine & Environment.NewLine &
            "Ctrl+S Save   Ctrl+Shift+S Save As   Ctrl+Alt+S Export" & Environment.NewLine &
            "Ctrl+Z Undo   Ctrl+Y Redo   Ctrl+A Select All   Ctrl+D Deselect" & Environment.NewLine &
            "Ctrl+Shift+C Copy Merged   Ctrl+V Paste Layer" & Environment.NewLine &
            "Ctrl+Shift+P Command Palette   F11 Distraction-Free Canvas"
        MessageBox.Show(Me, shortcutText, "Keyboard Shortcuts", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub mnuDiagnostics_Click(sender As Object, e As EventArgs)
        Try
            ' The log folder is created first so there is a folder to open even before anything
            ' has been logged.
            AppPaths.EnsureCreated()
            ShellLauncher.Open(AppPaths.LogDirectory)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs)
        Using dialog As New AboutForm()
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs)
        ' Close raises FormClosing, which can still cancel the exit.
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' When the user declines to discard changes, the close is cancelled and no settings are
        ' saved.
        If Not ConfirmDiscardChanges() Then
            e.Cancel = True
            Return
        End If

        Try
            ' Panel widths are rounded with CInt and clamped to their logical limits before
            ' saving, so an out-of-range width is stored as the nearest limit.
            _settings.ToolRailWidth = Math.Clamp(CInt(_savedToolsWidth), MinToolsPanelLogical, MaxToolsPanelLogical)
            _settings.InspectorWidth = Math.Clamp(CInt(_savedInspectorWidth), MinInspectorPanelLogical, MaxInspectorPanelLogical)
            ' CInt rounds halves to even, so a brush size of 12.5 is stored as 12.
            _settings.BrushSize = CInt(canvas.BrushSize)
            _settings.BrushOpacity = canvas.BrushOpacity
            _settings.BrushHardness = canvas.BrushHardness
            _settings.BrushSpacing = canvas.BrushSpacing
            _settings.ShowRuleOfThirds = canvas.ShowRuleOfThirds
            _settings.ShowGoldenRatioGuides = canvas.ShowGoldenRatioGuides
            ' Any save error is logged and the form still closes.
            _settingsService.Save(_settings)
        Catch ex As Exception
            AppLogger.LogException("Settings save during shutdown failed", ex)
        End Try
    End Sub

    Private Sub AutosaveTimer_Tick(sender As Object, e As EventArgs)
        ' Autosave runs only when it is enabled, there are unsaved changes and a document is open.
        If Not _settings.AutosaveEnabled OrElse Not _dirty OrElse _document Is Nothing Then
            Return
        End If

        Try
            ' The file name comes from the document name, so each tick overwrites one recovery
            ' file per name. _dirty is not cleared here, so the save repeats on every tick until
            ' the document is saved elsewhere.
            Dim fileName = SafeFileName(_document.Name) & "-recovery.zdps"
            _files.Save(_document, Path.Combine(AppPaths.AutosaveDirectory, fileName), False)
            lblStatus.Text = "Recovery autosave complete"
        Catch ex As Exception
            ' Failures are only logged, so a timer tick never shows a dialog.
            AppLogger.LogException("Autosave failed", ex)
        End Try
    End Sub

End Class

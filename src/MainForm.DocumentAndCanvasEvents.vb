' Handles the main form's menu actions for recent projects, recovery copies, image analysis and
' diagnostics, and links canvas events, keyboard shortcuts and window resizing to the status bar,
' history lists and panel layout. Every path here that loads or creates a document ends in
' ReplaceDocument. That method swaps the canvas document, drops undo history and snapshots, sets
' the dirty flag, refreshes the views, and then disposes the document it replaced. Canvas edits
' come in two steps: BeforeDocumentMutation hands the document to history before the change, and
' DocumentMutated marks it dirty afterwards. Restoring from minimized is deferred through
' BeginInvoke, and a generation counter guards it.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Windows.Forms

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Rebuilds the recent-projects submenu from settings, and does nothing if no item named
    ''' "mnuRecentProjects" is found. Blank entries are skipped. The full path goes into Tag for the
    ''' click handler and into the tooltip.
    ''' </summary>
    Private Sub RefreshRecentProjectsMenu()
        Dim menuItems As ToolStripItem() = FindMenuItems(menuMain.Items, "mnuRecentProjects")
        If menuItems.Length = 0 Then Exit Sub

        Dim recentMenu = TryCast(menuItems(0), ToolStripMenuItem)
        If recentMenu Is Nothing Then Exit Sub

        ' Clearing first keeps repeated calls from piling up duplicate entries.
        recentMenu.DropDownItems.Clear()
        Dim itemCount As Integer = 0

        For Each relativePath In _settings.RecentProjects
            If String.IsNullOrWhiteSpace(relativePath) Then Continue For
            Dim displayName = IO.Path.GetFileNameWithoutExtension(relativePath)
            ' A path such as "C:\art\" has no file-name part, so the raw path is shown instead.
            If String.IsNullOrWhiteSpace(displayName) Then displayName = relativePath

            Dim item As New ToolStripMenuItem(displayName) With {
                .Tag = relativePath,
                .ToolTipText = relativePath
            }
            AddHandler item.Click, AddressOf mnuRecentProject_Click
            recentMenu.DropDownItems.Add(item)
            itemCount += 1
        Next

        ' itemCount counts only non-blank entries. A list holding only whitespace paths therefore
        ' still shows the disabled placeholder and no Clear command.
        If itemCount = 0 Then
            recentMenu.DropDownItems.Add(New ToolStripMenuItem("No recent projects") With {.Enabled = False})
        Else
            recentMenu.DropDownItems.Add(New ToolStripSeparator())
            recentMenu.DropDownItems.Add(CreateMenuItem("Clear Recent Projects", AddressOf mnuClearRecentProjects_Click, Keys.None))
        End If
    End Sub

    ''' <summary>
    ''' Opens the project whose path is stored in the clicked item's Tag. A missing file is removed
    ''' from the list by case-insensitive match, then settings are saved and the menu is rebuilt,
    ''' all without asking about unsaved changes.
    ''' </summary>
    Private Sub mnuRecentProject_Click(sender As Object, e As EventArgs)
        Dim menuItem = TryCast(sender, ToolStripMenuItem)
        If menuItem Is Nothing Then Exit Sub

        Dim relativePath = Convert.ToString(menuItem.Tag, CultureInfo.InvariantCulture)
        If String.IsNullOrWhiteSpace(relativePath) Then Exit Sub

        ' File.Exists tests the path as stored; a relative path resolves against the process
        ' working directory.
        If Not IO.File.Exists(relativePath) Then
            MessageBox.Show(Me, "This recent project no longer exists:" & Environment.NewLine & relativePath,
                            "Open Recent", MessageBoxButtons.OK, MessageBoxIcon.Information)
            _settings.RecentProjects.RemoveAll(Function(value) String.Equals(value, relativePath, StringComparison.OrdinalIgnoreCase))
            _settingsService.Save(_settings)
            RefreshRecentProjectsMenu()
            Exit Sub
        End If

        ' The discard prompt comes only after the file is known to exist, so a stale entry never
        ' costs the user their current work.
        If Not ConfirmDiscardChanges() Then Exit Sub

        Try
            Cursor = Cursors.WaitCursor
            Dim loadedDocument = _files.Load(relativePath)
            ' The loaded document matches disk, so it starts clean. It is registered as recent
            ' only after a successful load, so a failed open leaves the list untouched.
            ReplaceDocument(loadedDocument, markAsDirty:=False)
            RegisterRecentProject(relativePath)
            lblStatus.Text = "Recent project opened"
        Catch ex As Exception
            AppLogger.LogException("Open recent project failed", ex)
            MessageBox.Show(Me, ex.Message, "Open Recent", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The list is emptied in memory even when saving fails. The failure is only logged, so the
    ''' menu is cleared for this session regardless.
    ''' </summary>
    Private Sub mnuClearRecentProjects_Click(sender As Object, e As EventArgs)
        _settings.RecentProjects.Clear()
        Try
            _settingsService.Save(_settings)
        Catch ex As Exception
            AppLogger.LogException("Clear recent projects failed", ex)
        End Try
        RefreshRecentProjectsMenu()
    End Sub

    ''' <summary>
    ''' Returns every .zdps file in the autosave folder. If the folder cannot be created or read, it
    ''' logs the error and returns an empty array.
    ''' </summary>
    Private Function GetRecoveryFiles() As String()
        Try
            AppPaths.EnsureCreated()
            Return IO.Directory.GetFiles(AppPaths.AutosaveDirectory, "*.zdps", IO.SearchOption.TopDirectoryOnly)
        Catch ex As Exception
            AppLogger.LogException("Recovery file discovery failed", ex)
            Return Array.Empty(Of String)()
        End Try
    End Function

    ''' <summary>
    ''' Runs at most once per form. The flag is set before the settings check, so even when the
    ''' prompt is disabled, later calls return at once.
    ''' </summary>
    Private Sub OfferRecoveryOnStartup()
        If _recoveryPromptShown Then
            Exit Sub
        End If
        _recoveryPromptShown = True
        If Not _settings.OpenRecoveryCenterOnStartup Then
            Exit Sub
        End If

        Dim recoveryFiles As String()
        Try
            AppPaths.EnsureCreated()
            ' Only files ending in "-recovery.zdps" count here, a narrower pattern than
            ' GetRecoveryFiles uses.
            recoveryFiles = IO.Directory.GetFiles(AppPaths.AutosaveDirectory, "*-recovery.zdps", IO.SearchOption.TopDirectoryOnly)
        Catch ex As Exception
            AppLogger.LogException("Automatic recovery discovery failed", ex)
            recoveryFiles = Array.Empty(Of String)()
        End Try

        If recoveryFiles.Length = 0 Then
            Exit Sub
        End If

        ' With three matching files the prompt reads "3 recovery copy/copies are available."; Yes
        ' opens the Recovery Center through the same handler as the menu.
        If MessageBox.Show(Me,
                            recoveryFiles.Length.ToString(CultureInfo.InvariantCulture) & " recovery copy/copies are available." & Environment.NewLine & Environment.NewLine &
                            "Open the Recovery Center?", "Recovery Available",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            mnuRecoveryCenter_Click(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Loads the chosen recovery copy as a new unsaved document. Cancel, a blank selection, or a
    ''' file deleted since the dialog listed it all end silently.
    ''' </summary>
    Private Sub mnuRecoveryCenter_Click(sender As Object, e As EventArgs)
        Using dialog As New RecoveryCenterForm()
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            Dim recoveryPath = dialog.SelectedRecoveryPath
            If String.IsNullOrWhiteSpace(recoveryPath) OrElse Not IO.File.Exists(recoveryPath) Then
                Exit Sub
            End If

            If Not ConfirmDiscardChanges() Then
                Exit Sub
            End If

            Try
                Cursor = Cursors.WaitCursor
                Dim recoveredDocument = _files.Load(recoveryPath)
                ' Clearing FilePath detaches the document from the recovery file, and the status
                ' text directs the user to Save As.
                recoveredDocument.FilePath = String.Empty
                ' "poster-recovery.zdps" becomes the name "poster". Replace is case-insensitive
                ' and removes every occurrence of the suffix text.
                recoveredDocument.Name = IO.Path.GetFileNameWithoutExtension(recoveryPath).Replace("-recovery", String.Empty, StringComparison.OrdinalIgnoreCase)
                ' Marked dirty, so the title shows the asterisk for the restored, unsaved work.
                ReplaceDocument(recoveredDocument, markAsDirty:=True)
                lblStatus.Text = "Recovery copy restored — use Save As to keep it"
            Catch ex As Exception
                AppLogger.LogException("Recovery restore failed", ex)
                MessageBox.Show(Me, ex.Message, "Recovery Center", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Renders the composite and analyzes it with the same arguments the palette copy uses, then
    ''' shows the results in a modal dialog.
    ''' </summary>
    Private Sub mnuHistogram_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Exit Sub
        Try
            Cursor = Cursors.WaitCursor
            Using renderedImage = _document.RenderComposite(True)
                Dim analysis = ImageAnalysisService.Analyze(renderedImage, 12)
                ' The cursor is reset before the dialog opens so the wait cursor does not stay
                ' over it. Finally resets it again for the error path.
                Cursor = Cursors.Default
                Using histogramDialog As New HistogramForm(_document.Name, analysis)
                    histogramDialog.ShowDialog(Me)
                End Using
            End Using
        Catch ex As Exception
            AppLogger.LogException("Image analysis failed", ex)
            MessageBox.Show(Me, ex.Message, "Histogram & Color Intelligence", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub mnuCopyPalette_Click(sender As Object, e As EventArgs)
        If _document Is Nothing Then Exit Sub
        Try
            Cursor = Cursors.WaitCursor
            Using renderedImage = _document.RenderComposite(True)
                Dim analysis = ImageAnalysisService.Analyze(renderedImage, 12)
                ' Each dominant color becomes one "#RRGGBB" line with alpha dropped; R=255, G=128,
                ' B=0 gives "#FF8000".
                Dim hexPalette = String.Join(Environment.NewLine, analysis.DominantColors.Select(Function(paletteColor) "#" & paletteColor.R.ToString("X2", CultureInfo.InvariantCulture) & paletteColor.G.ToString("X2", CultureInfo.InvariantCulture) & paletteColor.B.ToString("X2", CultureInfo.InvariantCulture)))
                ' The clipboard is left unchanged when the analysis yields no colors.
                If Not String.IsNullOrWhiteSpace(hexPalette) Then
                    Clipboard.SetText(hexPalette)
                End If
            End Using
            lblStatus.Text = "Dominant palette copied as HEX"
        Catch ex As Exception
            AppLogger.LogException("Palette copy failed", ex)
            MessageBox.Show(Me, ex.Message, "Copy Palette", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds the diagnostics report from the current document and settings and shows it without
    ''' saving.
    ''' </summary>
    Private Sub mnuDiagnosticsCenter_Click(sender As Object, e As EventArgs)
        Dim report = DiagnosticsService.BuildReport(_document, _settings)
        Using dialog As New DiagnosticsForm(report)
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same report, saves it first, and shows it with the saved path appended. If saving
    ''' fails, the error is logged and shown, and no report dialog appears.
    ''' </summary>
    Private Sub mnuReleaseSelfTest_Click(sender As Object, e As EventArgs)
        Dim report = DiagnosticsService.BuildReport(_document, _settings)
        Try
            Dim savedReportPath = DiagnosticsService.SaveReport(report)
            Dim displayReport = report & Environment.NewLine & Environment.NewLine & "Saved report: " & savedReportPath
            Using dialog As New DiagnosticsForm(displayReport)
                dialog.ShowDialog(Me)
            End Using
        Catch ex As Exception
            AppLogger.LogException("Commercial release self-test failed", ex)
            MessageBox.Show(Me, ex.Message, "Commercial Release Self-Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Starts with a transparent blank canvas at the default size from settings, not dirty, then
    ''' fits it to the window.
    ''' </summary>
    Private Sub CreateInitialDocument()
        ReplaceDocument(ProjectDocument.CreateBlank("Untitled", _settings.DefaultWidth, _settings.DefaultHeight, Color.Transparent), markAsDirty:=False)
        canvas.FitToWindow()
    End Sub

    ''' <summary>
    ''' The canvas gets the new document before the views refresh, so they read it. The old document
    ''' is disposed last, after nothing here still points at it.
    ''' </summary>
    Private Sub ReplaceDocument(newDocument As ProjectDocument, markAsDirty As Boolean)
        If newDocument Is Nothing Then Throw New ArgumentNullException(NameOf(newDocument))

        Dim previousDocument = _document
        _document = newDocument
        canvas.Document = _document
        ' Undo entries and snapshots were taken from the previous document, so they are dropped
        ' with it. This also happens when the same instance is passed again.
        _history.Clear()
        _snapshots.Clear()
        _dirty = markAsDirty

        RefreshLayers()
        RefreshHistoryViews()
        UpdateTitle()
        UpdateStatus()

        ' The ReferenceEquals guard keeps a re-passed current document from being disposed while
        ' it is in use.
        If previousDocument IsNot Nothing AndAlso Not ReferenceEquals(previousDocument, newDocument) Then
            previousDocument.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Disposes history, snapshots, the current document and the toolbar swatch images. An
    ''' exception from any step skips the steps after it and is swallowed.
    ''' </summary>
    Private Sub DisposeManagedResources()
        Try
            _history.Dispose()
            _snapshots.Dispose()
            If _document IsNot Nothing Then
                _document.Dispose()
            End If
            DisposeToolbarSwatchImage(btnPrimaryColorToolbar)
            DisposeToolbarSwatchImage(btnSecondaryColorToolbar)
        Catch
            ' Closing should remain bulletproof even during failed document creation.
        End Try
    End Sub

    ''' <summary>
    ''' The image is detached before disposal, so the button never holds a disposed image.
    ''' </summary>
    Private Shared Sub DisposeToolbarSwatchImage(swatchButton As ToolStripButton)
        If swatchButton Is Nothing Then Exit Sub

        Dim oldImage = swatchButton.Image
        swatchButton.Image = Nothing
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Sets the dirty flag, shows the message, and refreshes the title, canvas, layer list and
    ''' history list.
    ''' </summary>
    Private Sub MarkDirty(Optional message As String = "Modified")
        _dirty = True
        lblStatus.Text = message
        UpdateTitle()
        canvas.Invalidate()
        RefreshLayers()
        RefreshHistoryViews()
    End Sub

    Private Sub UpdateTitle()
        ' Demo mode takes precedence; otherwise the badge reflects whether the session is
        ' licensed.
        Dim licenseBadge As String = If(ModuleLicense.IsDemoMode, " • DEMO", If(ModuleLicense.IsLicensedSession, " • Licensed", " • License Required"))

        If _document Is Nothing Then
            Me.Text = "SolveFen V929000000.9290.0 • 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL" & licenseBadge
            Exit Sub
        End If

        ' The asterisk follows the document name when dirty, for example "Untitled *".
        Dim marker As String = If(_dirty, " *", String.Empty)
        Me.Text = _document.Name & marker & " — SolveFen V929000000.9290.0 • 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL" & licenseBadge
    End Sub

    Private Sub UpdateStatus()
        ' Converts the zoom factor to a whole percent: 0.5 shows "50%", 2.0 shows "200%". CInt
        ' rounds rather than truncates.
        lblZoom.Text = CInt(canvas.Zoom * 100.0F).ToString(CultureInfo.InvariantCulture) & "%"
        lblNavigatorZoom.Text = lblZoom.Text

        ' With no document, the size and layer label keeps its previous text.
        If _document IsNot Nothing Then
            lblDocumentInfo.Text = _document.CanvasSize.Width.ToString(CultureInfo.InvariantCulture) & " × " &
                                   _document.CanvasSize.Height.ToString(CultureInfo.InvariantCulture) & " px  •  " &
                                   _document.Layers.Count.ToString(CultureInfo.InvariantCulture) & " layers"
        End If

        UpdateNavigatorTrackbar()
    End Sub

    ''' <summary>
    ''' The flag stays set while Value changes and is cleared in Finally, even if the assignment
    ''' throws. Handlers can use it to tell programmatic updates from user moves.
    ''' </summary>
    Private Sub UpdateNavigatorTrackbar()
        _updatingNavigator = True
        Try
            Dim zoomValue = CInt(canvas.Zoom * 100.0F)
            ' A zoom beyond the trackbar's range pins the slider at its limit, while the label
            ' still shows the true percent.
            zoomValue = Math.Clamp(zoomValue, trkNavigatorZoom.Minimum, trkNavigatorZoom.Maximum)
            trkNavigatorZoom.Value = zoomValue
        Finally
            _updatingNavigator = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both lists inside BeginUpdate/EndUpdate, with EndUpdate in Finally so the lists
    ''' always repaint. Only the history list gets a placeholder when empty.
    ''' </summary>
    Private Sub RefreshHistoryViews()
        lstHistory.BeginUpdate()
        Try
            lstHistory.Items.Clear()
            For Each undoLabel In _history.GetUndoLabels()
                lstHistory.Items.Add(undoLabel)
            Next

            If lstHistory.Items.Count = 0 Then
                lstHistory.Items.Add("No edits yet")
            End If
        Finally
            lstHistory.EndUpdate()
        End Try

        lstSnapshots.BeginUpdate()
        Try
            lstSnapshots.Items.Clear()
            For Each snapshot In _snapshots.GetDisplayNames()
                lstSnapshots.Items.Add(snapshot)
            Next
        Finally
            lstSnapshots.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Fires before the canvas changes the document, so the history entry under this label holds
    ''' the pre-edit state.
    ''' </summary>
    Private Sub Canvas_BeforeDocumentMutation(mutationLabel As String)
        If _document Is Nothing Then Exit Sub
        _history.Push(_document, mutationLabel)
        RefreshHistoryViews()
    End Sub

    ''' <summary>
    ''' Fires after the change and marks the document dirty with the "Edited" status.
    ''' </summary>
    Private Sub Canvas_DocumentMutated()
        MarkDirty("Edited")
    End Sub

    ''' <summary>
    ''' The picked color becomes the primary color. The status shows ARGB hex, so opaque red reads
    ''' "#FFFF0000".
    ''' </summary>
    Private Sub Canvas_ColorPicked(pickedColor As Color)
        pnlPrimaryColor.BackColor = pickedColor
        RefreshToolbarColorSwatches()
        lblStatus.Text = "Picked #" & pickedColor.ToArgb().ToString("X8", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Floor rather than rounding: 12.9 shows 12 and -0.5 shows -1, matching the pixel under the
    ''' pointer.
    ''' </summary>
    Private Sub Canvas_PointerChanged(imagePoint As PointF)
        lblPointer.Text = "X: " & CInt(Math.Floor(imagePoint.X)).ToString(CultureInfo.InvariantCulture) &
                          "  Y: " & CInt(Math.Floor(imagePoint.Y)).ToString(CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' An empty rectangle signals that the selection was cleared; otherwise its pixel size is
    ''' shown.
    ''' </summary>
    Private Sub Canvas_SelectionChanged(selectionRectangle As Rectangle)
        If selectionRectangle.IsEmpty Then
            lblStatus.Text = "Selection cleared"
        Else
            lblStatus.Text = "Selection " &
                             selectionRectangle.Width.ToString(CultureInfo.InvariantCulture) & " × " &
                             selectionRectangle.Height.ToString(CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Sub Canvas_ZoomChanged()
        UpdateStatus()
    End Sub

    Private Sub Canvas_StatusMessage(message As String)
        lblStatus.Text = message
    End Sub

    ''' <summary>
    ''' The button's Tag holds the tool's numeric value; buttons without a Tag are ignored.
    ''' </summary>
    Private Sub ToolButton_Click(sender As Object, e As EventArgs)
        Dim toolButton = TryCast(sender, Button)
        If toolButton Is Nothing OrElse toolButton.Tag Is Nothing Then Exit Sub

        canvas.Tool = CType(CInt(toolButton.Tag), EditorTool)
        RefreshToolButtonHighlight()
        lblStatus.Text = canvas.Tool.ToString() & " tool"
    End Sub

    Private Sub RefreshToolButtonHighlight()
        For Each childControl As Control In toolsPanel.Controls
            Dim toolButton = TryCast(childControl, Button)
            If toolButton Is Nothing OrElse toolButton.Tag Is Nothing Then Continue For
            ' The button whose Tag equals the current tool gets the highlight color; every other
            ' tagged button gets the default dark color.
            toolButton.BackColor = If(Equals(toolButton.Tag, canvas.Tool), Color.FromArgb(92, 69, 158), Color.FromArgb(49, 52, 61))
        Next
    End Sub

    ''' <summary>
    ''' Mono's MenuStrip takes a letter pressed without Alt as a menu mnemonic, so a tool key
    ''' would also drop down a menu. Only Alt+letter reaches the menus.
    ''' </summary>
    Protected Overrides Function ProcessMnemonic(charCode As Char) As Boolean
        Return (ModifierKeys And Keys.Alt) = Keys.Alt AndAlso MyBase.ProcessMnemonic(charCode)
    End Function

    ''' <summary>
    ''' Single-letter shortcuts are ignored while Ctrl or Alt is held, or while a text box or combo
    ''' box has focus, so typing still works there. Unlisted keys leave the event unhandled.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs)
        If e.Control OrElse e.Alt OrElse TypeOf ActiveControl Is TextBoxBase OrElse TypeOf ActiveControl Is ComboBox Then Exit Sub

        Select Case e.KeyCode
            Case Keys.B : canvas.Tool = EditorTool.Brush
            Case Keys.N : canvas.Tool = EditorTool.Pencil
            Case Keys.E : canvas.Tool = EditorTool.Eraser
            Case Keys.V : canvas.Tool = EditorTool.Move
            Case Keys.M : canvas.Tool = EditorTool.Marquee
            Case Keys.L : canvas.Tool = EditorTool.Line
            Case Keys.R : canvas.Tool = EditorTool.Rectangle
            Case Keys.U : canvas.Tool = EditorTool.Ellipse
            Case Keys.G : canvas.Tool = EditorTool.Gradient
            Case Keys.T : canvas.Tool = EditorTool.Text
            Case Keys.I : canvas.Tool = EditorTool.Eyedropper
            Case Keys.C : canvas.Tool = EditorTool.Crop
            Case Keys.H : canvas.Tool = EditorTool.Hand
            ' SuppressKeyPress also stops the KeyPress, so the letter never reaches the focused
            ' control.
            Case Keys.X : mnuSwapColors_Click(Me, EventArgs.Empty) : e.Handled = True : e.SuppressKeyPress = True : Exit Sub
            Case Keys.D : mnuResetColors_Click(Me, EventArgs.Empty) : e.Handled = True : e.SuppressKeyPress = True : Exit Sub
            Case Keys.OemOpenBrackets
                ' Clamped to the control's Minimum, because NumericUpDown throws when Value goes
                ' out of range. Pressing [ at the minimum leaves the size unchanged.
                nudBrushSize.Value = Math.Max(nudBrushSize.Minimum, nudBrushSize.Value - 1D)
                e.Handled = True
                Exit Sub
            Case Keys.OemCloseBrackets
                nudBrushSize.Value = Math.Min(nudBrushSize.Maximum, nudBrushSize.Value + 1D)
                e.Handled = True
                Exit Sub
            Case Else
                Exit Sub
        End Select

        ' Only the tool keys reach this point; color and brush-size keys exited above.
        RefreshToolButtonHighlight()
        e.Handled = True
        lblStatus.Text = canvas.Tool.ToString() & " tool"
    End Sub

    ''' <summary>
    ''' Handles three cases. Minimizing snapshots the panel widths. The first resize after leaving
    ''' minimized defers a restore. Any other resize reapplies the metrics at once.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As EventArgs)
        If WindowState = FormWindowState.Minimized Then
            CaptureWorkspacePanelSnapshot()
            _lastWindowState = FormWindowState.Minimized
            Exit Sub
        End If

        ' _lastWindowState still holds Minimized here only on the first resize after a restore.
        If _lastWindowState = FormWindowState.Minimized Then
            _lastWindowState = WindowState
            QueueWorkspaceRestore()
            Exit Sub
        End If

        _lastWindowState = WindowState

        ApplyFlagshipWorkspaceMetrics()
        ResizeToolButtons()
    End Sub

    ''' <summary>
    ''' Skipped while minimized or while the form is being torn down.
    ''' </summary>
    Private Sub MainForm_ResizeEnd(sender As Object, e As EventArgs)
        If WindowState = FormWindowState.Minimized OrElse IsDisposed OrElse Disposing Then Exit Sub

        ApplyFlagshipWorkspaceMetrics()
        ResizeToolButtons()
        PrepareInspectorViewport()
    End Sub

    ''' <summary>
    ''' Clamps the saved widths into their logical limits when the window is minimized, for use by
    ''' the later restore.
    ''' </summary>
    Private Sub CaptureWorkspacePanelSnapshot()
        _restoreToolsWidth = Math.Clamp(_savedToolsWidth, MinToolsPanelLogical, MaxToolsPanelLogical)
        _restoreInspectorWidth = Math.Clamp(_savedInspectorWidth, MinInspectorPanelLogical, MaxInspectorPanelLogical)
    End Sub

    ''' <summary>
    ''' Only one restore is pending at a time. BeginInvoke posts it to the message loop, so it runs
    ''' after the window finishes restoring. If posting fails with InvalidOperationException, the
    ''' flag is cleared so a later restore can be queued.
    ''' </summary>
    Private Sub QueueWorkspaceRestore()
        If _restoreWorkspaceQueued OrElse IsDisposed OrElse Disposing Then Exit Sub

        _restoreWorkspaceQueued = True
        _workspaceRestoreGeneration += 1
        Dim generation As Integer = _workspaceRestoreGeneration

        Try
            BeginInvoke(New Action(
                Sub()
                    ' The flag is cleared first, so even a skipped callback lets a new restore be
                    ' queued.
                    _restoreWorkspaceQueued = False
                    If generation <> _workspaceRestoreGeneration OrElse IsDisposed OrElse Disposing Then Exit Sub

                    RestoreSavedWorkspacePanels()
                End Sub))
        Catch ex As InvalidOperationException
            _restoreWorkspaceQueued = False
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least five column styles and is skipped in distraction-free mode. Positive snapshot
    ''' widths win over the current saved widths, and both are clamped.
    ''' </summary>
    Private Sub RestoreSavedWorkspacePanels()
        If rootLayout Is Nothing OrElse rootLayout.ColumnStyles.Count < 5 OrElse _distractionFree Then Exit Sub

        _savedToolsWidth = Math.Clamp(If(_restoreToolsWidth > 0.0F, _restoreToolsWidth, _savedToolsWidth), MinToolsPanelLogical, MaxToolsPanelLogical)
        _savedInspectorWidth = Math.Clamp(If(_restoreInspectorWidth > 0.0F, _restoreInspectorWidth, _savedInspectorWidth), MinInspectorPanelLogical, MaxInspectorPanelLogical)

        ' The metrics are applied on both sides of the reflow, so they have the last word over the
        ' layout.
        ApplyFlagshipWorkspaceMetrics()
        AdaptiveResolutionService.ReflowNow(Me, False)
        ApplyFlagshipWorkspaceMetrics()
        ResizeToolButtons()

        If canvas IsNot Nothing Then
            canvas.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Deferred through BeginInvoke, so the layout work runs after the form finishes handling the
    ''' DPI change.
    ''' </summary>
    Private Sub MainForm_DpiChanged(sender As Object, e As EventArgs)
        BeginInvoke(New Action(Sub()
                                   ApplyFlagshipWorkspaceMetrics()
                                   ResizeToolButtons()
                                   QueueInspectorReflow()
                                   canvas.Invalidate()
                               End Sub))
    End Sub

    ''' <summary>
    ''' The scale never drops below 1: 144 DPI gives 1.5, and 72 DPI gives 1.0 rather than 0.75.
    ''' </summary>
    Private Function WorkspaceDpiScale() As Single
        Return Math.Max(1.0F, DeviceDpi / 96.0F)
    End Function

    ''' <summary>
    ''' At 144 DPI, 300 device pixels become 200 logical units.
    ''' </summary>
    Private Function DeviceToLogicalWidth(deviceWidth As Single) As Single
        Return deviceWidth / WorkspaceDpiScale()
    End Function

    ''' <summary>
    ''' The inverse conversion: at 144 DPI, 200 logical units become 300 device pixels.
    ''' </summary>
    Private Function LogicalToDeviceWidth(logicalWidth As Single) As Single
        Return logicalWidth * WorkspaceDpiScale()
    End Function

End Class

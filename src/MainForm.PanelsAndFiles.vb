' Fits the tool palette and quick-preset chips to the panel width, filters tool buttons and layers
' by search text, keeps the layer list and layer controls in step with the document, and runs the
' brush preset, color, zoom, new, open and save commands. _toolReflowBusy stops a reflow from
' re-entering itself while widths change. _refreshingLayers marks programmatic updates so the
' layer event handlers skip them and record no history. _layerListMap turns a row of the filtered,
' top-first layer list back into a layer index. Layer edits push onto _history before they change
' the document and then call MarkDirty; only a successful SaveProject clears _dirty.
Imports System.Globalization

Partial Public Class MainForm
    Inherits CommercialFormBase

#Region "Fields"

#End Region

#Region "Fluent Workspace Layout"

    ''' <summary>
    ''' Computes the usable width, picks one or two columns from the visible tool buttons, then
    ''' sizes every button, label and nested flow panel to that grid. Example: client width 400,
    ''' padding 10 and no vertical scroll bar give 400 - 10 - 4 = 386; with two columns each column
    ''' is 193, and a button margin of 6 leaves a 187 px button.
    ''' </summary>
    Private Sub ResizeToolButtons()
        ' Leaves early while the panel has no width yet, or while a reflow is already running,
        ' because setting widths below can raise layout events that call back in here.
        If toolsPanel Is Nothing OrElse toolsPanel.ClientSize.Width <= 0 OrElse _toolReflowBusy Then Return

        ' The flag is set before layout is suspended and is cleared in Finally, so an exception
        ' cannot leave the palette unable to reflow.
        _toolReflowBusy = True
        toolsPanel.SuspendLayout()
        Try
            Dim dpiScale As Single = WorkspaceDpiScale()
            ' Keeps room for the vertical scroll bar when it shows, otherwise 4 px of slack, so
            ' buttons do not run under the bar.
            Dim horizontalScrollAllowance As Integer = If(toolsPanel.VerticalScroll.Visible, SystemInformation.VerticalScrollBarWidth + 4, 4)
            Dim availableDeviceWidth As Integer = Math.Max(72, toolsPanel.ClientSize.Width - toolsPanel.Padding.Horizontal - horizontalScrollAllowance)
            Dim toolButtons As New List(Of FuturisticButton)()

            ' Only visible buttons whose Tag is exactly an EditorTool take part in choosing the
            ' column count, so buttons hidden by the search do not force a single column.
            For Each toolButton As FuturisticButton In toolsPanel.Controls.OfType(Of FuturisticButton)()
                If toolButton.Tag IsNot Nothing AndAlso toolButton.Tag.GetType() Is GetType(EditorTool) AndAlso toolButton.Visible Then
                    toolButtons.Add(toolButton)
                End If
            Next

            Dim columnCount As Integer = 1
            ' A lone button needs no measuring and stays in one column.
            If toolButtons.Count > 1 Then columnCount = DetermineToolPaletteColumns(toolButtons, availableDeviceWidth)
            Dim columnWidth As Integer = Math.Max(1, CInt(availableDeviceWidth \ columnCount))

            ' Fluent wrapping avoids the scroll-bar feedback loop. The flow layout owns reflow.
            toolsPanel.HorizontalScroll.Enabled = False
            toolsPanel.WrapContents = True

            ' The search box takes a full row, and its flow break makes the tool buttons start on
            ' the next line.
            If txtToolSearch IsNot Nothing Then
                txtToolSearch.Width = Math.Max(72, availableDeviceWidth - txtToolSearch.Margin.Horizontal)
                toolsPanel.SetFlowBreak(txtToolSearch, True)
            End If

            ' This loop also sizes hidden tool buttons, so they already fit the grid when a
            ' cleared search shows them again.
            For Each ctrl As Control In toolsPanel.Controls
                If TypeOf ctrl Is FuturisticButton AndAlso ctrl.Tag IsNot Nothing AndAlso ctrl.Tag.GetType() Is GetType(EditorTool) Then
                    Dim toolButton = DirectCast(ctrl, FuturisticButton)
                    Dim buttonWidth As Integer = Math.Max(72, columnWidth - toolButton.Margin.Horizontal)
                    toolButton.AutoSize = False
                    toolButton.Width = buttonWidth
                    ' Height follows the DPI scale with a 44 px floor, for example 44 * 1.5 = 66
                    ' at 150 %.
                    toolButton.Height = Math.Max(44, CInt(44 * dpiScale))
                    toolButton.MinimumSize = New Size(0, Math.Max(40, CInt(40 * dpiScale)))
                    ' A height of 0 in MaximumSize leaves height unbounded and caps only the width
                    ' at the column size.
                    toolButton.MaximumSize = New Size(buttonWidth, 0)
                    toolButton.AutoEllipsis = True
                ElseIf TypeOf ctrl Is Label Then
                    Dim toolLabel = DirectCast(ctrl, Label)
                    toolLabel.AutoEllipsis = True
                    toolLabel.Width = Math.Max(72, availableDeviceWidth - toolLabel.Margin.Horizontal)
                    ' Only labels whose text contains this token get the taller height; other
                    ' labels keep their own height.
                    If toolLabel.Text.IndexOf("V929000000", StringComparison.OrdinalIgnoreCase) >= 0 Then toolLabel.Height = Math.Max(32, CInt(34 * dpiScale))
                    toolsPanel.SetFlowBreak(toolLabel, True)
                ElseIf TypeOf ctrl Is FlowLayoutPanel Then
                    Dim flow = DirectCast(ctrl, FlowLayoutPanel)
                    ' A nested flow panel spans the whole row and grows or shrinks in height as
                    ' its chips wrap; its chips are then sized to the same width.
                    Dim flowWidth As Integer = Math.Max(72, availableDeviceWidth - flow.Margin.Horizontal)
                    flow.MaximumSize = New Size(flowWidth, 0)
                    flow.MinimumSize = New Size(0, 0)
                    flow.Width = flowWidth
                    flow.WrapContents = True
                    flow.AutoSize = True
                    flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    flow.HorizontalScroll.Enabled = False
                    FitQuickPresetButtons(flow, flowWidth)
                    toolsPanel.SetFlowBreak(flow, True)
                End If
            Next
        Finally
            ' ResumeLayout(True) runs the pending layout once, after every size has been set.
            toolsPanel.ResumeLayout(True)
            _toolReflowBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Width-aware tool palette. Shortcut tokens are measured so F-labels cannot be clipped when the panel narrows.
    ''' </summary>
    Private Function DetermineToolPaletteColumns(buttons As IEnumerable(Of FuturisticButton), availableDeviceWidth As Integer) As Integer
        If buttons Is Nothing OrElse availableDeviceWidth <= 1 Then Return 1

        Dim dpiScale As Single = WorkspaceDpiScale()
        Dim maxNaturalButtonWidth As Integer = Math.Max(132, CInt(138 * dpiScale))

        For Each toolButton As FuturisticButton In buttons
            If toolButton Is Nothing OrElse Not toolButton.Visible Then Continue For

            Dim labelWidth As Integer = TextRenderer.MeasureText(If(toolButton.Text, String.Empty), toolButton.Font).Width
            Dim shortcutWidth As Integer = If(String.IsNullOrWhiteSpace(toolButton.ShortcutText), 0, TextRenderer.MeasureText(toolButton.ShortcutText, toolButton.Font).Width + 10)
            Dim imageWidth As Integer = If(toolButton.Image Is Nothing, 0, toolButton.Image.Width + 8)
            Dim chrome As Integer = toolButton.Padding.Horizontal + toolButton.Margin.Horizontal + Math.Max(24, CInt(28 * dpiScale))
            maxNaturalButtonWidth = Math.Max(maxNaturalButtonWidth, labelWidth + shortcutWidth + imageWidth + chrome)
        Next

        Return If(availableDeviceWidth >= maxNaturalButtonWidth * 2, 2, 1)
    End Function

    ''' <summary>
    ''' Quick preset chips should relax into more columns on wide screens while never clipping on narrow screens.
    ''' </summary>
    Private Sub FitQuickPresetButtons(flow As FlowLayoutPanel, availableDeviceWidth As Integer)
        If flow Is Nothing OrElse flow.IsDisposed OrElse availableDeviceWidth <= 1 Then Return

        Dim presetButtons As New List(Of Button)()
        For Each ctrl As Control In flow.Controls
            Dim presetButton As Button = TryCast(ctrl, Button)
            If presetButton IsNot Nothing AndAlso presetButton.Visible Then presetButtons.Add(presetButton)
        Next
        If presetButtons.Count = 0 Then Return

        Dim columns As Integer = DetermineMeasuredButtonColumns(presetButtons, availableDeviceWidth, Math.Min(4, presetButtons.Count))
        ' Example: 386 px over 3 columns is 128 per chip; a margin of 6 leaves 122, and no chip
        ' goes below 54.
        Dim buttonWidth As Integer = Math.Max(1, CInt(availableDeviceWidth \ Math.Max(1, columns)))

        For Each presetButton As Button In presetButtons
            Dim targetWidth As Integer = Math.Max(54, buttonWidth - presetButton.Margin.Horizontal)
            presetButton.AutoSize = False
            presetButton.Width = targetWidth
            presetButton.MaximumSize = New Size(targetWidth, 0)
            presetButton.AutoEllipsis = True
        Next
    End Sub

    ''' <summary>
    ''' Shows a tool button when the trimmed query is empty or appears, ignoring case, in either its
    ''' caption or its EditorTool name. It then reflows, because a change in the visible count can
    ''' change the column choice.
    ''' </summary>
    Private Sub ToolSearch_TextChanged(sender As Object, e As EventArgs)
        Dim query As String = If(txtToolSearch Is Nothing, String.Empty, txtToolSearch.Text.Trim())

        For Each ctrl As Control In toolsPanel.Controls
            Dim toolButton As FuturisticButton = TryCast(ctrl, FuturisticButton)
            If toolButton IsNot Nothing AndAlso toolButton.Tag IsNot Nothing AndAlso toolButton.Tag.GetType() Is GetType(EditorTool) Then
                Dim tool = CType(toolButton.Tag, EditorTool)
                toolButton.Visible = query.Length = 0 _
                                    OrElse toolButton.Text.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0 _
                                    OrElse tool.ToString().IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0
            End If
        Next

        ResizeToolButtons()
    End Sub

    Private Sub QuickInk_Click(sender As Object, e As EventArgs)
        ' The arguments are brush size in pixels, then opacity, hardness and spacing as
        ' percentages.
        ApplyQuickBrushPreset(12, 100, 100, 12, "Precision Ink")
    End Sub

    Private Sub QuickSoft_Click(sender As Object, e As EventArgs)
        ApplyQuickBrushPreset(70, 42, 28, 18, "Soft Shade")
    End Sub

    Private Sub QuickAirbrush_Click(sender As Object, e As EventArgs)
        ApplyQuickBrushPreset(110, 18, 12, 10, "Airbrush")
    End Sub

    Private Sub QuickBrushReset_Click(sender As Object, e As EventArgs)
        ApplyQuickBrushPreset(18, 100, 85, 18, "Apex Default")
    End Sub

    ''' <summary>
    ''' Each value is clamped into its control's own range before it is set, so a preset cannot
    ''' throw on a narrower range. Setting the values raises the controls' ValueChanged handlers,
    ''' which carry size on to the canvas and settings. The canvas then switches to the Brush tool.
    ''' Nothing changes if any of the four controls is missing.
    ''' </summary>
    Private Sub ApplyQuickBrushPreset(sizePixels As Integer, opacityPercent As Integer, hardnessPercent As Integer, spacingPercent As Integer, presetName As String)
        If nudBrushSize Is Nothing OrElse nudBrushOpacity Is Nothing OrElse nudBrushHardness Is Nothing OrElse nudBrushSpacing Is Nothing Then Return
        nudBrushSize.Value = Math.Clamp(sizePixels, CInt(nudBrushSize.Minimum), CInt(nudBrushSize.Maximum))
        nudBrushOpacity.Value = Math.Clamp(opacityPercent, CInt(nudBrushOpacity.Minimum), CInt(nudBrushOpacity.Maximum))
        nudBrushHardness.Value = Math.Clamp(hardnessPercent, CInt(nudBrushHardness.Minimum), CInt(nudBrushHardness.Maximum))
        nudBrushSpacing.Value = Math.Clamp(spacingPercent, CInt(nudBrushSpacing.Minimum), CInt(nudBrushSpacing.Maximum))
        canvas.Tool = EditorTool.Brush
        RefreshToolButtonHighlight()
        lblStatus.Text = presetName & " brush preset applied"
    End Sub

#End Region

#Region "Layers"

    ''' <summary>
    ''' Rebuilds the list from the highest layer index down, so row 0 is the topmost layer. Layers
    ''' filtered out by the search get no row, so _layerListMap holds the layer index for each row
    ''' and is the only correct way back from a row.
    ''' </summary>
    Private Sub RefreshLayers()
        If _document Is Nothing Then Return
        ' The flag keeps the clear, add and select calls below from reaching the selection and
        ' check handlers as user edits.
        _refreshingLayers = True
        Try
            Dim query As String = If(txtLayerSearch Is Nothing, String.Empty, txtLayerSearch.Text.Trim())
            layersList.Items.Clear()
            _layerListMap.Clear()
            For i As Integer = _document.Layers.Count - 1 To 0 Step -1
                Dim layer = _document.Layers(i)
                ' The search matches layer name, tags or notes, ignoring case; an empty trimmed
                ' query matches every layer.
                Dim matchesSearch As Boolean = query.Length <= 0 OrElse layer.Name.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0 OrElse layer.Tags.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0 OrElse layer.Notes.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0
                If Not matchesSearch Then Continue For

                Dim lockPrefix As String = If(layer.IsLocked, "[LOCK] ", String.Empty)
                Dim labelPrefix As String = LayerLabelToken(layer.LabelColorArgb)
                Dim noteSuffix As String = If(String.IsNullOrWhiteSpace(layer.Notes), String.Empty, "  [NOTE]")
                Dim tagSuffix As String = If(String.IsNullOrWhiteSpace(layer.Tags), String.Empty, "  [TAG]")
                ' Example: a locked layer with a red-dominant label, named Sky, at opacity 0.5,
                ' shows as "[LOCK] [R] Sky   50%  •  " followed by its blend mode name.
                Dim itemText As String = lockPrefix & labelPrefix & layer.Name & "   " & CInt(layer.Opacity * 100).ToString(CultureInfo.InvariantCulture) & "%  •  " & layer.BlendMode.ToString() & noteSuffix & tagSuffix
                _layerListMap.Add(i)
                ' The check box shows and sets the layer's visibility.
                layersList.Items.Add(itemText, layer.Visible)
            Next
            If _document.ActiveLayerIndex >= 0 Then
                ' When the search hides the active layer, no row is selected.
                Dim activeListIndex As Integer = _layerListMap.IndexOf(_document.ActiveLayerIndex)
                If activeListIndex >= 0 Then layersList.SelectedIndex = activeListIndex
            End If
            UpdateLayerControls()
        Finally
            _refreshingLayers = False
        End Try
        ' Status refresh runs after the flag is cleared and outside the Try block.
        UpdateStatus()
    End Sub

    Private Sub LayerSearch_TextChanged(sender As Object, e As EventArgs)
        RefreshLayers()
    End Sub

    ''' <summary>
    ''' With no document or no active layer, the layer editors are disabled. Otherwise they are
    ''' loaded from the layer: opacity from 0..1 to a rounded percent clamped to the control's
    ''' range, for example 0.456 gives 46, and blend mode chosen by its enum name.
    ''' </summary>
    Private Sub UpdateLayerControls()
        Dim layer = If(_document Is Nothing, Nothing, _document.ActiveLayer)
        If layer Is Nothing Then
            nudOpacity.Enabled = False
            cboBlendMode.Enabled = False
            btnLockLayer.Enabled = False
            lblLayerInfo.Text = "No active layer"
            Return
        End If
        nudOpacity.Enabled = True
        ' Setting Value raises NudOpacity_ValueChanged; callers set _refreshingLayers first so no
        ' history entry is recorded.
        nudOpacity.Value = Math.Clamp(CDec(Math.Round(layer.Opacity * 100)), nudOpacity.Minimum, nudOpacity.Maximum)
        cboBlendMode.Enabled = True
        cboBlendMode.SelectedItem = layer.BlendMode.ToString()
        btnLockLayer.Enabled = True
        btnLockLayer.Text = If(layer.IsLocked, "Unlock", "Lock")
        Dim metadata As String = (If(String.IsNullOrWhiteSpace(layer.Notes), String.Empty, Environment.NewLine & "Notes: " & layer.Notes)) & (If(String.IsNullOrWhiteSpace(layer.Tags), String.Empty, Environment.NewLine & "Tags: " & layer.Tags))
        lblLayerInfo.Text = layer.Bitmap.Width.ToString(CultureInfo.InvariantCulture) & " × " & layer.Bitmap.Height.ToString(CultureInfo.InvariantCulture) & " px" & Environment.NewLine & "Offset: " & layer.OffsetX.ToString(CultureInfo.InvariantCulture) & ", " & layer.OffsetY.ToString(CultureInfo.InvariantCulture) & Environment.NewLine & "Blend: " & layer.BlendMode.ToString() & (If(layer.IsLocked, "  •  Locked", "")) & metadata
    End Sub

    ''' <summary>
    ''' Returns no token for 0. Otherwise it names the strongest of the red, green and blue
    ''' channels, ignoring alpha, and ties go to red and then green; for example (200, 200, 50)
    ''' gives "[R] ".
    ''' </summary>
    Private Shared Function LayerLabelToken(argb As Integer) As String
        If argb = 0 Then Return String.Empty

        Dim c As Color = Color.FromArgb(argb)
        If c.R >= c.G AndAlso c.R >= c.B Then Return "[R] "
        If c.G >= c.R AndAlso c.G >= c.B Then Return "[G] "
        If c.B >= c.R AndAlso c.B >= c.G Then Return "[B] "
        Return "[COLOR] "
    End Function


    ''' <summary>
    ''' Returns -1 for a row outside the current map, for example after a stale selection.
    ''' </summary>
    Private Function ListIndexToLayerIndex(listIndex As Integer) As Integer
        If listIndex < 0 OrElse listIndex >= _layerListMap.Count Then Return -1
        Return _layerListMap(listIndex)
    End Function

    ''' <summary>
    ''' Makes the selected row's layer active and reloads its controls under the refresh flag, so
    ''' loading opacity and blend mode records no history; the canvas is then repainted.
    ''' </summary>
    Private Sub LayersList_SelectedIndexChanged(sender As Object, e As EventArgs)
        If _refreshingLayers OrElse layersList.SelectedIndex < 0 OrElse _document Is Nothing Then Return
        _document.ActiveLayerIndex = ListIndexToLayerIndex(layersList.SelectedIndex)
        _refreshingLayers = True
        Try
            UpdateLayerControls()
        Finally
            _refreshingLayers = False
        End Try
        canvas.Invalidate()
    End Sub

    ''' <summary>
    ''' The event fires before the check state changes, so the new visibility comes from e.NewValue.
    ''' History is pushed before the change so undo can restore it.
    ''' </summary>
    Private Sub LayersList_ItemCheck(sender As Object, e As ItemCheckEventArgs)
        If _refreshingLayers OrElse _document Is Nothing Then Return
        Dim layerIndex As Integer = ListIndexToLayerIndex(e.Index)
        If layerIndex < 0 OrElse layerIndex >= _document.Layers.Count Then Return
        _history.Push(_document, "Layer Visibility")
        _document.Layers(layerIndex).Visible = (e.NewValue = CheckState.Checked)
        ' BeginInvoke defers MarkDirty until after the ItemCheck event has finished, instead of
        ' running it inside the event.
        BeginInvoke(New Action(Sub() MarkDirty("Layer visibility changed")))
    End Sub

    ''' <summary>
    ''' Each value change pushes its own history entry; the percent is divided by 100, so 75 gives
    ''' 0.75.
    ''' </summary>
    Private Sub NudOpacity_ValueChanged(sender As Object, e As EventArgs)
        If _refreshingLayers OrElse _document Is Nothing OrElse _document.ActiveLayer Is Nothing Then Return
        _history.Push(_document, "Layer Opacity")
        _document.ActiveLayer.Opacity = CSng(nudOpacity.Value / 100D)
        MarkDirty("Layer opacity changed")
    End Sub

    Private Sub CboBlendMode_SelectedIndexChanged(sender As Object, e As EventArgs)
        If _refreshingLayers OrElse _document Is Nothing OrElse _document.ActiveLayer Is Nothing OrElse cboBlendMode.SelectedItem Is Nothing Then Return
        Dim mode As LayerBlendMode
        ' The item text is parsed ignoring case. History is pushed only when the mode actually
        ' differs, so picking the current mode again adds no undo step.
        If [Enum].TryParse(cboBlendMode.SelectedItem.ToString(), True, mode) AndAlso _document.ActiveLayer.BlendMode <> mode Then
            _history.Push(_document, "Layer Blend Mode")
            _document.ActiveLayer.BlendMode = mode
            MarkDirty("Blend mode: " & mode.ToString())
        End If
    End Sub

#End Region

#Region "Tools and Color"

    Private Sub NudBrushSize_ValueChanged(sender As Object, e As EventArgs)
        ' The canvas takes the size as a Single while settings keep it as an Integer.
        canvas.BrushSize = CSng(nudBrushSize.Value)
        _settings.BrushSize = CInt(nudBrushSize.Value)
    End Sub

    Private Sub ChkShapeFill_CheckedChanged(sender As Object, e As EventArgs)
        canvas.ShapeFill = chkShapeFill.Checked
    End Sub

    Private Sub RefreshToolbarColorSwatches()
        UpdateToolbarColorSwatch(btnPrimaryColorToolbar, pnlPrimaryColor.BackColor)
        UpdateToolbarColorSwatch(btnSecondaryColorToolbar, pnlSecondaryColor.BackColor)
    End Sub

    ''' <summary>
    ''' The new swatch image is set first and the old one disposed after, so the button never shows
    ''' a disposed image.
    ''' </summary>
    Private Shared Sub UpdateToolbarColorSwatch(button As ToolStripButton, swatchColor As Color)
        If button Is Nothing Then Return

        Dim oldImage As Image = button.Image
        button.Image = CreateColorSwatchImage(swatchColor)
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub PnlPrimaryColor_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog() With {.Color = canvas.PrimaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                canvas.PrimaryColor = dialog.Color
                pnlPrimaryColor.BackColor = dialog.Color
                RefreshToolbarColorSwatches()
                ' The status shows the chosen color as #RRGGBB without alpha; for example (255,
                ' 128, 0) shows as #FF8000.
                lblStatus.Text = "Foreground / text color: #" & dialog.Color.R.ToString("X2") & dialog.Color.G.ToString("X2") & dialog.Color.B.ToString("X2")
            End If
        End Using
    End Sub

    Private Sub PnlSecondaryColor_Click(sender As Object, e As EventArgs)
        Using dialog As New ColorDialog() With {.Color = canvas.SecondaryColor, .FullOpen = True}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                canvas.SecondaryColor = dialog.Color
                pnlSecondaryColor.BackColor = dialog.Color
                RefreshToolbarColorSwatches()
                ' Same hex format as the foreground color.
                lblStatus.Text = "Background color: #" & dialog.Color.R.ToString("X2") & dialog.Color.G.ToString("X2") & dialog.Color.B.ToString("X2")
            End If
        End Using
    End Sub

#End Region

#Region "File Operations"

    Private Sub NavigatorZoom_ValueChanged(sender As Object, e As EventArgs)
        ' The guard skips values set while the navigator is being synced; otherwise the slider
        ' percent becomes a zoom factor, for example 150 gives 1.5.
        If _updatingNavigator Then Return
        canvas.Zoom = trkNavigatorZoom.Value / 100.0F
    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on. Cancel stops the caller, No discards the changes,
    ''' and Yes goes on only if the save succeeds, so cancelling the save dialog also stops the
    ''' caller.
    ''' </summary>
    Private Function ConfirmDiscardChanges() As Boolean
        If Not _dirty OrElse _document Is Nothing Then Return True
        Dim result = MessageBox.Show(Me, "Save changes to " & _document.Name & "?", "Unsaved Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
        If result = DialogResult.Cancel Then Return False
        If result = DialogResult.Yes Then Return SaveProject(False)
        Return True
    End Function

    Private Sub mnuNew_Click(sender As Object, e As EventArgs)
        If Not ConfirmDiscardChanges() Then Return
        ' The dialog opens with the default size from settings. Cancelling it keeps the current
        ' document, even if it was just saved.
        Using dialog As New NewDocumentDialog(_settings.DefaultWidth, _settings.DefaultHeight)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ReplaceDocument(ProjectDocument.CreateBlank("Untitled", dialog.DocumentWidth, dialog.DocumentHeight, dialog.BackgroundColor), False)
        End Using
    End Sub

    Private Sub mnuTemplateCenter_Click(sender As Object, e As EventArgs)
        If Not ConfirmDiscardChanges() Then Return
        Using dialog As New DocumentTemplateForm()
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim templateName As String = dialog.TemplateName
            Dim templateDocument As ProjectDocument = ProjectDocument.CreateBlank(templateName, dialog.DocumentWidth, dialog.DocumentHeight, dialog.BackgroundColor)
            ReplaceDocument(templateDocument, False)
            lblStatus.Text = "Created " & templateName & " template"
        End Using
    End Sub

    Private Sub mnuOpenProject_Click(sender As Object, e As EventArgs)
        If Not ConfirmDiscardChanges() Then Return
        Using dialog As New OpenFileDialog() With {.Filter = "Dravoto Designer Project (*.zdps)|*.zdps|All files (*.*)|*.*", .Title = "Open Project"}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Cursor = Cursors.WaitCursor
                ' The cursor goes back to default in Finally. The project joins the recent list
                ' only after it has loaded and replaced the document.
                Dim loaded = _files.Load(dialog.FileName)
                ReplaceDocument(loaded, False)
                RegisterRecentProject(dialog.FileName)
                lblStatus.Text = "Project opened"
            Catch ex As Exception
                AppLogger.LogException("Open project failed", ex)
                MessageBox.Show(Me, ex.Message, "Open Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub mnuOpenImage_Click(sender As Object, e As EventArgs)
        If Not ConfirmDiscardChanges() Then Return
        Using dialog As New OpenFileDialog() With {.Filter = ImageOpenFilter(), .Title = "Open Image"}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' The document takes the file name and the image size and gets one image layer.
                ' The source image is disposed when the block ends, after the document has been
                ' built and swapped in.
                Using sourceImage As Image = Image.FromFile(dialog.FileName)
                    Dim document As New ProjectDocument(IO.Path.GetFileNameWithoutExtension(dialog.FileName), sourceImage.Size)
                    document.AddImageLayer(sourceImage, "Image")
                    ReplaceDocument(document, False)
                End Using
            Catch ex As Exception
                AppLogger.LogException("Open image failed", ex)
                MessageBox.Show(Me, ex.Message, "Open Image", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the document's own path unless saveAs is set or no path exists; cancelling the dialog
    ''' returns False so callers treat it as not saved.
    ''' </summary>
    Private Function SaveProject(saveAs As Boolean) As Boolean
        If _document Is Nothing Then Return False
        Dim path As String = _document.FilePath
        If saveAs OrElse String.IsNullOrWhiteSpace(path) Then
            Using dialog As New SaveFileDialog() With {.Filter = "Dravoto Designer Project (*.zdps)|*.zdps", .DefaultExt = "zdps", .AddExtension = True, .FileName = SafeFileName(_document.Name) & ".zdps"}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return False
                path = dialog.FileName
            End Using
        End If
        ' Capture the pre-save document name so the previous recovery sidecar
        ' can be removed after _files.Save() succeeds.
        Dim originalDocumentName As String = _document.Name
        Try
            Cursor = Cursors.WaitCursor
            ' The file carries the new name. The recent list and dirty flag change only after Save
            ' returns, and a failed save puts the old name back.
            _document.Name = IO.Path.GetFileNameWithoutExtension(path)
            _files.Save(_document, path, True)
            RegisterRecentProject(path)
            ' Recovery sidecars are removed under both the old and the new name, because the
            ' rename above may have changed which name the sidecar was stored under.
            DeleteAutomaticRecovery(originalDocumentName)
            DeleteAutomaticRecovery(_document.Name)
            _dirty = False
            UpdateTitle()
            lblStatus.Text = "Saved"
            Return True
        Catch ex As Exception
            _document.Name = originalDocumentName
            AppLogger.LogException("Save project failed", ex)
            MessageBox.Show(Me, ex.Message, "Save Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returning False makes ConfirmDiscardChanges stop the pending new or open command.
            Return False
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

#End Region

End Class

' Lays out the form's first five root columns (tools panel, divider, center, divider, inspector)
' from window width, DPI scale, interface scale and the saved panel widths, then reflows the
' inspector's selected tab so its buttons wrap into measured columns. Widths are worked out in
' logical units and multiplied by WorkspaceDpiScale only when written to the column styles.
' Divider mouse handlers change the saved widths during a drag and relayout on every move;
' mouse-up and double-click go through PersistWorkspacePanelSettings, which saves and then
' relayouts. Inspector reflow is posted with BeginInvoke, collapsed to one pending call by
' _inspectorReflowQueued, and the busy flags stop reentrant layout passes.
Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Reentry is blocked by _workspaceMetricsBusy; InspectorPanel_SizeChanged also reads it, so
    ''' size events raised while the columns are rewritten do not queue their own reflow.
    ''' </summary>
    Private Sub ApplyFlagshipWorkspaceMetrics()
        If _workspaceMetricsBusy Then Return
        ' Column indices 0 to 4 are written below, so fewer than five styles means nothing is
        ' touched; distraction-free mode and a minimized window also leave the current widths
        ' alone.
        If rootLayout Is Nothing OrElse rootLayout.ColumnStyles.Count < 5 OrElse _distractionFree OrElse WindowState = FormWindowState.Minimized Then Return
        ' Below 520 by 260 device pixels the previous widths are kept rather than recomputed.
        If rootLayout.ClientSize.Width < 520 Then Return
        If rootLayout.ClientSize.Height < 260 Then Return

        _workspaceMetricsBusy = True
        rootLayout.SuspendLayout()
        Try
            ' Interface scale is clamped to 80–150 percent, so a setting of 200 gives 1.5; it only
            ' affects the tab font further down.
            Dim p = Math.Clamp(_settings.InterfaceScalePercent, 80, 150) / 100.0F
            Dim dpi = WorkspaceDpiScale()
            ' Example: 1920 device pixels at a DPI scale of 1.5 is 1280 logical, which is below
            ' 1420 but not below 980, so the medium widths are chosen.
            Dim clientLogicalWidth = Math.Max(1, rootLayout.ClientSize.Width) / dpi
            Dim compactLayout = clientLogicalWidth < 980
            Dim mediumLayout = clientLogicalWidth < 1420
            ' Hidden panels get a desired width of 0 so they take no share of the space;
            ' toolbarBaseWidth is the width held back for the center column.
            Dim desiredToolsWidth = If(_toolsPanelVisible, If(compactLayout, MinToolsPanelLogical, If(mediumLayout, 190, 220)), 0)
            Dim desiredInspectorWidth = If(_inspectorPanelVisible, If(compactLayout, 280, If(mediumLayout, 320, DefaultToolsPanelLogical)), 0)
            Dim toolbarBaseWidth = If(compactLayout, 220, If(mediumLayout, DefaultToolsPanelLogical, MaxToolsPanelLogical))
            Dim dividerWidth = (If(_toolsPanelVisible, WorkspaceDividerLogical, 0)) + (If(_inspectorPanelVisible, WorkspaceDividerLogical, 0))

            ' What remains for both side panels once the center reserve and the visible dividers
            ' are subtracted.
            Dim centerBaseWidth = Math.Max(0.0F, clientLogicalWidth - toolbarBaseWidth - dividerWidth)
            Dim desiredCollapsibleWidth = desiredToolsWidth + desiredInspectorWidth
            ' When the side panels' desired widths do not fit, they are shrunk toward hard
            ' minimums of 150 and 270. Example with both visible and 400 available: tools get
            ' Max(150, 136) = 150 and the inspector Max(270, 250) = 270, so the minimums can
            ' exceed the room.
            If desiredCollapsibleWidth > 0.0F AndAlso centerBaseWidth < desiredCollapsibleWidth Then
                Dim minTools = If(_toolsPanelVisible, 150, 0)
                Dim minInspector = If(_inspectorPanelVisible, 270, 0)
                ' The available width never drops below the sum of the minimums, so the split
                ' cannot hand a panel less than its minimum.
                Dim availableCollapsibleWidth = Math.Max(minTools + minInspector, centerBaseWidth)
                If _toolsPanelVisible AndAlso _inspectorPanelVisible Then
                    desiredToolsWidth = Math.Max(minTools, availableCollapsibleWidth * 0.34F)
                    desiredInspectorWidth = Math.Max(minInspector, availableCollapsibleWidth - desiredToolsWidth)
                ElseIf _toolsPanelVisible Then
                    desiredToolsWidth = Math.Max(minTools, availableCollapsibleWidth)
                ElseIf _inspectorPanelVisible Then
                    desiredInspectorWidth = Math.Max(minInspector, availableCollapsibleWidth)
                End If
                ' The center reserve is recomputed from what the shrunk panels leave, but not
                ' below MinToolsPanelLogical.
                toolbarBaseWidth = Math.Max(MinToolsPanelLogical, clientLogicalWidth - desiredToolsWidth - desiredInspectorWidth - dividerWidth)
            End If

            ' Upper limits are 34 percent of the client for tools and 58 percent for the
            ' inspector, raised to at least the desired width and capped by the panel maximum
            ' constants.
            Dim maxToolsFromClient = If(_toolsPanelVisible, Math.Min(MaxToolsPanelLogical, Math.Max(desiredToolsWidth, clientLogicalWidth * 0.34F)), 0)
            Dim maxInspectorFromClient = If(_inspectorPanelVisible, Math.Min(MaxInspectorPanelLogical, Math.Max(desiredInspectorWidth, clientLogicalWidth * 0.58F)), 0)
            ' The saved width from a drag or from settings is kept between the desired width and
            ' the limit above.
            Dim toolsWidth = If(_toolsPanelVisible, Math.Clamp(_savedToolsWidth, desiredToolsWidth, maxToolsFromClient), 0)
            Dim inspectorWidth = If(_inspectorPanelVisible, Math.Clamp(_savedInspectorWidth, desiredInspectorWidth, maxInspectorFromClient), 0)

            Dim minimumCenterWidth = Math.Max(0.0F, clientLogicalWidth - toolbarBaseWidth - dividerWidth)
            ' Positive overflow means the two panels together are wider than the space left after
            ' the center reserve and dividers.
            Dim siblingOverflow = toolsWidth + inspectorWidth - minimumCenterWidth
            If siblingOverflow > 0 Then
                ' During a drag the panel not being dragged gives way first: mode 1 (tools
                ' divider) shrinks the inspector, mode 2 shrinks tools. Example: overflow 60 with
                ' the inspector at 380 and desired 320 leaves a reducible 60, so the overflow is
                ' cleared entirely.
                Dim active = _panelResizeMode
                If active = 1 Then
                    Dim reducible = Math.Max(0.0F, inspectorWidth - desiredInspectorWidth)
                    Dim taken = Math.Min(siblingOverflow, reducible)
                    inspectorWidth -= taken
                    siblingOverflow -= taken
                ElseIf active = 2 Then
                    Dim reducible = Math.Max(0.0F, toolsWidth - desiredToolsWidth)
                    Dim taken = Math.Min(siblingOverflow, reducible)
                    toolsWidth -= taken
                    siblingOverflow -= taken
                End If

                ' Any rest is split: the inspector gives up to 55 percent of it, limited by its
                ' slack above the desired width, and tools give the remainder. Example: overflow
                ' 100 with ample slack takes 55 from the inspector and 45 from tools.
                If siblingOverflow > 0 Then
                    Dim reducible = Math.Max(0.0F, inspectorWidth - desiredInspectorWidth)
                    Dim taken = Math.Min(siblingOverflow * 0.55F, reducible)
                    inspectorWidth -= taken
                    siblingOverflow -= taken

                    reducible = Math.Max(0.0F, toolsWidth - desiredToolsWidth)
                    taken = Math.Min(siblingOverflow, reducible)
                    toolsWidth -= taken
                    siblingOverflow -= taken

                    ' Whatever still remains comes from the inspector, never below its desired
                    ' width, so the panels can stay wider than the room and the percent center
                    ' column then gets less.
                    If siblingOverflow > 0 Then inspectorWidth = Math.Max(desiredInspectorWidth, inspectorWidth - siblingOverflow)
                End If
            End If
            Dim deviceToolsWidth = toolsWidth * dpi
            Dim deviceInspectorWidth = inspectorWidth * dpi
            ' Dividers are at least 6 device pixels so they remain grabbable at low DPI.
            Dim dividerDeviceWidth = Math.Max(6, WorkspaceDividerLogical * dpi)

            ' Side columns and dividers are absolute while the center is percent, so the center
            ' column takes whatever width is left.
            rootLayout.ColumnStyles(0).SizeType = SizeType.Absolute
            rootLayout.ColumnStyles(1).SizeType = SizeType.Absolute
            rootLayout.ColumnStyles(2).SizeType = SizeType.Percent
            rootLayout.ColumnStyles(3).SizeType = SizeType.Absolute
            rootLayout.ColumnStyles(4).SizeType = SizeType.Absolute

            rootLayout.ColumnStyles(0).Width = deviceToolsWidth
            rootLayout.ColumnStyles(1).Width = If(_toolsPanelVisible, dividerDeviceWidth, 0)
            rootLayout.ColumnStyles(2).Width = 100
            rootLayout.ColumnStyles(3).Width = If(_inspectorPanelVisible, dividerDeviceWidth, 0)
            rootLayout.ColumnStyles(4).Width = deviceInspectorWidth

            toolsHost.Visible = _toolsPanelVisible
            inspectorHost.Visible = _inspectorPanelVisible
            toolsDivider.Visible = _toolsPanelVisible
            inspectorDivider.Visible = _inspectorPanelVisible

            ' Clearing minimum sizes lets the hosts shrink to the absolute column widths set
            ' above.
            inspectorHost.MinimumSize = Size.Empty
            toolsHost.MinimumSize = Size.Empty

            ' Below 1380 logical pixels the compact toolbar is used regardless of the setting;
            ' only buttons that have an image switch to image-only, so text-only buttons keep
            ' their label.
            Dim compactToolbar = _settings.CompactToolbar OrElse clientLogicalWidth < 1380
            toolMain.ImageScalingSize = If(compactToolbar, New Size(18, 18), New Size(22, 22))
            toolMain.Padding = If(compactToolbar, New Padding(3, 1, 3, 1), New Padding(5, 3, 5, 3))
            For Each toolButton In toolMain.Items.OfType(Of ToolStripButton)()
                If toolButton.Image IsNot Nothing Then toolButton.DisplayStyle = If(compactToolbar, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText)
            Next
            ' Font size follows the interface scale with an 8 point floor: 80 percent gives 6.8,
            ' raised to 8, and 150 percent gives 12.75.
            rightTabs.Font = New Font("Segoe UI", Math.Max(8.0F, 8.5F * p), FontStyle.Regular, GraphicsUnit.Point)

            ResizeToolButtons()
            FuturisticThemeService.ConfigureMotion(Me, _settings.ReducedMotion)
        Finally
            ' Done in Finally so layout resumes and the busy flag clears even when a step throws.
            rootLayout.ResumeLayout(True)
            _workspaceMetricsBusy = False
        End Try
        ' Queued after the flag is cleared and outside the try, so the reflow runs against the new
        ' column widths.
        QueueInspectorReflow()
    End Sub

    ''' <summary>
    ''' Repeated requests collapse into one posted call; the flag stays set until that call starts.
    ''' </summary>
    Private Sub QueueInspectorReflow()
        If rightTabs Is Nothing OrElse rightTabs.IsDisposed OrElse _inspectorReflowQueued Then Return
        _inspectorReflowQueued = True
        Try
            ' BeginInvoke defers the work to the message loop, after the current layout pass; it
            ' throws InvalidOperationException when the form has no window handle, and the flag is
            ' reset so later requests are not blocked.
            BeginInvoke(New Action(Sub()
                                       _inspectorReflowQueued = False
                                       PrepareInspectorViewport()
                                   End Sub))
        Catch ex As InvalidOperationException
            _inspectorReflowQueued = False
        End Try
    End Sub

    ''' <summary>
    ''' Every page gets auto-scroll with margins of at least 18 by 20, but only the selected page
    ''' has its buttons fitted; other pages are fitted when selected through
    ''' InspectorTab_SelectedIndexChanged.
    ''' </summary>
    Private Sub PrepareInspectorViewport()
        If rightTabs Is Nothing OrElse rightTabs.IsDisposed OrElse _inspectorReflowBusy OrElse WindowState = FormWindowState.Minimized Then Return
        _inspectorReflowBusy = True
        rightTabs.SuspendLayout()
        Try
            rightTabs.Multiline = True
            rightTabs.HotTrack = True
            rightTabs.SizeMode = TabSizeMode.Fixed
            rightTabs.RefreshAdaptiveMetrics()
            For Each page As TabPage In rightTabs.TabPages
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(Math.Max(18, page.AutoScrollMargin.Width), Math.Max(20, page.AutoScrollMargin.Height))
            Next
            If rightTabs.SelectedTab IsNot Nothing Then
                FitInspectorActionSurfaces(rightTabs.SelectedTab)
                rightTabs.SelectedTab.PerformLayout()
            End If
        Finally
            rightTabs.ResumeLayout(True)
            _inspectorReflowBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Walks every descendant of parent: horizontal flow panels get wrapping and equal-width button
    ''' columns, and table panels become button grids.
    ''' </summary>
    Private Sub FitInspectorActionSurfaces(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then Return

        For Each child As Control In parent.Controls
            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing AndAlso (flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft) Then
                flow.WrapContents = True
                ' Top- or bottom-docked and auto-sized flows grow in height with their wrapped
                ' rows instead of scrolling.
                If flow.Dock = DockStyle.Top OrElse flow.Dock = DockStyle.Bottom OrElse flow.AutoSize Then
                    flow.AutoScroll = False
                    flow.AutoSize = True
                    flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                End If

                ' Width inside the parent. Example: a parent client width of 400 with padding 8+8
                ' and a flow margin of 4+4 gives 376.
                Dim measuredFlowWidth = Math.Max(1, flow.Parent.ClientSize.Width - flow.Parent.Padding.Horizontal - flow.Margin.Horizontal)
                ' A width of 8 or less is treated as not yet laid out, and the flow is left
                ' unsized.
                If measuredFlowWidth > 8 Then
                    flow.MaximumSize = New Size(measuredFlowWidth, 0)
                    ' Left-, right- or fill-docked flows keep the width their docking gives them.
                    If flow.Dock = DockStyle.None OrElse flow.Dock = DockStyle.Top OrElse flow.Dock = DockStyle.Bottom Then flow.Width = measuredFlowWidth

                    Dim buttons As New List(Of Button)()
                    For Each buttonControl In flow.Controls
                        Dim actionButton = TryCast(buttonControl, Button)
                        If actionButton IsNot Nothing AndAlso actionButton.Visible Then buttons.Add(actionButton)
                    Next

                    If buttons.Count > 0 Then
                        Dim maximumColumns = Math.Min(3, buttons.Count)
                        Dim measuredColumns = DetermineMeasuredButtonColumns(buttons, measuredFlowWidth, maximumColumns)
                        ' Integer division, so 376 across 2 columns gives 188; a button with
                        ' margin 3+3 then becomes 182 wide. Equal widths make the flow wrap into
                        ' even columns, and hidden buttons are left untouched.
                        Dim columnWidth = Math.Max(1, measuredFlowWidth \ measuredColumns)
                        For Each actionButton In buttons
                            Dim buttonWidth = Math.Max(1, columnWidth - actionButton.Margin.Horizontal)
                            actionButton.AutoSize = False
                            actionButton.Width = buttonWidth
                            actionButton.MaximumSize = New Size(buttonWidth, 0)
                            ' Keeps any larger existing minimum height and otherwise enforces 36.
                            actionButton.MinimumSize = New Size(0, Math.Max(36, actionButton.MinimumSize.Height))
                            actionButton.AutoEllipsis = True
                        Next
                    End If
                End If
            End If

            ' Tables are rearranged only when every child is a button (see FitPureButtonTable),
            ' but button children of any table are still set to fill their cells.
            Dim table = TryCast(child, TableLayoutPanel)
            If table IsNot Nothing AndAlso table.ColumnCount > 0 Then
                FitPureButtonTable(table)
                For Each buttonControl In table.Controls
                    Dim actionButton = TryCast(buttonControl, Button)
                    If actionButton Is Nothing Then Continue For
                    actionButton.Dock = DockStyle.Fill
                    actionButton.AutoSize = False
                    actionButton.AutoEllipsis = True
                    actionButton.MinimumSize = New Size(0, Math.Max(36, actionButton.MinimumSize.Height))
                Next
            End If

            ' Recursion runs after the child is resized, so nested surfaces measure against
            ' parents that were just sized.
            If child.HasChildren Then FitInspectorActionSurfaces(child)
        Next
    End Sub

    ''' <summary>
    ''' The widest visible button's natural width decides how many columns fit; that width is text
    ''' plus icon plus inner padding plus margin, with a floor of 104 or 112 times the DPI scale.
    ''' Example: 376 available with a widest unit of 150 gives 2 columns, then capped by
    ''' maximumColumns and the visible count.
    ''' </summary>
    Private Function DetermineMeasuredButtonColumns(ByVal buttons As IEnumerable(Of Button), ByVal availableDeviceWidth As Integer, ByVal maximumColumns As Integer) As Integer
        If buttons Is Nothing OrElse availableDeviceWidth <= 1 Then Return 1

        Dim dpi = WorkspaceDpiScale()
        Dim longestUnit = Math.Max(104, CInt(112.0F * dpi))
        Dim visibleCount = 0
        For Each actionButton As Button In buttons
            If actionButton Is Nothing OrElse Not actionButton.Visible Then Continue For
            visibleCount += 1
            Dim textWidth = TextRenderer.MeasureText(If(actionButton.Text, String.Empty), actionButton.Font).Width
            Dim iconWidth = If(actionButton.Image Is Nothing, 0, actionButton.Image.Width + Math.Max(6, CInt(8.0F * dpi)))
            Dim innerPadding = actionButton.Padding.Horizontal + Math.Max(24, CInt(28.0F * dpi))
            Dim unitWidth = textWidth + iconWidth + innerPadding + actionButton.Margin.Horizontal
            longestUnit = Math.Max(longestUnit, unitWidth)
        Next

        ' Returning 1 when no button is visible keeps the callers' divisions by the column count
        ' from hitting zero.
        If visibleCount <= 0 Then Return 1
        Dim columnsBySpace = Math.Max(1, availableDeviceWidth \ Math.Max(1, longestUnit))
        Return Math.Max(1, Math.Min(Math.Min(maximumColumns, visibleCount), columnsBySpace))
    End Function

    Private Sub FitPureButtonTable(ByVal table As TableLayoutPanel)
        ' Only tables of at least two controls that are all buttons are rearranged; the first
        ' non-button child returns without any change.
        If table Is Nothing OrElse table.IsDisposed OrElse table.Controls.Count < 2 Then Return

        Dim actions As New List(Of Button)()
        For Each child As Control In table.Controls
            Dim actionButton = TryCast(child, Button)
            If actionButton Is Nothing Then Return
            actions.Add(actionButton)
        Next
        If actions.Count < 2 Then Return

        Dim availableDeviceWidth = Math.Max(1, table.ClientSize.Width - table.Padding.Horizontal)
        ' A table that has not been sized yet is measured from its parent's width instead.
        If availableDeviceWidth <= 1 AndAlso table.Parent IsNot Nothing Then
            availableDeviceWidth = Math.Max(1, table.Parent.ClientSize.Width - table.Parent.Padding.Horizontal - table.Margin.Horizontal)
        End If

        Dim tableRole = Convert.ToString(table.Tag, Globalization.CultureInfo.InvariantCulture)
        ' Tables tagged InspectorStack or InspectorTwoColumn allow at most 2 columns, all others
        ' up to 3.
        Dim maximumColumns = If(String.Equals(tableRole, "InspectorStack", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(tableRole, "InspectorTwoColumn", StringComparison.OrdinalIgnoreCase), Math.Min(2, actions.Count), Math.Min(3, actions.Count))
        Dim columns = DetermineMeasuredButtonColumns(actions, availableDeviceWidth, maximumColumns)
        ' Ceiling division: 5 buttons in 2 columns need 3 rows.
        Dim rows = CInt(Math.Ceiling(actions.Count / CDbl(columns)))
        Dim dpi = WorkspaceDpiScale()
        ' Row height is the largest of 50 times the DPI scale and each button's need, either its
        ' minimum height plus vertical margin plus 4 or its font height plus 26.
        Dim rowHeight = Math.Max(50 * dpi, CSng(Math.Ceiling(actions.Max(Function(candidate) Math.Max(candidate.MinimumSize.Height + candidate.Margin.Vertical + 4, candidate.Font.Height + 26)))))

        table.SuspendLayout()
        Dim oldGrowStyle = table.GrowStyle
        Try
            ' Counts are only raised before the buttons are moved and are set to the exact values
            ' afterwards; the original GrowStyle comes back in Finally.
            table.GrowStyle = TableLayoutPanelGrowStyle.AddRows
            table.ColumnCount = Math.Max(table.ColumnCount, columns)
            table.RowCount = Math.Max(table.RowCount, rows)
            For index = 0 To actions.Count - 1
                ' Row-major placement: with 2 columns, index 4 lands in column 0, row 2.
                Dim column = index Mod columns
                Dim row = index \ columns
                table.SetCellPosition(actions(index), New TableLayoutPanelCellPosition(column, row))
                actions(index).Dock = DockStyle.Fill
                actions(index).AutoSize = False
                actions(index).AutoEllipsis = True
                actions(index).MinimumSize = New Size(0, Math.Max(CInt(44.0F * dpi), actions(index).MinimumSize.Height))
            Next

            table.ColumnCount = columns
            table.RowCount = rows
            table.ColumnStyles.Clear()
            table.RowStyles.Clear()
            For column = 0 To columns - 1
                ' Equal percent columns, 33.33 each for three.
                table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F / columns))
            Next
            For row = 0 To rows - 1
                table.RowStyles.Add(New RowStyle(SizeType.Absolute, rowHeight))
            Next
        Finally
            table.GrowStyle = oldGrowStyle
            table.ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Only the selected page is fitted by PrepareInspectorViewport, so a newly selected page needs
    ''' its own reflow.
    ''' </summary>
    Private Sub InspectorTab_SelectedIndexChanged(sender As Object, e As EventArgs)
        If WindowState = FormWindowState.Minimized Then Return
        QueueInspectorReflow()
    End Sub

    Private Sub PanelDivider_MouseEnter(sender As Object, e As EventArgs)
        Dim divider = TryCast(sender, Panel)
        If divider IsNot Nothing Then divider.BackColor = Color.FromArgb(86, 112, 158)
    End Sub

    Private Sub PanelDivider_MouseLeave(sender As Object, e As EventArgs)
        Dim divider = TryCast(sender, Panel)
        If divider IsNot Nothing Then divider.BackColor = Color.FromArgb(55, 71, 98)
    End Sub

    ''' <summary>
    ''' Restores the default width for that divider's panel and shows the panel again; any other
    ''' sender is ignored.
    ''' </summary>
    Private Sub PanelDivider_DoubleClick(sender As Object, e As EventArgs)
        If _distractionFree OrElse rootLayout Is Nothing Then Return
        If ReferenceEquals(sender, toolsDivider) Then
            _savedToolsWidth = DefaultToolsPanelLogical
            _toolsPanelVisible = True
        ElseIf ReferenceEquals(sender, inspectorDivider) Then
            _savedInspectorWidth = DefaultInspectorPanelLogical
            _inspectorPanelVisible = True
        Else
            Return
        End If
        PersistWorkspacePanelSettings("Panel width reset to flagship default")
    End Sub

    ''' <summary>
    ''' Saved widths are rounded to integers and clamped to the panel limits before being stored; a
    ''' save failure is logged rather than thrown, the layout is still reapplied, and the status
    ''' text changes only for a non-blank message.
    ''' </summary>
    Private Sub PersistWorkspacePanelSettings(Optional statusMessage As String = Nothing)
        _settings.ToolRailWidth = Math.Clamp(CInt(_savedToolsWidth), MinToolsPanelLogical, MaxToolsPanelLogical)
        _settings.InspectorWidth = Math.Clamp(CInt(_savedInspectorWidth), MinInspectorPanelLogical, MaxInspectorPanelLogical)
        CaptureWorkspacePanelSnapshot()
        Try
            _settingsService.Save(_settings)
        Catch ex As Exception
            AppLogger.LogException("Workspace panel persistence warning", ex)
        End Try
        ApplyFlagshipWorkspaceMetrics()
        If Not String.IsNullOrWhiteSpace(statusMessage) AndAlso lblStatus IsNot Nothing Then lblStatus.Text = statusMessage
    End Sub

    Private Sub PanelDivider_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse _distractionFree Then Return
        ' Any sender other than toolsDivider counts as the inspector divider (mode 2); mode 0
        ' means no drag. The starting widths are converted from the device-pixel column widths.
        _panelResizeMode = If(ReferenceEquals(sender, toolsDivider), 1, 2)
        _panelResizeStartX = PointToClient(Cursor.Position).X
        _panelResizeStartTools = DeviceToLogicalWidth(rootLayout.ColumnStyles(0).Width)
        _panelResizeStartInspector = DeviceToLogicalWidth(rootLayout.ColumnStyles(4).Width)
        ' Mouse capture keeps move events arriving while the pointer leaves the thin divider.
        DirectCast(sender, Control).Capture = True
    End Sub

    Private Sub PanelDivider_MouseMove(sender As Object, e As MouseEventArgs)
        ' Moves count only while a drag is active and the left button is still held.
        If _panelResizeMode = 0 OrElse (Control.MouseButtons And MouseButtons.Left) <> MouseButtons.Left OrElse rootLayout Is Nothing Then Return
        If rootLayout.ClientSize.Width <= 0 Then Return
        ' The delta is in logical units; moving right widens tools and, with the inspector on the
        ' right, narrows the inspector by the same amount.
        Dim deltaLogical = (PointToClient(Cursor.Position).X - _panelResizeStartX) / WorkspaceDpiScale()
        Dim clientLogicalWidth = Math.Max(1.0F, DeviceToLogicalWidth(rootLayout.ClientSize.Width))
        Dim desiredCenterWidth = If(clientLogicalWidth < 980, 220, If(clientLogicalWidth < 1420, DefaultToolsPanelLogical, DefaultInspectorPanelLogical))
        Dim dividerWidth = (If(_toolsPanelVisible, WorkspaceDividerLogical, 0)) + (If(_inspectorPanelVisible, WorkspaceDividerLogical, 0))
        If _panelResizeMode = 1 Then
            Dim currentInspector = If(_inspectorPanelVisible, DeviceToLogicalWidth(rootLayout.ColumnStyles(4).Width), 0)
            ' The tools maximum leaves room for the current inspector, the center reserve and the
            ' dividers, with MinToolsPanelLogical as its floor.
            Dim maxTools = Math.Max(MinToolsPanelLogical, clientLogicalWidth - currentInspector - desiredCenterWidth - dividerWidth)
            _savedToolsWidth = Math.Clamp(_panelResizeStartTools + deltaLogical, MinToolsPanelLogical, Math.Min(MaxToolsPanelLogical, maxTools))
        Else
            Dim currentTools = If(_toolsPanelVisible, DeviceToLogicalWidth(rootLayout.ColumnStyles(0).Width), 0)
            Dim maxInspector = Math.Max(MinInspectorPanelLogical, clientLogicalWidth - currentTools - desiredCenterWidth - dividerWidth)
            _savedInspectorWidth = Math.Clamp(_panelResizeStartInspector - deltaLogical, MinInspectorPanelLogical, Math.Min(MaxInspectorPanelLogical, maxInspector))
        End If
        ' Relayout on every move; ApplyFlagshipWorkspaceMetrics reads _panelResizeMode to decide
        ' which panel gives way on overflow.
        ApplyFlagshipWorkspaceMetrics()
    End Sub

    Private Sub PanelDivider_MouseUp(sender As Object, e As MouseEventArgs)
        ' Clearing the mode before persisting makes the final layout use the normal overflow split
        ' instead of the drag preference.
        If _panelResizeMode = 0 Then Return
        CType(sender, Control).Capture = False
        _panelResizeMode = 0
        PersistWorkspacePanelSettings("Panel widths updated and saved")
    End Sub

    Private Sub ToolsPanel_SizeChanged(sender As Object, e As EventArgs)
        ResizeToolButtons()
    End Sub

    Private Sub InspectorPanel_SizeChanged(sender As Object, e As EventArgs)
        ' Skipped while metrics are being applied, since ApplyFlagshipWorkspaceMetrics queues a
        ' reflow itself when it finishes.
        If WindowState = FormWindowState.Minimized OrElse _workspaceMetricsBusy Then Return
        QueueInspectorReflow()
    End Sub

End Class

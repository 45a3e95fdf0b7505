' Builds the form's right-hand sidebar: one docked tab control holding eight pages for layers,
' navigation, history, effects, properties, studio actions, creative tools and brush/guide
' settings. BuildRightSidebar creates each page in turn and lays out its contents with table and
' flow layout panels. It configures controls that are members of the form rather than locals, so
' they stay reachable outside this method. It also creates local buttons whose Click events go to
' existing menu handlers, so a sidebar button and its menu entry run the same code. The pages are
' attached to rightTabs only at the very end, and that final add order fixes the tab sequence.
Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Each page is built and filled completely before any page is added to rightTabs. Member
    ''' controls are configured in place. Buttons created as locals are reachable afterwards only
    ''' through their parent panels and the handlers attached to them.
    ''' </summary>
    Private Sub BuildRightSidebar()
        rightTabs.Dock = DockStyle.Fill
        rightTabs.Appearance = TabAppearance.Normal
        ' For a TabControl, Padding is a Point rather than a Padding: 7 pixels of horizontal and 4
        ' pixels of vertical space around each tab caption.
        rightTabs.Padding = New Point(7, 4)
        ' With Multiline and Fixed sizing, the headers wrap into several rows of equal width
        ' instead of one scrolling row, so all eight tab captions stay visible in a narrow
        ' sidebar.
        rightTabs.Multiline = True
        rightTabs.SizeMode = TabSizeMode.Fixed
        rightTabs.HotTrack = True
        rightTabs.Margin = New Padding(0)
        ' Size.Empty removes any minimum size, so the fill-docked tab control can shrink with its
        ' container.
        rightTabs.MinimumSize = Size.Empty

        ' Every page shares the same background and white text, and child panels copy this
        ' background. The "Studio" and "Creative" captions belong to elementsTab and
        ' adjustmentsTab, so search by variable name, not caption, when editing a page.
        Dim layerTab As New TabPage("Layers") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(8), .AutoScroll = True}
        Dim navigatorTab As New TabPage("Navigator") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(10), .AutoScroll = True}
        Dim historyTab As New TabPage("History") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(8), .AutoScroll = True}
        ' Effects is the only page with AutoScroll off, because its content panel is sized to fit
        ' the page exactly rather than scroll.
        Dim effectsTab As New TabPage("Effects") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(8), .AutoScroll = False}
        Dim propertiesTab As New TabPage("Properties") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(10), .AutoScroll = True}
        Dim elementsTab As New TabPage("Studio") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(10), .AutoScroll = True}
        Dim adjustmentsTab As New TabPage("Creative") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(10), .AutoScroll = True}
        Dim apexTab As New TabPage("Apex") With {.BackColor = Color.FromArgb(35, 37, 43), .ForeColor = Color.White, .Padding = New Padding(10), .AutoScroll = True}

        ' The six rows are search, list, buttons, opacity, blend mode and info. Row 1 is the only
        ' Percent row, so after the AutoSize rows take their preferred heights, the layers list
        ' receives all remaining height.
        Dim layerPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .RowCount = 6, .ColumnCount = 1, .BackColor = layerTab.BackColor}
        layerPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layerPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        layerPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layerPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layerPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layerPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        ' Dock Top inside a table cell stretches the search box across the cell width. The 8-pixel
        ' bottom margin separates it from the list below.
        txtLayerSearch.Dock = DockStyle.Top
        txtLayerSearch.Margin = New Padding(0, 0, 0, 8)
        layerPanel.Controls.Add(txtLayerSearch, 0, 0)

        layersList.Dock = DockStyle.Fill
        ' CheckOnClick makes a single click toggle an item's check box, instead of the first click
        ' only selecting the item.
        layersList.CheckOnClick = True
        ' With IntegralHeight off, the list fills its cell to the exact bottom edge. Otherwise it
        ' would round down to a whole number of items and leave a gap.
        layersList.IntegralHeight = False
        layersList.BackColor = Color.FromArgb(26, 28, 33)
        layersList.ForeColor = Color.White
        layersList.BorderStyle = BorderStyle.FixedSingle
        layerPanel.Controls.Add(layersList, 0, 1)

        ' GrowAndShrink plus wrapping lets this row's height follow the sidebar width. Each button
        ' takes 156 by 52 pixels with margins. When only two fit per line, the eight buttons need
        ' four lines: 208 pixels plus 12 of padding, 220 pixels in total.
        Dim layerButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .FlowDirection = FlowDirection.LeftToRight, .WrapContents = True, .Padding = New Padding(0, 6, 0, 6), .Margin = New Padding(0)}
        ConfigureSmallButton(btnAddLayer, "Add Layer")
        ConfigureSmallButton(btnDeleteLayer, "Delete")
        ConfigureSmallButton(btnDuplicateLayer, "Duplicate")
        ConfigureSmallButton(btnRenameLayer, "Rename")
        ConfigureSmallButton(btnLayerUp, "Move Up")
        ConfigureSmallButton(btnLayerDown, "Move Down")
        ConfigureSmallButton(btnLockLayer, "Lock / Unlock")
        ConfigureSmallButton(btnLayerDetails, "Details")
        ' This loop runs after ConfigureSmallButton, so the dock, size and margin values set here
        ' override anything that call set for the same properties. A fixed 148 by 46 size with
        ' AutoSize off makes all eight buttons equal, so wrapped lines form aligned columns.
        ' AutoEllipsis trims captions that do not fit.
        For Each toolButton As FuturisticButton In New FuturisticButton() {btnAddLayer, btnDeleteLayer, btnDuplicateLayer, btnRenameLayer, btnLayerUp, btnLayerDown, btnLayerDetails, btnLockLayer}
            toolButton.Dock = DockStyle.None
            toolButton.AutoSize = False
            toolButton.Size = New Size(148, 46)
            toolButton.MinimumSize = New Size(0, 44)
            toolButton.Margin = New Padding(4, 3, 4, 3)
            toolButton.AutoEllipsis = True
        Next
        ' The on-screen order comes from this array, not from the configuration order above, so
        ' Details appears before Lock / Unlock.
        layerButtons.Controls.AddRange(New Control() {btnAddLayer, btnDeleteLayer, btnDuplicateLayer, btnRenameLayer, btnLayerUp, btnLayerDown, btnLayerDetails, btnLockLayer})
        layerPanel.Controls.Add(layerButtons, 0, 2)

        ' The label takes 55 percent of the row's width and the spinner takes 45 percent.
        Dim opacityPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .ColumnCount = 2, .Padding = New Padding(0, 2, 0, 2)}
        opacityPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55))
        opacityPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45))
        opacityPanel.Controls.Add(New Label With {.Text = "Opacity %", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 0)
        ' Minimum and Maximum are set before Value. NumericUpDown throws when Value is assigned
        ' outside the current range, so 100 must already lie within 0..100 when it is set.
        nudOpacity.Minimum = 0
        nudOpacity.Maximum = 100
        nudOpacity.Value = 100
        nudOpacity.Dock = DockStyle.Fill
        opacityPanel.Controls.Add(nudOpacity, 1, 0)
        layerPanel.Controls.Add(opacityPanel, 0, 3)

        Dim blendPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .ColumnCount = 2, .Padding = New Padding(0, 2, 0, 2)}
        blendPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40))
        blendPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 60))
        blendPanel.Controls.Add(New Label With {.Text = "Blend mode", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 0)
        cboBlendMode.Dock = DockStyle.Fill
        cboBlendMode.DropDownStyle = ComboBoxStyle.DropDownList
        ' Enum.GetNames returns the member names as strings, ordered by their underlying values.
        ' DropDownList blocks typed text, so the combo's text can only be one of these names. No
        ' item is selected here, so SelectedIndex is still -1 when this method ends.
        For Each blendName As String In System.Enum.GetNames(GetType(LayerBlendMode))
            cboBlendMode.Items.Add(blendName)
        Next
        blendPanel.Controls.Add(cboBlendMode, 1, 0)
        layerPanel.Controls.Add(blendPanel, 0, 4)

        lblLayerInfo.AutoSize = True
        ' A width of 720 with height 0 makes the auto-sized label wrap at 720 pixels and grow
        ' downward with no height limit.
        lblLayerInfo.MaximumSize = New Size(720, 0)
        lblLayerInfo.ForeColor = Color.FromArgb(190, 196, 208)
        lblLayerInfo.Margin = New Padding(2, 6, 2, 6)
        layerPanel.Controls.Add(lblLayerInfo, 0, 5)
        layerTab.Controls.Add(layerPanel)

        ' A top-docked, auto-sized panel takes only the height of its five rows, which are filled
        ' by explicit cell coordinates 0 to 4. The page's AutoScroll takes over if the content
        ' grows taller than the page.
        Dim navigatorPanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .RowCount = 5}
        navigatorPanel.Controls.Add(New Label With {.Text = "Navigator Zoom", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 11, FontStyle.Bold), .Margin = New Padding(0, 0, 0, 10)}, 0, 0)
        ' The starting caption matches the track bar's starting value of 100 set below.
        lblNavigatorZoom.Text = "100%"
        lblNavigatorZoom.AutoSize = True
        navigatorPanel.Controls.Add(lblNavigatorZoom, 0, 1)
        ' The order matters because TrackBar throws when Value falls outside Minimum..Maximum. The
        ' default range is 0..10. Raising Minimum to 5 and then Maximum to 1600 lets Value = 100
        ' succeed. Assigning Value before Maximum would fail, because 100 exceeds 10.
        trkNavigatorZoom.Minimum = 5
        trkNavigatorZoom.Maximum = 1600
        trkNavigatorZoom.Value = 100
        ' A tick every 100 units across the range 5 to 1600 draws about sixteen tick marks.
        trkNavigatorZoom.TickFrequency = 100
        trkNavigatorZoom.Dock = DockStyle.Top
        navigatorPanel.Controls.Add(trkNavigatorZoom, 0, 2)
        Dim navigatorButtons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        Dim btnFitView As New FuturisticButton With {.Text = "Fit", .AutoSize = True}
        Dim btnActualView As New FuturisticButton With {.Text = "100%", .AutoSize = True}
        Dim btnCenterView As New FuturisticButton With {.Text = "Center", .AutoSize = True}
        ' These buttons reuse the menu handlers. Each handler is called with the button, not a
        ' menu item, as its sender.
        AddHandler btnFitView.Click, AddressOf mnuFit_Click
        AddHandler btnActualView.Click, AddressOf mnuActual_Click
        AddHandler btnCenterView.Click, AddressOf mnuCenterView_Click
        navigatorButtons.Controls.AddRange(New Control() {btnFitView, btnActualView, btnCenterView})
        navigatorPanel.Controls.Add(navigatorButtons, 0, 3)
        navigatorPanel.Controls.Add(New Label With {.Text = "Mouse wheel zooms around the pointer. Grid snapping can be enabled from View or Preferences.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(190, 196, 208), .Margin = New Padding(0, 12, 0, 0)}, 0, 4)
        navigatorTab.Controls.Add(navigatorPanel)

        ' Two Percent rows, 48 and 52, share the height left after the four AutoSize rows. For
        ' example, with 400 pixels remaining, the undo list gets 192 pixels and the snapshot list
        ' gets 208.
        Dim historyPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 6}
        historyPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        historyPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 48))
        historyPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        historyPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 52))
        historyPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        historyPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        historyPanel.Controls.Add(New Label With {.Text = "Undo History", .AutoSize = True, .Font = New Font("Segoe UI Semibold", WorkspaceDividerLogical, FontStyle.Bold), .Margin = New Padding(0, 0, 0, 5)}, 0, 0)
        lstHistory.Dock = DockStyle.Fill
        lstHistory.BackColor = Color.FromArgb(26, 28, 33)
        lstHistory.ForeColor = Color.White
        historyPanel.Controls.Add(lstHistory, 0, 1)
        historyPanel.Controls.Add(New Label With {.Text = "Named Snapshots", .AutoSize = True, .Font = New Font("Segoe UI Semibold", WorkspaceDividerLogical, FontStyle.Bold), .Margin = New Padding(0, 8, 0, 5)}, 0, 2)
        lstSnapshots.Dock = DockStyle.Fill
        lstSnapshots.BackColor = Color.FromArgb(26, 28, 33)
        lstSnapshots.ForeColor = Color.White
        historyPanel.Controls.Add(lstSnapshots, 0, 3)
        ' Dock Top with AutoSize off keeps the explicit 48-pixel height while the button stretches
        ' to the cell width. The AutoSize row then measures 48 pixels plus the 8 and 4 pixel
        ' margins.
        btnCreateSnapshot.Text = "Create Snapshot"
        btnCreateSnapshot.Dock = DockStyle.Top
        btnCreateSnapshot.AutoSize = False
        btnCreateSnapshot.Height = 48
        btnCreateSnapshot.MinimumSize = New Size(0, 46)
        btnCreateSnapshot.Margin = New Padding(0, 8, 0, 4)
        btnCreateSnapshot.AutoEllipsis = True
        historyPanel.Controls.Add(btnCreateSnapshot, 0, 4)
        ' Configured the same way as the Create Snapshot button, with a smaller top margin so the
        ' two buttons sit close together.
        btnRestoreSnapshot.Text = "Restore Selected Snapshot"
        btnRestoreSnapshot.Dock = DockStyle.Top
        btnRestoreSnapshot.AutoSize = False
        btnRestoreSnapshot.Height = 48
        btnRestoreSnapshot.MinimumSize = New Size(0, 46)
        btnRestoreSnapshot.Margin = New Padding(0, 4, 0, 0)
        btnRestoreSnapshot.AutoEllipsis = True
        historyPanel.Controls.Add(btnRestoreSnapshot, 0, 5)
        historyTab.Controls.Add(historyPanel)

        ' The panel is fill-docked and neither auto-sizes nor scrolls, so it always matches the
        ' page. The fixed rows keep their heights, and the single Percent row, the effects list,
        ' gains or loses whatever height the page changes by.
        Dim effectsPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = False, .AutoScroll = False, .ColumnCount = 1, .RowCount = 6, .Padding = New Padding(2), .Margin = New Padding(0)}
        effectsPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        ' Rows from top to bottom: title at 72 pixels, category and search auto-sized, list at 100
        ' percent, apply button at 62 pixels, note at 92 pixels. For example, with 500 inner
        ' pixels and 60 used by the two auto-sized rows, the list gets 500 − 226 − 60 = 214
        ' pixels.
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 72))
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 62))
        effectsPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 92))
        ' The title fills its 72-pixel row minus an 8-pixel bottom margin, leaving 64 pixels.
        ' AutoEllipsis trims it on a narrow sidebar instead of wrapping it.
        effectsPanel.Controls.Add(New Label With {.Text = "EFFECTS • GOLD INTELLIGENCE COMMERCIAL LAB", .AutoSize = False, .AutoEllipsis = True, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font("Segoe UI Semibold", 12, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 0, 0, 8)}, 0, 0)
        cboEffectCategory.Dock = DockStyle.Fill
        cboEffectCategory.DropDownStyle = ComboBoxStyle.DropDownList
        cboEffectCategory.Items.AddRange(New Object() {"Universe FX", "Legendary FX", "Creative Filters", "Classic Filters"})
        ' The index is set only after AddRange, because assigning index 0 to an empty combo would
        ' throw. The first category therefore starts selected.
        cboEffectCategory.SelectedIndex = 0
        cboEffectCategory.Margin = New Padding(0, 0, 0, 6)
        effectsPanel.Controls.Add(cboEffectCategory, 0, 1)
        txtEffectSearch.Dock = DockStyle.Fill
        txtEffectSearch.Margin = New Padding(0, 4, 0, 8)
        effectsPanel.Controls.Add(txtEffectSearch, 0, 2)
        lstEffects.Dock = DockStyle.Fill
        ' IntegralHeight is off so the list reaches the bottom of its Percent row exactly, without
        ' rounding to whole items.
        lstEffects.IntegralHeight = False
        lstEffects.BackColor = Color.FromArgb(26, 28, 33)
        lstEffects.ForeColor = Color.White
        lstEffects.BorderStyle = BorderStyle.FixedSingle
        lstEffects.Margin = New Padding(0)
        effectsPanel.Controls.Add(lstEffects, 0, 3)
        btnApplyEffect.Text = "Apply Selected Effect"
        ' Filling the 62-pixel row with margins of 10 and 4 leaves 48 pixels for the button, which
        ' stays above its 46-pixel minimum. Size.Empty as MaximumSize means no upper limit.
        btnApplyEffect.Dock = DockStyle.Fill
        btnApplyEffect.AutoSize = False
        btnApplyEffect.MinimumSize = New Size(0, 46)
        btnApplyEffect.MaximumSize = Size.Empty
        btnApplyEffect.Margin = New Padding(0, 10, 0, 4)
        btnApplyEffect.Padding = New Padding(8, 6, 8, 6)
        btnApplyEffect.AutoEllipsis = True
        btnApplyEffect.TextAlign = ContentAlignment.MiddleCenter
        effectsPanel.Controls.Add(btnApplyEffect, 0, 4)
        ' The note gets 84 pixels of its 92-pixel row after the 8-pixel top margin. Because
        ' AutoSize is off, text that does not fit is cut with an ellipsis instead of growing the
        ' row.
        effectsPanel.Controls.Add(New Label With {.Text = "Universe, Legendary, Creative, and Classic effects use full undo history. Creative Generator and Frame Studio create separate layers for safer experimentation.", .AutoSize = False, .AutoEllipsis = True, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.TopLeft, .ForeColor = Color.FromArgb(190, 196, 208), .Margin = New Padding(0, 8, 0, 0)}, 0, 5)
        effectsTab.Controls.Add(effectsPanel)

        ' No RowCount is given and these Add calls pass no cell coordinates. Each control
        ' therefore goes into the next free cell of the single column, and the controls stack
        ' vertically in the order they are added.
        Dim propertiesPanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1}
        propertiesPanel.Controls.Add(New Label With {.Text = "V929000000 Ultra High Resolution Gold Intelligence Commercial Workspace", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 12, FontStyle.Bold), .Margin = New Padding(0, 0, 0, 10)})
        ' The feature list is one string joined with Environment.NewLine. MaximumSize wraps any
        ' single line longer than 720 pixels.
        propertiesPanel.Controls.Add(New Label With {.Text = "• Full File/Edit/Image/Layer/Select/Filter menus" & Environment.NewLine & "• Dedicated Universe FX + Legendary FX menus" & Environment.NewLine & "• Searchable Effects inspector + Creative Filters" & Environment.NewLine & "• Creative Generator, Gradient Map and Frame Studios" & Environment.NewLine & "• Fifteen persistent blend modes" & Environment.NewLine & "• Copy merged / paste as layer workflows" & Environment.NewLine & "• Recent Projects + Recovery Center" & Environment.NewLine & "• Histogram + dominant palette intelligence" & Environment.NewLine & "• Diagnostics Center + commercial self-test" & Environment.NewLine & "• Command palette and workspace controls" & Environment.NewLine & "• Layer Comps + metadata + branding workflows" & Environment.NewLine & "• Layer Organizer + Replace Color production studios" & Environment.NewLine & "• Adaptive flagship tool rail + inspector widths" & Environment.NewLine & "• Commercial Release Center + saved-version compare + selection refinement", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(205, 210, 220)})
        Dim quickActionsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 12, 0, 0)}
        ' AutoSize together with MinimumSize lets each button widen to fit its caption but never
        ' become narrower than its minimum, for example 105 pixels here.
        Dim btnDocumentInfo As New FuturisticButton With {.Text = "Document Info", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        Dim btnExportWebPack As New FuturisticButton With {.Text = "Web Pack", .AutoSize = True, .MinimumSize = New Size(90, 32)}
        Dim btnDistractionFree As New FuturisticButton With {.Text = "Canvas Focus", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        Dim btnHistogram As New FuturisticButton With {.Text = "Histogram", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        Dim btnRecoveryCenter As New FuturisticButton With {.Text = "Recovery", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        Dim btnDiagnosticsCenter As New FuturisticButton With {.Text = "Diagnostics", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        Dim btnCommandPalette As New FuturisticButton With {.Text = "Commands", .AutoSize = True, .MinimumSize = New Size(105, 32)}
        ' Only a few buttons set Role; the rest keep the button's default role.
        Dim btnColorHarmony As New FuturisticButton With {.Text = "Color Harmony", .AutoSize = True, .MinimumSize = New Size(110, 32), .Role = FuturisticButtonRole.Primary}
        Dim btnReferenceBoard As New FuturisticButton With {.Text = "Reference", .AutoSize = True, .MinimumSize = New Size(100, 32)}
        Dim btnFlagshipExport As New FuturisticButton With {.Text = "Flagship Export", .AutoSize = True, .MinimumSize = New Size(118, 32), .Role = FuturisticButtonRole.Success}
        Dim btnReleaseCenter As New FuturisticButton With {.Text = "Release Center", .AutoSize = True, .MinimumSize = New Size(118, 32), .Role = FuturisticButtonRole.Success}
        Dim btnCompareSaved As New FuturisticButton With {.Text = "Compare Saved", .AutoSize = True, .MinimumSize = New Size(118, 32)}
        AddHandler btnDocumentInfo.Click, AddressOf mnuDocumentInfo_Click
        AddHandler btnExportWebPack.Click, AddressOf mnuExportWebPack_Click
        AddHandler btnDistractionFree.Click, AddressOf mnuDistractionFree_Click
        AddHandler btnHistogram.Click, AddressOf mnuHistogram_Click
        AddHandler btnRecoveryCenter.Click, AddressOf mnuRecoveryCenter_Click
        AddHandler btnDiagnosticsCenter.Click, AddressOf mnuDiagnosticsCenter_Click
        AddHandler btnCommandPalette.Click, AddressOf mnuCommandPalette_Click
        AddHandler btnColorHarmony.Click, AddressOf mnuColorHarmony_Click
        AddHandler btnReferenceBoard.Click, AddressOf mnuReferenceBoard_Click
        AddHandler btnFlagshipExport.Click, AddressOf mnuFlagshipExport_Click
        ' Release Center and Compare Saved are wired to the same handlers as their counterparts on
        ' the Studio page, so both buttons run identical code.
        AddHandler btnReleaseCenter.Click, AddressOf mnuCommercialReleaseCenter_Click
        AddHandler btnCompareSaved.Click, AddressOf mnuCompareSaved_Click
        quickActionsPanel.Controls.AddRange(New Control() {btnDocumentInfo, btnExportWebPack, btnDistractionFree, btnHistogram, btnRecoveryCenter, btnDiagnosticsCenter, btnCommandPalette, btnColorHarmony, btnReferenceBoard, btnFlagshipExport, btnReleaseCenter, btnCompareSaved})
        propertiesPanel.Controls.Add(quickActionsPanel)
        ' The panel is top-docked and auto-sized, so it grows with its content. The page scrolls
        ' once the panel becomes taller than the visible area.
        propertiesTab.AutoScroll = True
        propertiesTab.Controls.Add(propertiesPanel)

        ' Stacks a title, a description, the button flow and a tip in add order, like the
        ' Properties page.
        Dim elementsPanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .Padding = New Padding(2)}
        elementsPanel.Controls.Add(New Label With {.Text = "COMPLETE DESIGNER STUDIO ACTIONS", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 11, FontStyle.Bold), .Margin = New Padding(0, 0, 0, 10)})
        elementsPanel.Controls.Add(New Label With {.Text = "High-value editing actions with Undo/History integration and layer-lock safety.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(196, 202, 214), .Margin = New Padding(0, 0, 0, 12)})
        Dim elementButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True}
        Dim btnSmartAutoTone As New FuturisticButton With {.Text = "Smart Auto Tone", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnAdvancedColor As New FuturisticButton With {.Text = "Advanced Color", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnSmartTransform As New FuturisticButton With {.Text = "Smart Transform", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnNoiseReduction As New FuturisticButton With {.Text = "Noise Reduce", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnUnsharpMask As New FuturisticButton With {.Text = "Unsharp Mask", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnSafetyCopy As New FuturisticButton With {.Text = "Safety Copy", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnBatchProcessor As New FuturisticButton With {.Text = "Batch Processor", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnToneCurvesStudio As New FuturisticButton With {.Text = "Tone Curves", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnLayerComps As New FuturisticButton With {.Text = "Layer Comps", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnWatermarkStudio As New FuturisticButton With {.Text = "Watermark", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnMetadataStudio As New FuturisticButton With {.Text = "Metadata", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnCreativeGenerator As New FuturisticButton With {.Text = "Creative Generator", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnGradientMap As New FuturisticButton With {.Text = "Gradient Map", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnFrameStudio As New FuturisticButton With {.Text = "Frame Studio", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnSymmetryStudio As New FuturisticButton With {.Text = "Symmetry", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnTextureStudio As New FuturisticButton With {.Text = "Texture Studio", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnLightStudio As New FuturisticButton With {.Text = "Light Studio", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnReleaseCenterElements As New FuturisticButton With {.Text = "Release Center", .AutoSize = True, .MinimumSize = New Size(125, 36), .Role = FuturisticButtonRole.Success}
        Dim btnCompareSavedElements As New FuturisticButton With {.Text = "Compare Saved", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnRefineSelection As New FuturisticButton With {.Text = "Refine Selection", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnStudioHub As New FuturisticButton With {.Text = "Studio Hub", .AutoSize = True, .MinimumSize = New Size(125, 36), .Role = FuturisticButtonRole.Primary}
        Dim btnDesignerCenter As New FuturisticButton With {.Text = "Designer Center", .AutoSize = True, .MinimumSize = New Size(125, 36), .Role = FuturisticButtonRole.Secondary}
        Dim btnBatchRename As New FuturisticButton With {.Text = "Batch Rename", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        Dim btnSafeAreaGuides As New FuturisticButton With {.Text = "Safe Area Guides", .AutoSize = True, .MinimumSize = New Size(125, 36)}
        ' Some handler names differ from the button captions: Safety Copy calls
        ' mnuCreativeSafetyCopy_Click, Designer Center calls mnuDesignerWorkspace_Click and Batch
        ' Rename calls mnuLayerBatchRename_Click. Match buttons to handlers by these names, not by
        ' caption.
        AddHandler btnSmartAutoTone.Click, AddressOf mnuSmartAutoTone_Click
        AddHandler btnAdvancedColor.Click, AddressOf mnuAdvancedColor_Click
        AddHandler btnSmartTransform.Click, AddressOf mnuSmartTransform_Click
        AddHandler btnNoiseReduction.Click, AddressOf mnuNoiseReduction_Click
        AddHandler btnUnsharpMask.Click, AddressOf mnuUnsharpMask_Click
        AddHandler btnSafetyCopy.Click, AddressOf mnuCreativeSafetyCopy_Click
        AddHandler btnBatchProcessor.Click, AddressOf mnuBatchProcessor_Click
        AddHandler btnToneCurvesStudio.Click, AddressOf mnuToneCurves_Click
        AddHandler btnLayerComps.Click, AddressOf mnuLayerComps_Click
        AddHandler btnWatermarkStudio.Click, AddressOf mnuWatermark_Click
        AddHandler btnMetadataStudio.Click, AddressOf mnuMetadata_Click
        AddHandler btnCreativeGenerator.Click, AddressOf mnuCreativeGenerator_Click
        AddHandler btnGradientMap.Click, AddressOf mnuGradientMap_Click
        AddHandler btnFrameStudio.Click, AddressOf mnuFrameStudio_Click
        AddHandler btnSymmetryStudio.Click, AddressOf mnuSymmetryStudio_Click
        AddHandler btnTextureStudio.Click, AddressOf mnuTextureStudio_Click
        AddHandler btnLightStudio.Click, AddressOf mnuLightStudio_Click
        AddHandler btnReleaseCenterElements.Click, AddressOf mnuCommercialReleaseCenter_Click
        AddHandler btnCompareSavedElements.Click, AddressOf mnuCompareSaved_Click
        AddHandler btnRefineSelection.Click, AddressOf mnuRefineSelection_Click
        AddHandler btnStudioHub.Click, AddressOf mnuStudioHub_Click
        AddHandler btnDesignerCenter.Click, AddressOf mnuDesignerWorkspace_Click
        AddHandler btnBatchRename.Click, AddressOf mnuLayerBatchRename_Click
        AddHandler btnSafeAreaGuides.Click, AddressOf mnuSafeAreaGuides_Click
        ' The display order is set by this array, not by the declaration order. Studio Hub,
        ' Designer Center, Batch Rename and Safe Area Guides come first.
        elementButtons.Controls.AddRange(New Control() {btnStudioHub, btnDesignerCenter, btnBatchRename, btnSafeAreaGuides, btnSmartAutoTone, btnAdvancedColor, btnToneCurvesStudio, btnCreativeGenerator, btnGradientMap, btnFrameStudio, btnSymmetryStudio, btnTextureStudio, btnLightStudio, btnSmartTransform, btnNoiseReduction, btnUnsharpMask, btnLayerComps, btnWatermarkStudio, btnMetadataStudio, btnSafetyCopy, btnBatchProcessor, btnReleaseCenterElements, btnCompareSavedElements, btnRefineSelection})
        elementsPanel.Controls.Add(elementButtons)
        elementsPanel.Controls.Add(New Label With {.Text = "Tip: create a named snapshot before a heavy effect pass, then use History or Recovery Center to branch safely.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(190, 196, 208), .Margin = New Padding(0, 14, 0, 0)})
        elementsTab.AutoScroll = True
        elementsTab.Controls.Add(elementsPanel)

        ' Unlike the Studio page, this panel places its four children by explicit cells (0, 0) to
        ' (0, 3).
        Dim creativePanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .Padding = New Padding(2)}
        creativePanel.Controls.Add(New Label With {.Text = "CREATE LAB", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 12, FontStyle.Bold), .ForeColor = Color.FromArgb(240, 214, 120), .Margin = New Padding(0, 0, 0, 8)}, 0, 0)
        creativePanel.Controls.Add(New Label With {.Text = "Generate editable design layers or apply expressive raster transformations from one production panel.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(196, 202, 214), .Margin = New Padding(0, 0, 0, 12)}, 0, 1)
        Dim creativeButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True}
        ' The "2" suffix is needed because locals in one method cannot reuse the Studio page's
        ' names. These buttons call the same handlers as their Studio counterparts.
        Dim btnCreativeGenerator2 As New FuturisticButton With {.Text = "Generator", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnGradientMap2 As New FuturisticButton With {.Text = "Gradient Map", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnPaletteLayer2 As New FuturisticButton With {.Text = "Palette Layer", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnFrameStudio2 As New FuturisticButton With {.Text = "Frame Studio", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnSymmetryStudio2 As New FuturisticButton With {.Text = "Symmetry", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnTextureStudio2 As New FuturisticButton With {.Text = "Texture", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnLightStudio2 As New FuturisticButton With {.Text = "Light Studio", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnSolarize As New FuturisticButton With {.Text = "Solarize", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnHalftone As New FuturisticButton With {.Text = "Halftone", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnBloom As New FuturisticButton With {.Text = "Bloom", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnMirror As New FuturisticButton With {.Text = "Mirror Quadrants", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        Dim btnCreativeFilters As New FuturisticButton With {.Text = "Creative Filters", .AutoSize = True, .MinimumSize = New Size(126, 36)}
        AddHandler btnCreativeGenerator2.Click, AddressOf mnuCreativeGenerator_Click
        AddHandler btnGradientMap2.Click, AddressOf mnuGradientMap_Click
        AddHandler btnPaletteLayer2.Click, AddressOf mnuPaletteLayer_Click
        AddHandler btnFrameStudio2.Click, AddressOf mnuFrameStudio_Click
        AddHandler btnSymmetryStudio2.Click, AddressOf mnuSymmetryStudio_Click
        AddHandler btnTextureStudio2.Click, AddressOf mnuTextureStudio_Click
        AddHandler btnLightStudio2.Click, AddressOf mnuLightStudio_Click
        AddHandler btnSolarize.Click, AddressOf mnuSolarize_Click
        AddHandler btnHalftone.Click, AddressOf mnuHalftone_Click
        AddHandler btnBloom.Click, AddressOf mnuBloom_Click
        AddHandler btnMirror.Click, AddressOf mnuMirrorQuadrants_Click
        ' The Creative Filters caption maps to mnuShowCreativeEffects_Click.
        AddHandler btnCreativeFilters.Click, AddressOf mnuShowCreativeEffects_Click
        ' Palette Layer is shown second here, ahead of Gradient Map, although it is declared
        ' third.
        creativeButtons.Controls.AddRange(New Control() {btnCreativeGenerator2, btnPaletteLayer2, btnGradientMap2, btnFrameStudio2, btnSymmetryStudio2, btnTextureStudio2, btnLightStudio2, btnSolarize, btnHalftone, btnBloom, btnMirror, btnCreativeFilters})
        creativePanel.Controls.Add(creativeButtons, 0, 2)
        creativePanel.Controls.Add(New Label With {.Text = "Generated patterns and frames are created as independent layers. Raster filters remain protected by Undo/History and active-layer lock checks.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(180, 188, 202), .Margin = New Padding(0, 14, 0, 0)}, 0, 3)
        adjustmentsTab.AutoScroll = True
        adjustmentsTab.Controls.Add(creativePanel)

        Dim apexPanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .Padding = New Padding(2)}
        apexPanel.Controls.Add(New Label With {.Text = "APEX PRODUCTION CENTER", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 12, FontStyle.Bold), .ForeColor = Color.FromArgb(102, 224, 255), .Margin = New Padding(0, 0, 0, 8)}, 0, 0)
        apexPanel.Controls.Add(New Label With {.Text = "Precision brush behavior, composition guides, reusable local assets, and document-health checks in one flagship panel.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(196, 208, 232), .Margin = New Padding(0, 0, 0, 12)}, 0, 1)
        ' This grid puts the three labels in column 0 and their spinners in column 1, with 56 and
        ' 44 percent of the width.
        Dim brushPanel As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 3, .Margin = New Padding(0, 0, 0, 10)}
        brushPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 56))
        brushPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 44))
        brushPanel.Controls.Add(New Label With {.Text = "Brush opacity %", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 0)
        brushPanel.Controls.Add(New Label With {.Text = "Brush hardness %", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 1)
        brushPanel.Controls.Add(New Label With {.Text = "Brush spacing %", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 2)
        ' Each brush spinner has a minimum of 1, so none of these values can be zero. Minimum and
        ' Maximum are again set before Value. The defaults are 100, 85 and 18, and spacing alone
        ' may go up to 250.
        nudBrushOpacity.Minimum = 1
        nudBrushOpacity.Maximum = 100
        nudBrushOpacity.Value = 100
        nudBrushOpacity.Dock = DockStyle.Fill
        nudBrushHardness.Minimum = 1
        nudBrushHardness.Maximum = 100
        nudBrushHardness.Value = 85
        nudBrushHardness.Dock = DockStyle.Fill
        nudBrushSpacing.Minimum = 1
        nudBrushSpacing.Maximum = 250
        nudBrushSpacing.Value = 18
        nudBrushSpacing.Dock = DockStyle.Fill
        brushPanel.Controls.Add(nudBrushOpacity, 1, 0)
        brushPanel.Controls.Add(nudBrushHardness, 1, 1)
        brushPanel.Controls.Add(nudBrushSpacing, 1, 2)
        apexPanel.Controls.Add(brushPanel, 0, 2)
        chkRuleOfThirds.Text = "Rule of thirds"
        chkRuleOfThirds.AutoSize = True
        chkGoldenRatio.Text = "Golden ratio guides"
        chkGoldenRatio.AutoSize = True
        ' The flow panel wraps the two check boxes onto separate lines when the sidebar is too
        ' narrow for both.
        Dim guidesPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True, .Margin = New Padding(0, 0, 0, 10)}
        guidesPanel.Controls.Add(chkRuleOfThirds)
        guidesPanel.Controls.Add(chkGoldenRatio)
        apexPanel.Controls.Add(guidesPanel, 0, 3)
        Dim apexButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .FlowDirection = FlowDirection.LeftToRight, .WrapContents = True, .Margin = New Padding(0, 0, 0, 6), .Padding = New Padding(0)}
        ' Role is assigned after ConfigureSmallButton, so these three roles apply whatever that
        ' call sets.
        ConfigureSmallButton(btnBrushEngine, "Brush Engine")
        ConfigureSmallButton(btnAssetLibrary, "Asset Library")
        ConfigureSmallButton(btnProjectHealth, "Project Health")
        btnBrushEngine.Role = FuturisticButtonRole.Primary
        btnAssetLibrary.Role = FuturisticButtonRole.Success
        btnProjectHealth.Role = FuturisticButtonRole.Secondary
        ' The sizing matches the layer buttons but is 2 pixels taller, with tighter margins. Each
        ' button occupies 154 by 56 pixels including margins.
        For Each apexToolButton As FuturisticButton In New FuturisticButton() {btnBrushEngine, btnAssetLibrary, btnProjectHealth}
            apexToolButton.Dock = DockStyle.None
            apexToolButton.AutoSize = False
            apexToolButton.Size = New Size(148, 48)
            apexToolButton.MinimumSize = New Size(0, 46)
            apexToolButton.Margin = New Padding(3, 4, 3, 4)
            apexToolButton.AutoEllipsis = True
        Next
        apexButtons.Controls.AddRange(New Control() {btnBrushEngine, btnAssetLibrary, btnProjectHealth})
        apexPanel.Controls.Add(apexButtons, 0, 4)
        apexPanel.Controls.Add(New Label With {.Text = "Apex tools are non-cloud, local workflows. Asset Library copies supported images into your user-data folder; Project Health only analyzes the current in-memory document.", .AutoSize = True, .MaximumSize = New Size(720, 0), .ForeColor = Color.FromArgb(178, 192, 220), .Margin = New Padding(0, 14, 0, 0)}, 0, 5)
        apexTab.AutoScroll = True
        apexTab.Controls.Add(apexPanel)

        ' The add order sets both the header sequence and the page indices, from Layers at index 0
        ' to Apex at index 7.
        rightTabs.TabPages.Add(layerTab)
        rightTabs.TabPages.Add(navigatorTab)
        rightTabs.TabPages.Add(historyTab)
        rightTabs.TabPages.Add(effectsTab)
        rightTabs.TabPages.Add(propertiesTab)
        rightTabs.TabPages.Add(elementsTab)
        rightTabs.TabPages.Add(adjustmentsTab)
        rightTabs.TabPages.Add(apexTab)
    End Sub

End Class

' Builds and starts the main editor window. The constructor creates the controls, applies the
' theme and icon, attaches the event handlers and fills the effects browser. Settings, the first
' document, a project passed on the command line, the recent-projects menu and the license state
' wait until the first OnLoad. OnShown then finishes the layout once the window has its real size,
' fits the canvas and offers recovery. Settings go from the settings service into _settings, and
' ApplySettings pushes them to the canvas, brush controls, autosave timer and menu checkmarks. If
' a startup step throws, RecoverWithSafeDefaults switches to fixed settings and a blank document.
Imports System.Drawing.Drawing2D
Imports SolveFen.UI

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Undo history and snapshots are created with the form, but their capacities come from
    ''' _settings and are set in ApplySettings.
    ''' </summary>
    Private ReadOnly _history As New HistoryManager()
    Private ReadOnly _snapshots As New SnapshotManager()
    Private ReadOnly _files As New ProjectFileService()
    Private ReadOnly _settingsService As New SettingsService()

    ''' <summary>
    ''' Replaced by the loaded settings in OnLoad, or by fixed values in RecoverWithSafeDefaults.
    ''' RegisterRecentProject changes this object and saves it back.
    ''' </summary>
    Private _settings As New StudioSettings()
    ''' <summary>
    ''' Preferred panel widths in logical units. They start at the defaults and ApplySettings
    ''' overwrites them with ToolRailWidth and InspectorWidth before the workspace metrics are
    ''' applied.
    ''' </summary>
    Private _savedToolsWidth As Single = DefaultToolsPanelLogical
    Private _savedInspectorWidth As Single = DefaultInspectorPanelLogical
    ''' <summary>
    ''' Set from the real window state in OnShown, so the first later comparison starts from the
    ''' state the window was shown in.
    ''' </summary>
    Private _lastWindowState As FormWindowState = FormWindowState.Normal
    Private _restoreToolsWidth As Single = DefaultToolsPanelLogical
    Private _restoreInspectorWidth As Single = DefaultInspectorPanelLogical
    Private _toolsPanelVisible As Boolean = True
    Private _inspectorPanelVisible As Boolean = True
    Private _layerListMap As New List(Of Integer)()

    Private Sub BuildContextMenus()
        ' The menu is added to the designer's components container, so it is disposed together
        ' with the form. Both context menus use the same renderer and dark colours as the themed
        ' chrome.
        Dim layerMenu As New ContextMenuStrip(components) With {
            .Renderer = New FuturisticToolStripRenderer(),
            .BackColor = Color.FromArgb(18, 22, 33),
            .ForeColor = Color.White
        }

        ' Several layer entries here call the same handlers as the layer panel buttons wired in
        ' WireEvents. Changing one of those handlers changes both the menu entry and the button.
        layerMenu.Items.Add(CreateMenuItem("Duplicate Layer", AddressOf mnuDuplicateLayer_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Rename Layer...", AddressOf mnuRenameLayer_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Layer Details, Tags & Notes...", AddressOf mnuLayerDetails_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Layer Batch Rename Studio...", AddressOf mnuLayerBatchRename_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Layer Organizer Studio...", AddressOf mnuLayerOrganizer_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Lock / Unlock", AddressOf mnuToggleLayerLock_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Duplicate Merged", AddressOf mnuDuplicateMerged_Click, Keys.None))
        layerMenu.Items.Add(New ToolStripSeparator())
        layerMenu.Items.Add(CreateMenuItem("Layer Effects...", AddressOf mnuLayerEffects_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Trim Transparent Bounds", AddressOf mnuTrimLayer_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Smart Layer Transform...", AddressOf mnuSmartTransform_Click, Keys.None))
        layerMenu.Items.Add(CreateMenuItem("Layer Comps...", AddressOf mnuLayerComps_Click, Keys.None))
        layerMenu.Items.Add(New ToolStripSeparator())
        layerMenu.Items.Add(CreateMenuItem("Delete Layer", AddressOf mnuDeleteLayer_Click, Keys.None))
        ' Attaching the menu to layersList makes right-click open it on the list. The clicked item
        ' is not selected first, so the layer handlers act on whatever layer the list already has
        ' selected.
        layersList.ContextMenuStrip = layerMenu

        Dim canvasMenu As New ContextMenuStrip(components) With {
            .Renderer = New FuturisticToolStripRenderer(),
            .BackColor = Color.FromArgb(18, 22, 33),
            .ForeColor = Color.White
        }

        canvasMenu.Items.Add(CreateMenuItem("Paste Clipboard as Layer", AddressOf mnuPasteLayer_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Copy Merged", AddressOf mnuCopyMerged_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Watermark & Branding...", AddressOf mnuWatermark_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Symmetry & Kaleidoscope...", AddressOf mnuSymmetryStudio_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Texture Overlay...", AddressOf mnuTextureStudio_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Futuristic Light...", AddressOf mnuLightStudio_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Apex Brush Engine...", AddressOf mnuBrushEngine_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Apex Asset Library...", AddressOf mnuAssetLibrary_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Safe Area Guides Studio...", AddressOf mnuSafeAreaGuides_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Named Selection Presets...", AddressOf mnuNamedSelections_Click, Keys.None))
        canvasMenu.Items.Add(New ToolStripSeparator())
        canvasMenu.Items.Add(CreateMenuItem("Fit to Window", AddressOf mnuFit_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Actual Pixels", AddressOf mnuActual_Click, Keys.None))
        canvasMenu.Items.Add(New ToolStripSeparator())
        canvasMenu.Items.Add(CreateMenuItem("Universe FX Inspector", AddressOf mnuShowUniverseEffects_Click, Keys.None))
        canvasMenu.Items.Add(CreateMenuItem("Legendary FX Inspector", AddressOf mnuShowLegendaryEffects_Click, Keys.None))
        ' The canvas menu mixes view commands (fit, actual pixels) with the studio dialogs.
        ' Separators only group the entries and carry no behaviour.
        canvas.ContextMenuStrip = canvasMenu
    End Sub

    ''' <summary>
    ''' Draws a colour chip for toolbar buttons. The caller owns the returned bitmap and must
    ''' dispose it when the image is replaced.
    ''' </summary>
    Private Shared Function CreateColorSwatchImage(ByVal swatchColor As Color) As Image
        Dim bitmap = New Bitmap(24, 18)
        Using g As Graphics = Graphics.FromImage(bitmap)
            ' Clears to transparent so only the chip and its border appear on the button
            ' background.
            g.Clear(Color.Transparent)
            Using brush As New SolidBrush(swatchColor)
                ' Fills x 2..20 and y 2..14 of the 24x18 bitmap, leaving room for the border.
                g.FillRectangle(brush, 2, 2, 19, 13)
            End Using

            Using borderPen As New Pen(Color.FromArgb(232, 239, 252))
                ' DrawRectangle covers width+1 and height+1 pixels, so this outline runs over x
                ' 1..22 and y 1..16 and stays inside the bitmap. It is drawn after the fill so it
                ' sits on top.
                g.DrawRectangle(borderPen, 1, 1, 21, 15)
            End Using
        End Using

        Return bitmap
    End Function


    ''' <summary>
    ''' Toolbar buttons always show icon and text. The vector icon is rendered at 20 pixels, and the
    ''' click handler is attached by the ToolStripButton constructor.
    ''' </summary>
    Private Shared Function CreateToolbarButton(ByVal caption As String, ByVal iconKey As String, ByVal handler As EventHandler, Optional ByVal tooltip As String = Nothing) As ToolStripButton
        ' A null, empty or whitespace tooltip falls back to the caption, so every button gets a
        ' hover text.
        Dim button As New ToolStripButton(caption, VectorIconFactory.CreateIcon(iconKey, 20), handler) With {
            .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText,
            .ImageTransparentColor = Color.Transparent,
            .Margin = New Padding(2, 1, 2, 1),
            .Padding = New Padding(4, 2, 4, 2),
            .ToolTipText = If(String.IsNullOrWhiteSpace(tooltip), caption, tooltip)
        }
        Return button
    End Function

    Private Shared Sub ConfigureSmallButton(ByVal button As FuturisticButton, ByVal caption As String)
        button.Text = caption
        button.AutoSize = True
        ' AutoSize can grow the button for longer captions, while MinimumSize keeps short captions
        ' at least 66x36.
        button.MinimumSize = New Size(66, 36)
        button.FlatStyle = FlatStyle.Flat
        button.Margin = New Padding(3)
        button.CornerRadius = 9.0!
        button.GlowStrength = 58
        ' A new Font object is created on each call, so every configured button holds its own font
        ' instance.
        button.Font = New Font("Segoe UI Semibold", 8.5F, FontStyle.Bold, GraphicsUnit.Point)
    End Sub

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyMainForm(Me)
        FuturisticThemeService.ConfigureMainChrome(menuMain, toolMain, statusMain)
        ApplyApplicationIcon()

        ' Handlers are attached once here. Calling WireEvents a second time would attach each
        ' handler again and run it twice per event.
        WireEvents()
        PopulateEffectsBrowser()
    End Sub

    ''' <summary>
    ''' Uses the icon embedded in the running executable as the window icon. Any failure is logged
    ''' and the form keeps its current icon.
    ''' </summary>
    Private Sub ApplyApplicationIcon()
        Try
            Using appIcon As Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)
                If appIcon IsNot Nothing Then
                    ' The extracted icon is disposed when the Using block ends, so the form gets a
                    ' clone that stays valid.
                    Me.Icon = CType(appIcon.Clone(), Icon)
                End If
            End Using
        Catch ex As Exception
            AppLogger.LogException("Application icon initialization warning", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the status text and title to match the current license state. The check order matters:
    ''' the licensed state wins over demo mode, and anything else shows as not activated.
    ''' </summary>
    Private Sub ApplyLicenseUiState()
        If ModuleLicense.IsLicensed Then
            ModuleLicense.UseLicensedMode()
            ' In licensed mode an existing status is only replaced when it is blank or mentions
            ' "demo" or "license" (case-insensitive), so other status messages survive a license
            ' refresh.
            If lblStatus IsNot Nothing AndAlso (
                String.IsNullOrWhiteSpace(lblStatus.Text) OrElse
                lblStatus.Text.IndexOf("demo", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                lblStatus.Text.IndexOf("license", StringComparison.OrdinalIgnoreCase) >= 0) Then
                lblStatus.Text = "Licensed edition • production features unlocked"
            End If
        ElseIf ModuleLicense.IsDemoMode Then
            If lblStatus IsNot Nothing Then
                lblStatus.Text = "Demo mode • export, batch, Universe/Legendary FX and Commercial Release are license-locked"
            End If
        Else
            If lblStatus IsNot Nothing Then
                lblStatus.Text = "License not activated"
            End If
        End If

        UpdateTitle()
    End Sub

    ''' <summary>
    ''' Gatekeeper for commercial actions. Callers go ahead only when it returns True. The UI state
    ''' is refreshed whether or not the feature is allowed.
    ''' </summary>
    Private Function RequireCommercialFeature(ByVal featureName As String) As Boolean
        Dim allowed As Boolean = ModuleLicense.RequireLicensedFeature(Me, featureName)
        ApplyLicenseUiState()
        Return allowed
    End Function

    Private Sub mnuLicense_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using licenseForm As New LicenseForm(True)
            ' The license dialog is modal. The status and title are refreshed only after it
            ' closes, so they match whatever the dialog left behind.
            licenseForm.ShowDialog(Me)
        End Using

        ApplyLicenseUiState()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' OnLoad can run more than once for the same form. The flag limits the startup sequence to
        ' the first run.
        If Not _startupInitialized Then
            _startupInitialized = True
            Try
                ' Normalize runs before ApplySettings, so the values pushed to the controls come
                ' from the normalized object.
                _settings = _settingsService.Load()
                _settings.Normalize()
                ApplySettings()
                ' The initial document is created before the command-line project is opened. A
                ' project passed as an argument then replaces it, and if no project is passed the
                ' blank document stays.
                CreateInitialDocument()
                OpenStartupProjectIfRequested()
                RefreshRecentProjectsMenu()
                ApplyLicenseUiState()
                AppLogger.Log("Main window initialized successfully for V929000000.9290.0 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL.")
            Catch ex As Exception
                AppLogger.LogException("Main window initialization failed; safe defaults activated", ex)
                ' Any exception from the steps above ends the normal sequence at that point. Steps
                ' that already ran, such as ApplySettings, are not undone before the fallback
                ' runs.
                RecoverWithSafeDefaults(ex)
            End Try
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Recorded here rather than in OnLoad because ApplySettings may have just changed
        ' WindowState to maximized.
        _lastWindowState = Me.WindowState
        ApplyFlagshipWorkspaceMetrics()
        ResizeToolButtons()
        RefreshToolbarColorSwatches()
        If _document IsNot Nothing Then
            ' Fitting happens only after the window is shown, when the canvas has its final client
            ' size. It is skipped if no document exists.
            canvas.FitToWindow()
            UpdateStatus()
        End If
        ' Recovery is offered last, after layout and fitting, so any dialog appears over a fully
        ' laid-out window.
        OfferRecoveryOnStartup()
    End Sub

    ''' <summary>
    ''' Fallback for a failed OnLoad. It uses fixed settings: autosave off, 20 history steps, 5
    ''' snapshots, a 1280x720 default size and 100% interface scale. These values are applied but
    ''' not saved through the settings service.
    ''' </summary>
    Private Sub RecoverWithSafeDefaults(ByVal startupException As Exception)
        Try
            _settings = New StudioSettings() With {
                .AutosaveEnabled = False,
                .AutosaveMinutes = 3,
                .HistoryDepth = 20,
                .SnapshotDepth = 5,
                .DefaultWidth = 1280,
                .DefaultHeight = 720,
                .Checkerboard = True,
                .ShowGrid = False,
                .GridSize = 32,
                .SnapToGrid = False,
                .ShowCenterGuides = True,
                .StartMaximized = True,
                .InterfaceScalePercent = 100,
                .ToolRailWidth = 360,
                .InspectorWidth = 520,
                .CompactToolbar = False,
                .ShowAmbientArtwork = True,
                .ShowFuturisticFrame = True,
                .ReducedMotion = False,
                .ShowRuleOfThirds = False,
                .ShowGoldenRatioGuides = False,
                .BrushSize = 18,
                .BrushOpacity = 100,
                .BrushHardness = 85,
                .BrushSpacing = 18
            }
            ApplySettings()
            Dim blankDocument As ProjectDocument = ProjectDocument.CreateBlank("Untitled", 1280, 720, Color.Transparent)
            ' A transparent 1280x720 blank document replaces whatever partial document the failed
            ' startup left.
            ReplaceDocument(blankDocument, False)
            lblStatus.Text = "Started in safe mode — check the diagnostic log"
            MessageBox.Show(
                Me,
                "The studio recovered from a startup initialization problem and opened with safe defaults." & Environment.NewLine & Environment.NewLine & startupException.Message,
                "Safe Startup",
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning)
        Catch fatalEx As Exception
            AppLogger.LogException("Safe startup fallback failed", fatalEx)
            ' If the fallback also fails, the error is logged and rethrown with the original
            ' fallback exception as the inner exception. Because OnLoad's catch called this
            ' method, the exception leaves OnLoad.
            Throw New InvalidOperationException("The studio could not initialize its editor surface.", fatalEx)
        End Try
    End Sub

    Private Sub WireEvents()
        ' The canvas raises these events for edits, picks, pointer moves, selection, zoom and
        ' messages, and the form reacts to each through its own handler.
        AddHandler canvas.BeforeDocumentMutation, AddressOf Canvas_BeforeDocumentMutation
        AddHandler canvas.DocumentMutated, AddressOf Canvas_DocumentMutated
        AddHandler canvas.ColorPicked, AddressOf Canvas_ColorPicked
        AddHandler canvas.PointerChanged, AddressOf Canvas_PointerChanged
        AddHandler canvas.SelectionChanged, AddressOf Canvas_SelectionChanged
        AddHandler canvas.ZoomChanged, AddressOf Canvas_ZoomChanged
        AddHandler canvas.StatusMessage, AddressOf Canvas_StatusMessage
        AddHandler Me.FormClosing, AddressOf MainForm_FormClosing
        AddHandler Me.Resize, AddressOf MainForm_Resize
        AddHandler Me.ResizeEnd, AddressOf MainForm_ResizeEnd
        ' Both dividers share one set of mouse, hover and double-click handlers. Those handlers
        ' must tell the two panels apart by their sender.
        AddHandler toolsDivider.MouseDown, AddressOf PanelDivider_MouseDown
        AddHandler toolsDivider.MouseMove, AddressOf PanelDivider_MouseMove
        AddHandler toolsDivider.MouseUp, AddressOf PanelDivider_MouseUp
        AddHandler inspectorDivider.MouseDown, AddressOf PanelDivider_MouseDown
        AddHandler inspectorDivider.MouseMove, AddressOf PanelDivider_MouseMove
        AddHandler inspectorDivider.MouseUp, AddressOf PanelDivider_MouseUp
        AddHandler toolsDivider.MouseEnter, AddressOf PanelDivider_MouseEnter
        AddHandler toolsDivider.MouseLeave, AddressOf PanelDivider_MouseLeave
        AddHandler inspectorDivider.MouseEnter, AddressOf PanelDivider_MouseEnter
        AddHandler inspectorDivider.MouseLeave, AddressOf PanelDivider_MouseLeave
        AddHandler toolsDivider.DoubleClick, AddressOf PanelDivider_DoubleClick
        AddHandler inspectorDivider.DoubleClick, AddressOf PanelDivider_DoubleClick

        AddHandler layersList.SelectedIndexChanged, AddressOf LayersList_SelectedIndexChanged
        AddHandler layersList.ItemCheck, AddressOf LayersList_ItemCheck
        AddHandler txtLayerSearch.TextChanged, AddressOf LayerSearch_TextChanged
        AddHandler nudOpacity.ValueChanged, AddressOf NudOpacity_ValueChanged
        AddHandler cboBlendMode.SelectedIndexChanged, AddressOf CboBlendMode_SelectedIndexChanged
        AddHandler nudBrushSize.ValueChanged, AddressOf NudBrushSize_ValueChanged
        AddHandler pnlPrimaryColor.Click, AddressOf PnlPrimaryColor_Click
        AddHandler pnlSecondaryColor.Click, AddressOf PnlSecondaryColor_Click
        ' The colour panels in the inspector and the toolbar colour buttons share the same
        ' handlers, so both places open the same picker.
        AddHandler btnPrimaryColorToolbar.Click, AddressOf PnlPrimaryColor_Click
        AddHandler btnSecondaryColorToolbar.Click, AddressOf PnlSecondaryColor_Click
        AddHandler chkShapeFill.CheckedChanged, AddressOf ChkShapeFill_CheckedChanged
        AddHandler btnAddLayer.Click, AddressOf mnuNewLayer_Click
        AddHandler btnDeleteLayer.Click, AddressOf mnuDeleteLayer_Click
        AddHandler btnDuplicateLayer.Click, AddressOf mnuDuplicateLayer_Click
        AddHandler btnRenameLayer.Click, AddressOf mnuRenameLayer_Click
        AddHandler btnLockLayer.Click, AddressOf mnuToggleLayerLock_Click
        AddHandler btnLayerDetails.Click, AddressOf mnuLayerDetails_Click
        AddHandler btnLayerUp.Click,
            Sub(sender As Object, e As EventArgs)
                ' Up passes +1 and down passes -1 to MoveLayer.
                MoveLayer(1)
            End Sub
        AddHandler btnLayerDown.Click,
            Sub(sender As Object, e As EventArgs)
                MoveLayer(-1)
            End Sub
        AddHandler trkNavigatorZoom.ValueChanged, AddressOf NavigatorZoom_ValueChanged
        AddHandler btnCreateSnapshot.Click, AddressOf CreateSnapshot_Click
        AddHandler btnRestoreSnapshot.Click, AddressOf RestoreSnapshot_Click
        AddHandler autosaveTimer.Tick, AddressOf AutosaveTimer_Tick
        AddHandler Me.KeyDown, AddressOf MainForm_KeyDown

        AddHandler toolsPanel.SizeChanged, AddressOf ToolsPanel_SizeChanged
        ' Size changes of both the inspector host and its tab control go to one handler, so either
        ' one can trigger the inspector re-layout.
        AddHandler inspectorHost.SizeChanged, AddressOf InspectorPanel_SizeChanged
        AddHandler rightTabs.SizeChanged, AddressOf InspectorPanel_SizeChanged
        AddHandler rightTabs.SelectedIndexChanged, AddressOf InspectorTab_SelectedIndexChanged
        AddHandler txtToolSearch.TextChanged, AddressOf ToolSearch_TextChanged
        AddHandler btnQuickInk.Click, AddressOf QuickInk_Click
        AddHandler btnQuickSoft.Click, AddressOf QuickSoft_Click
        AddHandler btnQuickAirbrush.Click, AddressOf QuickAirbrush_Click
        AddHandler btnToolReset.Click, AddressOf QuickBrushReset_Click

        AddHandler cboEffectCategory.SelectedIndexChanged, AddressOf EffectBrowserFilterChanged
        AddHandler txtEffectSearch.TextChanged, AddressOf EffectBrowserFilterChanged
        AddHandler btnApplyEffect.Click, AddressOf ApplySelectedEffect_Click
        ' Double-clicking an effect runs the same handler as the Apply button.
        AddHandler lstEffects.DoubleClick, AddressOf ApplySelectedEffect_Click

        ' Opacity, hardness and spacing share one handler. Brush size has its own handler,
        ' NudBrushSize_ValueChanged.
        AddHandler nudBrushOpacity.ValueChanged, AddressOf BrushParameterChanged
        AddHandler nudBrushHardness.ValueChanged, AddressOf BrushParameterChanged
        AddHandler nudBrushSpacing.ValueChanged, AddressOf BrushParameterChanged
        AddHandler chkRuleOfThirds.CheckedChanged, AddressOf ApexGuideChanged
        AddHandler chkGoldenRatio.CheckedChanged, AddressOf ApexGuideChanged
        AddHandler btnBrushEngine.Click, AddressOf mnuBrushEngine_Click
        AddHandler btnAssetLibrary.Click, AddressOf mnuAssetLibrary_Click
        AddHandler btnProjectHealth.Click, AddressOf mnuProjectHealth_Click
    End Sub

    ''' <summary>
    ''' Pushes _settings into every consumer. It runs after WireEvents, so changing a control value
    ''' here can fire the ValueChanged and CheckedChanged handlers wired above.
    ''' </summary>
    Private Sub ApplySettings()
        ' Interface scale and toolbar density are configured before anything is measured, so
        ' ApplyFlagshipWorkspaceMetrics later in this method works with the new scale.
        AdaptiveResolutionService.Configure(_settings.InterfaceScalePercent, _settings.CompactToolbar)
        _history.Capacity = _settings.HistoryDepth
        _snapshots.Capacity = _settings.SnapshotDepth
        canvas.CheckerboardEnabled = _settings.Checkerboard
        canvas.ShowGrid = _settings.ShowGrid
        canvas.GridSize = _settings.GridSize
        canvas.SnapToGrid = _settings.SnapToGrid
        canvas.ShowCenterGuides = _settings.ShowCenterGuides
        canvas.ShowRuleOfThirds = _settings.ShowRuleOfThirds
        canvas.ShowGoldenRatioGuides = _settings.ShowGoldenRatioGuides
        ' The canvas receives the raw setting values, while the numeric controls below show them
        ' clamped to their own ranges.
        canvas.BrushSize = _settings.BrushSize
        canvas.BrushOpacity = _settings.BrushOpacity
        canvas.BrushHardness = _settings.BrushHardness
        canvas.BrushSpacing = _settings.BrushSpacing
        ' NumericUpDown.Value throws when given a value outside Minimum..Maximum, so each setting
        ' is clamped first. For example, with a range of 1..200 a stored size of 500 shows as 200.
        If nudBrushSize IsNot Nothing Then nudBrushSize.Value = New Decimal(Math.Clamp(_settings.BrushSize, CInt(nudBrushSize.Minimum), CInt(nudBrushSize.Maximum)))
        If nudBrushOpacity IsNot Nothing Then nudBrushOpacity.Value = New Decimal(Math.Clamp(_settings.BrushOpacity, CInt(nudBrushOpacity.Minimum), CInt(nudBrushOpacity.Maximum)))
        If nudBrushHardness IsNot Nothing Then nudBrushHardness.Value = New Decimal(Math.Clamp(_settings.BrushHardness, CInt(nudBrushHardness.Minimum), CInt(nudBrushHardness.Maximum)))
        If nudBrushSpacing IsNot Nothing Then nudBrushSpacing.Value = New Decimal(Math.Clamp(_settings.BrushSpacing, CInt(nudBrushSpacing.Minimum), CInt(nudBrushSpacing.Maximum)))
        If chkRuleOfThirds IsNot Nothing Then chkRuleOfThirds.Checked = _settings.ShowRuleOfThirds
        If chkGoldenRatio IsNot Nothing Then chkGoldenRatio.Checked = _settings.ShowGoldenRatioGuides
        canvas.ShowAmbientArtwork = _settings.ShowAmbientArtwork
        canvas.FuturisticCanvasFrame = _settings.ShowFuturisticFrame

        ' Minutes are converted to milliseconds with a floor of one minute. A setting of 3 gives
        ' 180000 ms, and 0 or a negative value gives 60000 ms.
        autosaveTimer.Interval = Math.Max(1, _settings.AutosaveMinutes) * 60 * 1000
        autosaveTimer.Enabled = _settings.AutosaveEnabled
        ' Only StartMaximized picks the window state. Normal is used otherwise, and no stored size
        ' or position is applied here.
        Me.WindowState = If(_settings.StartMaximized, FormWindowState.Maximized, FormWindowState.Normal)
        _savedToolsWidth = _settings.ToolRailWidth
        _savedInspectorWidth = _settings.InspectorWidth
        ' The saved widths are copied first because the workspace metrics read them to size the
        ' tool rail and the inspector.
        ApplyFlagshipWorkspaceMetrics()

        ' The menu checkmarks are set by item name. A name missing from the menu is silently
        ' ignored by SetMenuCheck.
        SetMenuCheck("mnuGrid", _settings.ShowGrid)
        SetMenuCheck("mnuSnapGrid", _settings.SnapToGrid)
        SetMenuCheck("mnuCenterGuides", _settings.ShowCenterGuides)
        SetMenuCheck("mnuRuleOfThirds", _settings.ShowRuleOfThirds)
        SetMenuCheck("mnuGoldenRatio", _settings.ShowGoldenRatioGuides)
        SetMenuCheck("mnuFuturisticFrame", _settings.ShowFuturisticFrame)
    End Sub

    ''' <summary>
    ''' Items.Find(name, True), which Mono's Windows Forms does not carry into drop-down menus.
    ''' </summary>
    Private Shared Function FindMenuItems(items As ToolStripItemCollection, itemName As String) As ToolStripItem()
        ' Depth-first walk: each item is tested before its drop-down children, so matches come
        ' back in menu order from top to bottom.
        Dim found As New List(Of ToolStripItem)()
        For Each item As ToolStripItem In items
            If item.Name = itemName Then found.Add(item)
            Dim dropDown = TryCast(item, ToolStripDropDownItem)
            ' Only ToolStripDropDownItem has DropDownItems. Other items, such as separators, are
            ' not descended into.
            If dropDown IsNot Nothing Then found.AddRange(FindMenuItems(dropDown.DropDownItems, itemName))
        Next
        Return found.ToArray()
    End Function

    ''' <summary>
    ''' Sets the check state of the first menu item with this name found anywhere in the main menu.
    ''' It does nothing if there is no match or the match is not a ToolStripMenuItem.
    ''' </summary>
    Private Sub SetMenuCheck(ByVal itemName As String, ByVal isChecked As Boolean)
        Dim items As ToolStripItem() = FindMenuItems(menuMain.Items, itemName)
        If items.Length <> 0 Then
            Dim menu = TryCast(items(0), ToolStripMenuItem)
            If menu IsNot Nothing Then
                menu.Checked = isChecked
            End If
        End If
    End Sub

    Private Sub OpenStartupProjectIfRequested()
        ' Element 0 of GetCommandLineArgs is the executable itself, so a project path can only be
        ' at index 1. Any arguments after it are ignored.
        Dim arguments As String() = Environment.GetCommandLineArgs()
        If arguments.Length < 2 Then
            Return
        End If

        Dim candidatePath As String = arguments(1)
        If String.IsNullOrWhiteSpace(candidatePath) Then
            Return
        End If

        ' Only a .zdps extension, compared case-insensitively, is treated as a project. Any other
        ' first argument is ignored without a message.
        If Not String.Equals(System.IO.Path.GetExtension(candidatePath), ".zdps", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Try
            Dim fullPath As String = System.IO.Path.GetFullPath(candidatePath)
            ' A missing file is only logged, with no dialog. A file that exists but fails to load
            ' does show an error dialog below.
            If Not System.IO.File.Exists(fullPath) Then
                AppLogger.Log("Startup project argument does not exist: " & fullPath)
                Return
            End If

            Dim document As ProjectDocument = _files.Load(fullPath)
            ' The loaded project replaces the initial document from CreateInitialDocument and is
            ' then recorded as recent.
            ReplaceDocument(document, False)
            RegisterRecentProject(fullPath)
            lblStatus.Text = "Project opened from Windows"
        Catch ex As Exception
            AppLogger.LogException("Startup project argument failed", ex)
            MessageBox.Show(
                Me,
                "The project passed to SolveFen could not be opened." & Environment.NewLine & Environment.NewLine & ex.Message,
                "Open Project",
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the recent list as full paths, most recent first, with no case-insensitive duplicates
    ''' and at most 12 entries. The list is saved and the menu rebuilt on every change.
    ''' </summary>
    Private Sub RegisterRecentProject(ByVal filePath As String)
        If String.IsNullOrWhiteSpace(filePath) Then
            Return
        End If

        Try
            Dim fullPath As String = System.IO.Path.GetFullPath(filePath)
            ' Removing the existing entry before inserting moves a reopened project to the front
            ' without growing the list. For example, reopening the third entry of five leaves five
            ' entries with it first.
            _settings.RecentProjects.RemoveAll(Function(stored) String.Equals(stored, fullPath, StringComparison.OrdinalIgnoreCase))
            _settings.RecentProjects.Insert(0, fullPath)
            ' With 12 entries and a new path, the insert makes 13, and the oldest entry at the end
            ' is removed.
            While _settings.RecentProjects.Count > 12
                _settings.RecentProjects.RemoveAt(_settings.RecentProjects.Count - 1)
            End While
            _settingsService.Save(_settings)
            RefreshRecentProjectsMenu()
        Catch ex As Exception
            ' Path, save and menu errors are only logged, so a failure here never blocks opening
            ' the project that triggered it.
            AppLogger.LogException("Recent project registration failed", ex)
        End Try
    End Sub

End Class

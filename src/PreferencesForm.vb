' Edits a private copy of studio settings through check boxes and numeric spinners. The
' constructor clones the caller's settings and then loads each editable value into its control,
' clamping numbers into that control's range. Reading UpdatedSettings writes every control back
' into the same copy, calls Normalize and returns it, so the caller's original object is not
' changed by this form. Fields with no control here, such as default canvas size, schema version
' and recent projects, pass through from the clone unchanged.
Public Partial Class PreferencesForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Owned by this form: created in the constructor and the only object UpdatedSettings ever
    ''' returns.
    ''' </summary>
    Private ReadOnly _settings As StudioSettings

    Public ReadOnly Property UpdatedSettings As StudioSettings
        Get
            ' Each read overwrites the copy from the controls' current state. It therefore always
            ' reflects the latest edits, but it hands back the same instance every time rather
            ' than a fresh one.
            _settings.AutosaveEnabled = chkAutosave.Checked
            ' CInt rounds the spinner's Decimal to the nearest integer, with halves going to even,
            ' so a fractional spinner value would be rounded rather than truncated.
            _settings.AutosaveMinutes = CInt(nudAutosave.Value)
            _settings.HistoryDepth = CInt(nudHistory.Value)
            _settings.SnapshotDepth = CInt(nudSnapshots.Value)
            _settings.Checkerboard = chkChecker.Checked
            _settings.ShowGrid = chkGrid.Checked
            _settings.GridSize = CInt(nudGridSize.Value)
            _settings.SnapToGrid = chkSnapGrid.Checked
            _settings.ShowCenterGuides = chkCenterGuides.Checked
            _settings.ShowRuleOfThirds = chkRuleOfThirds.Checked
            _settings.ShowGoldenRatioGuides = chkGoldenRatio.Checked
            _settings.BrushSize = CInt(nudBrushSize.Value)
            _settings.BrushOpacity = CInt(nudBrushOpacity.Value)
            _settings.BrushHardness = CInt(nudBrushHardness.Value)
            _settings.BrushSpacing = CInt(nudBrushSpacing.Value)
            _settings.StartMaximized = chkStartMaximized.Checked
            _settings.OpenRecoveryCenterOnStartup = chkRecoveryPrompt.Checked

            _settings.InterfaceScalePercent = CInt(nudInterfaceScale.Value)
            _settings.ToolRailWidth = CInt(nudToolRailWidth.Value)
            _settings.InspectorWidth = CInt(nudInspectorWidth.Value)
            _settings.CompactToolbar = chkCompactToolbar.Checked
            _settings.ShowAmbientArtwork = chkAmbientArtwork.Checked
            _settings.ShowFuturisticFrame = chkFuturisticFrame.Checked
            _settings.ReducedMotion = chkReducedMotion.Checked
            ' Runs only after every control value has been assigned, so it sees the final
            ' combination rather than a partly updated copy.
            _settings.Normalize()
            Return _settings
        End Get
    End Property

    Public Sub New(settings As StudioSettings)
        InitializeComponent()
        ' Comes after InitializeComponent because the theme is applied to a form whose controls
        ' must already exist.
        FuturisticThemeService.ApplyStudioForm(Me)
        ' Copies the settings field by field. RecentProjects gets a new list, so adding or
        ' removing entries through the copy leaves the caller's list as it was.
        _settings = New StudioSettings() With {
            .SettingsSchemaVersion = settings.SettingsSchemaVersion,
            .AutosaveEnabled = settings.AutosaveEnabled,
            .AutosaveMinutes = settings.AutosaveMinutes,
            .HistoryDepth = settings.HistoryDepth,
            .SnapshotDepth = settings.SnapshotDepth,
            .DefaultWidth = settings.DefaultWidth,
            .DefaultHeight = settings.DefaultHeight,
            .Checkerboard = settings.Checkerboard,
            .ShowGrid = settings.ShowGrid,
            .GridSize = settings.GridSize,
            .SnapToGrid = settings.SnapToGrid,
            .ShowCenterGuides = settings.ShowCenterGuides,
            .ShowRuleOfThirds = settings.ShowRuleOfThirds,
            .ShowGoldenRatioGuides = settings.ShowGoldenRatioGuides,
            .BrushSize = settings.BrushSize,
            .BrushOpacity = settings.BrushOpacity,
            .BrushHardness = settings.BrushHardness,
            .BrushSpacing = settings.BrushSpacing,
            .StartMaximized = settings.StartMaximized,
            .OpenRecoveryCenterOnStartup = settings.OpenRecoveryCenterOnStartup,
            .InterfaceScalePercent = settings.InterfaceScalePercent,
            .ToolRailWidth = settings.ToolRailWidth,
            .InspectorWidth = settings.InspectorWidth,
            .CompactToolbar = settings.CompactToolbar,
            .ShowAmbientArtwork = settings.ShowAmbientArtwork,
            .ShowFuturisticFrame = settings.ShowFuturisticFrame,
            .ReducedMotion = settings.ReducedMotion,
            .RecentProjects = New List(Of String)(settings.RecentProjects)
        }
        ' Controls are filled from the clone, not from the parameter, so the form only ever reads
        ' the object it owns.
        chkAutosave.Checked = _settings.AutosaveEnabled
        ' NumericUpDown.Value throws if it is given a number outside Minimum..Maximum, so each
        ' stored value is clamped first. For example, if AutosaveMinutes were 500 and the spinner
        ' maximum were 120, the spinner would show 120, and UpdatedSettings would later write 120
        ' back.
        nudAutosave.Value = New Decimal(Math.Clamp(_settings.AutosaveMinutes, CInt(nudAutosave.Minimum), CInt(nudAutosave.Maximum)))
        nudHistory.Value = New Decimal(Math.Clamp(_settings.HistoryDepth, CInt(nudHistory.Minimum), CInt(nudHistory.Maximum)))
        nudSnapshots.Value = New Decimal(Math.Clamp(_settings.SnapshotDepth, CInt(nudSnapshots.Minimum), CInt(nudSnapshots.Maximum)))
        chkChecker.Checked = _settings.Checkerboard
        chkGrid.Checked = _settings.ShowGrid
        nudGridSize.Value = New Decimal(Math.Clamp(_settings.GridSize, CInt(nudGridSize.Minimum), CInt(nudGridSize.Maximum)))
        chkSnapGrid.Checked = _settings.SnapToGrid
        chkCenterGuides.Checked = _settings.ShowCenterGuides
        chkRuleOfThirds.Checked = _settings.ShowRuleOfThirds
        chkGoldenRatio.Checked = _settings.ShowGoldenRatioGuides
        nudBrushSize.Value = New Decimal(Math.Clamp(_settings.BrushSize, CInt(nudBrushSize.Minimum), CInt(nudBrushSize.Maximum)))
        nudBrushOpacity.Value = New Decimal(Math.Clamp(_settings.BrushOpacity, CInt(nudBrushOpacity.Minimum), CInt(nudBrushOpacity.Maximum)))
        nudBrushHardness.Value = New Decimal(Math.Clamp(_settings.BrushHardness, CInt(nudBrushHardness.Minimum), CInt(nudBrushHardness.Maximum)))
        nudBrushSpacing.Value = New Decimal(Math.Clamp(_settings.BrushSpacing, CInt(nudBrushSpacing.Minimum), CInt(nudBrushSpacing.Maximum)))
        chkStartMaximized.Checked = _settings.StartMaximized
        chkRecoveryPrompt.Checked = _settings.OpenRecoveryCenterOnStartup

        ' The layout spinners use the same clamping, so out-of-range scale or width values are
        ' pulled to the nearest limit both on screen and in the returned settings.
        nudInterfaceScale.Value = New Decimal(Math.Clamp(_settings.InterfaceScalePercent, CInt(nudInterfaceScale.Minimum), CInt(nudInterfaceScale.Maximum)))
        nudToolRailWidth.Value = New Decimal(Math.Clamp(_settings.ToolRailWidth, CInt(nudToolRailWidth.Minimum), CInt(nudToolRailWidth.Maximum)))
        nudInspectorWidth.Value = New Decimal(Math.Clamp(_settings.InspectorWidth, CInt(nudInspectorWidth.Minimum), CInt(nudInspectorWidth.Maximum)))
        chkCompactToolbar.Checked = _settings.CompactToolbar
        chkAmbientArtwork.Checked = _settings.ShowAmbientArtwork
        chkFuturisticFrame.Checked = _settings.ShowFuturisticFrame
        chkReducedMotion.Checked = _settings.ReducedMotion
    End Sub

End Class

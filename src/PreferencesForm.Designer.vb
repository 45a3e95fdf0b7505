Partial Class PreferencesForm
    Inherits CommercialFormBase

    Friend WithEvents chkAutosave As CheckBox
    Friend WithEvents nudAutosave As NumericUpDown
    Friend WithEvents nudHistory As NumericUpDown
    Friend WithEvents nudSnapshots As NumericUpDown
    Friend WithEvents chkChecker As CheckBox
    Friend WithEvents chkGrid As CheckBox
    Friend WithEvents nudGridSize As NumericUpDown
    Friend WithEvents chkSnapGrid As CheckBox
    Friend WithEvents chkCenterGuides As CheckBox
    Friend WithEvents chkRuleOfThirds As CheckBox
    Friend WithEvents chkGoldenRatio As CheckBox
    Friend WithEvents nudBrushSize As NumericUpDown
    Friend WithEvents nudBrushOpacity As NumericUpDown
    Friend WithEvents nudBrushHardness As NumericUpDown
    Friend WithEvents nudBrushSpacing As NumericUpDown
    Friend WithEvents chkStartMaximized As CheckBox
    Friend WithEvents chkRecoveryPrompt As CheckBox
    Friend WithEvents nudInterfaceScale As NumericUpDown
    Friend WithEvents nudToolRailWidth As NumericUpDown
    Friend WithEvents nudInspectorWidth As NumericUpDown
    Friend WithEvents chkCompactToolbar As CheckBox
    Friend WithEvents chkAmbientArtwork As CheckBox
    Friend WithEvents chkFuturisticFrame As CheckBox
    Friend WithEvents chkReducedMotion As CheckBox
    Private WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        chkAutosave = New CheckBox()
        nudAutosave = New NumericUpDown()
        nudHistory = New NumericUpDown()
        nudSnapshots = New NumericUpDown()
        chkChecker = New CheckBox()
        chkGrid = New CheckBox()
        nudGridSize = New NumericUpDown()
        chkSnapGrid = New CheckBox()
        chkCenterGuides = New CheckBox()
        chkRuleOfThirds = New CheckBox()
        chkGoldenRatio = New CheckBox()
        nudBrushSize = New NumericUpDown()
        nudBrushOpacity = New NumericUpDown()
        nudBrushHardness = New NumericUpDown()
        nudBrushSpacing = New NumericUpDown()
        chkStartMaximized = New CheckBox()
        chkRecoveryPrompt = New CheckBox()

        nudInterfaceScale = New NumericUpDown()
        nudToolRailWidth = New NumericUpDown()
        nudInspectorWidth = New NumericUpDown()
        chkCompactToolbar = New CheckBox()
        chkAmbientArtwork = New CheckBox()
        chkFuturisticFrame = New CheckBox()
        chkReducedMotion = New CheckBox()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim mainLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 1,
            .RowCount = 3,
            .BackColor = Color.Transparent
        }
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim titleLabel As New Label() With {
            .Text = "FLAGSHIP SETTINGS CENTER",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 14.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(104, 218, 255),
            .Margin = New Padding(0, 0, 0, 12)
        }
        mainLayout.Controls.Add(titleLabel, 0, 0)

        Dim tabs As New FuturisticTabControl() With {.Dock = DockStyle.Fill}
        Dim generalTab As New TabPage("General") With {.Padding = New Padding(14), .AutoScroll = True}
        Dim appearanceTab As New TabPage("Appearance") With {.Padding = New Padding(14), .AutoScroll = True}
        Dim gridTab As New TabPage("Grid & Guides") With {.Padding = New Padding(14), .AutoScroll = True}
        Dim brushTab As New TabPage("Brush Engine") With {.Padding = New Padding(14), .AutoScroll = True}
        Dim performanceTab As New TabPage("Performance") With {.Padding = New Padding(14), .AutoScroll = True}

        Dim generalGrid = MakeGrid(7)
        ' Aesthetic clarity: label width and control width now scale together, so larger/Ultra HD layouts no longer leave text clipped.
        chkAutosave.Text = "Enable crash-recovery autosave" : chkAutosave.AutoSize = True : generalGrid.SetColumnSpan(chkAutosave, 2) : generalGrid.Controls.Add(chkAutosave, 0, 0)
        AddSettingRow(generalGrid, 1, "Autosave interval (minutes)", nudAutosave)
        AddSettingRow(generalGrid, 2, "Undo history depth", nudHistory)
        AddSettingRow(generalGrid, 3, "Named snapshot capacity", nudSnapshots)
        chkChecker.Text = "Show checkerboard behind transparency" : chkChecker.AutoSize = True : generalGrid.SetColumnSpan(chkChecker, 2) : generalGrid.Controls.Add(chkChecker, 0, 4)
        chkStartMaximized.Text = "Start studio maximized for resolution safety" : chkStartMaximized.AutoSize = True : generalGrid.SetColumnSpan(chkStartMaximized, 2) : generalGrid.Controls.Add(chkStartMaximized, 0, 5)
        chkRecoveryPrompt.Text = "Offer Recovery Center when recovery copies exist" : chkRecoveryPrompt.AutoSize = True : generalGrid.SetColumnSpan(chkRecoveryPrompt, 2) : generalGrid.Controls.Add(chkRecoveryPrompt, 0, 6)
        nudAutosave.Minimum = 1 : nudAutosave.Maximum = 60
        nudHistory.Minimum = 5 : nudHistory.Maximum = 150
        nudSnapshots.Minimum = 1 : nudSnapshots.Maximum = 40
        generalTab.Controls.Add(generalGrid)

        Dim appearanceGrid = MakeGrid(7)
        nudInterfaceScale.Minimum = 80 : nudInterfaceScale.Maximum = 150 : nudInterfaceScale.Increment = 5
        nudToolRailWidth.Minimum = 160 : nudToolRailWidth.Maximum = 560 : nudToolRailWidth.Increment = 10
        nudInspectorWidth.Minimum = 300 : nudInspectorWidth.Maximum = 1100 : nudInspectorWidth.Increment = 10
        AddSettingRow(appearanceGrid, 0, "Interface scale (%)", nudInterfaceScale)
        AddSettingRow(appearanceGrid, 1, "Tool rail width (adaptive)", nudToolRailWidth)
        AddSettingRow(appearanceGrid, 2, "Inspector width (adaptive)", nudInspectorWidth)
        chkCompactToolbar.Text = "Compact toolbar density" : chkCompactToolbar.AutoSize = True : appearanceGrid.SetColumnSpan(chkCompactToolbar, 2) : appearanceGrid.Controls.Add(chkCompactToolbar, 0, 3)
        chkAmbientArtwork.Text = "Show futuristic ambient workspace artwork" : chkAmbientArtwork.AutoSize = True : appearanceGrid.SetColumnSpan(chkAmbientArtwork, 2) : appearanceGrid.Controls.Add(chkAmbientArtwork, 0, 4)
        chkFuturisticFrame.Text = "Show futuristic canvas frame" : chkFuturisticFrame.AutoSize = True : appearanceGrid.SetColumnSpan(chkFuturisticFrame, 2) : appearanceGrid.Controls.Add(chkFuturisticFrame, 0, 5)
        chkReducedMotion.Text = "Reduced motion / calmer visual feedback" : chkReducedMotion.AutoSize = True : appearanceGrid.SetColumnSpan(chkReducedMotion, 2) : appearanceGrid.Controls.Add(chkReducedMotion, 0, 6)
        appearanceTab.Controls.Add(appearanceGrid)

        Dim gridOptionsGrid = MakeGrid(6)
        chkGrid.Text = "Show image grid" : chkGrid.AutoSize = True : gridOptionsGrid.SetColumnSpan(chkGrid, 2) : gridOptionsGrid.Controls.Add(chkGrid, 0, 0)
        nudGridSize.Minimum = 2 : nudGridSize.Maximum = 512
        AddSettingRow(gridOptionsGrid, 1, "Grid spacing (pixels)", nudGridSize)
        chkSnapGrid.Text = "Snap geometry tools to grid" : chkSnapGrid.AutoSize = True : gridOptionsGrid.SetColumnSpan(chkSnapGrid, 2) : gridOptionsGrid.Controls.Add(chkSnapGrid, 0, 2)
        chkCenterGuides.Text = "Show horizontal and vertical center guides" : chkCenterGuides.AutoSize = True : gridOptionsGrid.SetColumnSpan(chkCenterGuides, 2) : gridOptionsGrid.Controls.Add(chkCenterGuides, 0, 3)
        chkRuleOfThirds.Text = "Show rule-of-thirds composition guides" : chkRuleOfThirds.AutoSize = True : gridOptionsGrid.SetColumnSpan(chkRuleOfThirds, 2) : gridOptionsGrid.Controls.Add(chkRuleOfThirds, 0, 4)
        chkGoldenRatio.Text = "Show golden-ratio composition guides" : chkGoldenRatio.AutoSize = True : gridOptionsGrid.SetColumnSpan(chkGoldenRatio, 2) : gridOptionsGrid.Controls.Add(chkGoldenRatio, 0, 5)
        gridTab.Controls.Add(gridOptionsGrid)

        Dim brushGrid = MakeGrid(6)
        Dim brushHeader As New Label() With {
            .Text = "APEX BRUSH ENGINE DEFAULTS",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 11.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(108, 216, 255),
            .Margin = New Padding(0, 0, 0, 8)
        }
        brushGrid.SetColumnSpan(brushHeader, 2) : brushGrid.Controls.Add(brushHeader, 0, 0)
        nudBrushSize.Minimum = 1 : nudBrushSize.Maximum = 500
        nudBrushOpacity.Minimum = 1 : nudBrushOpacity.Maximum = 100
        nudBrushHardness.Minimum = 1 : nudBrushHardness.Maximum = 100
        nudBrushSpacing.Minimum = 1 : nudBrushSpacing.Maximum = 250
        AddSettingRow(brushGrid, 1, "Default brush size (px)", nudBrushSize)
        AddSettingRow(brushGrid, 2, "Default brush opacity (%)", nudBrushOpacity)
        AddSettingRow(brushGrid, 3, "Default brush hardness (%)", nudBrushHardness)
        AddSettingRow(brushGrid, 4, "Default brush spacing (%)", nudBrushSpacing)
        Dim brushHint As New Label() With {
            .Text = "Use Tools → Apex Brush Engine for presets and live stroke tuning. These settings become the startup defaults.",
            .AutoSize = True,
            .MaximumSize = New Size(620, 0),
            .ForeColor = Color.FromArgb(190, 206, 232),
            .Margin = New Padding(0, 10, 0, 0)
        }
        brushGrid.SetColumnSpan(brushHint, 2) : brushGrid.Controls.Add(brushHint, 0, 5)
        brushTab.Controls.Add(brushGrid)

        Dim performanceGrid As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .RowCount = 4}
        performanceGrid.Controls.Add(New Label() With {.Text = "FLAGSHIP PERFORMANCE PROFILE", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 11.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(108, 216, 255), .Margin = New Padding(0, 0, 0, 8)}, 0, 0)
        performanceGrid.Controls.Add(New Label() With {.Text = "History and snapshot depth directly affect memory usage. For extremely large layered documents, lower these values before long editing sessions.", .AutoSize = True, .MaximumSize = New Size(620, 0), .ForeColor = Color.FromArgb(200, 212, 232)}, 0, 1)
        performanceGrid.Controls.Add(New Label() With {.Text = "Reduced Motion disables nonessential visual emphasis while preserving all editor functions. Interface scale changes panel density without changing document pixels.", .AutoSize = True, .MaximumSize = New Size(620, 0), .ForeColor = Color.FromArgb(200, 212, 232), .Margin = New Padding(0, 12, 0, 0)}, 0, 2)
        performanceGrid.Controls.Add(New Label() With {.Text = "Recommended Omniframe Flagship baseline: 100% interface scale, 300px tool rail, 520px inspector, maximized workspace. Responsive clamping protects the canvas and keeps the inspector inside the client edge; tab headers wrap automatically.", .AutoSize = True, .MaximumSize = New Size(620, 0), .ForeColor = Color.FromArgb(150, 221, 255), .Margin = New Padding(0, 12, 0, 0)}, 0, 3)
        performanceTab.Controls.Add(performanceGrid)

        tabs.TabPages.AddRange(New TabPage() {generalTab, appearanceTab, gridTab, brushTab, performanceTab})
        mainLayout.Controls.Add(tabs, 0, 1)

        Dim buttons As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 14, 0, 0),
            .WrapContents = True
        }
        btnOK.Text = "Save Settings" : btnOK.DialogResult = DialogResult.OK : btnOK.AutoSize = True
        btnOK.Role = FuturisticButtonRole.Primary
        btnOK.MinimumSize = New Size(130, 38)

        btnCancel.Text = "Cancel" : btnCancel.DialogResult = DialogResult.Cancel : btnCancel.AutoSize = True
        btnCancel.MinimumSize = New Size(96, 38)
        buttons.Controls.Add(btnCancel)
        buttons.Controls.Add(btnOK)
        mainLayout.Controls.Add(buttons, 0, 2)

        AcceptButton = btnOK
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(320, 150)
        ClientSize = New Size(860, 620)
        MinimumSize = New Size(640, 480)
        Controls.Add(mainLayout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = True
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "V929000000 Mastered Technology Settings Center"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Function MakeGrid(rowCount As Integer) As TableLayoutPanel
        Dim grid As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = rowCount, .GrowStyle = TableLayoutPanelGrowStyle.AddRows}
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 66))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 34))
        grid.Padding = New Padding(2)
        Return grid
    End Function

    Private Shared Sub AddSettingRow(grid As TableLayoutPanel, row As Integer, caption As String, editor As Control)
        Dim label As New Label() With {
            .Text = caption,
            .Dock = DockStyle.Fill,
            .TextAlign = ContentAlignment.MiddleLeft,
            .AutoSize = True,
            .Margin = New Padding(0, 7, 10, 7)
        }
        editor.Dock = DockStyle.Fill
        editor.Margin = New Padding(0, 4, 0, 4)
        grid.Controls.Add(label, 0, row)
        grid.Controls.Add(editor, 1, row)
    End Sub
#End Region

End Class

Partial Class MainForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents menuMain As MenuStrip
    Friend WithEvents toolMain As ToolStrip
    Friend WithEvents statusMain As StatusStrip
    Friend WithEvents canvas As CanvasControl

    Friend WithEvents toolsPanel As FlowLayoutPanel
    Friend WithEvents txtToolSearch As TextBox
    Friend WithEvents btnQuickInk As FuturisticButton
    Friend WithEvents btnQuickSoft As FuturisticButton
    Friend WithEvents btnQuickAirbrush As FuturisticButton
    Friend WithEvents btnToolReset As FuturisticButton
    Friend WithEvents layersList As CheckedListBox
    Friend WithEvents txtLayerSearch As TextBox
    Friend WithEvents nudOpacity As NumericUpDown
    Friend WithEvents cboBlendMode As ComboBox
    Friend WithEvents nudBrushSize As NumericUpDown
    Friend WithEvents pnlPrimaryColor As Panel
    Friend WithEvents pnlSecondaryColor As Panel
    Friend WithEvents btnPrimaryColorToolbar As ToolStripButton
    Friend WithEvents btnSecondaryColorToolbar As ToolStripButton
    Friend WithEvents chkShapeFill As CheckBox
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents lblPointer As ToolStripStatusLabel
    Friend WithEvents lblZoom As ToolStripStatusLabel
    Friend WithEvents lblDocumentInfo As ToolStripStatusLabel

    Friend WithEvents rightTabs As FuturisticTabControl
    Friend WithEvents btnAddLayer As FuturisticButton
    Friend WithEvents btnDeleteLayer As FuturisticButton
    Friend WithEvents btnDuplicateLayer As FuturisticButton
    Friend WithEvents btnLayerUp As FuturisticButton
    Friend WithEvents btnLayerDown As FuturisticButton
    Friend WithEvents btnRenameLayer As FuturisticButton
    Friend WithEvents btnLockLayer As FuturisticButton
    Friend WithEvents btnLayerDetails As FuturisticButton
    Friend WithEvents trkNavigatorZoom As TrackBar
    Friend WithEvents lblNavigatorZoom As Label
    Friend WithEvents lstHistory As ListBox
    Friend WithEvents lstSnapshots As ListBox
    Friend WithEvents btnCreateSnapshot As FuturisticButton
    Friend WithEvents btnRestoreSnapshot As FuturisticButton
    Friend WithEvents lblLayerInfo As Label
    Friend WithEvents cboEffectCategory As ComboBox
    Friend WithEvents txtEffectSearch As TextBox
    Friend WithEvents lstEffects As ListBox
    Friend WithEvents btnApplyEffect As FuturisticButton
    Friend WithEvents nudBrushOpacity As NumericUpDown
    Friend WithEvents nudBrushHardness As NumericUpDown
    Friend WithEvents nudBrushSpacing As NumericUpDown
    Friend WithEvents chkRuleOfThirds As CheckBox
    Friend WithEvents chkGoldenRatio As CheckBox
    Friend WithEvents btnBrushEngine As FuturisticButton
    Friend WithEvents btnAssetLibrary As FuturisticButton
    Friend WithEvents btnProjectHealth As FuturisticButton
    Friend WithEvents autosaveTimer As Timer

    Friend WithEvents rootLayout As TableLayoutPanel
    Friend WithEvents toolsHost As Panel
    Friend WithEvents inspectorHost As Panel
    Friend WithEvents toolsDivider As Panel
    Friend WithEvents inspectorDivider As Panel

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            DisposeManagedResources()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.menuMain = New MenuStrip()
        Me.toolMain = New ToolStrip()
        Me.statusMain = New StatusStrip()
        Me.canvas = New CanvasControl()
        Me.toolsPanel = New FlowLayoutPanel() With {.WrapContents = True}
        Me.txtToolSearch = New TextBox()
        Me.btnQuickInk = New FuturisticButton()
        Me.btnQuickSoft = New FuturisticButton()
        Me.btnQuickAirbrush = New FuturisticButton()
        Me.btnToolReset = New FuturisticButton()
        Me.layersList = New CheckedListBox()
        Me.txtLayerSearch = New TextBox()
        Me.nudOpacity = New NumericUpDown()
        Me.cboBlendMode = New ComboBox()
        Me.nudBrushSize = New NumericUpDown()
        Me.pnlPrimaryColor = New Panel()
        Me.pnlSecondaryColor = New Panel()
        Me.btnPrimaryColorToolbar = New ToolStripButton()
        Me.btnSecondaryColorToolbar = New ToolStripButton()
        Me.chkShapeFill = New CheckBox()
        Me.lblStatus = New ToolStripStatusLabel()
        Me.lblPointer = New ToolStripStatusLabel()
        Me.lblZoom = New ToolStripStatusLabel()
        Me.lblDocumentInfo = New ToolStripStatusLabel()
        Me.rightTabs = New FuturisticTabControl()
        Me.btnAddLayer = New FuturisticButton()
        Me.btnDeleteLayer = New FuturisticButton()
        Me.btnDuplicateLayer = New FuturisticButton()
        Me.btnLayerUp = New FuturisticButton()
        Me.btnLayerDown = New FuturisticButton()
        Me.btnRenameLayer = New FuturisticButton()
        Me.btnLockLayer = New FuturisticButton()
        Me.btnLayerDetails = New FuturisticButton()
        Me.trkNavigatorZoom = New TrackBar()
        Me.lblNavigatorZoom = New Label()
        Me.lstHistory = New ListBox()
        Me.lstSnapshots = New ListBox()
        Me.btnCreateSnapshot = New FuturisticButton()
        Me.btnRestoreSnapshot = New FuturisticButton()
        Me.lblLayerInfo = New Label()
        Me.cboEffectCategory = New ComboBox()
        Me.txtEffectSearch = New TextBox()
        Me.lstEffects = New ListBox()
        Me.btnApplyEffect = New FuturisticButton()
        Me.nudBrushOpacity = New NumericUpDown()
        Me.nudBrushHardness = New NumericUpDown()
        Me.nudBrushSpacing = New NumericUpDown()
        Me.chkRuleOfThirds = New CheckBox()
        Me.chkGoldenRatio = New CheckBox()
        Me.btnBrushEngine = New FuturisticButton()
        Me.btnAssetLibrary = New FuturisticButton()
        Me.btnProjectHealth = New FuturisticButton()
        Me.autosaveTimer = New Timer(components)
        Me.rootLayout = New TableLayoutPanel()
        Me.toolsHost = New Panel()
        Me.inspectorHost = New Panel()
        Me.toolsDivider = New Panel()
        Me.inspectorDivider = New Panel()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.BackColor = Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = Drawing.Color.FromArgb(232, 239, 252)
        Me.AutoValidate = AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = AccessibleRole.Window
        ' Futuristic UI refresh: high contrast, modern neutral background, clearer controls.
        Me.BackColor = Drawing.Color.FromArgb(25, 27, 32)
        Me.ForeColor = Drawing.Color.FromArgb(238, 240, 245)
        Me.Font = New Drawing.Font("Segoe UI", 9.5!, FontStyle.Regular, GraphicsUnit.Point)
        Me.KeyPreview = True
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.MinimumSize = New Drawing.Size(900, 600)
        Me.ClientSize = New Drawing.Size(1600, 900)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.WindowState = FormWindowState.Maximized
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.Text = "SolveFen V929000000 • Ultra High Resolution Ultra Gold Intelligence Master FINAL"

        BuildMenu()
        BuildToolbar()
        BuildStatusBar()
        BuildToolPalette()
        BuildRightSidebar()
        BuildContextMenus()

        '
        'rootLayout
        '
        Me.rootLayout.Dock = DockStyle.Fill
        Me.rootLayout.ColumnCount = 5
        Me.rootLayout.RowCount = 1
        Me.rootLayout.Margin = New Padding(0)
        Me.rootLayout.Padding = New Padding(0)
        Me.rootLayout.BackColor = Me.BackColor
        Me.rootLayout.AutoScroll = False
        Me.rootLayout.GrowStyle = TableLayoutPanelGrowStyle.FixedSize
        Me.rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, DefaultToolsPanelLogical))
        Me.rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 8))
        Me.rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Me.rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 8))
        Me.rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, DefaultInspectorPanelLogical))
        Me.rootLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))

        '
        'toolsHost
        '
        Me.toolsHost.Dock = DockStyle.Fill
        Me.toolsHost.Margin = New Padding(0)
        Me.toolsHost.Padding = New Padding(7, 7, 6, 7)
        Me.toolsHost.BackColor = Drawing.Color.FromArgb(25, 28, 36)
        Me.toolsPanel.Dock = DockStyle.Fill
        Me.toolsPanel.Margin = New Padding(0)
        Me.toolsHost.Controls.Add(Me.toolsPanel)

        '
        'inspectorHost
        '
        Me.inspectorHost.Dock = DockStyle.Fill
        Me.inspectorHost.Margin = New Padding(0)
        Me.inspectorHost.Padding = New Padding(6, 7, 6, 7)
        Me.inspectorHost.BackColor = Drawing.Color.FromArgb(21, 24, 32)
        Me.rightTabs.Dock = DockStyle.Fill
        Me.rightTabs.Margin = New Padding(0)
        Me.rightTabs.MinimumSize = Drawing.Size.Empty
        Me.inspectorHost.Controls.Add(Me.rightTabs)

        '
        'toolsDivider
        '
        Me.toolsDivider.Dock = DockStyle.Fill
        Me.toolsDivider.Margin = New Padding(0)
        Me.toolsDivider.BackColor = Drawing.Color.FromArgb(55, 71, 98)
        Me.toolsDivider.Cursor = Cursors.VSplit
        Me.toolsDivider.TabStop = False
        Me.toolsDivider.AccessibleName = "Resize tools panel"

        '
        'inspectorDivider
        '
        Me.inspectorDivider.Dock = DockStyle.Fill
        Me.inspectorDivider.Margin = New Padding(0)
        Me.inspectorDivider.BackColor = Drawing.Color.FromArgb(55, 71, 98)
        Me.inspectorDivider.Cursor = Cursors.VSplit
        Me.inspectorDivider.TabStop = False
        Me.inspectorDivider.AccessibleName = "Resize inspector panel"

        '
        'canvas
        '
        Me.canvas.Dock = DockStyle.Fill
        Me.canvas.Margin = New Padding(4, 0, 4, 0)

        Me.rootLayout.Controls.Add(Me.toolsHost, 0, 0)
        Me.rootLayout.Controls.Add(Me.toolsDivider, 1, 0)
        Me.rootLayout.Controls.Add(Me.canvas, 2, 0)
        Me.rootLayout.Controls.Add(Me.inspectorDivider, 3, 0)
        Me.rootLayout.Controls.Add(Me.inspectorHost, 4, 0)

        Dim host As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 4,
            .Margin = New Padding(0),
            .Padding = New Padding(0),
            .BackColor = Me.BackColor
        }
        With host
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With

        Me.menuMain.Dock = DockStyle.Fill
        Me.toolMain.Dock = DockStyle.Fill
        Me.statusMain.Dock = DockStyle.Fill

        host.Controls.Add(Me.menuMain, 0, 0)
        host.Controls.Add(Me.toolMain, 0, 1)
        host.Controls.Add(Me.rootLayout, 0, 2)
        host.Controls.Add(Me.statusMain, 0, 3)
        Me.Controls.Add(host)
        Me.MainMenuStrip = Me.menuMain
        Me.HelpButton = False
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
        Me.AutoScroll = False

        Me.Tag = "PreserveNoAutoScroll"
        Me.AutoScrollMargin = New Drawing.Size(32, 32)
        Me.ResumeLayout(True)
        Me.PerformLayout()
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

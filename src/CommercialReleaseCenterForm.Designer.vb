Imports System.ComponentModel

Partial Public Class CommercialReleaseCenterForm
    Inherits CommercialFormBase
    Private components As IContainer

    Friend WithEvents lblScore As Label
    Friend WithEvents lblSummary As Label
    Friend WithEvents lblReleaseState As Label
    Friend WithEvents progressScore As ProgressBar
    Friend WithEvents listChecks As ListView
    Friend WithEvents chkVisibleLayers As CheckBox
    Friend WithEvents chkWebPack As CheckBox
    Friend WithEvents btnRun As FuturisticButton
    Friend WithEvents btnCopy As FuturisticButton
    Friend WithEvents btnSaveReport As FuturisticButton
    Friend WithEvents btnBuildPackage As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New Container()
        lblScore = New Label()
        lblSummary = New Label()
        lblReleaseState = New Label()
        progressScore = New ProgressBar()
        listChecks = New ListView()
        chkVisibleLayers = New CheckBox()
        chkWebPack = New CheckBox()
        btnRun = New FuturisticButton()
        btnCopy = New FuturisticButton()
        btnSaveReport = New FuturisticButton()
        btnBuildPackage = New FuturisticButton()
        btnClose = New FuturisticButton()

        Dim root As New TableLayoutPanel()
        root.Dock = DockStyle.Fill
        root.Padding = New Padding(24)
        root.ColumnCount = 1
        root.RowCount = 8
        root.BackColor = Color.Transparent
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim title As New Label()
        title.Text = "COMMERCIAL RELEASE CENTER"
        title.AutoSize = True
        title.Font = New Font("Segoe UI Semibold", 17.0F, FontStyle.Bold)
        title.ForeColor = Color.FromArgb(104, 224, 255)
        title.Margin = New Padding(0, 0, 0, 6)
        root.Controls.Add(title, 0, 0)

        Dim summaryIntro As New Label()
        summaryIntro.Text = "Preflight the active document, review release risks, and build a reproducible commercial package with native source, final renders, report, and checksums."
        summaryIntro.AutoSize = True
        summaryIntro.MaximumSize = New Size(1080, 0)
        summaryIntro.ForeColor = Color.FromArgb(190, 207, 234)
        summaryIntro.Margin = New Padding(0, 0, 0, 12)
        root.Controls.Add(summaryIntro, 0, 1)

        lblScore.AutoSize = True
        lblScore.Font = New Font("Segoe UI Semibold", 20.0F, FontStyle.Bold)
        lblScore.ForeColor = Color.FromArgb(95, 235, 188)
        lblScore.Margin = New Padding(0, 0, 0, 6)
        root.Controls.Add(lblScore, 0, 2)

        progressScore.Dock = DockStyle.Top
        progressScore.Height = 12
        progressScore.Minimum = 0
        progressScore.Maximum = 100
        progressScore.Margin = New Padding(0, 0, 0, 10)
        root.Controls.Add(progressScore, 0, 3)

        listChecks.Dock = DockStyle.Fill
        listChecks.View = View.Details
        listChecks.FullRowSelect = True
        listChecks.GridLines = True
        listChecks.HideSelection = False
        listChecks.MultiSelect = False
        listChecks.Columns.Add("Severity", 95)
        listChecks.Columns.Add("Check", 190)
        listChecks.Columns.Add("Details", 720)
        listChecks.Margin = New Padding(0, 4, 0, 10)
        root.Controls.Add(listChecks, 0, 4)

        lblSummary.AutoSize = True
        lblSummary.MaximumSize = New Size(1080, 0)
        lblSummary.ForeColor = Color.FromArgb(210, 220, 240)
        lblSummary.Margin = New Padding(0, 0, 0, 8)
        root.Controls.Add(lblSummary, 0, 5)

        Dim optionsFlow As New FlowLayoutPanel()
        optionsFlow.Dock = DockStyle.Fill
        optionsFlow.AutoSize = True
        optionsFlow.WrapContents = True
        optionsFlow.FlowDirection = FlowDirection.LeftToRight
        optionsFlow.Margin = New Padding(0, 0, 0, 10)
        chkVisibleLayers.Text = "Include visible-layer PNGs"
        chkVisibleLayers.Checked = True
        chkVisibleLayers.AutoSize = True
        chkWebPack.Text = "Include web export pack"
        chkWebPack.Checked = True
        chkWebPack.AutoSize = True
        optionsFlow.Controls.Add(chkVisibleLayers)
        optionsFlow.Controls.Add(chkWebPack)
        root.Controls.Add(optionsFlow, 0, 6)

        Dim footer As New TableLayoutPanel()
        footer.Dock = DockStyle.Fill
        footer.AutoSize = True
        footer.ColumnCount = 2
        footer.RowCount = 1
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        lblReleaseState.Text = "RUNNING PREFLIGHT..."
        lblReleaseState.AutoSize = True
        lblReleaseState.ForeColor = Color.FromArgb(165, 188, 225)
        lblReleaseState.Anchor = AnchorStyles.Left
        footer.Controls.Add(lblReleaseState, 0, 0)

        Dim actionFlow As New FlowLayoutPanel()
        actionFlow.AutoSize = True
        actionFlow.WrapContents = True
        actionFlow.FlowDirection = FlowDirection.RightToLeft

        btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.OK
        btnClose.MinimumSize = New Size(92, 42)

        btnCopy.Text = "Copy Report"
        btnCopy.MinimumSize = New Size(112, 42)

        btnSaveReport.Text = "Save Report"
        btnSaveReport.MinimumSize = New Size(112, 42)

        btnRun.Text = "Run Again"
        btnRun.Role = FuturisticButtonRole.Secondary
        btnRun.MinimumSize = New Size(108, 42)

        btnBuildPackage.Text = "Build Commercial Package"
        btnBuildPackage.Role = FuturisticButtonRole.Success
        btnBuildPackage.MinimumSize = New Size(190, 42)

        actionFlow.Controls.Add(btnClose)
        actionFlow.Controls.Add(btnBuildPackage)
        actionFlow.Controls.Add(btnSaveReport)
        actionFlow.Controls.Add(btnCopy)
        actionFlow.Controls.Add(btnRun)
        footer.Controls.Add(actionFlow, 1, 0)
        root.Controls.Add(footer, 0, 7)

        MyBase.AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        MyBase.AutoScaleMode = AutoScaleMode.Dpi
        Me.AutoValidate = AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = AccessibleRole.Window
        Me.KeyPreview = True
        Me.AutoScroll = True
        Me.AutoScrollMargin = New Size(28, 28)
        Me.AutoScrollMinSize = New Size(720, 480)
        Me.BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = Color.FromArgb(232, 239, 252)
        Me.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        Me.ClientSize = New Size(1120, 760)
        Me.MinimumSize = New Size(760, 540)
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Text = "Commercial Release Center • V929000000"
        Me.AcceptButton = btnClose
        Me.Controls.Add(root)
        Me.HelpButton = False
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

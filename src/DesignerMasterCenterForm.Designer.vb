<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DesignerMasterCenterForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents lblSummary As Label
    Friend WithEvents lstIssues As ListView
    Friend WithEvents txtReport As TextBox
    Friend WithEvents btnRefresh As FuturisticButton
    Friend WithEvents btnRepair As FuturisticButton
    Friend WithEvents btnCopy As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        lblTitle = New Label()
        lblSubtitle = New Label()
        lblSummary = New Label()
        lstIssues = New ListView()
        txtReport = New TextBox()
        btnRefresh = New FuturisticButton()
        btnRepair = New FuturisticButton()
        btnCopy = New FuturisticButton()
        btnClose = New FuturisticButton()
        SuspendLayout()

        Dim rootLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 6,
            .Padding = New Padding(22),
            .BackColor = Color.FromArgb(10, 14, 25)
        }
        rootLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 58.0F))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 42.0F))
        rootLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        lblTitle.Text = "ULTRA HIGH RESOLUTION DESIGNER MASTER CENTER"
        lblTitle.AutoSize = True
        lblTitle.Font = New Font("Segoe UI Semibold", 18.0F, FontStyle.Bold, GraphicsUnit.Point)
        lblTitle.ForeColor = Color.FromArgb(114, 224, 255)
        lblTitle.Margin = New Padding(0, 0, 0, 4)
        lblTitle.MaximumSize = New Size(1000, 0)
        rootLayout.Controls.Add(lblTitle, 0, 0)

        lblSubtitle.Text = "Runtime preflight for current windows plus the V929000000 future-form commercial contract. Repair reflows open forms without modifying image documents."
        lblSubtitle.AutoSize = True
        lblSubtitle.MaximumSize = New Size(1000, 0)
        lblSubtitle.ForeColor = Color.FromArgb(196, 212, 238)
        lblSubtitle.Margin = New Padding(0, 0, 0, 12)
        rootLayout.Controls.Add(lblSubtitle, 0, 1)

        lblSummary.Text = "Designer audit ready."
        lblSummary.AutoSize = True
        lblSummary.Font = New Font("Segoe UI Semibold", 10.5F, FontStyle.Bold, GraphicsUnit.Point)
        lblSummary.ForeColor = Color.FromArgb(255, 214, 111)
        lblSummary.Margin = New Padding(0, 0, 0, 10)
        rootLayout.Controls.Add(lblSummary, 0, 2)

        lstIssues.Dock = DockStyle.Fill
        lstIssues.View = View.Details
        lstIssues.FullRowSelect = True
        lstIssues.GridLines = False
        lstIssues.HideSelection = False
        lstIssues.Columns.Add("Severity", 110)
        lstIssues.Columns.Add("Form", 180)
        lstIssues.Columns.Add("Control", 190)
        lstIssues.Columns.Add("Finding", 520)
        lstIssues.Margin = New Padding(0, 0, 0, 10)
        rootLayout.Controls.Add(lstIssues, 0, 3)

        txtReport.Dock = DockStyle.Fill
        txtReport.Multiline = True
        txtReport.ReadOnly = True
        txtReport.ScrollBars = ScrollBars.Both
        txtReport.WordWrap = False
        txtReport.Font = New Font("Consolas", 9.0F, FontStyle.Regular, GraphicsUnit.Point)
        txtReport.Margin = New Padding(0, 0, 0, 10)
        rootLayout.Controls.Add(txtReport, 0, 4)

        Dim buttonStrip As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink,
            .FlowDirection = FlowDirection.RightToLeft,
            .WrapContents = True,
            .Padding = New Padding(0, 8, 0, 0)
        }

        btnClose.Text = "Close"
        btnClose.MinimumSize = New Size(100, 44)

        btnCopy.Text = "Copy Report"
        btnCopy.MinimumSize = New Size(120, 44)

        btnRepair.Text = "Repair / Reflow Open Forms"
        btnRepair.MinimumSize = New Size(200, 44)
        btnRepair.Role = FuturisticButtonRole.Primary

        btnRefresh.Text = "Run Preflight"
        btnRefresh.MinimumSize = New Size(130, 44)

        buttonStrip.Controls.Add(btnClose)
        buttonStrip.Controls.Add(btnCopy)
        buttonStrip.Controls.Add(btnRepair)
        buttonStrip.Controls.Add(btnRefresh)
        rootLayout.Controls.Add(buttonStrip, 0, 5)

        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        AutoValidate = Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(32, 32)
        AutoScrollMinSize = New Size(520, 420)
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(1100, 760)
        MinimumSize = New Size(720, 520)
        Controls.Add(rootLayout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "V929000000 Ultra High Resolution Designer Master Center"

        KeyPreview = True
        DoubleBuffered = True
        ResizeRedraw = True
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)
        PerformLayout()
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

Partial Class RecoveryCenterForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstRecovery As System.Windows.Forms.ListView
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents btnOpen As FuturisticButton
    Friend WithEvents btnRefresh As FuturisticButton
    Friend WithEvents btnDelete As FuturisticButton
    Friend WithEvents btnOpenFolder As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        lstRecovery = New System.Windows.Forms.ListView()
        lblSummary = New System.Windows.Forms.Label()
        btnOpen = New FuturisticButton()
        btnRefresh = New FuturisticButton()
        btnDelete = New FuturisticButton()
        btnOpenFolder = New FuturisticButton()
        btnCancel = New FuturisticButton()
        SuspendLayout()

        Dim root As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(20),
            .ColumnCount = 1,
            .RowCount = 4,
            .BackColor = Color.FromArgb(29, 31, 37)
        }
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With

        Dim title As New Label() With {
            .Text = "RECOVERY CENTER",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 16, FontStyle.Bold),
            .ForeColor = Color.White,
            .Margin = New Padding(0, 0, 0, 6)
        }
        root.Controls.Add(title, 0, 0)

        lblSummary.Text = "Recovery copies protect unsaved work after crashes or power loss."
        lblSummary.AutoSize = True
        lblSummary.ForeColor = Color.FromArgb(195, 202, 215)
        lblSummary.Margin = New Padding(0, 0, 0, 12)
        root.Controls.Add(lblSummary, 0, 1)

        lstRecovery.Dock = DockStyle.Fill
        lstRecovery.View = View.Details
        lstRecovery.FullRowSelect = True
        lstRecovery.MultiSelect = False
        lstRecovery.HideSelection = False
        lstRecovery.GridLines = True
        lstRecovery.BackColor = Color.FromArgb(24, 26, 31)
        lstRecovery.ForeColor = Color.White
        lstRecovery.Columns.Add("Recovery Copy", 330)
        lstRecovery.Columns.Add("Modified", 180)
        lstRecovery.Columns.Add("Size", 110)
        root.Controls.Add(lstRecovery, 0, 2)

        Dim buttonPanel As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .WrapContents = True,
            .FlowDirection = FlowDirection.LeftToRight,
            .Padding = New Padding(0, 12, 0, 0)
        }
        For Each button In {btnOpen, btnRefresh, btnDelete, btnOpenFolder, btnCancel}
            button.AutoSize = True
            button.MinimumSize = New Size(110, 36)
            button.Margin = New Padding(0, 0, 8, 0)
        Next
        btnOpen.Text = "Open Recovery"
        btnRefresh.Text = "Refresh"
        btnDelete.Text = "Delete"
        btnOpenFolder.Text = "Open Folder"
        btnCancel.Text = "Close"
        btnCancel.DialogResult = DialogResult.Cancel
        buttonPanel.Controls.AddRange({btnOpen, btnRefresh, btnDelete, btnOpenFolder, btnCancel})
        root.Controls.Add(buttonPanel, 0, 3)

        AcceptButton = btnOpen
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(320, 150)
        BackColor = root.BackColor
        ForeColor = Color.White
        ClientSize = New Size(800, 560)
        MinimumSize = New Size(600, 440)
        Controls.Add(root)
        DoubleBuffered = True
        ResizeRedraw = True
        Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        ShowIcon = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Dravoto Recovery Center"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

Partial Class CompareSavedForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblLeft As Label
    Friend WithEvents lblRight As Label
    Friend WithEvents picCurrent As PictureBox
    Friend WithEvents picReference As PictureBox
    Friend WithEvents btnDifference As FuturisticButton
    Friend WithEvents btnSwap As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Me.lblLeft = New Label()
        Me.lblRight = New Label()
        Me.picCurrent = New PictureBox()
        Me.picReference = New PictureBox()
        Me.btnDifference = New FuturisticButton()
        Me.btnSwap = New FuturisticButton()
        Me.btnClose = New FuturisticButton()

        Dim root As New TableLayoutPanel()
        root.Dock = DockStyle.Fill
        root.Padding = New Padding(20)
        root.ColumnCount = 2
        root.RowCount = 4
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim title As New Label()
        title.Text = "SAVED VERSION COMPARE STUDIO"
        title.AutoSize = True
        title.Font = New Font("Segoe UI Semibold", 16.0F, FontStyle.Bold)
        title.ForeColor = Color.FromArgb(104, 224, 255)
        title.Margin = New Padding(0, 0, 0, 12)
        root.SetColumnSpan(title, 2)
        root.Controls.Add(title, 0, 0)

        lblLeft.AutoSize = True
        lblLeft.Font = New Font("Segoe UI Semibold", 10.0F, FontStyle.Bold)
        lblLeft.ForeColor = Color.FromArgb(95, 235, 188)
        lblLeft.Margin = New Padding(0, 0, 8, 6)
        root.Controls.Add(lblLeft, 0, 1)

        lblRight.AutoSize = True
        lblRight.Font = New Font("Segoe UI Semibold", 10.0F, FontStyle.Bold)
        lblRight.ForeColor = Color.FromArgb(189, 156, 255)
        lblRight.Margin = New Padding(8, 0, 0, 6)
        root.Controls.Add(lblRight, 1, 1)

        picCurrent.Dock = DockStyle.Fill
        picCurrent.SizeMode = PictureBoxSizeMode.Zoom
        picCurrent.BackColor = Color.FromArgb(18, 22, 32)
        picCurrent.BorderStyle = BorderStyle.FixedSingle
        picCurrent.Margin = New Padding(0, 0, 8, 8)
        root.Controls.Add(picCurrent, 0, 2)

        picReference.Dock = DockStyle.Fill
        picReference.SizeMode = PictureBoxSizeMode.Zoom
        picReference.BackColor = Color.FromArgb(18, 22, 32)
        picReference.BorderStyle = BorderStyle.FixedSingle
        picReference.Margin = New Padding(8, 0, 0, 8)
        root.Controls.Add(picReference, 1, 2)

        Dim actions As New FlowLayoutPanel()
        actions.Dock = DockStyle.Fill
        actions.AutoSize = True
        actions.FlowDirection = FlowDirection.RightToLeft
        actions.WrapContents = True
        btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.OK
        btnClose.MinimumSize = New Size(92, 42)
        btnSwap.Text = "Swap Views"
        btnSwap.MinimumSize = New Size(108, 42)
        btnDifference.Text = "Show Difference"
        btnDifference.Role = FuturisticButtonRole.Primary
        btnDifference.MinimumSize = New Size(138, 42)
        actions.Controls.Add(btnClose)
        actions.Controls.Add(btnDifference)
        actions.Controls.Add(btnSwap)
        root.SetColumnSpan(actions, 2)
        root.Controls.Add(actions, 0, 3)

        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        KeyPreview = True
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(720, 460)
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(1180, 760)
        MinimumSize = New Size(760, 520)
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = True
        MinimizeBox = False
        Text = "Saved Version Compare Studio"
        AcceptButton = btnClose
        Controls.Add(root)
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

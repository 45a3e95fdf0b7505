Partial Class StudioHubForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSearch As TextBox
    Friend WithEvents cboCategory As ComboBox
    Friend WithEvents listStudios As ListView
    Friend WithEvents lblCount As Label
    Friend WithEvents lblSelection As Label
    Friend WithEvents btnLaunch As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        txtSearch = New TextBox()
        cboCategory = New ComboBox()
        listStudios = New ListView()
        lblCount = New Label()
        lblSelection = New Label()
        btnLaunch = New FuturisticButton()
        btnClose = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 6,
            .Padding = New Padding(22),
            .BackColor = Color.FromArgb(10, 14, 25)
        }
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With

        Dim title As New Label() With {.Text = "FLAGSHIP STUDIO HUB", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 16.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(112, 224, 255), .Margin = New Padding(0, 0, 0, 4)}
        Dim subtitle As New Label() With {.Text = "Search the complete editor command catalog from one flagship launcher. Categories mirror the application's menu architecture.", .AutoSize = True, .MaximumSize = New Size(920, 0), .ForeColor = Color.FromArgb(188, 203, 228), .Margin = New Padding(0, 0, 0, 14)}
        root.Controls.Add(title, 0, 0)
        root.Controls.Add(subtitle, 0, 1)

        Dim filterRow As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .ColumnCount = 2, .RowCount = 1, .Margin = New Padding(0, 0, 0, 12)}
        With filterRow
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 68.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 32.0F))
        End With
        txtSearch.Dock = DockStyle.Fill
        txtSearch.Font = New Font("Segoe UI", 10.5F)
        txtSearch.Margin = New Padding(0, 0, 10, 0)
        cboCategory.Dock = DockStyle.Fill
        cboCategory.DropDownStyle = ComboBoxStyle.DropDownList
        filterRow.Controls.Add(txtSearch, 0, 0)
        filterRow.Controls.Add(cboCategory, 1, 0)
        root.Controls.Add(filterRow, 0, 2)

        listStudios.Dock = DockStyle.Fill
        listStudios.View = View.Details
        listStudios.FullRowSelect = True
        listStudios.HideSelection = False
        listStudios.MultiSelect = False
        listStudios.GridLines = False
        listStudios.BorderStyle = BorderStyle.FixedSingle
        listStudios.Columns.Add("Area", 220)
        listStudios.Columns.Add("Studio / Command", 620)
        root.Controls.Add(listStudios, 0, 3)

        Dim selectionCard As New FuturisticCardPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .Padding = New Padding(12), .Margin = New Padding(0, 12, 0, 0)}
        Dim selectionLayout As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .RowCount = 2, .BackColor = Color.Transparent}
        lblSelection.AutoSize = True
        lblSelection.ForeColor = Color.FromArgb(232, 239, 252)
        lblCount.AutoSize = True
        lblCount.ForeColor = Color.FromArgb(148, 207, 238)
        lblCount.Margin = New Padding(0, 5, 0, 0)
        selectionLayout.Controls.Add(lblSelection, 0, 0)
        selectionLayout.Controls.Add(lblCount, 0, 1)
        selectionCard.Controls.Add(selectionLayout)
        root.Controls.Add(selectionCard, 0, 4)

        Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True, .Padding = New Padding(0, 14, 0, 0)}
        btnLaunch.Text = "Launch Selected"
        btnLaunch.Role = FuturisticButtonRole.Primary
        btnLaunch.MinimumSize = New Size(150, 42)
        btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.Cancel
        btnClose.MinimumSize = New Size(96, 42)
        buttons.Controls.Add(btnClose)
        buttons.Controls.Add(btnLaunch)
        root.Controls.Add(buttons, 0, 5)

        AcceptButton = btnLaunch
        CancelButton = btnClose
        Controls.Add(root)

        ClientSize = New Size(980, 700)
        MinimumSize = New Size(720, 520)

        AutoScaleDimensions = New Drawing.SizeF(96, 96)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Drawing.Size(28, 28)
        AutoScrollMinSize = New Drawing.Size(680, 480)
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        KeyPreview = True
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MinimizeBox = False
        MaximizeBox = True
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        Text = "V929000000 High Resolution Gold Intelligence Studio Hub"
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub

End Class

Imports System.Drawing

Partial Public Class GuideManagerForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cboOrientation As ComboBox
    Friend WithEvents nudPosition As NumericUpDown
    Friend WithEvents txtGuideName As TextBox
    Friend WithEvents lstGuides As ListBox
    Friend WithEvents btnAddGuide As FuturisticButton
    Friend WithEvents btnRemoveGuide As FuturisticButton
    Friend WithEvents btnClearGuides As FuturisticButton
    Friend WithEvents btnCenterGuides As FuturisticButton
    Friend WithEvents btnThirdsGuides As FuturisticButton
    Friend WithEvents btnGoldenGuides As FuturisticButton
    Friend WithEvents btnOK As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton
    Friend WithEvents lblRange As Label
    Friend WithEvents lblCount As Label

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        cboOrientation = New ComboBox()
        nudPosition = New NumericUpDown()
        txtGuideName = New TextBox()
        lstGuides = New ListBox()
        btnAddGuide = New FuturisticButton()
        btnRemoveGuide = New FuturisticButton()
        btnClearGuides = New FuturisticButton()
        btnCenterGuides = New FuturisticButton()
        btnThirdsGuides = New FuturisticButton()
        btnGoldenGuides = New FuturisticButton()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()
        lblRange = New Label()
        lblCount = New Label()
        CType(nudPosition, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(596, 436)
        BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(25, Byte), Integer))
        ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(252, Byte), Integer))
        Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        ClientSize = New System.Drawing.Size(840, 620)
        MinimumSize = New System.Drawing.Size(620, 470)
        MaximizeBox = True
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MinimizeBox = False
        FormBorderStyle = FormBorderStyle.Sizable
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        Text = "Reliability Flagship Guide Manager"
        Dim root As New TableLayoutPanel With {
                .Dock = DockStyle.Fill,
                .ColumnCount = 1,
                .RowCount = 5,
                .Padding = New Padding(18),
                .BackColor = Color.Transparent
        }
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim titleLabel As New Label With {
                .Text = "OMNIFRAME CUSTOM GUIDES",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 14, FontStyle.Bold),
                .ForeColor = Color.FromArgb(103, 229, 255),
                .Margin = New Padding(0, 0, 0, 6)
        }
        root.Controls.Add(titleLabel, 0, 0)
        Dim formLayout As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 4, .Margin = New Padding(0, 8, 0, 12)}
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 28.0F))
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 22.0F))
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 34.0F))
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.0F))
        cboOrientation.DropDownStyle = ComboBoxStyle.DropDownList
        cboOrientation.Dock = DockStyle.Fill
        nudPosition.Minimum = 0D
        nudPosition.Maximum = 32768D
        nudPosition.Dock = DockStyle.Fill
        txtGuideName.Dock = DockStyle.Fill
        btnAddGuide.Text = "Add"
        btnAddGuide.Role = FuturisticButtonRole.Primary
        btnAddGuide.Dock = DockStyle.Fill
        btnAddGuide.MinimumSize = New Size(88, 38)
        formLayout.Controls.Add(cboOrientation, 0, 0)
        formLayout.Controls.Add(nudPosition, 1, 0)
        formLayout.Controls.Add(txtGuideName, 2, 0)
        formLayout.Controls.Add(btnAddGuide, 3, 0)
        root.Controls.Add(formLayout, 0, 1)
        lstGuides.Dock = DockStyle.Fill
        lstGuides.IntegralHeight = False
        root.Controls.Add(lstGuides, 0, 2)
        Dim actionPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 8, 0, 8)}
        btnRemoveGuide.Text = "Remove Selected"
        btnRemoveGuide.Role = FuturisticButtonRole.Danger
        btnRemoveGuide.MinimumSize = New Size(145, 40)
        btnClearGuides.Text = "Clear All"
        btnClearGuides.Role = FuturisticButtonRole.Neutral
        btnClearGuides.MinimumSize = New Size(110, 40)
        btnCenterGuides.Text = "Center Pair"
        btnCenterGuides.Role = FuturisticButtonRole.Success
        btnCenterGuides.MinimumSize = New Size(120, 40)
        btnThirdsGuides.Text = "Rule of Thirds"
        btnThirdsGuides.Role = FuturisticButtonRole.Secondary
        btnThirdsGuides.MinimumSize = New Size(130, 40)
        btnGoldenGuides.Text = "Golden Ratio"
        btnGoldenGuides.Role = FuturisticButtonRole.Secondary
        btnGoldenGuides.MinimumSize = New Size(130, 40)
        actionPanel.Controls.AddRange({btnRemoveGuide, btnClearGuides, btnCenterGuides, btnThirdsGuides, btnGoldenGuides})
        root.Controls.Add(actionPanel, 0, 3)
        Dim footer As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .ColumnCount = 3}
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        Dim rangePanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
        lblRange.AutoSize = True
        lblRange.ForeColor = Color.FromArgb(185, 201, 226)
        lblCount.AutoSize = True
        lblCount.ForeColor = Color.FromArgb(142, 169, 210)
        rangePanel.Controls.Add(lblRange)
        rangePanel.Controls.Add(lblCount)
        btnOK.Text = "Apply Guides"
        btnOK.Role = FuturisticButtonRole.Primary
        btnOK.DialogResult = DialogResult.OK
        btnOK.MinimumSize = New Size(132, 42)
        btnCancel.Text = "Cancel"
        btnCancel.Role = FuturisticButtonRole.Neutral
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(110, 48)
        footer.Controls.Add(rangePanel, 0, 0)
        footer.Controls.Add(btnOK, 1, 0)
        footer.Controls.Add(btnCancel, 2, 0)
        root.Controls.Add(footer, 0, 4)
        Controls.Add(root)
        AcceptButton = btnOK
        CancelButton = btnCancel
        CType(nudPosition, ComponentModel.ISupportInitialize).EndInit()
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

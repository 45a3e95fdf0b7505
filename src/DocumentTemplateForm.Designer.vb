Partial Class DocumentTemplateForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lstTemplates As ListBox
    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents cboBackground As ComboBox
    Friend WithEvents lblTemplateTitle As Label
    Friend WithEvents lblDescription As Label
    Friend WithEvents lblDimensions As Label
    Friend WithEvents btnCreate As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        lstTemplates = New ListBox
        nudWidth = New NumericUpDown
        nudHeight = New NumericUpDown
        cboBackground = New ComboBox
        lblTemplateTitle = New Label
        lblDescription = New Label
        lblDimensions = New Label
        btnCreate = New FuturisticButton
        btnCancel = New FuturisticButton
        CType(nudWidth, ComponentModel.ISupportInitialize).BeginInit()
        CType(nudHeight, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        Dim root As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 3, .Padding = New Padding(20), .BackColor = Color.Transparent}
        With root
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With
        Dim eyebrow As New Label With {.Text = "NEW DOCUMENT TEMPLATE CENTER", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(94, 224, 255), .Margin = New Padding(0, 0, 0, 14)}
        root.Controls.Add(eyebrow, 0, 0)
        Dim bodyHost As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 1, .BackColor = Color.Transparent}
        With bodyHost
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))
        End With
        lstTemplates.Dock = DockStyle.Fill : lstTemplates.IntegralHeight = False : lstTemplates.Margin = New Padding(0, 0, 12, 0)
        bodyHost.Controls.Add(lstTemplates, 0, 0)
        Dim detailsCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(16), .Margin = New Padding(0)}
        Dim details As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 7, .BackColor = Color.Transparent}
        With details
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 140.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        End With
        lblTemplateTitle.AutoSize = True : lblTemplateTitle.Font = New Font("Segoe UI Semibold", 16.0F, FontStyle.Bold) : lblTemplateTitle.ForeColor = Color.FromArgb(218, 231, 252)
        details.SetColumnSpan(lblTemplateTitle, 2)
        details.Controls.Add(lblTemplateTitle, 0, 0)
        lblDescription.AutoSize = True : lblDescription.MaximumSize = New Size(520, 0) : lblDescription.ForeColor = Color.FromArgb(174, 191, 218) : lblDescription.Margin = New Padding(0, 4, 0, 12)
        details.SetColumnSpan(lblDescription, 2)
        details.Controls.Add(lblDescription, 0, 1)
        lblDimensions.AutoSize = True : lblDimensions.ForeColor = Color.FromArgb(108, 224, 255) : lblDimensions.Font = New Font("Segoe UI Semibold", 10.0F, FontStyle.Bold) : lblDimensions.Margin = New Padding(0, 0, 0, 16)
        details.SetColumnSpan(lblDimensions, 2)
        details.Controls.Add(lblDimensions, 0, 2)
        details.Controls.Add(New Label With {.Text = "Width", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 3)
        nudWidth.Minimum = 16 : nudWidth.Maximum = 32768 : nudWidth.Dock = DockStyle.Fill
        details.Controls.Add(nudWidth, 1, 3)
        details.Controls.Add(New Label With {.Text = "Height", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(0, 9, 0, 0)}, 0, 4)
        nudHeight.Minimum = 16 : nudHeight.Maximum = 32768 : nudHeight.Dock = DockStyle.Fill : nudHeight.Margin = New Padding(3, 9, 3, 0)
        details.Controls.Add(nudHeight, 1, 4)
        details.Controls.Add(New Label With {.Text = "Background", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(0, 9, 0, 0)}, 0, 5)
        cboBackground.Dock = DockStyle.Fill : cboBackground.DropDownStyle = ComboBoxStyle.DropDownList : cboBackground.Margin = New Padding(3, 9, 3, 0)
        details.Controls.Add(cboBackground, 1, 5)
        Dim helpLabel As New Label With {.Text = "Choose a production preset, then fine-tune width, height, and background before creating the document.", .AutoSize = True, .MaximumSize = New Size(520, 0), .ForeColor = Color.FromArgb(148, 165, 194), .Margin = New Padding(0, 18, 0, 0)}
        details.SetColumnSpan(helpLabel, 2)
        details.Controls.Add(helpLabel, 0, 6)
        detailsCard.Controls.Add(details)
        bodyHost.Controls.Add(detailsCard, 1, 0)
        root.Controls.Add(bodyHost, 0, 1)
        Dim actionHost As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True, .Padding = New Padding(0, 14, 0, 0)}
        btnCreate.Text = "Create Document" : btnCreate.Role = FuturisticButtonRole.Primary : btnCreate.DialogResult = DialogResult.OK : btnCreate.MinimumSize = New Size(150, 42)
        btnCancel.Text = "Cancel" : btnCancel.Role = FuturisticButtonRole.Neutral : btnCancel.DialogResult = DialogResult.Cancel : btnCancel.MinimumSize = New Size(110, 48)
        actionHost.Controls.Add(btnCancel)
        actionHost.Controls.Add(btnCreate)
        root.Controls.Add(actionHost, 0, 2)
        AcceptButton = btnCreate : CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0F, 96.0F) : AutoScaleMode = AutoScaleMode.Dpi : KeyPreview = True : AutoValidate = AutoValidate.EnablePreventFocusChange : AccessibleRole = AccessibleRole.Window : AutoScroll = True : AutoScrollMargin = New Size(28, 28) : AutoScrollMinSize = New Size(720, 500)
        BackColor = Color.FromArgb(10, 14, 25) : ForeColor = Color.FromArgb(232, 239, 252) : Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(900, 640) : MinimumSize = New Size(720, 520) : DoubleBuffered = True : ResizeRedraw = True : FormBorderStyle = FormBorderStyle.Sizable : MaximizeBox = True : MinimizeBox = False : ShowInTaskbar = False : SizeGripStyle = SizeGripStyle.Show : StartPosition = FormStartPosition.CenterParent
        Text = "New Document Template Center • Reliability Flagship"
        Controls.Add(root)
        CType(nudWidth, ComponentModel.ISupportInitialize).EndInit()
        CType(nudHeight, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(True) : PerformLayout()
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

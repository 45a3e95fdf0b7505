Partial Class LayerBatchRenameForm
    Inherits CommercialFormBase

    Friend WithEvents cboMode As ComboBox
    Friend WithEvents txtFind As TextBox
    Friend WithEvents txtReplace As TextBox
    Friend WithEvents txtPrefix As TextBox
    Friend WithEvents txtSuffix As TextBox
    Friend WithEvents txtBaseName As TextBox
    Friend WithEvents nudStart As NumericUpDown
    Friend WithEvents nudDigits As NumericUpDown
    Friend WithEvents chkVisibleOnly As CheckBox
    Friend WithEvents listPreview As ListView
    Friend WithEvents lblSummary As Label
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New Global.System.ComponentModel.Container()
        cboMode = New ComboBox()
        txtFind = New TextBox()
        txtReplace = New TextBox()
        txtPrefix = New TextBox()
        txtSuffix = New TextBox()
        txtBaseName = New TextBox()
        nudStart = New NumericUpDown()
        nudDigits = New NumericUpDown()
        chkVisibleOnly = New CheckBox()
        listPreview = New ListView()
        lblSummary = New Label()
        btnApply = New FuturisticButton()
        btnCancel = New FuturisticButton()
        Dim root As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 7,
            .Padding = New Padding(24),
            .BackColor = Drawing.Color.FromArgb(10, 14, 25)
        }
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim title As New Label With {
            .Text = "LAYER BATCH RENAME STUDIO",
            .AutoSize = True,
            .Font = New Drawing.Font("Segoe UI Semibold", 17.0F, Drawing.FontStyle.Bold),
            .ForeColor = Drawing.Color.FromArgb(104, 225, 255),
            .Margin = New Padding(0, 0, 0, 4)
        }
        Dim subtitle As New Label With {
            .Text = "Rename large layer stacks with live preview, visibility-aware processing, and collision-safe names.",
            .AutoSize = True,
            .MaximumSize = New Drawing.Size(940, 0),
            .ForeColor = Drawing.Color.FromArgb(187, 204, 230),
            .Margin = New Padding(0, 0, 0, 16)
        }
        root.Controls.Add(title, 0, 0)
        root.Controls.Add(subtitle, 0, 1)

        Dim optionsCard As New FuturisticCardPanel With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .Padding = New Padding(16),
            .Margin = New Padding(0, 0, 0, 14)
        }
        Dim optionsTable As New TableLayoutPanel With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 4,
            .RowCount = 4,
            .BackColor = Drawing.Color.Transparent
        }
        optionsTable.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        optionsTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        optionsTable.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        optionsTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))

        optionsTable.Controls.Add(New Label With {.Text = "Mode", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 0, 0)
        cboMode.Dock = DockStyle.Fill
        cboMode.DropDownStyle = ComboBoxStyle.DropDownList
        cboMode.Margin = New Padding(0, 4, 14, 4)
        optionsTable.Controls.Add(cboMode, 1, 0)
        chkVisibleOnly.Text = "Visible layers only"
        chkVisibleOnly.AutoSize = True
        chkVisibleOnly.Anchor = AnchorStyles.Left
        chkVisibleOnly.Margin = New Padding(0, 8, 0, 8)
        optionsTable.SetColumnSpan(chkVisibleOnly, 2)
        optionsTable.Controls.Add(chkVisibleOnly, 2, 0)

        optionsTable.Controls.Add(New Label With {.Text = "Find", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 0, 1)
        txtFind.Dock = DockStyle.Fill
        txtFind.Margin = New Padding(0, 4, 14, 4)
        optionsTable.Controls.Add(txtFind, 1, 1)
        optionsTable.Controls.Add(New Label With {.Text = "Replace", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 2, 1)
        txtReplace.Dock = DockStyle.Fill
        txtReplace.Margin = New Padding(0, 4, 0, 4)
        optionsTable.Controls.Add(txtReplace, 3, 1)

        optionsTable.Controls.Add(New Label With {.Text = "Prefix", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 0, 2)
        txtPrefix.Dock = DockStyle.Fill
        txtPrefix.Margin = New Padding(0, 4, 14, 4)
        optionsTable.Controls.Add(txtPrefix, 1, 2)
        optionsTable.Controls.Add(New Label With {.Text = "Suffix", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 2, 2)
        txtSuffix.Dock = DockStyle.Fill
        txtSuffix.Margin = New Padding(0, 4, 0, 4)
        optionsTable.Controls.Add(txtSuffix, 3, 2)

        optionsTable.Controls.Add(New Label With {.Text = "Base name", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 10, 8)}, 0, 3)
        txtBaseName.Dock = DockStyle.Fill
        txtBaseName.Margin = New Padding(0, 4, 14, 4)
        optionsTable.Controls.Add(txtBaseName, 1, 3)
        Dim numberingFlow As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .ColumnCount = 4,
            .RowCount = 1,
            .Margin = New Padding(0)
        }
        numberingFlow.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        numberingFlow.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        numberingFlow.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        numberingFlow.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        numberingFlow.Controls.Add(New Label With {.Text = "Start", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 8, 8, 8)}, 0, 0)
        nudStart.Minimum = 0
        nudStart.Maximum = 999999
        nudStart.Dock = DockStyle.Fill
        numberingFlow.Controls.Add(nudStart, 1, 0)
        numberingFlow.Controls.Add(New Label With {.Text = "Digits", .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(10, 8, 8, 8)}, 2, 0)
        nudDigits.Minimum = 1
        nudDigits.Maximum = 6
        nudDigits.Dock = DockStyle.Fill
        numberingFlow.Controls.Add(nudDigits, 3, 0)
        optionsTable.Controls.Add(numberingFlow, 2, 3)
        optionsTable.SetColumnSpan(numberingFlow, 2)
        optionsCard.Controls.Add(optionsTable)
        root.Controls.Add(optionsCard, 0, 2)

        Dim previewTitle As New Label With {.Text = "LIVE PREVIEW", .AutoSize = True, .Font = New Drawing.Font("Segoe UI Semibold", 10.0F, Drawing.FontStyle.Bold), .ForeColor = Drawing.Color.FromArgb(145, 218, 255), .Margin = New Padding(0, 0, 0, 8)}
        root.Controls.Add(previewTitle, 0, 3)

        listPreview.Dock = DockStyle.Fill
        listPreview.View = View.Details
        listPreview.FullRowSelect = True
        listPreview.HideSelection = False
        listPreview.MultiSelect = False
        listPreview.Columns.Add("Current Name", 330)
        listPreview.Columns.Add("New Name", 430)
        listPreview.Columns.Add("State", 120)
        root.Controls.Add(listPreview, 0, 4)

        lblSummary.AutoSize = True
        lblSummary.ForeColor = Drawing.Color.FromArgb(151, 204, 232)
        lblSummary.Margin = New Padding(0, 10, 0, 0)
        root.Controls.Add(lblSummary, 0, 5)

        Dim actions As New FlowLayoutPanel With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .WrapContents = True,
            .Padding = New Padding(0, 14, 0, 0)
        }
        btnApply.Text = "Apply Rename"
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Drawing.Size(150, 44)
        btnApply.DialogResult = DialogResult.OK
        btnCancel.Text = "Cancel"
        btnCancel.MinimumSize = New Drawing.Size(104, 44)
        btnCancel.DialogResult = DialogResult.Cancel
        actions.Controls.Add(btnCancel)
        actions.Controls.Add(btnApply)
        root.Controls.Add(actions, 0, 6)

        AcceptButton = btnApply
        CancelButton = btnCancel
        Controls.Add(root)
        ClientSize = New Drawing.Size(1040, 760)
        MinimumSize = New Drawing.Size(760, 560)

        AutoScaleDimensions = New Drawing.SizeF(96.0!, 96.0!)
        AutoScaleMode = Global.System.Windows.Forms.AutoScaleMode.Dpi
        AutoValidate = Global.System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = Global.System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Global.System.Drawing.Size(28, 28)
        KeyPreview = True
        DoubleBuffered = True
        ResizeRedraw = True

        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ShowInTaskbar = False
        HelpButton = False
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False

        Text = "Layer Batch Rename Studio • V929000000"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

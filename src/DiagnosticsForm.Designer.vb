Partial Class DiagnosticsForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtReport As TextBox
    Friend WithEvents btnSelfTest As FuturisticButton
    Friend WithEvents btnSaveReport As FuturisticButton
    Friend WithEvents btnCopy As FuturisticButton
    Friend WithEvents btnOpenLogs As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtReport = New TextBox()
        Me.btnSelfTest = New FuturisticButton()
        Me.btnSaveReport = New FuturisticButton()
        Me.btnCopy = New FuturisticButton()
        Me.btnOpenLogs = New FuturisticButton()
        Me.btnClose = New FuturisticButton()
        Dim root As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 3, .BackColor = Color.FromArgb(29, 31, 37)}
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.Controls.Add(New Label With {.Text = "COMMERCIAL RELEASE DIAGNOSTICS", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 14.0F, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 0, 0, 10)}, 0, 0)
        Me.txtReport.Dock = DockStyle.Fill
        Me.txtReport.Multiline = True
        Me.txtReport.ReadOnly = True
        Me.txtReport.ScrollBars = ScrollBars.Both
        Me.txtReport.WordWrap = False
        Me.txtReport.Font = New Font("Consolas", 9.0F)
        Me.txtReport.BackColor = Color.FromArgb(20, 22, 27)
        Me.txtReport.ForeColor = Color.FromArgb(226, 230, 238)
        root.Controls.Add(Me.txtReport, 0, 1)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 12, 0, 0)}
        For Each b As FuturisticButton In {Me.btnSelfTest, Me.btnSaveReport, Me.btnCopy, Me.btnOpenLogs, Me.btnClose}
            b.AutoSize = True
            b.MinimumSize = New Size(110, 36)
            b.Margin = New Padding(0, 0, 8, 0)
        Next
        Me.btnSelfTest.Text = "Run Self-Test"
        Me.btnSaveReport.Text = "Save Report"
        Me.btnCopy.Text = "Copy Report"
        Me.btnOpenLogs.Text = "Open Logs"
        Me.btnClose.Text = "Close"
        Me.btnClose.DialogResult = DialogResult.Cancel
        buttons.Controls.AddRange(New Control() {Me.btnSelfTest, Me.btnSaveReport, Me.btnCopy, Me.btnOpenLogs, Me.btnClose})
        root.Controls.Add(buttons, 0, 2)
        Me.CancelButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(320, 150)
        Me.BackColor = root.BackColor
        Me.ClientSize = New System.Drawing.Size(820, 580)
        Me.MinimumSize = New System.Drawing.Size(600, 440)
        Me.Controls.Add(root)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Diagnostics Center"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub

End Class

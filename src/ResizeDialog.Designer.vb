Partial Class ResizeDialog
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents chkConstrain As CheckBox
    Private WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        nudWidth = New NumericUpDown()
        nudHeight = New NumericUpDown()
        chkConstrain = New CheckBox()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim tlp As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 2,
            .RowCount = 4
        }
        With tlp
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            .Controls.Add(New Label() With {.Text = "Width (px)", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(0, 7, 8, 7)}, 0, 0)
            .Controls.Add(nudWidth, 1, 0)
            .Controls.Add(New Label() With {.Text = "Height (px)", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(0, 7, 8, 7)}, 0, 1)
            .Controls.Add(nudHeight, 1, 1)
            nudWidth.Minimum = 1D
            nudWidth.Maximum = 16384D
            nudWidth.Dock = DockStyle.Fill
            nudHeight.Minimum = 1D
            nudHeight.Maximum = 16384D
            nudHeight.Dock = DockStyle.Fill
            chkConstrain.Text = "Constrain proportions"
            chkConstrain.Checked = True
            chkConstrain.AutoSize = True
            chkConstrain.Margin = New Padding(0, 12, 0, 6)
            .SetColumnSpan(chkConstrain, 2)
            .Controls.Add(chkConstrain, 0, 2)
        End With

        Dim pnl As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 14, 0, 0), .WrapContents = True}
        btnOK.Text = "Resize"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Role = FuturisticButtonRole.Primary
        btnOK.AutoSize = True
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.AutoSize = True
        pnl.Controls.Add(btnCancel)
        pnl.Controls.Add(btnOK)
        tlp.SetColumnSpan(pnl, 2)
        tlp.Controls.Add(pnl, 0, 3)

        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = Color.FromArgb(232, 239, 252)
        Me.AutoValidate = Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New Size(28, 28)
        Me.AutoScrollMinSize = New Size(396, 216)
        Me.ClientSize = New Size(500, 270)
        Me.MinimumSize = New Size(400, 230)
        Me.Controls.Add(tlp)
        Me.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Resize Image"
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

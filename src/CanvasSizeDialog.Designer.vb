Partial Class CanvasSizeDialog
    Inherits CommercialFormBase

    ''' <summary>Required designer variable.</summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents chkCenter As CheckBox
    Private WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    ''' <summary>Clean up any resources being used.</summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>Required method for Designer support - do not modify the contents of this method with the code editor.</summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.nudWidth = New System.Windows.Forms.NumericUpDown()
        Me.nudHeight = New System.Windows.Forms.NumericUpDown()
        Me.chkCenter = New System.Windows.Forms.CheckBox()
        Me.btnOK = New SolveFen.FuturisticButton()
        Me.btnCancel = New SolveFen.FuturisticButton()

        ' Layout
        Dim layout As New TableLayoutPanel
        Dim buttonPanel As FlowLayoutPanel
        layout.Dock = DockStyle.Fill
        layout.Padding = New Padding(18)
        layout.ColumnCount = 2
        layout.RowCount = 4
        With layout
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0!))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0!))
            For row As Integer = 0 To 2
                .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            Next
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
            .Controls.Add(New Label With {.Text = "Canvas width", .Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft, .Margin = New Padding(0, 6, 8, 6)}, 0, 0)
            .Controls.Add(Me.nudWidth, 1, 0)
            .Controls.Add(New Label With {.Text = "Canvas height", .Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft, .Margin = New Padding(0, 6, 8, 6)}, 0, 1)
            .Controls.Add(Me.nudHeight, 1, 1)
        End With

        Me.nudWidth.Minimum = 1D
        Me.nudWidth.Maximum = 16384D
        Me.nudWidth.Dock = DockStyle.Fill
        Me.nudHeight.Minimum = 1D
        Me.nudHeight.Maximum = 16384D
        Me.nudHeight.Dock = DockStyle.Fill
        Me.chkCenter.Text = "Keep existing artwork centered when canvas changes"
        Me.chkCenter.Checked = True
        Me.chkCenter.AutoSize = True
        Me.chkCenter.Margin = New Padding(0, 12, 0, 8)
        layout.SetColumnSpan(Me.chkCenter, 2)
        layout.Controls.Add(Me.chkCenter, 0, 2)

        buttonPanel = New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0), .WrapContents = True}
        Me.btnOK.Text = "Apply"
        Me.btnOK.DialogResult = DialogResult.OK
        Me.btnOK.Role = FuturisticButtonRole.Primary
        Me.btnOK.AutoSize = True
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.AutoSize = True
        buttonPanel.Controls.Add(Me.btnCancel)
        buttonPanel.Controls.Add(Me.btnOK)
        layout.SetColumnSpan(buttonPanel, 2)
        layout.Controls.Add(buttonPanel, 0, 3)

        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(25, Byte), Integer))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(396, 206)
        Me.ClientSize = New System.Drawing.Size(500, 250)
        Me.MinimumSize = New System.Drawing.Size(400, 220)
        Me.Controls.Add(layout)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Canvas Size"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

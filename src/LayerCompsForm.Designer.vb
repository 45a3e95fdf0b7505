Partial Class LayerCompsForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstComps As ListBox
    Friend WithEvents lblCount As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnCapture As FuturisticButton
    Friend WithEvents btnUpdate As FuturisticButton
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnDelete As FuturisticButton
    Friend WithEvents btnRename As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lstComps = New System.Windows.Forms.ListBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnCapture = New FuturisticButton()
        Me.btnUpdate = New FuturisticButton()
        Me.btnApply = New FuturisticButton()
        Me.btnDelete = New FuturisticButton()
        Me.btnRename = New FuturisticButton()
        Me.btnClose = New FuturisticButton()

        Dim root As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 6, .BackColor = Color.FromArgb(25, 27, 32)}
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.Controls.Add(New Label With {.Text = "LAYER COMPS", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 13.0F, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 0, 0, 8)}, 0, 0)
        Me.lblCount.AutoSize = True
        Me.lblCount.ForeColor = Color.FromArgb(190, 196, 208)
        Me.lblCount.Margin = New Padding(0, 0, 0, 8)
        root.Controls.Add(Me.lblCount, 0, 1)
        Me.lstComps.Dock = DockStyle.Fill
        Me.lstComps.IntegralHeight = False
        Me.lstComps.BackColor = Color.FromArgb(28, 30, 35)
        Me.lstComps.ForeColor = Color.White
        Me.lstComps.BorderStyle = BorderStyle.FixedSingle
        root.Controls.Add(Me.lstComps, 0, 2)

        Dim buttonsRow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 10, 0, 4)}
        ConfigureButton(Me.btnCapture, "Capture Current")
        ConfigureButton(Me.btnUpdate, "Update")
        ConfigureButton(Me.btnApply, "Apply")
        ConfigureButton(Me.btnRename, "Rename")
        ConfigureButton(Me.btnDelete, "Delete")
        buttonsRow.Controls.AddRange(New Control() {Me.btnCapture, Me.btnUpdate, Me.btnApply, Me.btnRename, Me.btnDelete})
        root.Controls.Add(buttonsRow, 0, 3)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Text = "Capture visibility, opacity, blend mode, and layer position as a reusable composition state."
        Me.lblStatus.MaximumSize = New Size(650, 0)
        Me.lblStatus.ForeColor = Color.FromArgb(190, 196, 208)
        Me.lblStatus.Margin = New Padding(0, 8, 0, 8)
        root.Controls.Add(Me.lblStatus, 0, 4)

        Dim buttonRow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True}
        Me.btnClose.Text = "Close"
        Me.btnClose.DialogResult = DialogResult.OK
        Me.btnClose.Role = FuturisticButtonRole.Primary
        Me.btnClose.AutoSize = True
        Me.btnClose.MinimumSize = New Size(100, 38)
        buttonRow.Controls.Add(Me.btnClose)
        root.Controls.Add(buttonRow, 0, 5)
        Dim form = Me

        form.AcceptButton = Me.btnClose
        form.CancelButton = Me.btnClose
        form.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        form.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        form.KeyPreview = True
        form.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(25, Byte), Integer))
        form.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(252, Byte), Integer))
        form.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        form.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        form.AutoScroll = True
        form.AutoScrollMargin = New System.Drawing.Size(28, 28)
        form.AutoScrollMinSize = New System.Drawing.Size(320, 150)
        form.DoubleBuffered = True
        form.ResizeRedraw = True
        form.BackColor = Color.FromArgb(25, 27, 32)
        form.ForeColor = Color.White
        form.ClientSize = New System.Drawing.Size(840, 600)
        form.MinimumSize = New System.Drawing.Size(620, 460)
        form.Controls.Add(root)
        form.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        form.FormBorderStyle = FormBorderStyle.Sizable
        form.MaximizeBox = True
        form.MinimizeBox = False
        form.HelpButton = False
        form.ShowInTaskbar = False
        form.SizeGripStyle = SizeGripStyle.Show
        form.StartPosition = FormStartPosition.CenterParent
        form.Text = "Layer Comps"
        form.RightToLeft = RightToLeft.No
        form.RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

Partial Class CropPresetForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents cboPreset As ComboBox
    Friend WithEvents cboOrientation As ComboBox
    Friend WithEvents nudMargin As NumericUpDown
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cboPreset = New ComboBox()
        Me.cboOrientation = New ComboBox()
        Me.nudMargin = New NumericUpDown()
        Me.btnApply = New FuturisticButton()
        Me.btnCancel = New FuturisticButton()
        Me.SuspendLayout()

        Me.AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.AutoValidate = AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = AccessibleRole.Window
        Me.BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = Color.FromArgb(232, 239, 252)
        Me.Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
        Me.Font = New Font("Segoe UI", 9.25!, FontStyle.Regular, GraphicsUnit.Point)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.AutoScroll = True
        Me.AutoScrollMargin = New Size(28, 28)
        Me.AutoScrollMinSize = New Size(500, 330)
        Me.ClientSize = New Size(680, 470)
        Me.MinimumSize = New Size(540, 390)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.Text = "Adaptive Crop Presets"

        Dim root As New TableLayoutPanel()
        root.Dock = DockStyle.Fill
        root.ColumnCount = 1
        root.RowCount = 4
        root.Padding = New Padding(22)
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize, 100.0!))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim title As New Label() With {.Text = "CROP PRESET STUDIO", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 15.0!, FontStyle.Bold), .ForeColor = Color.FromArgb(113, 216, 255), .Margin = New Padding(0, 0, 0, 8)}
        Dim subtitle As New Label() With {.Text = "Create a centered crop selection using a production aspect ratio. The selection remains editable before you commit the crop.", .AutoSize = True, .MaximumSize = New Size(600, 0), .ForeColor = Color.FromArgb(192, 205, 228), .Margin = New Padding(0, 0, 0, 16)}
        Dim formLayout As New TableLayoutPanel()
        formLayout.Dock = DockStyle.Top
        formLayout.AutoSize = True
        formLayout.ColumnCount = 2
        formLayout.RowCount = 3
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize, 45.0!))
        formLayout.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize, 55.0!))
        cboPreset.DropDownStyle = ComboBoxStyle.DropDownList
        cboPreset.Items.AddRange(New Object() {"1:1 Square", "4:5 Portrait", "16:9 Widescreen", "3:2 Photography", "2:3 Portrait Photo", "21:9 Cinematic"})
        cboPreset.Dock = DockStyle.Fill
        cboOrientation.DropDownStyle = ComboBoxStyle.DropDownList
        cboOrientation.Items.AddRange(New Object() {"Landscape / preset default", "Swap orientation"})
        cboOrientation.Dock = DockStyle.Fill
        nudMargin.Minimum = 0D
        nudMargin.Maximum = 40D
        nudMargin.Value = 4D
        nudMargin.Dock = DockStyle.Fill
        AddRow(formLayout, 0, "Aspect ratio", cboPreset)
        AddRow(formLayout, 1, "Orientation", cboOrientation)
        AddRow(formLayout, 2, "Safe margin (%)", nudMargin)

        Dim actions As New FlowLayoutPanel()
        actions.Dock = DockStyle.Fill
        actions.AutoSize = True
        actions.FlowDirection = FlowDirection.RightToLeft
        actions.WrapContents = True
        actions.Padding = New Padding(0, 12, 0, 0)
        btnApply.Text = "Create Crop Selection"
        btnApply.DialogResult = DialogResult.OK
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Size(170, 40)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(110, 40)
        actions.Controls.Add(btnApply)
        actions.Controls.Add(btnCancel)

        root.Controls.Add(title, 0, 0)
        root.Controls.Add(subtitle, 0, 1)
        root.Controls.Add(formLayout, 0, 2)
        root.Controls.Add(actions, 0, 3)
        Me.Controls.Add(root)
        Me.AcceptButton = btnApply
        Me.CancelButton = btnCancel
        Me.ResumeLayout(True)
        Me.HelpButton = False
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Sub AddRow(layout As TableLayoutPanel, row As Integer, caption As String, control As Control)
        Dim label As New Label() With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 10, 8, 10)}
        control.Margin = New Padding(8, 5, 0, 5)
        layout.Controls.Add(label, 0, row)
        layout.Controls.Add(control, 1, row)
    End Sub
End Class

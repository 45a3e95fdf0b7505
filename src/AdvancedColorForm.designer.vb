Partial Class AdvancedColorForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents nudExposure As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTemperature As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTint As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudVibrance As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As SolveFen.FuturisticButton
    Friend WithEvents btnCancel As SolveFen.FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.nudExposure = New System.Windows.Forms.NumericUpDown
        Me.nudTemperature = New System.Windows.Forms.NumericUpDown
        Me.nudTint = New System.Windows.Forms.NumericUpDown
        Me.nudVibrance = New System.Windows.Forms.NumericUpDown
        Me.btnOK = New SolveFen.FuturisticButton
        Me.btnCancel = New SolveFen.FuturisticButton
        Me.SuspendLayout()
        '
        'AdvancedColorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.BackColor = System.Drawing.Color.FromArgb(31, 33, 39)
        Me.ForeColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("Segoe UI", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(476, 336)
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.MinimumSize = New System.Drawing.Size(600, 440)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Advanced Color Lab"
        Dim mainLayout As New TableLayoutPanel()
        mainLayout.Dock = DockStyle.Fill
        mainLayout.ColumnCount = 1
        mainLayout.RowCount = 4
        mainLayout.Padding = New Padding(22)
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim title As New Label() With {
            .Text = "ADVANCED COLOR LAB",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 14.0F, FontStyle.Bold),
            .ForeColor = Color.White,
            .Margin = New Padding(0, 0, 0, 8)
        }
        mainLayout.Controls.Add(title, 0, 0)

        Dim hint As New Label() With {
            .Text = "Tune exposure, color temperature, green-magenta tint, and intelligent vibrance on the active layer. The operation is written to Undo History.",
            .AutoSize = True,
            .MaximumSize = New Size(540, 0),
            .ForeColor = Color.FromArgb(196, 202, 214),
            .Margin = New Padding(0, 0, 0, 18)
        }
        mainLayout.Controls.Add(hint, 0, 1)

        Dim grid As New TableLayoutPanel()
        grid.Dock = DockStyle.Top
        grid.AutoSize = True
        grid.ColumnCount = 2
        grid.RowCount = 4
        grid.Padding = New Padding(0, 4, 0, 4)
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))

        For rowIndex As Integer = 0 To 3
            grid.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next

        ConfigureNumber(nudExposure, -100D, 100D, 0D)
        ConfigureNumber(nudTemperature, -100D, 100D, 0D)
        ConfigureNumber(nudTint, -100D, 100D, 0D)
        ConfigureNumber(nudVibrance, -100D, 200D, 0D)

        AddRow(grid, 0, "Exposure  (-100 … +100)", nudExposure)
        AddRow(grid, 1, "Temperature  Cool … Warm", nudTemperature)
        AddRow(grid, 2, "Tint  Green … Magenta", nudTint)
        AddRow(grid, 3, "Vibrance  (-100 … +200)", nudVibrance)

        mainLayout.Controls.Add(grid, 0, 2)

        Dim buttons As New FlowLayoutPanel()
        buttons.Dock = DockStyle.Fill
        buttons.FlowDirection = FlowDirection.RightToLeft
        buttons.AutoSize = True
        buttons.WrapContents = True
        buttons.Padding = New Padding(0, 12, 0, 0)
        Me.btnOK.Text = "Apply"
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Role = FuturisticButtonRole.Primary
        Me.btnOK.MinimumSize = New Size(110, 38)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.MinimumSize = New Size(100, 38)
        buttons.Controls.Add(Me.btnOK)
        buttons.Controls.Add(Me.btnCancel)
        mainLayout.Controls.Add(buttons, 0, 3)

        Me.Controls.Add(mainLayout)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        Me.ResumeLayout(True)
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

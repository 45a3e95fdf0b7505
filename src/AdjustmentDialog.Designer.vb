Partial Class AdjustmentDialog
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents trkBrightness As System.Windows.Forms.TrackBar
    Friend WithEvents trkContrast As System.Windows.Forms.TrackBar
    Friend WithEvents lblBrightness As System.Windows.Forms.Label
    Friend WithEvents lblContrast As System.Windows.Forms.Label
    Private WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.trkBrightness = New System.Windows.Forms.TrackBar
        Me.trkContrast = New System.Windows.Forms.TrackBar
        Me.lblBrightness = New System.Windows.Forms.Label
        Me.lblContrast = New System.Windows.Forms.Label
        Me.btnOK = New SolveFen.FuturisticButton
        Me.btnCancel = New SolveFen.FuturisticButton
        Dim tblMain As New TableLayoutPanel()
        '
        'tblMain
        '
        tblMain.Dock = DockStyle.Fill
        tblMain.Padding = New Padding(18)
        tblMain.ColumnCount = 1
        tblMain.RowCount = 5
        tblMain.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tblMain.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0!))
        tblMain.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tblMain.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0!))
        tblMain.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        '
        'lblBrightness
        '
        Me.lblBrightness.AutoSize = True
        Me.lblBrightness.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold)
        '
        'lblContrast
        '
        Me.lblContrast.AutoSize = True
        Me.lblContrast.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold)
        '
        'trkBrightness
        '
        Me.trkBrightness.Minimum = -100
        Me.trkBrightness.Maximum = 100
        Me.trkBrightness.TickFrequency = 10
        Me.trkBrightness.Dock = DockStyle.Fill
        '
        'trkContrast
        '
        Me.trkContrast.Minimum = -100
        Me.trkContrast.Maximum = 100
        Me.trkContrast.TickFrequency = 10
        Me.trkContrast.Dock = DockStyle.Fill
        tblMain.Controls.Add(Me.lblBrightness, 0, 0)
        tblMain.Controls.Add(Me.trkBrightness, 0, 1)
        tblMain.Controls.Add(Me.lblContrast, 0, 2)
        tblMain.Controls.Add(Me.trkContrast, 0, 3)
        '
        'pnlButtons
        '
        Dim pnlButtons As New FlowLayoutPanel()
        pnlButtons.Dock = DockStyle.Fill
        pnlButtons.AutoSize = True
        pnlButtons.FlowDirection = FlowDirection.RightToLeft
        pnlButtons.Padding = New Padding(0, 12, 0, 0)
        pnlButtons.WrapContents = True
        '
        'btnOK
        '
        Me.btnOK.Text = "Apply"
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Role = FuturisticButtonRole.Primary
        Me.btnOK.AutoSize = True
        '
        'btnCancel
        '
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.AutoSize = True
        pnlButtons.Controls.Add(Me.btnCancel)
        pnlButtons.Controls.Add(Me.btnOK)
        tblMain.Controls.Add(pnlButtons, 0, 4)
        '
        'AdjustmentDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel

        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(436, 296)
        Me.ClientSize = New System.Drawing.Size(560, 360)
        Me.MinimumSize = New System.Drawing.Size(440, 300)
        Me.Controls.Add(tblMain)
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
        Me.Text = "Brightness / Contrast"

        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

Partial Class LightStudioForm
    Inherits SolveFen.CommercialFormBase

    Friend WithEvents cboLight As ComboBox
    Friend WithEvents nudIntensity As NumericUpDown
    Friend WithEvents nudRadius As NumericUpDown
    Friend WithEvents nudCenterX As NumericUpDown
    Friend WithEvents nudCenterY As NumericUpDown
    Friend WithEvents txtLayerName As TextBox
    Friend WithEvents pnlPrimary As Panel
    Friend WithEvents pnlSecondary As Panel
    Friend WithEvents picPreview As PictureBox
    Private WithEvents btnCreate As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.cboLight = New ComboBox()
        Me.nudIntensity = New NumericUpDown()
        Me.nudRadius = New NumericUpDown()
        Me.nudCenterX = New NumericUpDown()
        Me.nudCenterY = New NumericUpDown()
        Me.txtLayerName = New TextBox()
        Me.pnlPrimary = New Panel()
        Me.pnlSecondary = New Panel()
        Me.picPreview = New PictureBox()
        Me.btnCreate = New FuturisticButton()
        Me.btnCancel = New FuturisticButton()


        Dim main As New TableLayoutPanel()
        main.Dock = DockStyle.Fill
        main.ColumnCount = 2
        main.RowCount = 3
        main.Padding = New Padding(18)
        main.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        main.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 320))
        main.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        main.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        main.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        main.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim header As New FuturisticCardPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(16), .Margin = New Padding(0, 0, 0, 12)}
        Dim head As New Label With {.Dock = DockStyle.Top, .AutoSize = True, .Text = "FUTURISTIC LIGHT STUDIO" & Environment.NewLine & "Build editable glow, flare, aurora and light-leak layers.", .Font = New System.Drawing.Font("Segoe UI Semibold", 15.0F, FontStyle.Bold), .ForeColor = System.Drawing.Color.FromArgb(225, 117, 255), .TextAlign = ContentAlignment.MiddleLeft}
        header.Controls.Add(head)
        main.Controls.Add(header, 0, 0)
        main.SetColumnSpan(header, 2)

        Dim settings As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(14), .Margin = New Padding(0, 0, 12, 12)}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 7, .BackColor = System.Drawing.Color.Transparent}
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45.0F))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55.0F))

        AddSettingRow(layout, 0, "Light style", Me.cboLight)
        Me.cboLight.DropDownStyle = ComboBoxStyle.DropDownList
        AddSettingRow(layout, 1, "Intensity %", Me.nudIntensity)
        Me.nudIntensity.Minimum = 0D
        Me.nudIntensity.Maximum = 100D
        AddSettingRow(layout, 2, "Radius %", Me.nudRadius)
        Me.nudRadius.Minimum = 5D
        Me.nudRadius.Maximum = 100D
        AddSettingRow(layout, 3, "Center X %", Me.nudCenterX)
        Me.nudCenterX.Minimum = 0D
        Me.nudCenterX.Maximum = 100D
        AddSettingRow(layout, 4, "Center Y %", Me.nudCenterY)
        Me.nudCenterY.Minimum = 0D
        Me.nudCenterY.Maximum = 100D

        Dim colors As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        Me.pnlPrimary.Size = New System.Drawing.Size(56, 32)
        Me.pnlPrimary.BorderStyle = BorderStyle.FixedSingle
        Me.pnlPrimary.Cursor = Cursors.Hand
        Me.pnlSecondary.Size = New System.Drawing.Size(56, 32)
        Me.pnlSecondary.BorderStyle = BorderStyle.FixedSingle
        Me.pnlSecondary.Cursor = Cursors.Hand
        colors.Controls.Add(Me.pnlPrimary)
        colors.Controls.Add(Me.pnlSecondary)
        layout.Controls.Add(New Label With {.Text = "Colors", .AutoSize = True, .Anchor = AnchorStyles.Left, .ForeColor = System.Drawing.Color.FromArgb(194, 207, 232)}, 0, 5)
        layout.Controls.Add(colors, 1, 5)

        AddSettingRow(layout, 6, "Layer name", Me.txtLayerName)
        settings.Controls.Add(layout)
        main.Controls.Add(settings, 0, 1)

        Dim previewCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(10), .Margin = New Padding(0, 0, 0, 12)}
        Me.picPreview.Dock = DockStyle.Fill
        Me.picPreview.SizeMode = PictureBoxSizeMode.Zoom
        Me.picPreview.BackColor = System.Drawing.Color.FromArgb(5, 8, 16)
        previewCard.Controls.Add(Me.picPreview)
        main.Controls.Add(previewCard, 1, 1)

        Dim actions As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True}
        Me.btnCreate.Text = "Create Light Layer"
        Me.btnCreate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCreate.MinimumSize = New System.Drawing.Size(150, 38)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.MinimumSize = New System.Drawing.Size(100, 38)
        actions.Controls.Add(Me.btnCreate)
        actions.Controls.Add(Me.btnCancel)
        main.Controls.Add(actions, 0, 2)
        main.SetColumnSpan(actions, 2)

        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(320, 150)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.ClientSize = New System.Drawing.Size(880, 580)
        Me.MinimumSize = New System.Drawing.Size(650, 450)
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.StartPosition = FormStartPosition.CenterParent
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Text = "Futuristic Light Studio"
        Me.AcceptButton = Me.btnCreate
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(main)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub
End Class

Partial Class TextureStudioForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cboTexture As ComboBox
    Friend WithEvents nudIntensity As NumericUpDown
    Friend WithEvents nudScale As NumericUpDown
    Friend WithEvents nudSeed As NumericUpDown
    Friend WithEvents txtLayerName As TextBox
    Friend WithEvents pnlPrimary As Panel
    Friend WithEvents pnlSecondary As Panel
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents btnShuffle As FuturisticButton
    Private WithEvents btnCreate As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container
        Me.cboTexture = New ComboBox
        Me.nudIntensity = New NumericUpDown
        Me.nudScale = New NumericUpDown
        Me.nudSeed = New NumericUpDown
        Me.txtLayerName = New TextBox
        Me.pnlPrimary = New Panel
        Me.pnlSecondary = New Panel
        Me.picPreview = New PictureBox
        Me.btnShuffle = New FuturisticButton
        Me.btnCreate = New FuturisticButton
        Me.btnCancel = New FuturisticButton

        Dim root As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 2,
            .RowCount = 3,
            .Padding = New Padding(18),
            .BackColor = Color.FromArgb(10, 14, 25)
        }
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 310.0F))
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim headerCard As New FuturisticCardPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(16), .Margin = New Padding(0, 0, 0, 12)}
        Dim header As New Label With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .Text = "TEXTURE OVERLAY STUDIO" & Environment.NewLine & "Procedural surface detail as an editable layer.",
            .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(107, 221, 255),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        headerCard.Controls.Add(header)
        root.Controls.Add(headerCard, 0, 0)
        root.SetColumnSpan(headerCard, 2)

        Dim settingsCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(14), .Margin = New Padding(0, 0, 12, 12)}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 7, .BackColor = Color.Transparent}
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 43.0F))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 57.0F))

        AddSettingRow(layout, 0, "Texture", cboTexture)
        cboTexture.DropDownStyle = ComboBoxStyle.DropDownList
        AddSettingRow(layout, 1, "Intensity %", nudIntensity)
        nudIntensity.Minimum = 0 : nudIntensity.Maximum = 100
        AddSettingRow(layout, 2, "Scale", nudScale)
        nudScale.Minimum = 2 : nudScale.Maximum = 256
        AddSettingRow(layout, 3, "Seed", nudSeed)
        nudSeed.Minimum = 0 : nudSeed.Maximum = 999999
        btnShuffle.Text = "Shuffle Seed"
        btnShuffle.Dock = DockStyle.Fill
        layout.Controls.Add(btnShuffle, 1, 4)

        Dim colors As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        pnlPrimary.Size = New Size(56, 32) : pnlPrimary.BorderStyle = BorderStyle.FixedSingle : pnlPrimary.Cursor = Cursors.Hand
        pnlSecondary.Size = New Size(56, 32) : pnlSecondary.BorderStyle = BorderStyle.FixedSingle : pnlSecondary.Cursor = Cursors.Hand
        colors.Controls.Add(pnlPrimary)
        colors.Controls.Add(pnlSecondary)
        layout.Controls.Add(New Label With {.Text = "Colors", .AutoSize = True, .Anchor = AnchorStyles.Left, .ForeColor = Color.FromArgb(194, 207, 232)}, 0, 5)
        layout.Controls.Add(colors, 1, 5)

        AddSettingRow(layout, 6, "Layer name", txtLayerName)
        settingsCard.Controls.Add(layout)
        root.Controls.Add(settingsCard, 0, 1)

        Dim previewCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(10), .Margin = New Padding(0, 0, 0, 12)}
        picPreview.Dock = DockStyle.Fill
        picPreview.SizeMode = PictureBoxSizeMode.Zoom
        picPreview.BackColor = Color.FromArgb(5, 8, 16)
        previewCard.Controls.Add(picPreview)
        root.Controls.Add(previewCard, 1, 1)

        Dim actions As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True}
        btnCreate.Text = "Create Texture Layer"
        btnCreate.DialogResult = Windows.Forms.DialogResult.OK
        btnCreate.MinimumSize = New Size(160, 38)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        btnCancel.MinimumSize = New Size(100, 38)
        actions.Controls.Add(btnCreate)
        actions.Controls.Add(btnCancel)
        root.Controls.Add(actions, 0, 2)
        root.SetColumnSpan(actions, 2)

        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New Size(28, 28)
        Me.AutoScrollMinSize = New Size(320, 150)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = Color.White
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.ClientSize = New System.Drawing.Size(860, 580)
        Me.MinimumSize = New Size(640, 450)
        Me.SizeGripStyle = SizeGripStyle.Show
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Text = "Texture Overlay Studio"
        Me.AcceptButton = btnCreate
        Me.CancelButton = btnCancel
        Me.Controls.Add(root)

        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub

    Private Shared Sub AddSettingRow(layout As TableLayoutPanel, rowIndex As Integer, caption As String, target As Control)
        layout.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left, .ForeColor = Color.FromArgb(194, 207, 232), .Margin = New Padding(0, 8, 8, 5)}, 0, rowIndex)
        target.Dock = DockStyle.Fill
        target.Margin = New Padding(0, 4, 0, 4)
        layout.Controls.Add(target, 1, rowIndex)
    End Sub

End Class

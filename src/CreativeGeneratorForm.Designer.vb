Partial Class CreativeGeneratorForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboPattern As ComboBox
    Friend WithEvents txtLayerName As TextBox
    Friend WithEvents nudScale As NumericUpDown
    Friend WithEvents nudOpacity As NumericUpDown
    Friend WithEvents nudSeed As NumericUpDown
    Friend WithEvents pnlPrimary As Panel
    Friend WithEvents pnlSecondary As Panel
    Friend WithEvents btnShuffle As FuturisticButton
    Friend WithEvents btnSwap As FuturisticButton
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblCanvas As Label

    Private WithEvents btnCreate As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        cboPattern = New ComboBox()
        txtLayerName = New TextBox()
        nudScale = New NumericUpDown()
        nudOpacity = New NumericUpDown()
        nudSeed = New NumericUpDown()
        pnlPrimary = New Panel()
        pnlSecondary = New Panel()
        btnShuffle = New FuturisticButton()
        btnSwap = New FuturisticButton()
        picPreview = New PictureBox()
        lblCanvas = New Label()
        btnCreate = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim rootLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 2,
            .RowCount = 2,
            .Padding = New Padding(16),
            .BackColor = Color.FromArgb(24, 26, 31)
        }
        With rootLayout
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 320.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With

        Dim controlsPanel As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 2,
            .AutoScroll = True,
            .Padding = New Padding(4),
            .BackColor = Color.FromArgb(31, 33, 39)
        }
        With controlsPanel
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))
            .Controls.Add(CreateSectionLabel("CREATIVE GENERATOR"), 0, 0)
            .SetColumnSpan(.GetControlFromPosition(0, 0), 2)

            AddLabeledControl(controlsPanel, "Pattern", cboPattern, 1)
            AddLabeledControl(controlsPanel, "Layer name", txtLayerName, 2)
            AddLabeledControl(controlsPanel, "Scale", nudScale, 3)
            AddLabeledControl(controlsPanel, "Opacity", nudOpacity, 4)
            AddLabeledControl(controlsPanel, "Seed", nudSeed, 5)

            .Controls.Add(New Label() With {
                .Text = "Primary",
                .AutoSize = True,
                .Anchor = AnchorStyles.Left,
                .Margin = New Padding(4, 10, 4, 4)
            }, 0, 6)
            .Controls.Add(pnlPrimary, 1, 6)
            .Controls.Add(New Label() With {
                .Text = "Secondary",
                .AutoSize = True,
                .Anchor = AnchorStyles.Left,
                .Margin = New Padding(4, 10, 4, 4)
            }, 0, 7)
            .Controls.Add(pnlSecondary, 1, 7)

            Dim helperRow As New FlowLayoutPanel() With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .WrapContents = True,
                .Margin = New Padding(0, 10, 0, 0)
            }
            With helperRow
                btnShuffle.Text = "Shuffle Seed"
                btnShuffle.AutoSize = True
                btnSwap.Text = "Swap Colors"
                btnSwap.AutoSize = True
                .Controls.AddRange(New Control() {btnShuffle, btnSwap})
            End With
            .Controls.Add(helperRow, 0, 8)
            .SetColumnSpan(helperRow, 2)

            Dim helperLabel As New Label() With {
                .Text = "Patterns are generated as a separate editable layer. Use blend modes and opacity for non-destructive creative composites.",
                .AutoSize = True,
                .MaximumSize = New Size(280, 0),
                .ForeColor = Color.FromArgb(188, 195, 210),
                .Margin = New Padding(4, 14, 4, 4)
            }
            .Controls.Add(helperLabel, 0, 9)
            .SetColumnSpan(.GetControlFromPosition(0, 9), 2)
        End With

        cboPattern.DropDownStyle = ComboBoxStyle.DropDownList
        cboPattern.Dock = DockStyle.Fill
        txtLayerName.Dock = DockStyle.Fill
        nudScale.Minimum = 4D
        nudScale.Maximum = 512D
        nudScale.Dock = DockStyle.Fill
        nudOpacity.Minimum = 0D
        nudOpacity.Maximum = 100D
        nudOpacity.Dock = DockStyle.Fill
        nudSeed.Minimum = 0D
        nudSeed.Maximum = 999999D
        nudSeed.Dock = DockStyle.Fill
        ConfigureColorPanel(pnlPrimary)
        ConfigureColorPanel(pnlSecondary)

        Dim previewHost As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 3,
            .Padding = New Padding(12),
            .BackColor = Color.FromArgb(18, 20, 25)
        }
        With previewHost
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))

            .Controls.Add(New Label() With {
                .Text = "LIVE PREVIEW",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 11.0F, FontStyle.Bold),
                .ForeColor = Color.White,
                .Margin = New Padding(0, 0, 0, 8)
            }, 0, 0)

            picPreview.Dock = DockStyle.Fill
            picPreview.BackColor = Color.FromArgb(12, 13, 16)
            picPreview.BorderStyle = BorderStyle.FixedSingle
            picPreview.SizeMode = PictureBoxSizeMode.Zoom
            .Controls.Add(picPreview, 0, 1)

            lblCanvas.AutoSize = True
            lblCanvas.ForeColor = Color.FromArgb(185, 192, 205)
            lblCanvas.Margin = New Padding(0, 8, 0, 0)
            .Controls.Add(lblCanvas, 0, 2)
        End With

        rootLayout.Controls.Add(controlsPanel, 0, 0)
        rootLayout.Controls.Add(previewHost, 1, 0)

        Dim buttonPanel As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 12, 0, 0),
            .WrapContents = True
        }
        With buttonPanel
            btnCreate.Text = "Create Layer"
            btnCreate.DialogResult = DialogResult.OK
            btnCreate.Role = FuturisticButtonRole.Primary
            btnCreate.AutoSize = True
            btnCreate.MinimumSize = New Size(110, 34)

            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.AutoSize = True
            btnCancel.MinimumSize = New Size(90, 34)

            .Controls.Add(btnCreate)
            .Controls.Add(btnCancel)
        End With
        rootLayout.Controls.Add(buttonPanel, 0, 1)
        rootLayout.SetColumnSpan(buttonPanel, 2)

        AcceptButton = btnCreate
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(320, 150)
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.FromArgb(24, 26, 31)
        ForeColor = Color.White
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(880, 580)
        MinimumSize = New Size(650, 450)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Creative Generator Studio"
        Controls.Add(rootLayout)
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

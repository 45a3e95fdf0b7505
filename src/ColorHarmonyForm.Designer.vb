Partial Class ColorHarmonyForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboHarmony As ComboBox
    Friend WithEvents pnlBase As Panel
    Friend WithEvents swatchFlow As FlowLayoutPanel
    Friend WithEvents btnPickBase As FuturisticButton
    Friend WithEvents btnCopyHex As FuturisticButton
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()

        Me.cboHarmony = New ComboBox()
        Me.pnlBase = New Panel()
        Me.swatchFlow = New FlowLayoutPanel()
        Me.btnPickBase = New FuturisticButton()
        Me.btnCopyHex = New FuturisticButton()
        Me.btnApply = New FuturisticButton()
        Me.btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 1,
            .RowCount = 5
        }
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        root.Controls.Add(New Label() With {
            .Text = "QUANTUM COLOR HARMONY",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(102, 218, 255),
            .Margin = New Padding(0, 0, 0, 10)
        }, 0, 0)
        root.Controls.Add(New Label() With {
            .Text = "Generate production-ready color relationships from the current foreground color, then create them as a reusable palette layer.",
            .AutoSize = True,
            .MaximumSize = New Size(680, 0),
            .ForeColor = Color.FromArgb(202, 214, 234),
            .Margin = New Padding(0, 0, 0, 14)
        }, 0, 1)

        Dim header As New TableLayoutPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 4,
            .RowCount = 1
        }
        header.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        header.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        header.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        header.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))

        header.Controls.Add(New Label() With {
            .Text = "Harmony",
            .AutoSize = True,
            .TextAlign = Drawing.ContentAlignment.MiddleLeft,
            .Margin = New Padding(0, 8, 10, 0)
        }, 0, 0)

        cboHarmony.DropDownStyle = ComboBoxStyle.DropDownList
        cboHarmony.Items.AddRange(New Object() {"Complementary", "Analogous", "Triadic", "Split Complementary", "Monochrome"})
        cboHarmony.Dock = DockStyle.Fill
        header.Controls.Add(cboHarmony, 1, 0)

        pnlBase.Size = New Size(42, 32)
        pnlBase.Margin = New Padding(10, 0, 6, 0)
        header.Controls.Add(pnlBase, 2, 0)

        btnPickBase.Text = "Pick Base"
        btnPickBase.AutoSize = True
        btnPickBase.MinimumSize = New Size(100, 34)
        header.Controls.Add(btnPickBase, 3, 0)
        root.Controls.Add(header, 0, 2)

        swatchFlow.Dock = DockStyle.Fill
        swatchFlow.AutoScroll = True
        swatchFlow.WrapContents = True
        swatchFlow.Padding = New Padding(2, 14, 2, 14)
        root.Controls.Add(swatchFlow, 0, 3)

        Dim actionFlow As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 10, 0, 0),
            .WrapContents = True
        }
        btnApply.Text = "Create Palette Layer"
        btnApply.DialogResult = DialogResult.OK
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Size(160, 38)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(92, 38)
        btnCopyHex.Text = "Copy HEX"
        btnCopyHex.MinimumSize = New Size(100, 38)
        actionFlow.Controls.Add(btnCancel)
        actionFlow.Controls.Add(btnApply)
        actionFlow.Controls.Add(btnCopyHex)
        root.Controls.Add(actionFlow, 0, 4)

        AcceptButton = btnApply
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
        ClientSize = New Size(800, 560)
        MinimumSize = New Size(600, 440)
        Controls.Add(root)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.CenterParent
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = True
        MinimizeBox = False
        ShowIcon = False
        Text = "Quantum Color Harmony"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

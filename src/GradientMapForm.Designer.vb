Partial Class GradientMapForm
    Inherits CommercialFormBase

    Friend WithEvents pnlShadow As Panel
    Friend WithEvents pnlHighlight As Panel
    Friend WithEvents nudMidpoint As NumericUpDown
    Friend WithEvents nudIntensity As NumericUpDown
    Friend WithEvents btnShadowPick As FuturisticButton
    Friend WithEvents btnHighlightPick As FuturisticButton
    Friend WithEvents btnSwap As FuturisticButton
    Friend WithEvents lblSummary As Label
    Private WithEvents btnApply As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        pnlShadow = New Panel()
        pnlHighlight = New Panel()
        nudMidpoint = New NumericUpDown()
        nudIntensity = New NumericUpDown()
        btnShadowPick = New FuturisticButton()
        btnHighlightPick = New FuturisticButton()
        btnSwap = New FuturisticButton()
        lblSummary = New Label()
        btnApply = New FuturisticButton()
        btnCancel = New FuturisticButton()

        ' Main Form
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        Me.ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        Me.AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(320, 150)
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.FromArgb(24, 26, 31)
        Me.ForeColor = Color.White
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(820, 580)
        MinimumSize = New Size(620, 450)
        KeyPreview = True
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = False
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Gradient Map Studio"

        Dim root As New TableLayoutPanel()
        root.Dock = DockStyle.Fill
        root.ColumnCount = 1
        root.RowCount = 4
        root.Padding = New Padding(22)
        root.BackColor = Color.FromArgb(24, 26, 31)
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim header As New TableLayoutPanel()
        header.Dock = DockStyle.Top
        header.AutoSize = True
        header.ColumnCount = 1
        header.Controls.Add(New Label With {
            .Text = "GRADIENT MAP STUDIO",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 17.0F, FontStyle.Bold),
            .ForeColor = Color.White
        }, 0, 0)
        header.Controls.Add(New Label With {
            .Text = "Map image luminance into a two-color creative grade while preserving transparency.",
            .AutoSize = True,
            .MaximumSize = New Size(650, 0),
            .ForeColor = Color.FromArgb(188, 195, 210),
            .Margin = New Padding(0, 4, 0, 16)
        }, 0, 1)
        root.Controls.Add(header, 0, 0)

        Dim controlGrid As New TableLayoutPanel()
        controlGrid.Dock = DockStyle.Top
        controlGrid.AutoSize = True
        controlGrid.ColumnCount = 4
        controlGrid.Padding = New Padding(14)
        controlGrid.BackColor = Color.FromArgb(31, 33, 39)
        controlGrid.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 150.0F))
        controlGrid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        controlGrid.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        controlGrid.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))

        controlGrid.Controls.Add(New Label With {
            .Text = "Shadow color",
            .AutoSize = True,
            .Anchor = AnchorStyles.Left
        }, 0, 0)

        ConfigureColorPanel(pnlShadow)
        pnlShadow.AccessibleName = "Shadow color preview"
        controlGrid.Controls.Add(pnlShadow, 1, 0)

        btnShadowPick.Text = "Choose..."
        btnShadowPick.AutoSize = True
        btnShadowPick.MinimumSize = New Size(94, 36)
        btnShadowPick.AccessibleName = "Choose shadow color"
        controlGrid.Controls.Add(btnShadowPick, 2, 0)

        controlGrid.Controls.Add(New Label With {
            .Text = "Highlight color",
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .Margin = New Padding(3, 12, 3, 3)
        }, 0, 1)

        ConfigureColorPanel(pnlHighlight)
        pnlHighlight.AccessibleName = "Highlight color preview"
        controlGrid.Controls.Add(pnlHighlight, 1, 1)

        btnHighlightPick.Text = "Choose..."
        btnHighlightPick.AutoSize = True
        btnHighlightPick.MinimumSize = New Size(94, 36)
        btnHighlightPick.AccessibleName = "Choose highlight color"
        controlGrid.Controls.Add(btnHighlightPick, 2, 1)

        btnSwap.Text = "Swap"
        btnSwap.AutoSize = True
        btnSwap.MinimumSize = New Size(80, 36)
        controlGrid.Controls.Add(btnSwap, 3, 0)
        controlGrid.SetRowSpan(btnSwap, 2)

        controlGrid.Controls.Add(New Label With {
            .Text = "Midpoint",
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .Margin = New Padding(3, 12, 3, 3)
        }, 0, 2)

        nudMidpoint.Minimum = 10D
        nudMidpoint.Maximum = 90D
        nudMidpoint.Dock = DockStyle.Fill
        controlGrid.Controls.Add(nudMidpoint, 1, 2)

        controlGrid.Controls.Add(New Label With {
            .Text = "Intensity",
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .Margin = New Padding(3, 12, 3, 3)
        }, 0, 3)

        nudIntensity.Minimum = 0D
        nudIntensity.Maximum = 100D
        nudIntensity.Dock = DockStyle.Fill
        controlGrid.Controls.Add(nudIntensity, 1, 3)

        root.Controls.Add(controlGrid, 0, 1)

        lblSummary.AutoSize = True
        lblSummary.Font = New Font("Consolas", 9.5F, FontStyle.Bold)
        lblSummary.ForeColor = Color.FromArgb(240, 214, 120)
        lblSummary.Margin = New Padding(0, 14, 0, 0)
        root.Controls.Add(lblSummary, 0, 2)

        Dim buttons As New FlowLayoutPanel()
        buttons.Dock = DockStyle.Fill
        buttons.AutoSize = True
        buttons.FlowDirection = FlowDirection.RightToLeft
        buttons.Padding = New Padding(0, 16, 0, 0)
        buttons.WrapContents = True

        btnApply.Text = "Apply Gradient Map"
        btnApply.DialogResult = DialogResult.OK
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.AutoSize = True
        btnApply.MinimumSize = New Size(140, 36)

        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.AutoSize = True
        btnCancel.MinimumSize = New Size(90, 36)

        buttons.Controls.Add(btnApply)
        buttons.Controls.Add(btnCancel)
        root.Controls.Add(buttons, 0, 3)

        AcceptButton = btnApply
        CancelButton = btnCancel
        Controls.Add(root)
        Me.RightToLeft = RightToLeft.No
        RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

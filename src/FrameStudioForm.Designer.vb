Partial Class FrameStudioForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboStyle As ComboBox
    Friend WithEvents pnlColor As Panel
    Friend WithEvents nudThickness As NumericUpDown
    Friend WithEvents nudOpacity As NumericUpDown
    Friend WithEvents txtLayerName As TextBox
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
        cboStyle = New ComboBox()
        pnlColor = New Panel()
        nudThickness = New NumericUpDown()
        nudOpacity = New NumericUpDown()
        txtLayerName = New TextBox()
        btnCreate = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 4, .Padding = New Padding(22), .BackColor = Color.FromArgb(24, 26, 31)}
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim heading As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1}
        heading.Controls.Add(New Label() With {.Text = "FRAME & BORDER STUDIO", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 17.0!, FontStyle.Bold), .ForeColor = Color.White}, 0, 0)
        heading.Controls.Add(New Label() With {.Text = "Build a separate raster frame layer that can be moved, blended, hidden, restyled, or removed later.", .AutoSize = True, .MaximumSize = New Size(650, 0), .ForeColor = Color.FromArgb(188, 195, 210), .Margin = New Padding(0, 4, 0, 16)}, 0, 1)
        root.Controls.Add(heading, 0, 0)

        Dim fields As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .Padding = New Padding(16), .BackColor = Color.FromArgb(31, 33, 39)}
        fields.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 170))
        fields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        AddRow(fields, "Style", cboStyle, 0)
        AddRow(fields, "Color", pnlColor, 1)
        AddRow(fields, "Thickness (px)", nudThickness, 2)
        AddRow(fields, "Opacity (%)", nudOpacity, 3)
        AddRow(fields, "Layer name", txtLayerName, 4)

        cboStyle.DropDownStyle = ComboBoxStyle.DropDownList
        cboStyle.Dock = DockStyle.Fill
        pnlColor.Height = 34
        pnlColor.Dock = DockStyle.Fill
        pnlColor.BorderStyle = BorderStyle.FixedSingle
        pnlColor.Cursor = Cursors.Hand
        nudThickness.Minimum = 1
        nudThickness.Maximum = 2048
        nudThickness.Dock = DockStyle.Fill
        nudOpacity.Minimum = 0
        nudOpacity.Maximum = 100
        nudOpacity.Dock = DockStyle.Fill
        txtLayerName.Dock = DockStyle.Fill
        root.Controls.Add(fields, 0, 1)

        Dim styleHint As New Label() With {.Text = "Solid creates a classic border, Double adds an inset line, Neon creates layered glow strokes, and Film Matte emphasizes top/bottom cinematic bars.", .AutoSize = True, .MaximumSize = New Size(680, 0), .ForeColor = Color.FromArgb(192, 199, 212), .Margin = New Padding(0, 14, 0, 0)}
        root.Controls.Add(styleHint, 0, 2)

        Dim footer As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 16, 0, 0), .WrapContents = True}
        btnCreate.Text = "Create Frame Layer"
        btnCreate.DialogResult = DialogResult.OK
        btnCreate.Role = FuturisticButtonRole.Primary
        btnCreate.AutoSize = True
        btnCreate.MinimumSize = New Size(140, 36)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.AutoSize = True
        btnCancel.MinimumSize = New Size(90, 36)
        footer.Controls.Add(btnCreate)
        footer.Controls.Add(btnCancel)
        root.Controls.Add(footer, 0, 3)

        AcceptButton = btnCreate
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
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
        Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(820, 600)
        MinimumSize = New Size(620, 470)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = False
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Frame & Border Studio"
        Controls.Add(root)
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Sub AddRow(layoutPanel As TableLayoutPanel, caption As String, target As Control, rowIndex As Integer)
        layoutPanel.Controls.Add(New Label() With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(4, 10, 4, 4)}, 0, rowIndex)
        target.Margin = New Padding(4, 6, 4, 4)
        layoutPanel.Controls.Add(target, 1, rowIndex)
    End Sub

End Class

Partial Class LayerArrangeForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        btnLeft = New FuturisticButton()
        btnHCenter = New FuturisticButton()
        btnRight = New FuturisticButton()
        btnTop = New FuturisticButton()
        btnVCenter = New FuturisticButton()
        btnBottom = New FuturisticButton()
        btnDistributeH = New FuturisticButton()
        btnDistributeV = New FuturisticButton()
        btnCancel = New FuturisticButton()

        SuspendLayout()
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        Font = New Font("Segoe UI", 9.25F, FontStyle.Regular, GraphicsUnit.Point)
        DoubleBuffered = True
        ResizeRedraw = True
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(560, 390)
        ClientSize = New Size(780, 560)
        MinimumSize = New Size(600, 450)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        Text = "Adaptive Layer Arrange Studio"

        Dim root As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 4,
            .Padding = New System.Windows.Forms.Padding(22),
            .BackColor = Color.Transparent
        }
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .Controls.Add(New Label() With {
                .Text = "LAYER ARRANGE STUDIO",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(113, 216, 255),
                .Margin = New System.Windows.Forms.Padding(0, 0, 0, 8)
            }, 0, 0)
            .Controls.Add(New Label() With {
                .Text = "Align the active layer to the canvas or distribute unlocked layers with precision.",
                .AutoSize = True,
                .MaximumSize = New Size(680, 0),
                .ForeColor = Color.FromArgb(192, 205, 228),
                .Margin = New System.Windows.Forms.Padding(0, 0, 0, 16)
            }, 0, 1)
            Dim grid As New TableLayoutPanel() With {
                .Dock = DockStyle.Fill,
                .ColumnCount = 3,
                .RowCount = 3,
                .Padding = New System.Windows.Forms.Padding(0, 8, 0, 8)
            }
            For i As Integer = 0 To 2
                grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3333F))
            Next
            For i As Integer = 0 To 2
                grid.RowStyles.Add(New RowStyle(SizeType.Percent, 33.3333F))
            Next
            ConfigureActionButton(btnLeft, "Align Left", LayerArrangeAction.AlignLeft)
            ConfigureActionButton(btnHCenter, "Horizontal Center", LayerArrangeAction.AlignHorizontalCenter)
            ConfigureActionButton(btnRight, "Align Right", LayerArrangeAction.AlignRight)
            ConfigureActionButton(btnTop, "Align Top", LayerArrangeAction.AlignTop)
            ConfigureActionButton(btnVCenter, "Vertical Center", LayerArrangeAction.AlignVerticalCenter)
            ConfigureActionButton(btnBottom, "Align Bottom", LayerArrangeAction.AlignBottom)
            ConfigureActionButton(btnDistributeH, "Distribute Horizontal", LayerArrangeAction.DistributeHorizontal)
            ConfigureActionButton(btnDistributeV, "Distribute Vertical", LayerArrangeAction.DistributeVertical)
            btnDistributeH.Role = FuturisticButtonRole.Primary
            btnDistributeV.Role = FuturisticButtonRole.Primary
            grid.Controls.Add(btnLeft, 0, 0)
            grid.Controls.Add(btnHCenter, 1, 0)
            grid.Controls.Add(btnRight, 2, 0)
            grid.Controls.Add(btnTop, 0, 1)
            grid.Controls.Add(btnVCenter, 1, 1)
            grid.Controls.Add(btnBottom, 2, 1)
            grid.Controls.Add(btnDistributeH, 0, 2)
            grid.SetColumnSpan(btnDistributeH, 1)
            grid.Controls.Add(btnDistributeV, 1, 2)
            grid.SetColumnSpan(btnDistributeV, 2)
            .Controls.Add(grid, 0, 2)
            Dim footer As New FlowLayoutPanel() With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .FlowDirection = FlowDirection.RightToLeft,
                .WrapContents = True,
                .Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
            }
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.MinimumSize = New Size(110, 40)
            footer.Controls.Add(btnCancel)
            .Controls.Add(footer, 0, 3)
        End With
        Controls.Add(root)
        CancelButton = btnCancel
        ResumeLayout(True)
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Friend WithEvents btnLeft As FuturisticButton
    Friend WithEvents btnHCenter As FuturisticButton
    Friend WithEvents btnRight As FuturisticButton
    Friend WithEvents btnTop As FuturisticButton
    Friend WithEvents btnVCenter As FuturisticButton
    Friend WithEvents btnBottom As FuturisticButton
    Friend WithEvents btnDistributeH As FuturisticButton
    Friend WithEvents btnDistributeV As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton
End Class

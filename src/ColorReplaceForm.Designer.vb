Partial Class ColorReplaceForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlSourceColor As System.Windows.Forms.Panel
    Friend WithEvents pnlTargetColor As System.Windows.Forms.Panel
    Friend WithEvents nudTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        pnlSourceColor = New System.Windows.Forms.Panel()
        pnlTargetColor = New System.Windows.Forms.Panel()
        nudTolerance = New System.Windows.Forms.NumericUpDown()
        lblSummary = New System.Windows.Forms.Label()
        btnApply = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New System.Windows.Forms.TableLayoutPanel()
        root.Dock = System.Windows.Forms.DockStyle.Fill
        root.ColumnCount = 1
        root.RowCount = 6
        root.Padding = New System.Windows.Forms.Padding(28)
        root.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        With root
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0F))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        End With

        root.Controls.Add(New System.Windows.Forms.Label() With {
            .Text = "REPLACE COLOR STUDIO",
            .AutoSize = True,
            .Font = New System.Drawing.Font("Segoe UI Semibold", 18.0F, System.Drawing.FontStyle.Bold),
            .ForeColor = System.Drawing.Color.FromArgb(104, 225, 255),
            .Margin = New System.Windows.Forms.Padding(0, 0, 0, 5)
        }, 0, 0)

        root.Controls.Add(New System.Windows.Forms.Label() With {
            .Text = "Replace a color range on the active layer using RGB-distance tolerance while preserving alpha.",
            .AutoSize = True,
            .MaximumSize = New System.Drawing.Size(820, 0),
            .ForeColor = System.Drawing.Color.FromArgb(187, 204, 230),
            .Margin = New System.Windows.Forms.Padding(0, 0, 0, 18)
        }, 0, 1)

        Dim card As New FuturisticCardPanel() With {
            .Dock = System.Windows.Forms.DockStyle.Top,
            .AutoSize = True,
            .Padding = New System.Windows.Forms.Padding(18)
        }

        Dim grid As New System.Windows.Forms.TableLayoutPanel()
        grid.Dock = System.Windows.Forms.DockStyle.Top
        grid.AutoSize = True
        grid.ColumnCount = 4
        grid.RowCount = 2
        With grid
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0F))
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0F))
        End With

        grid.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Source color", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left, .Margin = New System.Windows.Forms.Padding(0, 10, 12, 10)}, 0, 0)
        pnlSourceColor.MinimumSize = New System.Drawing.Size(150, 54)
        pnlSourceColor.Dock = System.Windows.Forms.DockStyle.Fill
        pnlSourceColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnlSourceColor.Cursor = System.Windows.Forms.Cursors.Hand
        pnlSourceColor.Margin = New System.Windows.Forms.Padding(0, 4, 18, 8)
        grid.Controls.Add(pnlSourceColor, 1, 0)

        grid.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Target color", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left, .Margin = New System.Windows.Forms.Padding(0, 10, 12, 10)}, 2, 0)
        pnlTargetColor.MinimumSize = New System.Drawing.Size(150, 54)
        pnlTargetColor.Dock = System.Windows.Forms.DockStyle.Fill
        pnlTargetColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnlTargetColor.Cursor = System.Windows.Forms.Cursors.Hand
        pnlTargetColor.Margin = New System.Windows.Forms.Padding(0, 4, 0, 8)
        grid.Controls.Add(pnlTargetColor, 3, 0)

        grid.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Tolerance", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left, .Margin = New System.Windows.Forms.Padding(0, 10, 12, 10)}, 0, 1)
        nudTolerance.Minimum = 0D
        nudTolerance.Maximum = 255D
        nudTolerance.Increment = 1D
        nudTolerance.Dock = System.Windows.Forms.DockStyle.Left
        nudTolerance.Width = 170
        grid.Controls.Add(nudTolerance, 1, 1)

        card.Controls.Add(grid)
        root.Controls.Add(card, 0, 2)

        lblSummary.AutoSize = True
        lblSummary.MaximumSize = New System.Drawing.Size(820, 0)
        lblSummary.ForeColor = System.Drawing.Color.FromArgb(148, 218, 255)
        lblSummary.Margin = New System.Windows.Forms.Padding(0, 16, 0, 0)
        root.Controls.Add(lblSummary, 0, 3)

        Dim hint As New FuturisticCardPanel() With {
            .Dock = System.Windows.Forms.DockStyle.Top,
            .AutoSize = True,
            .Padding = New System.Windows.Forms.Padding(16),
            .Margin = New System.Windows.Forms.Padding(0, 16, 0, 0)
        }
        hint.Controls.Add(New System.Windows.Forms.Label() With {
            .Text = "Tip: click either swatch to choose a color. Lower tolerance is precise; higher tolerance includes nearby shades. The operation is fully undoable.",
            .AutoSize = True,
            .MaximumSize = New System.Drawing.Size(800, 0),
            .ForeColor = System.Drawing.Color.FromArgb(190, 204, 226)
        })
        root.Controls.Add(hint, 0, 4)

        Dim buttons As New System.Windows.Forms.FlowLayoutPanel()
        buttons.Dock = System.Windows.Forms.DockStyle.Fill
        buttons.AutoSize = True
        buttons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        buttons.WrapContents = True
        buttons.Padding = New System.Windows.Forms.Padding(0, 16, 0, 0)
        With btnApply
            .Text = "Replace Color"
            .Role = FuturisticButtonRole.Primary
            .DialogResult = System.Windows.Forms.DialogResult.OK
            .MinimumSize = New System.Drawing.Size(150, 46)
        End With
        With btnCancel
            .Text = "Cancel"
            .DialogResult = System.Windows.Forms.DialogResult.Cancel
            .MinimumSize = New System.Drawing.Size(110, 46)
        End With
        buttons.Controls.Add(btnCancel)
        buttons.Controls.Add(btnApply)
        root.Controls.Add(buttons, 0, 5)

        AcceptButton = btnApply
        CancelButton = btnCancel
        Controls.Add(root)
        ClientSize = New System.Drawing.Size(900, 650)
        MinimumSize = New System.Drawing.Size(680, 500)
        AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New System.Drawing.Size(28, 28)
        KeyPreview = True
        DoubleBuffered = True
        ResizeRedraw = True
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ShowInTaskbar = False
        HelpButton = False
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        Text = "Replace Color Studio • V929000000"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

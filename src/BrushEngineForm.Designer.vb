Option Explicit On
Option Infer On
Option Strict On

Partial Class BrushEngineForm
    Inherits CommercialFormBase

    Friend WithEvents nudSize As NumericUpDown
    Friend WithEvents nudOpacity As NumericUpDown
    Friend WithEvents nudHardness As NumericUpDown
    Friend WithEvents nudSpacing As NumericUpDown
    Friend WithEvents pnlPreview As Panel
    Friend WithEvents btnSoft As FuturisticButton
    Friend WithEvents btnInking As FuturisticButton
    Friend WithEvents btnPainter As FuturisticButton
    Friend WithEvents btnAirbrush As FuturisticButton
    Friend WithEvents btnOK As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        nudSize = New NumericUpDown()
        nudOpacity = New NumericUpDown()
        nudHardness = New NumericUpDown()
        nudSpacing = New NumericUpDown()
        pnlPreview = New Panel()
        btnSoft = New FuturisticButton()
        btnInking = New FuturisticButton()
        btnPainter = New FuturisticButton()
        btnAirbrush = New FuturisticButton()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim rootLayout As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(20),
            .ColumnCount = 1,
            .RowCount = 6,
            .BackColor = Color.Transparent
        }
        With rootLayout.RowStyles
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.Absolute, 150))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.Percent, 100))
            .Add(New RowStyle(SizeType.AutoSize))
        End With

        rootLayout.Controls.Add(New Label() With {
            .Text = "APEX BRUSH ENGINE",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 15, FontStyle.Bold),
            .ForeColor = Color.FromArgb(100, 224, 255),
            .Margin = New Padding(0, 0, 0, 4)
        }, 0, 0)

        rootLayout.Controls.Add(New Label() With {
            .Text = "Tune stroke geometry, opacity, edge softness, and dab spacing. Presets stay fully editable.",
            .AutoSize = True,
            .MaximumSize = New Size(760, 0),
            .ForeColor = Color.FromArgb(194, 207, 230),
            .Margin = New Padding(0, 0, 0, 12)
        }, 0, 1)

        pnlPreview.Dock = DockStyle.Fill
        pnlPreview.Margin = New Padding(0, 4, 0, 12)
        pnlPreview.BackColor = Color.FromArgb(12, 17, 29)
        rootLayout.Controls.Add(pnlPreview, 0, 2)

        Dim grid As New TableLayoutPanel With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 4,
            .RowCount = 2,
            .Margin = New Padding(0, 0, 0, 12)
        }
        With grid.ColumnStyles
            .Add(New ColumnStyle(SizeType.Percent, 25))
            .Add(New ColumnStyle(SizeType.Percent, 25))
            .Add(New ColumnStyle(SizeType.Percent, 25))
            .Add(New ColumnStyle(SizeType.Percent, 25))
        End With

        Dim labels = New String() {"Size (px)", "Opacity %", "Hardness %", "Spacing %"}
        Dim inputs = New NumericUpDown() {nudSize, nudOpacity, nudHardness, nudSpacing}

        For index = 0 To 3
            grid.Controls.Add(New Label() With {
                .Text = labels(index),
                .Dock = DockStyle.Fill,
                .TextAlign = ContentAlignment.MiddleLeft,
                .AutoSize = True,
                .Margin = New Padding(0, 0, 8, 4)
            }, index, 0)

            inputs(index).Dock = DockStyle.Fill
            inputs(index).Margin = New Padding(0, 0, 10, 0)
            grid.Controls.Add(inputs(index), index, 1)
        Next

        nudSize.Minimum = 1
        nudSize.Maximum = 500
        nudOpacity.Minimum = 1
        nudOpacity.Maximum = 100
        nudHardness.Minimum = 1
        nudHardness.Maximum = 100
        nudSpacing.Minimum = 1
        nudSpacing.Maximum = 250

        rootLayout.Controls.Add(grid, 0, 3)

        Dim presetsHost As New FlowLayoutPanel With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .WrapContents = True,
            .Margin = New Padding(0, 0, 0, 12)
        }

        ConfigurePresetButton(btnSoft, "Soft Shade")
        ConfigurePresetButton(btnInking, "Precision Ink")
        ConfigurePresetButton(btnPainter, "Painter")
        ConfigurePresetButton(btnAirbrush, "Airbrush")

        presetsHost.Controls.AddRange(New Control() {btnSoft, btnInking, btnPainter, btnAirbrush})
        rootLayout.Controls.Add(presetsHost, 0, 4)

        Dim footer As New FlowLayoutPanel With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 12, 0, 0),
            .WrapContents = True
        }
        btnOK.Text = "Apply Brush"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Role = FuturisticButtonRole.Primary
        btnOK.MinimumSize = New Size(132, 40)

        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(96, 40)

        footer.Controls.Add(btnCancel)
        footer.Controls.Add(btnOK)
        rootLayout.Controls.Add(footer, 0, 5)

        AcceptButton = btnOK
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
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        StartPosition = FormStartPosition.CenterParent
        Text = "Apex Brush Engine"

        Controls.Add(rootLayout)
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub

End Class

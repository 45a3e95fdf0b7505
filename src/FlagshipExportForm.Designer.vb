Partial Public Class FlagshipExportForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents cboPreset As ComboBox
    Friend WithEvents cboFormat As ComboBox
    Friend WithEvents cboMode As ComboBox
    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents nudQuality As NumericUpDown
    Friend WithEvents btnExport As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        cboPreset = New ComboBox()
        cboFormat = New ComboBox()
        cboMode = New ComboBox()
        nudWidth = New NumericUpDown()
        nudHeight = New NumericUpDown()
        nudQuality = New NumericUpDown()
        btnExport = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 1,
            .RowCount = 5
        }
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        root.Controls.Add(New Label() With {
            .Text = "FLAGSHIP EXPORT CENTER",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(102, 218, 255),
            .Margin = New Padding(0, 0, 0, 8)
        }, 0, 0)

        root.Controls.Add(New Label() With {
            .Text = "Export the current composite through professional size presets without changing the source document.",
            .AutoSize = True,
            .MaximumSize = New Size(620, 0),
            .ForeColor = Color.FromArgb(201, 214, 235),
            .Margin = New Padding(0, 0, 0, 14)
        }, 0, 1)

        Dim card As New FuturisticCardPanel() With {
            .Dock = DockStyle.Top,
            .Padding = New Padding(14),
            .AutoSize = True
        }
        Dim grid As New TableLayoutPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 2,
            .RowCount = 6
        }
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))

        cboPreset.DropDownStyle = ComboBoxStyle.DropDownList
        cboPreset.Items.AddRange(New Object() {
            "Current Document",
            "HD 1920 × 1080",
            "4K UHD 3840 × 2160",
            "Social Square 1080 × 1080",
            "Portrait 1080 × 1350",
            "Story / Reel 1080 × 1920",
            "Web Hero 2560 × 1440",
            "Print 3000 × 2400"
        })
        cboFormat.DropDownStyle = ComboBoxStyle.DropDownList
        cboFormat.Items.AddRange(New Object() {"PNG", "JPEG"})
        cboMode.DropDownStyle = ComboBoxStyle.DropDownList
        cboMode.Items.AddRange(New Object() {"Fit", "Fill", "Stretch"})
        nudWidth.Minimum = 16
        nudWidth.Maximum = 16384
        nudHeight.Minimum = 16
        nudHeight.Maximum = 16384
        nudQuality.Minimum = 30
        nudQuality.Maximum = 100
        nudQuality.Value = 92

        AddRow(grid, 0, "Preset", cboPreset)
        AddRow(grid, 1, "Width", nudWidth)
        AddRow(grid, 2, "Height", nudHeight)
        AddRow(grid, 3, "Scale mode", cboMode)
        AddRow(grid, 4, "Format", cboFormat)
        AddRow(grid, 5, "JPEG quality", nudQuality)
        card.Controls.Add(grid)
        root.Controls.Add(card, 0, 2)

        root.Controls.Add(New Label() With {
            .Text = "Fit preserves the complete image with transparent/white padding. Fill crops to the target aspect ratio. Stretch uses the exact target dimensions.",
            .AutoSize = True,
            .MaximumSize = New Size(620, 0),
            .ForeColor = Color.FromArgb(165, 188, 220),
            .Margin = New Padding(0, 12, 0, 0)
        }, 0, 3)

        Dim actions As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 14, 0, 0),
            .WrapContents = True
        }
        btnExport.Text = "Export..."
        btnExport.DialogResult = DialogResult.OK
        btnExport.Role = FuturisticButtonRole.Primary
        btnExport.MinimumSize = New Size(120, 38)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(92, 38)
        actions.Controls.Add(btnCancel)
        actions.Controls.Add(btnExport)
        root.Controls.Add(actions, 0, 4)

        AcceptButton = btnExport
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
        ClientSize = New Size(840, 620)
        MinimumSize = New Size(620, 480)
        Controls.Add(root)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.CenterParent
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        Text = "Flagship Export Center"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

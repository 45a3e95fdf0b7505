Partial Class LayerTransformForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents nudX As NumericUpDown
    Friend WithEvents nudY As NumericUpDown
    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents chkKeepAspect As CheckBox
    Friend WithEvents cboResampling As ComboBox
    Friend WithEvents btnOK As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        nudX = New NumericUpDown()
        nudY = New NumericUpDown()
        nudWidth = New NumericUpDown()
        nudHeight = New NumericUpDown()
        chkKeepAspect = New CheckBox()
        cboResampling = New ComboBox()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        SuspendLayout()
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        BackColor = Color.FromArgb(31, 33, 39)
        ForeColor = Color.White
        Font = New Font("Segoe UI", 9.25F, FontStyle.Regular, GraphicsUnit.Point)
        DoubleBuffered = True
        ResizeRedraw = True
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(496, 396)
        ClientSize = New Size(800, 580)
        MinimumSize = New Size(600, 450)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = False
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        Text = "Smart Layer Transform"

        Dim mainLayout = New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 5,
            .Padding = New Padding(22)
        }
        With mainLayout.RowStyles
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.Percent, 100F))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.AutoSize))
        End With
        mainLayout.Controls.Add(New Label() With {
            .Text = "SMART LAYER TRANSFORM",
            .AutoSize = True,
            .Font = New Font("Segoe UI Semibold", 14.0F, FontStyle.Bold),
            .Margin = New Padding(0, 0, 0, 8)
        }, 0, 0)
        mainLayout.Controls.Add(New Label() With {
            .Text = "Precisely move and resample the active raster layer without changing the document canvas.",
            .AutoSize = True,
            .MaximumSize = New Size(560, 0),
            .ForeColor = Color.FromArgb(196, 202, 214),
            .Margin = New Padding(0, 0, 0, 16)
        }, 0, 1)

        Dim options = New TableLayoutPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 2,
            .RowCount = 5
        }
        With options.ColumnStyles
            .Add(New ColumnStyle(SizeType.Percent, 52F))
            .Add(New ColumnStyle(SizeType.Percent, 48F))
        End With
        For rowIndex = 0 To 4
            options.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next

        ConfigureNumber(nudX, -100000, 100000, 0)
        ConfigureNumber(nudY, -100000, 100000, 0)
        ConfigureNumber(nudWidth, 1, 16384, 1000)
        ConfigureNumber(nudHeight, 1, 16384, 1000)

        chkKeepAspect.Text = "Keep original aspect ratio"
        chkKeepAspect.Checked = True
        chkKeepAspect.AutoSize = True
        chkKeepAspect.Anchor = AnchorStyles.Left
        chkKeepAspect.Margin = New Padding(8, 10, 0, 10)

        cboResampling.DropDownStyle = ComboBoxStyle.DropDownList
        cboResampling.Items.AddRange(New Object() {"Nearest Neighbor", "High Quality Bilinear", "High Quality Bicubic"})
        cboResampling.Dock = DockStyle.Fill
        cboResampling.Margin = New Padding(8, 5, 0, 5)

        AddRow(options, 0, "Layer X offset", nudX)
        AddRow(options, 1, "Layer Y offset", nudY)
        AddRow(options, 2, "Layer width", nudWidth)
        AddRow(options, 3, "Layer height", nudHeight)
        AddRow(options, 4, "Resampling quality", cboResampling)
        mainLayout.Controls.Add(options, 0, 2)
        mainLayout.Controls.Add(chkKeepAspect, 0, 3)

        Dim buttons = New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .FlowDirection = FlowDirection.RightToLeft,
            .AutoSize = True,
            .WrapContents = True,
            .Padding = New Padding(0, 12, 0, 0)
        }
        btnOK.Text = "Apply Transform"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Role = FuturisticButtonRole.Primary
        btnOK.MinimumSize = New Size(140, 38)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(100, 38)
        buttons.Controls.Add(btnOK)
        buttons.Controls.Add(btnCancel)
        mainLayout.Controls.Add(buttons, 0, 4)

        Controls.Add(mainLayout)
        AcceptButton = btnOK
        CancelButton = btnCancel
        RightToLeft = Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Sub ConfigureNumber(editor As NumericUpDown, minimum As Decimal, maximum As Decimal, value As Decimal)
        editor.Minimum = minimum
        editor.Maximum = maximum
        editor.Value = value
        editor.DecimalPlaces = 0
        editor.Increment = 1
        editor.Dock = DockStyle.Fill
        editor.MinimumSize = New Size(160, 32)
        editor.Margin = New Padding(8, 5, 0, 5)
    End Sub

    Private Shared Sub AddRow(table As TableLayoutPanel, row As Integer, caption As String, editor As Control)
        Dim captionLabel As New Label() With {
            .Text = caption,
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .ForeColor = Color.FromArgb(225, 228, 235),
            .Margin = New Padding(0, 10, 8, 10)
        }
        table.Controls.Add(captionLabel, 0, row)
        table.Controls.Add(editor, 1, row)
    End Sub

End Class

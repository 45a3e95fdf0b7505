Partial Class SymmetryStudioForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboMode As ComboBox
    Friend WithEvents nudRotation As NumericUpDown
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblSummary As Label
    Private WithEvents btnApply As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If picPreview IsNot Nothing AndAlso picPreview.Image IsNot Nothing Then
                picPreview.Image.Dispose()
                picPreview.Image = Nothing
            End If
            If _previewSource IsNot Nothing Then _previewSource.Dispose()
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cboMode = New ComboBox()
        Me.nudRotation = New NumericUpDown()
        Me.picPreview = New PictureBox()
        Me.lblSummary = New Label()
        Me.btnApply = New FuturisticButton()
        Me.btnCancel = New FuturisticButton()

        Dim rootLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 4,
            .Padding = New Padding(18),
            .BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        }
        With rootLayout
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With

        Dim header = New FuturisticCardPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowOnly,
            .Margin = New Padding(0, 0, 0, 12),
            .Padding = New Padding(16)
        }
        Dim headerStack = New TableLayoutPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowOnly,
            .ColumnCount = 1,
            .RowCount = 2,
            .BackColor = Color.Transparent
        }
        With headerStack
            .Controls.Add(New Label() With {
                .Text = "SYMMETRY & KALEIDOSCOPE STUDIO",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 16F, FontStyle.Bold),
                .ForeColor = System.Drawing.Color.FromArgb(102, 218, 255)
            }, 0, 0)
            .Controls.Add(New Label() With {
                .Text = "Mirror compositions or remap the active layer into radial creative symmetry.",
                .AutoSize = True,
                .ForeColor = System.Drawing.Color.FromArgb(185, 199, 225),
                .Margin = New Padding(0, 5, 0, 0)
            }, 0, 1)
        End With
        header.Controls.Add(headerStack)
        rootLayout.Controls.Add(header, 0, 0)

        Dim settingsRow = New TableLayoutPanel() With {
            .Dock = DockStyle.Top,
            .AutoSize = True,
            .ColumnCount = 4,
            .Padding = New Padding(6),
            .Margin = New Padding(0, 0, 0, 10)
        }
        With settingsRow
            .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42F))
            .Controls.Add(New Label() With {.Text="Mode", .AutoSize=True, .Anchor=AnchorStyles.Left, .ForeColor=System.Drawing.Color.FromArgb(200, 212, 235), .Margin=New Padding(4, 8, 10, 4)}, 0, 0)
            cboMode.Dock = DockStyle.Fill
            cboMode.DropDownStyle = ComboBoxStyle.DropDownList
            .Controls.Add(cboMode, 1, 0)
            .Controls.Add(New Label() With {.Text="Rotation", .AutoSize=True, .Anchor=AnchorStyles.Left, .ForeColor=System.Drawing.Color.FromArgb(200, 212, 235), .Margin=New Padding(18, 8, 10, 4)}, 2, 0)
            nudRotation.Dock = DockStyle.Fill
            nudRotation.Minimum = 0D
            nudRotation.Maximum = 359D
            .Controls.Add(nudRotation, 3, 0)
        End With
        rootLayout.Controls.Add(settingsRow, 0, 1)

        Dim previewHost = New FuturisticCardPanel() With {.Dock = DockStyle.Fill, .Padding = New Padding(10), .Margin = New Padding(0, 0, 0, 12)}
        Dim previewStack = New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 2,
            .BackColor = Color.Transparent
        }
        With previewStack
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
        End With
        picPreview.Dock = DockStyle.Fill
        picPreview.SizeMode = PictureBoxSizeMode.Zoom
        picPreview.BackColor = System.Drawing.Color.FromArgb(5, 8, 16)
        lblSummary.Dock = DockStyle.Fill
        lblSummary.TextAlign = ContentAlignment.MiddleCenter
        lblSummary.ForeColor = System.Drawing.Color.FromArgb(172, 187, 215)
        lblSummary.Padding = New Padding(0, 8, 0, 2)
        previewStack.Controls.Add(picPreview, 0, 0)
        previewStack.Controls.Add(lblSummary, 0, 1)
        previewHost.Controls.Add(previewStack)
        rootLayout.Controls.Add(previewHost, 0, 2)

        Dim buttons = New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .WrapContents = True
        }
        btnApply.Text = "Apply Symmetry"
        btnApply.DialogResult = DialogResult.OK
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Size(140, 38)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(100, 38)
        buttons.Controls.Add(btnApply)
        buttons.Controls.Add(btnCancel)
        rootLayout.Controls.Add(buttons, 0, 3)

        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(320, 150)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.MinimumSize = New System.Drawing.Size(600, 440)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.HelpButton = False
        Me.ShowInTaskbar = False
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Text = "Symmetry & Kaleidoscope Studio"
        Me.AcceptButton = Me.btnApply
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(rootLayout)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

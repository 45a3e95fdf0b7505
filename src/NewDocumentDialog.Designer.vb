Option Explicit On

Partial Class NewDocumentDialog
    Inherits CommercialFormBase

    Friend WithEvents nudWidth As NumericUpDown
    Friend WithEvents nudHeight As NumericUpDown
    Friend WithEvents cboBackground As ComboBox
    Private WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()

        nudWidth = New NumericUpDown()
        nudHeight = New NumericUpDown()
        cboBackground = New ComboBox()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 2,
            .RowCount = 4
        }
        With root
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 60.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))

            .Controls.Add(New Label With {
                .Text = "Width (px)",
                .Dock = DockStyle.Fill,
                .TextAlign = ContentAlignment.MiddleLeft,
                .Margin = New Padding(0, 7, 8, 7)
            }, 0, 0)
            .Controls.Add(nudWidth, 1, 0)

            .Controls.Add(New Label With {
                .Text = "Height (px)",
                .Dock = DockStyle.Fill,
                .TextAlign = ContentAlignment.MiddleLeft,
                .Margin = New Padding(0, 7, 8, 7)
            }, 0, 1)
            .Controls.Add(nudHeight, 1, 1)

            .Controls.Add(New Label With {
                .Text = "Background",
                .Dock = DockStyle.Fill,
                .TextAlign = ContentAlignment.MiddleLeft,
                .Margin = New Padding(0, 7, 8, 7)
            }, 0, 2)
            .Controls.Add(cboBackground, 1, 2)

            nudWidth.Minimum = 1D
            nudWidth.Maximum = 16384D
            nudWidth.Dock = DockStyle.Fill
            nudHeight.Minimum = 1D
            nudHeight.Maximum = 16384D
            nudHeight.Dock = DockStyle.Fill

            cboBackground.DropDownStyle = ComboBoxStyle.DropDownList
            cboBackground.Items.AddRange(New Object() {"Transparent", "White", "Black"})
            cboBackground.Dock = DockStyle.Fill

            Dim buttons As New FlowLayoutPanel With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .FlowDirection = FlowDirection.RightToLeft,
                .Padding = New Padding(0, 14, 0, 0),
                .WrapContents = True
            }
            btnOK.Text = "Create"
            btnOK.DialogResult = DialogResult.OK
            btnOK.Role = FuturisticButtonRole.Primary
            btnOK.AutoSize = True
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.AutoSize = True
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            .SetColumnSpan(buttons, 2)
            .Controls.Add(buttons, 0, 3)
        End With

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
        AutoScrollMinSize = New Size(396, 226)
        ClientSize = New Size(500, 280)
        MinimumSize = New Size(400, 240)
        Controls.Add(root)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "New Document"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

Partial Class WatermarkForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents txtText As TextBox
    Friend WithEvents nudSize As NumericUpDown
    Friend WithEvents nudOpacity As NumericUpDown
    Friend WithEvents cboPlacement As ComboBox
    Friend WithEvents nudMargin As NumericUpDown
    Friend WithEvents pnlColor As Panel
    Friend WithEvents btnColor As FuturisticButton
    Friend WithEvents btnOK As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        txtText = New TextBox()
        nudSize = New NumericUpDown()
        nudOpacity = New NumericUpDown()
        cboPlacement = New ComboBox()
        nudMargin = New NumericUpDown()
        pnlColor = New Panel()
        btnColor = New FuturisticButton()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim l As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(20), .ColumnCount = 2, .RowCount = 8, .BackColor = Color.FromArgb(25, 27, 32)}
        With l
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 150))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Dim title As New Label With {.Text = "WATERMARK & BRANDING", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 13, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 0, 0, 14)}
            .Controls.Add(title, 0, 0) : .SetColumnSpan(title, 2)
            AddLabel(l, 1, "Text") : txtText.Dock = DockStyle.Fill : txtText.Text = "© Dravoto Systems" : .Controls.Add(txtText, 1, 1)
            AddLabel(l, 2, "Font size") : ConfigureNumeric(nudSize, 8D, 300D, 36D) : .Controls.Add(nudSize, 1, 2)
            AddLabel(l, 3, "Opacity %") : ConfigureNumeric(nudOpacity, 1D, 100D, 70D) : .Controls.Add(nudOpacity, 1, 3)
            AddLabel(l, 4, "Placement") : cboPlacement.Dock = DockStyle.Fill : cboPlacement.DropDownStyle = ComboBoxStyle.DropDownList : cboPlacement.Items.AddRange(New Object() {"Top Left", "Top Right", "Center", "Bottom Left", "Bottom Right"}) : .Controls.Add(cboPlacement, 1, 4)
            AddLabel(l, 5, "Margin (px)") : ConfigureNumeric(nudMargin, 0D, 1000D, 24D) : .Controls.Add(nudMargin, 1, 5)
            AddLabel(l, 6, "Color")
            Dim c As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
            With c
                pnlColor.Size = New Size(58, 32) : pnlColor.BorderStyle = BorderStyle.FixedSingle : btnColor.Text = "Choose..." : btnColor.AutoSize = True : btnColor.MinimumSize = New Size(92, 32)
                .Controls.Add(pnlColor) : .Controls.Add(btnColor)
            End With
            .Controls.Add(c, 1, 6)
            Dim b As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 14, 0, 0), .WrapContents = True}
            With b
                btnOK.Text = "Create Watermark Layer" : btnOK.DialogResult = DialogResult.OK : btnOK.Role = FuturisticButtonRole.Primary : btnOK.AutoSize = True : btnOK.MinimumSize = New Size(160, 38)
                btnCancel.Text = "Cancel" : btnCancel.DialogResult = DialogResult.Cancel : btnCancel.AutoSize = True : btnCancel.MinimumSize = New Size(100, 38)
                .Controls.Add(btnOK) : .Controls.Add(btnCancel)
            End With
            .Controls.Add(b, 0, 7) : .SetColumnSpan(b, 2)
        End With

        AcceptButton = btnOK : CancelButton = btnCancel : AutoScaleDimensions = New SizeF(96, 96) : AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True : BackColor = Color.FromArgb(10, 14, 25) : ForeColor = Color.FromArgb(232, 239, 252) : AutoValidate = AutoValidate.EnablePreventFocusChange : AccessibleRole = AccessibleRole.Window : AutoScroll = True : AutoScrollMargin = New Size(28, 28) : AutoScrollMinSize = New Size(320, 150) : DoubleBuffered = True : ResizeRedraw = True
        BackColor = Color.FromArgb(25, 27, 32) : ForeColor = Color.White : ClientSize = New Size(820, 600) : MinimumSize = New Size(620, 470) : Controls.Add(l) : Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point) : FormBorderStyle = FormBorderStyle.Sizable : MaximizeBox = False : MinimizeBox = False : HelpButton = False : ShowInTaskbar = False : SizeGripStyle = SizeGripStyle.Show : StartPosition = FormStartPosition.CenterParent : Text = "Watermark & Branding" : RightToLeft = RightToLeft.No : RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub

    Private Shared Sub AddLabel(layout As TableLayoutPanel, row As Integer, caption As String)
        layout.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .ForeColor = Color.White, .Margin = New Padding(0, 9, 8, 7)}, 0, row)
    End Sub
    Private Shared Sub ConfigureNumeric(control As NumericUpDown, minimum As Decimal, maximum As Decimal, value As Decimal)
        control.Minimum = minimum : control.Maximum = maximum : control.Value = value : control.Dock = DockStyle.Fill : control.MinimumSize = New Size(130, 30) : control.Margin = New Padding(0, 5, 0, 5)
    End Sub
End Class

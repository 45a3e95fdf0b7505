Partial Class TextInputDialog
    Inherits CommercialFormBase

    Friend WithEvents txtText As TextBox
    Friend WithEvents cboFontFamily As ComboBox
    Friend WithEvents numFontSize As NumericUpDown
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents chkItalic As CheckBox
    Friend WithEvents chkUnderline As CheckBox
    Friend WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        txtText = New TextBox With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        cboFontFamily = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 220}
        numFontSize = New NumericUpDown With {.Minimum = 4, .Maximum = 1000, .DecimalPlaces = 1, .Width = 80}
        chkBold = New CheckBox With {.Text = "Bold", .AutoSize = True}
        chkItalic = New CheckBox With {.Text = "Italic", .AutoSize = True}
        chkUnderline = New CheckBox With {.Text = "Underline", .AutoSize = True}
        btnOK = New FuturisticButton With {.Text = "Place Text", .AutoSize = True, .Role = FuturisticButtonRole.Primary}
        btnCancel = New FuturisticButton With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 4}
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim fontPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 8, 0, 0)}
        fontPanel.Controls.AddRange(New Control() {cboFontFamily, numFontSize, chkBold, chkItalic, chkUnderline})
        Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0), .WrapContents = True}
        buttonPanel.Controls.Add(btnCancel)
        buttonPanel.Controls.Add(btnOK)
        layout.Controls.Add(New Label With {.Text = "Text to place on the active layer in the foreground color:", .AutoSize = True}, 0, 0)
        layout.Controls.Add(txtText, 0, 1)
        layout.Controls.Add(fontPanel, 0, 2)
        layout.Controls.Add(buttonPanel, 0, 3)
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(560, 320)
        MinimumSize = New Size(420, 260)
        Controls.Add(layout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        ShowInTaskbar = False
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Add Text"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

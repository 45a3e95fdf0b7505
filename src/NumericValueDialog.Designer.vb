Partial Class NumericValueDialog
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPrompt As Label
    Friend WithEvents nudValue As NumericUpDown
    Friend WithEvents btnOK As FuturisticButton
    Private WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        lblPrompt = New Label()
        nudValue = New NumericUpDown()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim mainLayout As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 1,
            .RowCount = 3
        }

        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        lblPrompt.AutoSize = True
        lblPrompt.Margin = New Padding(0, 0, 0, 8)

        nudValue.Dock = DockStyle.Top
        nudValue.ThousandsSeparator = True

        Dim buttonPanel As New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .AutoSize = True,
            .FlowDirection = FlowDirection.RightToLeft,
            .Padding = New Padding(0, 12, 0, 0),
            .WrapContents = True
        }

        btnOK.Text = "Apply"
        btnOK.AutoSize = True
        btnOK.DialogResult = DialogResult.OK
        btnOK.Role = FuturisticButtonRole.Primary

        btnCancel.Text = "Cancel"
        btnCancel.AutoSize = True
        btnCancel.DialogResult = DialogResult.Cancel

        buttonPanel.Controls.Add(btnCancel)
        buttonPanel.Controls.Add(btnOK)

        mainLayout.Controls.Add(lblPrompt, 0, 0)
        mainLayout.Controls.Add(nudValue, 0, 1)
        mainLayout.Controls.Add(buttonPanel, 0, 2)

        AcceptButton = btnOK
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True

        BackColor = Drawing.Color.FromArgb(10, 14, 25)
        ForeColor = Drawing.Color.FromArgb(232, 239, 252)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(356, 150)
        ClientSize = New Size(440, 180)
        MinimumSize = New Size(360, 165)
        Controls.Add(mainLayout)
        Font = New Drawing.Font("Segoe UI", 9.75!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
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
        Text = "Value"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

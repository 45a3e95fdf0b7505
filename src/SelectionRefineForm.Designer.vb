Partial Class SelectionRefineForm
    Inherits CommercialFormBase

    Friend WithEvents numAmount As NumericUpDown
    Friend WithEvents presetPanel As FlowLayoutPanel
    Friend WithEvents lblResult As Label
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
        numAmount = New NumericUpDown With {.Minimum = -16384, .Maximum = 16384, .Width = 120}
        presetPanel = New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        lblResult = New Label With {.AutoSize = True, .Margin = New Padding(0, 8, 0, 0)}
        btnOK = New FuturisticButton With {.Text = "Apply Refinement", .AutoSize = True, .DialogResult = DialogResult.OK, .Role = FuturisticButtonRole.Primary}
        btnCancel = New FuturisticButton With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 5}
        For row = 0 To 4
            layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next
        Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0), .WrapContents = True}
        buttonPanel.Controls.Add(btnCancel)
        buttonPanel.Controls.Add(btnOK)
        layout.Controls.Add(New Label With {.Text = "Expand (positive) or contract (negative) the selection on every side, in pixels:", .AutoSize = True}, 0, 0)
        layout.Controls.Add(numAmount, 0, 1)
        layout.Controls.Add(presetPanel, 0, 2)
        layout.Controls.Add(lblResult, 0, 3)
        layout.Controls.Add(buttonPanel, 0, 4)
        AcceptButton = btnOK
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(560, 400)
        MinimumSize = New Size(560, 440)
        Controls.Add(layout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        ShowInTaskbar = False
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Selection Refinement Studio"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

Partial Class LicenseForm
    Inherits CommercialFormBase

    Friend WithEvents lblState As Label
    Friend WithEvents lblMachine As Label
    Friend WithEvents txtLicenseKey As TextBox
    Friend WithEvents btnActivate As FuturisticButton
    Friend WithEvents lblDemo As Label
    Friend WithEvents btnDemo As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        lblState = New Label With {.AutoSize = True, .MaximumSize = New Size(560, 0), .Font = New Font("Segoe UI", 11.0F, FontStyle.Bold, GraphicsUnit.Point)}
        lblMachine = New Label With {.AutoSize = True, .Margin = New Padding(0, 8, 0, 8)}
        txtLicenseKey = New TextBox With {.Dock = DockStyle.Top}
        btnActivate = New FuturisticButton With {.Text = "Activate", .AutoSize = True, .Role = FuturisticButtonRole.Primary}
        lblDemo = New Label With {.AutoSize = True, .MaximumSize = New Size(560, 0), .Margin = New Padding(0, 12, 0, 0),
            .Text = "Demo mode opens the studio; export, batch, Universe/Legendary FX and Commercial Release are license-locked."}
        btnDemo = New FuturisticButton With {.Text = "Continue in Demo", .AutoSize = True}
        btnClose = New FuturisticButton With {.Text = "Close", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 7}
        For row = 0 To 6
            layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next
        Dim keyPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        keyPanel.Controls.Add(btnActivate)
        Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0), .WrapContents = True}
        buttonPanel.Controls.Add(btnClose)
        buttonPanel.Controls.Add(btnDemo)
        layout.Controls.Add(lblState, 0, 0)
        layout.Controls.Add(lblMachine, 0, 1)
        layout.Controls.Add(New Label With {.Text = "License key:", .AutoSize = True}, 0, 2)
        layout.Controls.Add(txtLicenseKey, 0, 3)
        layout.Controls.Add(keyPanel, 0, 4)
        layout.Controls.Add(lblDemo, 0, 5)
        layout.Controls.Add(buttonPanel, 0, 6)
        CancelButton = btnClose
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(620, 360)
        MinimumSize = New Size(480, 320)
        Controls.Add(layout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        Text = "SolveFen License & Demo Status"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

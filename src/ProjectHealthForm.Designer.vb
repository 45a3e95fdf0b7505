Partial Class ProjectHealthForm
    Inherits CommercialFormBase

    Friend WithEvents lblScore As Label
    Friend WithEvents prgScore As ProgressBar
    Friend WithEvents lblSummary As Label
    Friend WithEvents lstFindings As ListBox
    Friend WithEvents lblMemory As Label
    Private WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        lblScore = New Label With {.AutoSize = True, .Font = New Font("Segoe UI", 16.0F, FontStyle.Bold, GraphicsUnit.Point)}
        prgScore = New ProgressBar With {.Dock = DockStyle.Top, .Minimum = 0, .Maximum = 100, .Height = 18}
        lblSummary = New Label With {.AutoSize = True, .Margin = New Padding(0, 8, 0, 8)}
        lstFindings = New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .HorizontalScrollbar = True}
        lblMemory = New Label With {.AutoSize = True, .Margin = New Padding(0, 8, 0, 0)}
        btnClose = New FuturisticButton With {.Text = "Close", .AutoSize = True, .DialogResult = DialogResult.Cancel, .Role = FuturisticButtonRole.Primary}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 6}
        For Each style In {SizeType.AutoSize, SizeType.AutoSize, SizeType.AutoSize, SizeType.Percent, SizeType.AutoSize, SizeType.AutoSize}
            layout.RowStyles.Add(New RowStyle(style, 100))
        Next
        Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0)}
        buttonPanel.Controls.Add(btnClose)
        layout.Controls.Add(lblScore, 0, 0)
        layout.Controls.Add(prgScore, 0, 1)
        layout.Controls.Add(lblSummary, 0, 2)
        layout.Controls.Add(lstFindings, 0, 3)
        layout.Controls.Add(lblMemory, 0, 4)
        layout.Controls.Add(buttonPanel, 0, 5)
        AcceptButton = btnClose
        CancelButton = btnClose
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(640, 440)
        MinimumSize = New Size(480, 320)
        Controls.Add(layout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        ShowInTaskbar = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Project Health"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

Partial Class SafeAreaGuidesForm
    Inherits CommercialFormBase

    Friend WithEvents lstPresets As CheckedListBox
    Friend WithEvents chkCenter As CheckBox
    Friend WithEvents chkThirds As CheckBox
    Friend WithEvents chkReplace As CheckBox
    Friend WithEvents lstPreview As ListBox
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
        lstPresets = New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
        chkCenter = New CheckBox With {.Text = "Center guides", .AutoSize = True}
        chkThirds = New CheckBox With {.Text = "Rule-of-thirds guides", .AutoSize = True}
        chkReplace = New CheckBox With {.Text = "Replace existing guides", .AutoSize = True}
        lstPreview = New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        btnOK = New FuturisticButton With {.Text = "Add Guides", .AutoSize = True, .DialogResult = DialogResult.OK, .Role = FuturisticButtonRole.Primary}
        btnCancel = New FuturisticButton With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 2, .RowCount = 3}
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        layout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim optionsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True}
        optionsPanel.Controls.AddRange(New Control() {chkCenter, chkThirds, chkReplace})
        Dim leftPanel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 2}
        leftPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        leftPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        leftPanel.Controls.Add(lstPresets, 0, 0)
        leftPanel.Controls.Add(optionsPanel, 0, 1)
        Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 12, 0, 0), .WrapContents = True}
        buttonPanel.Controls.Add(btnCancel)
        buttonPanel.Controls.Add(btnOK)
        Dim lblIntro As New Label With {.Text = "Choose the safe areas to mark with guides:", .AutoSize = True}
        layout.Controls.Add(lblIntro, 0, 0)
        layout.SetColumnSpan(lblIntro, 2)
        layout.Controls.Add(leftPanel, 0, 1)
        layout.Controls.Add(lstPreview, 1, 1)
        layout.Controls.Add(buttonPanel, 0, 2)
        layout.SetColumnSpan(buttonPanel, 2)
        AcceptButton = btnOK
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        ClientSize = New Size(680, 420)
        MinimumSize = New Size(520, 320)
        Controls.Add(layout)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        ShowInTaskbar = False
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Safe Area Guides Studio"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

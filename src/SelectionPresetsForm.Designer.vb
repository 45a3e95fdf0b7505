Partial Class SelectionPresetsForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstSelections As System.Windows.Forms.ListBox
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents btnAddCurrent As FuturisticButton
    Friend WithEvents btnRename As FuturisticButton
    Friend WithEvents btnDelete As FuturisticButton
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        lstSelections = New ListBox()
        lblSummary = New Label()
        lblDetails = New Label()
        btnAddCurrent = New FuturisticButton()
        btnRename = New FuturisticButton()
        btnDelete = New FuturisticButton()
        btnApply = New FuturisticButton()
        btnClose = New FuturisticButton()

        SuspendLayout()

        Dim body As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 5, .Padding = New Padding(22), .BackColor = Color.Transparent}
        With body.ColumnStyles
            .Add(New ColumnStyle(SizeType.Percent, 100))
        End With
        With body.RowStyles
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.Percent, 100))
            .Add(New RowStyle(SizeType.AutoSize))
            .Add(New RowStyle(SizeType.AutoSize))
        End With

        Dim heading As New Label() With {.Text = "NAMED SELECTION PRESETS", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 16.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(94, 224, 255), .Margin = New Padding(0, 0, 0, 8)}
        body.Controls.Add(heading, 0, 0)

        lblSummary.AutoSize = True
        lblSummary.ForeColor = Color.FromArgb(184, 205, 234)
        lblSummary.Margin = New Padding(0, 0, 0, 12)
        body.Controls.Add(lblSummary, 0, 1)

        Dim split As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 1, .Margin = New Padding(0), .BackColor = Color.Transparent}
        With split.ColumnStyles
            .Add(New ColumnStyle(SizeType.Percent, 64))
            .Add(New ColumnStyle(SizeType.Percent, 36))
        End With

        lstSelections.Dock = DockStyle.Fill
        lstSelections.IntegralHeight = False
        lstSelections.Margin = New Padding(0, 0, 12, 0)
        split.Controls.Add(lstSelections, 0, 0)

        Dim detailsCard As New FuturisticCardPanel() With {.Dock = DockStyle.Fill, .Padding = New Padding(16), .Margin = New Padding(0)}
        lblDetails.Dock = DockStyle.Fill
        lblDetails.Text = "Choose a saved selection."
        lblDetails.ForeColor = Color.FromArgb(211, 224, 244)
        detailsCard.Controls.Add(lblDetails)
        split.Controls.Add(detailsCard, 1, 0)
        body.Controls.Add(split, 0, 2)

        Dim managementRow As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Margin = New Padding(0), .Padding = New Padding(0, 14, 0, 0)}
        btnAddCurrent.Text = "Save Current"
        btnAddCurrent.Role = FuturisticButtonRole.Success
        btnRename.Text = "Rename"
        btnDelete.Text = "Delete"
        btnDelete.Role = FuturisticButtonRole.Danger
        For Each btn In New FuturisticButton() {btnAddCurrent, btnRename, btnDelete}
            btn.MinimumSize = New Size(120, 46)
            btn.Margin = New Padding(0, 0, 8, 8)
            managementRow.Controls.Add(btn)
        Next
        body.Controls.Add(managementRow, 0, 3)

        Dim decisionRow As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True, .Padding = New Padding(0, 8, 0, 0)}
        btnApply.Text = "Apply Selection"
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Size(150, 46)
        btnClose.Text = "Close"
        btnClose.Role = FuturisticButtonRole.Neutral
        btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnClose.MinimumSize = New Size(110, 46)
        decisionRow.Controls.Add(btnClose)
        decisionRow.Controls.Add(btnApply)
        body.Controls.Add(decisionRow, 0, 4)

        CancelButton = btnClose
        Controls.Add(body)

        ResumeLayout(True)
        PerformLayout()


        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = Global.System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        KeyPreview = True
        DoubleBuffered = True
        ResizeRedraw = True
        FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.Sizable
        SizeGripStyle = Global.System.Windows.Forms.SizeGripStyle.Show
        StartPosition = Global.System.Windows.Forms.FormStartPosition.CenterParent
        ShowInTaskbar = False
        HelpButton = False
        RightToLeft = Global.System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        ClientSize = New Size(860, 620)
        MinimumSize = New Size(680, 500)
        Text = "Named Selection Presets • V929000000"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
End Sub
End Class

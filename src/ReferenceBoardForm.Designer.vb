Imports System.ComponentModel

Partial Class ReferenceBoardForm
    Inherits CommercialFormBase

    Private components As IContainer
    Friend WithEvents lstReferences As ListBox
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblInfo As Label
    Friend WithEvents btnAdd As FuturisticButton
    Friend WithEvents btnRemove As FuturisticButton
    Friend WithEvents btnClear As FuturisticButton
    Friend WithEvents btnCopyPath As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New Container()
        lstReferences = New ListBox()
        picPreview = New PictureBox()
        lblInfo = New Label()
        btnAdd = New FuturisticButton()
        btnRemove = New FuturisticButton()
        btnClear = New FuturisticButton()
        btnCopyPath = New FuturisticButton()
        btnClose = New FuturisticButton()

        Dim root = New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(16), .ColumnCount = 2, .RowCount = 3}
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 300))
        root.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim header = New Label With {.Text = "FLAGSHIP REFERENCE BOARD", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 14, FontStyle.Bold), .ForeColor = Color.FromArgb(102, 218, 255), .Margin = New Padding(0, 0, 0, 12)}
        root.SetColumnSpan(header, 2)
        root.Controls.Add(header, 0, 0)

        Dim left = New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 2, .Margin = New Padding(0, 0, 12, 0)}
        left.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        left.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        lstReferences.Dock = DockStyle.Fill
        lstReferences.IntegralHeight = False
        left.Controls.Add(lstReferences, 0, 0)

        Dim actionFlow = New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .WrapContents = True, .Padding = New Padding(0, 8, 0, 0)}
        btnAdd.Text = "Add Images" : btnAdd.MinimumSize = New Size(105, 36) : btnAdd.Role = FuturisticButtonRole.Primary
        btnRemove.Text = "Remove" : btnRemove.MinimumSize = New Size(84, 36)
        btnClear.Text = "Clear" : btnClear.MinimumSize = New Size(72, 36) : btnClear.Role = FuturisticButtonRole.Danger
        actionFlow.Controls.AddRange({btnAdd, btnRemove, btnClear})
        left.Controls.Add(actionFlow, 0, 1)
        root.Controls.Add(left, 0, 1)

        Dim previewCard = New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(12)}
        picPreview.Dock = DockStyle.Fill
        picPreview.SizeMode = PictureBoxSizeMode.Zoom
        picPreview.BackColor = Color.FromArgb(8, 12, 22)
        previewCard.Controls.Add(picPreview)
        root.Controls.Add(previewCard, 1, 1)

        Dim footer = New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .ColumnCount = 2}
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        footer.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        lblInfo.Text = "No reference selected" : lblInfo.AutoSize = True : lblInfo.ForeColor = Color.FromArgb(190, 207, 232) : lblInfo.Margin = New Padding(0, 10, 0, 0)
        footer.Controls.Add(lblInfo, 0, 0)
        Dim buttons = New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True}
        btnClose.Text = "Close" : btnClose.DialogResult = DialogResult.Cancel : btnClose.MinimumSize = New Size(88, 36)
        btnCopyPath.Text = "Copy Path" : btnCopyPath.MinimumSize = New Size(100, 36)
        buttons.Controls.Add(btnClose) : buttons.Controls.Add(btnCopyPath)
        footer.Controls.Add(buttons, 1, 0) : root.SetColumnSpan(footer, 2)
        root.Controls.Add(footer, 0, 2)
        CancelButton = btnClose

        AutoScaleDimensions = New SizeF(96, 96) : AutoScaleMode = AutoScaleMode.Dpi : KeyPreview = True : BackColor = Color.FromArgb(10, 14, 25) : ForeColor = Color.FromArgb(232, 239, 252) : AutoValidate = AutoValidate.EnablePreventFocusChange : AccessibleRole = AccessibleRole.Window : AutoScroll = True : AutoScrollMargin = New Size(28, 28) : AutoScrollMinSize = New Size(320, 150) : ClientSize = New Size(900, 600) : MinimumSize = New Size(650, 460) : Controls.Add(root) : Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point) : FormBorderStyle = FormBorderStyle.Sizable : MaximizeBox = True : StartPosition = FormStartPosition.CenterParent : HelpButton = False : ShowInTaskbar = False : MinimizeBox = False : SizeGripStyle = SizeGripStyle.Show : DoubleBuffered = True : ResizeRedraw = True : ShowIcon = False : Text = "Flagship Reference Board" : RightToLeft = RightToLeft.No : RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

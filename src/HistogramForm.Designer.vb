Partial Class HistogramForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Releases the unmanaged resources used and optionally the managed resources.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlHistogram As Panel
    Friend WithEvents txtStats As TextBox
    Friend WithEvents flowPalette As FlowLayoutPanel
    Friend WithEvents btnCopyPalette As FuturisticButton
    Friend WithEvents btnClose As FuturisticButton

#Region "Windows Form Designer generated code"

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        pnlHistogram = New Panel()
        txtStats = New TextBox()
        flowPalette = New FlowLayoutPanel()
        btnCopyPalette = New FuturisticButton()
        btnClose = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 1, .RowCount = 6, .BackColor = Color.FromArgb(29, 31, 37)}
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 54.0!))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 46.0!))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .Controls.Add(New Label() With {.Text = "HISTOGRAM & COLOR INTELLIGENCE", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 14.0!, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 0, 0, 10)}, 0, 0)
            pnlHistogram.Dock = DockStyle.Fill
            pnlHistogram.BackColor = Color.FromArgb(20, 22, 27)
            pnlHistogram.BorderStyle = BorderStyle.FixedSingle
            pnlHistogram.MinimumSize = New Size(400, 190)
            .Controls.Add(pnlHistogram, 0, 1)
            .Controls.Add(New Label() With {.Text = "Dominant Palette", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 10.0!, FontStyle.Bold), .ForeColor = Color.White, .Margin = New Padding(0, 12, 0, 6)}, 0, 2)
            flowPalette.Dock = DockStyle.Fill
            flowPalette.AutoSize = True
            flowPalette.WrapContents = True
            flowPalette.MinimumSize = New Size(0, 60)
            .Controls.Add(flowPalette, 0, 3)
            txtStats.Dock = DockStyle.Fill
            txtStats.Multiline = True
            txtStats.ReadOnly = True
            txtStats.ScrollBars = ScrollBars.Vertical
            txtStats.BackColor = Color.FromArgb(24, 26, 31)
            txtStats.ForeColor = Color.White
            txtStats.BorderStyle = BorderStyle.FixedSingle
            .Controls.Add(txtStats, 0, 4)

            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 10, 0, 0), .WrapContents = True}
            With buttons
                btnClose.Text = "Close"
                btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
                btnClose.AutoSize = True
                btnClose.MinimumSize = New Size(90, 36)
                btnCopyPalette.Text = "Copy Palette HEX"
                btnCopyPalette.AutoSize = True
                btnCopyPalette.MinimumSize = New Size(140, 36)
                .Controls.AddRange(New Control() {btnClose, btnCopyPalette})
            End With
            .Controls.Add(buttons, 0, 5)
        End With

        CancelButton = btnClose
        AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(376, 166)
        BackColor = root.BackColor
        ClientSize = New Size(800, 600)
        MinimumSize = New Size(600, 450)
        Controls.Add(root)

        DoubleBuffered = True
        ResizeRedraw = True
        Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        ShowIcon = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Histogram & Color Intelligence"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

#End Region

End Class

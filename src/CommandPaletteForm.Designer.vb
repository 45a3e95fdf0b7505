Partial Class CommandPaletteForm
    Inherits CommercialFormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lstCommands As System.Windows.Forms.ListBox
    Friend WithEvents btnRun As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton
    Friend WithEvents lblHint As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        txtSearch = New System.Windows.Forms.TextBox()
        lstCommands = New System.Windows.Forms.ListBox()
        btnRun = New FuturisticButton()
        btnCancel = New FuturisticButton()
        lblHint = New System.Windows.Forms.Label()

        Dim layout As New System.Windows.Forms.TableLayoutPanel()
        layout.Dock = System.Windows.Forms.DockStyle.Fill
        layout.ColumnCount = 1
        layout.RowCount = 4
        layout.Padding = New System.Windows.Forms.Padding(16)
        layout.BackColor = System.Drawing.Color.FromArgb(25, 27, 32)
        With layout
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0F))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        End With

        txtSearch.Dock = System.Windows.Forms.DockStyle.Top
        txtSearch.Font = New System.Drawing.Font("Segoe UI", 11.0F)
        txtSearch.Margin = New System.Windows.Forms.Padding(0, 0, 0, 10)
        layout.Controls.Add(txtSearch, 0, 0)

        lstCommands.Dock = System.Windows.Forms.DockStyle.Fill
        lstCommands.IntegralHeight = False
        lstCommands.Font = New System.Drawing.Font("Segoe UI", 10.0F)
        lstCommands.BackColor = System.Drawing.Color.FromArgb(31, 33, 39)
        lstCommands.ForeColor = System.Drawing.Color.White
        lstCommands.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        layout.Controls.Add(lstCommands, 0, 1)

        lblHint.AutoSize = True
        lblHint.Text = "Enter runs the selected command. Double-click also runs it. Esc closes the palette."
        lblHint.ForeColor = System.Drawing.Color.FromArgb(185, 191, 205)
        lblHint.Margin = New System.Windows.Forms.Padding(0, 10, 0, 8)
        layout.Controls.Add(lblHint, 0, 2)

        Dim buttons As New System.Windows.Forms.FlowLayoutPanel()
        buttons.Dock = System.Windows.Forms.DockStyle.Fill
        buttons.AutoSize = True
        buttons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        buttons.WrapContents = True
        With btnRun
            .Text = "Run Command"
            .AutoSize = True
            .MinimumSize = New System.Drawing.Size(120, 36)
        End With
        With btnCancel
            .Text = "Cancel"
            .AutoSize = True
            .MinimumSize = New System.Drawing.Size(90, 36)
            .DialogResult = System.Windows.Forms.DialogResult.Cancel
        End With
        buttons.Controls.Add(btnRun)
        buttons.Controls.Add(btnCancel)
        layout.Controls.Add(buttons, 0, 3)

        AcceptButton = btnRun
        CancelButton = btnCancel

        AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New System.Drawing.Size(28, 28)
        AutoScrollMinSize = New System.Drawing.Size(320, 150)
        BackColor = System.Drawing.Color.FromArgb(25, 27, 32)
        ForeColor = System.Drawing.Color.White
        Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        ClientSize = New System.Drawing.Size(840, 620)
        MinimumSize = New System.Drawing.Size(620, 450)
        DoubleBuffered = True
        ResizeRedraw = True
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "V929000000 Mastered Technology Command Palette"
        Controls.Add(layout)
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

Partial Class BatchProcessorForm
    Inherits CommercialFormBase

    Friend WithEvents lstFiles As ListBox
    Friend WithEvents btnAdd As FuturisticButton
    Friend WithEvents btnRemove As FuturisticButton
    Friend WithEvents txtOutput As TextBox
    Friend WithEvents btnBrowse As FuturisticButton
    Friend WithEvents cboOperation As ComboBox
    Friend WithEvents nudScale As NumericUpDown
    Friend WithEvents btnStart As FuturisticButton
    Friend WithEvents btnCancelJob As FuturisticButton
    Friend WithEvents progress As ProgressBar
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        lstFiles = New ListBox()
        btnAdd = New FuturisticButton()
        btnRemove = New FuturisticButton()
        txtOutput = New TextBox()
        btnBrowse = New FuturisticButton()
        cboOperation = New ComboBox()
        nudScale = New NumericUpDown()
        btnStart = New FuturisticButton()
        btnCancelJob = New FuturisticButton()
        progress = New ProgressBar()
        lblStatus = New Label()
        btnClose = New FuturisticButton()
        SuspendLayout()
        ' 
        ' BatchProcessorForm
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(CByte(10), CByte(14), CByte(25))
        ForeColor = Color.FromArgb(CByte(232), CByte(239), CByte(252))
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        BackColor = Color.FromArgb(CByte(31), CByte(33), CByte(39))
        ForeColor = Color.White
        Font = New Font("Segoe UI", 9.25F, FontStyle.Regular, GraphicsUnit.Point)
        DoubleBuffered = True
        ResizeRedraw = True
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(696, 496)
        ClientSize = New Size(840, 600)
        MinimumSize = New Size(640, 460)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        Text = "Batch Processor"
        Dim root As New TableLayoutPanel()
        root.Dock = DockStyle.Fill
        root.ColumnCount = 1
        root.RowCount = 7
        root.Padding = New Padding(20)
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))

            Dim header As New TableLayoutPanel()
            header.Dock = DockStyle.Top
            header.AutoSize = True
            header.ColumnCount = 1
            With header
                .Controls.Add(New Label() With {
                    .Text = "BATCH PROCESSOR",
                    .AutoSize = True,
                    .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold)
                }, 0, 0)
                .Controls.Add(New Label() With {
                    .Text = "Process multiple raster images with a consistent operation and scale, with progress and cancellation.",
                    .AutoSize = True,
                    .MaximumSize = New Size(780, 0),
                    .ForeColor = Color.FromArgb(CByte(196), CByte(202), CByte(214)),
                    .Margin = New Padding(0, 4, 0, 12)
                }, 0, 1)
            End With
            .Controls.Add(header, 0, 0)

            Dim fileArea As New TableLayoutPanel()
            fileArea.Dock = DockStyle.Fill
            fileArea.ColumnCount = 2
            fileArea.RowCount = 1
            With fileArea
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))

                lstFiles.Dock = DockStyle.Fill
                lstFiles.SelectionMode = SelectionMode.MultiExtended
                lstFiles.IntegralHeight = False
                lstFiles.BackColor = Color.FromArgb(CByte(25), CByte(27), CByte(32))
                lstFiles.ForeColor = Color.White
                .Controls.Add(lstFiles, 0, 0)

                Dim fileButtons As New FlowLayoutPanel()
                fileButtons.Dock = DockStyle.Top
                fileButtons.AutoSize = True
                fileButtons.FlowDirection = FlowDirection.TopDown
                fileButtons.WrapContents = False
                fileButtons.Padding = New Padding(10, 0, 0, 0)
                With fileButtons
                    ConfigureButton(btnAdd, "Add Images...", 120)
                    ConfigureButton(btnRemove, "Remove", 120)
                    .Controls.Add(btnAdd)
                    .Controls.Add(btnRemove)
                End With
                .Controls.Add(fileButtons, 1, 0)
            End With
            .Controls.Add(fileArea, 0, 1)

            Dim outputRow As New TableLayoutPanel()
            outputRow.Dock = DockStyle.Fill
            outputRow.AutoSize = True
            outputRow.ColumnCount = 3
            outputRow.Margin = New Padding(0, 12, 0, 0)
            With outputRow
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .Controls.Add(New Label() With {
                    .Text = "Output folder",
                    .AutoSize = True,
                    .Anchor = AnchorStyles.Left,
                    .Margin = New Padding(0, 9, 10, 0)
                }, 0, 0)
                txtOutput.Dock = DockStyle.Fill
                txtOutput.Margin = New Padding(0, 5, 8, 5)
                .Controls.Add(txtOutput, 1, 0)
                ConfigureButton(btnBrowse, "Browse...", 100)
                .Controls.Add(btnBrowse, 2, 0)
            End With
            .Controls.Add(outputRow, 0, 2)

            Dim options As New TableLayoutPanel()
            options.Dock = DockStyle.Fill
            options.AutoSize = True
            options.ColumnCount = 4
            options.Margin = New Padding(0, 8, 0, 0)
            With options
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55F))
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45F))
                .Controls.Add(New Label() With {
                    .Text = "Operation",
                    .AutoSize = True,
                    .Anchor = AnchorStyles.Left,
                    .Margin = New Padding(0, 9, 8, 0)
                }, 0, 0)
                cboOperation.Dock = DockStyle.Fill
                cboOperation.DropDownStyle = ComboBoxStyle.DropDownList
                cboOperation.Margin = New Padding(0, 5, 16, 5)
                .Controls.Add(cboOperation, 1, 0)
                .Controls.Add(New Label() With {
                    .Text = "Scale %",
                    .AutoSize = True,
                    .Anchor = AnchorStyles.Left,
                    .Margin = New Padding(0, 9, 8, 0)
                }, 2, 0)
                nudScale.Minimum = 10D
                nudScale.Maximum = 200D
                nudScale.Value = 100D
                nudScale.Increment = 5D
                nudScale.Dock = DockStyle.Fill
                nudScale.Margin = New Padding(0, 5, 0, 5)
                .Controls.Add(nudScale, 3, 0)
            End With
            .Controls.Add(options, 0, 3)

            progress.Dock = DockStyle.Top
            progress.Height = 22
            progress.Margin = New Padding(0, 12, 0, 4)
            .Controls.Add(progress, 0, 4)

            lblStatus.Text = "0 image(s) queued."
            lblStatus.AutoSize = True
            lblStatus.ForeColor = Color.FromArgb(CByte(205), CByte(210), CByte(220))
            lblStatus.Margin = New Padding(0, 4, 0, 6)
            .Controls.Add(lblStatus, 0, 5)

            Dim actions As New FlowLayoutPanel()
            actions.Dock = DockStyle.Fill
            actions.AutoSize = True
            actions.FlowDirection = FlowDirection.RightToLeft
            actions.WrapContents = True
            actions.Padding = New Padding(0, 10, 0, 0)
            With actions
                ConfigureButton(btnClose, "Close", 100)
                btnClose.DialogResult = DialogResult.Cancel
                ConfigureButton(btnCancelJob, "Cancel Job", 110)
                btnCancelJob.Enabled = False
                ConfigureButton(btnStart, "Start Batch", 120)
                .Controls.Add(btnClose)
                .Controls.Add(btnCancelJob)
                .Controls.Add(btnStart)
            End With
            .Controls.Add(actions, 0, 6)

            Controls.Add(root)
        End With
        CancelButton = btnClose
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

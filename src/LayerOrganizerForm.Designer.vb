Partial Class LayerOrganizerForm
    Inherits CommercialFormBase
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboAction As System.Windows.Forms.ComboBox
    Friend WithEvents chkVisibleOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnlockedOnly As System.Windows.Forms.CheckBox
    Friend WithEvents nudOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDocumentSummary As System.Windows.Forms.Label
    Friend WithEvents lblActionHelp As System.Windows.Forms.Label
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        cboAction = New System.Windows.Forms.ComboBox()
        chkVisibleOnly = New System.Windows.Forms.CheckBox()
        chkUnlockedOnly = New System.Windows.Forms.CheckBox()
        nudOpacity = New System.Windows.Forms.NumericUpDown()
        lblDocumentSummary = New System.Windows.Forms.Label()
        lblActionHelp = New System.Windows.Forms.Label()
        btnApply = New FuturisticButton()
        btnCancel = New FuturisticButton()
        Dim layoutRoot As New System.Windows.Forms.TableLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Fill, .ColumnCount = 1, .RowCount = 6, .Padding = New System.Windows.Forms.Padding(28), .BackColor = System.Drawing.Color.FromArgb(10, 14, 25)}
        With layoutRoot
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0F))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .Controls.Add(New System.Windows.Forms.Label With {.Text = "LAYER ORGANIZER STUDIO", .AutoSize = True, .Font = New System.Drawing.Font("Segoe UI Semibold", 18.0F, System.Drawing.FontStyle.Bold), .ForeColor = System.Drawing.Color.FromArgb(104, 225, 255), .Margin = New System.Windows.Forms.Padding(0, 0, 0, 5)}, 0, 0)
            .Controls.Add(New System.Windows.Forms.Label With {.Text = "Batch visibility, lock state, and opacity operations with Undo/History safety.", .AutoSize = True, .MaximumSize = New System.Drawing.Size(780, 0), .ForeColor = System.Drawing.Color.FromArgb(187, 204, 230), .Margin = New System.Windows.Forms.Padding(0, 0, 0, 18)}, 0, 1)
            Dim cardPanel As New FuturisticCardPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True, .Padding = New System.Windows.Forms.Padding(18)}
            Dim layout As New System.Windows.Forms.TableLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 5}
            With layout
                .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
                .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0F))
                .Controls.Add(New System.Windows.Forms.Label With {.Text = "Action", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left, .Margin = New System.Windows.Forms.Padding(0, 10, 14, 10)}, 0, 0)
                cboAction.Dock = System.Windows.Forms.DockStyle.Fill
                cboAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                .Controls.Add(cboAction, 1, 0)

                chkVisibleOnly.Text = "Visible layers only"
                chkVisibleOnly.AutoSize = True
                chkVisibleOnly.Margin = New System.Windows.Forms.Padding(0, 10, 0, 6)
                .Controls.Add(chkVisibleOnly, 1, 1)

                chkUnlockedOnly.Text = "Unlocked layers only"
                chkUnlockedOnly.AutoSize = True
                chkUnlockedOnly.Margin = New System.Windows.Forms.Padding(0, 4, 0, 10)
                .Controls.Add(chkUnlockedOnly, 1, 2)

                .Controls.Add(New System.Windows.Forms.Label With {.Text = "Opacity", .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left, .Margin = New System.Windows.Forms.Padding(0, 10, 14, 10)}, 0, 3)
                nudOpacity.Minimum = 0D
                nudOpacity.Maximum = 100D
                nudOpacity.Dock = System.Windows.Forms.DockStyle.Left
                nudOpacity.Width = 160
                .Controls.Add(nudOpacity, 1, 3)

                lblDocumentSummary.AutoSize = True
                lblDocumentSummary.ForeColor = System.Drawing.Color.FromArgb(146, 214, 255)
                lblDocumentSummary.Margin = New System.Windows.Forms.Padding(0, 8, 0, 4)
                .Controls.Add(lblDocumentSummary, 1, 4)
            End With
            cardPanel.Controls.Add(layout)
            layoutRoot.Controls.Add(cardPanel, 0, 2)

            lblActionHelp.AutoSize = True
            lblActionHelp.MaximumSize = New System.Drawing.Size(800, 0)
            lblActionHelp.ForeColor = System.Drawing.Color.FromArgb(190, 204, 226)
            lblActionHelp.Margin = New System.Windows.Forms.Padding(0, 16, 0, 0)
            layoutRoot.Controls.Add(lblActionHelp, 0, 3)

            Dim safetyCard As New FuturisticCardPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True, .Padding = New System.Windows.Forms.Padding(16), .Margin = New System.Windows.Forms.Padding(0, 16, 0, 0)}
            safetyCard.Controls.Add(New System.Windows.Forms.Label With {.Text = "FLAGSHIP SAFETY  •  Scoped changes  •  Active-layer isolation  •  Undo snapshots  •  ZDPS-safe state", .AutoSize = True, .MaximumSize = New System.Drawing.Size(790, 0), .ForeColor = System.Drawing.Color.FromArgb(158, 220, 255)})
            layoutRoot.Controls.Add(safetyCard, 0, 4)

            Dim flow As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoSize = True, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft, .WrapContents = True, .Padding = New System.Windows.Forms.Padding(0, 16, 0, 0)}
            btnApply.Text = "Apply Organization"
            btnApply.Role = FuturisticButtonRole.Primary
            btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
            btnApply.MinimumSize = New System.Drawing.Size(170, 46)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            btnCancel.MinimumSize = New System.Drawing.Size(110, 46)
            flow.Controls.Add(btnCancel)
            flow.Controls.Add(btnApply)
            layoutRoot.Controls.Add(flow, 0, 5)
        End With
        Me.AcceptButton = btnApply
        Me.CancelButton = btnCancel
        Me.Controls.Add(layoutRoot)
        Me.ClientSize = New System.Drawing.Size(860, 650)
        Me.MinimumSize = New System.Drawing.Size(660, 500)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.KeyPreview = True
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.HelpButton = False
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False

        Me.Text = "Layer Organizer Studio • V929000000"
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub
End Class

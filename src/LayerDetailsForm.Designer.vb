Partial Class LayerDetailsForm
    Inherits CommercialFormBase

    'Form geçersiz kılmalarını bırakma temizleme listesini temizlemek için Dispose Form geçersiz kılma işlemi
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form Tasarımcısı tarafından gerekli
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtLayerName As System.Windows.Forms.TextBox
    Friend WithEvents cboLabel As System.Windows.Forms.ComboBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents txtTags As System.Windows.Forms.TextBox
    Friend WithEvents pnlLabelPreview As System.Windows.Forms.Panel
    Friend WithEvents lblLabelPreview As System.Windows.Forms.Label
    Friend WithEvents btnOK As SolveFen.FuturisticButton
    Friend WithEvents btnCancel As SolveFen.FuturisticButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtLayerName = New System.Windows.Forms.TextBox()
        Me.cboLabel = New System.Windows.Forms.ComboBox()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.txtTags = New System.Windows.Forms.TextBox()
        Me.pnlLabelPreview = New System.Windows.Forms.Panel()
        Me.lblLabelPreview = New System.Windows.Forms.Label()
        Me.btnOK = New SolveFen.FuturisticButton()
        Me.btnCancel = New SolveFen.FuturisticButton()
        Me.SuspendLayout()
        '
        'layoutRoot
        '
        Dim layoutRoot As New System.Windows.Forms.TableLayoutPanel()
        layoutRoot.Dock = System.Windows.Forms.DockStyle.Fill
        layoutRoot.ColumnCount = 1
        layoutRoot.RowCount = 5
        layoutRoot.Padding = New System.Windows.Forms.Padding(20)
        layoutRoot.BackColor = System.Drawing.Color.Transparent
        With layoutRoot
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        End With

        Dim lblTitle As New System.Windows.Forms.Label() With {
            .Text = "LAYER DETAILS • LABELS, TAGS & NOTES",
            .AutoSize = True,
            .Font = New System.Drawing.Font("Segoe UI Semibold", 15.0!, System.Drawing.FontStyle.Bold),
            .ForeColor = System.Drawing.Color.FromArgb(94, 224, 255),
            .Margin = New System.Windows.Forms.Padding(0, 0, 0, 14)
        }
        layoutRoot.Controls.Add(lblTitle, 0, 0)

        Dim formGrid As New System.Windows.Forms.TableLayoutPanel()
        formGrid.Dock = System.Windows.Forms.DockStyle.Top
        formGrid.AutoSize = True
        formGrid.ColumnCount = 2
        formGrid.Margin = New System.Windows.Forms.Padding(0, 0, 0, 12)
        With formGrid
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
            .ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))

            Dim lblName As New System.Windows.Forms.Label() With {.Text = "Layer name", .Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleLeft}
            .Controls.Add(lblName, 0, 0)
            Me.txtLayerName.Dock = System.Windows.Forms.DockStyle.Fill
            .Controls.Add(Me.txtLayerName, 1, 0)

            Dim lblLabel As New System.Windows.Forms.Label() With {.Text = "Color label", .Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleLeft, .Margin = New System.Windows.Forms.Padding(0, 10, 8, 0)}
            .Controls.Add(lblLabel, 0, 1)
            Me.cboLabel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.cboLabel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboLabel.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            .Controls.Add(Me.cboLabel, 1, 1)

            Dim lblTags As New System.Windows.Forms.Label() With {.Text = "Tags", .Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleLeft, .Margin = New System.Windows.Forms.Padding(0, 10, 8, 0)}
            .Controls.Add(lblTags, 0, 2)
            Me.txtTags.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtTags.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
            .Controls.Add(Me.txtTags, 1, 2)
        End With
        layoutRoot.Controls.Add(formGrid, 0, 1)

        Me.pnlLabelPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLabelPreview.MinimumSize = New System.Drawing.Size(0, 46)
        Me.pnlLabelPreview.Padding = New System.Windows.Forms.Padding(12, 8, 12, 8)
        Me.pnlLabelPreview.Margin = New System.Windows.Forms.Padding(0, 0, 0, 12)
        Me.lblLabelPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLabelPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLabelPreview.Font = New System.Drawing.Font("Segoe UI Semibold", 9.5!, System.Drawing.FontStyle.Bold)
        Me.pnlLabelPreview.Controls.Add(Me.lblLabelPreview)
        layoutRoot.Controls.Add(Me.pnlLabelPreview, 0, 2)

        Dim notesCard As New FuturisticCardPanel() With {
            .Dock = System.Windows.Forms.DockStyle.Fill,
            .Padding = New System.Windows.Forms.Padding(12),
            .Margin = New System.Windows.Forms.Padding(0)
        }

        Dim notesLayout As New System.Windows.Forms.TableLayoutPanel()
        notesLayout.Dock = System.Windows.Forms.DockStyle.Fill
        notesLayout.ColumnCount = 1
        notesLayout.RowCount = 2
        notesLayout.BackColor = System.Drawing.Color.Transparent
        With notesLayout
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            .RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            .Controls.Add(New System.Windows.Forms.Label() With {.Text = "Layer notes", .AutoSize = True, .Font = New System.Drawing.Font("Segoe UI Semibold", 10.0!, System.Drawing.FontStyle.Bold), .ForeColor = System.Drawing.Color.FromArgb(200, 216, 240), .Margin = New System.Windows.Forms.Padding(0, 0, 0, 8)}, 0, 0)
            Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtNotes.Multiline = True
            Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtNotes.AcceptsReturn = True
            Me.txtNotes.AcceptsTab = True
            .Controls.Add(Me.txtNotes, 0, 1)
        End With
        notesCard.Controls.Add(notesLayout)
        layoutRoot.Controls.Add(notesCard, 0, 3)

        Dim buttonsPanel As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoSize = True, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft, .WrapContents = True, .Padding = New System.Windows.Forms.Padding(0, 14, 0, 0)}

        Me.btnOK.Text = "Apply Details"
        Me.btnOK.Role = FuturisticButtonRole.Primary
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.MinimumSize = New System.Drawing.Size(140, 48)

        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Role = FuturisticButtonRole.Neutral
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.MinimumSize = New System.Drawing.Size(110, 48)

        buttonsPanel.Controls.Add(Me.btnCancel)
        buttonsPanel.Controls.Add(Me.btnOK)
        layoutRoot.Controls.Add(buttonsPanel, 0, 4)

        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.KeyPreview = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(28, 28)
        Me.AutoScrollMinSize = New System.Drawing.Size(620, 450)
        Me.BackColor = System.Drawing.Color.FromArgb(10, 14, 25)
        Me.ForeColor = System.Drawing.Color.FromArgb(232, 239, 252)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.ClientSize = New System.Drawing.Size(800, 580)
        Me.MinimumSize = New System.Drawing.Size(620, 460)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Layer Details • Reliability Flagship"
        Me.Controls.Add(layoutRoot)
        Me.ResumeLayout(True)
        Me.PerformLayout()
        Me.HelpButton = False
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)

    End Sub
End Class

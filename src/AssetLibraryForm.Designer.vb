Partial Class AssetLibraryForm
    Inherits CommercialFormBase
    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents lstAssets As ListBox
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblDetails As Label
    Friend WithEvents btnImportFiles As FuturisticButton
    Friend WithEvents btnImportFolder As FuturisticButton
    Friend WithEvents btnRemove As FuturisticButton
    Friend WithEvents btnOpenFolder As FuturisticButton
    Friend WithEvents btnUseAsset As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        lstAssets = New ListBox()
        picPreview = New PictureBox()
        lblDetails = New Label()
        btnImportFiles = New FuturisticButton()
        btnImportFolder = New FuturisticButton()
        btnRemove = New FuturisticButton()
        btnOpenFolder = New FuturisticButton()
        btnUseAsset = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(18),
            .ColumnCount = 1,
            .RowCount = 4,
            .BackColor = Color.Transparent
        }
        With root
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))

            .Controls.Add(New Label With {
                .Text = "APEX ASSET LIBRARY",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 15.0F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(103, 226, 255),
                .Margin = New Padding(0, 0, 0, 10)
            }, 0, 0)

            Dim body As New TableLayoutPanel With {
                .Dock = DockStyle.Fill,
                .ColumnCount = 2,
                .RowCount = 1,
                .Margin = New Padding(0, 0, 0, 12)
            }
            With body
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))

                lstAssets.Dock = DockStyle.Fill
                lstAssets.IntegralHeight = False
                .Controls.Add(lstAssets, 0, 0)

                Dim previewCard As New FuturisticCardPanel With {
                    .Dock = DockStyle.Fill,
                    .Padding = New Padding(14),
                    .Margin = New Padding(12, 0, 0, 0)
                }
                Dim previewLayout As New TableLayoutPanel With {
                    .Dock = DockStyle.Fill,
                    .ColumnCount = 1,
                    .RowCount = 2,
                    .BackColor = Color.Transparent
                }
                previewLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
                previewLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))

                picPreview.Dock = DockStyle.Fill
                picPreview.SizeMode = PictureBoxSizeMode.Zoom
                picPreview.BackColor = Color.FromArgb(8, 12, 22)
                lblDetails.AutoSize = True
                lblDetails.ForeColor = Color.FromArgb(194, 210, 235)
                lblDetails.Margin = New Padding(0, 10, 0, 0)
                previewLayout.Controls.Add(picPreview, 0, 0)
                previewLayout.Controls.Add(lblDetails, 0, 1)
                previewCard.Controls.Add(previewLayout)
                .Controls.Add(previewCard, 1, 0)
            End With
            .Controls.Add(body, 0, 1)

            Dim actions As New FlowLayoutPanel With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .WrapContents = True
            }
            ConfigureAction(btnImportFiles, "Import Files", FuturisticButtonRole.Primary)
            ConfigureAction(btnImportFolder, "Import Folder", FuturisticButtonRole.Secondary)
            ConfigureAction(btnRemove, "Remove", FuturisticButtonRole.Danger)
            ConfigureAction(btnOpenFolder, "Open Library Folder", FuturisticButtonRole.Neutral)
            actions.Controls.AddRange(New Control() {btnImportFiles, btnImportFolder, btnRemove, btnOpenFolder})
            .Controls.Add(actions, 0, 2)

            Dim dialogActions As New FlowLayoutPanel With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .FlowDirection = FlowDirection.RightToLeft,
                .Padding = New Padding(0, 12, 0, 0),
                .WrapContents = True
            }
            btnUseAsset.Text = "Add as Layer"
            btnUseAsset.DialogResult = DialogResult.OK
            btnUseAsset.Role = FuturisticButtonRole.Success
            btnUseAsset.MinimumSize = New Size(132, 40)
            btnCancel.Text = "Close"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.MinimumSize = New Size(96, 40)
            dialogActions.Controls.Add(btnCancel)
            dialogActions.Controls.Add(btnUseAsset)
            .Controls.Add(dialogActions, 0, 3)
        End With

        AcceptButton = btnUseAsset
        CancelButton = btnCancel
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(320, 150)
        ClientSize = New Size(900, 600)
        MinimumSize = New Size(650, 460)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        HelpButton = False
        ShowInTaskbar = False
        MinimizeBox = False
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        MaximizeBox = True
        StartPosition = FormStartPosition.CenterParent
        Text = "Apex Asset Library"
        Controls.Add(root)
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

End Class

Option Explicit On

Partial Class MetadataForm
    Inherits CommercialFormBase

    Friend WithEvents txtTitle As TextBox
    Friend WithEvents txtAuthor As TextBox
    Friend WithEvents txtCopyright As TextBox
    Friend WithEvents txtKeywords As TextBox
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents btnOK As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()

        txtTitle = New TextBox()
        txtAuthor = New TextBox()
        txtCopyright = New TextBox()
        txtKeywords = New TextBox()
        txtDescription = New TextBox()
        btnOK = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(20),
            .ColumnCount = 2,
            .RowCount = 8,
            .BackColor = Color.FromArgb(25, 27, 32)
        }

        With root
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 140.0F))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            For r As Integer = 1 To 5
                .RowStyles.Add(New RowStyle(If(r = 5, SizeType.Percent, SizeType.AutoSize), If(r = 5, 100.0F, 0.0F)))
            Next
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            .RowStyles.Add(New RowStyle(SizeType.AutoSize))

            Dim heading As New Label With {
                .Text = "DOCUMENT METADATA",
                .AutoSize = True,
                .Font = New Font("Segoe UI Semibold", 13.0F, FontStyle.Bold),
                .ForeColor = Color.White,
                .Margin = New Padding(0, 0, 0, 14)
            }
            .Controls.Add(heading, 0, 0)
            .SetColumnSpan(heading, 2)

            AddTextRow(root, 1, "Title", txtTitle)
            AddTextRow(root, 2, "Author / Creator", txtAuthor)
            AddTextRow(root, 3, "Copyright", txtCopyright)
            AddTextRow(root, 4, "Keywords", txtKeywords)

            .Controls.Add(New Label With {
                .Text = "Description",
                .AutoSize = True,
                .ForeColor = Color.White,
                .Margin = New Padding(0, 9, 8, 0)
            }, 0, 5)
            txtDescription.Multiline = True
            txtDescription.ScrollBars = ScrollBars.Vertical
            txtDescription.Dock = DockStyle.Fill
            txtDescription.MinimumSize = New Size(360, 150)
            .Controls.Add(txtDescription, 1, 5)

            Dim note As New Label With {
                .Text = "Metadata is stored in the native .zdps v6 project. It is project information and does not alter pixels.",
                .AutoSize = True,
                .ForeColor = Color.FromArgb(190, 196, 208),
                .MaximumSize = New Size(650, 0),
                .Margin = New Padding(0, 12, 0, 0)
            }
            .Controls.Add(note, 0, 6)
            .SetColumnSpan(note, 2)

            Dim actions As New FlowLayoutPanel With {
                .Dock = DockStyle.Fill,
                .AutoSize = True,
                .FlowDirection = FlowDirection.RightToLeft,
                .Padding = New Padding(0, 12, 0, 0),
                .WrapContents = True
            }
            btnOK.Text = "Save Metadata"
            btnOK.DialogResult = DialogResult.OK
            btnOK.Role = FuturisticButtonRole.Primary
            btnOK.AutoSize = True
            btnOK.MinimumSize = New Size(120, 38)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.AutoSize = True
            btnCancel.MinimumSize = New Size(100, 38)
            actions.Controls.Add(btnOK)
            actions.Controls.Add(btnCancel)
            .Controls.Add(actions, 0, 7)
            .SetColumnSpan(actions, 2)
        End With

        AcceptButton = btnOK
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
        AutoScrollMinSize = New Size(336, 150)
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.FromArgb(25, 27, 32)
        ForeColor = Color.White
        ClientSize = New Size(840, 620)
        MinimumSize = New Size(620, 480)
        Controls.Add(root)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Document Metadata"
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Sub AddTextRow(layout As TableLayoutPanel, row As Integer, caption As String, editor As TextBox)
        layout.Controls.Add(New Label With {
            .Text = caption,
            .AutoSize = True,
            .ForeColor = Color.White,
            .Margin = New Padding(0, 9, 8, 7)
        }, 0, row)
        editor.Dock = DockStyle.Fill
        editor.Margin = New Padding(0, 5, 0, 5)
        editor.MinimumSize = New Size(320, 30)
        layout.Controls.Add(editor, 1, row)
    End Sub
End Class

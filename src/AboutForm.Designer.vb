Imports System.ComponentModel

Partial Class AboutForm
    Inherits CommercialFormBase

    Private components As IContainer

    Friend WithEvents picLogo As PictureBox
    Friend WithEvents picHeroArt As PictureBox
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblRuntime As Label
    Friend WithEvents lblSourceStatus As Label
    Friend WithEvents lblCopyright As Label
    Friend WithEvents lblCopyStatus As Label
    Friend WithEvents txtFeatures As TextBox
    Friend WithEvents txtSystem As TextBox
    Friend WithEvents txtCreator As TextBox
    Friend WithEvents btnManual As FuturisticButton
    Friend WithEvents btnDiagnostics As FuturisticButton
    Friend WithEvents btnReleaseNotes As FuturisticButton
    Friend WithEvents btnCopyInfo As FuturisticButton
    Private WithEvents btnClose As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            DisposePicture(picLogo)
            DisposePicture(picHeroArt)
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Shared Sub DisposePicture(target As PictureBox)
        If target IsNot Nothing AndAlso target.Image IsNot Nothing Then
            target.Image.Dispose()
            target.Image = Nothing
        End If
    End Sub

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New Container
        picLogo = New PictureBox
        picHeroArt = New PictureBox
        lblVersion = New Label
        lblRuntime = New Label
        lblSourceStatus = New Label
        lblCopyright = New Label()
        lblCopyStatus = New Label()
        txtFeatures = New TextBox()
        txtSystem = New TextBox()
        txtCreator = New TextBox()
        btnManual = New FuturisticButton()
        btnDiagnostics = New FuturisticButton()
        btnReleaseNotes = New FuturisticButton()
        btnCopyInfo = New FuturisticButton()
        btnClose = New FuturisticButton()

        SuspendLayout()

        Dim mainLayout As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 3,
            .Padding = New Padding(14),
            .BackColor = Color.FromArgb(7, 10, 19),
            .Margin = New Padding(0),
            .Tag = "PreserveNoAutoScroll"
        }
        mainLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 132.0F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 108.0F))

        Dim heroCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .Margin = New Padding(0, 0, 0, 10)}
        Dim heroLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 1, .BackColor = Color.Transparent, .Margin = New Padding(0)}
        heroLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 96.0F))
        heroLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))

        picLogo.Dock = DockStyle.Fill
        picLogo.Margin = New Padding(0, 0, 14, 0)
        picLogo.SizeMode = PictureBoxSizeMode.Zoom
        heroLayout.Controls.Add(picLogo, 0, 0)

        Dim identityLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 3, .BackColor = Color.Transparent, .Margin = New Padding(0)}
        identityLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        identityLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        identityLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        identityLayout.Controls.Add(New Label With {.Text = "SOLVEFEN", .Dock = DockStyle.Fill, .Font = New Font("Segoe UI Semibold", 19.0F, FontStyle.Bold, GraphicsUnit.Point), .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft, .AutoSize = True, .MaximumSize = New Size(860, 0), .Margin = New Padding(0, 2, 0, 2), .AutoEllipsis = False}, 0, 0)
        identityLayout.Controls.Add(New Label With {.Text = "929 MILLION ULTRA HIGH RESOLUTION ULTRA HIGH GOLD INTELLIGENCE MASTER FINAL", .Dock = DockStyle.Fill, .Font = New Font("Segoe UI Semibold", 10.5F, FontStyle.Bold, GraphicsUnit.Point), .ForeColor = Color.FromArgb(99, 218, 255), .TextAlign = ContentAlignment.MiddleLeft, .AutoSize = True, .MaximumSize = New Size(860, 0), .Margin = New Padding(0, 2, 0, 2), .AutoEllipsis = False}, 0, 1)
        lblVersion.Dock = DockStyle.Fill
        lblVersion.ForeColor = Color.FromArgb(165, 183, 216)
        lblVersion.Font = New Font("Segoe UI", 9.25F, FontStyle.Regular, GraphicsUnit.Point)
        lblVersion.TextAlign = ContentAlignment.MiddleLeft
        lblVersion.AutoEllipsis = True
        identityLayout.Controls.Add(lblVersion, 0, 2)
        heroLayout.Controls.Add(identityLayout, 1, 0)
        heroCard.Controls.Add(heroLayout)
        mainLayout.Controls.Add(heroCard, 0, 0)

        Dim contentLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 1, .Margin = New Padding(0)}
        contentLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 34.0F))
        contentLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 66.0F))
        contentLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))

        Dim statsCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .Margin = New Padding(0, 0, 10, 0), .MinimumSize = New Size(230, 0), .AutoScroll = False, .Tag = "PreserveNoAutoScroll"}
        Dim statsLayout As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ColumnCount = 1, .RowCount = 5, .BackColor = Color.Transparent, .Margin = New Padding(0)}
        statsLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        statsLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 112.0F))
        statsLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        statsLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        statsLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        statsLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim artCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(4), .Margin = New Padding(0, 0, 0, 10)}
        picHeroArt.Dock = DockStyle.Fill
        picHeroArt.SizeMode = PictureBoxSizeMode.Zoom
        picHeroArt.BackColor = Color.FromArgb(4, 7, 15)
        artCard.Controls.Add(picHeroArt)
        statsLayout.Controls.Add(artCard, 0, 0)
        lblRuntime.AutoSize = True
        lblRuntime.MaximumSize = New Size(320, 0)
        lblRuntime.ForeColor = Color.FromArgb(174, 191, 219)
        lblRuntime.Margin = New Padding(2, 2, 0, 9)
        statsLayout.Controls.Add(lblRuntime, 0, 1)
        lblSourceStatus.Dock = DockStyle.Top
        lblSourceStatus.AutoSize = True
        lblSourceStatus.MaximumSize = New Size(320, 0)
        lblSourceStatus.TextAlign = ContentAlignment.MiddleCenter
        lblSourceStatus.Font = New Font("Segoe UI Semibold", 8.5F, FontStyle.Bold)
        lblSourceStatus.ForeColor = Color.FromArgb(142, 244, 205)
        lblSourceStatus.BackColor = Color.FromArgb(18, 55, 53)
        lblSourceStatus.Padding = New Padding(9, 7, 9, 7)
        lblSourceStatus.Margin = New Padding(0, 0, 0, 9)
        statsLayout.Controls.Add(lblSourceStatus, 0, 2)
        Dim tagline As New Label With {.Text = "Local-first layered editing • Commercial recovery • Flagship creative workflows", .AutoSize = True, .MaximumSize = New Size(320, 0), .ForeColor = Color.FromArgb(205, 218, 239), .Margin = New Padding(2, 0, 2, 8)}
        statsLayout.Controls.Add(tagline, 0, 3)
        Dim miniStats As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ColumnCount = 3, .RowCount = 1, .Margin = New Padding(0), .BackColor = Color.Transparent}
        miniStats.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.333F))
        miniStats.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.333F))
        miniStats.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.334F))
        miniStats.Controls.Add(CreateMiniStat("15", "Blend Modes"), 0, 0)
        miniStats.Controls.Add(CreateMiniStat("8", "Flagship Centers"), 1, 0)
        miniStats.Controls.Add(CreateMiniStat("v8", "ZDPS Format"), 2, 0)
        statsLayout.Controls.Add(miniStats, 0, 4)
        statsCard.Controls.Add(statsLayout)
        contentLayout.Controls.Add(statsCard, 0, 0)

        Dim detailsCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(8), .Margin = New Padding(0)}
        Dim tabs As New FuturisticTabControl With {.Dock = DockStyle.Fill, .Multiline = True, .HotTrack = True, .SizeMode = TabSizeMode.Normal, .Padding = New Point(8, 4)}
        Dim overviewTab As New TabPage("Overview") With {
            .Padding = New Padding(12),
            .BackColor = Color.FromArgb(10, 15, 27),
            .ForeColor = Color.White,
            .AutoScroll = True
        }
        Dim featuresTab As New TabPage("Features") With {
            .Padding = New Padding(10),
            .BackColor = Color.FromArgb(10, 15, 27),
            .ForeColor = Color.White,
            .AutoScroll = True
        }
        Dim systemTab As New TabPage("System") With {
            .Padding = New Padding(10),
            .BackColor = Color.FromArgb(10, 15, 27),
            .ForeColor = Color.White,
            .AutoScroll = True
        }
        Dim creatorTab As New TabPage("Creator / About") With {
            .Padding = New Padding(10),
            .BackColor = Color.FromArgb(10, 15, 27),
            .ForeColor = Color.White,
            .AutoScroll = True
        }
        Dim overviewContent As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ColumnCount = 1, .BackColor = Color.Transparent, .Padding = New Padding(4)}
        overviewContent.Controls.Add(New Label With {.Text = "A futuristic local-first graphics studio for layered editing, retouching, compositing, procedural creation, color finishing and signature Universe / Legendary workflows.", .AutoSize = True, .MaximumSize = New Size(760, 0), .Font = New Font("Segoe UI", 10.5F), .ForeColor = Color.FromArgb(226, 236, 252), .Margin = New Padding(0, 0, 0, 12)}, 0, 0)
        overviewContent.Controls.Add(CreateOverviewSection("V929000000 HIGH RESOLUTION GOLD INTELLIGENCE", "All 51 designer-backed forms share one DPI-aware layout contract with bounded buttons, wrapped action surfaces, stable side panels and post-layout visibility repair."), 0, 1)
        overviewContent.Controls.Add(CreateOverviewSection("FLAGSHIP CENTERS", "Studio Hub, Designer Master Center, Commercial Release Center, Saved Version Compare, Selection Refinement, Layer Organizer, Crop Presets, Apex Brush Engine, Asset Library, Project Health, Color Harmony, Reference Board and Flagship Export Center remain integrated."), 0, 2)
        overviewContent.Controls.Add(CreateOverviewSection("PRODUCTION CORE", "Layer Comps, metadata, smart transforms, batch processing, histogram intelligence, recovery, snapshots, native ZDPS persistence, web exports and command search share the same document/history model."), 0, 3)
        overviewContent.Controls.Add(CreateOverviewSection("COMMERCIAL SOURCE STATUS", "This source package is prepared for Windows build, test, signing and installer validation. Build verification is not claimed until the Windows .NET/MSBuild toolchain executes it."), 0, 4)
        overviewTab.Controls.Add(overviewContent)

        ConfigureReadOnlyBox(txtFeatures)
        ConfigureReadOnlyBox(txtSystem)
        ConfigureReadOnlyBox(txtCreator)
        featuresTab.Controls.Add(txtFeatures)
        systemTab.Controls.Add(txtSystem)
        creatorTab.Controls.Add(txtCreator)
        tabs.TabPages.Add(overviewTab)
        tabs.TabPages.Add(featuresTab)
        tabs.TabPages.Add(systemTab)
        tabs.TabPages.Add(creatorTab)
        detailsCard.Controls.Add(tabs)
        contentLayout.Controls.Add(detailsCard, 1, 0)
        mainLayout.Controls.Add(contentLayout, 0, 1)

        Dim footerCard As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(10), .Margin = New Padding(0, 10, 0, 0)}
        Dim footerLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 2, .BackColor = Color.Transparent, .Margin = New Padding(0)}
        footerLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
        footerLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        footerLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))

        Dim copyRow As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 1, .BackColor = Color.Transparent, .Margin = New Padding(0, 0, 0, 5)}
        copyRow.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 58.0F))
        copyRow.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 42.0F))
        lblCopyright.Dock = DockStyle.Fill
        lblCopyright.AutoEllipsis = True
        lblCopyright.ForeColor = Color.FromArgb(156, 174, 205)
        lblCopyright.TextAlign = ContentAlignment.MiddleLeft
        lblCopyStatus.Dock = DockStyle.Fill
        lblCopyStatus.AutoEllipsis = True
        lblCopyStatus.ForeColor = Color.FromArgb(130, 234, 196)
        lblCopyStatus.TextAlign = ContentAlignment.MiddleRight
        copyRow.Controls.Add(lblCopyright, 0, 0)
        copyRow.Controls.Add(lblCopyStatus, 1, 0)
        footerLayout.Controls.Add(copyRow, 0, 0)

        Dim actionsTable As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 5, .RowCount = 1, .GrowStyle = TableLayoutPanelGrowStyle.FixedSize, .BackColor = Color.Transparent, .Margin = New Padding(0)}
        For i As Integer = 0 To 4
            actionsTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20.0F))
        Next
        actionsTable.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))

        ConfigureFooterButton(btnReleaseNotes, "Release Notes", 100)
        ConfigureFooterButton(btnManual, "User Manual", 100)
        ConfigureFooterButton(btnDiagnostics, "Diagnostics", 100)
        ConfigureFooterButton(btnCopyInfo, "Copy Build Info", 112)
        ConfigureFooterButton(btnClose, "Close", 90)
        btnClose.DialogResult = DialogResult.OK
        btnClose.Role = FuturisticButtonRole.Primary
        For Each footerButton In {btnReleaseNotes, btnManual, btnDiagnostics, btnCopyInfo, btnClose}
            footerButton.Dock = DockStyle.Fill
            footerButton.AutoSize = False
            footerButton.MinimumSize = New Size(0, 40)
            footerButton.Margin = New Padding(4, 2, 4, 2)
        Next
        actionsTable.Controls.Add(btnReleaseNotes, 0, 0)
        actionsTable.Controls.Add(btnManual, 1, 0)
        actionsTable.Controls.Add(btnDiagnostics, 2, 0)
        actionsTable.Controls.Add(btnCopyInfo, 3, 0)
        actionsTable.Controls.Add(btnClose, 4, 0)
        footerLayout.Controls.Add(actionsTable, 0, 1)
        footerCard.Controls.Add(footerLayout)
        mainLayout.Controls.Add(footerCard, 0, 2)

        AcceptButton = btnClose
        CancelButton = btnClose
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        KeyPreview = True
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = False
        AutoScrollMinSize = Size.Empty
        Tag = "PreserveNoAutoScroll"
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.FromArgb(7, 10, 19)
        ForeColor = Color.White
        Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point)
        ClientSize = New Size(1120, 760)
        MinimumSize = New Size(860, 620)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = False
        ShowIcon = True
        HelpButton = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "About SolveFen V929000000 • Ultra High Resolution Gold Intelligence"
        Controls.Add(mainLayout)
        RightToLeft = System.Windows.Forms.RightToLeft.No
        RightToLeftLayout = False
        ResumeLayout(True)
        PerformLayout()
        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Function CreateMiniStat(valueText As String, caption As String) As Control
        Dim card As New FuturisticCardPanel With {.Dock = DockStyle.Fill, .Height = 58, .Margin = New Padding(3), .Padding = New Padding(5)}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 2, .BackColor = Color.Transparent}
        layout.Controls.Add(New Label With {.Text = valueText, .Dock = DockStyle.Fill, .Font = New Font("Segoe UI Semibold", 12.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(99, 218, 255), .TextAlign = ContentAlignment.MiddleCenter}, 0, 0)
        layout.Controls.Add(New Label With {.Text = caption, .Dock = DockStyle.Fill, .ForeColor = Color.FromArgb(166, 184, 214), .TextAlign = ContentAlignment.TopCenter, .AutoEllipsis = True}, 0, 1)
        card.Controls.Add(layout)
        Return card
    End Function

    Private Shared Function CreateOverviewSection(titleText As String, bodyText As String) As Control
        Dim card As New FuturisticCardPanel With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(12), .Margin = New Padding(0, 0, 0, 9)}
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ColumnCount = 1, .BackColor = Color.Transparent}
        layout.Controls.Add(New Label With {.Text = titleText, .AutoSize = True, .MaximumSize = New Size(760, 0), .Font = New Font("Segoe UI Semibold", 10.25F, FontStyle.Bold), .ForeColor = Color.FromArgb(220, 116, 255)}, 0, 0)
        layout.Controls.Add(New Label With {.Text = bodyText, .AutoSize = True, .MaximumSize = New Size(760, 0), .ForeColor = Color.FromArgb(210, 222, 242), .Margin = New Padding(0, 6, 0, 0)}, 0, 1)
        card.Controls.Add(layout)
        Return card
    End Function

    Private Shared Sub ConfigureReadOnlyBox(target As TextBox)
        target.Dock = DockStyle.Fill
        target.Multiline = True
        target.ReadOnly = True
        target.ScrollBars = ScrollBars.Vertical
        target.BackColor = Color.FromArgb(11, 17, 29)
        target.ForeColor = Color.FromArgb(226, 236, 252)
        target.BorderStyle = BorderStyle.FixedSingle
        target.Font = New Font("Segoe UI", 9.5F)
    End Sub

    Private Shared Sub ConfigureFooterButton(target As FuturisticButton, caption As String, minimumWidth As Integer)
        target.Text = caption
        target.AutoSize = False
        target.AutoEllipsis = True
        target.MinimumSize = New Size(0, 40)
        target.Size = New Size(minimumWidth, 40)
        target.Margin = New Padding(4, 3, 4, 3)
    End Sub

End Class

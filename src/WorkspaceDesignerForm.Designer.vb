Imports System.ComponentModel

Partial Class WorkspaceDesignerForm
    Inherits CommercialFormBase

    Private components As IContainer

    Friend WithEvents cboPreset As ComboBox
    Friend WithEvents nudInterfaceScale As NumericUpDown
    Friend WithEvents nudToolWidth As NumericUpDown
    Friend WithEvents nudInspectorWidth As NumericUpDown
    Friend WithEvents chkCompactToolbar As CheckBox
    Friend WithEvents chkAmbientArtwork As CheckBox
    Friend WithEvents chkCanvasFrame As CheckBox
    Friend WithEvents chkReducedMotion As CheckBox
    Friend WithEvents lblMonitor As Label
    Friend WithEvents lblPreview As Label
    Friend WithEvents btnApply As FuturisticButton
    Friend WithEvents btnCancel As FuturisticButton

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New Container()

        cboPreset = New ComboBox()
        nudInterfaceScale = New NumericUpDown()
        nudToolWidth = New NumericUpDown()
        nudInspectorWidth = New NumericUpDown()
        chkCompactToolbar = New CheckBox()
        chkAmbientArtwork = New CheckBox()
        chkCanvasFrame = New CheckBox()
        chkReducedMotion = New CheckBox()
        lblMonitor = New Label()
        lblPreview = New Label()
        btnApply = New FuturisticButton()
        btnCancel = New FuturisticButton()

        Dim root As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 5, .Padding = New Padding(22), .BackColor = Color.FromArgb(10, 14, 25)}
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        root.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        Dim heading As New Label() With {.Text = "COMPLETE DESIGNER WORKSPACE CENTER", .AutoSize = True, .Font = New Font("Segoe UI Semibold", 16.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(96, 222, 255), .Margin = New Padding(0, 0, 0, 4)}
        root.Controls.Add(heading, 0, 0)

        Dim intro As New Label() With {.Text = "Tune the flagship shell in 96-DPI logical units. Windows DPI scaling remains independent, so saved panel sizes stay consistent across monitors.", .AutoSize = True, .MaximumSize = New Size(820, 0), .ForeColor = Color.FromArgb(190, 205, 230), .Margin = New Padding(0, 0, 0, 16)}
        root.Controls.Add(intro, 0, 1)

        Dim designerTabs As New FuturisticTabControl() With {.Dock = DockStyle.Fill}
        Dim panelTab As New TabPage("Workspace") With {.Padding = New Padding(16), .AutoScroll = True}
        Dim visualTab As New TabPage("Visual System") With {.Padding = New Padding(16), .AutoScroll = True}

        Dim panelLayout As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2, .RowCount = 5, .Padding = New Padding(2)}
        panelLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45.0F))
        panelLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55.0F))
        AddDesignerRow(panelLayout, 0, "Workspace preset", cboPreset)
        AddDesignerRow(panelLayout, 1, "Interface scale (%)", nudInterfaceScale)
        AddDesignerRow(panelLayout, 2, "Tool rail width", nudToolWidth)
        AddDesignerRow(panelLayout, 3, "Inspector width", nudInspectorWidth)
        lblMonitor.AutoSize = True
        lblMonitor.ForeColor = Color.FromArgb(142, 218, 255)
        lblMonitor.Margin = New Padding(0, 14, 0, 0)
        panelLayout.SetColumnSpan(lblMonitor, 2)
        panelLayout.Controls.Add(lblMonitor, 0, 4)
        panelTab.Controls.Add(panelLayout)

        cboPreset.DropDownStyle = ComboBoxStyle.DropDownList
        cboPreset.Dock = DockStyle.Fill
        nudInterfaceScale.Minimum = 80D
        nudInterfaceScale.Maximum = 150D
        nudInterfaceScale.Increment = 5D
        nudToolWidth.Minimum = 180D
        nudToolWidth.Maximum = 440D
        nudToolWidth.Increment = 5D
        nudInspectorWidth.Minimum = 360D
        nudInspectorWidth.Maximum = 820D
        nudInspectorWidth.Increment = 5D
        nudInterfaceScale.Dock = DockStyle.Fill
        nudToolWidth.Dock = DockStyle.Fill
        nudInspectorWidth.Dock = DockStyle.Fill

        Dim visualLayout As New TableLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 1, .RowCount = 5, .Padding = New Padding(2)}
        chkCompactToolbar.Text = "Use compact toolbar when space is limited"
        chkAmbientArtwork.Text = "Show futuristic ambient workspace artwork"
        chkCanvasFrame.Text = "Show futuristic canvas frame"
        chkReducedMotion.Text = "Reduced motion / calmer glow feedback"
        For Each check In New CheckBox() {chkCompactToolbar, chkAmbientArtwork, chkCanvasFrame, chkReducedMotion}
            check.AutoSize = True
            check.Margin = New Padding(0, 7, 0, 7)
            visualLayout.Controls.Add(check)
        Next
        Dim artNote As New Label() With {.Text = "These options affect studio chrome only. Document pixels and exported artwork are never modified by workspace visuals.", .AutoSize = True, .MaximumSize = New Size(760, 0), .ForeColor = Color.FromArgb(177, 193, 220), .Margin = New Padding(0, 16, 0, 0)}
        visualLayout.Controls.Add(artNote)
        visualTab.Controls.Add(visualLayout)
        designerTabs.TabPages.Add(panelTab)
        designerTabs.TabPages.Add(visualTab)
        root.Controls.Add(designerTabs, 0, 2)

        Dim previewCard As New FuturisticCardPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .Padding = New Padding(14), .Margin = New Padding(0, 14, 0, 0)}
        lblPreview.AutoSize = True
        lblPreview.MaximumSize = New Size(820, 0)
        lblPreview.ForeColor = Color.FromArgb(232, 238, 250)
        previewCard.Controls.Add(lblPreview)
        root.Controls.Add(previewCard, 0, 3)

        Dim commands As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = True, .Padding = New Padding(0, 14, 0, 0)}
        btnApply.Text = "Apply Designer Layout"
        btnApply.DialogResult = DialogResult.OK
        btnApply.Role = FuturisticButtonRole.Primary
        btnApply.MinimumSize = New Size(180, 42)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.MinimumSize = New Size(110, 48)
        commands.Controls.Add(btnCancel)
        commands.Controls.Add(btnApply)
        root.Controls.Add(commands, 0, 4)

        AcceptButton = btnApply
        CancelButton = btnCancel
        Controls.Add(root)
        ClientSize = New Size(900, 660)
        MinimumSize = New Size(680, 500)
        AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoValidate = AutoValidate.EnablePreventFocusChange
        AccessibleRole = AccessibleRole.Window
        AutoScroll = True
        AutoScrollMargin = New Size(28, 28)
        AutoScrollMinSize = New Size(620, 440)
        BackColor = Color.FromArgb(10, 14, 25)
        ForeColor = Color.FromArgb(232, 239, 252)
        Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        KeyPreview = True
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MinimizeBox = False
        MaximizeBox = True
        SizeGripStyle = SizeGripStyle.Show
        DoubleBuffered = True
        ResizeRedraw = True
        Text = "V929000000 Mastered Technology Workspace Center"
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False

        FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
    End Sub

    Private Shared Sub AddDesignerRow(layout As TableLayoutPanel, row As Integer, caption As String, editor As Control)
        layout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim label As New Label() With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 10, 12, 10), .ForeColor = Color.FromArgb(215, 225, 242)}
        editor.Margin = New Padding(0, 6, 0, 6)
        editor.MinimumSize = New Size(180, 32)
        layout.Controls.Add(label, 0, row)
        layout.Controls.Add(editor, 1, row)
    End Sub

End Class

' Builds the main window's chrome: the top toolbar, the bottom status bar and the wrapping tool
' palette, plus shared helpers that make menu items whose icons are picked from their caption
' text. BuildToolbar, BuildStatusBar and BuildToolPalette fill existing strip and panel fields in
' place by appending items, so a second call would add every item again. Palette tool buttons
' store their EditorTool in Tag and all send clicks to ToolButton_Click. The foreground and
' background swatch buttons take their starting images from hidden panels whose BackColor holds
' white and black.
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Xml.Linq

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Builds a menu item wired to the handler and adds an icon only when InferMenuIconKey returns
    ''' a non-empty key. The shortcut handling exists because the WinForms ShortcutKeys setter
    ''' rejects many combinations with InvalidEnumArgumentException. Such keys still appear as hint
    ''' text beside the caption, but the menu does not bind them.
    ''' </summary>
    Private Shared Function CreateMenuItem(caption As String, handler As EventHandler, Optional shortcutKeys As Keys = Keys.None) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem(caption, Nothing, handler)
        Dim iconKey As String = InferMenuIconKey(caption)
        If iconKey.Length > 0 Then item.Image = VectorIconFactory.CreateIcon(iconKey, 16)
        If shortcutKeys = Keys.None Then Return item
        ' Splits the packed Keys value into its key code and modifiers. For example, Ctrl+Shift+Z
        ' gives keyCode Z and a non-zero modifiers value, while a bare M gives keyCode M and
        ' modifiers 0.
        Dim keyCode As Keys = shortcutKeys And Keys.KeyCode
        Dim modifiers As Integer = CInt(shortcutKeys) And CInt(Keys.Modifiers)
        ' F1–F24, Delete, Insert and Back are the only unmodified keys this method tries to bind
        ' as real shortcuts.
        Dim isAllowedFunctionKey As Boolean = (keyCode >= Keys.F1 AndAlso keyCode <= Keys.F24) OrElse keyCode = Keys.Delete OrElse keyCode = Keys.Insert OrElse keyCode = Keys.Back
        ' A bare letter such as M takes this branch. The item shows "M" as a hint but gets no
        ' ShortcutKeys, which avoids the setter's exception.
        If modifiers = 0 AndAlso Not isAllowedFunctionKey Then
            item.ShortcutKeyDisplayString = keyCode.ToString()
            Return item
        End If
        ' Combinations that have a modifier can still be refused by the setter. In that case the
        ' catch shows the enum's text form, so building the menu never fails on a shortcut.
        Try
            item.ShortcutKeys = shortcutKeys
        Catch ex As InvalidEnumArgumentException
            item.ShortcutKeyDisplayString = shortcutKeys.ToString()
        End Try
        Return item
    End Function

    ''' <summary>
    ''' Maps a caption to an icon key by testing rules in a fixed order, and the first match wins.
    ''' Prefix tests come first, then substring tests, so "Export Curves" returns EXPORT, not
    ''' CURVES. An empty result means "no icon".
    ''' </summary>
    Private Shared Function InferMenuIconKey(caption As String) As String
        ' Removes mnemonic ampersands, trims and upper-cases the text so the matches ignore case.
        ' For example, "&Save As..." becomes "SAVE AS..." and maps to SAVE.
        Dim text As String = caption.Replace("&", String.Empty).Trim().ToUpperInvariant()
        If text.StartsWith("NEW") Then Return "NEW"
        If text.StartsWith("OPEN") Then Return "OPEN"
        If text.StartsWith("SAVE") Then Return "SAVE"
        If text.StartsWith("EXPORT") Then Return "EXPORT"
        If text.StartsWith("UNDO") Then Return "UNDO"
        If text.StartsWith("REDO") Then Return "REDO"
        If text.Contains("TRANSFORM") Then Return "TRANSFORM"
        ' "CURVE" is a substring, so it matches both singular and plural captions.
        If text.Contains("CURVE") Then Return "CURVES"
        If text.Contains("SYMMETRY") OrElse text.Contains("KALEIDOSCOPE") Then Return "SYMMETRY"
        If text.Contains("TEXTURE") Then Return "TEXTURE"
        If text.Contains("LIGHT STUDIO") Then Return "LIGHT"
        If text.Contains("GRADIENT") Then Return "GRADIENT"
        If text.Contains("PALETTE") Then Return "PALETTE"
        If text.Contains("HISTOGRAM") Then Return "HISTOGRAM"
        If text.Contains("BRUSH ENGINE") Then Return "BRUSHENGINE"
        If text.Contains("ASSET LIBRARY") OrElse text.Contains("ASSETS") Then Return "ASSET"
        If text.Contains("PROJECT HEALTH") OrElse text.Contains("HEALTH") Then Return "HEALTH"
        If text.Contains("STUDIO HUB") Then Return "CREATE"
        If text.Contains("DESIGNER WORKSPACE") OrElse text.Contains("DESIGNER CENTER") Then Return "FOCUS"
        If text.Contains("COMMERCIAL RELEASE") OrElse text.Contains("PREFLIGHT") Then Return "RELEASE"
        If text.Contains("COMPARE") Then Return "COMPARE"
        If text.Contains("REFINE SELECTION") OrElse text.Contains("SELECTION REFINEMENT") Then Return "REFINE"
        If text.Contains("RECOVERY") Then Return "RECOVERY"
        If text.Contains("UNIVERSE") Then Return "UNIVERSE"
        If text.Contains("LEGENDARY") Then Return "LEGENDARY"
        ' This broad test runs last, so a caption like "Texture Effects" still maps to TEXTURE
        ' from the earlier rule.
        If text.Contains("CREATIVE") OrElse text.Contains("EFFECT") Then Return "FX"
        Return String.Empty
    End Function

    ''' <summary>
    ''' Stores tagValue in Tag so code that receives the item as sender can tell it apart. Unlike
    ''' CreateMenuItem, this helper sets no icon and no shortcut.
    ''' </summary>
    Private Shared Function CreateTaggedMenuItem(caption As String, tagValue As String, handler As EventHandler) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem(caption, Nothing, handler)
        item.Tag = tagValue
        Return item
    End Function

    Private Sub BuildToolbar()
        toolMain.Dock = DockStyle.Top
        toolMain.GripStyle = ToolStripGripStyle.Hidden
        toolMain.BackColor = Color.FromArgb(41, 43, 50)
        toolMain.ForeColor = Color.White
        toolMain.Padding = New Padding(6, 4, 6, 4)
        toolMain.ImageScalingSize = New Size(20, 20)
        ' Overflow is on, so buttons that do not fit the window width move into the strip's
        ' overflow drop-down. The color buttons opt out of this below.
        toolMain.CanOverflow = True
        toolMain.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
        toolMain.Renderer = New FuturisticToolStripRenderer()

        ' Items are added left to right in the order of these calls. The separators split file
        ' actions, studio tools, history and brush settings into groups.
        toolMain.Items.Add(CreateToolbarButton("New", "NEW", AddressOf mnuNew_Click, "New document"))
        toolMain.Items.Add(CreateToolbarButton("Open", "OPEN", AddressOf mnuOpenProject_Click, "Open project"))
        toolMain.Items.Add(CreateToolbarButton("Save", "SAVE", AddressOf mnuSave_Click, "Save project"))
        toolMain.Items.Add(CreateToolbarButton("Export", "EXPORT", AddressOf mnuExport_Click, "Export composite"))
        toolMain.Items.Add(CreateToolbarButton("Auto Tone", "FX", AddressOf mnuSmartAutoTone_Click, "Smart Auto Tone"))
        toolMain.Items.Add(CreateToolbarButton("Transform", "TRANSFORM", AddressOf mnuSmartTransform_Click, "Smart Layer Transform"))
        toolMain.Items.Add(CreateToolbarButton("Arrange", "ALIGN", AddressOf mnuLayerArrangeStudio_Click, "Adaptive Layer Arrange Studio"))
        toolMain.Items.Add(CreateToolbarButton("Crop Ratio", "CROP", AddressOf mnuCropPresets_Click, "Crop Preset Studio"))
        toolMain.Items.Add(CreateToolbarButton("Curves", "CURVES", AddressOf mnuToneCurves_Click, "Tone Curves Studio"))
        toolMain.Items.Add(CreateToolbarButton("Layer Comps", "CREATE", AddressOf mnuLayerComps_Click, "Capture and apply reusable layer compositions"))
        toolMain.Items.Add(CreateToolbarButton("Create FX", "CREATE", AddressOf mnuCreativeGenerator_Click, "Creative Generator Studio"))
        toolMain.Items.Add(CreateToolbarButton("Gradient Map", "GRADIENT", AddressOf mnuGradientMap_Click, "Gradient Map Studio"))
        toolMain.Items.Add(CreateToolbarButton("Harmony", "PALETTE", AddressOf mnuColorHarmony_Click, "Quantum Color Harmony"))
        toolMain.Items.Add(CreateToolbarButton("Symmetry", "SYMMETRY", AddressOf mnuSymmetryStudio_Click, "Symmetry & Kaleidoscope Studio"))
        toolMain.Items.Add(CreateToolbarButton("Texture", "TEXTURE", AddressOf mnuTextureStudio_Click, "Texture Overlay Studio"))
        toolMain.Items.Add(CreateToolbarButton("Light", "LIGHT", AddressOf mnuLightStudio_Click, "Futuristic Light Studio"))
        toolMain.Items.Add(New ToolStripSeparator())
        toolMain.Items.Add(CreateToolbarButton("Undo", "UNDO", AddressOf mnuUndo_Click, "Undo"))
        toolMain.Items.Add(CreateToolbarButton("Redo", "REDO", AddressOf mnuRedo_Click, "Redo"))
        toolMain.Items.Add(New ToolStripSeparator())
        toolMain.Items.Add(New ToolStripLabel("Brush"))

        ' Limits the brush size to 1–500 with a default of 18. Minimum and Maximum are set before
        ' Value so that the value always falls inside the range.
        nudBrushSize.Minimum = 1
        nudBrushSize.Maximum = 500
        nudBrushSize.Value = 18
        nudBrushSize.Width = 70
        ' NumericUpDown is a plain control, so it has to be wrapped in a ToolStripControlHost
        ' before it can sit on the ToolStrip.
        toolMain.Items.Add(New ToolStripControlHost(nudBrushSize))

        ' The toolbar color buttons are the always-visible
        ' foreground/background indicators; legacy panels stay hidden.
        pnlPrimaryColor.BackColor = Color.White
        pnlPrimaryColor.Visible = False

        btnPrimaryColorToolbar.Name = "btnPrimaryColorToolbar"
        btnPrimaryColorToolbar.Text = "FG"
        btnPrimaryColorToolbar.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        ' The swatch image is drawn from the hidden panel's BackColor, so the foreground button
        ' starts out showing white.
        btnPrimaryColorToolbar.Image = CreateColorSwatchImage(pnlPrimaryColor.BackColor)
        ' Turning scaling off keeps the swatch at its drawn size instead of stretching it to the
        ' strip's 20×20 ImageScalingSize.
        btnPrimaryColorToolbar.ImageScaling = ToolStripItemImageScaling.None
        ' AutoSize is off so the fixed 62×30 size below holds no matter how wide the "FG" text and
        ' image are.
        btnPrimaryColorToolbar.AutoSize = False
        btnPrimaryColorToolbar.Size = New Size(62, 30)
        btnPrimaryColorToolbar.Margin = New Padding(2, 1, 2, 1)
        btnPrimaryColorToolbar.Padding = New Padding(4, 2, 4, 2)
        ' Overflow Never keeps the color indicator on the visible strip even when the window is
        ' narrow.
        btnPrimaryColorToolbar.Overflow = ToolStripItemOverflow.Never
        btnPrimaryColorToolbar.ToolTipText = "Foreground / text color — click to choose"
        btnPrimaryColorToolbar.AccessibleName = "Foreground and text color"
        toolMain.Items.Add(btnPrimaryColorToolbar)

        ' The background swatch starts black, taken from this hidden panel in the same way as the
        ' foreground one.
        pnlSecondaryColor.BackColor = Color.Black
        pnlSecondaryColor.Visible = False

        btnSecondaryColorToolbar.Name = "btnSecondaryColorToolbar"
        btnSecondaryColorToolbar.Text = "BG"
        btnSecondaryColorToolbar.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        btnSecondaryColorToolbar.Image = CreateColorSwatchImage(pnlSecondaryColor.BackColor)
        btnSecondaryColorToolbar.ImageScaling = ToolStripItemImageScaling.None
        btnSecondaryColorToolbar.AutoSize = False
        btnSecondaryColorToolbar.Size = New Size(62, 30)
        btnSecondaryColorToolbar.Margin = New Padding(2, 1, 2, 1)
        btnSecondaryColorToolbar.Padding = New Padding(4, 2, 4, 2)
        btnSecondaryColorToolbar.Overflow = ToolStripItemOverflow.Never
        btnSecondaryColorToolbar.ToolTipText = "Background color — click to choose"
        btnSecondaryColorToolbar.AccessibleName = "Background color"
        toolMain.Items.Add(btnSecondaryColorToolbar)

        ' The shape-fill checkbox is hosted on the strip the same way as the brush-size box. White
        ' text and a transparent back make it match the dark toolbar.
        chkShapeFill.Text = "Fill shapes"
        chkShapeFill.AutoSize = True
        chkShapeFill.ForeColor = Color.White
        chkShapeFill.BackColor = Color.Transparent
        toolMain.Items.Add(New ToolStripControlHost(chkShapeFill))
        toolMain.Items.Add(New ToolStripSeparator())
        ' These are created directly as text-only buttons with no icon or tooltip, unlike the
        ' CreateToolbarButton entries around them.
        toolMain.Items.Add(New ToolStripButton("Fit", Nothing, AddressOf mnuFit_Click))
        toolMain.Items.Add(New ToolStripButton("Grid", Nothing, AddressOf mnuGrid_Click))
        toolMain.Items.Add(New ToolStripButton("Merged Copy", Nothing, AddressOf mnuDuplicateMerged_Click))
        toolMain.Items.Add(CreateToolbarButton("Universe FX", "UNIVERSE", AddressOf mnuShowUniverseEffects_Click, "Universe FX"))
        toolMain.Items.Add(CreateToolbarButton("Legendary FX", "LEGENDARY", AddressOf mnuShowLegendaryEffects_Click, "Legendary FX"))
        toolMain.Items.Add(CreateToolbarButton("Palette", "PALETTE", AddressOf mnuCommandPalette_Click, "Command Palette"))
        toolMain.Items.Add(CreateToolbarButton("Histogram", "HISTOGRAM", AddressOf mnuHistogram_Click, "Histogram"))
        toolMain.Items.Add(CreateToolbarButton("Recovery", "RECOVERY", AddressOf mnuRecoveryCenter_Click, "Recovery Center"))
        toolMain.Items.Add(CreateToolbarButton("Flagship Export", "EXPORT", AddressOf mnuFlagshipExport_Click, "Flagship Export Center"))
        toolMain.Items.Add(CreateToolbarButton("Brush Engine", "BRUSHENGINE", AddressOf mnuBrushEngine_Click, "Apex Brush Engine"))
        toolMain.Items.Add(CreateToolbarButton("Assets", "ASSET", AddressOf mnuAssetLibrary_Click, "Apex Asset Library"))
        toolMain.Items.Add(CreateToolbarButton("Health", "HEALTH", AddressOf mnuProjectHealth_Click, "Apex Project Health"))
        toolMain.Items.Add(CreateToolbarButton("Release", "RELEASE", AddressOf mnuCommercialReleaseCenter_Click, "Commercial Release Center"))
        toolMain.Items.Add(CreateToolbarButton("Studio Hub", "CREATE", AddressOf mnuStudioHub_Click, "Flagship Studio Hub"))
        toolMain.Items.Add(CreateToolbarButton("Designer", "FOCUS", AddressOf mnuDesignerWorkspace_Click, "Flagship Mastered Technology Workspace Center"))
        toolMain.Items.Add(CreateToolbarButton("Master", "RELEASE", AddressOf mnuDesignerMasterCenter_Click, "Flagship Designer Master Center"))
        toolMain.Items.Add(CreateToolbarButton("Guides", "GUIDES", AddressOf mnuGuideManager_Click, "Omniframe Guide Manager"))
        toolMain.Items.Add(CreateToolbarButton("Safe Areas", "SAFE", AddressOf mnuSafeAreaGuides_Click, "Safe Area Guides Studio"))
        toolMain.Items.Add(CreateToolbarButton("Selections", "MARQUEE", AddressOf mnuNamedSelections_Click, "Named Selection Presets"))
        toolMain.Items.Add(CreateToolbarButton("Rename", "RENAME", AddressOf mnuLayerBatchRename_Click, "Layer Batch Rename Studio"))
        toolMain.Items.Add(CreateToolbarButton("Organize", "LAYERS", AddressOf mnuLayerOrganizer_Click, "Layer Organizer Studio"))
        toolMain.Items.Add(CreateToolbarButton("Replace", "PALETTE", AddressOf mnuReplaceColor_Click, "Replace Color Studio"))
        toolMain.Items.Add(CreateToolbarButton("Focus", "FOCUS", AddressOf mnuDistractionFree_Click, "Distraction-free canvas"))
        toolMain.Items.Add(New ToolStripSeparator())
        ' Subtle brand marker, right-aligned so
        ' toolbar buttons remain the active content.
        toolMain.Items.Add(New ToolStripLabel("V929000000.9290.0 • ULTRA HIGH RESOLUTION ULTRA HIGH GOLD INTELLIGENCE") With {.ForeColor = Color.FromArgb(102, 218, 255), .Font = New Font("Segoe UI Semibold", 8.5F, FontStyle.Bold), .Alignment = ToolStripItemAlignment.Right})
    End Sub

    ''' <summary>
    ''' The status bar shows placeholder values until other code updates the labels.
    ''' </summary>
    Private Sub BuildStatusBar()
        statusMain.Dock = DockStyle.Bottom
        statusMain.BackColor = Color.FromArgb(34, 36, 42)
        statusMain.ForeColor = Color.White
        statusMain.Renderer = New FuturisticToolStripRenderer()
        lblStatus.Text = "Ready"
        ' Spring makes the status label take all the spare width. This pushes the document info,
        ' pointer and zoom labels to the right edge in the order they are added.
        lblStatus.Spring = True
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        lblDocumentInfo.Text = "0 × 0 px"
        lblPointer.Text = "X: 0  Y: 0"
        lblZoom.Text = "100%"
        statusMain.Items.AddRange(New ToolStripItem() {lblStatus, lblDocumentInfo, lblPointer, lblZoom})
    End Sub

    ''' <summary>
    ''' toolsPanel flows controls left to right and wraps them. SetFlowBreak after each header, the
    ''' search box and the preset row forces the next control onto a new line. The 108-pixel tool
    ''' buttons between headers therefore sit side by side.
    ''' </summary>
    Private Sub BuildToolPalette()
        toolsPanel.Dock = DockStyle.Fill
        toolsPanel.FlowDirection = FlowDirection.LeftToRight
        toolsPanel.WrapContents = True
        toolsPanel.AutoScroll = True
        toolsPanel.Padding = New Padding(9, 10, 7, 16)
        toolsPanel.Margin = New Padding(0)
        toolsPanel.BackColor = Color.FromArgb(35, 37, 43)
        Dim palettePresentation As New Label() With {.Text = "V929000000 • ULTRA HIGH GOLD INTELLIGENCE FINAL TOOLS", .AutoSize = False, .Height = 34, .Width = 320, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = Color.FromArgb(104, 224, 255), .Font = New Font("Segoe UI Semibold", 9.5F, FontStyle.Bold), .Margin = New Padding(5, 4, 5, 7)}
        toolsPanel.Controls.Add(palettePresentation)
        ' Without this flow break, the search box could sit on the same line as the title when the
        ' panel is wide.
        toolsPanel.SetFlowBreak(palettePresentation, True)
        txtToolSearch.Width = 320
        txtToolSearch.Margin = New Padding(4, 0, 4, 10)
        toolsPanel.Controls.Add(txtToolSearch)
        toolsPanel.SetFlowBreak(txtToolSearch, True)
        ' The call order fixes the palette's order of sections and buttons. Each section label
        ' ends its own row before its buttons.
        AddToolSectionLabel("SELECT & TRANSFORM")
        AddToolButton("Move", "V", EditorTool.Move)
        AddToolButton("Marquee", "M", EditorTool.Marquee)

        AddToolSectionLabel("PAINT & COLOR")
        AddToolButton("Brush", "B", EditorTool.Brush)
        AddToolButton("Pencil", "N", EditorTool.Pencil)
        AddToolButton("Eraser", "E", EditorTool.Eraser)
        AddToolButton("Eyedropper", "I", EditorTool.Eyedropper)
        AddToolButton("Gradient", "G", EditorTool.Gradient)

        ' Primary tool workflow presets are prominent, readable controls and
        ' never rely on color alone to communicate their role.
        Dim quickBrushSectionLabel As New Label() With {.Text = "QUICK BRUSH PRESETS", .AutoSize = False, .Height = 20, .Width = 320, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = Color.FromArgb(164, 184, 220), .Font = New Font("Segoe UI Semibold", 8.0F, FontStyle.Bold), .Margin = New Padding(7, 7, 5, 2)}
        toolsPanel.Controls.Add(quickBrushSectionLabel)
        toolsPanel.SetFlowBreak(quickBrushSectionLabel, True)
        ' AutoSize lets the nested panel grow to fit its buttons, but MaximumSize caps it at
        ' 300×120 so it wraps inside the palette. Each quick button needs 58 pixels plus 3+3 of
        ' margin, so 64 pixels. All four need 256 pixels and fit on one row.
        Dim quickBrushPresetList As New FlowLayoutPanel() With {.AutoSize = True, .WrapContents = True}
        quickBrushPresetList.Margin = New Padding(2, 0, 2, 8)
        quickBrushPresetList.Padding = New Padding(0)
        quickBrushPresetList.BackColor = Color.Transparent
        quickBrushPresetList.MaximumSize = New Size(300, 120)
        ' Only the .Controls line uses the With target. The configure calls work on the button
        ' fields directly.
        With quickBrushPresetList
            ' The quick buttons are existing form fields, so this only styles them. Any click
            ' handlers they have are not attached in this method.
            ConfigureQuickToolButton(btnQuickInk, "Ink", FuturisticButtonRole.Primary)
            ConfigureQuickToolButton(btnQuickSoft, "Soft", FuturisticButtonRole.Secondary)
            ConfigureQuickToolButton(btnQuickAirbrush, "Air", FuturisticButtonRole.Success)
            ConfigureQuickToolButton(btnToolReset, "Reset", FuturisticButtonRole.Neutral)
            .Controls.AddRange(New Control() {btnQuickInk, btnQuickSoft, btnQuickAirbrush, btnToolReset})
        End With
        toolsPanel.Controls.Add(quickBrushPresetList)
        toolsPanel.SetFlowBreak(quickBrushPresetList, True)

        AddToolSectionLabel("DRAW & TYPE")
        AddToolButton("Line", "L", EditorTool.Line)
        AddToolButton("Rectangle", "R", EditorTool.Rectangle)
        AddToolButton("Ellipse", "U", EditorTool.Ellipse)
        AddToolButton("Text", "T", EditorTool.Text)

        AddToolSectionLabel("NAVIGATION")
        AddToolButton("Crop", "C", EditorTool.Crop)
        AddToolButton("Hand", "H", EditorTool.Hand)
    End Sub

    ''' <summary>
    ''' Adds a fixed-width, 320-pixel section header and breaks the flow after it, so the next tool
    ''' button starts a new row.
    ''' </summary>
    Private Sub AddToolSectionLabel(caption As String)
        Dim label As New Label() With {.Text = caption, .AutoSize = False, .Height = 20, .Width = 320, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = Color.FromArgb(132, 160, 208), .Font = New Font("Segoe UI Semibold", 8.0F, FontStyle.Bold), .Margin = New Padding(7, 10, 5, 3)}
        toolsPanel.Controls.Add(label)
        toolsPanel.SetFlowBreak(label, True)
    End Sub

    ''' <summary>
    ''' Gives a quick preset button a fixed 58×31 size, which AutoSize being off keeps. MinimumSize
    ''' sets a 54-pixel floor on its width.
    ''' </summary>
    Private Shared Sub ConfigureQuickToolButton(target As FuturisticButton, caption As String, role As FuturisticButtonRole)
        target.Text = caption
        target.Role = role
        target.AutoSize = False
        target.Size = New Size(58, 31)
        target.MinimumSize = New Size(54, 31)
        target.CornerRadius = 8.0F
        target.GlowStrength = 64
        target.Font = New Font("Segoe UI Semibold", 8.0F, FontStyle.Bold)
        target.Margin = New Padding(3)
    End Sub

    ''' <summary>
    ''' Every tool button shares ToolButton_Click. Tag holds the EditorTool value and is the only
    ''' per-button data set here that identifies the tool. The icon key is the enum name, so
    ''' EditorTool.Brush asks for "Brush". ShortcutText is only shown on the button; no key binding
    ''' is made here.
    ''' </summary>
    Private Sub AddToolButton(caption As String, shortcutText As String, tool As EditorTool)
        Dim button As New FuturisticButton() With {.Text = caption, .ShortcutText = shortcutText, .Width = 108, .Height = 42, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(49, 52, 61), .ForeColor = Color.White, .Tag = tool, .Image = VectorIconFactory.CreateIcon(tool.ToString(), 19), .ImageAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(4, 3, 4, 3), .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(8, 1, 6, 1), .CornerRadius = WorkspaceDividerLogical, .GlowStrength = 70}
        ' Picks the button style by tool. Brush and Pencil get Primary, Eraser and Crop get
        ' Neutral, Gradient and Text get Success, and every other tool, such as Move, Marquee or
        ' Hand, gets Secondary.
        Select Case tool
            Case EditorTool.Brush, EditorTool.Pencil
                button.Role = FuturisticButtonRole.Primary
            Case EditorTool.Eraser, EditorTool.Crop
                button.Role = FuturisticButtonRole.Neutral
            Case EditorTool.Gradient, EditorTool.Text
                button.Role = FuturisticButtonRole.Success
            Case Else
                button.Role = FuturisticButtonRole.Secondary
        End Select
        button.FlatAppearance.BorderColor = Color.FromArgb(76, 81, 94)
        ' One handler is attached per created button. A second BuildToolPalette call would create
        ' new buttons with their own handlers, not reuse these.
        AddHandler button.Click, AddressOf ToolButton_Click
        toolsPanel.Controls.Add(button)
    End Sub
End Class

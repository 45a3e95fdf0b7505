' Builds the form's whole main menu bar in code: it styles menuMain, builds each top-level menu
' with its nested submenus, and attaches them all in one call at the end. Most commands are made
' through CreateMenuItem from a label, a click handler and a shortcut. The blend-mode, Universe
' FX, Legendary FX and tool lists are instead generated at build time from an enum or a service's
' name list, and each generated item carries a Tag that one shared click handler reads. Many
' commands appear in several menus because several items point at the same handler, and where that
' happens in this method the repeated copies pass Keys.None. The recent-projects submenu and the
' View toggles get a Name so other code can find them, and the toggles check themselves on click.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Runs once per menu build and only appends items. Calling it again on the same strip would
    ''' add a second full set of top-level menus rather than replace the first. Nothing here removes
    ''' items.
    ''' </summary>
    Private Sub BuildMenu()
        ' Sets a dark RGB background with white text as the strip's base colours. The custom
        ' renderer assigned just below takes over the painting of the strip.
        menuMain.BackColor = Color.FromArgb(31, 33, 39)
        menuMain.ForeColor = Color.White
        menuMain.Dock = DockStyle.Top
        ' A new renderer instance is created for this strip alone. Submenus opened from it are
        ' drawn through the same renderer because dropdowns take their renderer from the owning
        ' strip by default.
        menuMain.Renderer = New FuturisticToolStripRenderer()
        ' Padding order is left, top, right, bottom, giving 6 px at each side of the bar and 2 px
        ' above and below the top-level items.
        menuMain.Padding = New Padding(6, 2, 6, 2)

        ' The ampersand marks the mnemonic letter: "&File" shows an underlined F, and Alt+F opens
        ' the menu. To show a literal ampersand, the label must double it.
        Dim mnuFile = New ToolStripMenuItem("&File")
        ' CreateMenuItem receives the label, the handler delegate and one combined Keys value.
        ' Modifiers are bit flags OR-ed with a key code. Calls for items with no shortcut pass
        ' Keys.None.
        mnuFile.DropDownItems.Add(CreateMenuItem("&New...", AddressOf mnuNew_Click, Keys.Control Or Keys.N))
        mnuFile.DropDownItems.Add(CreateMenuItem("&Open Project...", AddressOf mnuOpenProject_Click, Keys.Control Or Keys.O))
        ' Created empty and not wired to any handler. Its Name "mnuRecentProjects" is the handle
        ' by which other code can find this submenu and fill or refresh its entries.
        Dim recentProjectsMenu = New ToolStripMenuItem("Open &Recent") With {.Name = "mnuRecentProjects"}
        mnuFile.DropDownItems.Add(recentProjectsMenu)
        ' Example of how combinations stay distinct: Keys.Control is &H20000 and Keys.O is &H4F,
        ' so Ctrl+O is &H2004F. Adding Keys.Shift (&H10000) gives &H3004F, a different value, so
        ' the two Open commands never collide.
        mnuFile.DropDownItems.Add(CreateMenuItem("Open &Image as Document...", AddressOf mnuOpenImage_Click, Keys.Control Or Keys.Shift Or Keys.O))
        ' The same handler is wired again under the Layer menu. Both copies pass Keys.None, so
        ' this command has no shortcut anywhere in this method.
        mnuFile.DropDownItems.Add(CreateMenuItem("Import Image as &Layer...", AddressOf mnuImportLayer_Click, Keys.None))
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        mnuFile.DropDownItems.Add(CreateMenuItem("&Save", AddressOf mnuSave_Click, Keys.Control Or Keys.S))
        mnuFile.DropDownItems.Add(CreateMenuItem("Save &As...", AddressOf mnuSaveAs_Click, Keys.Control Or Keys.Shift Or Keys.S))
        ' The same recovery command is repeated under Automation. Both copies run one handler, so
        ' any change to its behaviour affects both menu entries.
        mnuFile.DropDownItems.Add(CreateMenuItem("Save Recovery Copy Now", AddressOf mnuSaveRecovery_Click, Keys.None))
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        ' A nested submenu: the five export items go into mnuExportGroup, and that group item is
        ' then added to File as one entry between two separators.
        Dim mnuExportGroup = New ToolStripMenuItem("&Export")
        ' Ctrl+Alt+S differs from Save (Ctrl+S) and Save As (Ctrl+Shift+S) only by its modifier
        ' bits. All three are separate Keys values.
        mnuExportGroup.DropDownItems.Add(CreateMenuItem("Export Composite...", AddressOf mnuExport_Click, Keys.Control Or Keys.Alt Or Keys.S))
        mnuExportGroup.DropDownItems.Add(CreateMenuItem("Export Visible Layers...", AddressOf mnuExportLayers_Click, Keys.None))
        mnuExportGroup.DropDownItems.Add(CreateMenuItem("Export Layer Contact Sheet...", AddressOf mnuExportContactSheet_Click, Keys.None))
        mnuExportGroup.DropDownItems.Add(CreateMenuItem("Export Web Pack...", AddressOf mnuExportWebPack_Click, Keys.None))
        ' Only this copy of the Flagship Export Center carries Ctrl+Alt+E. Its repeats under
        ' Studio's production group and the Apex menu pass Keys.None.
        mnuExportGroup.DropDownItems.Add(CreateMenuItem("Flagship Export Center...", AddressOf mnuFlagshipExport_Click, Keys.Control Or Keys.Alt Or Keys.E))
        mnuFile.DropDownItems.Add(mnuExportGroup)
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        ' This command is listed in four menus: File, Automation, Studio's production group and
        ' Help. All four use Keys.None and the same handler.
        mnuFile.DropDownItems.Add(CreateMenuItem("Commercial Release Center...", AddressOf mnuCommercialReleaseCenter_Click, Keys.None))
        mnuFile.DropDownItems.Add(CreateMenuItem("Compare with Saved Version...", AddressOf mnuCompareSaved_Click, Keys.None))
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        ' Alt+F4 is bound as the item's shortcut, so pressing it is routed to mnuExit_Click
        ' through this item.
        mnuFile.DropDownItems.Add(CreateMenuItem("E&xit", AddressOf mnuExit_Click, Keys.Alt Or Keys.F4))

        Dim mnuEdit = New ToolStripMenuItem("&Edit")
        ' Ctrl+Z and Ctrl+Y for undo and redo. Neither command is repeated elsewhere in this menu
        ' bar.
        mnuEdit.DropDownItems.Add(CreateMenuItem("&Undo", AddressOf mnuUndo_Click, Keys.Control Or Keys.Z))
        mnuEdit.DropDownItems.Add(CreateMenuItem("&Redo", AddressOf mnuRedo_Click, Keys.Control Or Keys.Y))
        mnuEdit.DropDownItems.Add(New ToolStripSeparator())
        mnuEdit.DropDownItems.Add(CreateMenuItem("Copy Merged to Clipboard", AddressOf mnuCopyMerged_Click, Keys.Control Or Keys.Shift Or Keys.C))
        ' Plain Ctrl+V is bound to pasting as a new layer. Ctrl+Shift+Alt+V, further down, is a
        ' separate value used by the reference board.
        mnuEdit.DropDownItems.Add(CreateMenuItem("Paste Clipboard as New Layer", AddressOf mnuPasteLayer_Click, Keys.Control Or Keys.V))
        ' Ctrl+Shift+J differs from Duplicate Layer's Ctrl+J. The copy of this command under Layer
        ' passes Keys.None.
        mnuEdit.DropDownItems.Add(CreateMenuItem("Duplicate Merged Composite", AddressOf mnuDuplicateMerged_Click, Keys.Control Or Keys.Shift Or Keys.J))
        mnuEdit.DropDownItems.Add(New ToolStripSeparator())
        ' The palette's shortcut lives on this Edit entry only. Studio lists the same handler
        ' twice under other labels, both with Keys.None.
        mnuEdit.DropDownItems.Add(CreateMenuItem("Command Palette...", AddressOf mnuCommandPalette_Click, Keys.Control Or Keys.Shift Or Keys.P))
        mnuEdit.DropDownItems.Add(CreateMenuItem("Preferences...", AddressOf mnuPreferences_Click, Keys.None))

        Dim mnuImage = New ToolStripMenuItem("&Image")
        Dim mnuAdjust = New ToolStripMenuItem("Adjustments")

        ' Smart Auto Tone is also listed under Filter > Enhance and Studio > Color & Tone. Only
        ' this Adjustments copy carries Ctrl+Shift+A.
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Smart Auto Tone", AddressOf mnuSmartAutoTone_Click, Keys.Control Or Keys.Shift Or Keys.A))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Advanced Color Lab...", AddressOf mnuAdvancedColor_Click, Keys.Control Or Keys.Shift Or Keys.U))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Tone Curves Studio...", AddressOf mnuToneCurves_Click, Keys.Control Or Keys.M))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Color Balance...", AddressOf mnuColorBalance_Click, Keys.None))
        ' Three modifiers plus a key are OR-ed into one value. Ctrl+Alt+K, used later by the
        ' symmetry studio, lacks the Shift bit and so stays distinct.
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Replace Color Studio...", AddressOf mnuReplaceColor_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.K))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Shadows / Highlights...", AddressOf mnuShadowsHighlights_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Clarity...", AddressOf mnuClarity_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Dehaze...", AddressOf mnuDehaze_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Auto Enhance", AddressOf mnuAutoEnhance_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Brightness / Contrast...", AddressOf mnuBrightnessContrast_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Saturation...", AddressOf mnuSaturation_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Gamma...", AddressOf mnuGamma_Click, Keys.None))
        ' The separator splits the list: items above the line end in an ellipsis or are the auto
        ' actions, while the three below are one-step colour conversions.
        mnuAdjust.DropDownItems.Add(New ToolStripSeparator())
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Grayscale", AddressOf mnuGrayscale_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Sepia", AddressOf mnuSepia_Click, Keys.None))
        mnuAdjust.DropDownItems.Add(CreateMenuItem("Invert", AddressOf mnuInvert_Click, Keys.Control Or Keys.I))
        mnuImage.DropDownItems.Add(mnuAdjust)
        mnuImage.DropDownItems.Add(New ToolStripSeparator())

        ' The Ctrl+Alt letter shortcuts in this group (I, C, R) are each distinct from any plain
        ' Ctrl+letter binding in this method.
        mnuImage.DropDownItems.Add(CreateMenuItem("Resize Image...", AddressOf mnuResize_Click, Keys.Control Or Keys.Alt Or Keys.I))
        mnuImage.DropDownItems.Add(CreateMenuItem("Canvas Size...", AddressOf mnuCanvasSize_Click, Keys.Control Or Keys.Alt Or Keys.C))
        mnuImage.DropDownItems.Add(CreateMenuItem("Crop Preset Studio...", AddressOf mnuCropPresets_Click, Keys.Control Or Keys.Alt Or Keys.R))
        mnuImage.DropDownItems.Add(CreateMenuItem("Crop to Selection", AddressOf mnuCrop_Click, Keys.None))
        mnuImage.DropDownItems.Add(CreateMenuItem("Document Information...", AddressOf mnuDocumentInfo_Click, Keys.None))
        mnuImage.DropDownItems.Add(CreateMenuItem("Document Metadata...", AddressOf mnuMetadata_Click, Keys.None))
        ' The Analysis submenu is filled before being added to Image. Its Histogram entry is
        ' repeated without a shortcut in Studio's Color & Tone group.
        Dim mnuAnalysis = New ToolStripMenuItem("Analysis")
        mnuAnalysis.DropDownItems.Add(CreateMenuItem("Histogram & Color Intelligence...", AddressOf mnuHistogram_Click, Keys.Control Or Keys.Shift Or Keys.H))
        mnuAnalysis.DropDownItems.Add(CreateMenuItem("Copy Dominant Palette HEX", AddressOf mnuCopyPalette_Click, Keys.None))
        mnuImage.DropDownItems.Add(mnuAnalysis)
        mnuImage.DropDownItems.Add(New ToolStripSeparator())

        Dim mnuTransform = New ToolStripMenuItem("Transform")
        ' Smart Layer Transform appears here with Ctrl+T, and again under Layer and Studio's
        ' Layers group with Keys.None.
        mnuTransform.DropDownItems.Add(CreateMenuItem("Smart Layer Transform...", AddressOf mnuSmartTransform_Click, Keys.Control Or Keys.T))
        mnuTransform.DropDownItems.Add(New ToolStripSeparator())
        ' The degree sign is a literal character in the label text. The four transform items that
        ' follow have no shortcuts.
        mnuTransform.DropDownItems.Add(CreateMenuItem("Rotate 90° Clockwise", AddressOf mnuRotateCW_Click, Keys.None))
        mnuTransform.DropDownItems.Add(CreateMenuItem("Rotate 90° Counterclockwise", AddressOf mnuRotateCCW_Click, Keys.None))
        mnuTransform.DropDownItems.Add(CreateMenuItem("Flip Horizontal", AddressOf mnuFlipH_Click, Keys.None))
        mnuTransform.DropDownItems.Add(CreateMenuItem("Flip Vertical", AddressOf mnuFlipV_Click, Keys.None))
        mnuImage.DropDownItems.Add(mnuTransform)

        Dim mnuLayer = New ToolStripMenuItem("&Layer")
        ' Ctrl+Shift+N creates a layer, Ctrl+N creates a document, and Ctrl+Alt+N opens batch
        ' rename. These three values differ only in modifier bits.
        mnuLayer.DropDownItems.Add(CreateMenuItem("New Layer", AddressOf mnuNewLayer_Click, Keys.Control Or Keys.Shift Or Keys.N))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Import Image as Layer...", AddressOf mnuImportLayer_Click, Keys.None))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Duplicate Layer", AddressOf mnuDuplicateLayer_Click, Keys.Control Or Keys.J))
        ' F2 is bound alone, with no modifier, as the rename shortcut.
        mnuLayer.DropDownItems.Add(CreateMenuItem("Rename Layer...", AddressOf mnuRenameLayer_Click, Keys.F2))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Layer Batch Rename Studio...", AddressOf mnuLayerBatchRename_Click, Keys.Control Or Keys.Alt Or Keys.N))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Layer Organizer Studio...", AddressOf mnuLayerOrganizer_Click, Keys.Control Or Keys.Alt Or Keys.O))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Delete Layer", AddressOf mnuDeleteLayer_Click, Keys.None))
        mnuLayer.DropDownItems.Add(New ToolStripSeparator())
        mnuLayer.DropDownItems.Add(CreateMenuItem("Lock / Unlock Layer", AddressOf mnuToggleLayerLock_Click, Keys.Control Or Keys.Shift Or Keys.L))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Smart Layer Transform...", AddressOf mnuSmartTransform_Click, Keys.None))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Adaptive Layer Arrange Studio...", AddressOf mnuLayerArrangeStudio_Click, Keys.Control Or Keys.Alt Or Keys.Y))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Center Layer on Canvas", AddressOf mnuCenterLayer_Click, Keys.None))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Trim Transparent Bounds", AddressOf mnuTrimLayer_Click, Keys.None))
        Dim mnuLayerBlend = New ToolStripMenuItem("Blend Mode")

        ' Builds one item per name of the LayerBlendMode enum. Enum.GetNames returns the names
        ' ordered by their underlying values, so that order sets the menu order. A new enum member
        ' appears here automatically the next time the menu is built.
        For Each blendModeName In System.Enum.GetNames(GetType(LayerBlendMode))
            ' The Tag holds the member's name as a String, and the label is that raw name. These
            ' items bypass CreateMenuItem, so none of them has a shortcut.
            Dim item = New ToolStripMenuItem(blendModeName) With {.Tag = blendModeName}
            ' All blend items share one handler. That handler can tell the items apart only
            ' through the sender, for example by reading this Tag.
            AddHandler item.Click, AddressOf mnuLayerBlendMode_Click
            mnuLayerBlend.DropDownItems.Add(item)
        Next
        ' The blend submenu is attached only after the loop has filled it. It sits between Trim
        ' Transparent Bounds and the separator before Layer Effects.
        mnuLayer.DropDownItems.Add(mnuLayerBlend)
        mnuLayer.DropDownItems.Add(New ToolStripSeparator())
        mnuLayer.DropDownItems.Add(CreateMenuItem("Layer Effects...", AddressOf mnuLayerEffects_Click, Keys.None))
        ' Layer Comps carries Ctrl+Alt+L here. Its copies under Automation and Studio's Layers
        ' group pass Keys.None.
        mnuLayer.DropDownItems.Add(CreateMenuItem("Layer Comps...", AddressOf mnuLayerComps_Click, Keys.Control Or Keys.Alt Or Keys.L))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Duplicate Merged Composite", AddressOf mnuDuplicateMerged_Click, Keys.None))
        ' Ctrl+E merges down, Ctrl+Shift+E flattens, and Ctrl+Alt+E belongs to the Flagship Export
        ' Center in File.
        mnuLayer.DropDownItems.Add(CreateMenuItem("Merge Down", AddressOf mnuMergeDown_Click, Keys.Control Or Keys.E))
        mnuLayer.DropDownItems.Add(CreateMenuItem("Flatten Image", AddressOf mnuFlatten_Click, Keys.Control Or Keys.Shift Or Keys.E))

        Dim mnuSelect = New ToolStripMenuItem("&Select")
        ' Ctrl+A selects all. Ctrl+Shift+A (Smart Auto Tone) and Ctrl+Alt+A (Asset Library) are
        ' separate values.
        mnuSelect.DropDownItems.Add(CreateMenuItem("Select All", AddressOf mnuSelectAll_Click, Keys.Control Or Keys.A))
        ' Ctrl+D deselects. The unmodified D under Tools and Ctrl+Shift+Alt+D under Studio are
        ' different Keys values.
        mnuSelect.DropDownItems.Add(CreateMenuItem("Deselect", AddressOf mnuDeselect_Click, Keys.Control Or Keys.D))
        mnuSelect.DropDownItems.Add(CreateMenuItem("Select Active Layer Opaque Bounds", AddressOf mnuSelectOpaque_Click, Keys.None))
        mnuSelect.DropDownItems.Add(CreateMenuItem("Refine Selection...", AddressOf mnuRefineSelection_Click, Keys.None))
        mnuSelect.DropDownItems.Add(CreateMenuItem("Named Selection Presets...", AddressOf mnuNamedSelections_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.S))
        mnuSelect.DropDownItems.Add(New ToolStripSeparator())
        mnuSelect.DropDownItems.Add(CreateMenuItem("Fill Selection with Primary Color", AddressOf mnuFillSelection_Click, Keys.None))
        ' The Delete key is bound with no modifier, so pressing it alone is routed to this item's
        ' handler.
        mnuSelect.DropDownItems.Add(CreateMenuItem("Clear Selection Pixels", AddressOf mnuClearSelectionPixels_Click, Keys.Delete))
        mnuSelect.DropDownItems.Add(CreateMenuItem("Selection Information...", AddressOf mnuSelectionInfo_Click, Keys.None))

        Dim mnuFilter = New ToolStripMenuItem("&Filter")
        ' The Enhance group repeats four Adjustments commands through the same handlers with
        ' Keys.None. It adds four filters found nowhere else in this menu bar.
        Dim mnuEnhance = New ToolStripMenuItem("Enhance")
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Smart Auto Tone", AddressOf mnuSmartAutoTone_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Clarity...", AddressOf mnuClarity_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Dehaze...", AddressOf mnuDehaze_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Auto Enhance", AddressOf mnuAutoEnhance_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Noise Reduction", AddressOf mnuNoiseReduction_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Unsharp Mask...", AddressOf mnuUnsharpMask_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Sharpen", AddressOf mnuSharpen_Click, Keys.None))
        mnuEnhance.DropDownItems.Add(CreateMenuItem("Soft Blur", AddressOf mnuBlur_Click, Keys.None))
        ' Enhance and Stylize are built as submenus and then attached to Filter in that order,
        ' followed by a separator and the inspector entry.
        mnuFilter.DropDownItems.Add(mnuEnhance)
        Dim mnuStylize = New ToolStripMenuItem("Stylize")
        mnuStylize.DropDownItems.Add(CreateMenuItem("Edge Detect", AddressOf mnuEdgeDetect_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Emboss", AddressOf mnuEmboss_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Pixelate...", AddressOf mnuPixelate_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Posterize...", AddressOf mnuPosterize_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Threshold...", AddressOf mnuThreshold_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Vignette...", AddressOf mnuVignette_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Chromatic Aberration...", AddressOf mnuChromaticAberration_Click, Keys.None))
        mnuStylize.DropDownItems.Add(CreateMenuItem("Film Grain...", AddressOf mnuFilmGrain_Click, Keys.None))
        mnuFilter.DropDownItems.Add(mnuStylize)
        mnuFilter.DropDownItems.Add(New ToolStripSeparator())
        ' This entry opens the effects inspector through its own handler, separate from the Window
        ' menu's tab items.
        mnuFilter.DropDownItems.Add(CreateMenuItem("Open Effects Inspector", AddressOf mnuShowEffectsTab_Click, Keys.None))

        Dim mnuCreative = New ToolStripMenuItem("&Creative")
        ' Ctrl+Shift+Alt+R differs from Crop Preset Studio's Ctrl+Alt+R by the Shift bit.
        mnuCreative.DropDownItems.Add(CreateMenuItem("Creative Generator Studio...", AddressOf mnuCreativeGenerator_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.R))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Create Palette Swatch Layer", AddressOf mnuPaletteLayer_Click, Keys.None))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Quantum Color Harmony...", AddressOf mnuColorHarmony_Click, Keys.Control Or Keys.Alt Or Keys.H))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Gradient Map Studio...", AddressOf mnuGradientMap_Click, Keys.Control Or Keys.Alt Or Keys.M))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Frame & Border Studio...", AddressOf mnuFrameStudio_Click, Keys.Control Or Keys.Alt Or Keys.F))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Symmetry & Kaleidoscope Studio...", AddressOf mnuSymmetryStudio_Click, Keys.Control Or Keys.Alt Or Keys.K))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Texture Overlay Studio...", AddressOf mnuTextureStudio_Click, Keys.Control Or Keys.Alt Or Keys.X))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Futuristic Light Studio...", AddressOf mnuLightStudio_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.L))
        mnuCreative.DropDownItems.Add(New ToolStripSeparator())
        mnuCreative.DropDownItems.Add(CreateMenuItem("Solarize...", AddressOf mnuSolarize_Click, Keys.None))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Halftone...", AddressOf mnuHalftone_Click, Keys.None))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Bloom...", AddressOf mnuBloom_Click, Keys.None))
        mnuCreative.DropDownItems.Add(CreateMenuItem("Mirror Quadrants", AddressOf mnuMirrorQuadrants_Click, Keys.None))
        mnuCreative.DropDownItems.Add(New ToolStripSeparator())
        ' This handler is also reached from Window > Creative Filters. That Window entry uses this
        ' handler, not mnuShowTab_Click with a "Creative" tag.
        mnuCreative.DropDownItems.Add(CreateMenuItem("Open Creative Filters Inspector", AddressOf mnuShowCreativeEffects_Click, Keys.None))

        ' The Universe FX menu is declared with As New. The result matches the = New form used for
        ' the other menus.
        Dim mnuUniverse As New ToolStripMenuItem("&Universe FX")
        ' The effect list is read from UniverseEffectService.EffectNames once, when the menu is
        ' built. The menu shows only the names present at that moment.
        For Each effectName In UniverseEffectService.EffectNames
            ' Each item's label and String Tag are both the effect name. The shared click handler
            ' can match the Tag against the service's names.
            Dim item = New ToolStripMenuItem(effectName) With {.Tag = effectName}
            AddHandler item.Click, AddressOf mnuUniverseEffect_Click
            mnuUniverse.DropDownItems.Add(item)
        Next
        mnuUniverse.DropDownItems.Add(New ToolStripSeparator())
        ' The inspector entry comes after the separator, so it always sits below however many
        ' effect items the loop added.
        mnuUniverse.DropDownItems.Add(CreateMenuItem("Open Universe FX Inspector", AddressOf mnuShowUniverseEffects_Click, Keys.None))

        Dim mnuLegendary As New ToolStripMenuItem("&Legendary FX")
        ' Same pattern as Universe FX, but the names come from LegendaryEffectService and the
        ' items share mnuLegendaryEffect_Click.
        For Each effectName In LegendaryEffectService.EffectNames
            Dim item = New ToolStripMenuItem(effectName) With {.Tag = effectName}
            AddHandler item.Click, AddressOf mnuLegendaryEffect_Click
            mnuLegendary.DropDownItems.Add(item)
        Next
        mnuLegendary.DropDownItems.Add(New ToolStripSeparator())
        mnuLegendary.DropDownItems.Add(CreateMenuItem("Open Legendary FX Inspector", AddressOf mnuShowLegendaryEffects_Click, Keys.None))

        Dim mnuTools = New ToolStripMenuItem("&Tools")

        ' Enum.GetValues returns the EditorTool values ordered by value, and the typed loop
        ' variable casts each one. Each value yields one item.
        For Each t As EditorTool In [System].Enum.GetValues(GetType(EditorTool))
            ' Unlike the blend and effect items, the Tag here is the EditorTool value itself, not
            ' a string. The label comes from ToString, which gives the member name.
            Dim item = New ToolStripMenuItem(t.ToString()) With {.Tag = t}
            AddHandler item.Click, AddressOf mnuToolSelect_Click
            mnuTools.DropDownItems.Add(item)
        Next

        mnuTools.DropDownItems.Add(New ToolStripSeparator())
        ' Only these Tools entries carry Ctrl+Alt+B and Ctrl+Alt+A. Their repeats in Studio and
        ' Apex pass Keys.None.
        mnuTools.DropDownItems.Add(CreateMenuItem("Apex Brush Engine...", AddressOf mnuBrushEngine_Click, Keys.Control Or Keys.Alt Or Keys.B))
        mnuTools.DropDownItems.Add(CreateMenuItem("Apex Asset Library...", AddressOf mnuAssetLibrary_Click, Keys.Control Or Keys.Alt Or Keys.A))
        mnuTools.DropDownItems.Add(New ToolStripSeparator())
        ' X is bound with no modifier, as is D on the next item. Pressing either key alone is
        ' routed to these menu items.
        mnuTools.DropDownItems.Add(CreateMenuItem("Swap Foreground / Background Colors", AddressOf mnuSwapColors_Click, Keys.X))
        mnuTools.DropDownItems.Add(CreateMenuItem("Reset Colors to Black / White", AddressOf mnuResetColors_Click, Keys.D))

        Dim mnuView = New ToolStripMenuItem("&View")
        ' Keys.D0 and Keys.D1 are the top-row digit keys, not the numeric keypad keys.
        mnuView.DropDownItems.Add(CreateMenuItem("Fit to Window", AddressOf mnuFit_Click, Keys.Control Or Keys.D0))
        mnuView.DropDownItems.Add(CreateMenuItem("Actual Pixels", AddressOf mnuActual_Click, Keys.Control Or Keys.D1))
        ' Keys.Oemplus is the =/+ key on the main keyboard and Keys.OemMinus its neighbouring
        ' minus key, each combined with Control.
        mnuView.DropDownItems.Add(CreateMenuItem("Zoom In", AddressOf mnuZoomIn_Click, Keys.Control Or Keys.Oemplus))
        mnuView.DropDownItems.Add(CreateMenuItem("Zoom Out", AddressOf mnuZoomOut_Click, Keys.Control Or Keys.OemMinus))
        mnuView.DropDownItems.Add(CreateMenuItem("Center Canvas", AddressOf mnuCenterView_Click, Keys.None))
        mnuView.DropDownItems.Add(New ToolStripSeparator())
        ' The toggles are built with the (text, image, onClick) constructor instead of
        ' CreateMenuItem, so they get CheckOnClick and a Name. CheckOnClick flips Checked before
        ' Click is raised, so the handler sees the new state. The Name lets other code find the
        ' item to read or set its check mark.
        Dim mnuGrid As New ToolStripMenuItem("Show Grid", Nothing, AddressOf mnuGrid_Click) With {.Name = "mnuGrid", .CheckOnClick = True}
        Dim mnuSnapGrid As New ToolStripMenuItem("Snap to Grid", Nothing, AddressOf mnuSnapGrid_Click) With {.Name = "mnuSnapGrid", .CheckOnClick = True}
        Dim mnuCenterGuides As New ToolStripMenuItem("Show Center Guides", Nothing, AddressOf mnuCenterGuides_Click) With {.Name = "mnuCenterGuides", .CheckOnClick = True}
        ' The Apex menu reuses this handler and the Golden Ratio handler for plain items.
        ' CheckOnClick flips only the item that was clicked, so clicking the Apex copies leaves
        ' this View item's Checked value unchanged.
        Dim mnuRuleOfThirds As New ToolStripMenuItem("Rule of Thirds Guides", Nothing, AddressOf mnuRuleOfThirds_Click) With {.Name = "mnuRuleOfThirds", .CheckOnClick = True}
        Dim mnuGoldenRatio As New ToolStripMenuItem("Golden Ratio Guides", Nothing, AddressOf mnuGoldenRatio_Click) With {.Name = "mnuGoldenRatio", .CheckOnClick = True}
        ' This is the only toggle that starts Checked = True, and the only one given an icon, made
        ' by VectorIconFactory.CreateIcon.
        Dim mnuFuturisticFrame As New ToolStripMenuItem("Futuristic Canvas Frame", VectorIconFactory.CreateIcon("FX", 16), AddressOf mnuFuturisticFrame_Click) With {.Name = "mnuFuturisticFrame", .CheckOnClick = True, .Checked = True}
        mnuView.DropDownItems.Add(mnuGrid)
        mnuView.DropDownItems.Add(mnuSnapGrid)
        mnuView.DropDownItems.Add(mnuCenterGuides)
        mnuView.DropDownItems.Add(mnuRuleOfThirds)
        mnuView.DropDownItems.Add(mnuGoldenRatio)
        ' The guide manager and safe-area studio are placed between the guide toggles and the
        ' frame toggle in the View menu's order.
        mnuView.DropDownItems.Add(CreateMenuItem("Omniframe Guide Manager...", AddressOf mnuGuideManager_Click, Keys.Control Or Keys.Alt Or Keys.G))
        mnuView.DropDownItems.Add(CreateMenuItem("Safe Area Guides Studio...", AddressOf mnuSafeAreaGuides_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.G))
        ' The frame toggle is declared with the others but added after the two guide-studio items,
        ' so declaration order does not set its position.
        mnuView.DropDownItems.Add(mnuFuturisticFrame)
        mnuView.DropDownItems.Add(New ToolStripSeparator())
        ' F11 is bound alone as the shortcut for the distraction-free view.
        mnuView.DropDownItems.Add(CreateMenuItem("Distraction-Free Canvas", AddressOf mnuDistractionFree_Click, Keys.F11))

        Dim mnuWindowMenu = New ToolStripMenuItem("&Window")
        ' Tagged items send one of the strings TOOLS, INSPECTOR, TOOLBAR or STATUS to a single
        ' shared handler. Renaming a tag here means the handler must recognise the new string.
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Tools Panel", "TOOLS", AddressOf mnuToggleWorkspacePanel_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Inspector Panel", "INSPECTOR", AddressOf mnuToggleWorkspacePanel_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Toolbar", "TOOLBAR", AddressOf mnuToggleWorkspacePanel_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Status Bar", "STATUS", AddressOf mnuToggleWorkspacePanel_Click))
        mnuWindowMenu.DropDownItems.Add(New ToolStripSeparator())
        ' The presets submenu lists six items, each with its own handler and no shortcut.
        Dim workspacePresetMenu As New ToolStripMenuItem("Workspace Preset")
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Balanced", AddressOf mnuWorkspaceBalanced_Click, Keys.None))
        ' The label "Compact Studio" runs mnuWorkspaceDockSafe_Click, so the visible text and the
        ' handler name differ.
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Compact Studio", AddressOf mnuWorkspaceDockSafe_Click, Keys.None))
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Canvas Focus", AddressOf mnuWorkspaceCanvas_Click, Keys.None))
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Inspector Focus", AddressOf mnuWorkspaceInspector_Click, Keys.None))
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Studio Wide Panels", AddressOf mnuWorkspaceWidePanels_Click, Keys.None))
        ' This handler is also reached from Apex > Apex Wide Workspace, so one preset appears
        ' under two different labels.
        workspacePresetMenu.DropDownItems.Add(CreateMenuItem("Studio Production", AddressOf mnuWorkspaceApex_Click, Keys.None))
        mnuWindowMenu.DropDownItems.Add(workspacePresetMenu)
        mnuWindowMenu.DropDownItems.Add(CreateMenuItem("Flagship Mastered Technology Workspace Center...", AddressOf mnuDesignerWorkspace_Click, Keys.None))
        ' Ctrl+Alt+D0 fits the workspace to the monitor, and differs from View's Fit to Window
        ' (Ctrl+D0) by the Alt bit.
        mnuWindowMenu.DropDownItems.Add(CreateMenuItem("Fit Workspace to Current Monitor", AddressOf mnuFitWorkspaceToMonitor_Click, Keys.Control Or Keys.Alt Or Keys.D0))
        mnuWindowMenu.DropDownItems.Add(CreateMenuItem("Reset Workspace Layout", AddressOf mnuResetWorkspace_Click, Keys.None))
        mnuWindowMenu.DropDownItems.Add(New ToolStripSeparator())
        ' For these tab items the tag equals the label, in mixed case, and all of them share
        ' mnuShowTab_Click.
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Layers", "Layers", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Navigator", "Navigator", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("History", "History", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Effects", "Effects", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Properties", "Properties", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Studio", "Studio", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Creative", "Creative", AddressOf mnuShowTab_Click))
        mnuWindowMenu.DropDownItems.Add(CreateTaggedMenuItem("Apex", "Apex", AddressOf mnuShowTab_Click))
        ' This Creative Filters entry is not a tagged tab item. It calls the creative-effects
        ' handler directly, next to the "Creative" tab item above it.
        mnuWindowMenu.DropDownItems.Add(CreateMenuItem("Creative Filters", AddressOf mnuShowCreativeEffects_Click, Keys.None))
        mnuWindowMenu.DropDownItems.Add(New ToolStripSeparator())
        mnuWindowMenu.DropDownItems.Add(CreateMenuItem("Flagship Reference Board...", AddressOf mnuReferenceBoard_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.V))

        Dim mnuAutomation = New ToolStripMenuItem("&Automation")
        ' The two snapshot handlers are named without the mnu prefix, but they are wired exactly
        ' like every other item through CreateMenuItem.
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Create Named Snapshot...", AddressOf CreateSnapshot_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Layer Comps...", AddressOf mnuLayerComps_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Restore Selected Snapshot", AddressOf RestoreSnapshot_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Save Recovery Copy Now", AddressOf mnuSaveRecovery_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Recovery Center...", AddressOf mnuRecoveryCenter_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(New ToolStripSeparator())
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Duplicate Merged + Open Effects", AddressOf mnuCreativeSafetyCopy_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Export Web Pack...", AddressOf mnuExportWebPack_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Batch Processor...", AddressOf mnuBatchProcessor_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(New ToolStripSeparator())
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Commercial Release Self-Test...", AddressOf mnuReleaseSelfTest_Click, Keys.None))
        mnuAutomation.DropDownItems.Add(CreateMenuItem("Commercial Release Center...", AddressOf mnuCommercialReleaseCenter_Click, Keys.None))

        Dim mnuStudio = New ToolStripMenuItem("&Studio")
        mnuStudio.DropDownItems.Add(CreateMenuItem("Flagship Studio Hub...", AddressOf mnuStudioHub_Click, Keys.None))
        mnuStudio.DropDownItems.Add(CreateMenuItem("Flagship Mastered Technology Workspace Center...", AddressOf mnuDesignerWorkspace_Click, Keys.None))
        mnuStudio.DropDownItems.Add(CreateMenuItem("Studio Launchpad / Command Palette...", AddressOf mnuCommandPalette_Click, Keys.None))
        mnuStudio.DropDownItems.Add(CreateMenuItem("New Document Template Center...", AddressOf mnuTemplateCenter_Click, Keys.None))
        mnuStudio.DropDownItems.Add(New ToolStripSeparator())
        ' In menu text, && shows one literal ampersand, while a single & marks the mnemonic
        ' letter. The Studio group labels therefore double it.
        Dim studioColorTone = New ToolStripMenuItem("Color && Tone")
        studioColorTone.DropDownItems.Add(CreateMenuItem("Smart Auto Tone", AddressOf mnuSmartAutoTone_Click, Keys.None))
        studioColorTone.DropDownItems.Add(CreateMenuItem("Advanced Color Lab...", AddressOf mnuAdvancedColor_Click, Keys.None))
        studioColorTone.DropDownItems.Add(CreateMenuItem("Tone Curves Studio...", AddressOf mnuToneCurves_Click, Keys.None))
        studioColorTone.DropDownItems.Add(CreateMenuItem("Quantum Color Harmony...", AddressOf mnuColorHarmony_Click, Keys.None))
        studioColorTone.DropDownItems.Add(CreateMenuItem("Replace Color Studio...", AddressOf mnuReplaceColor_Click, Keys.None))
        studioColorTone.DropDownItems.Add(CreateMenuItem("Histogram & Color Intelligence...", AddressOf mnuHistogram_Click, Keys.None))
        mnuStudio.DropDownItems.Add(studioColorTone)

        ' The Layers & Document group gathers commands listed elsewhere; every item in it passes
        ' Keys.None.
        Dim studioLayers = New ToolStripMenuItem("Layers && Document")
        studioLayers.DropDownItems.Add(CreateMenuItem("Adaptive Layer Arrange Studio...", AddressOf mnuLayerArrangeStudio_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Crop Preset Studio...", AddressOf mnuCropPresets_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Layer Details, Tags & Notes...", AddressOf mnuLayerDetails_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Layer Batch Rename Studio...", AddressOf mnuLayerBatchRename_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Layer Organizer Studio...", AddressOf mnuLayerOrganizer_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Layer Comps...", AddressOf mnuLayerComps_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Document Metadata...", AddressOf mnuMetadata_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Watermark & Branding...", AddressOf mnuWatermark_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Smart Layer Transform...", AddressOf mnuSmartTransform_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Guide Manager...", AddressOf mnuGuideManager_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Safe Area Guides Studio...", AddressOf mnuSafeAreaGuides_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Selection Refinement Studio...", AddressOf mnuRefineSelection_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Named Selection Presets...", AddressOf mnuNamedSelections_Click, Keys.None))
        studioLayers.DropDownItems.Add(CreateMenuItem("Compare with Saved Version...", AddressOf mnuCompareSaved_Click, Keys.None))
        mnuStudio.DropDownItems.Add(studioLayers)

        Dim studioCreative = New ToolStripMenuItem("Creative Studios")
        studioCreative.DropDownItems.Add(CreateMenuItem("Creative Generator Studio...", AddressOf mnuCreativeGenerator_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Create Palette Swatch Layer", AddressOf mnuPaletteLayer_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Gradient Map Studio...", AddressOf mnuGradientMap_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Frame & Border Studio...", AddressOf mnuFrameStudio_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Symmetry & Kaleidoscope Studio...", AddressOf mnuSymmetryStudio_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Texture Overlay Studio...", AddressOf mnuTextureStudio_Click, Keys.None))
        studioCreative.DropDownItems.Add(CreateMenuItem("Futuristic Light Studio...", AddressOf mnuLightStudio_Click, Keys.None))
        mnuStudio.DropDownItems.Add(studioCreative)

        ' The production group reuses handlers from File, Tools, Window, Apex and Help.
        Dim studioProduction = New ToolStripMenuItem("Production && Reliability")
        studioProduction.DropDownItems.Add(CreateMenuItem("Batch Processor...", AddressOf mnuBatchProcessor_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Flagship Export Center...", AddressOf mnuFlagshipExport_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Flagship Reference Board...", AddressOf mnuReferenceBoard_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Apex Brush Engine...", AddressOf mnuBrushEngine_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Apex Asset Library...", AddressOf mnuAssetLibrary_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Apex Project Health...", AddressOf mnuProjectHealth_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Recovery Center...", AddressOf mnuRecoveryCenter_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Diagnostics Center...", AddressOf mnuDiagnosticsCenter_Click, Keys.None))
        ' Designer Master Center's Ctrl+Shift+Alt+D is attached only here. The Help copy passes
        ' Keys.None.
        studioProduction.DropDownItems.Add(CreateMenuItem("Flagship Designer Master Center...", AddressOf mnuDesignerMasterCenter_Click, Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.D))
        studioProduction.DropDownItems.Add(CreateMenuItem("Commercial Release Center...", AddressOf mnuCommercialReleaseCenter_Click, Keys.None))
        studioProduction.DropDownItems.Add(CreateMenuItem("Create Creative Safety Copy", AddressOf mnuCreativeSafetyCopy_Click, Keys.None))
        mnuStudio.DropDownItems.Add(studioProduction)

        mnuStudio.DropDownItems.Add(New ToolStripSeparator())
        mnuStudio.DropDownItems.Add(CreateMenuItem("Command Palette...", AddressOf mnuCommandPalette_Click, Keys.None))

        ' The Apex menu carries one shortcut of its own, Ctrl+Alt+Q for Project Health. Its other
        ' entries repeat commands without shortcuts.
        Dim mnuApex = New ToolStripMenuItem("&Apex")
        mnuApex.DropDownItems.Add(CreateMenuItem("Brush Engine...", AddressOf mnuBrushEngine_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Asset Library...", AddressOf mnuAssetLibrary_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Project Health...", AddressOf mnuProjectHealth_Click, Keys.Control Or Keys.Alt Or Keys.Q))
        mnuApex.DropDownItems.Add(New ToolStripSeparator())
        ' These guide entries are plain items wired to the same handlers as View's checkable
        ' toggles. They show no check mark of their own.
        mnuApex.DropDownItems.Add(CreateMenuItem("Rule of Thirds Guides", AddressOf mnuRuleOfThirds_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Golden Ratio Guides", AddressOf mnuGoldenRatio_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Omniframe Guide Manager...", AddressOf mnuGuideManager_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Safe Area Guides Studio...", AddressOf mnuSafeAreaGuides_Click, Keys.None))
        ' "Apex Wide Workspace" runs the same handler as the Window preset labelled "Studio
        ' Production".
        mnuApex.DropDownItems.Add(CreateMenuItem("Apex Wide Workspace", AddressOf mnuWorkspaceApex_Click, Keys.None))
        mnuApex.DropDownItems.Add(New ToolStripSeparator())
        mnuApex.DropDownItems.Add(CreateMenuItem("Flagship Export Center...", AddressOf mnuFlagshipExport_Click, Keys.None))
        mnuApex.DropDownItems.Add(CreateMenuItem("Quantum Color Harmony...", AddressOf mnuColorHarmony_Click, Keys.None))

        ' The Help menu repeats several centre and document commands, each with Keys.None.
        Dim mnuHelp = New ToolStripMenuItem("&Help")
        ' F1 is bound alone to open the user manual.
        mnuHelp.DropDownItems.Add(CreateMenuItem("User Manual", AddressOf mnuManual_Click, Keys.F1))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Keyboard Shortcuts", AddressOf mnuShortcuts_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Diagnostics Center...", AddressOf mnuDiagnosticsCenter_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Designer Master Center...", AddressOf mnuDesignerMasterCenter_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Open Diagnostics Folder", AddressOf mnuDiagnostics_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Document Information", AddressOf mnuDocumentInfo_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Commercial Release Center...", AddressOf mnuCommercialReleaseCenter_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Flagship Studio Hub...", AddressOf mnuStudioHub_Click, Keys.None))
        mnuHelp.DropDownItems.Add(CreateMenuItem("Flagship Mastered Technology Workspace Center...", AddressOf mnuDesignerWorkspace_Click, Keys.None))
        mnuHelp.DropDownItems.Add(New ToolStripSeparator())
        mnuHelp.DropDownItems.Add(CreateMenuItem("License & Demo Status...", AddressOf mnuLicense_Click, Keys.None))
        ' The About entry has its own handler and no shortcut, and it closes the Help menu after
        ' the licence entry.
        mnuHelp.DropDownItems.Add(CreateMenuItem("About Dravoto Designer", AddressOf mnuAbout_Click, Keys.None))

        ' The array order sets the left-to-right order of the menu bar. A top-level menu built
        ' above but left out of this array would never be shown. The ToolStripMenuItem array is
        ' passed where ToolStripItem items are expected.
        menuMain.Items.AddRange({mnuFile, mnuEdit, mnuImage, mnuLayer, mnuSelect, mnuFilter, mnuCreative, mnuUniverse, mnuLegendary, mnuTools, mnuView, mnuWindowMenu, mnuAutomation, mnuStudio, mnuApex, mnuHelp})
    End Sub

End Class

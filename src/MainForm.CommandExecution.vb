' Turns string command keys into actions on the main form and keeps the brush controls, canvas and
' saved settings in step. ExecuteCommand first checks three prefixes: the text after "UNIVERSE:"
' or "LEGENDARY:" goes to an effect method, and the text after "TOOL:" is parsed into an
' EditorTool for the canvas. Any other key is matched exactly against a fixed list and runs the
' same handler a menu click would, so a command and its menu item behave alike.
' BrushParameterChanged copies three numeric up-down values onto the canvas, stores the canvas
' values in _settings and shows them in the status label. The canvas is shared by both methods,
' and _settings holds the brush values the canvas reports.
Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Prefixed keys are handled and returned from before the Select Case, so a prefixed key never
    ''' reaches the fixed list. A key that matches no prefix and no Case does nothing, because there
    ''' is no Case Else.
    ''' </summary>
    Private Sub ExecuteCommand(commandKey As String)

        ' Nothing, empty and all-whitespace keys are ignored without any feedback.
        If String.IsNullOrWhiteSpace(commandKey) Then Return

        ' The prefix test is ordinal, so it is case-sensitive: "universe:X" fails here and drops
        ' into the Select Case. "UNIVERSE:X" passes "X" on, and a bare "UNIVERSE:" passes an empty
        ' string.
        If commandKey.StartsWith("UNIVERSE:", StringComparison.Ordinal) Then
            ApplyUniverseEffect(commandKey.Substring("UNIVERSE:".Length))
            Return
        End If

        ' Same pattern as the universe prefix, for example "LEGENDARY:X" calls
        ' ApplyLegendaryEffect("X").
        If commandKey.StartsWith("LEGENDARY:", StringComparison.Ordinal) Then
            ApplyLegendaryEffect(commandKey.Substring("LEGENDARY:".Length))
            Return
        End If

        If commandKey.StartsWith("TOOL:", StringComparison.Ordinal) Then

            Dim tool As EditorTool

            ' The True argument ignores case for the name after the prefix, although the prefix
            ' itself must match exactly. If parsing fails, the canvas tool and the highlights stay
            ' as they were.
            If [Enum].TryParse(commandKey.Substring("TOOL:".Length), True, tool) Then
                canvas.Tool = tool
                ' This runs after the tool is assigned, so the button highlight reflects the tool
                ' just set.
                RefreshToolButtonHighlight()
            End If

            ' This returns whether or not parsing succeeded, so a bad tool name never falls
            ' through to the fixed command list.
            Return

        End If

        Select Case commandKey

            Case "STUDIO_HUB"
                ' Each menu handler is invoked directly with the form as sender and
                ' EventArgs.Empty. Any handler that inspects its sender sees the form here, not
                ' the menu item.
                mnuStudioHub_Click(Me, EventArgs.Empty)

            Case "DESIGNER_CENTER"
                mnuDesignerWorkspace_Click(Me, EventArgs.Empty)

            Case "DESIGNER_MASTER"
                mnuDesignerMasterCenter_Click(Me, EventArgs.Empty)

            Case "FILE_NEW"
                mnuNew_Click(Me, EventArgs.Empty)

            Case "FILE_TEMPLATE"
                mnuTemplateCenter_Click(Me, EventArgs.Empty)

            Case "FILE_OPEN"
                mnuOpenProject_Click(Me, EventArgs.Empty)

            Case "FILE_SAVE"
                mnuSave_Click(Me, EventArgs.Empty)

            Case "FILE_EXPORT"
                mnuExport_Click(Me, EventArgs.Empty)

            Case "EDIT_UNDO"
                mnuUndo_Click(Me, EventArgs.Empty)

            Case "EDIT_REDO"
                mnuRedo_Click(Me, EventArgs.Empty)

            Case "COPY_MERGED"
                mnuCopyMerged_Click(Me, EventArgs.Empty)

            Case "PASTE_LAYER"
                mnuPasteLayer_Click(Me, EventArgs.Empty)

            Case "SELECT_ALL"
                mnuSelectAll_Click(Me, EventArgs.Empty)

            Case "DESELECT"
                mnuDeselect_Click(Me, EventArgs.Empty)

            Case "SELECT_OPAQUE"
                mnuSelectOpaque_Click(Me, EventArgs.Empty)

            Case "SELECT_REFINE"
                mnuRefineSelection_Click(Me, EventArgs.Empty)

            Case "NAMED_SELECTIONS"
                mnuNamedSelections_Click(Me, EventArgs.Empty)

            Case "LAYER_DUPLICATE"
                mnuDuplicateLayer_Click(Me, EventArgs.Empty)

            Case "LAYER_DETAILS"
                mnuLayerDetails_Click(Me, EventArgs.Empty)

            Case "LAYER_BATCH_RENAME"
                mnuLayerBatchRename_Click(Me, EventArgs.Empty)

            Case "LAYER_ORGANIZER"
                mnuLayerOrganizer_Click(Me, EventArgs.Empty)

            Case "LAYER_ARRANGE"
                mnuLayerArrangeStudio_Click(Me, EventArgs.Empty)

            Case "CROP_PRESETS"
                mnuCropPresets_Click(Me, EventArgs.Empty)

            Case "LAYER_MERGED"
                mnuDuplicateMerged_Click(Me, EventArgs.Empty)

            Case "SNAPSHOT"
                CreateSnapshot_Click(Me, EventArgs.Empty)

            Case "RECOVERY"
                mnuSaveRecovery_Click(Me, EventArgs.Empty)

            Case "RECOVERY_CENTER"
                mnuRecoveryCenter_Click(Me, EventArgs.Empty)

            Case "SMART_TONE"
                mnuSmartAutoTone_Click(Me, EventArgs.Empty)

            Case "ADVANCED_COLOR"
                mnuAdvancedColor_Click(Me, EventArgs.Empty)

            Case "TONE_CURVES"
                mnuToneCurves_Click(Me, EventArgs.Empty)

            Case "COLOR_BALANCE"
                mnuColorBalance_Click(Me, EventArgs.Empty)

            Case "REPLACE_COLOR"
                mnuReplaceColor_Click(Me, EventArgs.Empty)

            Case "CLARITY"
                mnuClarity_Click(Me, EventArgs.Empty)

            Case "DEHAZE"
                mnuDehaze_Click(Me, EventArgs.Empty)

            Case "LAYER_COMPS"
                mnuLayerComps_Click(Me, EventArgs.Empty)

            Case "METADATA"
                mnuMetadata_Click(Me, EventArgs.Empty)

            Case "WATERMARK"
                mnuWatermark_Click(Me, EventArgs.Empty)

            Case "SMART_TRANSFORM"
                mnuSmartTransform_Click(Me, EventArgs.Empty)

            Case "NOISE_REDUCTION"
                mnuNoiseReduction_Click(Me, EventArgs.Empty)

            Case "UNSHARP_MASK"
                mnuUnsharpMask_Click(Me, EventArgs.Empty)

            Case "CHROMATIC"
                mnuChromaticAberration_Click(Me, EventArgs.Empty)

            Case "FILM_GRAIN"
                mnuFilmGrain_Click(Me, EventArgs.Empty)

            Case "CREATIVE_GENERATOR"
                mnuCreativeGenerator_Click(Me, EventArgs.Empty)

            Case "PALETTE_LAYER"
                mnuPaletteLayer_Click(Me, EventArgs.Empty)

            Case "COLOR_HARMONY"
                mnuColorHarmony_Click(Me, EventArgs.Empty)

            Case "REFERENCE_BOARD"
                mnuReferenceBoard_Click(Me, EventArgs.Empty)

            Case "BRUSH_ENGINE"
                mnuBrushEngine_Click(Me, EventArgs.Empty)

            Case "ASSET_LIBRARY"
                mnuAssetLibrary_Click(Me, EventArgs.Empty)

            Case "PROJECT_HEALTH"
                mnuProjectHealth_Click(Me, EventArgs.Empty)

            Case "RULE_THIRDS"
                mnuRuleOfThirds_Click(Me, EventArgs.Empty)

            Case "GOLDEN_GUIDES"
                mnuGoldenRatio_Click(Me, EventArgs.Empty)

            Case "GUIDE_MANAGER"
                mnuGuideManager_Click(Me, EventArgs.Empty)

            Case "SAFE_AREA_GUIDES"
                mnuSafeAreaGuides_Click(Me, EventArgs.Empty)

            Case "APEX_WORKSPACE"
                mnuWorkspaceApex_Click(Me, EventArgs.Empty)

            Case "SAFE_WORKSPACE"
                mnuWorkspaceDockSafe_Click(Me, EventArgs.Empty)

            Case "FIT_WORKSPACE_MONITOR"
                mnuFitWorkspaceToMonitor_Click(Me, EventArgs.Empty)

            Case "APEX_TAB"
                ' The three inspector-tab keys skip the menu handlers and select the tab by its
                ' name string. That string has to match the name ShowInspectorTab looks up.
                ShowInspectorTab("Apex")

            Case "WIDE_PANELS"
                mnuWorkspaceWidePanels_Click(Me, EventArgs.Empty)

            Case "FLAGSHIP_EXPORT"
                mnuFlagshipExport_Click(Me, EventArgs.Empty)

            Case "GRADIENT_MAP"
                mnuGradientMap_Click(Me, EventArgs.Empty)

            Case "FRAME_STUDIO"
                mnuFrameStudio_Click(Me, EventArgs.Empty)

            Case "SYMMETRY_STUDIO"
                mnuSymmetryStudio_Click(Me, EventArgs.Empty)

            Case "TEXTURE_STUDIO"
                mnuTextureStudio_Click(Me, EventArgs.Empty)

            Case "LIGHT_STUDIO"
                mnuLightStudio_Click(Me, EventArgs.Empty)

            Case "SOLARIZE"
                mnuSolarize_Click(Me, EventArgs.Empty)

            Case "HALFTONE"
                mnuHalftone_Click(Me, EventArgs.Empty)

            Case "BLOOM"
                mnuBloom_Click(Me, EventArgs.Empty)

            Case "MIRROR_QUADRANTS"
                mnuMirrorQuadrants_Click(Me, EventArgs.Empty)

            Case "CREATIVE_EFFECTS"
                mnuShowCreativeEffects_Click(Me, EventArgs.Empty)

            Case "CREATIVE_TAB"
                ShowInspectorTab("Creative")

            Case "STUDIO_TAB"
                ShowInspectorTab("Studio")

            Case "BATCH_PROCESSOR"
                mnuBatchProcessor_Click(Me, EventArgs.Empty)

            Case "HISTOGRAM"
                mnuHistogram_Click(Me, EventArgs.Empty)

            Case "DIAGNOSTICS_CENTER"
                mnuDiagnosticsCenter_Click(Me, EventArgs.Empty)

            Case "SELF_TEST"
                mnuReleaseSelfTest_Click(Me, EventArgs.Empty)

            Case "COMMERCIAL_RELEASE"
                mnuCommercialReleaseCenter_Click(Me, EventArgs.Empty)

            Case "COMPARE_SAVED"
                mnuCompareSaved_Click(Me, EventArgs.Empty)

            Case "FIT"
                mnuFit_Click(Me, EventArgs.Empty)

            Case "ACTUAL"
                mnuActual_Click(Me, EventArgs.Empty)

            Case "FOCUS"
                mnuDistractionFree_Click(Me, EventArgs.Empty)

            Case "FUTURE_FRAME"
                mnuFuturisticFrame_Click(Me, EventArgs.Empty)

            Case "EFFECTS"
                mnuShowEffectsTab_Click(Me, EventArgs.Empty)

        End Select

    End Sub

    ''' <summary>
    ''' Has the standard event-handler signature and reads all three up-down controls on every call,
    ''' whichever one raised the event. That keeps the canvas consistent with every control, not
    ''' only the one that changed.
    ''' </summary>
    Private Sub BrushParameterChanged(sender As Object, e As EventArgs)

        ' If the canvas is not assigned, the method returns before changing any canvas value,
        ' setting or status text.
        If canvas Is Nothing Then Return

        ' Convert.ToInt32 rounds a Decimal to the nearest integer, and exact halves go to the even
        ' neighbour: 50.5 becomes 50 and 51.5 becomes 52.
        canvas.BrushOpacity = Convert.ToInt32(nudBrushOpacity.Value)
        canvas.BrushHardness = Convert.ToInt32(nudBrushHardness.Value)
        canvas.BrushSpacing = Convert.ToInt32(nudBrushSpacing.Value)

        ' Settings are read back from the canvas rather than from the controls. What gets stored
        ' is whatever the canvas properties return after assignment.
        _settings.BrushOpacity = canvas.BrushOpacity
        _settings.BrushHardness = canvas.BrushHardness
        _settings.BrushSpacing = canvas.BrushSpacing

        ' Each value is formatted with the invariant culture, so the digits do not follow the
        ' user's locale. Opacity 80, hardness 50 and spacing 25 show as "Brush 80% opacity • 50%
        ' hardness • 25% spacing".
        lblStatus.Text = $"Brush {canvas.BrushOpacity.ToString(Globalization.CultureInfo.InvariantCulture)}% opacity • {canvas.BrushHardness.ToString(Globalization.CultureInfo.InvariantCulture)}% hardness • {canvas.BrushSpacing.ToString(Globalization.CultureInfo.InvariantCulture)}% spacing"

    End Sub

End Class

''' <summary>
''' Ultra High Resolution Ultra Gold Intelligence Master FINAL Form Contract —
''' a shared set of layout and UX rules for the studio's windows:
''' - hosts are DPI-scaled, sizable and may scroll as an emergency safety net;
''' - action bars flow Right-to-Left and wrap instead of scrolling horizontally;
''' - buttons keep a minimum height and table rows grow to fit them;
''' - long label text wraps or ends in an ellipsis;
''' - tab controls use multiple rows and tab pages scroll when needed.
''' Older version names are kept as aliases for backward compatibility.
''' </summary>
Public NotInheritable Class FutureDesignerContract

    ''' <summary>
    ''' Public constants that callers can show or log to identify the rules a window carries.
    ''' Nothing in this class reads either of them.
    ''' </summary>
    Public Const DisplayVersion As String = "929000000.9290.0"
    Public Const ContractName As String = "Ultra High Resolution Ultra Gold Intelligence Master FINAL Form Contract"

    ''' <summary>
    ''' The button height floor, in pixels, used by ConfigureActionButton and by most normalizer
    ''' passes. The passes take Math.Max with the current MinimumSize.Height, so a larger value set
    ''' by a designer is never lowered. ConfigureActionButton sets the height outright instead.
    ''' </summary>
    Public Const MinimumActionHeight As Integer = 46
    ''' <summary>
    ''' ConfigureForm applies this to both the width and the height of AutoScrollMargin.
    ''' </summary>
    Public Const EmergencyScrollMargin As Integer = 32

    ''' <summary>
    ''' Minimum window sizes for callers to pass to ConfigureForm as minimumSize; nothing here picks
    ''' one automatically. They are Shared ReadOnly rather than Const because Size is a structure,
    ''' and Visual Basic allows Const only for primitive types, strings and enums.
    ''' </summary>
    Public Shared ReadOnly StandardDialogMinimum As Size = New Size(640, 480)
    Public Shared ReadOnly CompactDialogMinimum As Size = New Size(520, 400)
    Public Shared ReadOnly StudioMinimum As Size = New Size(760, 520)
    Public Shared ReadOnly MainWorkspaceMinimum As Size = New Size(900, 600)

    ''' <summary>
    ''' A private constructor on a NotInheritable class means the class cannot be instantiated or
    ''' derived from. It only groups shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Configures a host so it obeys this contract. Scrolling is only an
    ''' emergency safety net; primary content must fit by design.
    ''' </summary>
    Public Shared Sub ConfigureForm(form As Form, minimumSize As Size, Optional allowEmergencyScroll As Boolean = True, Optional showInTaskbar As Boolean = False)
        ' A Nothing form returns silently, so callers do not need their own guard. The same null
        ' check opens every public Configure method below.
        If form Is Nothing Then
            Return
        End If

        ' With Dpi scaling and a 96 x 96 baseline, designer sizes are treated as authored at 96
        ' DPI. On a 144 DPI display WinForms scales the form and its children by 144 / 96 = 1.5.
        form.AutoScaleDimensions = New SizeF(96, 96)
        form.AutoScaleMode = AutoScaleMode.Dpi
        ' EnablePreventFocusChange keeps focus on a control whose Validating handler cancels.
        ' KeyPreview lets the form see key events before the focused control does.
        form.AutoValidate = AutoValidate.EnablePreventFocusChange
        form.AccessibleRole = AccessibleRole.Window
        form.KeyPreview = True
        form.FormBorderStyle = FormBorderStyle.Sizable
        ' Sizable lets the user resize the window, but never below the caller's minimumSize.
        form.MinimumSize = minimumSize
        ' The margin is set even when allowEmergencyScroll is False, so turning AutoScroll on
        ' later still leaves 32 pixels past the last child.
        form.AutoScroll = allowEmergencyScroll
        form.AutoScrollMargin = New Size(EmergencyScrollMargin, EmergencyScrollMargin)
        form.ShowInTaskbar = showInTaskbar
        form.SizeGripStyle = SizeGripStyle.Show

        ' Only forms deriving from CommercialFormBase get the extra rendering call. Any other form
        ' keeps just the settings above.
        If TypeOf form Is CommercialFormBase Then
            CType(form, CommercialFormBase).ApplyOptimizedRenderingStyles()
        End If
    End Sub

    ''' <summary>
    ''' Bottom action bars: right-to-left, wrap instead of scrolling, grow and shrink with their content.
    ''' </summary>
    Public Shared Sub ConfigureActionFlow(flow As FlowLayoutPanel, Optional rightToLeft As Boolean = True)
        If flow Is Nothing Then
            Return
        End If

        ' FlowDirection.RightToLeft places the first control added at the right edge, so the first
        ' button added ends up rightmost. This setting is separate from Control.RightToLeft.
        flow.FlowDirection = If(rightToLeft, FlowDirection.RightToLeft, FlowDirection.LeftToRight)
        flow.WrapContents = True
        ' With wrapping on and scrolling off, buttons that no longer fit the width move to a new
        ' row. GrowAndShrink lets the bar's height follow the number of rows.
        flow.AutoSize = True
        flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
        flow.AutoScroll = False
        ' A 12-pixel top padding separates the bar from the content above it. The left, right and
        ' bottom padding are zero.
        flow.Padding = New Padding(0, 12, 0, 0)
    End Sub

    ''' <summary>
    ''' Vertical reading flows: stack top-to-bottom without wrapping; scrolling
    ''' is allowed only when the flow is docked to fill its host and does not
    ''' auto-size.
    ''' </summary>
    Public Shared Sub ConfigureVerticalFlow(flow As FlowLayoutPanel)
        If flow Is Nothing Then
            Return
        End If

        flow.FlowDirection = FlowDirection.TopDown
        flow.WrapContents = False
        ' Scrolling is on only for a flow docked Fill that does not auto-size. For example, a flow
        ' docked Top with AutoSize True ends with AutoScroll False.
        flow.AutoScroll = (flow.Dock = DockStyle.Fill AndAlso Not flow.AutoSize)
    End Sub

    ''' <summary>
    ''' Scrollable content panels: scroll when needed and keep a margin so the
    ''' last child has room above the host's bottom edge.
    ''' </summary>
    Public Shared Sub ConfigureScrollableContent(panel As Panel)
        If panel Is Nothing Then
            Return
        End If

        ' The 24-pixel margin adds space past the last child, so the scroll range reaches a little
        ' beyond it.
        panel.AutoScroll = True
        panel.AutoScrollMargin = New Size(24, 24)
    End Sub

    ''' <summary>
    ''' Action buttons: enough width and height that the caption is never cut,
    ''' with ellipsis only as a last-resort safety for unexpected translations.
    ''' </summary>
    Public Shared Sub ConfigureActionButton(button As ButtonBase, Optional preferredWidth As Integer = 100)
        If button Is Nothing Then
            Return
        End If

        ' AutoSize lets the button widen to fit its caption. AutoEllipsis only matters once a
        ' caption cannot fit.
        button.AutoSize = True
        button.AutoEllipsis = True
        ' The minimum width is at least 72 pixels: a preferredWidth of 60 gives 72, and 120 gives
        ' 120. The minimum height is always MinimumActionHeight (46).
        button.MinimumSize = New Size(Math.Max(72, preferredWidth), MinimumActionHeight)
        ' A 4-pixel margin on every side adds 8 to Margin.Vertical.
        ' EnsureAbsoluteButtonRowCapacity includes that when it sizes table rows.
        button.Margin = New Padding(4)
    End Sub

    ''' <summary>
    ''' Informational headers: always readable, wrap rather than overlap, and
    ''' use a bold font of at least 11 points.
    ''' </summary>
    Public Shared Sub ConfigureHeader(label As Label)
        If label Is Nothing Then
            Return
        End If

        ' An AutoSize label with a maximum width of 900 and a maximum height of 0 wraps at 900
        ' pixels and grows taller without limit. AutoEllipsis is off so no text is cut.
        label.AutoSize = True
        label.AutoEllipsis = False
        label.MaximumSize = New Size(900, 0)
        ' The point size never goes below 11 and never shrinks: a 9 pt font becomes 11 pt, and a
        ' 14 pt font stays 14 pt.
        label.Font = New Font("Segoe UI Semibold", Math.Max(11, label.Font.SizeInPoints), FontStyle.Bold, GraphicsUnit.Point)
    End Sub

    ''' <summary>
    ''' Scrollable tab pages: emergency scrolling remains available with a
    ''' margin around the content.
    ''' </summary>
    Public Shared Sub ConfigureScrollablePage(page As TabPage)
        If page Is Nothing Then
            Return
        End If

        ' Tab pages get a fixed 20-pixel scroll margin here. The normalizer passes later raise
        ' page margins only through Math.Max.
        page.AutoScroll = True
        page.AutoScrollMargin = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Backward-compatible entry point for the nine-hundred-twenty-nine million
    ''' professional finalization contract.
    ''' </summary>
    Public Shared Sub FinalizeHighResolutionDesigner(form As Form)
        ' Every public Finalize... alias in this class ends up in
        ' FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner, so each entry point
        ' runs the same full pipeline.
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeGoldIntelligenceDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeMillionGoldIntelligenceDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form As Form)
        ' A disposed form returns before any tree walk. The private passes repeat this check for
        ' each control they recurse into.
        If form Is Nothing OrElse form.IsDisposed Then
            Return
        End If

        ' The order of these passes matters, because later ones overwrite earlier ones. The base
        ' pass walks the tree four times and these six passes walk it again, so the tree is walked
        ' ten times. Tab page margins rise through 16, 20, 24, 24 and 26, so they end at least 26.
        ' Pages holding one Fill-docked child have AutoScroll turned off only in the later passes,
        ' after the earlier passes turned it on.
        FinalizeFiftyMillionGoldIntelligenceDesigner(form)
        NormalizeSeventyMillionInterfaceLayout(form)
        NormalizeSeventyFiveMillionInterfaceLayout(form)
        NormalizeSeventyNineMillionInterfaceLayout(form)
        NormalizeOneHundredTwentyNineMillionFinalLayout(form)
        NormalizeFiveHundredTwentyNineMillionFinalLayout(form)
        NormalizeNineHundredTwentyNineMillionFinalLayout(form)
    End Sub

    Public Shared Sub FinalizeFiveHundredTwentyNineMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeOneHundredTwentyNineMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeSeventyNineMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeSeventyFiveMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeSeventyMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeSixtyFiveMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    Public Shared Sub FinalizeSixtyMillionUltraHighResolutionDesigner(form As Form)
        FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(form)
    End Sub

    ''' <summary>
    ''' A tree walk that gives every Button an ellipsis and a height floor of 42 when it sits in a
    ''' table or flow panel. It gives every TabPage a scroll margin of at least 24. Recursion
    ''' through HasChildren reaches nested containers at any depth, including tab pages under their
    ''' TabControl.
    ''' </summary>
    Private Shared Sub NormalizeSeventyMillionInterfaceLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        ' The passes change properties only and never add or remove children, so the Controls
        ' collection is not altered while it is being enumerated.
        For Each child As Control In parent.Controls
            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                If TypeOf actionButton.Parent Is TableLayoutPanel OrElse TypeOf actionButton.Parent Is FlowLayoutPanel Then
                    ' A width of 0 clears any minimum width. A current minimum height of 30
                    ' becomes 42, while 50 stays 50; the next pass raises the floor to 46.
                    actionButton.MinimumSize = New Size(0, Math.Max(42, actionButton.MinimumSize.Height))
                End If
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing Then
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(
                    Math.Max(24, page.AutoScrollMargin.Width),
                    Math.Max(24, page.AutoScrollMargin.Height))
            End If

            If child.HasChildren Then
                NormalizeSeventyMillionInterfaceLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A pass that makes horizontal flows wrap without horizontal scrolling, and auto-sizes those
    ''' docked Top or Bottom. It makes tab controls multiline, gives buttons in layout panels the
    ''' 46-pixel floor, and adds vertical scroll bars to multiline text boxes that have none.
    ''' </summary>
    Private Shared Sub NormalizeSeventyFiveMillionInterfaceLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                If flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft Then
                    flow.WrapContents = True
                    ' Disabling the horizontal scroll bar keeps wrapping as the only way a
                    ' horizontal flow handles overflow.
                    flow.HorizontalScroll.Enabled = False
                    If flow.Dock = DockStyle.Top OrElse flow.Dock = DockStyle.Bottom Then
                        flow.AutoSize = True
                        flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    End If
                End If
            End If

            Dim tabs = TryCast(child, TabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.HotTrack = True
                ' Only the FuturisticTabControl subclass gets fixed-size tabs, with
                ' RefreshAdaptiveMetrics called after SizeMode is set. Plain TabControls keep
                ' their SizeMode.
                Dim advancedTabs = TryCast(tabs, FuturisticTabControl)
                If advancedTabs IsNot Nothing Then
                    advancedTabs.SizeMode = TabSizeMode.Fixed
                    advancedTabs.RefreshAdaptiveMetrics()
                End If
            End If

            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                If TypeOf actionButton.Parent Is FlowLayoutPanel OrElse TypeOf actionButton.Parent Is TableLayoutPanel Then
                    actionButton.MinimumSize = New Size(0, Math.Max(MinimumActionHeight, actionButton.MinimumSize.Height))
                End If
            End If

            Dim textInput = TryCast(child, TextBox)
            If textInput IsNot Nothing AndAlso textInput.Multiline Then
                ' Only a ScrollBars value of None changes, to Vertical. An existing Horizontal or
                ' Both value is kept.
                textInput.ScrollBars = If(textInput.ScrollBars = ScrollBars.None, ScrollBars.Vertical, textInput.ScrollBars)
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing Then
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(
                    Math.Max(26, page.AutoScrollMargin.Width),
                    Math.Max(26, page.AutoScrollMargin.Height))
            End If

            If child.HasChildren Then
                NormalizeSeventyFiveMillionInterfaceLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A pass that stops scrolling on a tab page whose only child is a Fill-docked
    ''' TableLayoutPanel. It stretches single-column tables and applies the 46-pixel height floor to
    ''' every Button, whatever its parent.
    ''' </summary>
    Private Shared Sub NormalizeSeventyNineMillionInterfaceLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing AndAlso page.Controls.Count = 1 Then
                Dim scrollableHost = TryCast(page.Controls(0), TableLayoutPanel)
                If scrollableHost IsNot Nothing AndAlso scrollableHost.Dock = DockStyle.Fill Then
                    ' The filling table takes the page's whole client area, so this pass turns off
                    ' the AutoScroll that the earlier passes turned on. It also clears
                    ' AutoScrollMinSize.
                    page.AutoScroll = False
                    page.AutoScrollMinSize = Size.Empty
                End If
            End If

            Dim host = TryCast(child, TableLayoutPanel)
            ' For a single-column table, an empty ColumnStyles collection gets one 100% Percent
            ' style. An AutoSize or Percent first column becomes Percent 100, so it spans the
            ' table's width. An Absolute column keeps its width.
            If host IsNot Nothing AndAlso host.ColumnCount = 1 Then
                If host.ColumnStyles.Count = 0 Then
                    host.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
                ElseIf host.ColumnStyles(0).SizeType <> SizeType.Absolute Then
                    host.ColumnStyles(0).SizeType = SizeType.Percent
                    host.ColumnStyles(0).Width = 100.0F
                End If
            End If

            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                ' Unlike the other passes, this floor applies to buttons in any parent.
                actionButton.MinimumSize = New Size(0, Math.Max(MinimumActionHeight, actionButton.MinimumSize.Height))
                If TypeOf actionButton.Parent Is TableLayoutPanel Then
                    If actionButton.Dock = DockStyle.Top OrElse actionButton.Dock = DockStyle.Bottom OrElse actionButton.Dock = DockStyle.Fill Then
                        actionButton.MinimumSize = New Size(0, actionButton.MinimumSize.Height)
                        ' A MaximumSize width of 0 removes any width cap, so a button docked Top,
                        ' Bottom or Fill in a table cell can stretch across the cell. Its height
                        ' cap is kept.
                        actionButton.MaximumSize = New Size(0, actionButton.MaximumSize.Height)
                    End If
                End If
            End If

            ' Only FuturisticTabControl is matched here. Plain TabControls are left to the other
            ' passes.
            Dim tabs = TryCast(child, FuturisticTabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.SizeMode = TabSizeMode.Fixed
                tabs.RefreshAdaptiveMetrics()
            End If

            If child.HasChildren Then
                NormalizeSeventyNineMillionInterfaceLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A pass like the previous two, but buttons are matched as ButtonBase, so CheckBox and
    ''' RadioButton controls also get the ellipsis and height rules. It also stops tab page
    ''' scrolling when the single child is docked Fill, whatever the child's type.
    ''' </summary>
    Private Shared Sub NormalizeOneHundredTwentyNineMillionFinalLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim actionButton = TryCast(child, ButtonBase)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                If TypeOf actionButton.Parent Is TableLayoutPanel OrElse TypeOf actionButton.Parent Is FlowLayoutPanel Then
                    actionButton.MinimumSize = New Size(0, Math.Max(MinimumActionHeight, actionButton.MinimumSize.Height))
                    ' This clears only MaximumSize. MinimumSize already had its width set to 0 on
                    ' the line above.
                    If actionButton.Dock = DockStyle.Fill OrElse actionButton.Dock = DockStyle.Top OrElse actionButton.Dock = DockStyle.Bottom Then
                        actionButton.MaximumSize = New Size(0, actionButton.MaximumSize.Height)
                    End If
                End If
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                If flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft Then
                    flow.WrapContents = True
                    flow.HorizontalScroll.Enabled = False
                Else
                    ' Top-down and bottom-up flows are set not to wrap, so they stay a single
                    ' column.
                    flow.WrapContents = False
                End If
            End If

            Dim host = TryCast(child, TableLayoutPanel)
            If host IsNot Nothing AndAlso host.ColumnCount = 1 Then
                If host.ColumnStyles.Count = 0 Then
                    host.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
                ElseIf host.ColumnStyles(0).SizeType <> SizeType.Absolute Then
                    host.ColumnStyles(0).SizeType = SizeType.Percent
                    host.ColumnStyles(0).Width = 100.0F
                End If
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing AndAlso page.Controls.Count = 1 Then
                ' This matches a Fill-docked child of any type, which is broader than the
                ' TableLayoutPanel check in the previous pass.
                If page.Controls(0).Dock = DockStyle.Fill Then
                    page.AutoScroll = False
                    page.AutoScrollMinSize = Size.Empty
                End If
            End If

            Dim tabs = TryCast(child, FuturisticTabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.SizeMode = TabSizeMode.Fixed
                tabs.RefreshAdaptiveMetrics()
            End If

            Dim textLabel = TryCast(child, Label)
            ' A fixed-size label clips long text, so an ellipsis marks what is cut. AutoSize
            ' labels are skipped because they grow to fit.
            If textLabel IsNot Nothing AndAlso Not textLabel.AutoSize Then
                textLabel.AutoEllipsis = True
            End If

            If child.HasChildren Then
                NormalizeOneHundredTwentyNineMillionFinalLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A pass that repeats the button, flow, table, tab control and label rules above. For a page
    ''' holding one Fill-docked child, it clears AutoScrollMinSize and disables horizontal
    ''' scrolling, but leaves the page's AutoScroll value as the earlier passes set it.
    ''' </summary>
    Private Shared Sub NormalizeFiveHundredTwentyNineMillionFinalLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim actionButton = TryCast(child, ButtonBase)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                If TypeOf actionButton.Parent Is TableLayoutPanel OrElse TypeOf actionButton.Parent Is FlowLayoutPanel Then
                    actionButton.MinimumSize = New Size(0, Math.Max(MinimumActionHeight, actionButton.MinimumSize.Height))
                    If actionButton.Dock = DockStyle.Fill OrElse actionButton.Dock = DockStyle.Top OrElse actionButton.Dock = DockStyle.Bottom Then
                        actionButton.MaximumSize = New Size(0, actionButton.MaximumSize.Height)
                    End If
                End If
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                If flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft Then
                    flow.WrapContents = True
                    flow.HorizontalScroll.Enabled = False
                Else
                    flow.WrapContents = False
                End If
            End If

            Dim host = TryCast(child, TableLayoutPanel)
            If host IsNot Nothing AndAlso host.ColumnCount = 1 Then
                If host.ColumnStyles.Count = 0 Then
                    host.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F))
                ElseIf host.ColumnStyles(0).SizeType <> SizeType.Absolute Then
                    host.ColumnStyles(0).SizeType = SizeType.Percent
                    host.ColumnStyles(0).Width = 100.0F
                End If
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing AndAlso page.Controls.Count = 1 Then
                If page.Controls(0).Dock = DockStyle.Fill Then
                    page.AutoScrollMinSize = Size.Empty
                    ' Only the horizontal scroll bar is disabled. Vertical scrolling follows
                    ' whatever AutoScroll holds.
                    page.HorizontalScroll.Enabled = False
                End If
            End If

            Dim tabs = TryCast(child, FuturisticTabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.SizeMode = TabSizeMode.Fixed
                tabs.RefreshAdaptiveMetrics()
            End If

            Dim textLabel = TryCast(child, Label)
            If textLabel IsNot Nothing AndAlso Not textLabel.AutoSize Then
                textLabel.AutoEllipsis = True
            End If

            If child.HasChildren Then
                NormalizeFiveHundredTwentyNineMillionFinalLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The last pass. It sets TabStop on every ButtonBase, re-applies the 46-pixel floor and
    ''' horizontal flow wrapping, and refreshes FuturisticTabControl metrics. Vertical flows and
    ''' SizeMode are left as the earlier passes set them.
    ''' </summary>
    Private Shared Sub NormalizeNineHundredTwentyNineMillionFinalLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim actionButton = TryCast(child, ButtonBase)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                ' Every button-like control, including check boxes and radio buttons, is put into
                ' the Tab order.
                actionButton.TabStop = True
                If TypeOf actionButton.Parent Is TableLayoutPanel OrElse TypeOf actionButton.Parent Is FlowLayoutPanel Then
                    actionButton.MinimumSize = New Size(0, Math.Max(MinimumActionHeight, actionButton.MinimumSize.Height))
                End If
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing AndAlso (flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft) Then
                flow.WrapContents = True
                flow.HorizontalScroll.Enabled = False
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing AndAlso page.Controls.Count = 1 AndAlso page.Controls(0).Dock = DockStyle.Fill Then
                ' This is the same page rule as the previous pass, written as one compound
                ' condition.
                page.AutoScrollMinSize = Size.Empty
                page.HorizontalScroll.Enabled = False
            End If

            Dim tabs = TryCast(child, FuturisticTabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.RefreshAdaptiveMetrics()
            End If

            If child.HasChildren Then
                NormalizeNineHundredTwentyNineMillionFinalLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This forwards through FinalizeWorkspacePanelIntelligenceDesigner to the base pass below.
    ''' </summary>
    Public Shared Sub FinalizeFiftyMillionGoldIntelligenceDesigner(form As Form)
        FinalizeWorkspacePanelIntelligenceDesigner(form)
    End Sub

    Public Shared Sub FinalizeWorkspacePanelIntelligenceDesigner(form As Form)
        FinalizeUltraHighResolutionGoldIntelligenceDesigner(form)
    End Sub

    ''' <summary>
    ''' The base pass. It applies the same scaling, validation and key settings as ConfigureForm,
    ''' but leaves MinimumSize, AutoScroll and ShowInTaskbar alone. It then runs four tree walks.
    ''' </summary>
    Public Shared Sub FinalizeUltraHighResolutionGoldIntelligenceDesigner(form As Form)
        If form Is Nothing OrElse form.IsDisposed Then
            Return
        End If

        form.AutoScaleDimensions = New SizeF(96, 96)
        form.AutoScaleMode = AutoScaleMode.Dpi
        form.AutoValidate = AutoValidate.EnablePreventFocusChange
        form.AccessibleRole = AccessibleRole.Window
        form.KeyPreview = True
        ' This resets the form's Control.RightToLeft. Children whose RightToLeft is Inherit follow
        ' it. FlowDirection.RightToLeft on action bars is a separate setting and is not affected.
        form.RightToLeft = RightToLeft.No
        form.RightToLeftLayout = False

        ' A borderless form keeps FormBorderStyle.None. Any other style, such as FixedDialog,
        ' becomes Sizable.
        If form.FormBorderStyle <> FormBorderStyle.None Then
            form.FormBorderStyle = FormBorderStyle.Sizable
        End If

        ' The size grip changes only from Auto to Show. An explicit Hide is kept.
        If form.SizeGripStyle = SizeGripStyle.Auto Then
            form.SizeGripStyle = SizeGripStyle.Show
        End If

        ' Tab page margins rise from 16 to 20 to 24 across these walks. Each step uses Math.Max,
        ' so a larger margin already set is never reduced.
        NormalizeControlTree(form)
        NormalizeGoldIntelligenceLayout(form)
        NormalizeMillionGoldIntelligenceLayout(form)
        NormalizeUltraHighResolutionLayout(form)
    End Sub

    ''' <summary>
    ''' A walk that sets flow wrapping and scrolling by direction. It gives tab pages a 20-pixel
    ''' margin floor, puts buttons into the Tab order with ellipsis, and gives fixed-size labels an
    ''' ellipsis.
    ''' </summary>
    Private Shared Sub NormalizeGoldIntelligenceLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                ' Only left-to-right and right-to-left flows wrap. Vertical flows get WrapContents
                ' False.
                Dim wrapsHorizontally = flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft
                flow.WrapContents = wrapsHorizontally
                If wrapsHorizontally Then
                    flow.AutoScroll = False
                    If flow.Dock = DockStyle.Top OrElse flow.Dock = DockStyle.Bottom Then
                        flow.AutoSize = True
                        flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    End If
                ElseIf flow.Dock = DockStyle.Fill AndAlso Not flow.AutoSize Then
                    flow.AutoScroll = True
                End If
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing Then
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(
                    Math.Max(20, page.AutoScrollMargin.Width),
                    Math.Max(20, page.AutoScrollMargin.Height))
            End If

            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                actionButton.TabStop = True
            End If

            Dim textLabel = TryCast(child, Label)
            If textLabel IsNot Nothing AndAlso Not textLabel.AutoSize Then
                textLabel.AutoEllipsis = True
            End If

            If child.HasChildren Then
                NormalizeGoldIntelligenceLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A walk that grows Absolute table rows to fit the buttons inside them. It also sets flow
    ''' wrapping by direction and makes every TabControl multiline with hot tracking.
    ''' </summary>
    Private Shared Sub NormalizeMillionGoldIntelligenceLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim actionButton = TryCast(child, Button)
            ' child.Parent is the control being walked, so host is set whenever that control is a
            ' TableLayoutPanel.
            Dim host = TryCast(child.Parent, TableLayoutPanel)
            If actionButton IsNot Nothing AndAlso host IsNot Nothing Then
                EnsureAbsoluteButtonRowCapacity(host, actionButton)
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                If flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft Then
                    flow.WrapContents = True
                    flow.AutoScroll = False
                Else
                    flow.WrapContents = False
                End If
            End If

            Dim tabs = TryCast(child, TabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.HotTrack = True
            End If

            If child.HasChildren Then
                NormalizeMillionGoldIntelligenceLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A walk that lets tool strip items overflow, sets tab padding floors, grows button rows
    ''' again, and caps the width of large or long AutoSize labels so they wrap inside their parent.
    ''' </summary>
    Private Shared Sub NormalizeUltraHighResolutionLayout(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim strip = TryCast(child, ToolStrip)
            If strip IsNot Nothing Then
                ' Items that do not fit move into the strip's overflow drop-down. Separators are
                ' skipped and keep their own Overflow setting.
                strip.CanOverflow = True
                strip.Stretch = True
                For Each item As ToolStripItem In strip.Items
                    If Not (TypeOf item Is ToolStripSeparator) Then
                        item.AutoSize = True
                        item.Overflow = ToolStripItemOverflow.AsNeeded
                    End If
                Next
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                Dim wrapsHorizontally = flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft
                flow.WrapContents = wrapsHorizontally
                If wrapsHorizontally Then
                    flow.AutoScroll = False
                    ' GrowAndShrink only takes effect on flows whose AutoSize is True. AutoSize
                    ' itself is not changed here.
                    flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                End If
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing Then
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(
                    Math.Max(24, page.AutoScrollMargin.Width),
                    Math.Max(24, page.AutoScrollMargin.Height))
            End If

            Dim tabHost = TryCast(child, TabControl)
            If tabHost IsNot Nothing Then
                tabHost.Multiline = True
                tabHost.HotTrack = True
                ' The padding never shrinks: (2, 2) becomes (6, 3), and (8, 4) stays as it is.
                tabHost.Padding = New Point(
                    Math.Max(6, tabHost.Padding.X),
                    Math.Max(3, tabHost.Padding.Y))
            End If

            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                actionButton.TabStop = True
                Dim table = TryCast(actionButton.Parent, TableLayoutPanel)
                If table IsNot Nothing Then
                    EnsureAbsoluteButtonRowCapacity(table, actionButton)
                End If
            End If

            Dim textLabel = TryCast(child, Label)
            If textLabel IsNot Nothing Then
                If textLabel.AutoSize Then
                    ' This is the width the label may use inside its parent: client width
                    ' minus the parent's Padding and the label's Margin, never negative.
                    ' Example: client width 600, Padding 10 on each side and Margin 3 on each
                    ' side give 600 - 20 - 6 = 574. An AutoSize parent narrower than the label
                    ' has not been laid out yet, so it gives no width.
                    Dim availableWidth = If(textLabel.Parent Is Nothing OrElse (textLabel.Parent.AutoSize AndAlso textLabel.Parent.Width < textLabel.PreferredSize.Width), 0, Math.Max(0, textLabel.Parent.ClientSize.Width - textLabel.Parent.Padding.Horizontal - textLabel.Margin.Horizontal))
                    ' Only labels with at least 48 characters of text, or a font of 11 pt or more,
                    ' are capped; this includes headers set up by ConfigureHeader. A width of 0
                    ' means there is no usable width, so the label is left alone.
                    If availableWidth > 0 AndAlso (textLabel.Text.Length >= 48 OrElse (textLabel.Font IsNot Nothing AndAlso textLabel.Font.SizeInPoints >= 11.0F)) Then
                        Dim existingMaximumWidth = textLabel.MaximumSize.Width
                        ' An existing cap is kept if it is narrower. With 574 pixels available, a
                        ' cap of 900 becomes 574, a cap of 400 stays 400, and no cap (0) becomes
                        ' 574. A MaximumSize height of 0 leaves the height unbounded, so the label
                        ' wraps onto more lines.
                        Dim resolvedMaximumWidth = If(existingMaximumWidth > 0, Math.Min(existingMaximumWidth, availableWidth), availableWidth)
                        textLabel.MaximumSize = New Size(Math.Max(1, resolvedMaximumWidth), 0)
                    End If
                Else
                    ' Fixed-size labels get the same ellipsis rule as in the other passes.
                    textLabel.AutoEllipsis = True
                End If
            End If

            If child.HasChildren Then
                NormalizeUltraHighResolutionLayout(child)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This grows an Absolute row so that a button fits inside it, and never shrinks the row.
    ''' Percent and AutoSize rows are sized by other rules, so they return unchanged.
    ''' </summary>
    Private Shared Sub EnsureAbsoluteButtonRowCapacity(table As TableLayoutPanel, actionButton As Button)
        If table Is Nothing OrElse actionButton Is Nothing OrElse table.RowStyles.Count = 0 Then
            Return
        End If

        ' A control not placed in the table, or placed in a row beyond the defined RowStyles,
        ' returns before any style is read.
        Dim position = table.GetPositionFromControl(actionButton)
        If position.Row < 0 OrElse position.Row >= table.RowStyles.Count Then
            Return
        End If

        Dim buttonRow = table.RowStyles(position.Row)
        If buttonRow.SizeType <> SizeType.Absolute Then
            Return
        End If

        ' The scale is never below 1. At 144 DPI it is 1.5, and at 72 DPI it stays 1.
        Dim scale = Math.Max(1.0F, actionButton.DeviceDpi / 96.0F)
        ' The required height is the largest of MinimumSize.Height, the current Height and 36
        ' scaled up, plus the vertical margin. At 144 DPI, with a minimum of 46, a height of 40
        ' and a margin of 3 on each side, this gives max(46, 40, 54) + 6 = 60.
        Dim requiredRowHeight = CSng(Math.Max(actionButton.MinimumSize.Height, Math.Max(actionButton.Height, CInt(Math.Ceiling(36.0F * scale)))) +
                                actionButton.Margin.Vertical)
        ' The RowStyle is changed directly in the table's RowStyles collection. A row already 70
        ' pixels tall stays at 70.
        If buttonRow.Height < requiredRowHeight Then
            buttonRow.Height = requiredRowHeight
        End If
    End Sub

    ''' <summary>
    ''' The first walk of the base pass. It sets tool strip overflow, flow wrapping by direction,
    ''' multiline tabs, a 16-pixel page margin floor, visual-style backgrounds on System-style
    ''' buttons, vertical scroll bars on multiline text boxes, and ellipsis on fixed-size labels.
    ''' </summary>
    Private Shared Sub NormalizeControlTree(parent As Control)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        For Each child As Control In parent.Controls
            Dim strip = TryCast(child, ToolStrip)
            If strip IsNot Nothing Then
                strip.CanOverflow = True
                For Each item As ToolStripItem In strip.Items
                    If Not (TypeOf item Is ToolStripSeparator) Then
                        item.Overflow = ToolStripItemOverflow.AsNeeded
                        item.AutoSize = True
                    End If
                Next
            End If

            Dim flow = TryCast(child, FlowLayoutPanel)
            If flow IsNot Nothing Then
                Dim wrapsHorizontally = flow.FlowDirection = FlowDirection.LeftToRight OrElse flow.FlowDirection = FlowDirection.RightToLeft
                flow.WrapContents = wrapsHorizontally
                ' Only horizontal flows docked Top or Bottom are auto-sized with scrolling off.
                ' Other horizontal flows keep their AutoSize and AutoScroll values in this walk.
                If wrapsHorizontally AndAlso (flow.Dock = DockStyle.Top OrElse flow.Dock = DockStyle.Bottom) Then
                    flow.AutoSize = True
                    flow.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    flow.AutoScroll = False
                End If
            End If

            Dim tabs = TryCast(child, TabControl)
            If tabs IsNot Nothing Then
                tabs.Multiline = True
                tabs.HotTrack = True
            End If

            Dim page = TryCast(child, TabPage)
            If page IsNot Nothing Then
                page.AutoScroll = True
                page.AutoScrollMargin = New Size(
                    Math.Max(16, page.AutoScrollMargin.Width),
                    Math.Max(16, page.AutoScrollMargin.Height))
            End If

            Dim actionButton = TryCast(child, Button)
            If actionButton IsNot Nothing Then
                actionButton.AutoEllipsis = True
                actionButton.TabStop = True
                ' Only buttons drawn with FlatStyle.System get UseVisualStyleBackColor. Buttons
                ' with other flat styles keep their background setting.
                If actionButton.FlatStyle = FlatStyle.System Then
                    actionButton.UseVisualStyleBackColor = True
                End If
            End If

            Dim textInput = TryCast(child, TextBox)
            ' The scroll bar is added only when none is set. This is the same rule the 75M pass
            ' applies later.
            If textInput IsNot Nothing AndAlso textInput.Multiline AndAlso textInput.ScrollBars = ScrollBars.None Then
                textInput.ScrollBars = ScrollBars.Vertical
            End If

            Dim textLabel = TryCast(child, Label)
            If textLabel IsNot Nothing AndAlso Not textLabel.AutoSize Then
                textLabel.AutoEllipsis = True
            End If

            If child.HasChildren Then
                NormalizeControlTree(child)
            End If
        Next
    End Sub

End Class

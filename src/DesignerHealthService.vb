' Inspects open WinForms forms at run time and returns DesignerHealthIssue records, each carrying
' a severity, a form name, a control name and a message. AuditOpenForms calls AuditForm for each
' open form. AuditForm checks the window itself, then hands the form to AuditControls, which walks
' the whole control tree. At every parent it runs three checks on sibling buttons, then checks
' each child and recurses into it. FormatReport turns any issue list into a sorted text report.
' The audits only read state; RepairOpenForms is the method here that acts on forms, passing each
' one to AdaptiveResolutionService.ReflowNow.
Imports System.Globalization
Imports System.Text

Public NotInheritable Class DesignerHealthService
    ''' <summary>
    ''' The private constructor means the class cannot be created; callers use only its Shared
    ''' members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Issues are collected in Application.OpenForms order, and the result is an empty list when no
    ''' form is open.
    ''' </summary>
    Public Shared Function AuditOpenForms() As List(Of DesignerHealthIssue)
        Dim issues As New List(Of DesignerHealthIssue)()
        For Each form As Form In Application.OpenForms
            issues.AddRange(AuditForm(form))
        Next

        Return issues
    End Function

    ''' <summary>
    ''' A null or disposed form yields an empty list rather than an exception; an unnamed form is
    ''' reported under its type name.
    ''' </summary>
    Public Shared Function AuditForm(targetForm As Form) As List(Of DesignerHealthIssue)
        Dim issues As New List(Of DesignerHealthIssue)()
        If targetForm Is Nothing OrElse targetForm.IsDisposed Then
            Return issues
        End If

        Dim formName As String = If(String.IsNullOrWhiteSpace(targetForm.Name), targetForm.GetType().Name, targetForm.Name)
        ' Screen.FromControl picks the monitor that holds most of the form, and minimized or
        ' maximized windows skip the bounds check.
        Dim workingArea As Rectangle = Screen.FromControl(targetForm).WorkingArea
        If targetForm.WindowState = FormWindowState.Normal AndAlso Not workingArea.Contains(targetForm.Bounds) Then
            issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Warning, formName, formName, "Window extends beyond the active monitor working area."))
        End If
        ' Any scaling mode other than Dpi, including Font, Inherit and None, counts as an error.
        If targetForm.AutoScaleMode <> AutoScaleMode.Dpi Then
            issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, formName, "Form is not using DPI autoscaling."))
        End If
        If Not TypeOf targetForm Is CommercialFormBase Then
            issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Warning, formName, formName, "Form does not inherit CommercialFormBase; future-form protections are not automatic."))
        End If

        ' The form itself is the first parent, so its direct children get the sibling-button
        ' checks too.
        AuditControls(targetForm, targetForm, issues)
        Return issues
    End Function

    Public Shared Sub RepairOpenForms()
        For Each form As Form In Application.OpenForms
            AdaptiveResolutionService.ReflowNow(form, True)
        Next
    End Sub

    Public Shared Function FormatReport(issues As IEnumerable(Of DesignerHealthIssue)) As String
        ' A null sequence is treated as empty and produces the PASS report; Information issues are
        ' counted in neither total.
        Dim list As List(Of DesignerHealthIssue) = If(issues, Enumerable.Empty(Of DesignerHealthIssue)()).ToList()
        Dim errorCount As Integer = Enumerable.Count(list, Function(issue) issue.Severity = DesignerHealthSeverity.ErrorIssue)
        Dim warningCount As Integer = Enumerable.Count(list, Function(issue) issue.Severity = DesignerHealthSeverity.Warning)

        Dim report As New StringBuilder()
        report.AppendLine("DRAVOTO DESIGNER MASTER PREFLIGHT")
        report.AppendLine("Version: 929000000.9290.0 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL")
        ' This count is read live from the application, not from the issues, so it can differ from
        ' what was audited when the list came from AuditForm alone.
        report.AppendLine("Open forms: " & Application.OpenForms.Count.ToString(CultureInfo.InvariantCulture))
        report.AppendLine("Errors: " & errorCount.ToString(CultureInfo.InvariantCulture) & "  Warnings: " & warningCount.ToString(CultureInfo.InvariantCulture))
        report.AppendLine(New String("-"c, 72))

        If list.Count = 0 Then
            report.AppendLine("PASS — no runtime clipping or commercial designer contract issues were detected in open forms.")
            Return report.ToString()
        End If

        ' Severity is sorted by the enum's numeric value, highest first, then by form name and
        ' control name using the default string comparison.
        For Each issue As DesignerHealthIssue In list.OrderByDescending(Function(item) item.Severity).ThenBy(Function(item) item.FormName).ThenBy(Function(item) item.ControlName)
            ' The tag is the enum member name in upper case, for example ErrorIssue prints as
            ' [ERRORISSUE].
            report.Append("[").Append(issue.Severity.ToString().ToUpperInvariant()).Append("] ")
            report.Append(issue.FormName)
            If Not String.IsNullOrWhiteSpace(issue.ControlName) Then
                report.Append(" / ").Append(issue.ControlName)
            End If
            report.Append(" — ").AppendLine(issue.Message)
        Next

        Return report.ToString()
    End Function


    ''' <summary>
    ''' Layout panels and tool strips place their own children, so they are skipped; only visible,
    ''' undocked buttons are tested against their siblings.
    ''' </summary>
    Private Shared Sub AuditButtonOcclusion(targetForm As Form, parent As Control, issues As List(Of DesignerHealthIssue))
        If targetForm Is Nothing OrElse parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        If TypeOf parent Is FlowLayoutPanel OrElse TypeOf parent Is TableLayoutPanel OrElse TypeOf parent Is ToolStrip Then
            Return
        End If

        Dim formName As String = If(String.IsNullOrWhiteSpace(targetForm.Name), targetForm.GetType().Name, targetForm.Name)
        For Each childControl As Control In parent.Controls
            Dim button As Button = TryCast(childControl, Button)
            If button Is Nothing OrElse button.IsDisposed OrElse Not button.Visible OrElse button.Dock <> DockStyle.None Then
                Continue For
            End If

            ' Passing False makes GetChildIndex return -1 instead of throwing for a non-child,
            ' though both controls here come from parent.Controls.
            Dim buttonIndex As Integer = parent.Controls.GetChildIndex(button, False)
            For Each other As Control In parent.Controls
                If ReferenceEquals(other, button) OrElse other.IsDisposed OrElse Not other.Visible Then
                    Continue For
                End If

                ' A lower child index is higher in the z-order, so only siblings
                ' with a lower index can be painted on top of the button.
                Dim otherIndex As Integer = parent.Controls.GetChildIndex(other, False)
                If otherIndex >= buttonIndex Then
                    Continue For
                End If

                ' The overlap must exceed 2 pixels in both directions, so a 3x10 intersection is
                ' reported while a 2x50 sliver is not.
                Dim intersection As Rectangle = Rectangle.Intersect(button.Bounds, other.Bounds)
                If intersection.Width > 2 AndAlso intersection.Height > 2 Then
                    Dim otherName As String = If(String.IsNullOrWhiteSpace(other.Name), other.GetType().Name, other.Name)
                    Dim buttonName As String = If(String.IsNullOrWhiteSpace(button.Name), button.Text, button.Name)
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, buttonName, "Visible button is obscured/layered by '" & otherName & "' after final layout."))
                    ' This leaves only the inner loop, so each button is reported at most once,
                    ' against the first covering sibling in collection order.
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each unordered pair of qualifying buttons is compared once; with zero or one button the
    ''' loops never run.
    ''' </summary>
    Private Shared Sub AuditSiblingButtonGeometry(targetForm As Form, parent As Control, issues As List(Of DesignerHealthIssue))
        If targetForm Is Nothing OrElse parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        If TypeOf parent Is FlowLayoutPanel OrElse TypeOf parent Is TableLayoutPanel OrElse TypeOf parent Is ToolStrip Then
            Return
        End If

        Dim buttons As New List(Of Button)()
        For Each childControl As Control In parent.Controls
            Dim button As Button = TryCast(childControl, Button)
            If button Is Nothing OrElse button.IsDisposed OrElse Not button.Visible OrElse button.Dock <> DockStyle.None Then
                Continue For
            End If

            buttons.Add(button)
        Next

        Dim formName As String = If(String.IsNullOrWhiteSpace(targetForm.Name), targetForm.GetType().Name, targetForm.Name)
        For i As Integer = 0 To buttons.Count - 2
            For j As Integer = i + 1 To buttons.Count - 1
                Dim first As Button = buttons(i)
                Dim second As Button = buttons(j)
                Dim intersection As Rectangle = Rectangle.Intersect(first.Bounds, second.Bounds)
                ' The threshold is more than 1 pixel each way, and the issue is filed under the
                ' earlier button naming the later one, so three mutually overlapping buttons give
                ' three issues.
                If intersection.Width > 1 AndAlso intersection.Height > 1 Then
                    ' Unnamed buttons fall back to their Text, whereas other controls in this
                    ' class fall back to their type name.
                    Dim firstName As String = If(String.IsNullOrWhiteSpace(first.Name), first.Text, first.Name)
                    Dim secondName As String = If(String.IsNullOrWhiteSpace(second.Name), second.Text, second.Name)
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, firstName, "Visible push button overlaps '" & secondName & "' after final layout."))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Parents with AutoScroll are skipped because their scroll range can expose a button that lies
    ''' outside the client area.
    ''' </summary>
    Private Shared Sub AuditButtonViewport(targetForm As Form, parent As Control, issues As List(Of DesignerHealthIssue))
        If targetForm Is Nothing OrElse parent Is Nothing OrElse parent.IsDisposed Then
            Return
        End If

        If TypeOf parent Is FlowLayoutPanel OrElse TypeOf parent Is TableLayoutPanel OrElse TypeOf parent Is ToolStrip Then
            Return
        End If

        Dim scrollable As ScrollableControl = TryCast(parent, ScrollableControl)
        If scrollable IsNot Nothing AndAlso scrollable.AutoScroll Then
            Return
        End If

        Dim formName As String = If(String.IsNullOrWhiteSpace(targetForm.Name), targetForm.GetType().Name, targetForm.Name)
        ' The slack is 3 pixels at 96 DPI, scaled and rounded up: 120 DPI gives 3.75, which
        ' becomes 4; 144 DPI gives 5; lower DPI values still get 3.
        Dim tolerance As Integer = Math.Max(3, CInt(Math.Ceiling((targetForm.DeviceDpi / 96.0R) * 3.0R)))
        ' ClientRectangle starts at 0,0, the same coordinate space as a child's Bounds, so the two
        ' can be intersected directly.
        Dim parentClient As Rectangle = parent.ClientRectangle

        For Each childControl As Control In parent.Controls
            Dim button As Button = TryCast(childControl, Button)
            If button Is Nothing OrElse button.IsDisposed OrElse Not button.Visible OrElse button.Dock <> DockStyle.None Then
                Continue For
            End If

            Dim buttonName As String = If(String.IsNullOrWhiteSpace(button.Name), button.Text, button.Name)
            ' Empty buttons are reported here and skipped, so they are not also reported as lying
            ' outside the viewport.
            If button.Width <= 0 OrElse button.Height <= 0 Then
                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, buttonName, "Visible push button has a zero-sized runtime bounds."))
                Continue For
            End If

            Dim visible As Rectangle = Rectangle.Intersect(parentClient, button.Bounds)
            If visible.Width <= 0 OrElse visible.Height <= 0 Then
                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, buttonName, "Visible push button is fully outside its non-scrollable parent viewport."))
                Continue For
            End If

            ' With a 100-pixel-wide button at 96 DPI, 94 visible pixels plus 3 is less than 100,
            ' so it is flagged; 97 visible pixels pass.
            If visible.Width + tolerance < button.Width OrElse visible.Height + tolerance < button.Height Then
                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, buttonName, "Visible push button is partially clipped by its non-scrollable parent viewport."))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hidden or disposed children skip their own checks but are still recursed into; Visible reads
    ''' False when any ancestor is hidden, so their descendants are mostly skipped as well.
    ''' </summary>
    Private Shared Sub AuditControls(targetForm As Form, parent As Control, issues As List(Of DesignerHealthIssue))
        AuditSiblingButtonGeometry(targetForm, parent, issues)
        AuditButtonOcclusion(targetForm, parent, issues)
        AuditButtonViewport(targetForm, parent, issues)

        For Each childControl As Control In parent.Controls
            If childControl.IsDisposed OrElse Not childControl.Visible Then
                If childControl.HasChildren Then
                    AuditControls(targetForm, childControl, issues)
                End If
                Continue For
            End If

            Dim formName As String = If(String.IsNullOrWhiteSpace(targetForm.Name), targetForm.GetType().Name, targetForm.Name)
            Dim controlName As String = If(String.IsNullOrWhiteSpace(childControl.Name), childControl.GetType().Name, childControl.Name)
            Dim parentClient As Rectangle = parent.ClientRectangle
            ' The slack is 4 pixels at 96 DPI and scales up; for example, 192 DPI gives 8.
            Dim tolerance As Integer = Math.Max(4, CInt(Math.Ceiling((targetForm.DeviceDpi / 96.0R) * 4.0R)))

            ' Docked controls are sized by their parent and are not checked. Overflowing the right
            ' edge is always an error, while overflowing the bottom is only a warning, and only
            ' when the parent cannot scroll.
            If childControl.Dock = DockStyle.None Then
                If childControl.Right > parentClient.Right + tolerance Then
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, controlName, "Control extends beyond the parent's right edge."))
                End If
                If childControl.Bottom > parentClient.Bottom + tolerance Then
                    Dim sc As ScrollableControl = TryCast(parent, ScrollableControl)
                    If sc Is Nothing OrElse Not sc.AutoScroll Then
                        issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Warning, formName, controlName, "Control extends below a non-scrollable parent."))
                    End If
                End If
            End If

            Dim flowLayout As FlowLayoutPanel = TryCast(childControl, FlowLayoutPanel)
            If flowLayout IsNot Nothing Then
                ' Only horizontal flows without wrapping are flagged; top-down and bottom-up flows
                ' pass.
                If (flowLayout.FlowDirection = FlowDirection.LeftToRight OrElse flowLayout.FlowDirection = FlowDirection.RightToLeft) AndAlso Not flowLayout.WrapContents Then
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, controlName, "Horizontal action flow does not wrap and can clip buttons."))
                End If
            End If

            Dim tabs As TabControl = TryCast(childControl, TabControl)
            ' Exactly four pages is allowed; a fifth page on a single-line strip triggers the
            ' warning.
            If tabs IsNot Nothing AndAlso tabs.TabCount > 4 AndAlso Not tabs.Multiline Then
                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Warning, formName, controlName, "Tab strip has more than four pages but multiline tabs are disabled."))
            End If

            Dim button As Button = TryCast(childControl, Button)
            ' Heights 1 to 31 give an Information issue; zero height is excluded here, and an
            ' undocked zero-size button is reported by AuditButtonViewport instead.
            If button IsNot Nothing AndAlso button.Height > 0 AndAlso button.Height < 32 Then
                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Information, formName, controlName, "Button hit target is below the 32px runtime minimum."))
            End If
            If button IsNot Nothing Then
                ' This applies only when the button sits directly in a TableLayoutPanel that has
                ' row styles, and the row-range test skips positions with no matching style.
                Dim tableParent As TableLayoutPanel = TryCast(childControl.Parent, TableLayoutPanel)
                If tableParent IsNot Nothing AndAlso tableParent.RowStyles.Count > 0 Then
                    Dim position As TableLayoutPanelCellPosition = tableParent.GetPositionFromControl(button)
                    If position.Row >= 0 AndAlso position.Row < tableParent.RowStyles.Count Then
                        Dim rowStyle As RowStyle = tableParent.RowStyles(position.Row)
                        If rowStyle.SizeType = SizeType.Absolute Then
                            ' For an Absolute row of 40 and a 36-pixel button with 3-pixel top and
                            ' bottom margins, 42 is required and 41 is less than 42, so it is an
                            ' error; a row of 41 passes.
                            Dim required As Integer = button.Height + button.Margin.Vertical
                            If rowStyle.Height + 1.0F < required Then
                                issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, controlName, "TableLayoutPanel row is shorter than the final button height plus margins."))
                            End If
                        End If
                    End If
                End If
            End If

            Dim label As Label = TryCast(childControl, Label)
            If label IsNot Nothing AndAlso Not label.AutoSize AndAlso Not String.IsNullOrWhiteSpace(label.Text) Then
                ' The preferred height is measured at the label's current width, with at least 80
                ' pixels proposed, and labels that use AutoEllipsis are exempt.
                Dim requiredHeight As Integer = label.GetPreferredSize(New Size(Math.Max(80, label.Width), 0)).Height
                If requiredHeight > label.Height + tolerance AndAlso Not label.AutoEllipsis Then
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.Warning, formName, controlName, "Label may clip wrapped/header text at the active DPI."))
                End If
            End If

            Dim split As SplitContainer = TryCast(childControl, SplitContainer)
            If split IsNot Nothing AndAlso split.ClientSize.Width > 0 AndAlso split.ClientSize.Height > 0 Then
                ' The size along the split is the width for vertical orientation. For example,
                ' with a width of 500, Panel2MinSize 25 and SplitterWidth 4, the distance must lie
                ' between Panel1MinSize and 471. A container too small for both minimums is not
                ' reported.
                Dim sizeAlongSplit As Integer = If(split.Orientation = Orientation.Vertical, split.ClientSize.Width, split.ClientSize.Height)
                Dim maxSafeDistance As Integer = sizeAlongSplit - split.Panel2MinSize - split.SplitterWidth
                If maxSafeDistance >= split.Panel1MinSize AndAlso (split.SplitterDistance < split.Panel1MinSize OrElse split.SplitterDistance > maxSafeDistance) Then
                    issues.Add(New DesignerHealthIssue(DesignerHealthSeverity.ErrorIssue, formName, controlName, "SplitContainer distance is outside its safe runtime range."))
                End If
            End If

            ' Recursion is depth-first, so a child's descendants are audited before its next
            ' sibling.
            If childControl.HasChildren Then
                AuditControls(targetForm, childControl, issues)
            End If
        Next
    End Sub
End Class

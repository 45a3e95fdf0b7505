''' <summary>
''' Audits the application's open forms for designer problems and shows the result as a sorted issue
''' list, a summary line and a text report. Each refresh fetches issues from DesignerHealthService,
''' keeps their formatted report in _lastReport, and rebuilds the list and summary from the same
''' issue set. The first audit runs when the form is shown. Repair fixes the open forms, reflows
''' this form and then re-audits, so the display reflects the repaired state.
''' </summary>
Public Class DesignerMasterCenterForm
    Private _lastReport As String = String.Empty

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        RefreshAudit()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshAudit()
    End Sub

    Private Sub btnRepair_Click(sender As Object, e As EventArgs) Handles btnRepair.Click
        DesignerHealthService.RepairOpenForms()
        AdaptiveResolutionService.ReflowNow(Me, True)
        RefreshAudit()
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        ' A blank report means no audit has filled it yet, so one runs first to give the clipboard
        ' current text.
        If String.IsNullOrWhiteSpace(_lastReport) Then RefreshAudit()
        Try
            Clipboard.SetText(_lastReport)
            lblSummary.Text = "Designer preflight report copied to the clipboard."
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Copy Designer Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub RefreshAudit()
        Dim issues = DesignerHealthService.AuditOpenForms()
        _lastReport = DesignerHealthService.FormatReport(issues)

        ' EndUpdate sits in Finally so list redrawing resumes even if filling the list throws.
        lstIssues.BeginUpdate()
        Try
            lstIssues.Items.Clear()
            ' Issues appear with the highest Severity value first, then alphabetically by form and
            ' control name.
            For Each issue In issues.OrderByDescending(Function(item) item.Severity).ThenBy(Function(item) item.FormName).ThenBy(Function(item) item.ControlName)
                Dim item As New ListViewItem(issue.Severity.ToString())
                item.SubItems.Add(issue.FormName)
                item.SubItems.Add(issue.ControlName)
                item.SubItems.Add(issue.Message)
                lstIssues.Items.Add(item)
            Next
        Finally
            lstIssues.EndUpdate()
        End Try

        Dim errorCount = Enumerable.Count(issues, Function(issue) issue.Severity = DesignerHealthSeverity.ErrorIssue)
        Dim warningCount = Enumerable.Count(issues, Function(issue) issue.Severity = DesignerHealthSeverity.Warning)
        ' Any error outweighs warnings: 0 errors and 3 warnings gives PASS WITH WARNINGS, while 1
        ' error and 0 warnings gives ACTION REQUIRED.
        Dim healthLabel = If(errorCount = 0 AndAlso warningCount = 0, "PASS", If(errorCount = 0, "PASS WITH WARNINGS", "ACTION REQUIRED"))
        ' The open-form count includes this form itself.
        lblSummary.Text = healthLabel & "  •  " & Application.OpenForms.Count.ToString(Globalization.CultureInfo.InvariantCulture) & " open forms  •  " & errorCount.ToString(Globalization.CultureInfo.InvariantCulture) & " errors  •  " & warningCount.ToString(Globalization.CultureInfo.InvariantCulture) & " warnings"
        txtReport.Text = _lastReport
    End Sub
End Class

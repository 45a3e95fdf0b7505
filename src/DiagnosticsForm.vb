''' <summary>
''' Shows a diagnostic report passed in at construction and lets the user append live self-test
''' output, save, copy, or open the log folder, with failures reported in error dialogs.
''' </summary>
Public Class DiagnosticsForm
    Inherits CommercialFormBase

    Public Sub New(report As String)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' A null report shows as an empty box.
        txtReport.Text = If(report, String.Empty)
    End Sub

    Private Sub btnSelfTest_Click(sender As Object, e As EventArgs) Handles btnSelfTest.Click
        ' Each click appends another section after a blank line, so repeated self-tests
        ' accumulate.
        txtReport.AppendText(Environment.NewLine & Environment.NewLine & "LIVE SELF-TEST" & Environment.NewLine & DiagnosticsService.RunSelfTest())
    End Sub

    Private Sub btnSaveReport_Click(sender As Object, e As EventArgs) Handles btnSaveReport.Click
        Try
            ' Saves the current box text, including any appended self-test sections.
            Dim path = DiagnosticsService.SaveReport(txtReport.Text)
            MessageBox.Show(Me, "Diagnostic report saved:" & Environment.NewLine & path, "Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        ' Clipboard.SetText rejects empty text, so blank reports are skipped.
        If Not String.IsNullOrWhiteSpace(txtReport.Text) Then Clipboard.SetText(txtReport.Text)
    End Sub

    Private Sub btnOpenLogs_Click(sender As Object, e As EventArgs) Handles btnOpenLogs.Click
        Try
            ' Errors from either call become a dialog instead of escaping the click handler.
            AppPaths.EnsureCreated()
            ShellLauncher.Open(AppPaths.LogDirectory)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class

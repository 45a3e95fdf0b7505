' The form runs a commercial preflight analysis of a project document, shows its score, summary
' and findings, and uses that result to allow or block building a package. The constructor stores
' the document and its dirty flag, wires the four buttons, and runs the analysis once, so a report
' is displayed before any button is used. Copy, save and build all read the shared _report field,
' which means they act on the latest analysis rather than on later edits to the document. Package
' building is blocked both by disabling its button and by a second error check inside its handler.
Imports System.Globalization
Imports System.IO
Imports System.Text

Partial Public Class CommercialReleaseCenterForm
    Inherits CommercialFormBase
    Private ReadOnly _document As ProjectDocument
    Private ReadOnly _isDirty As Boolean
    ''' <summary>
    ''' Holds the most recent analysis result and is replaced each time RunPreflight runs.
    ''' </summary>
    Private _report As CommercialPreflightReport

    Public Sub New(ByVal document As ProjectDocument, ByVal isDirty As Boolean)
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        _document = document
        _isDirty = isDirty
        _report = New CommercialPreflightReport()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        AddHandler btnRun.Click, AddressOf Run_Click
        AddHandler btnCopy.Click, AddressOf Copy_Click
        AddHandler btnSaveReport.Click, AddressOf SaveReport_Click
        AddHandler btnBuildPackage.Click, AddressOf BuildPackage_Click
        ' This call comes after InitializeComponent and the handler wiring because RunPreflight
        ' writes into the form's controls.
        RunPreflight()
    End Sub

    Private Sub Run_Click(ByVal sender As Object, ByVal e As EventArgs)
        RunPreflight()
    End Sub

    Private Sub RunPreflight()
        _report = CommercialPreflightService.Analyze(_document, _isDirty)
        lblScore.Text = "COMMERCIAL PREFLIGHT  " & _report.Score.ToString(CultureInfo.InvariantCulture) & " / 100"
        lblSummary.Text = _report.Summary
        ' A ProgressBar throws if Value falls outside Minimum..Maximum, so the score is clamped.
        ' For example, a score of 120 with a maximum of 100 is shown as 100.
        progressScore.Value = Math.Clamp(_report.Score, progressScore.Minimum, progressScore.Maximum)

        ' Updates are suspended while the rows are rebuilt, and the Finally block resumes them
        ' even if adding a row throws.
        listChecks.BeginUpdate()
        Try
            listChecks.Items.Clear()
            For Each finding As CommercialPreflightFinding In _report.Findings
                Dim row As New ListViewItem(finding.Severity.ToString().ToUpperInvariant())
                row.SubItems.Add(finding.CheckName)
                row.SubItems.Add(finding.Details)
                ' Each row keeps a reference to its source finding.
                row.Tag = finding
                listChecks.Items.Add(row)
            Next
        Finally
            listChecks.EndUpdate()
        End Try

        ' Only errors block packaging. A report with warnings but no errors still enables the
        ' button.
        btnBuildPackage.Enabled = _report.ErrorCount = 0
        lblReleaseState.Text = If(_report.ErrorCount = 0,
                                  "PACKAGE READY • review warnings before distribution",
                                  "BLOCKED • resolve preflight errors before package creation")
    End Sub

    Private Sub Copy_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Clipboard access can fail, so a failure is reported as a warning instead of escaping
            ' the handler.
            Clipboard.SetText(_report.ToText())
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Commercial Preflight", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub SaveReport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dialog As New SaveFileDialog()
            dialog.Filter = "Text report (*.txt)|*.txt"
            ' The suggested name is derived from the document name after it passes through
            ' SafeFileName.
            dialog.FileName = ExportService.SafeFileName(_document.Name) & "_commercial_preflight.txt"
            dialog.Title = "Save Commercial Preflight Report"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                File.WriteAllText(dialog.FileName, _report.ToText(), Encoding.UTF8)
                lblReleaseState.Text = "REPORT SAVED • " & Path.GetFileName(dialog.FileName)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Save Preflight Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub BuildPackage_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Rechecks the error count even though the button is normally disabled when errors exist.
        If _report.ErrorCount > 0 Then
            MessageBox.Show(Me, "Resolve the release-blocking preflight errors before building a commercial package.", "Commercial Package", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Using dialog As New FolderBrowserDialog()
            dialog.Description = "Choose the parent folder for the commercial package."
            dialog.ShowNewFolderButton = True
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return

            Try
                ' The Finally block restores the default cursor whether the build succeeds or
                ' throws.
                Cursor = Cursors.WaitCursor
                ' The build receives the current report and both checkbox states. The returned
                ' string is shown to the user as the created package location.
                Dim output As String = CommercialPackageService.BuildPackage(
                    _document, dialog.SelectedPath, _report, "V929000000.9290.0", chkVisibleLayers.Checked, chkWebPack.Checked)
                lblReleaseState.Text = "PACKAGE CREATED • " & output
                MessageBox.Show(Me, "Commercial package created:" & Environment.NewLine & output, "Commercial Package", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Commercial Package", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub
End Class

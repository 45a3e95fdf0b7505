Imports System.Globalization

''' <summary>
''' Shows ProjectHealthService's report on the in-memory document; it changes nothing.
''' </summary>
Partial Public Class ProjectHealthForm
    Inherits CommercialFormBase

    Public Sub New(document As ProjectDocument)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        Dim report = ProjectHealthService.Analyze(document)
        lblScore.Text = "Health score: " & report.Score.ToString(CultureInfo.InvariantCulture) & " / 100"
        ' The score is clamped to 0–100 before it reaches the bar, which matches the "/ 100" scale
        ' shown in the label above.
        prgScore.Value = Math.Clamp(report.Score, 0, 100)
        lblSummary.Text = report.Summary
        lstFindings.Items.AddRange(report.Findings.Cast(Of Object)().ToArray())
        ' Bytes are divided by 1024 × 1024 and shown with one decimal place; for example,
        ' 5,242,880 bytes shows as "5.0 MB".
        lblMemory.Text = "Estimated layer memory: " & (report.EstimatedLayerMemoryBytes / (1024.0 * 1024.0)).ToString("0.0", CultureInfo.InvariantCulture) & " MB"
    End Sub
End Class

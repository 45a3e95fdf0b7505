''' <summary>
''' Holds the results of a preflight check: each finding has a severity, check name and details. The
''' report adds a score starting at 100, a summary, and error and warning counts recomputed from the
''' list on each read. ToText renders a header followed by one line per finding.
''' </summary>
Public NotInheritable Class CommercialPreflightFinding
    Public Property Severity As CommercialPreflightSeverity
    Public Property CheckName As String = String.Empty
    Public Property Details As String = String.Empty
End Class

Public NotInheritable Class CommercialPreflightReport
    Public Property Score As Integer = 100
    Public Property Summary As String = String.Empty
    ''' <summary>
    ''' The reference is read-only but the list is not: callers add findings directly, and the
    ''' counts follow.
    ''' </summary>
    Public ReadOnly Property Findings As New List(Of CommercialPreflightFinding)

    Public ReadOnly Property ErrorCount As Integer
        Get
            Dim total = 0
            For Each finding In Findings
                If finding.Severity = CommercialPreflightSeverity.Error Then total += 1
            Next

            Return total
        End Get
    End Property

    Public ReadOnly Property WarningCount As Integer
        Get
            Dim total = 0
            For Each finding In Findings
                If finding.Severity = CommercialPreflightSeverity.Warning Then total += 1
            Next

            Return total
        End Get
    End Property

    Public Function ToText() As String
        ' Numbers use invariant culture so the text reads the same under any locale.
        Dim lines As New List(Of String) From {
            "SOLVEFEN — COMMERCIAL PREFLIGHT",
            Summary,
            "Score: " & Score.ToString(System.Globalization.CultureInfo.InvariantCulture) & "/100",
            "Errors: " & ErrorCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & "  Warnings: " & WarningCount.ToString(System.Globalization.CultureInfo.InvariantCulture),
            String.Empty
        }

        For Each finding In Findings
            lines.Add("[" & finding.Severity.ToString().ToUpperInvariant() & "] " & finding.CheckName & " — " & finding.Details)
        Next

        Return String.Join(Environment.NewLine, lines)
    End Function
End Class

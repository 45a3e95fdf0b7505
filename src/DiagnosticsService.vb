' Assembles a plain-text diagnostics report and runs a series of self checks. BuildReport writes
' runtime and OS facts and the AppPaths folders. It then summarises the optional document and
' settings and appends the text returned by RunSelfTest. RunSelfTest does not depend on any open
' document: it probes the file system, saves a throwaway project through ProjectFileService,
' reloads it and deletes its temporary files. SaveReport only stores a finished report string, so
' callers build the report first and then pass it in.
Imports System.Globalization
Public NotInheritable Class DiagnosticsService
    ''' <summary>
    ''' The private constructor prevents instances; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Either argument may be Nothing: a missing document prints "Document: none", and missing
    ''' settings omit that section, though its blank separator line is still written. Numbers are
    ''' formatted with InvariantCulture, so the report reads the same under any locale.
    ''' </summary>
    Public Shared Function BuildReport(document As ProjectDocument, settings As StudioSettings) As String
        Dim builder As New System.Text.StringBuilder()
        builder.AppendLine("SolveFen V929000000.9290.0 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL")
        builder.AppendLine("Generated: " & DateTimeOffset.Now.ToString("u", CultureInfo.InvariantCulture))
        builder.AppendLine(New String("="c, 72))
        builder.AppendLine("Runtime: " & Environment.Version.ToString())
        builder.AppendLine("OS: " & Environment.OSVersion.ToString())
        builder.AppendLine("64-bit process: " & Environment.Is64BitProcess.ToString(CultureInfo.InvariantCulture))
        builder.AppendLine("Processors: " & Environment.ProcessorCount.ToString(CultureInfo.InvariantCulture))
        ' Integer division truncates to whole mebibytes; for example, 157,286,400 bytes gives 150
        ' MB.
        builder.AppendLine("Working set: " & (Environment.WorkingSet \ (1024L * 1024L)).ToString(CultureInfo.InvariantCulture) & " MB")
        builder.AppendLine("AppData: " & AppPaths.AppDataDirectory)
        builder.AppendLine("Autosave: " & AppPaths.AutosaveDirectory)
        builder.AppendLine("Logs: " & AppPaths.LogDirectory)
        builder.AppendLine("Reports: " & AppPaths.ReportsDirectory)
        builder.AppendLine()

        If document Is Nothing Then
            builder.AppendLine("Document: none")
        Else
            builder.AppendLine("Document: " & document.Name)
            builder.AppendLine("Canvas: " & document.CanvasSize.Width.ToString(CultureInfo.InvariantCulture) & " x " & document.CanvasSize.Height.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Layers: " & document.Layers.Count.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Active layer: " & If(document.ActiveLayer Is Nothing, "none", document.ActiveLayer.Name))
            builder.AppendLine("Project path: " & If(String.IsNullOrWhiteSpace(document.FilePath), "unsaved", document.FilePath))
        End If

        builder.AppendLine()
        If settings IsNot Nothing Then
            builder.AppendLine("Autosave enabled: " & settings.AutosaveEnabled.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Autosave minutes: " & settings.AutosaveMinutes.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("History depth: " & settings.HistoryDepth.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Snapshot depth: " & settings.SnapshotDepth.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Recovery startup prompt: " & settings.OpenRecoveryCenterOnStartup.ToString(CultureInfo.InvariantCulture))
            builder.AppendLine("Recent project entries: " & settings.RecentProjects.Count.ToString(CultureInfo.InvariantCulture))
        End If

        builder.AppendLine()
        builder.AppendLine("SELF TEST")
        ' The self-test runs again each time a report is built, so building a report also writes
        ' and deletes temporary files in the reports folder.
        builder.AppendLine(RunSelfTest())
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Each check adds one line prefixed PASS, WARN or FAIL, and only FAIL lines increment
    ''' failures, so a missing manual never makes the result fail. The checks run in sequence, and a
    ''' failing check does not stop the later ones.
    ''' </summary>
    Public Shared Function RunSelfTest() As String
        Dim failures As Integer
        Dim lines As New List(Of String)()

        Try
            AppPaths.EnsureCreated()
            lines.Add("PASS  Application data directories available")
        Catch ex As Exception
            failures += 1
            lines.Add("FAIL  Application data directories: " & ex.Message)
        End Try

        Dim manualPath = IO.Path.Combine(AppContext.BaseDirectory, "Documentation", "USER_MANUAL.md")
        If IO.File.Exists(manualPath) Then
            lines.Add("PASS  User manual deployed")
        Else
            lines.Add("WARN  User manual not beside current executable")
        End If

        If IO.File.Exists(Application.ExecutablePath) Then
            lines.Add("PASS  Executable path resolves")
        Else
            failures += 1
            lines.Add("FAIL  Executable path does not resolve")
        End If

        Try
            ' A GUID in "N" form makes the probe name unique, so it cannot collide with an
            ' existing report. If either the write or the delete throws, the directory is reported
            ' as not writable.
            Dim probe = IO.Path.Combine(AppPaths.ReportsDirectory, ".write-test-" & Guid.NewGuid().ToString("N"))
            IO.File.WriteAllText(probe, "ok")
            IO.File.Delete(probe)
            lines.Add("PASS  Reports directory is writable")
        Catch ex As Exception
            failures += 1
            lines.Add("FAIL  Reports directory write test: " & ex.Message)
        End Try

        ' The path starts empty so the Finally block can tell whether a path was assigned before
        ' it tries to delete anything.
        Dim roundTripPath As String = String.Empty
        Try
            roundTripPath = IO.Path.Combine(AppPaths.ReportsDirectory, ".project-roundtrip-" & Guid.NewGuid().ToString("N") & ".zdps")
            Dim projects As New ProjectFileService()
            ' The document is saved and disposed before Load runs. The loaded copy is compared
            ' against the same literal values set here, so changing a value on one side requires
            ' changing it on the other.
            Using document = ProjectDocument.CreateBlank("SelfTest", 16I, 16I, Color.Transparent)
                If document.ActiveLayer Is Nothing Then Throw New IO.InvalidDataException("Self-test document did not create an active layer.")
                document.ActiveLayer.LabelColorArgb = Color.Cyan.ToArgb()
                document.ActiveLayer.Notes = "V929000000 metadata round-trip"
                document.ActiveLayer.Tags = "selftest, titan"
                document.NamedSelections.Add(New NamedSelection() With {.Name = "Self Test Selection", .Bounds = New Rectangle(2I, 3I, 8I, 7I)})
                projects.Save(document, roundTripPath, False)
            End Using
            Using loaded = projects.Load(roundTripPath)
                ' Only the canvas size and the presence of at least one layer are checked here,
                ' not an exact layer count.
                If loaded.CanvasSize.Width <> 16 OrElse loaded.CanvasSize.Height <> 16 OrElse loaded.Layers.Count < 1 Then
                    Throw New IO.InvalidDataException("The native project round-trip returned unexpected document metadata.")
                End If
                If loaded.ActiveLayer Is Nothing OrElse
                   loaded.ActiveLayer.LabelColorArgb <> Color.Cyan.ToArgb() OrElse
                   Not String.Equals(loaded.ActiveLayer.Notes, "V929000000 metadata round-trip", StringComparison.Ordinal) OrElse
                   Not String.Equals(loaded.ActiveLayer.Tags, "selftest, titan", StringComparison.Ordinal) Then
                    Throw New IO.InvalidDataException("ZDPS v8 layer metadata did not survive the native project round-trip.")
                End If
                ' Rectangle inequality compares both location and size, so the selection must come
                ' back exactly as (2, 3, 8, 7).
                If loaded.NamedSelections.Count <> 1 OrElse loaded.NamedSelections(0).Bounds <> New Rectangle(2I, 3I, 8I, 7I) Then
                    Throw New IO.InvalidDataException("ZDPS v8 named selections did not survive the native project round-trip.")
                End If
            End Using
            lines.Add("PASS  Native .zdps save/load round-trip")
        Catch ex As Exception
            failures += 1
            lines.Add("FAIL  Native .zdps save/load round-trip: " & ex.Message)
        Finally
            ' Cleanup runs whether the round-trip passed or failed. A delete error is swallowed so
            ' it cannot replace the check's own result line.
            If Not String.IsNullOrWhiteSpace(roundTripPath) AndAlso IO.File.Exists(roundTripPath) Then
                Try
                    IO.File.Delete(roundTripPath)
                Catch
                End Try
            End If
        End Try

        ' For example, two FAIL checks produce "RESULT  2 blocking self-test failure(s)".
        lines.Add(If(failures = 0, "RESULT  Core runtime self-test passed", "RESULT  " & failures.ToString(CultureInfo.InvariantCulture) & " blocking self-test failure(s)"))
        Return String.Join(Environment.NewLine, lines)
    End Function

    ''' <summary>
    ''' Ensures the folder exists, then writes the report under a name stamped to the second in
    ''' local time. A second save within the same second overwrites the first, because WriteAllText
    ''' replaces existing files. Returns the full path that was written.
    ''' </summary>
    Public Shared Function SaveReport(report As String) As String
        AppPaths.EnsureCreated()
        Dim fileName = "Dravoto-Diagnostics-" & DateTime.Now.ToString("yyyyMMdd-HHmmss", CultureInfo.InvariantCulture) & ".txt"
        Dim target = IO.Path.Combine(AppPaths.ReportsDirectory, fileName)
        IO.File.WriteAllText(target, report)
        Return target
    End Function
End Class

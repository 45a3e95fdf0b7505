' Holds the studio's user preferences and stores them as indented JSON in the settings file.
' SettingsService.Load reads and deserializes that file, then calls Normalize, which runs every
' schema migration step newer than the stored SettingsSchemaVersion and then clamps all numeric
' settings and tidies the recent-project list. Save calls Normalize before serializing, so the
' file it writes holds clamped values stamped with version 44. It writes to a uniquely named
' temporary file, then swaps or moves that file into place. Load turns any failure into fresh
' defaults, while Save lets write errors reach its caller.
Imports System.IO
Imports System.Text.Json

''' <summary>
''' Plain mutable preference bag; the JSON serializer fills it through the public property setters,
''' and Normalize is the only logic it carries.
''' </summary>
Public NotInheritable Class StudioSettings
    ''' <summary>
    ''' Stays 0 for a freshly constructed instance and for JSON that lacks this property, so
    ''' Normalize then runs every migration block. Traced from the defaults, ToolRailWidth 360 ends
    ''' at 360 and InspectorWidth 520 ends at 470 (520, 660, 560, 520, 460, 560, 600, 420, 440,
    ''' 470).
    ''' </summary>
    Public Property SettingsSchemaVersion As Integer = 0

    Public Property AutosaveEnabled As Boolean = True
    Public Property AutosaveMinutes As Integer = 3
    Public Property HistoryDepth As Integer = 40
    Public Property SnapshotDepth As Integer = 12
    Public Property DefaultWidth As Integer = 1920
    Public Property DefaultHeight As Integer = 1080
    Public Property Checkerboard As Boolean = True
    Public Property ShowGrid As Boolean = False
    Public Property GridSize As Integer = 32
    Public Property SnapToGrid As Boolean = False
    Public Property ShowCenterGuides As Boolean = True
    Public Property StartMaximized As Boolean = True
    Public Property OpenRecoveryCenterOnStartup As Boolean = True

    Public Property InterfaceScalePercent As Integer = 100
    Public Property ToolRailWidth As Integer = 360
    Public Property InspectorWidth As Integer = 520
    Public Property CompactToolbar As Boolean = False
    Public Property ShowAmbientArtwork As Boolean = True
    Public Property ShowFuturisticFrame As Boolean = True
    Public Property ReducedMotion As Boolean = False
    Public Property ShowRuleOfThirds As Boolean = False
    Public Property ShowGoldenRatioGuides As Boolean = False

    Public Property BrushSize As Integer = 18
    Public Property BrushOpacity As Integer = 100
    Public Property BrushHardness As Integer = 85
    Public Property BrushSpacing As Integer = 18
    ''' <summary>
    ''' Deserialization can set this to Nothing when the JSON holds null, and Normalize handles that
    ''' case.
    ''' </summary>
    Public Property RecentProjects As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Migration blocks are checked in ascending order. Each runs only when the stored version is
    ''' below its target, then stamps that target, so later blocks see earlier results. A second
    ''' call finds version 44, skips every block and only applies the final clamps and the
    ''' recent-list cleanup.
    ''' </summary>
    Public Sub Normalize()
        ' Migrate older builds that used the original narrow side rails.
        If SettingsSchemaVersion < 2 Then
            If ToolRailWidth <= 260 Then ToolRailWidth = 320
            If InspectorWidth <= 500 Then InspectorWidth = 620
            SettingsSchemaVersion = 2
        End If
        If SettingsSchemaVersion < 3 Then
            If ToolRailWidth <= 330 Then ToolRailWidth = 340
            If InspectorWidth <= 640 Then InspectorWidth = 660
            If BrushSize <= 0 Then BrushSize = 18
            ' Clamped rather than reset, so 0 becomes 1 and 250 becomes 100.
            BrushOpacity = Math.Clamp(BrushOpacity, 1, 100)
            If BrushHardness <= 0 Then BrushHardness = 85
            If BrushSpacing <= 0 Then BrushSpacing = 18
            SettingsSchemaVersion = 3
        End If
        If SettingsSchemaVersion < 4 Then
            ' Range checks like this remap any width inside the band to one value, so 335 and 350
            ' both become 310.
            If ToolRailWidth >= 330 AndAlso ToolRailWidth <= 350 Then ToolRailWidth = 310
            If InspectorWidth >= 640 AndAlso InspectorWidth <= 680 Then InspectorWidth = 560
            SettingsSchemaVersion = 4
        End If
        If SettingsSchemaVersion < 5 Then
            If ToolRailWidth >= 300 AndAlso ToolRailWidth <= 360 Then ToolRailWidth = 300
            If InspectorWidth >= 520 AndAlso InspectorWidth <= 700 Then InspectorWidth = 520
            SettingsSchemaVersion = 5
        End If
        If SettingsSchemaVersion < 6 Then
            If ToolRailWidth >= 280 AndAlso ToolRailWidth <= 330 Then ToolRailWidth = 270
            If InspectorWidth >= 500 AndAlso InspectorWidth <= 580 Then InspectorWidth = 460
            SettingsSchemaVersion = 6
        End If
        If SettingsSchemaVersion < 7 Then
            If ToolRailWidth >= 240 AndAlso ToolRailWidth <= 300 Then ToolRailWidth = 320
            If InspectorWidth >= 400 AndAlso InspectorWidth <= 520 Then InspectorWidth = 560
            SettingsSchemaVersion = 7
        End If
        If SettingsSchemaVersion < 8 Then
            If ToolRailWidth <= 320 Then ToolRailWidth = 330
            If InspectorWidth <= 560 Then InspectorWidth = 600
            SettingsSchemaVersion = 8
        End If
        If SettingsSchemaVersion < 9 Then
            If ToolRailWidth >= 300 AndAlso ToolRailWidth <= 380 Then ToolRailWidth = 250
            If InspectorWidth >= 540 AndAlso InspectorWidth <= 680 Then InspectorWidth = 420
            SettingsSchemaVersion = 9
        End If
        If SettingsSchemaVersion < 10 Then
            ' Only widths above the bound are reset; small values are left for the next block's
            ' lower bound.
            If ToolRailWidth > 360 Then ToolRailWidth = 250
            If InspectorWidth > 560 Then InspectorWidth = 420
            SettingsSchemaVersion = 10
        End If
        If SettingsSchemaVersion < 11 Then
            If ToolRailWidth < 180 OrElse ToolRailWidth > 420 Then ToolRailWidth = 250
            If InspectorWidth < 280 OrElse InspectorWidth > 620 Then InspectorWidth = 420
            SettingsSchemaVersion = 11
        End If
        ' No steps exist for versions 12 to 19, so a file stamped with any of those runs this
        ' block next.
        If SettingsSchemaVersion < 20 Then
            If ToolRailWidth < 180 OrElse ToolRailWidth > 420 Then ToolRailWidth = 250
            If InspectorWidth < 280 OrElse InspectorWidth > 620 Then InspectorWidth = 420
            SettingsSchemaVersion = 20
        End If
        If SettingsSchemaVersion < 21 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            If ToolRailWidth < 180 OrElse ToolRailWidth > 420 Then ToolRailWidth = 250
            If InspectorWidth < 280 OrElse InspectorWidth > 620 Then InspectorWidth = 420
            SettingsSchemaVersion = 21
        End If
        ' From here out-of-range widths are clamped to the nearest bound instead of reset, so a
        ' rail of 450 becomes 420 rather than 250.
        If SettingsSchemaVersion < 22 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 280, 620)
            SettingsSchemaVersion = 22
        End If
        If SettingsSchemaVersion < 23 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 280, 620)
            SettingsSchemaVersion = 23
        End If
        If SettingsSchemaVersion < 24 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 280, 620)
            SettingsSchemaVersion = 24
        End If
        If SettingsSchemaVersion < 25 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 280, 620)
            SettingsSchemaVersion = 25
        End If
        If SettingsSchemaVersion < 26 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 280, 620)
            SettingsSchemaVersion = 26
        End If
        If SettingsSchemaVersion < 27 Then
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 27
        End If
        If SettingsSchemaVersion < 28 Then
            ' Exact-value checks move only a width that equals the old value; 421 is left alone
            ' and only clamped.
            If InspectorWidth = 420 Then InspectorWidth = 440
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 28
        End If
        If SettingsSchemaVersion < 29 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 29
        End If
        If SettingsSchemaVersion < 30 Then
            If ToolRailWidth = 250 Then ToolRailWidth = 270
            If InspectorWidth = 440 Then InspectorWidth = 470
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 30
        End If
        If SettingsSchemaVersion < 31 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 31
        End If
        If SettingsSchemaVersion < 32 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 620)
            SettingsSchemaVersion = 32
        End If
        If SettingsSchemaVersion < 33 Then
            If ToolRailWidth = 270 Then ToolRailWidth = 280
            If InspectorWidth = 500 Then InspectorWidth = 540
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            ' The inspector bounds change here, so a width already squeezed to 620 by an earlier
            ' block keeps that value. For example, 900 stamped at version 30 becomes 620 in block
            ' 31, then 680 in block 38 and 520 in block 40.
            InspectorWidth = Math.Clamp(InspectorWidth, 360, 740)
            SettingsSchemaVersion = 33
        End If
        If SettingsSchemaVersion < 34 Then
            If ToolRailWidth = 280 Then ToolRailWidth = 290
            If InspectorWidth = 540 Then InspectorWidth = 560
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 420)
            InspectorWidth = Math.Clamp(InspectorWidth, 360, 740)
            SettingsSchemaVersion = 34
        End If
        If SettingsSchemaVersion < 35 Then
            If ToolRailWidth = 290 Then ToolRailWidth = 300
            If InspectorWidth = 560 Then InspectorWidth = 590
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 180, 440)
            InspectorWidth = Math.Clamp(InspectorWidth, 360, 820)
            SettingsSchemaVersion = 35
        End If
        If SettingsSchemaVersion < 36 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ' These bounds are wider than those of the blocks before and after them, so a value
            ' clamped earlier is not restored; each block only sees what the previous ones left.
            ToolRailWidth = Math.Clamp(ToolRailWidth, 140, 520)
            InspectorWidth = Math.Clamp(InspectorWidth, 240, 900)
            SettingsSchemaVersion = 36
        End If
        If SettingsSchemaVersion < 37 Then
            If InspectorWidth = 590 Then InspectorWidth = 620
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 37
        End If
        If SettingsSchemaVersion < 38 Then
            If InspectorWidth = 620 Then InspectorWidth = 680
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 38
        End If
        If SettingsSchemaVersion < 39 Then
            If ToolRailWidth = 300 Then ToolRailWidth = 340
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 39
        End If
        If SettingsSchemaVersion < 40 Then
            If ToolRailWidth = 340 Then ToolRailWidth = 360
            If InspectorWidth = 680 Then InspectorWidth = 520
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 40
        End If
        If SettingsSchemaVersion < 41 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 41
        End If
        If SettingsSchemaVersion < 42 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 42
        End If
        If SettingsSchemaVersion < 43 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 43
        End If
        If SettingsSchemaVersion < 44 Then
            InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
            ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
            InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
            SettingsSchemaVersion = 44
        End If
        ' These clamps run on every call whatever the version, so hand-edited values out of range
        ' are corrected even in a file already at version 44. The width bounds match the last
        ' migration block.
        AutosaveMinutes = Math.Clamp(AutosaveMinutes, 1, 60)
        HistoryDepth = Math.Clamp(HistoryDepth, 5, 150)
        SnapshotDepth = Math.Clamp(SnapshotDepth, 1, 40)
        DefaultWidth = Math.Clamp(DefaultWidth, 16, 32768)
        DefaultHeight = Math.Clamp(DefaultHeight, 16, 32768)
        GridSize = Math.Clamp(GridSize, 2, 1024)
        InterfaceScalePercent = Math.Clamp(InterfaceScalePercent, 80, 150)
        ToolRailWidth = Math.Clamp(ToolRailWidth, 160, 560)
        InspectorWidth = Math.Clamp(InspectorWidth, 300, 1100)
        BrushSize = Math.Clamp(BrushSize, 1, 500)
        BrushOpacity = Math.Clamp(BrushOpacity, 1, 100)
        BrushHardness = Math.Clamp(BrushHardness, 1, 100)
        BrushSpacing = Math.Clamp(BrushSpacing, 1, 250)
        ' Builds a new list: blank entries are skipped, each path is made absolute, duplicates are
        ' found case-insensitively with the first one kept, and order is preserved.
        Dim cleanRecent As New List(Of String)()
        If RecentProjects IsNot Nothing Then
            For Each item In RecentProjects
                If String.IsNullOrWhiteSpace(item) Then Continue For
                Try
                    ' GetFullPath throws on malformed paths; the empty Catch drops that entry
                    ' instead of failing the whole normalize.
                    Dim fullPath = Path.GetFullPath(item)
                    If Not cleanRecent.Any(Function(existing) String.Equals(existing, fullPath, StringComparison.OrdinalIgnoreCase)) Then cleanRecent.Add(fullPath)
                Catch
                End Try
                ' Checked after each item, so the list holds at most 12 entries; later items,
                ' including valid ones, are ignored.
                If cleanRecent.Count >= 12 Then Exit For
            Next
        End If
        ' Replaces the list object, so a list reference a caller kept from before the call no
        ' longer reflects the settings.
        RecentProjects = cleanRecent
    End Sub

End Class

Public NotInheritable Class SettingsService
    ''' <summary>
    ''' Shared by Load and Save. Case-insensitive matching lets a file written with different
    ''' property-name casing still bind, and indented output keeps the file readable by hand.
    ''' </summary>
    Private Shared ReadOnly JsonOptions As New JsonSerializerOptions() With {
        .WriteIndented = True,
        .PropertyNameCaseInsensitive = True
    }

    ''' <summary>
    ''' Never throws. A missing file yields defaults without Normalize, so that instance stays at
    ''' version 0 until Save migrates it.
    ''' </summary>
    Public Function Load() As StudioSettings
        Try
            AppPaths.EnsureCreated()
            If Not File.Exists(AppPaths.SettingsFile) Then
                Return New StudioSettings()
            End If

            ' ReadAllText and Deserialize both throw on unreadable files or malformed JSON; the
            ' Catch below turns either into defaults.
            Dim loaded = JsonSerializer.Deserialize(Of StudioSettings)(File.ReadAllText(AppPaths.SettingsFile), JsonOptions)
            ' A file containing only the JSON literal null deserializes to Nothing, which is
            ' replaced by defaults here.
            Dim settings = If(loaded, New StudioSettings())
            settings.Normalize()
            Return settings
        Catch ex As Exception
            ' The exception is logged and swallowed, so callers cannot tell a corrupt file from a
            ' missing one.
            AppLogger.LogException("Settings load failed; defaults restored", ex)
            Return New StudioSettings()
        End Try
    End Function

    ''' <summary>
    ''' Normalize mutates the caller's object in place, so after saving, the caller holds the same
    ''' clamped and migrated values that were written.
    ''' </summary>
    Public Sub Save(settings As StudioSettings)
        If settings Is Nothing Then Throw New ArgumentNullException(NameOf(settings))
        settings.Normalize()
        AppPaths.EnsureCreated()
        Dim json = JsonSerializer.Serialize(settings, JsonOptions)
        ' The GUID's "N" format gives 32 hex digits without hyphens. A fresh name per call keeps
        ' two overlapping saves from writing to the same temporary file, and keeping it next to
        ' the settings file places both in the same directory for Replace and Move.
        Dim temporaryFile = AppPaths.SettingsFile & ".tmp-" & Guid.NewGuid().ToString("N")

        Try
            ' The full JSON goes to the temporary file first, so a failure here leaves the
            ' existing settings file untouched.
            File.WriteAllText(temporaryFile, json)

            If File.Exists(AppPaths.SettingsFile) Then
                ' Replace swaps in the new file, because Move throws when the target exists.
                File.Replace(temporaryFile, AppPaths.SettingsFile, Nothing)
            Else
                File.Move(temporaryFile, AppPaths.SettingsFile)
            End If
        Finally
            ' After a successful Replace or Move the temporary file no longer exists, so this
            ' deletes it only when an earlier step failed. Delete errors are swallowed so they
            ' cannot hide the original exception, which still propagates from Save.
            If File.Exists(temporaryFile) Then
                Try
                    File.Delete(temporaryFile)
                Catch
                End Try
            End If
        End Try
    End Sub
End Class

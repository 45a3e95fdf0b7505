''' <summary>
''' Opens a fixed list of windows from the main menu and inspects the placement of each window's
''' controls. Every problem found is gathered into one list, so a single failing run reports all
''' windows at once. Each entry pairs a menu path with the names of controls to check alongside the
''' visible buttons and captioned labels found automatically.
''' </summary>
Public Class LayoutTests
    ''' <summary>
    ''' Opens each window from its menu and checks that its buttons and the controls its job reads
    ''' show whole inside the client area, without covering one another.
    ''' </summary>
    <Fact>
    Public Sub StudioWindowsShowAllTheirControlsAndButtons()
        ' An entry with an empty name array is checked on its buttons and labels alone.
        Dim windows = {
            ({"Image", "Adjustments", "Replace Color Studio..."}, {"pnlSourceColor", "pnlTargetColor", "nudTolerance"}),
            ({"Image", "Crop Preset Studio..."}, {"cboPreset", "cboOrientation", "nudMargin"}),
            ({"Layer", "Layer Organizer Studio..."}, {"cboAction", "chkVisibleOnly", "chkUnlockedOnly", "nudOpacity"}),
            ({"Layer", "Layer Batch Rename Studio..."}, {"cboMode", "txtBaseName", "nudStart", "nudDigits", "chkVisibleOnly", "listPreview"}),
            ({"Layer", "Adaptive Layer Arrange Studio..."}, New String() {}),
            ({"Edit", "Command Palette..."}, {"txtSearch", "lstCommands"}),
            ({"Select", "Refine Selection..."}, {"numAmount", "lblResult"}),
            ({"Help", "About Dravoto Designer"}, New String() {})}
        Using studio = OpenStudio()
            ' Fixing the main window at 1600×1000 gives every run the same starting size.
            studio.Bounds = New Rectangle(0, 0, 1600, 1000)
            Run(studio, "Select", "Select All")
            Dim faults As New List(Of String)()
            For Each window In windows
                Run(studio, Sub(dialog)
                                ' AndAlso binds tighter than OrElse, so every visible button is
                                ' taken but a label only when its text is non-empty. Distinct
                                ' keeps a named control that is also a button or label from being
                                ' listed twice and then reported as covering itself.
                                Dim shown = AllControls(dialog).Where(Function(c) c.Visible AndAlso (TypeOf c Is ButtonBase OrElse TypeOf c Is Label AndAlso c.Text <> "")).Concat(window.Item2.Select(Function(name) Field(Of Control)(dialog, name))).Distinct().ToList()
                                ' Each control's client area goes to screen coordinates and back
                                ' into the dialog's client coordinates, so controls nested in
                                ' panels are compared in one space.
                                Dim bounds = shown.Select(Function(c) dialog.RectangleToClient(c.RectangleToScreen(c.ClientRectangle))).ToList()
                                For index = 0 To shown.Count - 1
                                    Dim control = shown(index)
                                    If bounds(index).Width <= 0 OrElse bounds(index).Height <= 0 OrElse Not dialog.ClientRectangle.Contains(bounds(index)) Then faults.Add($"{dialog.Text}: {control.Name}{control.Text} at {bounds(index)}")
                                    ' Each pair is tested from both sides, so a single overlap
                                    ' adds a fault for each of the two controls.
                                    If bounds.Where(Function(other, at) at <> index AndAlso other.IntersectsWith(bounds(index))).Any() Then faults.Add($"{dialog.Text}: {control.Name}{control.Text} covered at {bounds(index)}")
                                Next
                                If TypeOf dialog Is AboutForm Then
                                    ' The About window's descriptive label is found by its opening
                                    ' words and must be wider than 300 pixels.
                                    Dim overview = AllControls(dialog).OfType(Of Label)().First(Function(l) l.Text.StartsWith("A futuristic"))
                                    If overview.Width <= 300 Then faults.Add($"overview label {overview.Width} px wide")
                                End If
                                ' The window is closed after inspection so the next menu path can
                                ' open its own.
                                CloseWindow(dialog)
                            End Sub, window.Item1)
            Next
            Assert.True(faults.Count = 0, String.Join("; ", faults))
        End Using
    End Sub
End Class

''' <summary>
''' Drives the guide commands, window layout, command launchers, licence-locked centres and help
''' windows of a live main window. Menu commands go through Run, which returns the messages the
''' command showed, and a lambda passed to Run acts on each window the command opens. Layout tests
''' fix the form at 1500×900 and compare the root table's column widths with the saved settings, so
''' each layout change is checked both on screen and on disk. Work that the licence check refuses
''' through the menu is then run by building those forms directly. Two tests move the real mouse or
''' pump a message loop while waiting for events.
''' </summary>
Public Class CentreAndWorkspaceTests
    <Fact>
    Public Sub GuideCommandsDrawCompositionGuidesAndEditCustomGuides()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            ' Each menu item turns one guide overlay on, and the check box in the side panel must
            ' follow the menu.
            Run(studio, "View", "Rule of Thirds Guides")
            Run(studio, "View", "Golden Ratio Guides")
            Assert.True(canvas.ShowRuleOfThirds AndAlso canvas.ShowGoldenRatioGuides)
            Assert.True(Field(Of CheckBox)(studio, "chkRuleOfThirds").Checked)
            Run(studio, Sub(dialog)
                            Field(Of Button)(dialog, "btnCenterGuides").PerformClick()
                            Ok(dialog)
                        End Sub, "View", "Omniframe Guide Manager...")
            ' The test document reloads at 48×32 in FileAndRecoveryTests, so 24 is the horizontal
            ' centre where the vertical centre guide lands.
            Assert.Contains(Document(studio).Guides, Function(g) g.Orientation = CanvasGuideOrientation.Vertical AndAlso g.Position = 24)
            ' A single undo must remove every guide the dialog added, so the dialog's changes form
            ' one undo step.
            Run(studio, "Edit", "Undo")
            Assert.Empty(Document(studio).Guides)
        End Using
    End Sub

    <Fact>
    Public Sub WindowTogglesDesignerCentreAndPreferencesShapeTheWorkspace()
        Using studio = OpenStudio()
            studio.Bounds = New Rectangle(0, 0, 1500, 900)
            ' The same menu item hides the tools host and then shows it again.
            Run(studio, "Window", "Tools Panel")
            Assert.False(Field(Of Panel)(studio, "toolsHost").Visible)
            Run(studio, "Window", "Tools Panel")
            Assert.True(Field(Of Panel)(studio, "toolsHost").Visible)
            Run(studio, "Window", "Status Bar")
            Assert.False(Field(Of StatusStrip)(studio, "statusMain").Visible)
            ' Only the saved settings are checked here; the width of 420 entered in the workspace
            ' centre must reach them.
            Run(studio, Answer("nudToolWidth", 420), "Window", "Flagship Mastered Technology Workspace Center...")
            Assert.Equal(420, New SettingsService().Load().ToolRailWidth)
            ' Preferences reach three places at once: the canvas grid, the saved settings and the
            ' root layout columns.
            Run(studio, Answer("chkGrid", True, "nudGridSize", 16, "nudToolRailWidth", 300, "nudInspectorWidth", 600), "Edit", "Preferences...")
            Assert.True(StudioHelpers.Canvas(studio).ShowGrid)
            Assert.Equal(16, StudioHelpers.Canvas(studio).GridSize)
            Dim settings = New SettingsService().Load()
            Assert.Equal({300, 600}, {settings.ToolRailWidth, settings.InspectorWidth})
            Dim columns = Field(Of TableLayoutPanel)(studio, "rootLayout").ColumnStyles
            ' The tool rail width lands in column 0 and the inspector width in column 4 of the
            ' root layout.
            Assert.Equal({300.0F, 600.0F}, {columns(0).Width, columns(4).Width})
        End Using
    End Sub

    <Fact>
    Public Sub TheLayoutSurvivesMinimisingAndADividerDoubleClickResetsItsPanel()
        Using studio = OpenStudio()
            studio.Bounds = New Rectangle(0, 0, 1500, 900)
            Run(studio, "Window", "Workspace Preset", "Studio Wide Panels")
            Dim columns = Field(Of TableLayoutPanel)(studio, "rootLayout").ColumnStyles
            ' The width the preset gives the tool rail column is the reference for each restore
            ' below.
            Dim wide = columns(0).Width
            ' Xvfb has no window manager to minimise the window, so each round leaves the form as
            ' its minimised Resize does, then restores it at another width.
            For Each width In {1300, 1500}
                CallPrivate(studio, "CaptureWorkspacePanelSnapshot")
                GetType(MainForm).GetField("_lastWindowState", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(studio, FormWindowState.Minimized)
                ' The width change is handled as a restore from the forced minimised state; five
                ' DoEvents rounds let the resulting resize and layout messages run before the
                ' column is read.
                studio.Width = width
                For pump = 1 To 5
                    Application.DoEvents()
                Next
                ' Restoring at 1300 must give a different rail width, while restoring at the
                ' original 1500 must bring back the preset width exactly.
                Assert.Equal(width = 1500, columns(0).Width = wide)
            Next
            ' The double-click handler is called with the tools divider as sender, so only that
            ' panel is reset; its width must drop below the preset's and be saved as 360.
            CallPrivate(studio, "PanelDivider_DoubleClick", Field(Of Panel)(studio, "toolsDivider"), EventArgs.Empty)
            Assert.True(columns(0).Width < wide)
            Assert.Equal(360, New SettingsService().Load().ToolRailWidth)
        End Using
    End Sub

    ''' <summary>
    ''' The divider reads the real mouse button, so xdotool presses and drags it on the X display.
    ''' </summary>
    <Fact>
    Public Sub DraggingTheToolsDividerWidensTheToolsPanel()
        Using studio = OpenStudio()
            studio.Bounds = New Rectangle(0, 0, 1500, 900)
            Application.DoEvents()
            Dim divider = Field(Of Panel)(studio, "toolsDivider")
            Dim columns = Field(Of TableLayoutPanel)(studio, "rootLayout").ColumnStyles
            Dim width = columns(0).Width
            ' The press starts at the divider's centre, converted to screen coordinates because
            ' xdotool works on the whole display.
            Dim start = divider.PointToScreen(New Point(divider.Width \ 2, divider.Height \ 2))
            ' The three steps press, move 40 pixels and then move to 80 pixels before release, so
            ' the form sees a mouse move in between.
            For Each command In {$"mousemove {start.X} {start.Y} mousedown 1", $"mousemove {start.X + 40} {start.Y}", $"mousemove {start.X + 80} {start.Y} mouseup 1"}
                Diagnostics.Process.Start("xdotool", command).WaitForExit()
                ' After each xdotool step, events are pumped for 400 ms so the X events reach the
                ' form before the next step.
                Dim until = DateTime.Now.AddMilliseconds(400)
                While DateTime.Now < until
                    Application.DoEvents()
                End While
            Next
            ' Only a gain above 40 of the 80 dragged pixels is required; on failure the message
            ' shows both widths.
            Assert.True(columns(0).Width > width + 40, $"{width} -> {columns(0).Width}")
            ' The new width must also be saved, rounded to a whole number.
            Assert.Equal(CInt(columns(0).Width), New SettingsService().Load().ToolRailWidth)
        End Using
    End Sub

    <Fact>
    Public Sub StudioHubAndCommandPaletteRunTheChosenCommand()
        Using studio = OpenStudio()
            Run(studio, Sub(dialog)
                            ' The palette searches commands by name; running Duplicate Layer turns
                            ' the one starting layer into two.
                            Field(Of TextBox)(dialog, "txtSearch").Text = "Duplicate Layer"
                            Field(Of Button)(dialog, "btnRun").PerformClick()
                        End Sub, "Studio", "Studio Launchpad / Command Palette...")
            Assert.Equal(2, Document(studio).Layers.Count)
            ' A sample is painted so that auto tone has colours to change.
            PaintSample(studio)
            Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
            Run(studio, Sub(dialog)
                            Field(Of TextBox)(dialog, "txtSearch").Text = "Smart Auto Tone"
                            Field(Of Button)(dialog, "btnLaunch").PerformClick()
                        End Sub, "Studio", "Flagship Studio Hub...")
            Assert.NotEqual(before, Pixels(Document(studio).ActiveLayer.Bitmap))
        End Using
    End Sub

    <Fact>
    Public Sub LockedCentresAreRefusedAndTheirWorkRunsBehindTheCheck()
        Using studio = OpenStudio()
            ' Each refused command returns one message, and both must name the licence lock.
            Dim refused = Run(studio, "Automation", "Batch Processor...")
            refused.AddRange(Run(studio, "Automation", "Commercial Release Center..."))
            Assert.Equal(2, refused.Count)
            Assert.All(refused, Sub(m) Assert.Contains("license-locked", m))
        End Using
        ' The release centre is built directly, outside the menu's licence check; any dialog it
        ' opens while showing is closed.
        Using document = ProjectDocument.CreateBlank("Poster", 40, 30, Color.White), center As New CommercialReleaseCenterForm(document, False)
            WithDialogs(AddressOf CloseWindow, Sub() center.Show())
            Application.DoEvents()
            Assert.Contains("COMMERCIAL PREFLIGHT", Field(Of Label)(center, "lblScore").Text)
            Assert.True(Field(Of ListView)(center, "listChecks").Items.Count > 0)
        End Using
        ' A new GUID-named folder under the temp path holds the input image and the output folder,
        ' and it is deleted at the end.
        Dim input = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(input)
        Using image = FilterTests.Sample()
            image.Save(IO.Path.Combine(input, "shot.png"), Imaging.ImageFormat.Png)
        End Using
        Using batch As New BatchProcessorForm()
            Dim messages = WithDialogs(Sub(window)
                                           ' The batch form is filled in and started; the windows
                                           ' its run shows are handled in the other branch.
                                           If TypeOf window Is BatchProcessorForm Then
                                               Field(Of ListBox)(window, "lstFiles").Items.Add(IO.Path.Combine(input, "shot.png"))
                                               Field(Of TextBox)(window, "txtOutput").Text = IO.Path.Combine(input, "out")
                                               Field(Of ComboBox)(window, "cboOperation").SelectedItem = "Grayscale"
                                               Field(Of Button)(window, "btnStart").PerformClick()
                                           Else
                                               ' The timer polls every 100 ms until the start
                                               ' button is enabled again, then closes the batch
                                               ' form so that ShowDialog returns.
                                               CloseWindow(window)
                                               ' The batch form closes once its run has finished.
                                               Dim closer As New Timer With {.Interval = 100}
                                               AddHandler closer.Tick, Sub()
                                                                           If Not Field(Of Button)(batch, "btnStart").Enabled Then Return
                                                                           closer.Dispose()
                                                                           batch.Close()
                                                                       End Sub
                                               closer.Start()
                                           End If
                                       End Sub, Sub() batch.ShowDialog())
            Assert.Contains(messages, Function(m) m.Contains("1 image(s) processed successfully"))
        End Using
        Using processed As New Bitmap(IO.Path.Combine(input, "out", "shot_processed.png"))
            ' Every output pixel must have equal red, green and blue.
            Assert.All(FilterTests.Pixels(processed), Sub(c) Assert.True(c.R = c.G AndAlso c.G = c.B))
        End Using
        Directory.Delete(input, True)
    End Sub

    <Fact>
    Public Sub DiagnosticsSelfTestsDesignerCentreAndHelpWindowsOpen()
        Using studio = OpenStudio()
            Dim report = ""
            Run(studio, Sub(dialog)
                            ' The self test writes its report into the text box that is read back
                            ' here.
                            Field(Of Button)(dialog, "btnSelfTest").PerformClick()
                            report = Field(Of TextBox)(dialog, "txtReport").Text
                            CloseWindow(dialog)
                        End Sub, "Help", "Diagnostics Center...")
            Assert.Contains("SELF TEST", report)
            Run(studio, Sub(dialog)
                            report = Field(Of TextBox)(dialog, "txtReport").Text
                            CloseWindow(dialog)
                        End Sub, "Automation", "Commercial Release Self-Test...")
            Assert.Contains("Saved report: ", report)
            ' Commands that only show a message are checked through the single message Run
            ' returns.
            Assert.Single(Run(studio, "Help", "Designer Master Center..."))
            Assert.Contains("USER_MANUAL.md", Run(studio, "Help", "User Manual").Single())
            Assert.Contains("Ctrl+S Save", Run(studio, "Help", "Keyboard Shortcuts").Single())
            Run(studio, "Help", "Open Diagnostics Folder")
            Assert.True(Directory.Exists(AppPaths.LogDirectory))
            Dim notes = ""
            Run(studio, Sub(dialog)
                            ' The About form's own buttons are driven; any other window opened
                            ' meanwhile is closed.
                            If TypeOf dialog Is AboutForm Then
                                Field(Of Button)(dialog, "btnCopyInfo").PerformClick()
                                Field(Of Button)(dialog, "btnReleaseNotes").PerformClick()
                                notes = Field(Of TextBox)(dialog, "txtFeatures").Text
                                CloseWindow(dialog)
                            Else
                                CloseWindow(dialog)
                            End If
                        End Sub, "Help", "About Dravoto Designer")
            ' The copy button must have put the program's information on the clipboard.
            Assert.StartsWith("SolveFen ", Clipboard.GetText())
            Assert.False(String.IsNullOrWhiteSpace(notes))
        End Using
    End Sub
End Class

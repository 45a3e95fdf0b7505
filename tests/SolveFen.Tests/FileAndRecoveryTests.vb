''' <summary>
''' Covers opening, saving, exporting and recovering projects, both through the main window's menus
''' and file dialogs and by calling the project, export and settings services directly. Projects are
''' written to new temporary folders, by SavedProject or by Save As, and read back to check layer
''' counts, canvas sizes and names. Commands refused in demo mode are checked for their message, and
''' their work is then run through the export service itself. The recovery and settings tests span
''' two main windows: the first writes files or settings, and the second, created afterwards, must
''' find them. One test starts the program as a separate process and drives it through the XdoTool
''' helper.
''' </summary>
Public Class FileAndRecoveryTests
    ''' <summary>
    ''' Writes a blank gold 20×10 project into a new GUID-named temp folder and returns its path;
    ''' the loop starts at 2 because the blank document already has one layer, so layers = 1 adds
    ''' none.
    ''' </summary>
    Private Shared Function SavedProject(name As String, layers As Integer) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), name & ".zdps")
        Using document = ProjectDocument.CreateBlank(name, 20, 10, Color.Gold)
            For index = 2 To layers
                document.AddBlankLayer()
            Next
            Call New ProjectFileService().Save(document, path)
        End Using
        Return path
    End Function

    <Fact>
    Public Sub NewDocumentAndTemplateReplaceTheDocument()
        Using studio = OpenStudio()
            ' The New dialog is answered with 64×40, and the template centre, answered with its
            ' defaults, must then replace that size.
            Run(studio, Answer("nudWidth", 64, "nudHeight", 40), "File", "New...")
            Assert.Equal(New Size(64, 40), Document(studio).CanvasSize)
            Run(studio, Answer(), "Studio", "New Document Template Center...")
            Assert.NotEqual(New Size(64, 40), Document(studio).CanvasSize)
            Assert.StartsWith("Created ", Status(studio))
        End Using
    End Sub

    <Fact>
    Public Sub OpenRecentSaveCompareAndClearRecent()
        Dim path = SavedProject("Poster", 1)
        Using studio = OpenStudio()
            Dim settings = Field(Of StudioSettings)(studio, "_settings")
            ' One real path and one missing path are added to the live settings; refreshing the
            ' menu builds an item for each, named by its file name without the extension.
            settings.RecentProjects.Add(path)
            settings.RecentProjects.Add("/nowhere/Lost.zdps")
            CallPrivate(studio, "RefreshRecentProjectsMenu")
            Run(studio, "File", "Open Recent", "Poster")
            Assert.Equal(path, Document(studio).FilePath)
            Assert.Equal(New Size(20, 10), Document(studio).CanvasSize)
            ' Adding a layer makes the document differ from the saved file, so compare and save
            ' have something to act on.
            Run(studio, "Layer", "New Layer")
            Dim captions As String() = Nothing
            Dim compared = Run(studio, Sub(dialog)
                                           Field(Of Button)(dialog, "btnSwap").PerformClick()
                                           Field(Of Button)(dialog, "btnDifference").PerformClick()
                                           Field(Of Button)(dialog, "btnDifference").PerformClick()
                                           ' After a swap and two presses of Difference, the
                                           ' captions must show the saved project on the left and
                                           ' the current document on the right.
                                           captions = {Field(Of Label)(dialog, "lblLeft").Text, Field(Of Label)(dialog, "lblRight").Text}
                                           CloseWindow(dialog)
                                       End Sub, "File", "Compare with Saved Version...")
            Assert.Single(compared)
            Assert.Equal({"SAVED PROJECT", "CURRENT DOCUMENT"}, captions)
            Run(studio, "File", "Save")
            ' Reloading from disk shows that the save wrote the added layer.
            Using reloaded = New ProjectFileService().Load(path)
                Assert.Equal(2, reloaded.Layers.Count)
            End Using
            ' The missing file is reported instead of opened.
            Dim missing = Run(studio, "File", "Open Recent", "Lost")
            Assert.Contains("no longer exists", missing.Single())
            Run(studio, "File", "Open Recent", "Clear Recent Projects")
            Assert.Empty(settings.RecentProjects)
            Assert.Empty(New SettingsService().Load().RecentProjects)
            ' With the list empty, the submenu must hold one disabled placeholder item.
            Assert.False(MenuItem(studio, "File", "Open Recent", "No recent projects").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsOpenProjectOpenImageAndImportLayerGoThroughTheFileDialogs()
        ' The folder holds the sample image and the saved project and is deleted at the end.
        Dim folder = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim image = IO.Path.Combine(folder, "shot.png")
        Using sample = FilterTests.Sample()
            sample.Save(image, Imaging.ImageFormat.Png)
        End Using
        Using studio = OpenStudio()
            Run(studio, "Layer", "New Layer")
            Run(studio, ChooseFile(IO.Path.Combine(folder, "Saved.zdps")), "File", "Save As...")
            Assert.Equal(IO.Path.Combine(folder, "Saved.zdps"), Document(studio).FilePath)
            ' The document takes its name from the saved file name without the extension.
            Assert.Equal("Saved", Document(studio).Name)
            Run(studio, ChooseFile(image), "File", "Open Image as Document...")
            ' Opening the image replaces the document with one of the image's own 24×16 size.
            Assert.Equal(New Size(24, 16), Document(studio).CanvasSize)
            Run(studio, ChooseFile(image), "File", "Import Image as Layer...")
            ' Importing adds a layer named after the file above the document's Image layer.
            Assert.Equal({"Image", "shot"}, Document(studio).Layers.Select(Function(l) l.Name).ToArray())
            Dim asked = Run(studio, Sub(window)
                                        ' Open Project first asks about unsaved changes, answered
                                        ' No, and then shows the file dialog.
                                        If window.Text = "Unsaved Changes" Then Press("No")(window) Else ChooseFile(IO.Path.Combine(folder, "Saved.zdps"))(window)
                                    End Sub, "File", "Open Project...")
            ' The prompt names the image document, shot, which the import left with unsaved
            ' changes.
            Assert.Contains("Save changes to shot?", asked(0))
            Assert.Equal(2, Document(studio).Layers.Count)
            ' The reopened project has the two layers and the 48×32 size it had when it was saved.
            Assert.Equal(New Size(48, 32), Document(studio).CanvasSize)
            Assert.Equal("Saved", Document(studio).Name)
        End Using
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' The program runs as its own process, as a file manager starts it; xdotool clicks Continue
    ''' in Demo on its licence dialog (Mono gives each control an X window named by its text).
    ''' </summary>
    <Fact>
    Public Sub AProjectPassedOnTheCommandLineOpensAfterTheLicenceCheck()
        Dim path = SavedProject("CommandLinePoster", 1)
        ' The executable next to the test assembly is started under mono with the project path as
        ' its only argument, without shell execution.
        Dim program = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", $"""{IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SolveFen.exe")}"" ""{path}""") With {.UseShellExecute = False})
        Try
            ' With --sync, xdotool waits until the licence dialog's button window exists and
            ' prints its id.
            Dim button = XdoTool("search --sync --name ""^Continue in Demo$""")
            XdoTool($"mousemove --window {button} 20 20 click 1")
            ' A window whose title starts with the project name must appear once the project has
            ' opened; an empty answer means none appeared within the helper's minute.
            Assert.NotEqual("", XdoTool("search --sync --name ""^CommandLinePoster """))
        Finally
            ' The program is killed whether or not the checks pass.
            program.Kill()
        End Try
    End Sub

    Private Shared Function XdoTool(arguments As String) As String
        Using tool = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' A search that finds nothing within a minute gives an empty answer.
            If Not tool.WaitForExit(60000) Then tool.Kill()
            ' ReadLine gives Nothing when xdotool printed no line, and that becomes an empty
            ' string; only the first id found is used.
            Return If(tool.StandardOutput.ReadLine(), "").Trim()
        End Using
    End Function

    <Fact>
    Public Sub ExitAsksAboutUnsavedChanges()
        Using studio = OpenStudio()
            Run(studio, "Layer", "New Layer")
            ' Cancel on the unsaved-changes prompt keeps the window open; No then closes it
            ' without saving.
            Dim asked = Run(studio, Press("Cancel"), "File", "Exit")
            Assert.Contains("Save changes to Untitled?", asked.Single())
            Assert.True(studio.Visible)
            Run(studio, Press("No"), "File", "Exit")
            Assert.False(studio.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExportsAreRefusedInDemoModeAndTheirWorkRunsBehindTheCheck()
        Using studio = OpenStudio()
            ' Each of the four export commands must give one refusal message in demo mode.
            Dim messages = Run(studio, "File", "Export", "Export Composite...")
            messages.AddRange(Run(studio, "File", "Export", "Export Visible Layers..."))
            messages.AddRange(Run(studio, "File", "Export", "Export Layer Contact Sheet..."))
            messages.AddRange(Run(studio, "File", "Export", "Export Web Pack..."))
            Assert.Equal(4, messages.Count)
            Assert.All(messages, Sub(m) Assert.Contains("license-locked", m))
        End Using
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Using document = ProjectDocument.CreateBlank("Poster", 40, 20, Color.Teal)
            document.AddBlankLayer("Ink")
            ' Two visible layers give two files, the web pack four and the contact sheet one, so
            ' the folder must hold 2 + 4 + 1 = 7 files.
            Assert.Equal(2, ExportService.ExportVisibleLayers(document, folder))
            Assert.Equal(4, ExportService.ExportWebPack(document, folder))
            ExportService.ExportContactSheet(document, IO.Path.Combine(folder, "sheet.png"))
        End Using
        Assert.Equal(7, Directory.GetFiles(folder).Length)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub RecoveryCopiesAreSavedOfferedOpenedAndDeleted()
        AppPaths.EnsureCreated()
        ' Old files are removed first so that the file count at the end reflects only this test.
        For Each stale In Directory.GetFiles(AppPaths.AutosaveDirectory)
            File.Delete(stale)
        Next
        Using studio = OpenStudio()
            Run(studio, "Layer", "New Layer")
            Dim saved = Run(studio, "Automation", "Save Recovery Copy Now")
            Assert.Contains("Recovery copy saved to", saved.Single())
            Field(Of StudioSettings)(studio, "_settings").AutosaveEnabled = True
            ' The timer handler is called directly with autosave turned on in the live settings,
            ' so the autosave file appears without waiting.
            CallPrivate(studio, "AutosaveTimer_Tick", studio, EventArgs.Empty)
            Assert.True(File.Exists(IO.Path.Combine(AppPaths.AutosaveDirectory, "Untitled-recovery.zdps")))
        End Using
        ' The next window starts from saved settings with autosave off and without starting
        ' maximised, and when shown it must offer the copies.
        Call New SettingsService().Save(New StudioSettings With {.DefaultWidth = 48, .DefaultHeight = 32, .AutosaveEnabled = False, .StartMaximized = False})
        Using studio As New MainForm()
            Dim offered = WithDialogs(Sub(window)
                                          If TypeOf window Is RecoveryCenterForm Then
                                              Dim list = Field(Of ListView)(window, "lstRecovery")
                                              ' The autosave copy is picked by its -recovery.zdps
                                              ' name and opened; the other branch answers Yes to
                                              ' the offer prompt.
                                              list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.Contains("-recovery.zdps")).Selected = True
                                              Field(Of Button)(window, "btnOpen").PerformClick()
                                          Else
                                              Press("Yes")(window)
                                          End If
                                      End Sub, Sub()
                                                   studio.Show()
                                                   Application.DoEvents()
                                               End Sub)
            Application.DoEvents()
            Assert.Contains(offered, Function(m) m.Contains("recovery copy/copies are available"))
            ' The reopened copy must hold the layer added in the first window.
            Assert.Equal(2, Document(studio).Layers.Count)
            Assert.Equal("Untitled", Document(studio).Name)
            Run(studio, Sub(window)
                            If TypeOf window Is RecoveryCenterForm Then
                                Dim list = Field(Of ListView)(window, "lstRecovery")
                                Dim count = list.Items.Count
                                ' The first listed copy is deleted, and any other window, such as
                                ' a confirmation, is answered Yes.
                                list.Items(0).Selected = True
                                Field(Of Button)(window, "btnDelete").PerformClick()
                                Assert.Equal(count - 1, list.Items.Count)
                                CloseWindow(window)
                            Else
                                Press("Yes")(window)
                            End If
                        End Sub, "Automation", "Recovery Center...")
            ' Two copies were written, one by the command and one by the timer, so one must remain
            ' after the deletion.
            Assert.Single(Directory.GetFiles(AppPaths.AutosaveDirectory))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreKeptBetweenRuns()
        Using studio = OpenStudio()
            Run(studio, "View", "Rule of Thirds Guides")
            Field(Of NumericUpDown)(studio, "nudBrushSize").Value = 33
            ' Closing the first window writes its settings, and the second window must read back
            ' the guide toggle and the brush size.
            studio.Close()
        End Using
        Using studio As New MainForm()
            studio.Show()
            Application.DoEvents()
            Assert.True(StudioHelpers.Canvas(studio).ShowRuleOfThirds)
            Assert.Equal(33.0F, StudioHelpers.Canvas(studio).BrushSize)
        End Using
    End Sub
End Class

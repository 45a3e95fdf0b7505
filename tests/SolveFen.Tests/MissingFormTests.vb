Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Security.Cryptography

''' <summary>
''' Each test here sends its answers to the dialogs a command opens, through WithDialogs or Answer,
''' and then checks both the messages shown and the document they leave behind.
''' </summary>
Public Class MissingFormTests
    <Fact>
    Public Sub TheTextToolRefusesEmptyTextThenDrawsTheEnteredText()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            canvas.Tool = EditorTool.Text
            canvas.PrimaryColor = Color.Red
            ' ImageToClient is private, so reflection converts image point (2, 2) into the
            ' canvas's client coordinates, where the mouse-down is raised.
            Dim client = CType(canvas.GetType().GetMethod("ImageToClient", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(canvas, {New PointF(2, 2)}), PointF)
            Dim messages = WithDialogs(Sub(dialog)
                                           ' Any other window, such as the message box that
                                           ' refuses empty text, is closed with its default
                                           ' answer.
                                           If TypeOf dialog IsNot TextInputDialog Then
                                               CloseWindow(dialog)
                                               Return
                                           End If
                                           ' Text of only spaces must count as empty. The dialog
                                           ' has to refuse it and stay open.
                                           Field(Of TextBox)(dialog, "txtText").Text = "  "
                                           Ok(dialog)
                                           ' The second entry waits for the timer, after the
                                           ' refusal's message box is handled. It is sent only if
                                           ' the dialog is still open, so the test can finish if
                                           ' the dialog has already closed.
                                           Later(Sub() If dialog.Visible Then Answer("txtText", "H", "numFontSize", 20)(dialog))
                                       End Sub,
                                       Sub() CallPrivate(canvas, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, CInt(client.X), CInt(client.Y), 0)))
            Assert.Contains(messages, Function(m) m.Contains("Enter the text"))
            ' At least one strongly red, mostly opaque pixel shows that the text "H" was drawn in
            ' the primary colour.
            Assert.Contains(FilterTests.Pixels(Document(studio).ActiveLayer.Bitmap), Function(c) c.A > 128 AndAlso c.R > 128 AndAlso c.G < 100)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionRefinementGrowsShrinksAndRefusesAnEmptyResult()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Run(studio, "Select", "Select All")
            ' The canvas is 48×32, so a margin of -5 removes 5 pixels from each side: 48 - 10 = 38
            ' wide and 32 - 10 = 22 high, at (5, 5).
            Run(studio, Answer("numAmount", -5), "Select", "Refine Selection...")
            Assert.Equal(New Rectangle(5, 5, 38, 22), canvas.SelectionRectangle)
            ' A margin of -20 on a width of 38 would give 38 - 40 < 0, so the refinement is
            ' refused and the selection is kept.
            Dim messages = Run(studio, Answer("numAmount", -20), "Select", "Refine Selection...")
            Assert.Contains(messages, Function(m) m.Contains("empty selection"))
            Assert.Equal(New Rectangle(5, 5, 38, 22), canvas.SelectionRectangle)
            ' Growing by 50 is clamped to the canvas, so the selection becomes the whole 48×32
            ' image again.
            Run(studio, Answer("numAmount", 50), "Select", "Refine Selection...")
            Assert.Equal(New Rectangle(0, 0, 48, 32), canvas.SelectionRectangle)
        End Using
    End Sub

    <Fact>
    Public Sub SafeAreaGuidesLieInsideTheCanvas()
        Using studio = OpenStudio()
            Run(studio, Answer("chkCenter", True, "chkReplace", True), "View", "Safe Area Guides Studio...")
            Dim guides = Document(studio).Guides
            Assert.Contains(guides, Function(g) g.Name = "Action Safe Left" AndAlso g.Position = 2)
            ' The centre guide of the 48-pixel width sits at 48 / 2 = 24.
            Assert.Contains(guides, Function(g) g.Name = "Center Vertical" AndAlso g.Position = 24)
            ' Vertical guides measure along the width (0 to 48) and horizontal guides along the
            ' height (0 to 32).
            Assert.All(guides, Sub(g) Assert.InRange(g.Position, 0, If(g.Orientation = CanvasGuideOrientation.Vertical, 48, 32)))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectHealthShowsTheReportAndChangesNothing()
        Using studio = OpenStudio()
            Dim history = Field(Of HistoryManager)(studio, "_history")
            Dim undoLabel = history.UndoLabel
            ' An offset of 48 moves the layer past the right edge of the 48-pixel canvas, so none
            ' of it overlaps the canvas.
            Document(studio).ActiveLayer.OffsetX = 48
            Dim findings As String() = Nothing
            ' The response reads the findings list before closing the window, because the list is
            ' gone once the dialog is closed.
            Dim shown = Run(studio, Sub(dialog)
                                        findings = Field(Of ListBox)(dialog, "lstFindings").Items.Cast(Of String)().ToArray()
                                        CloseWindow(dialog)
                                    End Sub, "Apex", "Project Health...")
            Assert.Contains("Health score: ", shown.Single())
            Assert.Contains("1 layer(s) are completely outside the canvas.", findings)
            ' An unchanged undo label shows that the report added no history step.
            Assert.Equal(undoLabel, history.UndoLabel)
        End Using
    End Sub

    <Fact>
    Public Sub AssetImportsNeverOverwriteAndRemovalStaysInsideTheLibrary()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' All three files hold PNG data, so the import must be choosing files by extension, which
        ' leaves notes.txt out.
        For Each name In {"sky.png", "sea.png", "notes.txt"}
            Using image As New Bitmap(4, 4)
                image.Save(Path.Combine(folder, name), ImageFormat.Png)
            End Using
        Next
        Dim service As New AssetLibraryService()
        Dim imported = service.ImportFolder(folder)
        Assert.Equal(2, imported.Count)
        Dim again = service.ImportFiles({Path.Combine(folder, "sky.png")}).Single()
        ' Importing sky.png a second time must give a new path in the library, while the first
        ' copy stays in place.
        Assert.NotEqual(imported.Single(Function(p) p.EndsWith("sky.png")), again)
        Assert.True(File.Exists(imported.Single(Function(p) p.EndsWith("sky.png"))))
        Using form As New AssetLibraryForm()
            ' The count is "at least", because the library can already hold assets from other
            ' runs.
            Assert.True(Field(Of ListBox)(form, "lstAssets").Items.Count >= 3)
        End Using

        service.RemoveAsset(again)
        Assert.False(File.Exists(again))
        Dim outside = Path.Combine(folder, "sea.png")
        ' A path outside the library is refused with an exception, and the file is left on disk.
        Assert.Throws(Of InvalidOperationException)(Sub() service.RemoveAsset(outside))
        Assert.True(File.Exists(Path.Combine(folder, "sea.png")))
        imported.ForEach(AddressOf service.RemoveAsset)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ACommercialPackageHoldsSourceRendersReportAndMatchingChecksums()
        Dim parent = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Using document = ProjectDocument.CreateBlank("Poster", 40, 30, Color.White)
            document.AddBlankLayer("Ink")
            document.Metadata.Title = "Poster"
            document.Metadata.Author = "Studio"
            document.Metadata.Copyright = "© Studio"
            Dim report = CommercialPreflightService.Analyze(document, False)
            Dim package = CommercialPackageService.BuildPackage(document, parent, report, "V1", True, True)
            ' Two packages with the same label must land in different folders. Building them must
            ' not set the document's own file path.
            Dim second = CommercialPackageService.BuildPackage(document, parent, report, "V1", False, False)
            Assert.NotEqual(package, second)
            Assert.Null(document.FilePath)

            Using loaded = New ProjectFileService().Load(Path.Combine(package, "source", "Poster.zdps"))
                Assert.Equal(2, loaded.Layers.Count)
            End Using
            ' The renders are checked in the first package, which was built with both flags True.
            Assert.True(File.Exists(Path.Combine(package, "renders", "Poster.png")))
            Assert.True(File.Exists(Path.Combine(package, "renders", "Poster.jpg")))
            Assert.Equal(report.ToText(), File.ReadAllText(Path.Combine(package, "preflight-report.txt")))
            ' The first line of the checksum file is skipped, so each remaining line covers one
            ' file.
            Dim lines = File.ReadAllLines(Path.Combine(package, "SHA256SUMS.txt")).Skip(1).ToArray()
            ' There is one line for every file in the package except SHA256SUMS.txt itself.
            Assert.Equal(Directory.GetFiles(package, "*", SearchOption.AllDirectories).Length - 1, lines.Length)
            Using sha = SHA256.Create()
                For Each line In lines
                    ' Each line is the hash, two spaces, then the relative path. Splitting into at
                    ' most two parts keeps a path that contains double spaces whole.
                    Dim parts = line.Split({"  "}, 2, StringSplitOptions.None)
                    ' The hash is rebuilt as lowercase hex ("x2") so it can be compared with the
                    ' stored text.
                    Dim hash = String.Concat(sha.ComputeHash(File.ReadAllBytes(Path.Combine(package, parts(1)))).Select(Function(b) b.ToString("x2")))
                    Assert.Equal(hash, parts(0))
                Next
            End Using
        End Using
        Directory.Delete(parent, True)
    End Sub
End Class

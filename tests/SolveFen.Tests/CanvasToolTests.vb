''' <summary>
''' Drives the canvas tools, tool shortcuts and colour swatches on a live main window, and judges
''' each action by the pixels, layer offsets or canvas properties it leaves behind. Each test opens
''' its own studio in a Using block and reaches the canvas and private members through the helper
''' calls, so tests share no state. Pixel checks read the active layer's bitmap directly, and the
''' undo step is checked against the same pixel the edit changed. One test in the second class runs
''' a real message loop and sends keys through xdotool, so it needs an X display.
''' </summary>
Public Class CanvasToolTests
    <Fact>
    Public Sub PaintingToolsDrawIntoTheActiveLayerInTheForegroundColour()
        Dim tools = {EditorTool.Brush, EditorTool.Pencil, EditorTool.Line, EditorTool.Rectangle, EditorTool.Ellipse, EditorTool.Gradient}
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            canvas.PrimaryColor = Color.Red
            For Each tool In tools
                ' The layer is cleared before each tool so that red pixels left by an earlier tool
                ' cannot make a later one pass.
                Using graphics = Drawing.Graphics.FromImage(Document(studio).ActiveLayer.Bitmap)
                    graphics.Clear(Color.Transparent)
                End Using
                Drag(canvas, tool, 8, 8, 30, 20)
                Dim pixels = FilterTests.Pixels(Document(studio).ActiveLayer.Bitmap)
                ' The check allows for anti-aliased or blended edges: any fully opaque pixel with
                ' red above 200 and green below 60 counts, and the tool name is the failure
                ' message.
                Assert.True(pixels.Any(Function(c) c.A = 255 AndAlso c.R > 200 AndAlso c.G < 60), tool.ToString())
            Next
            canvas.ShapeFill = True
            Drag(canvas, EditorTool.Ellipse, 4, 4, 40, 28)
            ' With fill on, the ellipse dragged from (4,4) to (40,28) has its centre at ((4+40)/2,
            ' (4+28)/2) = (22,16), which must be solid red.
            Assert.Equal(Color.Red.ToArgb(), Document(studio).ActiveLayer.Bitmap.GetPixel(22, 16).ToArgb())
            ' The eraser stroke runs along row 16 across the whole canvas width, so it passes
            ' through (22,16); undoing it must bring back exactly the same red.
            Drag(canvas, EditorTool.Eraser, 0, 16, 47, 16)
            Assert.Equal(0, Document(studio).ActiveLayer.Bitmap.GetPixel(22, 16).A)
            Run(studio, "Edit", "Undo")
            Assert.Equal(Color.Red.ToArgb(), Document(studio).ActiveLayer.Bitmap.GetPixel(22, 16).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub MoveMarqueeEyedropperAndHandWorkFromTheCanvas()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Dim layer = Document(studio).ActiveLayer
            Using graphics = Drawing.Graphics.FromImage(layer.Bitmap)
                graphics.FillRectangle(Brushes.Lime, 8, 8, 5, 5)
            End Using
            ' A drag that starts and ends on the same point acts as a single click inside the lime
            ' square painted over 8..12.
            Drag(canvas, EditorTool.Eyedropper, 10, 10, 10, 10)
            Assert.Equal(Color.Lime.ToArgb(), canvas.PrimaryColor.ToArgb())
            Drag(canvas, EditorTool.Marquee, 4, 6, 20, 16)
            Assert.False(canvas.SelectionRectangle.IsEmpty)
            Assert.True(canvas.SelectionRectangle.Contains(10, 10))
            ' Moving from (10,10) to (15,13) shifts the layer by (5,3); after the lock, the second
            ' move must leave that offset and report the lock in the status text.
            Drag(canvas, EditorTool.Move, 10, 10, 15, 13)
            Assert.Equal(New Point(5, 3), New Point(layer.OffsetX, layer.OffsetY))
            layer.IsLocked = True
            Drag(canvas, EditorTool.Move, 10, 10, 20, 20)
            Assert.Equal(New Point(5, 3), New Point(layer.OffsetX, layer.OffsetY))
            Assert.Contains("locked", Status(studio))
            ' The private pan offset is read before and after the hand drag, because the hand tool
            ' changes the view and no pixels.
            Dim pan = Field(Of PointF)(canvas, "_pan")
            Drag(canvas, EditorTool.Hand, 10, 10, 20, 20)
            Assert.NotEqual(pan, Field(Of PointF)(canvas, "_pan"))
        End Using
    End Sub

    <Fact>
    Public Sub ToolSearchBrushControlsPresetsAndBrushEngineSetTheBrush()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Dim search = Field(Of TextBox)(studio, "txtToolSearch")
            search.Text = "ellip"
            ' Only visible buttons that carry a Tag are counted, and the search text "ellip" must
            ' leave exactly one of them.
            Dim shown = AllControls(Field(Of Control)(studio, "toolsPanel")).OfType(Of Button)().Where(Function(b) b.Tag IsNot Nothing AndAlso b.Visible).ToList()
            Assert.Single(shown)
            search.Text = String.Empty
            Field(Of NumericUpDown)(studio, "nudBrushSize").Value = 40
            Assert.Equal(40.0F, canvas.BrushSize)
            ' The Brush Engine dialog's answers override the size set through the toolbar spinner
            ' just before.
            Run(studio, Answer("nudSize", 64, "nudOpacity", 50), "Apex", "Brush Engine...")
            Assert.Equal(64.0F, canvas.BrushSize)
            Assert.Equal(50, canvas.BrushOpacity)
            ' The quick preset sets both a new size and the brush tool.
            Field(Of Button)(studio, "btnQuickSoft").PerformClick()
            Assert.Equal(70.0F, canvas.BrushSize)
            Assert.Equal(EditorTool.Brush, canvas.Tool)
        End Using
    End Sub
End Class

''' <summary>
''' Checks keyboard shortcuts and the toolbar colour swatches on a live main window.
''' </summary>
Public Class KeyAndColourTests
    <Fact>
    Public Sub ToolLetterAndBracketKeysChangeToolAndBrushSize()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            studio.ActiveControl = canvas
            Dim size = canvas.BrushSize
            ' R picks the rectangle tool; two closing brackets and one opening bracket must end
            ' one unit above the starting brush size.
            For Each key In {Keys.R, Keys.OemCloseBrackets, Keys.OemCloseBrackets, Keys.OemOpenBrackets}
                ' The canvas was made the active control first; the form's key handler is then
                ' called directly with each key.
                CallPrivate(studio, "MainForm_KeyDown", studio, New KeyEventArgs(key))
            Next
            Assert.Equal(EditorTool.Rectangle, canvas.Tool)
            Assert.Equal(size + 1, canvas.BrushSize)
        End Using
    End Sub

    ''' <summary>
    ''' xdotool presses the keys on the X display while a tool button has the focus; Mono reads
    ''' mnemonics only in a running message loop, so the test runs one as the program does.
    ''' </summary>
    <Fact>
    Public Sub ToolLettersOpenNoMenuWhileAltLetterDoes()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Dim menus = Field(Of MenuStrip)(studio, "menuMain").Items.OfType(Of ToolStripMenuItem)()
            studio.Activate()
            ' Focus sits on a visible tool button, so the letter keys arrive at a button and not
            ' at the canvas.
            AllControls(studio).OfType(Of Button)().First(Function(b) b.Visible AndAlso b.Text = "Soft").Focus()
            Dim keys As New Queue(Of String)({"e", "u", "alt+v"})
            Dim dropped As New List(Of String)()
            Dim messageLoop As New ApplicationContext()
            ' Every 400 ms the tick first records which top-level menus are dropped down and then
            ' sends the next key; the tick after the last key stops the loop, so the state after
            ' alt+v is the last one recorded.
            Using timer As New Timer With {.Interval = 400}
                AddHandler timer.Tick, Sub()
                                           dropped.AddRange(menus.Where(Function(m) m.DropDown.Visible).Select(Function(m) m.Text))
                                           If keys.Count = 0 Then
                                               timer.Stop()
                                               messageLoop.ExitThread()
                                           Else
                                               Diagnostics.Process.Start("xdotool", "key " & keys.Dequeue())
                                           End If
                                       End Sub
                timer.Start()
                Application.Run(messageLoop)
            End Using
            Assert.Equal(EditorTool.Ellipse, canvas.Tool)
            ' Only the final tick saw a menu open, so the letter keys opened none and alt+v opened
            ' View exactly once.
            Assert.Equal({"&View"}, dropped)
            ' The View menu is closed again before the studio is disposed.
            MenuItem(studio, "View").HideDropDown()
        End Using
    End Sub

    <Fact>
    Public Sub TheColourPickersSetForegroundAndBackground()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            For Each swatch In {"btnPrimaryColorToolbar", "btnSecondaryColorToolbar"}
                WithDialogs(Sub(window)
                                ' The window shown by the swatch keeps its ColorDialog in a
                                ' non-public field named owner; reflection reaches it so the
                                ' colour can be set before OK is pressed.
                                Dim dialog = DirectCast(window.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(window), ColorDialog)
                                dialog.Color = Color.FromArgb(255, 10, 200, 30)
                                Press("OK")(window)
                            End Sub, Sub() Field(Of ToolStripButton)(studio, swatch).PerformClick())
            Next
            ' Both swatches were given the same colour, so foreground and background must both
            ' equal it.
            Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb(), canvas.PrimaryColor.ToArgb())
            Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb(), canvas.SecondaryColor.ToArgb())
        End Using
    End Sub
End Class

''' <summary>
''' Opens the studio as Program does (the licence check first, answered with Continue in Demo)
''' on a small blank canvas, and drives it through its menus.
''' </summary>
Friend Module StudioHelpers
    Friend Function OpenStudio() As MainForm
        Call New SettingsService().Save(New StudioSettings With {.DefaultWidth = 48, .DefaultHeight = 32, .OpenRecoveryCenterOnStartup = False, .AutosaveEnabled = False, .StartMaximized = False})
        If Not ModuleLicense.IsLicensed AndAlso Not ModuleLicense.HasApplicationAccess Then
            Using dialog As New LicenseForm(True)
                WithDialogs(Sub(form) Field(Of Button)(form, "btnDemo").PerformClick(), Sub() dialog.ShowDialog())
            End Using
        End If
        Dim studio As New MainForm()
        studio.Show()
        Application.DoEvents()
        Return studio
    End Function

    ''' <summary>
    ''' Runs action once, after the windows have handled what is pending, as a user's next step
    ''' comes.
    ''' </summary>
    Friend Sub Later(action As Action)
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   timer.Dispose()
                                   action()
                               End Sub
        timer.Start()
    End Sub

    Friend Function Document(studio As MainForm) As ProjectDocument
        Return Field(Of ProjectDocument)(studio, "_document")
    End Function

    Friend Function Canvas(studio As MainForm) As CanvasControl
        Return Field(Of CanvasControl)(studio, "canvas")
    End Function

    Friend Function Status(studio As MainForm) As String
        Return Field(Of ToolStripStatusLabel)(studio, "lblStatus").Text
    End Function

    Friend Function MenuItem(studio As MainForm, ParamArray path As String()) As ToolStripMenuItem
        Dim items = Field(Of MenuStrip)(studio, "menuMain").Items
        Dim item As ToolStripMenuItem = Nothing
        For Each caption In path
            item = items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = caption OrElse i.Text.Replace("&", "") = caption)
            items = item.DropDownItems
        Next
        Return item
    End Function

    ''' <summary>
    ''' Clicks the menu item and answers every window it opens with respond.
    ''' </summary>
    Friend Function Run(studio As MainForm, respond As Action(Of Form), ParamArray path As String()) As List(Of String)
        Return WithDialogs(respond, Sub() MenuItem(studio, path).PerformClick())
    End Function

    Friend Function Run(studio As MainForm, ParamArray path As String()) As List(Of String)
        Return Run(studio, AddressOf CloseWindow, path)
    End Function

    ''' <summary>
    ''' Sets the named controls of a dialog (NumericUpDown, TrackBar, CheckBox, ComboBox or
    ''' TextBox), then presses its OK button. A window without the first control, such as a
    ''' message box that follows, is closed.
    ''' </summary>
    Friend Function Answer(ParamArray values As Object()) As Action(Of Form)
        Return Sub(dialog)
                   If values.Length > 0 AndAlso dialog.GetType().GetProperty(CStr(values(0)), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic) Is Nothing Then
                       CloseWindow(dialog)
                       Return
                   End If
                   For index = 0 To values.Length - 1 Step 2
                       Dim control = Field(Of Control)(dialog, CStr(values(index)))
                       Dim value = values(index + 1)
                       If TypeOf control Is NumericUpDown Then DirectCast(control, NumericUpDown).Value = Convert.ToDecimal(value)
                       If TypeOf control Is TrackBar Then DirectCast(control, TrackBar).Value = CInt(value)
                       If TypeOf control Is CheckBox Then DirectCast(control, CheckBox).Checked = CBool(value)
                       If TypeOf control Is ComboBox Then DirectCast(control, ComboBox).SelectedItem = value
                       If TypeOf control Is TextBox Then control.Text = CStr(value)
                   Next
                   Ok(dialog)
               End Sub
    End Function

    ''' <summary>
    ''' Presses the button that answers OK: the one with that DialogResult, else the dialog's btnOK,
    ''' which sets the result itself once the entry is valid.
    ''' </summary>
    Friend Sub Ok(dialog As Form)
        Dim okButton = If(AllControls(dialog).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK), Field(Of Button)(dialog, "btnOK"))
        okButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Replaces the active layer with FilterTests.Sample scaled to the canvas.
    ''' </summary>
    Friend Sub PaintSample(studio As MainForm)
        Dim layer = Document(studio).ActiveLayer
        Using sample = FilterTests.Sample(), graphics = Drawing.Graphics.FromImage(layer.Bitmap)
            graphics.CompositingMode = Drawing2D.CompositingMode.SourceCopy
            graphics.DrawImage(sample, New Rectangle(0, 0, layer.Bitmap.Width, layer.Bitmap.Height))
        End Using
    End Sub

    Friend Function Pixels(bitmap As Bitmap) As Integer()
        Return FilterTests.Pixels(bitmap).Select(Function(c) c.ToArgb()).ToArray()
    End Function
End Module

''' <summary>
''' Drives the canvas with the mouse, in image coordinates.
''' </summary>
Friend Module CanvasMouse
    Private Function Client(canvas As CanvasControl, x As Single, y As Single) As Point
        Dim point = CType(canvas.GetType().GetMethod("ImageToClient", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(canvas, {New PointF(x + 0.5F, y + 0.5F)}), PointF)
        Return New Point(CInt(Math.Floor(point.X)), CInt(Math.Floor(point.Y)))
    End Function

    Private Sub Raise(canvas As CanvasControl, name As String, location As Point)
        canvas.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(canvas, {New MouseEventArgs(MouseButtons.Left, 1, location.X, location.Y, 0)})
    End Sub

    Friend Sub Drag(canvas As CanvasControl, tool As EditorTool, fromX As Single, fromY As Single, toX As Single, toY As Single)
        canvas.Tool = tool
        Raise(canvas, "OnMouseDown", Client(canvas, fromX, fromY))
        Raise(canvas, "OnMouseMove", Client(canvas, (fromX + toX) / 2, (fromY + toY) / 2))
        Raise(canvas, "OnMouseMove", Client(canvas, toX, toY))
        Raise(canvas, "OnMouseUp", Client(canvas, toX, toY))
    End Sub
End Module

Friend Module WindowAnswers
    ''' <summary>
    ''' Presses the button with this caption (a message box's "Yes" or "No", say).
    ''' </summary>
    Friend Function Press(caption As String) As Action(Of Form)
        Return Sub(window) AllControls(window).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = caption).PerformClick()
    End Function
End Module

''' <summary>
''' Answers Mono's file dialogs as a user does: xdotool clicks the file-name box, types the path
''' and presses Enter on the X display. Any other window is closed.
''' </summary>
Friend Module FileDialogs
    Friend Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(window)
                   Dim nameBox = AllControls(window).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If nameBox Is Nothing OrElse window.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing Then
                       CloseWindow(window)
                       Return
                   End If
                   Dim point = nameBox.PointToScreen(New Point(20, nameBox.Height \ 2))
                   Dim typing As New Threading.Thread(Sub()
                                                          For Each command In {$"mousemove {point.X} {point.Y} click 1", "key ctrl+a", $"type --delay 10 {path}", "key Return"}
                                                              Diagnostics.Process.Start("xdotool", command).WaitForExit()
                                                              Threading.Thread.Sleep(200)
                                                          Next
                                                      End Sub)
                   typing.Start()
               End Sub
    End Function
End Module

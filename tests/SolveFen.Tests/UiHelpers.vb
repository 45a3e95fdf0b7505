Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared set-up of the tests: answering modal dialogs from a timer, reaching a form's designer
''' controls, and the licence state the program starts from.
''' </summary>
Friend Module UiHelpers
    ''' <summary>
    ''' Runs action while a timer hands each modal window that opens (dialogs and message boxes)
    ''' to respond, once. The messages of the windows it met are returned in order.
    ''' </summary>
    Friend Function WithDialogs(respond As Action(Of Form), action As Action) As List(Of String)
        Dim seen As New List(Of Form)()
        Dim texts As New List(Of String)()
        Dim answered As New Dictionary(Of Form, DateTime)()
        Using timer As New Timer With {.Interval = 80}
            AddHandler timer.Tick, Sub()
                                       ' A window still open 20 s after it was answered is closed, so a
                                       ' job that fails to close it fails its test instead of hanging.
                                       For Each stuck In answered.Where(Function(entry) entry.Value.AddSeconds(20) < DateTime.Now AndAlso entry.Key.Visible).Select(Function(entry) entry.Key).ToArray()
                                           answered.Remove(stuck)
                                           CloseWindow(stuck)
                                       Next
                                       For Each form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If form.Modal AndAlso form.Visible AndAlso Not seen.Contains(form) Then
                                               seen.Add(form)
                                               answered(form) = DateTime.Now
                                               texts.Add(form.Text & ": " & String.Join(" ", AllControls(form).OfType(Of Label)().Select(Function(l) l.Text)) & MessageText(form))
                                               ' Posted, so that the tick ends first and the timer
                                               ' can answer a dialog that respond opens in turn.
                                               Dim target = form
                                               form.BeginInvoke(New Action(Sub() respond(target)))
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' Closes any window with its default answer: message boxes with OK, dialogs with Cancel.
    ''' </summary>
    Friend Sub CloseWindow(form As Form)
        form.DialogResult = DialogResult.Cancel
        form.Close()
    End Sub

    Friend Function Field(Of T)(owner As Object, name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type = owner.GetType()
        While type IsNot Nothing
            Dim member = CType(type.GetProperty(name, flags), MemberInfo)
            If member IsNot Nothing Then Return CType(DirectCast(member, PropertyInfo).GetValue(owner), T)
            Dim fieldInfo = type.GetField(name, flags)
            If fieldInfo IsNot Nothing Then Return CType(fieldInfo.GetValue(owner), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(owner.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Calls a private method, as the form's own events would.
    ''' </summary>
    Friend Sub CallPrivate(target As Object, name As String, ParamArray args As Object())
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Sub

    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Mono's message box draws its text itself; the text is kept in a private field.
    ''' </summary>
    Private Function MessageText(form As Form) As String
        Dim fieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(fieldInfo Is Nothing, String.Empty, " " & CStr(fieldInfo.GetValue(form)))
    End Function

    ''' <summary>
    ''' Puts the licence session back to how the program starts: neither licensed nor in demo mode.
    ''' </summary>
    Friend Sub ResetLicenceSession()
        Dim moduleType = GetType(ModuleLicense)
        For Each name In {"_demoMode", "_licensedSession"}
            moduleType.GetField(name, BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, False)
        Next
    End Sub
End Module

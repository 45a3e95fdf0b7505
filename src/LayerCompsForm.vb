' Lists a ProjectDocument's layer comps and lets the user capture, update, apply, rename or delete
' them through buttons, with a double-click on the list also applying one. Handlers find the
' chosen comp by list index. That works because RefreshList adds one item per comp, in the same
' order as the document's LayerComps. After each edit the list is rebuilt and the affected comp is
' selected again by its Id. The Changed property is set True when an action modifies the document.
Partial Public Class LayerCompsForm
    Inherits CommercialFormBase

    Private ReadOnly _document As ProjectDocument

    Private Shared Sub ConfigureButton(ByVal button As Button, ByVal caption As String)
        button.Text = caption
        button.AutoSize = True
        button.MinimumSize = New Size(110, 36)
        button.Margin = New Padding(0, 0, 8, 6)
    End Sub

    ''' <summary>
    ''' Starts False. Handlers set it True after capture, update, delete and rename, and after apply
    ''' only when ApplyLayerComp returns True.
    ''' </summary>
    Public Property Changed As Boolean

    Public Sub New(ByVal document As ProjectDocument)
        MyBase.New()
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        _document = document
        AddHandler btnCapture.Click, AddressOf CaptureComp
        AddHandler btnUpdate.Click, AddressOf UpdateComp
        AddHandler btnApply.Click, AddressOf ApplyComp
        AddHandler btnDelete.Click, AddressOf DeleteComp
        AddHandler btnRename.Click, AddressOf RenameComp
        AddHandler lstComps.DoubleClick, AddressOf ApplyComp
        RefreshList()
    End Sub

    Private Function SelectedComp() As LayerComp
        Dim index As Integer = lstComps.SelectedIndex
        ' Returns Nothing when nothing is selected (index -1) or the index falls outside the
        ' collection.
        If index < 0 OrElse index >= _document.LayerComps.Count Then Return Nothing
        Return _document.LayerComps(index)
    End Function

    ''' <summary>
    ''' An omitted selectedId is Guid.Empty. In that case the first item is selected if the list has
    ''' any items.
    ''' </summary>
    Private Sub RefreshList(Optional ByVal selectedId As Guid = Nothing)
        lstComps.BeginUpdate()
        Try
            lstComps.Items.Clear()
            For Each comp In _document.LayerComps
                lstComps.Items.Add(comp.Name & "   •   " & comp.CreatedUtc.ToLocalTime().ToString("g", System.Globalization.CultureInfo.CurrentCulture))
            Next
            If selectedId <> Guid.Empty Then
                Dim index As Integer = _document.LayerComps.FindIndex(Function(comp) comp.Id = selectedId)
                ' If no comp has the requested Id, the list is left with no selection.
                If index >= 0 Then
                    lstComps.SelectedIndex = index
                End If
            ElseIf lstComps.Items.Count > 0 Then
                ' Any count of one or more gives Min(count-1, 0) = 0, so the first item is
                ' selected.
                lstComps.SelectedIndex = Math.Min(lstComps.Items.Count - 1, 0)
            End If
        Finally
            lstComps.EndUpdate()
        End Try
        lblCount.Text = _document.LayerComps.Count.ToString(System.Globalization.CultureInfo.InvariantCulture) & " layer comp(s)"
    End Sub

    Private Sub CaptureComp(ByVal sender As Object, ByVal e As EventArgs)
        ' The suggested name is one past the current count, so with 3 comps it offers "Layer Comp
        ' 4".
        Using dialog As New TextPromptDialog("Capture Layer Comp", "Layer comp name", "Layer Comp " & (_document.LayerComps.Count + 1).ToString(System.Globalization.CultureInfo.InvariantCulture))
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim comp = _document.CaptureLayerComp(dialog.EnteredText)
            Changed = True
            RefreshList(comp.Id)
        End Using
    End Sub

    Private Sub UpdateComp(ByVal sender As Object, ByVal e As EventArgs)
        Dim comp = SelectedComp()
        If comp Is Nothing Then Return
        _document.UpdateLayerComp(comp)
        Changed = True
        RefreshList(comp.Id)
    End Sub

    Private Sub ApplyComp(ByVal sender As Object, ByVal e As EventArgs)
        Dim comp = SelectedComp()
        If comp Is Nothing Then Return
        ' The status text is set even when ApplyLayerComp returns False.
        If _document.ApplyLayerComp(comp) Then Changed = True
        lblStatus.Text = "Applied: " & comp.Name
    End Sub

    Private Sub DeleteComp(ByVal sender As Object, ByVal e As EventArgs)
        Dim comp = SelectedComp()
        If comp Is Nothing Then Return
        If MessageBox.Show(Me, "Delete layer comp '" & comp.Name & "'?", "Layer Comps", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        _document.LayerComps.Remove(comp)
        Changed = True
        ' No Id is passed, so after a delete the first remaining comp is selected.
        RefreshList()
    End Sub

    Private Sub RenameComp(ByVal sender As Object, ByVal e As EventArgs)
        Dim comp = SelectedComp()
        If comp Is Nothing Then Return
        Using dialog As New TextPromptDialog("Rename Layer Comp", "Layer comp name", comp.Name)
            ' A cancelled dialog or a blank entry leaves the name unchanged. Accepted text is
            ' trimmed before it is stored.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse String.IsNullOrWhiteSpace(dialog.EnteredText) Then Return
            comp.Name = dialog.EnteredText.Trim()
            Changed = True
            RefreshList(comp.Id)
        End Using
    End Sub

End Class

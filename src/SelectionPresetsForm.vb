' Lets the user save, rename, delete and choose named rectangular selections that live on a
' project document, starting from the canvas selection passed to the constructor. Handlers edit
' the document's NamedSelections collection in place, so changes stay on the document even if the
' dialog is later cancelled. RefreshList rebuilds the list from that collection after every edit,
' and UpdateButtons keeps the buttons in step with the list's current item. The caller reads
' SelectionToApply once the dialog closes with OK, and Apply_Click sets OK only when a saved
' selection is chosen.
Option Strict On
Option Explicit On

Public Class SelectionPresetsForm
    Inherits CommercialFormBase

    Private ReadOnly _document As ProjectDocument
    ''' <summary>
    ''' Captured once and never changed, so Add Current always saves this same rectangle.
    ''' </summary>
    Private ReadOnly _currentSelection As Rectangle

    Public Sub New(document As ProjectDocument, currentSelection As Rectangle)
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        _document = document
        _currentSelection = currentSelection
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        RefreshList()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Returns Rectangle.Empty when no item is chosen, which Apply_Click and the double-click
    ''' handler treat as nothing to apply.
    ''' </summary>
    Public ReadOnly Property SelectionToApply As Rectangle
        Get
            Dim item = TryCast(lstSelections.SelectedItem, SelectionListItem)
            If item Is Nothing Then Return Rectangle.Empty
            Return item.Selection.Bounds
        End Get
    End Property

    Private Sub RefreshList()
        ' Remembers the chosen item's Id so the choice survives the Clear below, with Guid.Empty
        ' standing for no prior choice.
        Dim selectedId = Guid.Empty
        Dim selected = TryCast(lstSelections.SelectedItem, SelectionListItem)
        If selected IsNot Nothing Then selectedId = selected.Selection.Id

        lstSelections.Items.Clear()
        ' Sorted by name ignoring case, so "beta" lists before "Gamma".
        For Each item In _document.NamedSelections.OrderBy(Function(x) x.Name, StringComparer.OrdinalIgnoreCase)
            Dim listItem As New SelectionListItem(item)
            lstSelections.Items.Add(listItem)
            If item.Id = selectedId Then lstSelections.SelectedItem = listItem
        Next

        ' Shows, for example, "3 saved selection(s) • Current: 10, 20 • 40 × 30".
        lblSummary.Text = _document.NamedSelections.Count.ToString(Globalization.CultureInfo.InvariantCulture) & " saved selection(s) • Current: " & FormatBounds(_currentSelection)
    End Sub

    Private Shared Function FormatBounds(bounds As Rectangle) As String
        ' A zero or negative width or height counts as no selection, so a 0 × 50 rectangle shows
        ' "none".
        If bounds.Width < 1 OrElse bounds.Height < 1 Then Return "none"
        Return bounds.X.ToString(Globalization.CultureInfo.InvariantCulture) & ", " &
               bounds.Y.ToString(Globalization.CultureInfo.InvariantCulture) & " • " &
               bounds.Width.ToString(Globalization.CultureInfo.InvariantCulture) & " × " &
               bounds.Height.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub AddCurrent_Click(sender As Object, e As EventArgs) Handles btnAddCurrent.Click
        ' Uses the same size test as UpdateButtons, so a degenerate current selection is reported
        ' here as well.
        If _currentSelection.Width < 1 OrElse _currentSelection.Height < 1 Then
            MessageBox.Show(Me, "Create a selection on the canvas first.", "No Active Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The suggested name is the count plus one, for example "Selection 3" with two saved. It
        ' may already be taken, which leads into the replace path below.
        Using prompt As New TextPromptDialog("Save Named Selection", "Selection name", "Selection " & (_document.NamedSelections.Count + 1).ToString(Globalization.CultureInfo.InvariantCulture))
            If prompt.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim requestedName = prompt.EnteredText.Trim()
            If requestedName.Length = 0 Then Return

            ' Names match ignoring case, so saving as "sky" replaces "Sky". The existing entry
            ' keeps its name and Id and only receives the new bounds.
            Dim existing = _document.NamedSelections.FirstOrDefault(Function(item) String.Equals(item.Name, requestedName, StringComparison.OrdinalIgnoreCase))
            If existing IsNot Nothing Then
                If MessageBox.Show(Me, "A saved selection already uses that name. Replace it?", "Replace Selection", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                existing.Bounds = _currentSelection
            Else
                _document.NamedSelections.Add(New NamedSelection() With {.Name = requestedName, .Bounds = _currentSelection})
            End If
            RefreshList()
        End Using
    End Sub

    Private Sub Rename_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        Dim item = TryCast(lstSelections.SelectedItem, SelectionListItem)
        If item Is Nothing Then Return

        Using prompt As New TextPromptDialog("Rename Named Selection", "Selection name", item.Selection.Name)
            If prompt.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim newName = prompt.EnteredText.Trim()
            If newName.Length = 0 Then Return
            ' Leaves out the item being renamed, so a change of case alone, from "sky" to "Sky",
            ' is allowed.
            If _document.NamedSelections.Any(Function(candidate) candidate.Id <> item.Selection.Id AndAlso String.Equals(candidate.Name, newName, StringComparison.OrdinalIgnoreCase)) Then
                MessageBox.Show(Me, "Another saved selection already uses that name.", "Duplicate Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            item.Selection.Name = newName
            RefreshList()
        End Using
    End Sub

    Private Sub Delete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim item = TryCast(lstSelections.SelectedItem, SelectionListItem)
        If item Is Nothing Then Return
        ' RefreshList cannot reselect the removed Id, so the list ends with no item chosen and
        ' UpdateButtons disables Apply, Rename and Delete.
        _document.NamedSelections.Remove(item.Selection)
        RefreshList()
        UpdateButtons()
    End Sub

    Private Sub Apply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If SelectionToApply.IsEmpty Then Return
        ' Setting DialogResult before Close lets the caller tell an apply from a cancel before
        ' reading SelectionToApply.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub SelectionChanged(sender As Object, e As EventArgs) Handles lstSelections.SelectedIndexChanged
        UpdateButtons()
        Dim item = TryCast(lstSelections.SelectedItem, SelectionListItem)
        ' Details show the name, then the formatted bounds on the next line.
        lblDetails.Text = If(item Is Nothing, "Choose a saved selection.", item.Selection.Name & Environment.NewLine & FormatBounds(item.Selection.Bounds))
    End Sub

    Private Sub SelectionDoubleClick(sender As Object, e As EventArgs) Handles lstSelections.DoubleClick
        ' Uses the same empty check as Apply_Click, so a double-click with no item chosen does
        ' nothing.
        If Not SelectionToApply.IsEmpty Then Apply_Click(sender, e)
    End Sub

    Private Sub UpdateButtons()
        Dim hasSelection = lstSelections.SelectedItem IsNot Nothing
        btnApply.Enabled = hasSelection
        btnRename.Enabled = hasSelection
        btnDelete.Enabled = hasSelection
        btnAddCurrent.Enabled = _currentSelection.Width > 0 AndAlso _currentSelection.Height > 0
    End Sub

    ''' <summary>
    ''' Wraps a NamedSelection so the list box displays it through ToString, while handlers reach
    ''' the live object through Selection.
    ''' </summary>
    Private NotInheritable Class SelectionListItem
        Public ReadOnly Property Selection As NamedSelection

        Public Sub New(value As NamedSelection)
            Selection = value
        End Sub

        Public Overrides Function ToString() As String
            ' RefreshList recreates these items after each edit, so this text follows renames and
            ' replaced bounds.
            Return Selection.Name & "  •  " & FormatBounds(Selection.Bounds)
        End Function
    End Class
End Class

' Shows a picker dialog for commands given as key/display-text pairs, where the display text is
' split at a bullet into a category and a command name. The constructor copies the commands, fills
' the category box with distinct categories and wires the handlers. Every search or category
' change rebuilds the list through RefreshStudios, which selects the first match and then syncs
' the Launch button and label. Double-click or Launch closes the dialog with OK only when a row is
' selected, and the caller then reads SelectedCommandKey for the chosen key.
Public Partial Class StudioHubForm
    Inherits CommercialFormBase

    Private ReadOnly _commands As List(Of KeyValuePair(Of String, String))

    Public Sub New(commands As IEnumerable(Of KeyValuePair(Of String, String)))
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' A null sequence becomes an empty list, so the filters never see null.
        _commands = If(commands, Enumerable.Empty(Of KeyValuePair(Of String, String))()).ToList()
        cboCategory.Items.Add("All Studios")

        For Each category In _commands.Select(Function(pair) CategoryOf(pair.Value)).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(Function(value) value, StringComparer.OrdinalIgnoreCase)
            ' Text that starts with the bullet gives an empty category, which is not offered, so
            ' those commands appear only under "All Studios".
            If category.Length > 0 Then cboCategory.Items.Add(category)
        Next
        ' Handlers are not wired yet, so this raises no refresh; the explicit RefreshStudios call
        ' below does the first fill.
        cboCategory.SelectedIndex = 0

        AddHandler txtSearch.TextChanged, AddressOf FilterChanged
        AddHandler cboCategory.SelectedIndexChanged, AddressOf FilterChanged
        AddHandler listStudios.DoubleClick, AddressOf StudioDoubleClick
        AddHandler btnLaunch.Click, AddressOf LaunchClicked
        AddHandler listStudios.SelectedIndexChanged, AddressOf SelectionChanged
        RefreshStudios()
    End Sub

    Public ReadOnly Property SelectedCommandKey As String
        Get
            If listStudios.SelectedItems.Count = 0 Then Return String.Empty
            Return Convert.ToString(listStudios.SelectedItems(0).Tag, System.Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        txtSearch.Focus()
        txtSearch.SelectAll()
    End Sub

    Private Sub FilterChanged(sender As Object, e As EventArgs)
        RefreshStudios()
    End Sub

    Private Sub RefreshStudios()
        Dim search = txtSearch.Text.Trim()
        ' Index 0 ("All Studios") or -1 gives an empty category, which turns the category filter
        ' off.
        Dim category = If(cboCategory.SelectedIndex <= 0, String.Empty, Convert.ToString(cboCategory.SelectedItem, System.Globalization.CultureInfo.InvariantCulture))
        listStudios.BeginUpdate()
        Try
            listStudios.Items.Clear()
            For Each command In _commands
                Dim commandCategory = CategoryOf(command.Value)
                If category.Length > 0 AndAlso Not String.Equals(commandCategory, category, StringComparison.OrdinalIgnoreCase) Then Continue For
                ' The search is a case-insensitive substring match against either the display text
                ' or the key.
                If search.Length > 0 AndAlso
                   command.Value.IndexOf(search, StringComparison.OrdinalIgnoreCase) < 0 AndAlso
                   command.Key.IndexOf(search, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                Dim item As New ListViewItem(commandCategory)
                item.SubItems.Add(CommandNameOf(command.Value))
                ' The key rides in Tag so SelectedCommandKey can return it later.
                item.Tag = command.Key
                listStudios.Items.Add(item)
            Next
            ' Selecting the first row lets Enter-free Launch work at once after typing.
            If listStudios.Items.Count > 0 Then listStudios.Items(0).Selected = True
        Finally
            listStudios.EndUpdate()
        End Try
        lblCount.Text = listStudios.Items.Count.ToString(System.Globalization.CultureInfo.InvariantCulture) & " command(s) available"
        ' Called directly so the button and label match the rebuilt list even if no selection
        ' event fired.
        SelectionChanged(Me, EventArgs.Empty)
    End Sub

    Private Shared Function CategoryOf(displayText As String) As String
        If String.IsNullOrWhiteSpace(displayText) Then Return "Other"
        Dim separator = displayText.IndexOf("•", StringComparison.Ordinal)
        If separator < 0 Then Return "Other"
        ' For example, "Audio • Mixer" gives "Audio"; text without a bullet falls into "Other".
        Return displayText.Substring(0, separator).Trim()
    End Function

    Private Shared Function CommandNameOf(displayText As String) As String
        If String.IsNullOrWhiteSpace(displayText) Then Return String.Empty
        Dim separator = displayText.IndexOf("•", StringComparison.Ordinal)
        ' A trailing bullet leaves no name, so "Audio •" is returned whole as "Audio •".
        If separator < 0 OrElse separator >= displayText.Length - 1 Then Return displayText.Trim()
        Return displayText.Substring(separator + 1).Trim()
    End Function

    Private Sub SelectionChanged(sender As Object, e As EventArgs)
        btnLaunch.Enabled = listStudios.SelectedItems.Count > 0
        If listStudios.SelectedItems.Count = 0 Then
            lblSelection.Text = "Select a studio or command to launch."
        Else
            lblSelection.Text = listStudios.SelectedItems(0).SubItems(0).Text & " • " & listStudios.SelectedItems(0).SubItems(1).Text
        End If
    End Sub

    Private Sub StudioDoubleClick(sender As Object, e As EventArgs)
        AcceptSelection()
    End Sub

    Private Sub LaunchClicked(sender As Object, e As EventArgs)
        AcceptSelection()
    End Sub

    Private Sub AcceptSelection()
        ' With nothing selected the dialog stays open.
        If SelectedCommandKey.Length = 0 Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class

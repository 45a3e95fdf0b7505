' Shows a searchable list of commands, each a key paired with display text, and hands the chosen
' key back to the caller. The constructor copies the supplied pairs once, turning a null sequence
' into an empty list, then wires the search box, list and run button and fills the list. Each edit
' to the search text rebuilds the list from that copy, keeping pairs whose text or key contains
' the trimmed query ignoring case, or every pair when the query is empty, and preselects the first
' match. Double-clicking or pressing run closes the form with OK only when an item is selected.
' SelectedCommandKey returns that item's key, or an empty string when nothing is selected.
Public Partial Class CommandPaletteForm
    Inherits CommercialFormBase

    Private ReadOnly _commands As List(Of KeyValuePair(Of String, String))

    Public Sub New(commands As IEnumerable(Of KeyValuePair(Of String, String)))
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        _commands = (If(commands, Enumerable.Empty(Of KeyValuePair(Of String, String)))).ToList()
        AddHandler txtSearch.TextChanged, AddressOf SearchChanged
        AddHandler lstCommands.DoubleClick, AddressOf CommandDoubleClick
        AddHandler btnRun.Click, AddressOf RunClicked
        RefreshCommands()
    End Sub

    Public ReadOnly Property SelectedCommandKey As String
        Get
            Dim item = TryCast(lstCommands.SelectedItem, CommandDisplayItem)
            Return If(item Is Nothing, String.Empty, item.CommandKey)
        End Get
    End Property

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        txtSearch.Focus()
        txtSearch.SelectAll()
    End Sub

    Private Sub SearchChanged(sender As Object, e As EventArgs)
        RefreshCommands()
    End Sub

    Private Sub RefreshCommands()
        Dim query = txtSearch.Text.Trim()
        lstCommands.BeginUpdate()
        Try
            lstCommands.Items.Clear()
            For Each command In _commands
                If query.Length = 0 OrElse command.Value.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0 OrElse command.Key.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    lstCommands.Items.Add(New CommandDisplayItem(command.Key, command.Value))
                End If
            Next
            If lstCommands.Items.Count > 0 Then lstCommands.SelectedIndex = 0
        Finally
            lstCommands.EndUpdate()
        End Try
    End Sub

    Private Sub CommandDoubleClick(sender As Object, e As EventArgs)
        AcceptSelection()
    End Sub

    Private Sub RunClicked(sender As Object, e As EventArgs)
        AcceptSelection()
    End Sub

    Private Sub AcceptSelection()
        If lstCommands.SelectedItem Is Nothing Then Return
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private NotInheritable Class CommandDisplayItem
        Public Sub New(keyValue As String, textValue As String)
            Me.CommandKey = keyValue
            Me.DisplayText = textValue
        End Sub

        Public ReadOnly Property CommandKey As String
        Public ReadOnly Property DisplayText As String

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

End Class

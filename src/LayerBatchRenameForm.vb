' Builds a preview of new names for a set of image layers, using one of three modes: find/replace,
' prefix/suffix, or sequential numbering. Every option control funnels into OptionsChanged, which
' re-enables the inputs for the chosen mode and then rebuilds the whole preview. RefreshPreview
' walks the layers in order, computes a candidate name, normalizes it and makes it unique against
' names already produced. The list of results is index-aligned with the layer list, and
' ResultNames exposes it to the caller.
Imports System.Text

Public Class LayerBatchRenameForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Non-null layers in their given order; preview entry i always belongs to layer i.
    ''' </summary>
    Private ReadOnly _layers As List(Of ImageLayer)
    ''' <summary>
    ''' Cleared and refilled on every refresh, holding exactly one final name per layer.
    ''' </summary>
    Private ReadOnly _previewNames As New List(Of String)
    ''' <summary>
    ''' Stays True while the constructor sets defaults, so the change events those assignments raise
    ''' do not rebuild the preview halfway.
    ''' </summary>
    Private _initializing As Boolean = True

    Public Sub New(layers As IEnumerable(Of ImageLayer))
        If layers Is Nothing Then Throw New ArgumentNullException(NameOf(layers))
        _layers = layers.Where(Function(layer) layer IsNot Nothing).ToList()

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        cboMode.Items.AddRange(New Object() {
            "Find / Replace",
            "Prefix / Suffix",
            "Sequential Numbering"
        })
        cboMode.SelectedIndex = 0
        nudStart.Value = 1
        nudDigits.Value = 2
        txtBaseName.Text = "Layer"
        ' Dropping the flag before the explicit refresh calls is what produces the first preview,
        ' because the events fired above were all ignored.
        _initializing = False
        RefreshModeState()
        RefreshPreview()
    End Sub

    Public ReadOnly Property ResultNames As IReadOnlyList(Of String)
        Get
            ' Hands out a copy, so a caller cannot alter the form's preview list.
            Return _previewNames.ToList()
        End Get
    End Property

    Private Sub OptionsChanged(sender As Object, e As EventArgs) Handles cboMode.SelectedIndexChanged,
                                                                               txtFind.TextChanged,
                                                                               txtReplace.TextChanged,
                                                                               txtPrefix.TextChanged,
                                                                               txtSuffix.TextChanged,
                                                                               txtBaseName.TextChanged,
                                                                               nudStart.ValueChanged,
                                                                               nudDigits.ValueChanged,
                                                                               chkVisibleOnly.CheckedChanged
        If _initializing OrElse IsDisposed OrElse Disposing Then Return
        RefreshModeState()
        RefreshPreview()
    End Sub

    Private Sub RefreshModeState()
        If _initializing OrElse cboMode Is Nothing OrElse txtFind Is Nothing OrElse txtReplace Is Nothing OrElse
           txtPrefix Is Nothing OrElse txtSuffix Is Nothing OrElse txtBaseName Is Nothing OrElse
           nudStart Is Nothing OrElse nudDigits Is Nothing Then Return
        ' A SelectedIndex of -1 (nothing selected) is treated as mode 0, matching RefreshPreview.
        Dim modeIndex As Integer = Math.Max(0, cboMode.SelectedIndex)
        txtFind.Enabled = modeIndex = 0
        txtReplace.Enabled = modeIndex = 0
        txtPrefix.Enabled = modeIndex = 1
        txtSuffix.Enabled = modeIndex = 1
        txtBaseName.Enabled = modeIndex = 2
        nudStart.Enabled = modeIndex = 2
        nudDigits.Enabled = modeIndex = 2
    End Sub

    Private Sub RefreshPreview()
        If _initializing OrElse IsDisposed OrElse Disposing OrElse _layers Is Nothing OrElse listPreview Is Nothing OrElse
           lblSummary Is Nothing OrElse cboMode Is Nothing OrElse nudStart Is Nothing OrElse
           nudDigits Is Nothing OrElse chkVisibleOnly Is Nothing OrElse txtFind Is Nothing OrElse txtReplace Is Nothing OrElse
           txtPrefix Is Nothing OrElse txtSuffix Is Nothing OrElse txtBaseName Is Nothing Then Return

        _previewNames.Clear()
        ' Uniqueness ignores case, so "Layer" and "layer" count as duplicates.
        Dim usedNames = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' The counter only advances for layers that are actually renumbered, so skipped hidden
        ' layers leave no gaps.
        Dim sequentialIndex As Integer = CInt(nudStart.Value)
        Dim digits As Integer = CInt(nudDigits.Value)

        For Each layer In _layers
            If layer Is Nothing Then Continue For
            Dim baseName As String = If(layer.Name, String.Empty)
            Dim candidate = baseName
            ' Layers excluded by the visible-only filter keep their name, but it is still
            ' normalized and deduplicated below.
            If Not chkVisibleOnly.Checked OrElse layer.Visible Then
                Select Case Math.Max(0, cboMode.SelectedIndex)
                    Case 0
                        Dim findText = txtFind.Text
                        If findText.Length > 0 Then candidate = ReplaceIgnoreCase(baseName, findText, txtReplace.Text)
                    Case 1
                        candidate = txtPrefix.Text & baseName & txtSuffix.Text
                    Case 2
                        Dim pattern = txtBaseName.Text.Trim()
                        If pattern.Length = 0 Then pattern = "Layer"
                        ' With base "Layer", start 1 and 2 digits, the results are "Layer 01",
                        ' "Layer 02" and so on; with 0 digits the format string is empty and the
                        ' number prints plainly, as "Layer 1".
                        candidate = pattern & " " & sequentialIndex.ToString(New String("0"c, digits), Globalization.CultureInfo.InvariantCulture)
                        sequentialIndex += 1
                End Select
            End If
            candidate = NormalizeLayerName(candidate)
            ' Each name is checked against earlier results only, so the first layer keeps a
            ' contested name and later ones get a suffix.
            candidate = MakeUnique(candidate, usedNames)
            usedNames.Add(candidate)
            _previewNames.Add(candidate)
        Next

        listPreview.BeginUpdate()
        Try
            listPreview.Items.Clear()
            ' The constructor drops null layers, so both counts match here and row i shows layer i
            ' beside its new name.
            For i = 0 To Math.Min(_layers.Count, _previewNames.Count) - 1
                Dim layer = _layers(i)
                If layer Is Nothing Then Continue For
                Dim item As New ListViewItem(If(layer.Name, String.Empty))
                item.SubItems.Add(_previewNames(i))
                item.SubItems.Add(If(layer.Visible, "Visible", "Hidden"))
                listPreview.Items.Add(item)
            Next
        Finally
            listPreview.EndUpdate()
        End Try

        ' The count covers every layer, including ones whose name did not change.
        lblSummary.Text = _previewNames.Count.ToString(Globalization.CultureInfo.InvariantCulture) & " layers previewed"
    End Sub

    ''' <summary>
    ''' Trims the name, and a blank result becomes "Layer" so that no layer ends up with an empty
    ''' name.
    ''' </summary>
    Private Shared Function NormalizeLayerName(value As String) As String
        Dim normalized As String = If(value, String.Empty).Trim()
        If normalized.Length = 0 Then Return "Layer"
        Return normalized
    End Function

    ''' <summary>
    ''' If "Layer" and "Layer 2" are both taken, this tries "Layer 2", then "Layer 3", and returns
    ''' "Layer 3".
    ''' </summary>
    Private Shared Function MakeUnique(candidate As String, usedNames As HashSet(Of String)) As String
        If Not usedNames.Contains(candidate) Then Return candidate
        Dim index As Integer = 2
        Dim attempt As String
        Do
            attempt = candidate & " " & index.ToString(Globalization.CultureInfo.InvariantCulture)
            index += 1
        Loop While usedNames.Contains(attempt)
        Return attempt
    End Function

    ''' <summary>
    ''' Scans left to right with ordinal ignore-case matching and replaces every non-overlapping
    ''' hit; for example "LayerLAYER" with find "layer" and replace "Bg" gives "BgBg".
    ''' </summary>
    Private Shared Function ReplaceIgnoreCase(source As String, findText As String, replacement As String) As String
        If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(findText) Then Return source
        Dim builder As New StringBuilder()
        Dim position As Integer = 0
        Do
            Dim hit As Integer = source.IndexOf(findText, position, StringComparison.OrdinalIgnoreCase)
            If hit < 0 Then
                builder.Append(source, position, source.Length - position)
                Exit Do
            End If
            builder.Append(source, position, hit - position)
            builder.Append(replacement)
            ' Resuming after the match means the inserted replacement is never searched again, so
            ' a replacement that contains the find text cannot loop.
            position = hit + findText.Length
            If position > source.Length Then Exit Do
        Loop
        Return builder.ToString()
    End Function

End Class

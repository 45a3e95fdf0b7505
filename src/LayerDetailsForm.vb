''' <summary>
''' A dialog for editing a layer's name, notes, tags and color label. The constructor copies the
''' layer's values into the controls, and the read-only properties return the edited values cleaned
''' up. One dictionary maps label names to colors and is used in both directions: to find the
''' starting combo entry from a stored ARGB value, and to turn the chosen entry back into one. A
''' transparent "None" is stored as 0. The preview is redrawn at construction and whenever the
''' selected label changes.
''' </summary>
Public Class LayerDetailsForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' FindLabelIndex counts entries in enumeration order to get a combo index, which matches
    ''' because the combo items come from these same keys.
    ''' </summary>
    Private ReadOnly _labelColors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase) From {
        {"None", Color.Transparent},
        {"Red", Color.FromArgb(235, 82, 82)},
        {"Orange", Color.FromArgb(244, 151, 70)},
        {"Yellow", Color.FromArgb(238, 210, 78)},
        {"Green", Color.FromArgb(87, 205, 132)},
        {"Cyan", Color.FromArgb(72, 205, 236)},
        {"Blue", Color.FromArgb(80, 137, 241)},
        {"Violet", Color.FromArgb(150, 103, 238)},
        {"Magenta", Color.FromArgb(226, 91, 205)}
    }

    Public Sub New(layer As ImageLayer)
        If layer Is Nothing Then
            Throw New ArgumentNullException(NameOf(layer))
        End If

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        txtLayerName.Text = layer.Name
        txtNotes.Text = If(layer.Notes, String.Empty)
        txtTags.Text = If(layer.Tags, String.Empty)

        ' The items are the exact dictionary keys, so the lookups in LabelColorArgb and
        ' UpdatePreview always find the selected name.
        cboLabel.Items.AddRange(_labelColors.Keys.Cast(Of Object)().ToArray())
        cboLabel.SelectedIndex = FindLabelIndex(layer.LabelColorArgb)
        UpdatePreview()
    End Sub

    Public ReadOnly Property LayerName As String
        Get
            Dim value = txtLayerName.Text.Trim()
            ' A blank or whitespace-only name falls back to "Layer".
            Return If(value.Length > 0, value, "Layer")
        End Get
    End Property

    Public ReadOnly Property LayerNotes As String
        Get
            Return txtNotes.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property LayerTags As String
        Get
            Dim value = txtTags.Text.Trim()
            If value.Length = 0 Then Return String.Empty
            ' For example, " a, B ,,A " gives "a, B": parts are trimmed, empty ones are dropped,
            ' and the first spelling is kept among case-insensitive duplicates.
            Dim uniqueTags = value.Split(","c) _
                                  .Select(Function(item) item.Trim()) _
                                  .Where(Function(item) item.Length > 0) _
                                  .Distinct(StringComparer.OrdinalIgnoreCase)
            Return String.Join(", ", uniqueTags)
        End Get
    End Property

    Public ReadOnly Property LabelColorArgb As Integer
        Get
            Dim labelName = If(TryCast(cboLabel.SelectedItem, String), "None")
            Dim labelColor As Color = _labelColors(labelName)
            ' A transparent label is returned as 0, which FindLabelIndex maps back to "None".
            Return If(labelColor.A = 0, 0, labelColor.ToArgb())
        End Get
    End Property

    Private Function FindLabelIndex(argb As Integer) As Integer
        ' This check is needed because Color.Transparent.ToArgb() is not 0, so the loop alone
        ' would never match a stored 0.
        If argb = 0 Then Return 0
        Dim index = 0
        For Each item In _labelColors
            If item.Value.ToArgb() = argb Then Return index
            index += 1
        Next
        ' An ARGB value that matches no label falls back to "None".
        Return 0
    End Function

    Private Sub LabelChanged(sender As Object, e As EventArgs) Handles cboLabel.SelectedIndexChanged
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        Dim labelName = If(TryCast(cboLabel.SelectedItem, String), "None")
        Dim labelColor As Color = _labelColors(labelName)
        pnlLabelPreview.BackColor = If(labelColor.A = 0, Color.FromArgb(26, 32, 45), labelColor)
        lblLabelPreview.Text = If(labelColor.A = 0, "No layer color label", labelName & " layer label")
        ' Light colors get black text; for example, Yellow's brightness is about 0.62.
        lblLabelPreview.ForeColor = If(labelColor.A = 0, Color.FromArgb(188, 202, 224), If(labelColor.GetBrightness() > 0.55F, Color.Black, Color.White))
    End Sub
End Class

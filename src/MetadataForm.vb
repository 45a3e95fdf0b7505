' Loads a document's metadata into editable text boxes and builds a new metadata object from the
' edited text.
Option Explicit On

Public Class MetadataForm

    Private ReadOnly _metadata As DocumentMetadata

    Public Sub New(metadata As DocumentMetadata)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' If Nothing is passed, a new empty metadata object is used so the field reads below have
        ' an object to read from.
        _metadata = If(metadata, New DocumentMetadata())
        txtTitle.Text = _metadata.Title
        txtAuthor.Text = _metadata.Author
        txtCopyright.Text = _metadata.Copyright
        txtKeywords.Text = _metadata.Keywords
        txtDescription.Text = _metadata.Description
    End Sub

    Public Function BuildMetadata() As DocumentMetadata
        ' Builds a fresh object and leaves the constructor's object unchanged. Each field is
        ' trimmed, so "  Draft " becomes "Draft".
        Return New DocumentMetadata With {
            .Title = txtTitle.Text.Trim(),
            .Author = txtAuthor.Text.Trim(),
            .Copyright = txtCopyright.Text.Trim(),
            .Keywords = txtKeywords.Text.Trim(),
            .Description = txtDescription.Text.Trim()
        }
    End Function

End Class

''' <summary>
''' Descriptive fields of a document, saved as "Metadata" in the project.json of a .zdps file.
''' </summary>
Public NotInheritable Class DocumentMetadata
    Public Property Title As String = String.Empty
    Public Property Author As String = String.Empty
    Public Property Copyright As String = String.Empty
    Public Property Keywords As String = String.Empty
    Public Property Description As String = String.Empty

    ''' <summary>
    ''' A JSON null loads as Nothing; the copy turns it back into an empty string.
    ''' </summary>
    Public Function DeepClone() As DocumentMetadata
        Return New DocumentMetadata With {
            .Title = If(Title, String.Empty),
            .Author = If(Author, String.Empty),
            .Copyright = If(Copyright, String.Empty),
            .Keywords = If(Keywords, String.Empty),
            .Description = If(Description, String.Empty)
        }
    End Function
End Class

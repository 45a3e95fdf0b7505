''' <summary>
''' Resolves an image file name against an Assets folder under the application base directory, then
''' the base directory itself, returning the first copy that decodes or Nothing.
''' </summary>
Public NotInheritable Class AssetService
    Private Sub New()
    End Sub

    Public Shared Function TryLoadBitmap(fileName As String) As Bitmap
        If String.IsNullOrWhiteSpace(fileName) Then Return Nothing

        Dim candidatePaths As New List(Of String) From {
            IO.Path.Combine(AppContext.BaseDirectory, "Assets", fileName),
            IO.Path.Combine(AppContext.BaseDirectory, fileName)
        }

        For Each candidate In candidatePaths
            If Not IO.File.Exists(candidate) Then Continue For

            Try
                Using source As New Bitmap(candidate)
                    ' Copies into a detached bitmap so the file-backed source can be disposed and
                    ' the file released.
                    Return New Bitmap(source)
                End Using
            Catch ex As Exception
                AppLogger.LogException("Asset load warning: " & fileName, ex)
            End Try
        Next

        Return Nothing
    End Function
End Class

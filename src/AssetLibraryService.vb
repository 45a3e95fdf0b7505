Option Strict On
Option Explicit On

''' <summary>
''' The local asset library: copies of supported images in AppPaths.AssetLibraryDirectory.
''' Imports never overwrite an asset (a taken name gets _2, _3, ...), and removal only deletes
''' files inside the library.
''' </summary>
Public NotInheritable Class AssetLibraryService
    Private Shared ReadOnly SupportedExtensions As String() = {".png", ".jpg", ".jpeg", ".bmp", ".gif", ".tif", ".tiff"}

    Public Sub EnsureLibrary()
        Directory.CreateDirectory(AppPaths.AssetLibraryDirectory)
    End Sub

    ''' <summary>
    ''' Full paths of the library's images, ordered by file name.
    ''' </summary>
    Public Function GetAssets() As List(Of String)
        EnsureLibrary()
        Return Directory.GetFiles(AppPaths.AssetLibraryDirectory).Where(AddressOf IsSupported).OrderBy(Function(p) Path.GetFileName(p), StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    ''' <summary>
    ''' Copies the supported files into the library and returns the paths of the new copies.
    ''' </summary>
    Public Function ImportFiles(filePaths As IEnumerable(Of String)) As List(Of String)
        EnsureLibrary()
        Dim imported As New List(Of String)()
        For Each filePath In filePaths.Where(Function(p) IsSupported(p) AndAlso File.Exists(p))
            Dim target = BatchProcessorForm.UniqueOutputPath(AppPaths.AssetLibraryDirectory, ExportService.SafeFileName(Path.GetFileNameWithoutExtension(filePath)), Path.GetExtension(filePath).ToLowerInvariant())
            File.Copy(filePath, target, False)
            imported.Add(target)
        Next
        Return imported
    End Function

    ''' <summary>
    ''' Imports the supported images at the top level of the folder.
    ''' </summary>
    Public Function ImportFolder(folderPath As String) As List(Of String)
        Return ImportFiles(Directory.GetFiles(folderPath).OrderBy(Function(p) p, StringComparer.OrdinalIgnoreCase))
    End Function

    Public Sub RemoveAsset(assetPath As String)
        Dim fullPath = Path.GetFullPath(assetPath)
        Dim library = Path.GetFullPath(AppPaths.AssetLibraryDirectory).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not fullPath.StartsWith(library, StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException("Only files inside the asset library can be removed.")
        End If
        File.Delete(fullPath)
    End Sub

    Private Shared Function IsSupported(filePath As String) As Boolean
        Return SupportedExtensions.Contains(Path.GetExtension(filePath).ToLowerInvariant())
    End Function
End Class

' Saves and loads a layered image project as a ZIP archive that holds one PNG per layer under
' layers/ and a project.json manifest. Save validates sizes and writes the whole archive to a
' uniquely named temporary file beside the destination. Only after that does it swap the file into
' place, so an existing project is overwritten only by a finished archive. Load reads the manifest
' first and checks its format version and size ranges. It then decodes each referenced layer image
' and reads newer fields only from manifests whose version has them, repairing or dropping bad
' entries. Both methods share the canvas and layer-count limits and the JSON options.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text.Json

Public NotInheritable Class ProjectFileService

    ''' <summary>
    ''' Upper bound for canvas width and height and for each side of every layer bitmap, checked on
    ''' both save and load.
    ''' </summary>
    Private Const MaximumCanvasDimension As Integer = 32768
    ''' <summary>
    ''' Save and Load both require between 1 and this many layers.
    ''' </summary>
    Private Const MaximumLayerCount As Integer = 4096
    ''' <summary>
    ''' Output is indented on write, and property matching is case-insensitive on read, so manifests
    ''' whose keys are cased differently still deserialize.
    ''' </summary>
    Private Shared ReadOnly JsonOptions As New JsonSerializerOptions With {.WriteIndented = True, .PropertyNameCaseInsensitive = True}

    ''' <summary>
    ''' All range checks run before any file or directory is touched, so an out-of-range document
    ''' throws without leaving anything on disk.
    ''' </summary>
    Public Sub Save(document As ProjectDocument, filePath As String, Optional updateDocumentPath As Boolean = True)
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        If document.CanvasSize.Width < 1 OrElse document.CanvasSize.Height < 1 OrElse document.CanvasSize.Width > MaximumCanvasDimension OrElse document.CanvasSize.Height > MaximumCanvasDimension Then
            Throw New InvalidDataException("The document canvas size is outside the supported native-project range.")
        End If
        If document.Layers.Count < 1 OrElse document.Layers.Count > MaximumLayerCount Then
            Throw New InvalidDataException("The document layer count is outside the supported native-project range.")
        End If

        ' A relative path resolves against the current directory, and a path with no directory
        ' part is rejected.
        Dim fullPath As String = Path.GetFullPath(filePath)
        Dim destinationDirectory As String = Path.GetDirectoryName(fullPath)
        If String.IsNullOrWhiteSpace(destinationDirectory) Then Throw New InvalidOperationException("Project destination is invalid.")
        Directory.CreateDirectory(destinationDirectory)

        ' The temp name is the target name plus ".tmp-" and 32 hex digits, in the same directory
        ' so the later replace or move stays on one volume; CreateNew throws instead of
        ' overwriting a file that already exists.
        Dim temporaryPath As String = fullPath & ".tmp-" & Guid.NewGuid().ToString("N")
        Try
            Using stream As New FileStream(temporaryPath, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.None)
                ' With leaveOpen False, disposing the archive writes the central directory and
                ' closes the file; both Using blocks must end before the temp file is moved, or
                ' the moved archive would be incomplete.
                Using archive As New ZipArchive(stream, ZipArchiveMode.Create, False)
                    ' The manifest keeps its default FormatVersion of 8, and its lists start empty
                    ' and are filled below.
                    Dim manifest As New ProjectManifest With {.Name = document.Name, .Width = document.CanvasSize.Width, .Height = document.CanvasSize.Height, .ActiveLayerIndex = document.ActiveLayerIndex, .Metadata = document.Metadata.DeepClone()}

                    For layerIndex As Integer = 0 To document.Layers.Count - 1
                        Dim layer As ImageLayer = document.Layers(layerIndex)
                        ' A layer may be larger than the canvas but must stay within the same
                        ' per-side cap.
                        If layer.Bitmap.Width < 1 OrElse layer.Bitmap.Height < 1 OrElse layer.Bitmap.Width > MaximumCanvasDimension OrElse layer.Bitmap.Height > MaximumCanvasDimension Then
                            Throw New InvalidDataException("A layer image is outside the supported native-project range.")
                        End If
                        ' The asset name comes from the layer's position, padded to four digits:
                        ' index 0 gives layers/0000.png and index 12 gives layers/0012.png; four
                        ' digits cover the highest index, 4095.
                        Dim asset As String = "layers/" & layerIndex.ToString("0000", CultureInfo.InvariantCulture) & ".png"
                        manifest.Layers.Add(New LayerManifest With {.Id = layer.Id, .Name = layer.Name, .Visible = layer.Visible, .Opacity = layer.Opacity, .OffsetX = layer.OffsetX, .OffsetY = layer.OffsetY, .IsLocked = layer.IsLocked, .BlendMode = layer.BlendMode, .LabelColorArgb = layer.LabelColorArgb, .Notes = layer.Notes, .Tags = layer.Tags, .Asset = asset})

                        Dim entry As ZipArchiveEntry = archive.CreateEntry(asset, CompressionLevel.Optimal)
                        Using entryStream As Stream = entry.Open()
                            ' An entry stream in Create mode is write-only and not seekable, so
                            ' the PNG is encoded into a seekable buffer first and then copied in.
                            Using pngBuffer As New MemoryStream()
                                layer.Bitmap.Save(pngBuffer, System.Drawing.Imaging.ImageFormat.Png)
                                pngBuffer.WriteTo(entryStream)
                            End Using
                        End Using
                    Next

                    ' Comps are cloned unfiltered, guides skip null entries, and selections also
                    ' skip entries with empty bounds.
                    For Each layerComp As LayerComp In document.LayerComps
                        manifest.LayerComps.Add(layerComp.DeepClone())
                    Next

                    For Each guide As CanvasGuide In document.Guides
                        If guide IsNot Nothing Then manifest.Guides.Add(guide.DeepClone())
                    Next

                    For Each selection As NamedSelection In document.NamedSelections
                        If selection IsNot Nothing AndAlso selection.Bounds.Width > 0 AndAlso selection.Bounds.Height > 0 Then manifest.NamedSelections.Add(selection.DeepClone())
                    Next

                    ' The manifest is written last because the layer loop above fills it in.
                    Dim manifestEntry As ZipArchiveEntry = archive.CreateEntry("project.json", CompressionLevel.Optimal)
                    Using manifestStream As Stream = manifestEntry.Open()
                        JsonSerializer.Serialize(manifestStream, manifest, JsonOptions)
                    End Using
                End Using
            End Using

            ' When the target exists, File.Replace swaps the temp file into place and keeps the
            ' old file as .bak. The backup is then deleted, and delete errors are ignored so they
            ' cannot fail a save that has already completed.
            If File.Exists(fullPath) Then
                Dim backupPath As String = fullPath & ".bak"
                Try
                    File.Replace(temporaryPath, fullPath, backupPath, True)
                    Try
                        If File.Exists(backupPath) Then File.Delete(backupPath)
                    Catch
                    End Try
                Catch ex As PlatformNotSupportedException
                    ' Where Replace is not supported, the temp file is copied over the target and
                    ' then deleted.
                    File.Copy(temporaryPath, fullPath, True)
                    File.Delete(temporaryPath)
                End Try
            Else
                ' With no existing target, a move renames the finished temp file into place.
                File.Move(temporaryPath, fullPath)
            End If
            ' FilePath changes only after the file is in place, so a failed save leaves the
            ' document's previous path.
            If updateDocumentPath Then document.FilePath = fullPath
        Finally
            ' After a successful replace or move the temp file is already gone; after a failure it
            ' is removed here, and errors are swallowed so they do not mask the original
            ' exception.
            Try
                If File.Exists(temporaryPath) Then File.Delete(temporaryPath)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new document owned by the caller; if anything fails after the document is created,
    ''' it is disposed and the exception rethrown.
    ''' </summary>
    Public Function Load(filePath As String) As ProjectDocument
        Dim fullPath As String = Path.GetFullPath(filePath)
        Using archive As ZipArchive = ZipFile.OpenRead(fullPath)
            Dim manifestEntry As ZipArchiveEntry = archive.GetEntry("project.json")
            If manifestEntry Is Nothing Then Throw New InvalidDataException("The project manifest is missing.")

            Dim manifest As ProjectManifest
            Using manifestStream As Stream = manifestEntry.Open()
                manifest = JsonSerializer.Deserialize(Of ProjectManifest)(manifestStream, JsonOptions)
            End Using
            ' Versions 1 to 8 are accepted, and later fields are read only from manifests new
            ' enough to have them: locking from 2, blend mode from 3, metadata and comps from 5,
            ' guides from 6, label colour and notes from 7, and tags and named selections from 8.
            If manifest Is Nothing OrElse manifest.FormatVersion < 1 OrElse manifest.FormatVersion > 8 Then Throw New InvalidDataException("Unsupported project format.")
            If manifest.Width < 1 OrElse manifest.Height < 1 OrElse manifest.Width > MaximumCanvasDimension OrElse manifest.Height > MaximumCanvasDimension Then Throw New InvalidDataException("Invalid or unsupported canvas size.")
            If manifest.Layers Is Nothing OrElse manifest.Layers.Count < 1 OrElse manifest.Layers.Count > MaximumLayerCount Then Throw New InvalidDataException("Invalid or unsupported layer count.")

            ' A blank manifest name falls back to the file name without its extension.
            Dim name As String = If(String.IsNullOrWhiteSpace(manifest.Name), Path.GetFileNameWithoutExtension(fullPath), manifest.Name)
            Dim document As New ProjectDocument(name, New Size(manifest.Width, manifest.Height)) With {.FilePath = fullPath}
            If manifest.FormatVersion >= 5 AndAlso manifest.Metadata IsNot Nothing Then document.Metadata = manifest.Metadata.DeepClone()
            ' The first layer to use an Id keeps it; an empty or repeated Id is replaced with a
            ' fresh Guid, so loaded layers never share an Id.
            Dim usedLayerIds As New HashSet(Of Guid)()
            Try
                For Each layerManifest As LayerManifest In manifest.Layers
                    If layerManifest Is Nothing OrElse String.IsNullOrWhiteSpace(layerManifest.Asset) Then Throw New InvalidDataException("A layer asset reference is invalid.")
                    Dim entry As ZipArchiveEntry = archive.GetEntry(layerManifest.Asset)
                    If entry Is Nothing Then Throw New InvalidDataException("Missing layer asset: " & layerManifest.Asset)

                    Using entryStream As Stream = entry.Open()
                        ' The decoded image is range-checked and copied into a new Bitmap, so the
                        ' layer does not depend on the entry stream that closes at the end of this
                        ' block.
                        Using decodedImage As Image = Image.FromStream(entryStream)
                            If decodedImage.Width < 1 OrElse decodedImage.Height < 1 OrElse decodedImage.Width > MaximumCanvasDimension OrElse decodedImage.Height > MaximumCanvasDimension Then Throw New InvalidDataException("A layer image has unsupported dimensions.")
                            Dim bitmap As New Bitmap(decodedImage)
                            Dim layerId As Guid = layerManifest.Id
                            If layerId = Guid.Empty OrElse Not usedLayerIds.Add(layerId) Then
                                layerId = Guid.NewGuid()
                                usedLayerIds.Add(layerId)
                            End If
                            ' Opacity is clamped to 0..1, so 1.5 becomes 1. A blend value not
                            ' defined in the enum falls back to Normal, and null notes or tags
                            ' become empty strings.
                            document.Layers.Add(New ImageLayer(If(String.IsNullOrWhiteSpace(layerManifest.Name), "Layer", layerManifest.Name), bitmap) With {.Id = layerId, .Visible = layerManifest.Visible, .Opacity = Math.Clamp(layerManifest.Opacity, 0F, 1F), .OffsetX = layerManifest.OffsetX, .OffsetY = layerManifest.OffsetY, .IsLocked = If(manifest.FormatVersion >= 2, layerManifest.IsLocked, False), .BlendMode = If(manifest.FormatVersion >= 3 AndAlso [Enum].IsDefined(GetType(LayerBlendMode), layerManifest.BlendMode), CType(layerManifest.BlendMode, LayerBlendMode), LayerBlendMode.Normal), .LabelColorArgb = If(manifest.FormatVersion >= 7, layerManifest.LabelColorArgb, 0), .Notes = If(manifest.FormatVersion >= 7 AndAlso layerManifest.Notes IsNot Nothing, layerManifest.Notes, String.Empty), .Tags = If(manifest.FormatVersion >= 8 AndAlso layerManifest.Tags IsNot Nothing, layerManifest.Tags, String.Empty)})
                        End Using
                    End Using
                Next

                ' The manifest already requires at least one layer, and each layer either adds one
                ' or throws, so this is a final guard.
                If document.Layers.Count = 0 Then Throw New InvalidDataException("Project contains no layers.")
                ' An out-of-range index is clamped: 7 with three layers becomes 2, and -1 becomes
                ' 0.
                document.ActiveLayerIndex = Math.Clamp(manifest.ActiveLayerIndex, 0, document.Layers.Count - 1)

                If manifest.FormatVersion >= 5 AndAlso manifest.LayerComps IsNot Nothing Then
                    For Each layerComp As LayerComp In manifest.LayerComps
                        If layerComp Is Nothing Then Continue For
                        Dim validatedComp As LayerComp = layerComp.DeepClone()
                        If validatedComp.Id = Guid.Empty Then validatedComp.Id = Guid.NewGuid()
                        If String.IsNullOrWhiteSpace(validatedComp.Name) Then validatedComp.Name = "Layer Comp"
                        ' States with no layer id are removed; states that name layers absent from
                        ' this document are kept.
                        validatedComp.States.RemoveAll(Function(state As LayerCompState) state Is Nothing OrElse state.LayerId = Guid.Empty)
                        document.LayerComps.Add(validatedComp)
                    Next
                End If

                If manifest.FormatVersion >= 6 AndAlso manifest.Guides IsNot Nothing Then
                    For Each guide As CanvasGuide In manifest.Guides
                        If guide Is Nothing OrElse Not [Enum].IsDefined(GetType(CanvasGuideOrientation), guide.Orientation) Then Continue For
                        ' Vertical guides are bounded by the width and any other orientation by
                        ' the height. A position equal to the limit is kept: on an 800-wide
                        ' canvas, a vertical guide at 800 stays and one at 801 is dropped.
                        Dim limit As Integer = If(guide.Orientation = CanvasGuideOrientation.Vertical, document.CanvasSize.Width, document.CanvasSize.Height)
                        If guide.Position < 0 OrElse guide.Position > limit Then Continue For
                        Dim validatedGuide As CanvasGuide = guide.DeepClone()
                        If validatedGuide.Id = Guid.Empty Then validatedGuide.Id = Guid.NewGuid()
                        document.Guides.Add(validatedGuide)
                    Next
                End If

                If manifest.FormatVersion >= 8 AndAlso manifest.NamedSelections IsNot Nothing Then
                    For Each selection As NamedSelection In manifest.NamedSelections
                        If selection Is Nothing Then Continue For
                        ' Selections are clipped to the canvas: on a 100×100 canvas, bounds
                        ' (90,90,20,20) become (90,90,10,10), and bounds fully outside clip to
                        ' empty and are skipped.
                        Dim bounds As Rectangle = Rectangle.Intersect(New Rectangle(Point.Empty, document.CanvasSize), selection.Bounds)
                        If bounds.Width < 1 OrElse bounds.Height < 1 Then Continue For
                        Dim validatedSelection As NamedSelection = selection.DeepClone()
                        If validatedSelection.Id = Guid.Empty Then validatedSelection.Id = Guid.NewGuid()
                        validatedSelection.Name = If(String.IsNullOrWhiteSpace(validatedSelection.Name), "Selection", validatedSelection.Name.Trim())
                        validatedSelection.Bounds = bounds
                        document.NamedSelections.Add(validatedSelection)
                    Next
                End If

                Return document
            Catch
                document.Dispose()
                Throw
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Shape of project.json. A property missing from the JSON keeps its initializer, but an
    ''' explicit null is deserialized as null, which is why Load null-checks the lists.
    ''' </summary>
    Private NotInheritable Class ProjectManifest
        Public Property FormatVersion As Integer = 8
        Public Property Name As String = String.Empty
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property ActiveLayerIndex As Integer
        Public Property Layers As New List(Of LayerManifest)()
        Public Property Metadata As New DocumentMetadata()
        Public Property LayerComps As New List(Of LayerComp)()
        Public Property Guides As New List(Of CanvasGuide)()
        Public Property NamedSelections As New List(Of NamedSelection)()
    End Class

    ''' <summary>
    ''' One entry per layer; Asset is the archive path of the layer's PNG and is the only link
    ''' between this metadata and its image.
    ''' </summary>
    Private NotInheritable Class LayerManifest
        Public Property Id As Guid
        Public Property Name As String = String.Empty
        Public Property Visible As Boolean
        Public Property Opacity As Single
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
        Public Property IsLocked As Boolean
        ''' <summary>
        ''' Stored as a number, so a manifest can hold any integer here, which Load checks with
        ''' Enum.IsDefined.
        ''' </summary>
        Public Property BlendMode As LayerBlendMode
        Public Property LabelColorArgb As Integer
        Public Property Notes As String = String.Empty
        Public Property Tags As String = String.Empty
        Public Property Asset As String = String.Empty
    End Class
End Class

' Shows a dialog that lists the image files in a local asset library, previews the selected one,
' and lets the user import files or folders, remove an asset, open the library folder, or pick an
' asset by double-clicking. _assetPaths holds full paths in the same order as the list box's
' file-name items, so a list index maps straight to a path. Every change goes through
' RefreshAssets, which reloads both and then updates the preview. A caller reads SelectedAssetPath
' after the dialog closes with OK. The form owns each preview bitmap and disposes it on every
' selection change and on close.
Imports System.Globalization
Imports System.IO

Public Class AssetLibraryForm
    Private ReadOnly _service As New AssetLibraryService()
    ''' <summary>
    ''' The whole list is replaced on each refresh, so a list box index is only meaningful here once
    ''' RefreshAssets has rebuilt the items from the same list.
    ''' </summary>
    Private _assetPaths As New System.Collections.Generic.List(Of String)()

    Private Shared Sub ConfigureAction(button As FuturisticButton, caption As String, role As FuturisticButtonRole)
        button.Text = caption
        button.AutoSize = True
        button.MinimumSize = New Size(122, 38)
        button.Role = role
    End Sub

    Public ReadOnly Property SelectedAssetPath As String
        Get
            ' Returns an empty string instead of throwing when nothing is selected (index -1) or
            ' the index falls outside the path list.
            If lstAssets.SelectedIndex < 0 OrElse lstAssets.SelectedIndex >= _assetPaths.Count Then Return String.Empty
            Return _assetPaths(lstAssets.SelectedIndex)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        AddHandler btnImportFiles.Click, AddressOf ImportFiles_Click
        AddHandler btnImportFolder.Click, AddressOf ImportFolder_Click
        AddHandler btnRemove.Click, AddressOf RemoveAsset_Click
        AddHandler btnOpenFolder.Click, AddressOf OpenFolder_Click
        AddHandler lstAssets.SelectedIndexChanged, AddressOf AssetSelectionChanged
        AddHandler lstAssets.DoubleClick, AddressOf AssetDoubleClick
        AddHandler FormClosed, AddressOf AssetLibraryForm_FormClosed
        RefreshAssets()
    End Sub

    Private Sub RefreshAssets(Optional preferredPath As String = Nothing)
        _assetPaths = _service.GetAssets()
        lstAssets.BeginUpdate()
        Try
            lstAssets.Items.Clear()
            For Each assetPath In _assetPaths
                lstAssets.Items.Add(Path.GetFileName(assetPath))
            Next

            If _assetPaths.Count > 0 Then
                ' The comparison ignores case. If the preferred path is not in the reloaded list,
                ' FindIndex gives -1, and Math.Max turns that into 0, so the first item is
                ' selected.
                Dim selectedIndex = If(String.IsNullOrWhiteSpace(preferredPath), 0, _assetPaths.FindIndex(Function(candidate) String.Equals(candidate, preferredPath, StringComparison.OrdinalIgnoreCase)))
                lstAssets.SelectedIndex = Math.Max(0, selectedIndex)
            End If
        Finally
            lstAssets.EndUpdate()
        End Try
        ' Setting SelectedIndex already raises SelectionChanged, but that event never fires for an
        ' empty list, so this call is what clears the preview and disables the buttons then.
        UpdatePreview()
    End Sub

    Private Sub ImportFiles_Click(sender As Object, e As EventArgs)
        Using chooser As New OpenFileDialog()
            chooser.Filter = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff|All files|*.*"
            chooser.Multiselect = True
            chooser.Title = "Import Assets"
            If chooser.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Dim imported = _service.ImportFiles(chooser.FileNames)
                ' Selects the last path the service reports as imported, so importing three files
                ' shows the third. An empty result falls back to the first item.
                RefreshAssets(If(imported.Count > 0, imported(imported.Count - 1), Nothing))
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Asset Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub ImportFolder_Click(sender As Object, e As EventArgs)
        Using chooser As New FolderBrowserDialog()
            chooser.Description = "Import supported images from this folder into the Dravoto Asset Library"
            If chooser.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Dim imported = _service.ImportFolder(chooser.SelectedPath)
                RefreshAssets(If(imported.Count > 0, imported(imported.Count - 1), Nothing))
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Asset Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub RemoveAsset_Click(sender As Object, e As EventArgs)
        Dim assetPath = SelectedAssetPath
        If String.IsNullOrWhiteSpace(assetPath) Then Return
        If MessageBox.Show(Me, "Remove this asset from the local library?" & Environment.NewLine & Path.GetFileName(assetPath), "Asset Library", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Try
            _service.RemoveAsset(assetPath)
            ' No preferred path is passed, so the selection returns to the first remaining asset.
            RefreshAssets()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Asset Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OpenFolder_Click(sender As Object, e As EventArgs)
        Try
            ' Runs first so the shell is not asked to open a folder that does not exist yet.
            _service.EnsureLibrary()
            ShellLauncher.Open(AppPaths.AssetLibraryDirectory)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Asset Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AssetSelectionChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub AssetDoubleClick(sender As Object, e As EventArgs)
        If String.IsNullOrWhiteSpace(SelectedAssetPath) Then Return
        ' The OK result tells the caller to read SelectedAssetPath. FormClosed then disposes only
        ' the preview, not the path list.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub AssetLibraryForm_FormClosed(sender As Object, e As FormClosedEventArgs)
        If picPreview.Image IsNot Nothing Then
            picPreview.Image.Dispose()
            picPreview.Image = Nothing
        End If
    End Sub

    Private Sub UpdatePreview()
        If picPreview.Image IsNot Nothing Then
            Dim oldImage = picPreview.Image
            ' Detaches the image before disposing it, so the PictureBox never paints a disposed
            ' image.
            picPreview.Image = Nothing
            oldImage.Dispose()
        End If
        Dim assetPath = SelectedAssetPath
        btnUseAsset.Enabled = Not String.IsNullOrWhiteSpace(assetPath)
        btnRemove.Enabled = btnUseAsset.Enabled
        If String.IsNullOrWhiteSpace(assetPath) OrElse Not File.Exists(assetPath) Then
            lblDetails.Text = "No asset selected"
            Return
        End If
        Try
            Using sourceImage = Image.FromFile(assetPath)
                ' Copies the image into a new Bitmap so the file handle that Image.FromFile holds
                ' is released when the Using block ends. This leaves the file free to be removed
                ' from the library.
                picPreview.Image = New Bitmap(sourceImage)
                lblDetails.Text = Path.GetFileName(assetPath) & Environment.NewLine &
                                  sourceImage.Width.ToString(CultureInfo.InvariantCulture) & " × " & sourceImage.Height.ToString(CultureInfo.InvariantCulture) & " px"
            End Using
        Catch ex As Exception
            ' Decoding errors, such as a corrupt or non-image file, are shown in the label instead
            ' of escaping the selection event. The buttons stay enabled, so the entry can still be
            ' removed.
            lblDetails.Text = "Preview unavailable: " & ex.Message
        End Try
    End Sub
End Class

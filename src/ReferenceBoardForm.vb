' Keeps a list of chosen image file paths and previews whichever one is selected, showing its file
' name and pixel size. Add, remove and clear edit the list, and each selection change loads the
' preview. ReplacePreview is the one place the picture box image is swapped and the old one
' disposed, and closing the form runs it once more.
Imports System.IO
Imports System.Globalization

Public Class ReferenceBoardForm

    Public Sub New()
        InitializeComponent()
        Call FuturisticThemeService.ApplyStudioForm(Me)
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Using dialog As New OpenFileDialog()
            dialog.Title = "Add Reference Images"
            dialog.Filter = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff"
            dialog.Multiselect = True
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            For Each path In dialog.FileNames
                ' Duplicates are skipped by exact string equality, so only identical path text is
                ' treated as already present.
                If Not lstReferences.Items.Contains(path) Then lstReferences.Items.Add(path)
            Next
            ' Setting the index raises SelectedIndexChanged, which loads the first preview.
            If lstReferences.SelectedIndex < 0 AndAlso lstReferences.Items.Count > 0 Then lstReferences.SelectedIndex = 0
        End Using
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If lstReferences.SelectedIndex < 0 Then Return
        Dim removedIndex = lstReferences.SelectedIndex
        lstReferences.Items.RemoveAt(removedIndex)
        ' Keeps the selection near the removed row. With 3 items and index 2 removed, 2 remain and
        ' Min(1, 2) selects index 1.
        If lstReferences.Items.Count > 0 Then lstReferences.SelectedIndex = Math.Min(lstReferences.Items.Count - 1, removedIndex)
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        lstReferences.Items.Clear()
        ReplacePreview(Nothing)
        lblInfo.Text = "No reference selected"
    End Sub

    Private Sub btnCopyPath_Click(sender As Object, e As EventArgs) Handles btnCopyPath.Click
        Dim path = CurrentPath()
        If Not String.IsNullOrWhiteSpace(path) Then Clipboard.SetText(path)
    End Sub

    Private Sub lstReferences_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstReferences.SelectedIndexChanged
        Dim filePath = CurrentPath()
        If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then
            ReplacePreview(Nothing)
            lblInfo.Text = "No reference selected"
            Return
        End If
        Try
            ' The share flags let other programs keep writing to, or delete, the file while it is
            ' read.
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                Using loaded = Image.FromStream(stream)
                    ' Copying into a new Bitmap frees the image from the stream, since an image
                    ' from Image.FromStream needs its stream open for its whole life.
                    ReplacePreview(New Bitmap(loaded))
                    lblInfo.Text = $"{Path.GetFileName(filePath)}  •  {loaded.Width.ToString(CultureInfo.InvariantCulture)} × {loaded.Height.ToString(CultureInfo.InvariantCulture)}"
                End Using
            End Using
        Catch ex As Exception
            ReplacePreview(Nothing)
            lblInfo.Text = "Unable to preview: " & ex.Message
        End Try
    End Sub

    Private Function CurrentPath() As String
        Return If(lstReferences.SelectedItem Is Nothing, String.Empty, lstReferences.SelectedItem.ToString())
    End Function

    Private Sub ReplacePreview(newImage As Image)
        Dim previous = picPreview.Image
        picPreview.Image = newImage
        ' The old image is disposed only after the box stops showing it.
        previous?.Dispose()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ReplacePreview(Nothing)
        MyBase.OnFormClosed(e)
    End Sub

End Class

' Shows a dialog that lists the .zdps recovery copies in the autosave directory, newest first, and
' lets the user pick one to restore, delete one, or open the folder. The constructor applies the
' theme and fills the list. RefreshFiles rebuilds the list from disk, selects the newest entry and
' then syncs the buttons. Each item's Tag holds the file's full path, which SelectedRecoveryPath
' reads back. Open closes the dialog with DialogResult.OK, so the caller reads
' SelectedRecoveryPath to find the file to restore.
Imports System.Globalization

Public Class RecoveryCenterForm
    Inherits CommercialFormBase

    Public ReadOnly Property SelectedRecoveryPath As String
        Get
            If lstRecovery.SelectedItems.Count = 0 Then Return String.Empty
            ' Tag holds the full path set in RefreshFiles, while the item text is only the file
            ' name.
            Return Convert.ToString(lstRecovery.SelectedItems(0).Tag, CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        RefreshFiles()
    End Sub

    Private Sub RefreshFiles()
        lstRecovery.BeginUpdate()
        Try
            lstRecovery.Items.Clear()
            AppPaths.EnsureCreated()
            ' Files are sorted by UTC last-write time, newest first, so the auto-selected first
            ' item is the latest copy. Subfolders are ignored.
            For Each path In IO.Directory.GetFiles(AppPaths.AutosaveDirectory, "*.zdps", IO.SearchOption.TopDirectoryOnly).OrderByDescending(Function(candidate) IO.File.GetLastWriteTimeUtc(candidate))
                Dim info As IO.FileInfo = New IO.FileInfo(path)
                Dim item As ListViewItem = New ListViewItem(IO.Path.GetFileName(path))
                ' The display uses local time in the short "g" format, while sorting used UTC.
                item.SubItems.Add(info.LastWriteTime.ToString("g", CultureInfo.CurrentCulture))
                item.SubItems.Add(FormatBytes(info.Length))
                item.Tag = path
                lstRecovery.Items.Add(item)
            Next

            lblSummary.Text = If(lstRecovery.Items.Count = 0, "No recovery copies are currently available.", lstRecovery.Items.Count.ToString(CultureInfo.InvariantCulture) & " recovery copy/copies available. Select one to restore it as an editable document.")
            ' Pre-selecting the newest copy lets the user press Open straight away.
            If lstRecovery.Items.Count > 0 Then lstRecovery.Items(0).Selected = True
        Catch ex As Exception
            ' If the read fails, the list may be partly filled, and the summary shows the error
            ' instead.
            AppLogger.LogException("Recovery Center refresh failed", ex)
            lblSummary.Text = "Recovery storage could not be read: " & ex.Message
        Finally
            lstRecovery.EndUpdate()
        End Try
        ' This runs outside the Try, so the buttons match the selection even after a failed read.
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Sizes use 1024-based units with one decimal. For example, 1536 becomes "1.5 KB" and 1023
    ''' becomes "1023 B".
    ''' </summary>
    Private Shared Function FormatBytes(length As Long) As String
        If length >= 1073741824L Then Return (length / 1073741824.0).ToString("0.0", CultureInfo.InvariantCulture) & " GB"
        If length >= 1048576L Then Return (length / 1048576.0).ToString("0.0", CultureInfo.InvariantCulture) & " MB"
        If length >= 1024L Then Return (length / 1024.0).ToString("0.0", CultureInfo.InvariantCulture) & " KB"
        Return length.ToString(CultureInfo.InvariantCulture) & " B"
    End Function

    Private Sub UpdateButtons()
        Dim hasSelection As Boolean = lstRecovery.SelectedItems.Count > 0
        btnOpen.Enabled = hasSelection
        btnDelete.Enabled = hasSelection
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        ' OK is set only when an item is selected. Otherwise the dialog stays open.
        If Not String.IsNullOrWhiteSpace(SelectedRecoveryPath) Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshFiles()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim path As String = SelectedRecoveryPath
        If String.IsNullOrWhiteSpace(path) Then Exit Sub
        If MessageBox.Show(Me, "Delete this recovery copy?" & Environment.NewLine & IO.Path.GetFileName(path), "Delete Recovery Copy", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        Try
            IO.File.Delete(path)
            ' Reloading after a delete drops the removed file and selects the newest copy that
            ' remains.
            RefreshFiles()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Recovery Center", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOpenFolder_Click(sender As Object, e As EventArgs) Handles btnOpenFolder.Click
        Try
            AppPaths.EnsureCreated()
            ShellLauncher.Open(AppPaths.AutosaveDirectory)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Recovery Center", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lstRecovery_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRecovery.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub lstRecovery_DoubleClick(sender As Object, e As EventArgs) Handles lstRecovery.DoubleClick
        ' A double-click reuses the Open path, so it also does nothing when no item is selected.
        btnOpen_Click(sender, e)
    End Sub
End Class

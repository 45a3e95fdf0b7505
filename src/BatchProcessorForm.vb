' A Windows Forms dialog queues image paths and lets the user pick one filter, a scale percentage
' and an export folder. It then writes each image as a PNG into that folder. StartClicked takes a
' snapshot of the list and settings, then runs one file at a time on the thread pool with
' Task.Run, awaiting each so that status, progress and counts update on the UI thread between
' items. One CancellationTokenSource field is shared by the Cancel button, form closing and the
' worker; it is recreated for each run. SetBusy brackets a run so the inputs cannot change while
' it is in progress. Errors on single files are collected and reported together, while
' cancellation ends the whole loop.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms

Public Class BatchProcessorForm
    ''' <summary>
    ''' Stays Nothing until the first run, then is replaced by StartClicked for each run;
    ''' CancelJobClicked and OnFormClosing cancel it, and the worker reads its token.
    ''' </summary>
    Private _cancellation As CancellationTokenSource

    Private Shared Sub ConfigureButton(button As Button, caption As String, width As Integer)
        button.Text = caption
        button.AutoSize = True
        ' With AutoSize on, the width argument acts only as a floor, so a long caption can still
        ' widen the button beyond it.
        button.MinimumSize = New Size(width, 36)
        button.Margin = New Padding(3)
    End Sub

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        cboOperation.Items.AddRange({"None", "Smart Auto Tone", "Auto Enhance", "Grayscale", "Sepia", "Noise Reduction", "Sharpen"})
        ' Index 1 makes "Smart Auto Tone" the default instead of "None".
        cboOperation.SelectedIndex = 1

        AddHandler btnAdd.Click, AddressOf AddFilesClicked
        AddHandler btnRemove.Click, AddressOf RemoveClicked
        AddHandler btnBrowse.Click, AddressOf BrowseClicked
        AddHandler btnStart.Click, AddressOf StartClicked
        AddHandler btnCancelJob.Click, AddressOf CancelJobClicked

    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' A disabled Start button is the busy signal set by SetBusy, so closing during a run only
        ' requests cancellation and keeps the form open. The user can close it once the loop ends
        ' and SetBusy(False) enables Start again.
        If _cancellation IsNot Nothing AndAlso btnStart IsNot Nothing AndAlso Not btnStart.Enabled Then
            _cancellation.Cancel()
            e.Cancel = True
            lblStatus.Text = "Cancelling the active batch..."
            Return
        End If

        ' This is reached only when no run is active, so disposing the source here cannot remove a
        ' token that a worker is still reading.
        _cancellation?.Dispose()
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub AddFilesClicked(sender As Object, e As EventArgs)
        Using dialog As New OpenFileDialog() With {
            .Title = "Add Images to Batch",
            .Filter = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff|All Files|*.*",
            .Multiselect = True
        }

            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return

            For Each filePath In dialog.FileNames
                ' Paths are compared as strings, so the same path string is never queued twice.
                If Not lstFiles.Items.Contains(filePath) Then
                    lstFiles.Items.Add(filePath)
                End If
            Next
        End Using

        UpdateStatus()
    End Sub

    Private Sub RemoveClicked(sender As Object, e As EventArgs)
        ' The selection is copied to an array first because removing items changes SelectedItems
        ' while it is being enumerated.
        For Each item In lstFiles.SelectedItems.Cast(Of Object)().ToArray()
            lstFiles.Items.Remove(item)
        Next

        UpdateStatus()
    End Sub

    Private Sub BrowseClicked(sender As Object, e As EventArgs)
        Using dialog As New FolderBrowserDialog() With {
            .Description = "Choose the batch export folder"
        }

            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            txtOutput.Text = dialog.SelectedPath
        End Using
    End Sub

    Private Sub CancelJobClicked(sender As Object, e As EventArgs)
        _cancellation?.Cancel()
    End Sub

    Private Shared Sub ProcessImage(
        filePath As String,
        outputFolder As String,
        operation As String,
        scalePercent As Integer,
        token As CancellationToken
    )
        ' This runs on a pool thread. Cancellation is checked before loading, after filtering and
        ' before saving, so a cancel takes effect between steps, not inside a filter.
        token.ThrowIfCancellationRequested()

        Using sourceImage = Image.FromFile(filePath)
            ' The filters always receive a plain Bitmap copy, whatever the source format.
            Using working As New Bitmap(sourceImage)
                Dim processed As Bitmap = Nothing

                Try
                    Select Case operation
                        Case "Smart Auto Tone"
                            processed = ImageFilterService.SmartAutoTone(working)
                        Case "Auto Enhance"
                            processed = ImageFilterService.AutoEnhance(working)
                        Case "Grayscale"
                            processed = ImageFilterService.Grayscale(working)
                        Case "Sepia"
                            processed = ImageFilterService.Sepia(working)
                        Case "Noise Reduction"
                            processed = ImageFilterService.NoiseReduction(working)
                        Case "Sharpen"
                            processed = ImageFilterService.Sharpen(working)
                        Case Else
                            ' "None" and any unknown name still produce a separate copy, so the
                            ' outer Finally always disposes a bitmap owned here, never working.
                            processed = New Bitmap(working)
                    End Select

                    token.ThrowIfCancellationRequested()

                    Dim output As Image = processed
                    Dim resized As Bitmap = Nothing

                    Try
                        If scalePercent <> 100 Then
                            ' For example, 1920x1080 at 50% gives 960x540. At 1%, a 50-pixel-wide
                            ' image gives CInt(0.5), which rounds to even and yields 0, so
                            ' Math.Max keeps each side at least 1.
                            Dim scaledWidth As Integer = Math.Max(1, CInt(processed.Width * scalePercent / 100.0))
                            Dim scaledHeight As Integer = Math.Max(1, CInt(processed.Height * scalePercent / 100.0))
                            resized = New Bitmap(scaledWidth, scaledHeight, Imaging.PixelFormat.Format32bppArgb)

                            Using canvas = Graphics.FromImage(resized)
                                canvas.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                                canvas.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                                canvas.DrawImage(processed, New Rectangle(0, 0, scaledWidth, scaledHeight))
                            End Using

                            output = resized
                        End If

                        token.ThrowIfCancellationRequested()
                        ' The name is the sanitized source name plus "_processed", and the file is
                        ' always saved as PNG, whatever the input format.
                        Dim outputPath = UniqueOutputPath(outputFolder, ExportService.SafeFileName(Path.GetFileNameWithoutExtension(filePath)) & "_processed", ".png")
                        output.Save(outputPath, Imaging.ImageFormat.Png)
                    Finally
                        ' Only resized is disposed here, because output may still point at
                        ' processed, which the outer Finally owns.
                        resized?.Dispose()
                    End Try
                Finally
                    processed?.Dispose()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Tries baseName first, then _2, _3 and so on until no file exists. For example, if
    ''' photo_processed.png and photo_processed_2.png exist, it returns photo_processed_3.png.
    ''' </summary>
    Friend Shared Function UniqueOutputPath(folderPath As String, baseName As String, extension As String) As String
        Dim candidatePath = Path.Combine(folderPath, baseName & extension)
        Dim counter = 2

        While File.Exists(candidatePath)
            candidatePath = Path.Combine(folderPath, baseName & "_" & counter.ToString(CultureInfo.InvariantCulture) & extension)
            counter += 1
        End While

        Return candidatePath
    End Function

    Private Sub SetBusy(busy As Boolean)
        btnAdd.Enabled = Not busy
        btnRemove.Enabled = Not busy
        btnBrowse.Enabled = Not busy
        btnStart.Enabled = Not busy
        btnClose.Enabled = Not busy
        cboOperation.Enabled = Not busy
        nudScale.Enabled = Not busy
        ' The Cancel button is the inverse of the other controls and is enabled only while a run
        ' is busy.
        btnCancelJob.Enabled = busy
    End Sub

    Private Sub UpdateStatus()
        lblStatus.Text = lstFiles.Items.Count.ToString(CultureInfo.InvariantCulture) & " image(s) queued."
    End Sub

    Private Async Sub StartClicked(sender As Object, e As EventArgs)
        If lstFiles.Items.Count = 0 Then
            MessageBox.Show(Me, "Add at least one image first.", "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If String.IsNullOrWhiteSpace(txtOutput.Text) Then
            MessageBox.Show(Me, "Choose an output folder first.", "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim outputFolder As String
        Try
            ' GetFullPath resolves relative text against the current directory, and
            ' CreateDirectory does nothing if the folder already exists. Any failure returns
            ' before the busy state is set.
            outputFolder = Path.GetFullPath(txtOutput.Text.Trim())
            Directory.CreateDirectory(outputFolder)
        Catch ex As Exception
            MessageBox.Show(Me, "The output folder could not be prepared:" & Environment.NewLine & ex.Message, "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' Settings and the file list are read here on the UI thread, so the background work never
        ' touches controls.
        Dim operation = If(cboOperation.SelectedItem, "None").ToString()
        Dim scalePercent = Convert.ToInt32(nudScale.Value)
        Dim files = lstFiles.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()

        ' Disposes the source from the previous run before a new one is created.
        _cancellation?.Dispose()
        _cancellation = New CancellationTokenSource()
        SetBusy(True)

        progress.Minimum = 0
        ' The maximum equals the file count, and the value advances for each item whether it
        ' succeeded or failed.
        progress.Maximum = files.Length
        progress.Value = 0

        Dim completed As Integer = 0
        Dim failed As Integer = 0
        Dim failures As New List(Of String)()

        Try
            For Each filePath In files
                ' A cancel made between files stops the loop before the next file starts.
                _cancellation.Token.ThrowIfCancellationRequested()
                lblStatus.Text = "Processing " & Path.GetFileName(filePath) & "..."

                Try
                    ' Because the token is passed to Task.Run, a cancel made before the task
                    ' starts throws OperationCanceledException without running ProcessImage.
                    Await Task.Run(
                        Sub()
                            ProcessImage(filePath, outputFolder, operation, scalePercent, _cancellation.Token)
                        End Sub,
                        _cancellation.Token
                    )
                    completed += 1
                Catch ex As OperationCanceledException
                    ' Rethrown so that cancellation reaches the outer handler instead of being
                    ' counted as a file failure.
                    Throw
                Catch ex As Exception
                    failed += 1
                    failures.Add(Path.GetFileName(filePath) & ": " & ex.Message)
                    AppLogger.LogException("Batch item failed: " & filePath, ex)
                Finally
                    progress.Value = Math.Min(progress.Maximum, completed + failed)
                End Try
            Next

            If failed = 0 Then
                lblStatus.Text = completed.ToString(CultureInfo.InvariantCulture) & " image(s) processed successfully."
                MessageBox.Show(Me, lblStatus.Text, "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                lblStatus.Text = completed.ToString(CultureInfo.InvariantCulture) & " completed, " &
                                 failed.ToString(CultureInfo.InvariantCulture) & " failed."

                ' At most eight failures are listed. For example, 11 failures give eight lines
                ' plus "...and 3 more."
                Dim message = String.Join(Environment.NewLine, failures.Take(8))
                If failures.Count > 8 Then
                    message &= Environment.NewLine & "...and " & (failures.Count - 8).ToString(CultureInfo.InvariantCulture) & " more."
                End If

                MessageBox.Show(Me, lblStatus.Text & Environment.NewLine & Environment.NewLine & message, "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As OperationCanceledException
            ' Cancellation only updates the status text and shows no message box; the count here
            ' includes only successful files.
            lblStatus.Text = "Batch processing cancelled after " & completed.ToString(CultureInfo.InvariantCulture) & " completed image(s)."
        Catch ex As Exception
            AppLogger.LogException("Batch processing failed", ex)
            lblStatus.Text = "Batch processing stopped: " & ex.Message
            MessageBox.Show(Me, ex.Message, "Batch Processor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs on every exit path, including cancel, and re-enabling Start is what lets
            ' OnFormClosing close the form afterwards.
            SetBusy(False)
        End Try
    End Sub

End Class

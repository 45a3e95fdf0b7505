' Shows a form with the current image on the left and a saved reference on the right. The form can
' toggle the right panel to a per-channel absolute pixel difference and can swap the two sides. It
' keeps its own copies of both bitmaps. The difference bitmap is built on first request and reused
' until a swap discards it. All three bitmaps are disposed when the form closes.
Public Partial Class CompareSavedForm
    Inherits CommercialFormBase

    Private _currentImage As Bitmap
    Private _referenceImage As Bitmap
    Private _differenceImage As Bitmap
    Private _showDifference As Boolean
    Private _leftLabel As String
    Private _rightLabel As String

    Public Sub New(currentImage As Bitmap, referenceImage As Bitmap, referenceLabel As String)
        If currentImage Is Nothing Then Throw New ArgumentNullException(NameOf(currentImage))
        If referenceImage Is Nothing Then Throw New ArgumentNullException(NameOf(referenceImage))
        ' The form copies both bitmaps, so it can dispose its own images on close without touching
        ' the caller's bitmaps.
        _currentImage = New Bitmap(currentImage)
        _referenceImage = New Bitmap(referenceImage)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        _leftLabel = "CURRENT DOCUMENT"
        ' A blank or whitespace label falls back to the default heading; any other label is shown
        ' upper-cased, and this is kept so the toggle and swap can restore it.
        _rightLabel = If(String.IsNullOrWhiteSpace(referenceLabel), "SAVED REFERENCE", referenceLabel.ToUpperInvariant())
        lblLeft.Text = _leftLabel
        lblRight.Text = _rightLabel
        picCurrent.Image = _currentImage
        picReference.Image = _referenceImage
        AddHandler btnDifference.Click, AddressOf Difference_Click
        AddHandler btnSwap.Click, AddressOf Swap_Click
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' The images are detached from the picture boxes before disposal, so the controls never
        ' hold a disposed bitmap.
        picCurrent.Image = Nothing
        picReference.Image = Nothing
        If _currentImage IsNot Nothing Then _currentImage.Dispose()
        If _referenceImage IsNot Nothing Then _referenceImage.Dispose()
        If _differenceImage IsNot Nothing Then _differenceImage.Dispose()
        MyBase.OnFormClosed(e)
    End Sub

    Private Sub Difference_Click(sender As Object, e As EventArgs)
        ' Each click flips the mode; the difference is computed only the first time and is reused
        ' on later toggles.
        _showDifference = Not _showDifference
        If _showDifference Then
            If _differenceImage Is Nothing Then _differenceImage = BuildDifference(_currentImage, _referenceImage)
            picReference.Image = _differenceImage
            lblRight.Text = "ABSOLUTE PIXEL DIFFERENCE"
            btnDifference.Text = "Show Saved"
        Else
            picReference.Image = _referenceImage
            lblRight.Text = _rightLabel
            btnDifference.Text = "Show Difference"
        End If
    End Sub

    Private Sub Swap_Click(sender As Object, e As EventArgs)
        Dim temp = _currentImage
        _currentImage = _referenceImage
        _referenceImage = temp
        ' The cached difference is dropped and the mode reset, so the right panel shows the
        ' swapped image and the difference is rebuilt on the next toggle.
        If _differenceImage IsNot Nothing Then
            _differenceImage.Dispose()
            _differenceImage = Nothing
        End If
        _showDifference = False
        picCurrent.Image = _currentImage
        picReference.Image = _referenceImage
        Dim tempLabel = _leftLabel
        _leftLabel = _rightLabel
        _rightLabel = tempLabel
        lblLeft.Text = _leftLabel
        lblRight.Text = _rightLabel
        btnDifference.Text = "Show Difference"
    End Sub

    Private Shared Function BuildDifference(firstImage As Bitmap, secondImage As Bitmap) As Bitmap
        ' The scale caps the largest side of either image at 1400 and never enlarges. For example,
        ' 2800x1000 and 1400x2100 give a scale of 0.5 and a 1400x1050 canvas.
        Dim previewScale = Math.Min(1.0R, 1400.0R / Math.Max(Math.Max(firstImage.Width, firstImage.Height), Math.Max(secondImage.Width, secondImage.Height)))
        Dim width = Math.Max(1, CInt(Math.Max(firstImage.Width, secondImage.Width) * previewScale))
        Dim height = Math.Max(1, CInt(Math.Max(firstImage.Height, secondImage.Height) * previewScale))
        ' Both images are stretched to the same canvas, so pixels line up by relative position
        ' even when sizes or aspect ratios differ.
        Using left = CreateNormalizedPreview(firstImage, width, height), right = CreateNormalizedPreview(secondImage, width, height)
            Dim result As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
            Dim bounds As New Rectangle(0, 0, width, height)
            Dim leftData = left.LockBits(bounds, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            Dim rightData = right.LockBits(bounds, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            Dim resultData = result.LockBits(bounds, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
            Try
                ' Both previews share width and format, so the left stride also fits the right and
                ' result buffers.
                Dim byteCount = Math.Abs(leftData.Stride) * height
                Dim leftPixels(byteCount - 1) As Byte
                Dim rightPixels(byteCount - 1) As Byte
                Dim resultPixels(byteCount - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(leftData.Scan0, leftPixels, 0, byteCount)
                Runtime.InteropServices.Marshal.Copy(rightData.Scan0, rightPixels, 0, byteCount)
                ' Each 4-byte step is one pixel stored as blue, green, red, alpha. Matching
                ' channels give 0, so identical areas come out black.
                For offset = 0 To byteCount - 4 Step 4
                    resultPixels(offset) = CByte(Math.Abs(CInt(leftPixels(offset)) - rightPixels(offset)))
                    resultPixels(offset + 1) = CByte(Math.Abs(CInt(leftPixels(offset + 1)) - rightPixels(offset + 1)))
                    resultPixels(offset + 2) = CByte(Math.Abs(CInt(leftPixels(offset + 2)) - rightPixels(offset + 2)))
                    ' Alpha is forced opaque so the difference shows regardless of source
                    ' transparency.
                    resultPixels(offset + 3) = 255
                Next
                Runtime.InteropServices.Marshal.Copy(resultPixels, 0, resultData.Scan0, byteCount)
            Finally
                left.UnlockBits(leftData)
                right.UnlockBits(rightData)
                result.UnlockBits(resultData)
            End Try
            Return result
        End Using
    End Function

    Private Shared Function CreateNormalizedPreview(sourceImage As Bitmap, width As Integer, height As Integer) As Bitmap
        Dim normalized As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Using graphics = Drawing.Graphics.FromImage(normalized)
            ' Clearing to transparent leaves no stale memory where the stretched drawing does not
            ' reach.
            graphics.Clear(Color.Transparent)
            graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            graphics.DrawImage(sourceImage, New Rectangle(0, 0, width, height), New Rectangle(0, 0, sourceImage.Width, sourceImage.Height), GraphicsUnit.Pixel)
        End Using
        Return normalized
    End Function
End Class

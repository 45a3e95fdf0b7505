' Shows a live preview of a symmetry effect on a shrunken copy of the given bitmap, and exposes
' the chosen mode and rotation. The constructor makes that copy once, fills the mode list, wires
' both controls to UpdatePreview and draws the first preview. Each change re-runs the transform on
' the same copy.
Imports System.Drawing.Drawing2D
Imports System.Globalization

Public Class SymmetryStudioForm
    Inherits CommercialFormBase

    Private ReadOnly _previewSource As Bitmap

    Public Sub New(source As Bitmap)
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        _previewSource = CreatePreviewSource(source)
        cboMode.Items.AddRange({
            "Mirror Horizontal",
            "Mirror Vertical",
            "Mirror Quadrants",
            "Kaleidoscope 6",
            "Kaleidoscope 8",
            "Kaleidoscope 12"
        })
        ' Index 2 is "Mirror Quadrants", the same default SymmetryMode falls back to.
        cboMode.SelectedIndex = 2
        nudRotation.Value = 0D
        ' Handlers are attached only after the initial values are set, so those assignments do not
        ' trigger previews before the explicit call below.
        AddHandler cboMode.SelectedIndexChanged, AddressOf PreviewSettingChanged
        AddHandler nudRotation.ValueChanged, AddressOf PreviewSettingChanged
        UpdatePreview()
    End Sub

    Public ReadOnly Property SymmetryMode As String
        Get
            Return If(cboMode.SelectedItem Is Nothing, "Mirror Quadrants", cboMode.SelectedItem.ToString())
        End Get
    End Property

    Public ReadOnly Property RotationDegrees As Double
        Get
            Return CDbl(nudRotation.Value)
        End Get
    End Property

    Private Sub PreviewSettingChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        If picPreview Is Nothing OrElse _previewSource Is Nothing Then Return
        Dim old = picPreview.Image
        Try
            picPreview.Image = CreativeTransformService.ApplySymmetry(_previewSource, SymmetryMode, RotationDegrees)
            ' Rotation is shown only for kaleidoscope modes, as whole degrees in invariant format.
            lblSummary.Text = SymmetryMode & If(SymmetryMode.StartsWith("Kaleidoscope", StringComparison.OrdinalIgnoreCase), "  •  Rotation " & RotationDegrees.ToString("0", CultureInfo.InvariantCulture) & "°", String.Empty)
        Catch ex As Exception
            picPreview.Image = Nothing
            lblSummary.Text = "Preview unavailable: " & ex.Message
        Finally
            ' The previous image is disposed whether the new preview succeeded or failed.
            old?.Dispose()
        End Try
    End Sub

    Private Shared Function CreatePreviewSource(source As Bitmap) As Bitmap
        Dim maxWidth = 720
        Dim maxHeight = 440
        ' A 1440x880 source gives min(0.5, 0.5) = 0.5, so 720x440; smaller sources keep scale 1.0
        ' and are never enlarged.
        Dim scaleFactor = Math.Min(1.0, Math.Min(maxWidth / Math.Max(1, source.Width), maxHeight / Math.Max(1, source.Height)))
        Dim previewWidth = Math.Max(1, CInt(source.Width * scaleFactor))
        Dim previewHeight = Math.Max(1, CInt(source.Height * scaleFactor))
        Dim preview = New Bitmap(previewWidth, previewHeight, Imaging.PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(preview)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.DrawImage(source, New Rectangle(0, 0, previewWidth, previewHeight))
        End Using
        Return preview
    End Function

End Class

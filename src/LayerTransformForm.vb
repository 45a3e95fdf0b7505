' Loads a raster layer's offset and bitmap size into numeric editors, lets the user change them,
' and reports the edited offset, size and interpolation mode through read-only properties. The
' constructor records the bitmap's original dimensions and clamps each loaded value into its
' editor's range before wiring the width and height handlers. Those two handlers share the
' original dimensions and the _syncing flag to keep the aspect ratio while chkKeepAspect is
' checked.
Imports System.Drawing.Drawing2D

''' <summary>
''' Designer-grade dialog for moving and resampling the active raster layer without resizing the canvas.
''' </summary>
Public Class LayerTransformForm
    Inherits CommercialFormBase

    Private ReadOnly _originalWidth As Integer
    Private ReadOnly _originalHeight As Integer
    ''' <summary>
    ''' Set while one handler writes the other editor, so that editor's ValueChanged handler returns
    ''' at once instead of writing back.
    ''' </summary>
    Private _syncing As Boolean

    Public Sub New(layer As ImageLayer)
        If layer Is Nothing Then
            Throw New ArgumentNullException(NameOf(layer))
        End If

        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        _originalWidth = layer.Bitmap.Width
        _originalHeight = layer.Bitmap.Height

        nudX.Value = Math.Clamp(CDec(layer.OffsetX), nudX.Minimum, nudX.Maximum)
        nudY.Value = Math.Clamp(CDec(layer.OffsetY), nudY.Minimum, nudY.Maximum)
        nudWidth.Value = Math.Clamp(CDec(layer.Bitmap.Width), nudWidth.Minimum, nudWidth.Maximum)
        nudHeight.Value = Math.Clamp(CDec(layer.Bitmap.Height), nudHeight.Minimum, nudHeight.Maximum)
        ' Index 2 falls into the Case Else of ResamplingMode, so bicubic is the default.
        cboResampling.SelectedIndex = 2

        ' Subscribed only after the editors are loaded, so the loading assignments above trigger
        ' no aspect syncing.
        AddHandler nudWidth.ValueChanged, AddressOf WidthChanged
        AddHandler nudHeight.ValueChanged, AddressOf HeightChanged
    End Sub

    Public ReadOnly Property LayerOffset As Point
        Get
            Return New Point(Convert.ToInt32(nudX.Value), Convert.ToInt32(nudY.Value))
        End Get
    End Property

    Public ReadOnly Property LayerSize As Size
        Get
            ' Editors still holding the loaded values stand for the layer's own size, which may exceed
            ' their Maximum.
            If nudWidth.Value = Math.Clamp(CDec(_originalWidth), nudWidth.Minimum, nudWidth.Maximum) AndAlso
               nudHeight.Value = Math.Clamp(CDec(_originalHeight), nudHeight.Minimum, nudHeight.Maximum) Then
                Return New Size(_originalWidth, _originalHeight)
            End If
            Return New Size(Convert.ToInt32(nudWidth.Value), Convert.ToInt32(nudHeight.Value))
        End Get
    End Property

    Public ReadOnly Property ResamplingMode As InterpolationMode
        Get
            Select Case cboResampling.SelectedIndex
                Case 0
                    Return InterpolationMode.NearestNeighbor
                Case 1
                    Return InterpolationMode.HighQualityBilinear
                Case Else
                    Return InterpolationMode.HighQualityBicubic
            End Select
        End Get
    End Property

    Private Sub WidthChanged(sender As Object, e As EventArgs)
        ' A zero original width would divide by zero below, so syncing is skipped then.
        If _syncing OrElse Not chkKeepAspect.Checked OrElse _originalWidth <= 0 Then Return
        _syncing = True
        Try
            ' For a 400x300 layer, a width of 200 gives 200 * 300 / 400 = 150.
            Dim scaledHeight As Decimal = nudWidth.Value * _originalHeight / _originalWidth
            ' Clamping keeps the assignment inside the editor's range, which NumericUpDown would
            ' otherwise reject with an exception.
            nudHeight.Value = Math.Clamp(Math.Round(scaledHeight), nudHeight.Minimum, nudHeight.Maximum)
        Finally
            _syncing = False
        End Try
    End Sub

    Private Sub HeightChanged(sender As Object, e As EventArgs)
        If _syncing OrElse Not chkKeepAspect.Checked OrElse _originalHeight <= 0 Then Return
        _syncing = True
        Try
            Dim scaledWidth As Decimal = nudHeight.Value * _originalWidth / _originalHeight
            nudWidth.Value = Math.Clamp(Math.Round(scaledWidth), nudWidth.Minimum, nudWidth.Maximum)
        Finally
            _syncing = False
        End Try
    End Sub

End Class

' Wraps a bitmap with layer settings: visibility, opacity, offset, lock, blend mode, label colour,
' notes and tags. The layer owns the bitmap it is given and releases it when disposed.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public NotInheritable Class ImageLayer
    Implements IDisposable

    Public Property Id As Guid
    Public Property Name As String
    Public Property Visible As Boolean
    Public Property Opacity As Single
    Public Property OffsetX As Integer
    Public Property OffsetY As Integer
    Public Property IsLocked As Boolean
    Public Property BlendMode As LayerBlendMode
    Public Property LabelColorArgb As Integer
    Public Property Notes As String = String.Empty
    Public Property Tags As String = String.Empty

    Public Property Bitmap As Bitmap

    Public Sub New(layerName As String, bitmap As Bitmap)
        ' A layer always starts with a bitmap. Its name defaults to "Layer" when the given name is
        ' blank, and is trimmed otherwise.
        If bitmap Is Nothing Then Throw New ArgumentNullException(NameOf(bitmap))

        Id = Guid.NewGuid()
        Name = If(String.IsNullOrWhiteSpace(layerName), "Layer", layerName.Trim())
        Me.Bitmap = bitmap
        Visible = True
        Opacity = 1.0F
        IsLocked = False
        BlendMode = LayerBlendMode.Normal
        LabelColorArgb = 0
        Notes = String.Empty
        Tags = String.Empty
    End Sub

    ' Deep clone that creates a new Bitmap instance
    Public Function DeepClone() As ImageLayer
        ' The copy keeps the original Id, so it is the same logical layer. Its pixels are in a
        ' separate bitmap, so disposing or editing either layer leaves the other intact.
        Return New ImageLayer(Name, New Bitmap(Bitmap)) With {
            .Id = Id,
            .Visible = Visible,
            .Opacity = Opacity,
            .OffsetX = OffsetX,
            .OffsetY = OffsetY,
            .IsLocked = IsLocked,
            .BlendMode = BlendMode,
            .LabelColorArgb = LabelColorArgb,
            .Notes = Notes,
            .Tags = Tags
        }
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing frees the bitmap's GDI+ resources. The layer must not be drawn afterwards.
        If Bitmap IsNot Nothing Then Bitmap.Dispose()
    End Sub
End Class

' Holds a layered image document: an ordered list of layers plus the canvas size, layer comps,
' guides and named selections that are stored in canvas pixel coordinates. RenderComposite draws
' the layers through BlendService.CompositeLayer in list order, so index 0 is the bottom.
' MergeDown treats the layer below the active one as the lower half of the merge. Canvas-wide
' edits (crop, resize, rotate, flip) update layer bitmaps and offsets, guides and named selections
' in one call so they stay aligned. Layer-level edits act on ActiveLayerIndex, where -1 means no
' layer is active. The document owns the layer bitmaps and disposes each one it replaces.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Multi-layer project document.
''' </summary>
Public NotInheritable Class ProjectDocument
    Implements IDisposable

    Public Property Name As String
    Public Property CanvasSize As Size
    ''' <summary>
    ''' Ordered bottom to top. The list reference cannot be replaced, but its contents are changed
    ''' directly by the methods below.
    ''' </summary>
    Public ReadOnly Property Layers As New List(Of ImageLayer)
    ''' <summary>
    ''' Any value outside 0..Layers.Count-1 makes ActiveLayer return Nothing, so most methods guard
    ''' on ActiveLayer rather than on this index.
    ''' </summary>
    Public Property ActiveLayerIndex As Integer
    Public Property FilePath As String
    Public Property Metadata As New DocumentMetadata

    ''' <summary>
    ''' Each comp records per-layer state keyed by layer Id, so it only reaches layers whose Id is
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property LayerComps As New List(Of LayerComp)
    Public ReadOnly Property Guides As New List(Of CanvasGuide)
    ''' <summary>
    ''' May contain Nothing entries. Crop and ResizeCanvas remove them, and the other methods skip
    ''' them.
    ''' </summary>
    Public ReadOnly Property NamedSelections As New List(Of NamedSelection)

    Public Sub New(name As String, canvasSize As Size)
        ' Only a lower bound is enforced here; there is no maximum canvas size.
        If canvasSize.Width < 1 OrElse canvasSize.Height < 1 Then Throw New ArgumentOutOfRangeException(NameOf(canvasSize))
        Me.Name = name
        Me.CanvasSize = canvasSize
        ' A new document starts with no active layer; CreateBlank and the add methods set one.
        Me.ActiveLayerIndex = -1
    End Sub

    Public ReadOnly Property ActiveLayer As ImageLayer
        Get
            If ActiveLayerIndex < 0 OrElse ActiveLayerIndex >= Layers.Count Then Return Nothing
            Return Layers(ActiveLayerIndex)
        End Get
    End Property

    Public Shared Function CreateBlank(name As String, width As Integer, height As Integer, background As Color) As ProjectDocument
        ' The constructor validates width and height before any bitmap is allocated, so a zero or
        ' negative size throws ArgumentOutOfRangeException here.
        Dim doc As New ProjectDocument(name, New Size(width, height))
        Dim bmp As New Bitmap(width, height, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(bmp)
            g.Clear(background)
        End Using

        ' The name is not run through UniqueLayerName, but the list is still empty, so no name can
        ' collide.
        doc.Layers.Add(New ImageLayer("Background", bmp))
        doc.ActiveLayerIndex = 0
        Return doc
    End Function

    Public Function DeepClone() As ProjectDocument
        ' Layers keep their Ids in the copy, unlike in DuplicateActiveLayer, so the cloned comps
        ' still match the cloned layers. Nothing entries are dropped only from named selections;
        ' layers, comps and guides are cloned without a null check.
        Dim copy As New ProjectDocument(Name, CanvasSize) With {
            .ActiveLayerIndex = ActiveLayerIndex,
            .FilePath = FilePath,
            .Metadata = Metadata.DeepClone
        }

        For Each layer In Layers
            copy.Layers.Add(layer.DeepClone)
        Next

        For Each comp In LayerComps
            copy.LayerComps.Add(comp.DeepClone)
        Next

        For Each guide In Guides
            copy.Guides.Add(guide.DeepClone)
        Next

        For Each namedSelection In NamedSelections
            If namedSelection IsNot Nothing Then copy.NamedSelections.Add(namedSelection.DeepClone)
        Next

        Return copy
    End Function

    ''' <summary>Render all visible layers into a new composite bitmap.</summary>
    Public Function RenderComposite(Optional transparentBackground As Boolean = True) As Bitmap
        Dim output As New Bitmap(CanvasSize.Width, CanvasSize.Height, PixelFormat.Format32bppArgb)
        ' With an opaque background, layers composite onto white instead of onto fully transparent
        ' pixels.
        If Not transparentBackground Then
            Using g = Graphics.FromImage(output)
                g.Clear(Color.White)
            End Using
        End If

        For Each layer In Layers
            ' Hidden layers and layers with zero or negative opacity are never passed to the
            ' blender.
            If Not layer.Visible OrElse layer.Opacity <= 0 Then Continue For
            BlendService.CompositeLayer(output, layer)
        Next

        Return output
    End Function

    Public Sub AddBlankLayer(Optional layerName As String = "Layer")
        ' The new layer is a fully transparent, canvas-sized bitmap.
        Dim bmp As New Bitmap(CanvasSize.Width, CanvasSize.Height, PixelFormat.Format32bppArgb)
        ' The layer is appended at the top of the stack, not inserted above the current active
        ' layer, and then becomes active.
        Layers.Add(New ImageLayer(UniqueLayerName(layerName), bmp))
        ActiveLayerIndex = Layers.Count - 1
    End Sub

    Public Sub AddImageLayer(image As Image, Optional layerName As String = "Imported Image")
        ' The image is redrawn into a 32bpp ARGB bitmap at its own size, not the canvas size. The
        ' passed image is not disposed here.
        Dim bmp As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(bmp)
            g.DrawImage(image, 0, 0, image.Width, image.Height)
        End Using

        Layers.Add(New ImageLayer(UniqueLayerName(layerName), bmp))
        ActiveLayerIndex = Layers.Count - 1
    End Sub

    Private Function UniqueLayerName(baseName As String) As String
        ' Null or whitespace falls back to "Layer". Example: with layers "Layer" and "layer 2",
        ' "Layer" is taken, "Layer 2" matches case-insensitively, so the result is "Layer 3".
        Dim cleanBase = If(String.IsNullOrWhiteSpace(baseName), "Layer", baseName.Trim)
        Dim candidate = cleanBase
        Dim number = 2
        While Layers.Any(Function(l) String.Equals(l.Name, candidate, StringComparison.OrdinalIgnoreCase))
            ' Invariant culture keeps the suffix digits the same under every locale.
            candidate = cleanBase & " " & number.ToString(Globalization.CultureInfo.InvariantCulture)
            number += 1
        End While
        Return candidate
    End Function

    Public Sub DuplicateActiveLayer()
        Dim active = ActiveLayer
        If active Is Nothing Then Return
        Dim copy = active.DeepClone
        ' A fresh Id keeps layer comps from treating the copy as the original layer.
        copy.Id = Guid.NewGuid()
        copy.Name = UniqueLayerName(active.Name & " Copy")
        ' The copy goes directly above the original and becomes active.
        Layers.Insert(ActiveLayerIndex + 1, copy)
        ActiveLayerIndex += 1
    End Sub

    Public Sub DeleteActiveLayer()
        ' The last remaining layer can never be deleted.
        If ActiveLayer Is Nothing OrElse Layers.Count <= 1 Then Return
        ' The bitmap is released before the layer leaves the list, because nothing else holds the
        ' layer afterwards.
        Layers(ActiveLayerIndex).Dispose()
        Layers.RemoveAt(ActiveLayerIndex)
        ' The same index now selects the layer that was above the deleted one. When the top layer
        ' was deleted, the index clamps down. Example: with 3 layers, deleting index 2 leaves
        ' Min(2, 1) = 1.
        ActiveLayerIndex = Math.Min(ActiveLayerIndex, Layers.Count - 1)
    End Sub

    Public Sub MoveActiveLayer(delta As Integer)
        If ActiveLayer Is Nothing Then Return
        ' A positive delta moves the layer up the stack. A target outside the list is a no-op and
        ' is not clamped, so delta +1 on the top layer does nothing.
        Dim target = ActiveLayerIndex + delta
        If target < 0 OrElse target >= Layers.Count Then Return

        Dim current = Layers(ActiveLayerIndex)
        ' After RemoveAt, target is exactly the index the layer ends up at, for both upward and
        ' downward moves.
        Layers.RemoveAt(ActiveLayerIndex)
        Layers.Insert(target, current)
        ActiveLayerIndex = target
    End Sub

    Public Sub MergeDown()
        ' Index 0 has nothing below it to merge into.
        If ActiveLayerIndex <= 0 OrElse ActiveLayer Is Nothing Then Return
        Dim top = ActiveLayer
        Dim bottom = Layers(ActiveLayerIndex - 1)

        Dim merged As New Bitmap(CanvasSize.Width, CanvasSize.Height, PixelFormat.Format32bppArgb)
        ' Always preserve transparent pixels while merging the two layers.
        Using g = Graphics.FromImage(merged)
            ' The canvas-sized result starts fully transparent, so areas covered by neither layer
            ' stay transparent.
            g.Clear(Color.Transparent)
        End Using

        ' The merged layer is promoted with Normal blend.
        ' Composite clones into the new canvas, then dispose those clones and
        ' the old layer bitmaps immediately.
        Dim bottomClone = bottom.DeepClone
        ' Clones are composited so the blend mode can be overridden without touching the live
        ' layers. The bottom clone is forced to Normal so its pixels land as they are; the top
        ' clone keeps its own blend mode and opacity.
        Dim topClone = top.DeepClone
        Try
            bottomClone.BlendMode = LayerBlendMode.Normal
            BlendService.CompositeLayer(merged, bottomClone)
            BlendService.CompositeLayer(merged, topClone)
        Finally
            bottomClone.Dispose
            topClone.Dispose
        End Try

        ' The merged name puts the upper layer's name first, e.g. "Shadow + Background".
        Dim mergedName = top.Name & " + " & bottom.Name
        bottom.Dispose
        top.Dispose
        ' The merged layer takes the bottom slot as a new ImageLayer with a new identity, so comps
        ' that referred to either source layer no longer reach it.
        Layers(ActiveLayerIndex - 1) = New ImageLayer(mergedName, merged) With {.BlendMode = LayerBlendMode.Normal}
        ' ActiveLayerIndex still points at the top layer's slot here. It is removed first, and the
        ' decrement then selects the merged layer.
        Layers.RemoveAt(ActiveLayerIndex)
        ActiveLayerIndex -= 1
    End Sub

    Public Sub DuplicateMerged()
        ' The composite is disposed when the block ends, so the layer gets its own copy of the
        ' bitmap.
        Using composite = RenderComposite(True)
            Dim flattened As New ImageLayer(UniqueLayerName("Merged Copy"), New Bitmap(composite)) With {
                .BlendMode = LayerBlendMode.Normal,
                .Opacity = 1.0F,
                .Visible = True
            }
            ' The flattened copy goes on top of the stack; the source layers are left untouched.
            Layers.Add(flattened)
            ActiveLayerIndex = Layers.Count - 1
        End Using
    End Sub

    Public Function TrimActiveLayerTransparent() As Boolean
        Dim layer = ActiveLayer
        If layer Is Nothing Then Return False

        ' Finds the smallest rectangle containing every pixel with nonzero alpha.
        Dim bounds = FindNonTransparentBounds(layer.Bitmap)
        ' A fully transparent layer is left unchanged and reports False.
        If bounds.IsEmpty Then Return False
        ' Already tight: nothing to trim, so the layer is unchanged and reports False.
        If bounds.X = 0 AndAlso bounds.Y = 0 AndAlso bounds.Width = layer.Bitmap.Width AndAlso bounds.Height = layer.Bitmap.Height Then Return False

        Dim trimmed As New Bitmap(bounds.Width, bounds.Height, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(trimmed)
            ' SourceCopy copies alpha exactly instead of blending semi-transparent pixels onto the
            ' empty target.
            g.CompositingMode = CompositingMode.SourceCopy
            g.DrawImage(layer.Bitmap, New Rectangle(0, 0, bounds.Width, bounds.Height), bounds, GraphicsUnit.Pixel)
        End Using

        layer.Bitmap.Dispose
        layer.Bitmap = trimmed
        ' Shifting the offset by the trimmed margin keeps every pixel at the same canvas position.
        ' Example: OffsetX 5 and bounds.X 10 give OffsetX 15.
        layer.OffsetX += bounds.X
        layer.OffsetY += bounds.Y
        Return True
    End Function

    Private Shared Function FindNonTransparentBounds(bitmap As Bitmap) As Rectangle
        ' The minimums start past the last pixel and the maximums start at -1, so a bitmap with no
        ' opaque pixel ends with max < min.
        Dim minX = bitmap.Width
        Dim minY = bitmap.Height
        Dim maxX = -1
        Dim maxY = -1

        For y = 0 To bitmap.Height - 1
            For x = 0 To bitmap.Width - 1
                ' Any pixel with alpha above 0 counts, however faint.
                If bitmap.GetPixel(x, y).A = 0 Then Continue For
                If x < minX Then minX = x
                If x > maxX Then maxX = x
                If y < minY Then minY = y
                If y > maxY Then maxY = y
            Next
        Next

        If maxX < minX OrElse maxY < minY Then Return Rectangle.Empty
        ' FromLTRB takes exclusive right and bottom edges, hence the +1. Example: a single opaque
        ' pixel at (3,4) gives Rectangle(3, 4, 1, 1).
        Return Rectangle.FromLTRB(minX, minY, maxX + 1, maxY + 1)
    End Function

    Public Sub Crop(cropSelection As Rectangle)
        ' The selection is clipped to the canvas first. A selection entirely outside the canvas
        ' throws.
        Dim safeCrop = Rectangle.Intersect(New Rectangle(Point.Empty, CanvasSize), cropSelection)
        If safeCrop.Width < 1 OrElse safeCrop.Height < 1 Then
            Throw New InvalidOperationException("The crop selection is empty.")
        End If

        For Each layer In Layers
            ' Each layer becomes exactly crop-sized at offset 0. Pixels outside the crop are lost,
            ' and smaller layers gain transparent padding.
            Dim cropped As New Bitmap(safeCrop.Width, safeCrop.Height, PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(cropped)
                g.CompositingMode = CompositingMode.SourceOver

                Dim layerBounds As New Rectangle(
                    layer.OffsetX,
                    layer.OffsetY,
                    layer.Bitmap.Width,
                    layer.Bitmap.Height)
                ' Both rectangles are in canvas coordinates, so the overlap is the part of this
                ' layer that survives.
                Dim overlap = Rectangle.Intersect(layerBounds, safeCrop)

                If overlap.Width > 0 AndAlso overlap.Height > 0 Then
                    ' The overlap is mapped back into the layer bitmap for the source and into the
                    ' crop for the destination. Example: a layer at OffsetX 50 and a crop at X 30
                    ' give overlap X 50, source X 0 and destination X 20.
                    Dim sourceRect As New Rectangle(
                        overlap.X - layer.OffsetX,
                        overlap.Y - layer.OffsetY,
                        overlap.Width,
                        overlap.Height)

                    Dim destinationRect As New Rectangle(
                        overlap.X - safeCrop.X,
                        overlap.Y - safeCrop.Y,
                        overlap.Width,
                        overlap.Height)

                    g.DrawImage(layer.Bitmap, destinationRect, sourceRect, GraphicsUnit.Pixel)
                End If
            End Using

            ' The old bitmap is disposed even when nothing overlapped, leaving a blank crop-sized
            ' layer.
            layer.Bitmap.Dispose
            layer.Bitmap = cropped
            layer.OffsetX = 0
            layer.OffsetY = 0
        Next

        ' Reverse iteration keeps the remaining indices valid after RemoveAt.
        For index = Guides.Count - 1 To 0 Step -1
            Dim guide = Guides(index)
            If guide.Orientation = CanvasGuideOrientation.Vertical Then
                guide.Position -= safeCrop.X
                ' A guide lying exactly on the far edge (Position = width) is kept.
                If guide.Position < 0 OrElse guide.Position > safeCrop.Width Then Guides.RemoveAt(index)
            Else
                guide.Position -= safeCrop.Y
                If guide.Position < 0 OrElse guide.Position > safeCrop.Height Then Guides.RemoveAt(index)
            End If
        Next

        For index = NamedSelections.Count - 1 To 0 Step -1
            Dim savedSelection = NamedSelections(index)
            If savedSelection Is Nothing Then
                NamedSelections.RemoveAt(index)
                Continue For
            End If

            ' The saved rectangle is moved into the cropped canvas space, clipped to it, and
            ' dropped if nothing remains.
            Dim translated As New Rectangle(
                savedSelection.Bounds.X - safeCrop.X,
                savedSelection.Bounds.Y - safeCrop.Y,
                savedSelection.Bounds.Width,
                savedSelection.Bounds.Height)
            translated = Rectangle.Intersect(New Rectangle(Point.Empty, safeCrop.Size), translated)

            If translated.Width < 1 OrElse translated.Height < 1 Then
                NamedSelections.RemoveAt(index)
            Else
                savedSelection.Bounds = translated
            End If
        Next

        CanvasSize = safeCrop.Size
    End Sub

    Public Sub ResizeCanvas(newSize As Size, Optional centerContent As Boolean = False)
        If newSize.Width < 1 OrElse newSize.Height < 1 Then Throw New ArgumentOutOfRangeException(NameOf(newSize))

        ' Half the size difference, rounded by CInt to the nearest even integer. Example: a width
        ' going from 100 to 151 gives 25.5, which becomes 26; shrinking gives a negative shift.
        ' Layer bitmaps keep their size, and content past the new edges is not clipped.
        Dim xOffset = If(centerContent, CInt((newSize.Width - CanvasSize.Width) / 2), 0)
        Dim yOffset = If(centerContent, CInt((newSize.Height - CanvasSize.Height) / 2), 0)
        If centerContent Then
            For Each layer In Layers
                layer.OffsetX += xOffset
                layer.OffsetY += yOffset
            Next

            For Each guide In Guides
                ' Each guide moves along its own axis: vertical guides by xOffset, horizontal
                ' guides by yOffset.
                guide.Position += If(guide.Orientation = CanvasGuideOrientation.Vertical, xOffset, yOffset)
            Next
        End If

        ' Guides that now fall outside the new canvas, and Nothing entries, are removed. A
        ' position equal to the new edge is kept.
        Guides.RemoveAll(Function(guide) guide Is Nothing OrElse
                                          guide.Position < 0 OrElse
                                          (guide.Orientation = CanvasGuideOrientation.Vertical AndAlso guide.Position > newSize.Width) OrElse
                                          (guide.Orientation = CanvasGuideOrientation.Horizontal AndAlso guide.Position > newSize.Height))

        For index = NamedSelections.Count - 1 To 0 Step -1
            Dim savedSelection = NamedSelections(index)
            If savedSelection Is Nothing Then
                NamedSelections.RemoveAt(index)
                Continue For
            End If

            If centerContent Then
                ' This recomputes the same shift from the old CanvasSize. That is why CanvasSize
                ' is assigned only at the end of the method.
                savedSelection.Bounds = New Rectangle(
                    savedSelection.Bounds.X + CInt((newSize.Width - CanvasSize.Width) / 2),
                    savedSelection.Bounds.Y + CInt((newSize.Height - CanvasSize.Height) / 2),
                    savedSelection.Bounds.Width,
                    savedSelection.Bounds.Height)
            End If

            ' Selections are clipped to the new canvas, and any that become empty are removed.
            Dim clipped = Rectangle.Intersect(New Rectangle(Point.Empty, newSize), savedSelection.Bounds)
            If clipped.Width < 1 OrElse clipped.Height < 1 Then
                NamedSelections.RemoveAt(index)
            Else
                savedSelection.Bounds = clipped
            End If
        Next

        CanvasSize = newSize
    End Sub

    Public Sub ResizeImage(newSize As Size)
        If newSize.Width < 1 OrElse newSize.Height < 1 Then Throw New ArgumentOutOfRangeException(NameOf(newSize))

        ' The scale comes from the canvas, not from each layer, so every bitmap size and offset
        ' scales by the same factor and layers keep their relative placement.
        Dim scaleX = CSng(newSize.Width) / CanvasSize.Width
        Dim scaleY = CSng(newSize.Height) / CanvasSize.Height

        For Each layer In Layers
            ' Math.Round rounds halves to even, and Max(1, …) stops a layer from collapsing to
            ' zero. Example: with scaleX 0.5, a 61-pixel-wide layer becomes Round(30.5) = 30.
            Dim width = Math.Max(1, CInt(Math.Round(layer.Bitmap.Width * scaleX)))
            Dim height = Math.Max(1, CInt(Math.Round(layer.Bitmap.Height * scaleY)))
            Dim resized As New Bitmap(width, height, PixelFormat.Format32bppArgb)

            Using g = Graphics.FromImage(resized)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                g.DrawImage(layer.Bitmap, New Rectangle(0, 0, width, height))
            End Using

            layer.Bitmap.Dispose
            layer.Bitmap = resized

            layer.OffsetX = CInt(Math.Round(layer.OffsetX * scaleX))
            layer.OffsetY = CInt(Math.Round(layer.OffsetY * scaleY))
        Next

        For Each guide In Guides
            ' Vertical guides scale with the width factor, horizontal guides with the height
            ' factor.
            guide.Position = CInt(Math.Round(guide.Position * If(guide.Orientation = CanvasGuideOrientation.Vertical, scaleX, scaleY)))
        Next

        ' A named selection from before the resize no longer maps to the same
        ' image rectangle. Keep it geometrically correct instead of silently
        ' leaving it at the pre-resize pixel coordinates.
        For Each savedSelection In NamedSelections
            If savedSelection Is Nothing Then Continue For
            savedSelection.Bounds = New Rectangle(
                CInt(Math.Round(savedSelection.Bounds.X * scaleX)),
                CInt(Math.Round(savedSelection.Bounds.Y * scaleY)),
                Math.Max(1, CInt(Math.Round(savedSelection.Bounds.Width * scaleX))),
                Math.Max(1, CInt(Math.Round(savedSelection.Bounds.Height * scaleY))))
        Next

        CanvasSize = newSize
    End Sub

    Public Sub Rotate90(clockwise As Boolean)
        ' The old size is captured because the canvas dimensions swap at the end and the offset
        ' formulas need the old values.
        Dim oldSize = CanvasSize

        For Each layer In Layers
            ' RotateFlip swaps the bitmap's width and height in place, so Bitmap.Width below is
            ' already the rotated width.
            layer.Bitmap.RotateFlip(If(clockwise, RotateFlipType.Rotate90FlipNone, RotateFlipType.Rotate270FlipNone))

            Dim oldX = layer.OffsetX
            Dim oldY = layer.OffsetY
            If clockwise Then
                ' Example: on a 100x50 canvas, a 10x20 layer at (0,0) rotated clockwise becomes
                ' 20x10 at X = 50 - 0 - 20 = 30 and Y = 0, the top-right corner of the new 50x100
                ' canvas.
                layer.OffsetX = oldSize.Height - oldY - layer.Bitmap.Width
                layer.OffsetY = oldX
            Else
                layer.OffsetX = oldY
                layer.OffsetY = oldSize.Width - oldX - layer.Bitmap.Height
            End If
        Next

        For Each guide In Guides
            If clockwise Then
                ' Clockwise, a vertical guide at x becomes a horizontal guide at y = x, and a
                ' horizontal guide at y becomes a vertical guide at x = oldHeight - y. The
                ' counter-clockwise branch mirrors this using the old width.
                If guide.Orientation = CanvasGuideOrientation.Vertical Then
                    guide.Orientation = CanvasGuideOrientation.Horizontal
                Else
                    guide.Orientation = CanvasGuideOrientation.Vertical
                    guide.Position = oldSize.Height - guide.Position
                End If
            Else
                If guide.Orientation = CanvasGuideOrientation.Vertical Then
                    guide.Orientation = CanvasGuideOrientation.Horizontal
                    guide.Position = oldSize.Width - guide.Position
                Else
                    guide.Orientation = CanvasGuideOrientation.Vertical
                End If
            End If
        Next

        For Each savedSelection In NamedSelections
            If savedSelection Is Nothing Then Continue For
            Dim b = savedSelection.Bounds
            If clockwise Then
                ' Clockwise, the old bottom edge becomes the new left edge, and width and height
                ' swap.
                savedSelection.Bounds = New Rectangle(oldSize.Height - b.Bottom, b.X, b.Height, b.Width)
            Else
                savedSelection.Bounds = New Rectangle(b.Y, oldSize.Width - b.Right, b.Height, b.Width)
            End If
        Next

        ' Width and height trade places.
        CanvasSize = New Size(oldSize.Height, oldSize.Width)
    End Sub

    Public Sub Flip(horizontal As Boolean)
        For Each layer In Layers
            If horizontal Then
                FlipLayerBitmap(layer, RotateFlipType.RotateNoneFlipX)
                ' Mirrors the offset across the canvas. Example: canvas width 100 and a 30-wide
                ' layer at X 10 give 100 - 10 - 30 = 60.
                layer.OffsetX = CanvasSize.Width - layer.OffsetX - layer.Bitmap.Width
            Else
                FlipLayerBitmap(layer, RotateFlipType.RotateNoneFlipY)
                layer.OffsetY = CanvasSize.Height - layer.OffsetY - layer.Bitmap.Height
            End If
        Next

        For Each guide In Guides
            ' Only guides perpendicular to the flip axis move; a horizontal flip leaves horizontal
            ' guides where they are.
            If horizontal AndAlso guide.Orientation = CanvasGuideOrientation.Vertical Then
                guide.Position = CanvasSize.Width - guide.Position
            ElseIf Not horizontal AndAlso guide.Orientation = CanvasGuideOrientation.Horizontal Then
                guide.Position = CanvasSize.Height - guide.Position
            End If
        Next

        For Each savedSelection In NamedSelections
            If savedSelection Is Nothing Then Continue For
            Dim b = savedSelection.Bounds
            If horizontal Then
                ' The mirrored left edge is the distance from the old right edge to the canvas
                ' edge.
                savedSelection.Bounds = New Rectangle(CanvasSize.Width - b.Right, b.Y, b.Width, b.Height)
            Else
                savedSelection.Bounds = New Rectangle(b.X, CanvasSize.Height - b.Bottom, b.Width, b.Height)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mono's libgdiplus leaves a bitmap that has been drawn on unchanged when it is flipped in
    ''' place, so a copy is flipped and replaces the layer's bitmap.
    ''' </summary>
    Private Shared Sub FlipLayerBitmap(layer As ImageLayer, flip As RotateFlipType)
        Dim flipped = CType(layer.Bitmap.Clone(), Bitmap)
        flipped.RotateFlip(flip)
        Dim previous = layer.Bitmap
        ' The layer is pointed at the new bitmap before the old one is disposed, so the layer
        ' never holds a disposed bitmap.
        layer.Bitmap = flipped
        previous.Dispose()
    End Sub

    Public Sub TransformActiveLayer(newSize As Size, newOffset As Point, interpolation As InterpolationMode)
        Dim layer = ActiveLayer
        If layer Is Nothing Then Throw New InvalidOperationException("There is no active layer.")
        If layer.IsLocked Then Throw New InvalidOperationException("Unlock the active layer before transforming it.")
        If newSize.Width < 1 OrElse newSize.Height < 1 Then Throw New ArgumentOutOfRangeException(NameOf(newSize))
        ' Each side is capped at 16384, and the total area is capped at 100,000,000 pixels.
        ' Example: 16384x8192 = 134,217,728 passes the per-side check but fails the area check.
        If newSize.Width > 16384 OrElse newSize.Height > 16384 Then
            Throw New InvalidOperationException("Smart Layer Transform supports dimensions up to 16384 pixels per side.")
        End If
        ' The area is multiplied in Long arithmetic.
        If CLng(newSize.Width) * CLng(newSize.Height) > 100000000L Then
            Throw New InvalidOperationException("The requested layer size is too large for a safe interactive transform. Reduce the width or height and try again.")
        End If

        ' Ownership passes to the layer only after drawing succeeds. Setting transformed to
        ' Nothing stops the Finally block from disposing the bitmap the layer now uses.
        Dim transformed As New Bitmap(newSize.Width, newSize.Height, PixelFormat.Format32bppArgb)
        Try
            Using g = Graphics.FromImage(transformed)
                g.Clear(Color.Transparent)
                g.InterpolationMode = interpolation
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                g.SmoothingMode = SmoothingMode.HighQuality
                ' libgdiplus ignores InterpolationMode in the overload with a source rectangle, so
                ' the whole bitmap is drawn into the destination rectangle.
                g.DrawImage(layer.Bitmap,
                            New Rectangle(0, 0, newSize.Width, newSize.Height))
            End Using
            Dim old = layer.Bitmap
            layer.Bitmap = transformed
            transformed = Nothing
            old.Dispose
            ' The new offset is absolute, not relative to the old one.
            layer.OffsetX = newOffset.X
            layer.OffsetY = newOffset.Y
        Finally
            transformed?.Dispose
        End Try
    End Sub

    Public Sub CenterActiveLayer()
        Dim layer = ActiveLayer
        If layer Is Nothing Then Return
        ' Integer division floors any odd leftover pixel, and the result is negative when the
        ' layer is larger than the canvas. Example: canvas width 101 and a 50-wide layer give 25.
        layer.OffsetX = (CanvasSize.Width - layer.Bitmap.Width) \ 2
        layer.OffsetY = (CanvasSize.Height - layer.Bitmap.Height) \ 2
    End Sub


    ''' <summary>
    ''' Align actions change only the active layer and refuse a locked one. They return True even
    ''' when the offset was already in place. Distribute actions ignore which layer is active and
    ''' use all unlocked layers, but still need an active layer to exist.
    ''' </summary>
    Public Function ArrangeLayers(action As LayerArrangeAction) As Boolean
        Dim layer = ActiveLayer
        If layer Is Nothing Then Return False

        Select Case action
            Case LayerArrangeAction.AlignLeft
                If layer.IsLocked Then Return False
                layer.OffsetX = 0
            Case LayerArrangeAction.AlignHorizontalCenter
                If layer.IsLocked Then Return False
                layer.OffsetX = (CanvasSize.Width - layer.Bitmap.Width) \ 2
            Case LayerArrangeAction.AlignRight
                If layer.IsLocked Then Return False
                layer.OffsetX = CanvasSize.Width - layer.Bitmap.Width
            Case LayerArrangeAction.AlignTop
                If layer.IsLocked Then Return False
                layer.OffsetY = 0
            Case LayerArrangeAction.AlignVerticalCenter
                If layer.IsLocked Then Return False
                layer.OffsetY = (CanvasSize.Height - layer.Bitmap.Height) \ 2
            Case LayerArrangeAction.AlignBottom
                If layer.IsLocked Then Return False
                layer.OffsetY = CanvasSize.Height - layer.Bitmap.Height
            Case LayerArrangeAction.DistributeHorizontal
                Return DistributeUnlockedLayers(True)
            Case LayerArrangeAction.DistributeVertical
                Return DistributeUnlockedLayers(False)
            Case Else
                Return False
        End Select

        Return True
    End Function

    Private Function DistributeUnlockedLayers(horizontal As Boolean) As Boolean
        ' At least three unlocked layers are needed. The outermost two stay fixed and the ones
        ' between are spaced evenly by their centers.
        Dim sortable = Layers.Where(Function(unlockedLayer) Not unlockedLayer.IsLocked).ToList()
        If sortable.Count < 3 Then Return False

        If horizontal Then
            ' Layers are ordered by center, not by stack position. OrderBy is stable, so layers
            ' with equal centers keep their stack order.
            sortable = sortable.OrderBy(Function(l) l.OffsetX + (l.Bitmap.Width / 2.0R)).ToList()
            Dim startCenter = sortable(0).OffsetX + (sortable(0).Bitmap.Width / 2.0R)
            Dim endCenter = sortable(sortable.Count - 1).OffsetX + (sortable(sortable.Count - 1).Bitmap.Width / 2.0R)
            ' Example: centers 0, 10 and 100 give a step of 50, so the middle layer is moved to
            ' center 50.
            Dim stepSize = (endCenter - startCenter) / (sortable.Count - 1)
            For index = 1 To sortable.Count - 2
                Dim targetCenter = startCenter + (stepSize * index)
                sortable(index).OffsetX = CInt(Math.Round(targetCenter - (sortable(index).Bitmap.Width / 2.0R)))
            Next
        Else
            sortable = sortable.OrderBy(Function(l) l.OffsetY + (l.Bitmap.Height / 2.0R)).ToList()
            Dim startCenter = sortable(0).OffsetY + (sortable(0).Bitmap.Height / 2.0R)
            Dim endCenter = sortable(sortable.Count - 1).OffsetY + (sortable(sortable.Count - 1).Bitmap.Height / 2.0R)
            Dim stepSize = (endCenter - startCenter) / (sortable.Count - 1)
            For index = 1 To sortable.Count - 2
                Dim targetCenter = startCenter + (stepSize * index)
                sortable(index).OffsetY = CInt(Math.Round(targetCenter - (sortable(index).Bitmap.Height / 2.0R)))
            Next
        End If

        Return True
    End Function

    Public Sub Flatten()
        ' The composite is copied before the layers are disposed. Every layer is replaced by a
        ' single new layer, so existing comps no longer match any layer. With no layers, the
        ' result is a blank canvas-sized layer.
        Using composite = RenderComposite(True)
            Dim flattenedCopy As New Bitmap(composite)
            For Each layer In Layers
                layer.Dispose
            Next

            Layers.Clear()
            Layers.Add(New ImageLayer("Flattened", flattenedCopy))
            ActiveLayerIndex = 0
        End Using
    End Sub

    ''' <summary>
    ''' Snapshots visibility, opacity, blend mode and offset of every layer, keyed by Id, and
    ''' appends the comp to LayerComps. Pixels are not stored. A blank name falls back to "Layer
    ''' Comp".
    ''' </summary>
    Public Function CaptureLayerComp(compName As String) As LayerComp
        Dim comp As New LayerComp With {
            .Name = If(String.IsNullOrWhiteSpace(compName), "Layer Comp", compName.Trim),
            .CreatedUtc = DateTime.UtcNow
        }

        For Each layer In Layers
            comp.States.Add(New LayerCompState With {
                .LayerId = layer.Id,
                .Visible = layer.Visible,
                .Opacity = layer.Opacity,
                .BlendMode = layer.BlendMode,
                .OffsetX = layer.OffsetX,
                .OffsetY = layer.OffsetY
            })
        Next

        LayerComps.Add(comp)
        Return comp
    End Function

    ''' <summary>
    ''' Overwrites the states with the current layers and refreshes the timestamp. The comp is not
    ''' added to LayerComps, and it need not already be in it.
    ''' </summary>
    Public Sub UpdateLayerComp(comp As LayerComp)
        If comp Is Nothing Then Throw New ArgumentNullException(NameOf(comp))
        comp.States.Clear()
        comp.CreatedUtc = DateTime.UtcNow

        For Each layer In Layers
            comp.States.Add(New LayerCompState With {
                .LayerId = layer.Id,
                .Visible = layer.Visible,
                .Opacity = layer.Opacity,
                .BlendMode = layer.BlendMode,
                .OffsetX = layer.OffsetX,
                .OffsetY = layer.OffsetY
            })
        Next
    End Sub

    Public Function ApplyLayerComp(comp As LayerComp) As Boolean
        If comp Is Nothing Then Return False

        Dim changed As Boolean
        Dim states As New Dictionary(Of Guid, LayerCompState)
        ' Nothing entries and empty Ids are skipped. A duplicate Id keeps its last state, because
        ' each assignment overwrites the earlier one.
        For Each state In comp.States
            If state Is Nothing OrElse state.LayerId = Guid.Empty Then Continue For
            states(state.LayerId) = state
        Next

        For Each layer In Layers
            Dim state As LayerCompState = Nothing
            ' Layers with no recorded state are left untouched, including layers added after the
            ' comp was captured.
            If Not states.TryGetValue(layer.Id, state) Then Continue For

            ' The change check uses the raw stored values before clamping, with an opacity
            ' tolerance of 0.0001. A stored opacity of 1.5 against a layer at 1.0 therefore
            ' reports a change, even though the layer stays at 1.0.
            If layer.Visible <> state.Visible OrElse
               Math.Abs(layer.Opacity - state.Opacity) > 0.0001F OrElse
               layer.BlendMode <> state.BlendMode OrElse
               layer.OffsetX <> state.OffsetX OrElse
               layer.OffsetY <> state.OffsetY Then
                changed = True
            End If

            layer.Visible = state.Visible
            layer.Opacity = Math.Clamp(state.Opacity, 0.0F, 1.0F)
            ' A blend mode value outside the enum falls back to Normal.
            layer.BlendMode = If(System.Enum.IsDefined(GetType(LayerBlendMode), state.BlendMode), state.BlendMode, LayerBlendMode.Normal)
            layer.OffsetX = state.OffsetX
            layer.OffsetY = state.OffsetY
        Next

        Return changed
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the layers are disposed; comps, guides and named selections stay in their lists. A
        ' second call finds an empty list and does nothing.
        For Each layer In Layers
            layer.Dispose()
        Next
        Layers.Clear()
    End Sub
End Class

' A Windows Forms control that shows a layered image, scaled by a zoom factor and shifted by a pan
' offset inside the client area, and turns left-button drags into edits on the active layer's
' bitmap. A press records the start point in image coordinates and begins the tool's action. Moves
' extend strokes, pan the view or shift the layer. Release commits shapes and gradients or sets
' the selection. Every coordinate conversion and all painting go through GetCanvasClientRectangle,
' so _zoom and _pan alone decide how client pixels map to image pixels. Each gesture raises
' BeforeDocumentMutation at most once, before the change it labels, and most then raise
' DocumentMutated when finished.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public NotInheritable Class CanvasControl
    Inherits Control

    ''' <summary>
    ''' Raised through CaptureHistoryOnce with a label. Freehand, move and text raise it before
    ''' their first change; line, rectangle, ellipse and gradient raise it on release, just before
    ''' committing.
    ''' </summary>
    Public Event BeforeDocumentMutation(label As String)
    ''' <summary>
    ''' Raised after a shape or gradient commit, after text is drawn, and at the end of a brush,
    ''' pencil, eraser or move gesture that captured history.
    ''' </summary>
    Public Event DocumentMutated()
    Public Event ColorPicked(pickedColor As Color)
    Public Event SelectionChanged(selectionRectangle As Rectangle)
    ''' <summary>
    ''' Raised on every mouse move while a document is loaded, with unsnapped image coordinates that
    ''' can be negative or past the canvas edge.
    ''' </summary>
    Public Event PointerChanged(imagePoint As PointF)
    Public Event ZoomChanged()
    Public Event StatusMessage(message As String)

    Private _document As ProjectDocument
    Private _tool As EditorTool = EditorTool.Brush
    Private _zoom As Single = 1.0F
    Private _pan As New PointF(0, 0)
    ''' <summary>
    ''' True from an accepted left-button press until release. It is cleared at once for rejected
    ''' presses and one-shot tools such as eyedropper and text, so move and release ignore them.
    ''' </summary>
    Private _dragging As Boolean
    ''' <summary>
    ''' These points are in image (canvas) coordinates, not layer-local ones. _lastImage advances on
    ''' each move so freehand tools draw one segment per move.
    ''' </summary>
    Private _startImage, _lastImage, _currentImage As PointF
    Private _shapePreview As Boolean
    ''' <summary>
    ''' Reset on each press. It keeps BeforeDocumentMutation to a single raise per gesture, and on
    ''' release it decides whether freehand and move gestures report DocumentMutated.
    ''' </summary>
    Private _historyCaptured As Boolean
    ''' <summary>
    ''' These two carry dab spacing across segments, so dabs stay evenly spaced along the whole
    ''' stroke instead of restarting at every mouse move.
    ''' </summary>
    Private _brushStrokeHasDab As Boolean
    Private _brushDistanceSinceLastDab As Single
    ''' <summary>
    ''' The layer offset at press time. Move adds the total drag distance to this value rather than
    ''' adding each step, so rounding on every move cannot drift.
    ''' </summary>
    Private _moveStartOffset As Point
    Private _panStart As Point
    Private _panOrigin As PointF
    ''' <summary>
    ''' In image pixels and clipped to the canvas. Rectangle.Empty means there is no selection.
    ''' </summary>
    Private _selection As Rectangle = Rectangle.Empty
    ''' <summary>
    ''' DrawWorkspaceArt skips drawing when this is Nothing.
    ''' </summary>
    Private _workspaceArt As Bitmap

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.FromArgb(24, 26, 31)
        ForeColor = Color.White
        TabStop = True
        Cursor = Cursors.Cross
        _workspaceArt = AssetService.TryLoadBitmap("CosmicWorkspaceArt.png")
    End Sub

    Public Property Document As ProjectDocument
        Get
            Return _document
        End Get
        Set(value As ProjectDocument)
            ' Changing the document drops the old selection without raising SelectionChanged, then
            ' refits the view. FitToWindow does nothing while the client area is zero-sized, and
            ' in that case zoom and pan keep their old values.
            _document = value
            _selection = Rectangle.Empty
            FitToWindow()
            Invalidate()
        End Set
    End Property

    Public Property Tool As EditorTool
        Get
            Return _tool
        End Get
        Set(value As EditorTool)
            _tool = value
            ' Each tool gets its own cursor; unnamed tools fall back to the crosshair.
            Select Case value
                Case EditorTool.Move
                    Cursor = Cursors.SizeAll
                Case EditorTool.Hand
                    Cursor = Cursors.Hand
                Case EditorTool.Text
                    Cursor = Cursors.IBeam
                Case Else
                    Cursor = Cursors.Cross
            End Select
            Invalidate()
        End Set
    End Property

    Public Property PrimaryColor As Color = Color.White
    Public Property SecondaryColor As Color = Color.Black

    Public Property BrushSize As Single = 18.0F
    Public Property BrushOpacity As Integer = 100
    Public Property BrushHardness As Integer = 85
    Public Property BrushSpacing As Integer = 18
    Public Property ShapeFill As Boolean

    Public Property FontFamilyName As String = "Segoe UI"
    Public Property FontSizePoints As Single = 28.0F

    Public Property CheckerboardEnabled As Boolean = True
    Public Property ShowGrid As Boolean
    Public Property GridSize As Integer = 32
    Public Property SnapToGrid As Boolean
    Public Property ShowCenterGuides As Boolean = True
    Public Property ShowRuleOfThirds As Boolean
    Public Property ShowGoldenRatioGuides As Boolean
    Public Property FuturisticCanvasFrame As Boolean = True
    Public Property ShowAmbientArtwork As Boolean = True

    Public Property Zoom As Single
        Get
            Return _zoom
        End Get
        Set(value As Single)
            ' Zoom is kept between 5% and 1600%. A change smaller than 0.0001 after clamping is
            ' ignored and raises no ZoomChanged.
            Dim clamped = Math.Clamp(value, 0.05F, 16.0F)
            If Math.Abs(clamped - _zoom) < 0.0001F Then Exit Property
            _zoom = clamped
            RaiseEvent ZoomChanged()
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property SelectionRectangle As Rectangle
        Get
            Return _selection
        End Get
    End Property

    Public Sub SelectAll()
        If _document Is Nothing Then Exit Sub
        _selection = New Rectangle(Point.Empty, _document.CanvasSize)
        RaiseEvent SelectionChanged(_selection)
        Invalidate()
    End Sub

    Public Sub SetSelection(selectionRectangle As Rectangle)
        If _document Is Nothing Then Exit Sub
        ' Clips the request to the canvas. For example, (-10,-10,50,50) on a 100×100 canvas
        ' becomes (0,0,40,40), and a rectangle wholly outside the canvas becomes Rectangle.Empty.
        _selection = Rectangle.Intersect(New Rectangle(Point.Empty, _document.CanvasSize), selectionRectangle)
        RaiseEvent SelectionChanged(_selection)
        Invalidate()
    End Sub

    Public Sub ClearSelection()
        _selection = Rectangle.Empty
        RaiseEvent SelectionChanged(_selection)
        Invalidate()
    End Sub

    Public Sub FitToWindow()
        If _document Is Nothing OrElse ClientSize.Width <= 0 OrElse ClientSize.Height <= 0 Then Exit Sub
        ' Leaves a 72-pixel margin in total and uses the tighter axis. For example, an 800×600
        ' client with a 1920×1080 canvas gives zoomX 728/1920≈0.379 and zoomY 528/1080≈0.489, so
        ' zoom becomes 0.379. The 4× cap keeps small images from being blown up. This writes _zoom
        ' directly, so ZoomChanged is raised even when the value did not change.
        Dim zoomX = CSng(Math.Max(1, ClientSize.Width - 72)) / _document.CanvasSize.Width
        Dim zoomY = CSng(Math.Max(1, ClientSize.Height - 72)) / _document.CanvasSize.Height
        _zoom = Math.Clamp(Math.Min(zoomX, zoomY), 0.05F, 4.0F)
        _pan = PointF.Empty
        RaiseEvent ZoomChanged()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the image at one screen pixel per image pixel, centered.
    ''' </summary>
    Public Sub ActualPixels()
        _zoom = 1.0F
        _pan = PointF.Empty
        RaiseEvent ZoomChanged()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Only the pan is reset; zoom stays, so no ZoomChanged is raised.
    ''' </summary>
    Public Sub CenterView()
        _pan = PointF.Empty
        Invalidate()
    End Sub

    ''' <summary>
    ''' Painting order is the stacking order: ambient art, then checkerboard, composite image,
    ''' frame, guides, shape preview, and the selection outline on top.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
        If ShowAmbientArtwork Then DrawWorkspaceArt(e.Graphics)
        ' With no document, only a centered prompt is drawn.
        If _document Is Nothing Then
            Using font As New Font("Segoe UI", 14)
                TextRenderer.DrawText(e.Graphics, "Create or open an image to begin.", font, ClientRectangle, Color.FromArgb(180, 185, 195), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End Using
            Exit Sub
        End If

        Dim imageRect = GetCanvasClientRectangle()

        If CheckerboardEnabled Then
            DrawCheckerboard(e.Graphics, imageRect)
        Else
            e.Graphics.FillRectangle(Brushes.White, imageRect)
        End If

        ' The composite is rendered again on every paint and disposed afterwards, so paint cost
        ' grows with canvas size.
        Using rendered = _document.RenderComposite(True)
            ' Nearest-neighbour when magnifying keeps image pixels as sharp blocks; bicubic when
            ' shrinking smooths the reduction.
            e.Graphics.InterpolationMode = If(_zoom >= 1.0F, InterpolationMode.NearestNeighbor, InterpolationMode.HighQualityBicubic)
            e.Graphics.DrawImage(rendered, imageRect)
        End Using

        Using framePen As New Pen(Color.FromArgb(135, 255, 255, 255), 1)
            e.Graphics.DrawRectangle(framePen, Rectangle.Round(imageRect))
        End Using

        If FuturisticCanvasFrame Then DrawFuturisticFrame(e.Graphics, imageRect)
        DrawGuidesAndGrid(e.Graphics, imageRect)

        If _shapePreview Then DrawShapePreview(e.Graphics)
        DrawSelection(e.Graphics)
    End Sub

    ''' <summary>
    ''' Stretches the art over the whole client area, ignoring its aspect ratio. Matrix33 scales
    ''' alpha, so the art is drawn at 20% opacity.
    ''' </summary>
    Private Sub DrawWorkspaceArt(graphics As Graphics)
        If _workspaceArt Is Nothing OrElse ClientSize.Width < 1 OrElse ClientSize.Height < 1 Then Exit Sub

        Using attributes As New ImageAttributes()
            Dim opacity As New ColorMatrix()
            opacity.Matrix33 = 0.20F
            attributes.SetColorMatrix(opacity, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            graphics.DrawImage(_workspaceArt, ClientRectangle, 0, 0, _workspaceArt.Width, _workspaceArt.Height, GraphicsUnit.Pixel, attributes)
        End Using
    End Sub

    ''' <summary>
    ''' Cells are 12 px at zoom 1 or more and shrink with zoom, but never below 5 px; at zoom 0.25,
    ''' 12×0.25=3 is raised to 5. The clip trims the last partial row and column to the canvas. Save
    ''' and Restore put the caller's clip back.
    ''' </summary>
    Private Sub DrawCheckerboard(graphics As Graphics, area As RectangleF)
        Dim state = graphics.Save()
        graphics.SetClip(area)
        Dim size As Integer = Math.Max(5, CInt(12 * Math.Min(_zoom, 1.0F)))
        Dim bounds = Rectangle.Ceiling(area)
        Using light As New SolidBrush(Color.FromArgb(218, 218, 218)), darkBrush As New SolidBrush(Color.FromArgb(174, 174, 174))
            For y = bounds.Top To bounds.Bottom Step size
                For x = bounds.Left To bounds.Right Step size
                    ' Parity is counted from the canvas's top-left corner, so the pattern moves
                    ' with the canvas when it is panned.
                    Dim isLight = ((x - bounds.Left) \ size + (y - bounds.Top) \ size) Mod 2 = 0
                    graphics.FillRectangle(If(isLight, light, darkBrush), x, y, size, size)
                Next
            Next
        End Using
        graphics.Restore(state)
    End Sub

    ''' <summary>
    ''' Corner arms are 4% of the shorter side, held between 10 and 28; a 500×300 rectangle gives
    ''' 300×0.04=12. The frame sits 4 px outside the image. The wide translucent pen is drawn first
    ''' and the thin bright pen on top of it.
    ''' </summary>
    Private Shared Sub DrawFuturisticFrame(graphics As Graphics, imageRect As RectangleF)
        Dim cornerLength As Single = Math.Max(10.0F, Math.Min(28.0F, Math.Min(imageRect.Width, imageRect.Height) * 0.04F))
        Dim bounds As RectangleF = imageRect
        bounds.Inflate(4.0F, 4.0F)

        Using glowPen As New Pen(Color.FromArgb(70, 69, 202, 255), 4.0F), corePen As New Pen(Color.FromArgb(205, 111, 222, 255), 1.5F)
            DrawFrameCorners(graphics, bounds, cornerLength, glowPen)
            DrawFrameCorners(graphics, bounds, cornerLength, corePen)
        End Using
    End Sub

    Private Shared Sub DrawFrameCorners(graphics As Graphics, bounds As RectangleF, length As Single, pen As Pen)
        graphics.DrawLine(pen, bounds.Left, bounds.Top, bounds.Left + length, bounds.Top)
        graphics.DrawLine(pen, bounds.Left, bounds.Top, bounds.Left, bounds.Top + length)
        graphics.DrawLine(pen, bounds.Right, bounds.Top, bounds.Right - length, bounds.Top)
        graphics.DrawLine(pen, bounds.Right, bounds.Top, bounds.Right, bounds.Top + length)
        graphics.DrawLine(pen, bounds.Left, bounds.Bottom, bounds.Left + length, bounds.Bottom)
        graphics.DrawLine(pen, bounds.Left, bounds.Bottom, bounds.Left, bounds.Bottom - length)
        graphics.DrawLine(pen, bounds.Right, bounds.Bottom, bounds.Right - length, bounds.Bottom)
        graphics.DrawLine(pen, bounds.Right, bounds.Bottom, bounds.Right, bounds.Bottom - length)
    End Sub

    Private Sub DrawGuidesAndGrid(graphics As Graphics, imageRect As RectangleF)
        ' The grid is skipped when lines would sit closer than 5 screen pixels; GridSize 32 at
        ' zoom 0.1 gives 3.2 px, so no grid is drawn. Lines start at one grid step, so a 100-wide
        ' canvas with GridSize 32 gets lines at 32, 64 and 96.
        If ShowGrid AndAlso GridSize >= 2 AndAlso GridSize * _zoom >= 5 Then
            Using gridPen As New Pen(Color.FromArgb(65, 150, 190, 255), 1)
                For x = 1 To _document.CanvasSize.Width \ GridSize
                    Dim px = imageRect.Left + x * GridSize * _zoom
                    graphics.DrawLine(gridPen, px, imageRect.Top, px, imageRect.Bottom)
                Next
                For y = 1 To _document.CanvasSize.Height \ GridSize
                    Dim py = imageRect.Top + y * GridSize * _zoom
                    graphics.DrawLine(gridPen, imageRect.Left, py, imageRect.Right, py)
                Next
            End Using
        End If

        If ShowCenterGuides Then
            Using centerPen As New Pen(Color.FromArgb(145, 35, 210, 255), 1) With {.DashStyle = DashStyle.Dash}
                Dim cx = imageRect.Left + imageRect.Width / 2
                Dim cy = imageRect.Top + imageRect.Height / 2
                graphics.DrawLine(centerPen, cx, imageRect.Top, cx, imageRect.Bottom)
                graphics.DrawLine(centerPen, imageRect.Left, cy, imageRect.Right, cy)
            End Using
        End If

        ' Document guides are in image pixels. Nothing entries are skipped, and guides outside 0
        ' to the canvas size are not drawn. Any orientation other than Vertical is treated as
        ' horizontal.
        If _document.Guides.Count > 0 Then
            Using guidePen As New Pen(Color.FromArgb(205, 0, 230, 255), 1) With {.DashStyle = DashStyle.DashDot}
                For Each g In _document.Guides
                    If g Is Nothing Then Continue For
                    If g.Orientation = CanvasGuideOrientation.Vertical Then
                        If g.Position >= 0 AndAlso g.Position <= _document.CanvasSize.Width Then
                            Dim x = imageRect.Left + g.Position * _zoom
                            graphics.DrawLine(guidePen, x, imageRect.Top, x, imageRect.Bottom)
                        End If
                    ElseIf g.Position >= 0 AndAlso g.Position <= _document.CanvasSize.Height Then
                        Dim y = imageRect.Top + g.Position * _zoom
                        graphics.DrawLine(guidePen, imageRect.Left, y, imageRect.Right, y)
                    End If
                Next
            End Using
        End If

        If ShowRuleOfThirds Then
            Using thirdsPen As New Pen(Color.FromArgb(105, 255, 204, 88), 1) With {.DashStyle = DashStyle.Dot}
                ' Draws two vertical and two horizontal lines at one and two thirds of the
                ' on-screen canvas.
                For i = 1 To 2
                    Dim x = imageRect.Left + imageRect.Width * i / 3
                    Dim y = imageRect.Top + imageRect.Height * i / 3
                    graphics.DrawLine(thirdsPen, x, imageRect.Top, x, imageRect.Bottom)
                    graphics.DrawLine(thirdsPen, imageRect.Left, y, imageRect.Right, y)
                Next
            End Using
        End If

        If ShowGoldenRatioGuides Then
            Using goldenPen As New Pen(Color.FromArgb(105, 110, 239, 255), 1) With {.DashStyle = DashStyle.DashDot}
                ' Lines are placed 0.381966 of the size in from each edge; a 1000-px-wide canvas
                ' on screen gets lines at about 382 and 618.
                Dim leftX = imageRect.Left + imageRect.Width * 0.381966F
                Dim rightX = imageRect.Right - imageRect.Width * 0.381966F
                Dim topY = imageRect.Top + imageRect.Height * 0.381966F
                Dim bottomY = imageRect.Bottom - imageRect.Height * 0.381966F
                graphics.DrawLine(goldenPen, leftX, imageRect.Top, leftX, imageRect.Bottom)
                graphics.DrawLine(goldenPen, rightX, imageRect.Top, rightX, imageRect.Bottom)
                graphics.DrawLine(goldenPen, imageRect.Left, topY, imageRect.Right, topY)
                graphics.DrawLine(goldenPen, imageRect.Left, bottomY, imageRect.Right, bottomY)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A wide black dash is drawn first and a thin white dash over it, so the outline stays visible
    ''' on both light and dark pixels.
    ''' </summary>
    Private Sub DrawSelection(graphics As Graphics)
        If _selection.IsEmpty Then Exit Sub
        Dim selectionClient = ImageRectangleToClient(_selection)
        Using blackPen As New Pen(Color.Black, 3) With {.DashStyle = DashStyle.Dash}
            graphics.DrawRectangle(blackPen, Rectangle.Round(selectionClient))
        End Using
        Using whitePen As New Pen(Color.White, 1) With {.DashStyle = DashStyle.Dash}
            graphics.DrawRectangle(whitePen, Rectangle.Round(selectionClient))
        End Using
    End Sub

    ''' <summary>
    ''' Centres the scaled canvas in the client area and then adds the pan. For example, an 800-wide
    ''' client with a 400-px canvas at zoom 1.5 gives width 600 and left = 100 + _pan.X. This needs
    ''' _document to be set.
    ''' </summary>
    Private Function GetCanvasClientRectangle() As RectangleF
        Dim width = _document.CanvasSize.Width * _zoom
        Dim height = _document.CanvasSize.Height * _zoom
        Dim left = (ClientSize.Width - width) / 2.0F + _pan.X
        Dim top = (ClientSize.Height - height) / 2.0F + _pan.Y
        Return New RectangleF(left, top, width, height)
    End Function

    ''' <summary>
    ''' The inverse of ImageToClient. The result is not rounded and may lie outside the canvas.
    ''' </summary>
    Private Function ClientToImage(clientPoint As Point) As PointF
        Dim imageRect = GetCanvasClientRectangle()
        Return New PointF((clientPoint.X - imageRect.X) / _zoom, (clientPoint.Y - imageRect.Y) / _zoom)
    End Function

    Private Function ImageToClient(imagePoint As PointF) As PointF
        Dim imageRect = GetCanvasClientRectangle()
        Return New PointF(imageRect.X + imagePoint.X * _zoom, imageRect.Y + imagePoint.Y * _zoom)
    End Function

    Private Function ImageRectangleToClient(imageRectangle As Rectangle) As RectangleF
        Dim topLeft = ImageToClient(New PointF(imageRectangle.Left, imageRectangle.Top))
        Return New RectangleF(topLeft.X, topLeft.Y, imageRectangle.Width * _zoom, imageRectangle.Height * _zoom)
    End Function

    ''' <summary>
    ''' Bounds are half-open: x = CanvasSize.Width counts as outside.
    ''' </summary>
    Private Function IsImagePointValid(imagePoint As PointF) As Boolean
        Return _document IsNot Nothing AndAlso imagePoint.X >= 0 AndAlso imagePoint.Y >= 0 AndAlso imagePoint.X < _document.CanvasSize.Width AndAlso imagePoint.Y < _document.CanvasSize.Height
    End Function

    Private Function SnapPoint(imagePoint As PointF) As PointF
        If Not SnapToGrid OrElse GridSize < 2 Then Return imagePoint
        ' Rounds to the nearest grid multiple. With GridSize 32, x=47 becomes 32 and x=49 becomes
        ' 64. Math.Round uses banker's rounding on exact halves, so 16 (0.5 steps) snaps to 0 and
        ' 48 (1.5 steps) snaps to 64.
        Return New PointF(CSng(Math.Round(imagePoint.X / GridSize) * GridSize), CSng(Math.Round(imagePoint.Y / GridSize) * GridSize))
    End Function

    ''' <summary>
    ''' Freehand tools, eyedropper, text and hand work on raw pointer positions; only tools that use
    ''' start and end points snap.
    ''' </summary>
    Private Function ShouldSnapCurrentTool() As Boolean
        Select Case _tool
            Case EditorTool.Move, EditorTool.Marquee, EditorTool.Line, EditorTool.Rectangle, EditorTool.Ellipse, EditorTool.Gradient, EditorTool.Crop
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Rejects edits when there is no active layer or it is locked, and tells listeners why through
    ''' StatusMessage.
    ''' </summary>
    Private Function EnsureEditableLayer() As Boolean
        Dim layer = If(_document Is Nothing, Nothing, _document.ActiveLayer)
        If layer Is Nothing Then
            RaiseEvent StatusMessage("No editable layer is selected.")
            Return False
        End If
        If layer.IsLocked Then
            RaiseEvent StatusMessage("The active layer is locked. Unlock it before editing.")
            Return False
        End If
        Return True
    End Function

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Taking focus on press lets the control receive later mouse-wheel events.
        Focus()
        If e.Button <> MouseButtons.Left OrElse _document Is Nothing Then Exit Sub

        Dim imagePoint = ClientToImage(e.Location)
        If ShouldSnapCurrentTool() Then imagePoint = SnapPoint(imagePoint)
        _startImage = imagePoint
        _lastImage = imagePoint
        _currentImage = imagePoint
        _dragging = True
        _historyCaptured = False
        If _tool = EditorTool.Brush Then
            _brushStrokeHasDab = False
            _brushDistanceSinceLastDab = 0.0F
        End If

        ' Hand stores raw client positions and returns before the bounds check, so panning can
        ' start outside the canvas.
        If _tool = EditorTool.Hand Then
            _panStart = e.Location
            _panOrigin = _pan
            Exit Sub
        End If

        ' A press outside the canvas cancels the gesture, except for Move, which may be grabbed
        ' anywhere.
        If Not IsImagePointValid(imagePoint) AndAlso _tool <> EditorTool.Move Then
            _dragging = False
            Exit Sub
        End If

        Select Case _tool
            ' Freehand tools capture history and paint the press point at once, so a click without
            ' movement still leaves a mark.
            Case EditorTool.Brush
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                CaptureHistoryOnce("Brush Stroke")
                DrawBrushSegment(imagePoint, imagePoint, isErase:=False)
            Case EditorTool.Pencil
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                CaptureHistoryOnce("Pencil Stroke")
                DrawPencilSegment(imagePoint, imagePoint)
            Case EditorTool.Eraser
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                CaptureHistoryOnce("Erase Stroke")
                DrawBrushSegment(imagePoint, imagePoint, isErase:=True)
            ' Shape and gradient tools only start a preview here; history is captured on release.
            Case EditorTool.Line, EditorTool.Rectangle, EditorTool.Ellipse, EditorTool.Gradient
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                _shapePreview = True
            Case EditorTool.Marquee, EditorTool.Crop
                _shapePreview = True
            Case EditorTool.Move
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                CaptureHistoryOnce("Move Layer")
                ' Saved so each move can place the layer at start offset plus total drag.
                _moveStartOffset = New Point(_document.ActiveLayer.OffsetX, _document.ActiveLayer.OffsetY)
            Case EditorTool.Eyedropper
                ' The eyedropper acts once on press and ends the gesture.
                PickColor(imagePoint)
                _dragging = False
            Case EditorTool.Text
                If Not EnsureEditableLayer() Then
                    _dragging = False
                    Exit Sub
                End If
                ' Opens a modal dialog; the gesture ends whether or not text is added.
                AddTextAt(imagePoint)
                _dragging = False
        End Select
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If _document Is Nothing Then Exit Sub
        Dim imagePoint = ClientToImage(e.Location)
        RaiseEvent PointerChanged(imagePoint)

        If Not _dragging Then Exit Sub
        ' Moves are not bounds-checked, so strokes can run past the canvas edge; GDI+ drops pixels
        ' that fall outside the layer bitmap.
        If ShouldSnapCurrentTool() Then imagePoint = SnapPoint(imagePoint)
        _currentImage = imagePoint

        Select Case _tool
            Case EditorTool.Brush
                DrawBrushSegment(_lastImage, imagePoint, isErase:=False)
                _lastImage = imagePoint
            Case EditorTool.Pencil
                DrawPencilSegment(_lastImage, imagePoint)
                _lastImage = imagePoint
            Case EditorTool.Eraser
                DrawBrushSegment(_lastImage, imagePoint, isErase:=True)
                _lastImage = imagePoint
            Case EditorTool.Hand
                ' Uses the client-pixel distance from the press point, so the view tracks the
                ' pointer one-to-one at any zoom.
                _pan = New PointF(_panOrigin.X + (e.X - _panStart.X), _panOrigin.Y + (e.Y - _panStart.Y))
            Case EditorTool.Move
                Dim layer = _document.ActiveLayer
                If layer IsNot Nothing Then
                    ' CInt rounds to the nearest whole number. A start offset of 10 with a 5.6 px
                    ' drag gives 10+6=16.
                    layer.OffsetX = _moveStartOffset.X + CInt(imagePoint.X - _startImage.X)
                    layer.OffsetY = _moveStartOffset.Y + CInt(imagePoint.Y - _startImage.Y)
                End If
        End Select
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Left OrElse Not _dragging OrElse _document Is Nothing Then Exit Sub
        _dragging = False
        ' The release position is converted again because it can differ from the last move event.
        _currentImage = ClientToImage(e.Location)
        If ShouldSnapCurrentTool() Then _currentImage = SnapPoint(_currentImage)

        Select Case _tool
            ' The tool name itself becomes the history label.
            Case EditorTool.Line, EditorTool.Rectangle, EditorTool.Ellipse
                CaptureHistoryOnce(_tool.ToString())
                CommitShape()
                RaiseEvent DocumentMutated()
            Case EditorTool.Gradient
                CaptureHistoryOnce("Gradient")
                CommitGradient()
                RaiseEvent DocumentMutated()
            ' Crop only sets the selection here, the same as Marquee. The rectangle is normalised
            ' and clipped to the canvas.
            Case EditorTool.Marquee, EditorTool.Crop
                _selection = NormalizeImageRectangle(_startImage, _currentImage)
                _selection = Rectangle.Intersect(New Rectangle(Point.Empty, _document.CanvasSize), _selection)
                RaiseEvent SelectionChanged(_selection)
            Case EditorTool.Move, EditorTool.Brush, EditorTool.Pencil, EditorTool.Eraser
                ' A gesture rejected on press never captured history, so it reports no mutation.
                If _historyCaptured Then RaiseEvent DocumentMutated()
        End Select

        ' Preview and dab state are reset for every release, including tools that did not use
        ' them.
        _shapePreview = False
        _brushStrokeHasDab = False
        _brushDistanceSinceLastDab = 0.0F
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If _document Is Nothing Then Exit Sub
        Dim anchor = ClientToImage(e.Location)
        ' The zoom-out factor is about 1/1.15, so one notch in and one notch out return to the
        ' same zoom.
        Dim factor = If(e.Delta > 0, 1.15F, 0.86956525F)
        Dim old = _zoom
        _zoom = Math.Clamp(_zoom * factor, 0.05F, 16.0F)
        ' Keeps the image point under the cursor fixed: it is re-projected with the new zoom, and
        ' the pan is moved by how far it drifted. When clamping leaves zoom unchanged, the pan is
        ' left alone.
        If Math.Abs(_zoom - old) > Single.Epsilon Then
            Dim before = ImageToClient(anchor)
            _pan.X += e.Location.X - before.X
            _pan.Y += e.Location.Y - before.Y
            RaiseEvent ZoomChanged()
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Only the first call in a gesture raises BeforeDocumentMutation; later calls do nothing until
    ''' the next press resets the flag.
    ''' </summary>
    Private Sub CaptureHistoryOnce(label As String)
        If _historyCaptured Then Exit Sub
        RaiseEvent BeforeDocumentMutation(label)
        _historyCaptured = True
    End Sub

    Private Sub DrawBrushSegment(a As PointF, b As PointF, isErase As Boolean)
        Dim layer = _document.ActiveLayer
        If layer Is Nothing OrElse layer.IsLocked Then Exit Sub
        ' Subtracting the layer offset turns image coordinates into the layer bitmap's own pixel
        ' coordinates.
        Dim local1 = New PointF(a.X - layer.OffsetX, a.Y - layer.OffsetY)
        Dim local2 = New PointF(b.X - layer.OffsetX, b.Y - layer.OffsetY)
        Using g = Graphics.FromImage(layer.Bitmap)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            If isErase Then
                ' SourceCopy with a transparent pen replaces pixels with full transparency;
                ' SourceOver would blend transparent onto them and change nothing. The eraser
                ' draws one round-capped line per segment and ignores opacity, hardness and
                ' spacing.
                g.CompositingMode = CompositingMode.SourceCopy
                Using erasePen As New Pen(Color.Transparent, Math.Max(1, BrushSize))
                    erasePen.StartCap = LineCap.Round
                    erasePen.EndCap = LineCap.Round
                    erasePen.LineJoin = LineJoin.Round
                    g.DrawLine(erasePen, local1, local2)
                End Using
            Else
                g.CompositingMode = CompositingMode.SourceOver
                DrawBrushDabs(g, local1, local2)
            End If
        End Using
        Invalidate()
    End Sub

    Private Sub DrawPencilSegment(a As PointF, b As PointF)
        Dim layer = _document.ActiveLayer
        If layer Is Nothing OrElse layer.IsLocked Then Exit Sub
        Dim local1 = New PointF(a.X - layer.OffsetX, a.Y - layer.OffsetY)
        Dim local2 = New PointF(b.X - layer.OffsetX, b.Y - layer.OffsetY)
        ' Maps opacity 1–100 to alpha; 50 gives CInt(127.5), which rounds to 128.
        Dim alpha = CInt(255 * Math.Clamp(BrushOpacity, 1, 100) / 100.0)
        ' The width is rounded to whole pixels with a minimum of 1; size 0.4 rounds to 0 and
        ' becomes 1.
        Dim pencilSize As Single = Math.Max(1.0F, CSng(Math.Round(BrushSize)))

        Using g = Graphics.FromImage(layer.Bitmap)
            ' With antialiasing off and square caps, the pencil draws hard-edged pixels.
            g.SmoothingMode = SmoothingMode.None
            g.PixelOffsetMode = PixelOffsetMode.Half
            g.CompositingMode = CompositingMode.SourceOver
            Using pencilPen As New Pen(Color.FromArgb(alpha, PrimaryColor), pencilSize)
                pencilPen.StartCap = LineCap.Square
                pencilPen.EndCap = LineCap.Square
                pencilPen.LineJoin = LineJoin.Miter
                g.DrawLine(pencilPen, local1, local2)
            End Using
        End Using
        Invalidate()
    End Sub

    Private Sub DrawBrushDabs(graphics As Graphics, startPoint As PointF, endPoint As PointF)
        Dim diameter As Single = Math.Max(1.0F, BrushSize)
        Dim deltaX = endPoint.X - startPoint.X
        Dim deltaY = endPoint.Y - startPoint.Y
        Dim distance = CSng(Math.Sqrt(deltaX * deltaX + deltaY * deltaY))
        ' The dab gap is a percentage of the diameter, at least 1 px; size 18 with spacing 18
        ' gives 3.24 px.
        Dim spacing As Single = Math.Max(1.0F, diameter * Math.Clamp(BrushSpacing, 1, 250) / 100.0F)

        ' Only the first segment of a stroke places a dab at its start; later segments continue
        ' from the carried distance.
        If Not _brushStrokeHasDab Then
            DrawBrushDab(graphics, startPoint, diameter)
            _brushStrokeHasDab = True
            _brushDistanceSinceLastDab = 0.0F
        End If

        If distance < 0.01F Then Exit Sub

        ' Continues the spacing from the previous segment. With spacing 3.24, a carried 2.0 and a
        ' segment of 5, dabs fall at 1.24 and 4.48, and the new carry is (2+5) mod 3.24 = 0.52,
        ' the distance from the last dab to the segment end.
        Dim nextDistance = spacing - _brushDistanceSinceLastDab
        If nextDistance <= 0.001F Then nextDistance = spacing
        Dim traveled = nextDistance
        ' The 0.001 tolerance lets a dab land exactly on the segment end despite float error.
        While traveled <= distance + 0.001F
            ' The fraction of the segment covered so far, clamped so the tolerance cannot push a
            ' dab past the end point.
            Dim state = Math.Clamp(traveled / distance, 0.0F, 1.0F)
            Dim dabCenter As New PointF(startPoint.X + deltaX * state, startPoint.Y + deltaY * state)
            DrawBrushDab(graphics, dabCenter, diameter)
            traveled += spacing
        End While
        _brushDistanceSinceLastDab = (_brushDistanceSinceLastDab + distance) Mod spacing
    End Sub

    Private Sub DrawBrushDab(graphics As Graphics, center As PointF, diameter As Single)
        Dim radius = diameter / 2.0F
        Dim bounds As New RectangleF(center.X - radius, center.Y - radius, diameter, diameter)
        Dim alpha = CInt(255 * Math.Clamp(BrushOpacity, 1, 100) / 100.0)
        Dim hardness = Math.Clamp(BrushHardness, 1, 100)

        ' Very hard or tiny dabs are drawn as plain filled circles.
        If hardness >= 96 OrElse diameter <= 2.0F Then
            Using brush As New SolidBrush(Color.FromArgb(alpha, PrimaryColor))
                graphics.FillEllipse(brush, bounds)
            End Using
            Exit Sub
        End If

        ' Soft dabs use a radial gradient from the colour at full brush alpha in the centre to
        ' fully transparent at the rim. FocusScales keeps an inner core at full colour, so
        ' hardness 85 holds full colour over 85% of the radius. Overlapping dabs build toward full
        ' opacity because they blend with SourceOver.
        Using path As New GraphicsPath()
            path.AddEllipse(bounds)
            Using brush As New PathGradientBrush(path)
                brush.CenterPoint = center
                brush.CenterColor = Color.FromArgb(alpha, PrimaryColor)
                brush.SurroundColors = {Color.FromArgb(0, PrimaryColor)}
                Dim focus = Math.Clamp(hardness / 100.0F, 0.05F, 0.95F)
                brush.FocusScales = New PointF(focus, focus)
                graphics.FillPath(brush, path)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws the final shape in layer-local coordinates. Outlines use the brush size as pen width,
    ''' centered on the edge, while fills ignore the pen.
    ''' </summary>
    Private Sub CommitShape()
        Dim layer = _document.ActiveLayer
        If layer Is Nothing OrElse layer.IsLocked Then Exit Sub
        Dim a = New PointF(_startImage.X - layer.OffsetX, _startImage.Y - layer.OffsetY)
        Dim b = New PointF(_currentImage.X - layer.OffsetX, _currentImage.Y - layer.OffsetY)
        Using g = Graphics.FromImage(layer.Bitmap), pen = New Pen(PrimaryColor, Math.Max(1, BrushSize))
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim r = NormalizeFloatRectangle(a, b)
            Select Case _tool
                Case EditorTool.Line
                    g.DrawLine(pen, a, b)
                Case EditorTool.Rectangle
                    If ShapeFill Then
                        Using fill As New SolidBrush(PrimaryColor)
                            g.FillRectangle(fill, r)
                        End Using
                    Else
                        g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                    End If
                Case EditorTool.Ellipse
                    If ShapeFill Then
                        Using fill As New SolidBrush(PrimaryColor)
                            g.FillEllipse(fill, r)
                        End Using
                    Else
                        g.DrawEllipse(pen, r)
                    End If
            End Select
        End Using
    End Sub

    Private Sub CommitGradient()
        Dim layer = _document.ActiveLayer
        If layer Is Nothing OrElse layer.IsLocked Then Exit Sub
        Dim a = New PointF(_startImage.X - layer.OffsetX, _startImage.Y - layer.OffsetY)
        Dim b = New PointF(_currentImage.X - layer.OffsetX, _currentImage.Y - layer.OffsetY)
        ' A drag shorter than half a pixel on both axes draws nothing.
        If Math.Abs(a.X - b.X) < 0.5F AndAlso Math.Abs(a.Y - b.Y) < 0.5F Then Exit Sub
        ' The gradient covers the whole layer bitmap, not just the dragged span. By default
        ' LinearGradientBrush repeats the colour ramp beyond the two end points.
        Using g = Graphics.FromImage(layer.Bitmap), brush = New LinearGradientBrush(a, b, PrimaryColor, SecondaryColor)
            g.SmoothingMode = SmoothingMode.HighQuality
            g.FillRectangle(brush, New Rectangle(0, 0, layer.Bitmap.Width, layer.Bitmap.Height))
        End Using
    End Sub

    ''' <summary>
    ''' The preview is drawn in client coordinates on top of the composite and never touches a
    ''' layer. The pen width scales with zoom but stays between 1 and 4 px.
    ''' </summary>
    Private Sub DrawShapePreview(graphics As Graphics)
        Dim a = ImageToClient(_startImage)
        Dim b = ImageToClient(_currentImage)
        Dim r = NormalizeFloatRectangle(a, b)
        Using pen As New Pen(Color.FromArgb(235, PrimaryColor), Math.Max(1, Math.Min(4, BrushSize * _zoom))) With {.DashStyle = DashStyle.Dash}
            Select Case _tool
                ' Gradient previews as a line between its two end points.
                Case EditorTool.Line, EditorTool.Gradient
                    graphics.DrawLine(pen, a, b)
                Case EditorTool.Marquee, EditorTool.Rectangle, EditorTool.Crop
                    graphics.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                Case EditorTool.Ellipse
                    graphics.DrawEllipse(pen, r)
            End Select
        End Using
    End Sub

    Private Sub AddTextAt(imagePoint As PointF)
        Using dialog As New TextInputDialog(FontFamilyName, FontSizePoints)
            ' A cancelled dialog leaves the document untouched and captures no history.
            If dialog.ShowDialog(FindForm()) <> DialogResult.OK Then Exit Sub
            CaptureHistoryOnce("Add Text")
            Dim layer = _document.ActiveLayer
            If layer Is Nothing OrElse layer.IsLocked Then Exit Sub
            Using g = Graphics.FromImage(layer.Bitmap)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                Using font As New Font(dialog.SelectedFontFamily, dialog.SelectedFontSize, dialog.SelectedFontStyle, GraphicsUnit.Point)
                    Using brush As New SolidBrush(PrimaryColor)
                        ' Text is anchored at the click point, moved into layer coordinates.
                        g.DrawString(dialog.EnteredText, font, brush, imagePoint.X - layer.OffsetX, imagePoint.Y - layer.OffsetY)
                    End Using
                End Using
            End Using
            ' The chosen family and size become the defaults for the next text dialog; the font
            ' style is not remembered.
            FontFamilyName = dialog.SelectedFontFamily
            FontSizePoints = dialog.SelectedFontSize
            RaiseEvent DocumentMutated()
            Invalidate()
        End Using
    End Sub

    Private Sub PickColor(imagePoint As PointF)
        ' Samples the rendered composite rather than the active layer, so the result includes
        ' every layer as drawn and its alpha. The coordinates are clamped to the bitmap edges
        ' before GetPixel.
        Using composite = _document.RenderComposite(True)
            Dim x = Math.Clamp(CInt(Math.Floor(imagePoint.X)), 0, composite.Width - 1)
            Dim y = Math.Clamp(CInt(Math.Floor(imagePoint.Y)), 0, composite.Height - 1)
            PrimaryColor = composite.GetPixel(x, y)
            RaiseEvent ColorPicked(PrimaryColor)
        End Using
    End Sub

    ''' <summary>
    ''' Floors the minimum and ceils the maximum so the rectangle covers every pixel the drag
    ''' touched. For example, (10.4,5.7) and (3.2,9.1) give left 3, top 5, right 11 and bottom 10,
    ''' an 8×5 rectangle.
    ''' </summary>
    Private Shared Function NormalizeImageRectangle(a As PointF, b As PointF) As Rectangle
        Dim left = CInt(Math.Floor(Math.Min(a.X, b.X)))
        Dim top = CInt(Math.Floor(Math.Min(a.Y, b.Y)))
        Dim right = CInt(Math.Ceiling(Math.Max(a.X, b.X)))
        Dim bottom = CInt(Math.Ceiling(Math.Max(a.Y, b.Y)))
        Return Rectangle.FromLTRB(left, top, right, bottom)
    End Function

    ''' <summary>
    ''' Same ordering of corners as NormalizeImageRectangle but without rounding, so drag direction
    ''' does not matter for drawing.
    ''' </summary>
    Private Shared Function NormalizeFloatRectangle(a As PointF, b As PointF) As RectangleF
        Return RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
    End Function
End Class

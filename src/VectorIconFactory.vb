Imports System.Drawing.Drawing2D

''' <summary>
''' Shared-only factory; the private constructor stops it from being instantiated.
''' </summary>
Public NotInheritable Class VectorIconFactory
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new bitmap each call, which the caller owns and should dispose. Unknown, blank or
    ''' Nothing keys get the fallback circle, not an exception.
    ''' </summary>
    Public Shared Function CreateIcon(iconKey As String, Optional size As Integer = 20) As Bitmap
        ' Keeps sizes between 12 and 96 pixels, so 0 becomes 12 and 200 becomes 96.
        size = Math.Clamp(size, 12, 96)
        ' The 32-bit ARGB format keeps an alpha channel, so the transparent clear and the
        ' translucent brushes below produce real transparency in the returned image. The bitmap is
        ' created outside the Using block so that it outlives the Graphics object that draws into
        ' it.
        Dim bitmap As New Bitmap(size, size, Imaging.PixelFormat.Format32bppArgb)
        ' Every drawing call below writes straight into this bitmap's pixels; disposing g releases
        ' only the drawing surface, not the bitmap handed back to the caller.
        Using g = Graphics.FromImage(bitmap)
            ' Antialiasing smooths the diagonal lines, arcs, ellipses and Bezier curves that most
            ' glyphs use, which would otherwise look jagged at sizes as small as 12 pixels.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' High-quality pixel offsetting changes how pixel centres are sampled, which affects
            ' where thin antialiased strokes land on the small pixel grid.
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            ' The transparent background lets the glyph blend with whatever toolbar surface it is
            ' placed on.
            g.Clear(Color.Transparent)

            ' Primary is used for outline strokes and the soft translucent fill.
            Dim primary = Color.FromArgb(94, 215, 255)
            ' Accent colours the secondary strokes and the small filled details drawn over or
            ' beside the primary shapes.
            Dim accent = Color.FromArgb(210, 91, 255)
            ' Neutral is used only by the opaque brush, and only the TEXT branch draws with that
            ' brush.
            Dim neutral = Color.FromArgb(238, 244, 255)

            ' Every glyph is laid out on a 24-unit grid. A 20-pixel icon scales by about 0.833,
            ' and a 48-pixel icon scales by 2.
            Dim scale As Single = size / 24.0F
            ' This must come before any drawing. Pen widths and pixel-unit fonts scale with it, so
            ' strokes keep their proportion at every size.
            g.ScaleTransform(scale, scale)

            ' The outline pen is 1.7 grid units wide, which is about 1.42 pixels at size 20 and
            ' 3.4 pixels at size 48. Round caps and joins soften line ends and polyline corners,
            ' so separate segments that share an endpoint look like one continuous stroke.
            Using outline As New Pen(primary, 1.7F) With {
                .StartCap = Drawing2D.LineCap.Round,
                .EndCap = Drawing2D.LineCap.Round,
                .LineJoin = Drawing2D.LineJoin.Round
            }
                ' The accent pen is slightly thinner than the outline pen, so detail strokes read
                ' as secondary. It is created before the Select, like the other shared pens and
                ' brushes, so it exists whichever branch runs, even branches that never use it.
                Using accentPen As New Pen(accent, 1.5F) With {
                    .StartCap = Drawing2D.LineCap.Round,
                    .EndCap = Drawing2D.LineCap.Round,
                    .LineJoin = Drawing2D.LineJoin.Round
                }
                    ' Alpha 55 gives a translucent fill, so outlines drawn over it stay readable.
                    Using softBrush As New SolidBrush(Color.FromArgb(55, primary))
                        ' Alpha 60 makes the accent fill translucent, in the same way as the soft
                        ' fill.
                        Using accentBrush As New SolidBrush(Color.FromArgb(60, accent))
                            ' This brush is fully opaque because it fills text, which must stay
                            ' legible against the transparent background.
                            Using neutralBrush As New SolidBrush(neutral)
                                ' Matching ignores case and surrounding spaces, so " save" and
                                ' "Save" both select SAVE. Nothing becomes the empty string and
                                ' falls to the default case.
                                Select Case If(iconKey, String.Empty).Trim().ToUpperInvariant()
                                    ' With a pen, DrawRectangle's right and bottom edges fall at x
                                    ' + width and y + height, so this page spans x 5 to 18 and y 3
                                    ' to 20.
                                    Case "NEW"
                                        g.DrawRectangle(outline, 5, 3, 13, 17)
                                        g.DrawLine(accentPen, 8, 8, 15, 8)
                                        ' The half-unit coordinates centre the vertical stroke on
                                        ' the horizontal stroke, which runs from 8 to 15.
                                        g.DrawLine(accentPen, 11.5F, 4.5F, 11.5F, 11.5F)
                                    ' The folder body spans x 3 to 21. The open polyline traces
                                    ' the tab, stepping up from y 8 to y 5 between x 9 and x 11.
                                    Case "OPEN"
                                        g.DrawRectangle(outline, 3, 6, 18, 13)
                                        g.DrawLines(accentPen, New PointF() {New PointF(3, 8), New PointF(9, 8), New PointF(11, 5), New PointF(20, 5)})
                                    ' The outer body spans 4 to 20 by 3 to 21, and the two accent
                                    ' rectangles sit inside it, one near the top and one near the
                                    ' bottom.
                                    Case "SAVE"
                                        g.DrawRectangle(outline, 4, 3, 16, 18)
                                        g.DrawRectangle(accentPen, 7, 4.5F, 9, 5)
                                        g.DrawRectangle(accentPen, 7, 13, 10, 6)
                                    ' All three accent lines meet at (21, 4). Two form the
                                    ' arrowhead, and the diagonal runs back into the box's
                                    ' top-right region.
                                    Case "EXPORT"
                                        g.DrawRectangle(outline, 4, 8, 13, 12)
                                        g.DrawLine(accentPen, 12, 4, 21, 4)
                                        g.DrawLine(accentPen, 21, 4, 21, 13)
                                        g.DrawLine(accentPen, 21, 4, 13, 12)
                                    ' The arc's bounding box centres the circle at (13, 12) with
                                    ' radius 7.
                                    Case "UNDO"
                                        ' Arc angles are in degrees, measured clockwise from the
                                        ' positive x-axis because the y-axis points down.
                                        g.DrawArc(outline, 6, 5, 14, 14, 200, 250)
                                        ' DrawLines connects consecutive points but does not close
                                        ' the path, so this arrowhead is two strokes, not a
                                        ' triangle.
                                        g.DrawLines(accentPen, New PointF() {New PointF(6, 5), New PointF(4, 11), New PointF(10, 10)})
                                    ' This is UNDO mirrored about x = 12. The box moves from 6 to
                                    ' 20 over to 4 to 18, and each angle t becomes 180 minus t, so
                                    ' the arc now runs from 90 to 340 degrees.
                                    Case "REDO"
                                        g.DrawArc(outline, 4, 5, 14, 14, 90, 250)
                                        ' Each arrowhead x is 24 minus the matching UNDO x: 6
                                        ' becomes 18, 4 becomes 20 and 10 becomes 14.
                                        g.DrawLines(accentPen, New PointF() {New PointF(18, 5), New PointF(20, 11), New PointF(14, 10)})
                                    Case "CURVES"
                                        g.DrawRectangle(outline, 3, 3, 18, 18)
                                        ' The curve runs from (5, 18) to (19, 6). The first
                                        ' control point keeps it flat at the start, and the second
                                        ' pulls it up steeply before it levels out near the top
                                        ' right.
                                        g.DrawBezier(accentPen, 5, 18, 9, 18, 12, 5, 19, 6)
                                    ' Each corner's direction signs point its arms inward toward
                                    ' the centre square, which spans 6 to 18, so the marks frame
                                    ' it at the grid's edges 3 and 21.
                                    Case "TRANSFORM"
                                        g.DrawRectangle(outline, 6, 6, 12, 12)
                                        DrawCorner(g, accentPen, 3, 3, 1, 1)
                                        DrawCorner(g, accentPen, 21, 3, -1, 1)
                                        DrawCorner(g, accentPen, 3, 21, 1, -1)
                                        DrawCorner(g, accentPen, 21, 21, -1, -1)
                                    ' These three keys deliberately share one glyph.
                                    Case "FX", "UNIVERSE", "LEGENDARY"
                                        ' The fill is drawn before the outline so that the opaque
                                        ' stroke sits on top of the translucent interior.
                                        g.FillEllipse(softBrush, 4, 4, 16, 16)
                                        g.DrawEllipse(outline, 4, 4, 16, 16)
                                        ' The four lines all cross at the centre (12, 12), and the
                                        ' vertical and horizontal pair reach 2 units past the
                                        ' circle on each side.
                                        g.DrawLine(accentPen, 12, 2, 12, 22)
                                        g.DrawLine(accentPen, 2, 12, 22, 12)
                                        g.DrawLine(accentPen, 5, 5, 19, 19)
                                        g.DrawLine(accentPen, 19, 5, 5, 19)
                                    Case "PALETTE"
                                        g.FillEllipse(softBrush, 3, 4, 18, 16)
                                        g.DrawEllipse(outline, 3, 4, 18, 16)
                                        ' The three dots are 3-unit accent fills placed inside the
                                        ' palette's upper half.
                                        g.FillEllipse(accentBrush, 7, 7, 3, 3)
                                        g.FillEllipse(accentBrush, 12, 6, 3, 3)
                                        g.FillEllipse(accentBrush, 16, 9, 3, 3)
                                    Case "HISTOGRAM"
                                        ' Every bar's bottom edge lands on this baseline: 12 + 8,
                                        ' 7 + 13 and 4 + 16 all equal 20.
                                        g.DrawLine(outline, 3, 20, 21, 20)
                                        g.FillRectangle(softBrush, 5, 12, 3, 8)
                                        g.FillRectangle(accentBrush, 10, 7, 3, 13)
                                        g.FillRectangle(softBrush, 15, 4, 3, 16)
                                    Case "RECOVERY"
                                        ' The arc starts at 35 degrees and ends at 315 degrees,
                                        ' which leaves an 80-degree gap on the right side through
                                        ' 0 degrees.
                                        g.DrawArc(outline, 4, 4, 16, 16, 35, 280)
                                        g.DrawLines(accentPen, New PointF() {New PointF(4, 6), New PointF(4, 13), New PointF(10, 10)})
                                    Case "FOCUS"
                                        ' These are the same four inward corner marks as
                                        ' TRANSFORM, drawn with the heavier outline pen and with
                                        ' no inner square.
                                        DrawCorner(g, outline, 3, 3, 1, 1)
                                        DrawCorner(g, outline, 21, 3, -1, 1)
                                        DrawCorner(g, outline, 3, 21, 1, -1)
                                        DrawCorner(g, outline, 21, 21, -1, -1)
                                    Case "MOVE"
                                        ' The cross spans the grid from 3 to 21 on both axes,
                                        ' through the centre (12, 12).
                                        g.DrawLine(outline, 12, 3, 12, 21)
                                        g.DrawLine(outline, 3, 12, 21, 12)
                                        ' Like the other polylines, each head is an open path, so
                                        ' only the two sides meeting at the tip are stroked. Heads
                                        ' are drawn at the top and right ends only.
                                        g.DrawLines(accentPen, New PointF() {New PointF(12, 3), New PointF(9, 7), New PointF(15, 7)})
                                        g.DrawLines(accentPen, New PointF() {New PointF(21, 12), New PointF(17, 9), New PointF(17, 15)})
                                    Case "MARQUEE"
                                        ' Pens made inside a case are disposed within that case.
                                        ' The shared pens above stay alive for every branch.
                                        Using dashedOutline As New Pen(primary, 1.5F) With {.DashStyle = DashStyle.Dash}
                                            g.DrawRectangle(dashedOutline, 4, 5, 16, 14)
                                        End Using
                                    Case "BRUSH"
                                        ' The handle and the accent line run parallel, offset by 2
                                        ' units in both x and y.
                                        g.DrawLine(outline, 6, 18, 17, 7)
                                        g.DrawLine(accentPen, 8, 20, 19, 9)
                                        ' The ellipse forms the bristle tip at the lower-left end
                                        ' of the handle.
                                        g.FillEllipse(accentBrush, 4, 17, 6, 4)
                                    Case "PENCIL"
                                        g.DrawLine(outline, 5, 19, 17, 7)
                                        g.DrawLine(accentPen, 7, 21, 19, 9)
                                        ' This open path outlines the pencil's top end, starting
                                        ' where the body line ends at (17, 7).
                                        g.DrawLines(outline, New PointF() {New PointF(17, 7), New PointF(20, 4), New PointF(22, 6), New PointF(19, 9)})
                                        ' The filled triangle is the pencil point. It starts at
                                        ' the body's lower end (5, 19) and extends to (3, 22).
                                        g.FillPolygon(accentBrush, New PointF() {New PointF(5, 19), New PointF(7, 21), New PointF(3, 22)})
                                    ' This is the BRUSH glyph shifted slightly, with an added
                                    ' dial: a circle centred at (18.5, 5.5) of radius 2.5.
                                    Case "BRUSHENGINE"
                                        g.DrawLine(outline, 5, 18, 16, 7)
                                        g.DrawLine(accentPen, 7, 20, 18, 9)
                                        g.FillEllipse(accentBrush, 3, 17, 7, 4)
                                        g.DrawEllipse(outline, 16, 3, 5, 5)
                                        ' The line passes through the dial's centre x and extends
                                        ' 4 units above and below the centre (5.5 minus 4 and 5.5
                                        ' plus 4), so it pokes 1.5 units past the circle at each
                                        ' end.
                                        g.DrawLine(accentPen, 18.5F, 1.5F, 18.5F, 9.5F)
                                    Case "ASSET"
                                        g.DrawRectangle(outline, 3, 5, 18, 14)
                                        ' The fill is inset 2 units on every side of the frame: 3
                                        ' + 2 = 5, 18 - 4 = 14, 5 + 2 = 7 and 14 - 4 = 10.
                                        g.FillRectangle(softBrush, 5, 7, 14, 10)
                                        g.DrawEllipse(accentPen, 7, 8, 3, 3)
                                        g.DrawLines(accentPen, New PointF() {New PointF(6, 16), New PointF(11, 12), New PointF(14, 14), New PointF(18, 10)})
                                    Case "HEALTH"
                                        g.DrawEllipse(outline, 3, 3, 18, 18)
                                        ' These four segments share endpoints and form one pulse
                                        ' trace. The round caps hide the joins.
                                        g.DrawLine(accentPen, 7, 12, 10, 12)
                                        g.DrawLine(accentPen, 10, 12, 12, 8)
                                        g.DrawLine(accentPen, 12, 8, 14, 16)
                                        g.DrawLine(accentPen, 14, 16, 17, 11)
                                    Case "RELEASE"
                                        ' This pen is made inside the case with flat default caps
                                        ' and width 1.8, so this glyph's strokes look squarer than
                                        ' the shared pens' strokes.
                                        Using releasePen As New Pen(primary, 1.8F)
                                            g.DrawRectangle(releasePen, 5, 4, 14, 16)
                                            ' These two strokes form a check mark with its low
                                            ' point at (11, 16).
                                            g.DrawLine(releasePen, 8, 12, 11, 16)
                                            g.DrawLine(releasePen, 11, 16, 18, 8)
                                        End Using
                                    Case "COMPARE"
                                        Using comparePen As New Pen(primary, 1.8F)
                                            ' The two frames overlap between x 11 and x 15.
                                            g.DrawRectangle(comparePen, 3, 5, 12, 14)
                                            g.DrawRectangle(comparePen, 11, 3, 10, 18)
                                        End Using
                                    Case "REFINE"
                                        ' The dashed reference and the solid target are
                                        ' concentric; both centre on (12, 12).
                                        Using refineReference As New Pen(primary, 1.6F) With {.DashStyle = DashStyle.Dash}
                                            g.DrawRectangle(refineReference, 4, 4, 16, 16)
                                        End Using
                                        Using refineTarget As New Pen(primary, 1.8F)
                                            g.DrawRectangle(refineTarget, 7, 7, 10, 10)
                                        End Using
                                    Case "GUIDES"
                                        g.DrawRectangle(outline, 4, 4, 16, 16)
                                        ' The guide lines sit at 9 and 15 and end exactly on the
                                        ' square's edges at 4 and 20.
                                        g.DrawLine(accentPen, 9, 4, 9, 20)
                                        g.DrawLine(accentPen, 15, 4, 15, 20)
                                        g.DrawLine(accentPen, 4, 9, 20, 9)
                                        g.DrawLine(accentPen, 4, 15, 20, 15)
                                    Case "SAFE"
                                        g.DrawRectangle(outline, 3, 3, 18, 18)
                                        Using safePen As New Pen(accent, 1.5F) With {.DashStyle = DashStyle.Dash}
                                            ' The dashed inner square spans 7 to 17.
                                            g.DrawRectangle(safePen, 7, 7, 10, 10)
                                        End Using
                                        ' The two ticks bridge the gap between the outer and inner
                                        ' squares, from y 4 down to the inner top at 7 and from
                                        ' the inner bottom at 17 down to y 20.
                                        g.DrawLine(accentPen, 12, 4, 12, 7)
                                        g.DrawLine(accentPen, 12, 17, 12, 20)
                                    Case "RENAME"
                                        g.DrawLine(outline, 5, 6, 18, 6)
                                        g.DrawLine(outline, 5, 11, 15, 11)
                                        g.DrawLine(outline, 5, 16, 13, 16)
                                        ' The first and last points are both (15, 18), so this
                                        ' path closes into the pencil shape even though DrawLines
                                        ' never closes a path by itself.
                                        g.DrawLines(accentPen, New PointF() {New PointF(15, 18), New PointF(20, 13), New PointF(22, 15), New PointF(17, 20), New PointF(14, 21), New PointF(15, 18)})
                                    Case "ERASER"
                                        ' The brush rectangle matches the filled rectangle, so the
                                        ' 35-degree blend runs exactly from edge to edge.
                                        Using eraserGradient As New LinearGradientBrush(New Rectangle(5, 6, 14, 12), accent, primary, 35.0F)
                                            g.FillRectangle(eraserGradient, 5, 6, 14, 12)
                                        End Using
                                        ' The outline is drawn after the gradient fill so it
                                        ' covers the fill's edge pixels.
                                        g.DrawRectangle(outline, 5, 6, 14, 12)
                                    Case "LINE"
                                        ' This diagonal and the shapes in the next two cases use
                                        ' only the outline pen. RECTANGLE and ELLIPSE share the
                                        ' bounds 4, 5, 16, 14.
                                        g.DrawLine(outline, 4, 19, 20, 5)
                                    Case "RECTANGLE"
                                        g.DrawRectangle(outline, 4, 5, 16, 14)
                                    Case "ELLIPSE"
                                        g.DrawEllipse(outline, 4, 5, 16, 14)
                                    Case "TEXT"
                                        ' The size is in pixel units, so the world scale applies
                                        ' to it: 13 units is 13 pixels at 24 and 26 pixels at 48.
                                        Using glyphFont As New Font("Segoe UI Semibold", 13, FontStyle.Bold, GraphicsUnit.Pixel)
                                            ' The point (6, 4) is the top-left of the text layout
                                            ' box in grid units, so it is scaled like every other
                                            ' coordinate.
                                            g.DrawString("T", glyphFont, neutralBrush, 6, 4)
                                        End Using
                                    Case "EYEDROPPER"
                                        ' The body runs diagonally, the accent circle is the bulb
                                        ' at the upper end, and the short accent stroke is the tip
                                        ' at the lower end.
                                        g.DrawLine(outline, 7, 17, 17, 7)
                                        g.DrawEllipse(accentPen, 15, 4, 5, 5)
                                        g.DrawLine(accentPen, 5, 19, 8, 16)
                                    Case "ALIGN"
                                        ' The vertical axis at x = 12 separates the two boxes,
                                        ' which span 4 to 10 and 14 to 20. The horizontal accent
                                        ' line ties them together across the axis.
                                        g.DrawLine(accentPen, 12, 3, 12, 21)
                                        g.DrawRectangle(outline, 4, 6, 6, 4)
                                        g.DrawRectangle(outline, 14, 12, 6, 4)
                                        g.DrawLine(accentPen, 7, 12, 17, 12)
                                    Case "CROP"
                                        ' Each pair of lines forms an L. The outline L's corner is
                                        ' at (7, 17) and the accent L's corner is at (17, 7), so
                                        ' the two frames interlock.
                                        g.DrawLine(outline, 7, 3, 7, 17)
                                        g.DrawLine(outline, 7, 17, 21, 17)
                                        g.DrawLine(accentPen, 3, 7, 17, 7)
                                        g.DrawLine(accentPen, 17, 7, 17, 21)
                                    Case "HAND"
                                        g.DrawEllipse(outline, 6, 9, 12, 10)
                                        ' The three accent strokes rise from the palm ellipse as
                                        ' fingers of slightly different lengths.
                                        g.DrawLine(accentPen, 8, 12, 8, 5)
                                        g.DrawLine(accentPen, 11, 10, 11, 4)
                                        g.DrawLine(accentPen, 14, 10, 14, 5)
                                    Case "CREATE"
                                        ' This is the same translucent circle as the FX and
                                        ' fallback glyphs, with a plus sign inside it.
                                        g.FillEllipse(softBrush, 4, 4, 16, 16)
                                        g.DrawEllipse(outline, 4, 4, 16, 16)
                                        g.DrawLine(accentPen, 12, 7, 12, 17)
                                        g.DrawLine(accentPen, 7, 12, 17, 12)
                                    Case "GRADIENT"
                                        ' Horizontal mode blends left to right across the brush
                                        ' rectangle, from primary at x 3 to accent at x 21, which
                                        ' is exactly the span of the fill.
                                        Using gradientBrush As New LinearGradientBrush(New Rectangle(3, 6, 18, 12), primary, accent, LinearGradientMode.Horizontal)
                                            g.FillRectangle(gradientBrush, 3, 6, 18, 12)
                                        End Using
                                        g.DrawRectangle(outline, 3, 6, 18, 12)
                                    Case "SYMMETRY"
                                        g.DrawLine(accentPen, 12, 2, 12, 22)
                                        ' The left ellipse, centred at x 7, runs from 270 degrees
                                        ' (top) through 0 to 90 degrees (bottom), drawing its
                                        ' right half. It bulges toward the axis.
                                        g.DrawArc(outline, 3, 5, 8, 14, 270, 180)
                                        ' The right ellipse, centred at x 17, the mirror of 7
                                        ' about x = 12, draws its left half from 90 degrees
                                        ' through 180 to 270 degrees. Together the two halves face
                                        ' each other across the axis.
                                        g.DrawArc(outline, 13, 5, 8, 14, 90, 180)
                                    Case "TEXTURE"
                                        ' This draws horizontal lines at y = 5, 10 and 15; the
                                        ' next value, 20, exceeds 19.
                                        For stripe = 5 To 19 Step 5
                                            g.DrawLine(outline, 4, stripe, 20, stripe)
                                        Next
                                        ' This draws vertical lines at x = 6, 12 and 18.
                                        For stripe = 6 To 18 Step 6
                                            g.DrawLine(accentPen, stripe, 4, stripe, 20)
                                        Next
                                    Case "LIGHT"
                                        ' The filled core has radius 5 around (12, 12), so the
                                        ' rays starting at radius 7 leave a 2-unit gap around it.
                                        g.FillEllipse(softBrush, 7, 7, 10, 10)
                                        g.DrawEllipse(outline, 7, 7, 10, 10)
                                        ' Eight rays, 45 degrees apart, run from radius 7 to
                                        ' radius 11 around (12, 12). Angle 0 gives (19, 12) to
                                        ' (23, 12), and angle 90 points downward.
                                        For angle = 0 To 315 Step 45
                                            ' Math.Cos and Math.Sin take radians. For angle 45,
                                            ' both values are about 0.707, so that ray runs from
                                            ' about (16.95, 16.95) to (19.78, 19.78).
                                            Dim radians = angle * Math.PI / 180.0
                                            g.DrawLine(
                                                accentPen,
                                                12 + CSng(Math.Cos(radians) * 7),
                                                12 + CSng(Math.Sin(radians) * 7),
                                                12 + CSng(Math.Cos(radians) * 11),
                                                12 + CSng(Math.Sin(radians) * 11))
                                        Next
                                    ' This fallback covers every key not listed above, including
                                    ' the empty key.
                                    Case Else
                                        ' The fallback reuses the translucent circle shared by FX
                                        ' and CREATE, without their inner strokes.
                                        g.FillEllipse(softBrush, 4, 4, 16, 16)
                                        g.DrawEllipse(outline, 4, 4, 16, 16)
                                End Select
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Using
        ' The bitmap is returned only after the Graphics object has been disposed, so all drawing
        ' has been applied.
        Return bitmap
    End Function

    ''' <summary>
    ''' Draws an L-shaped corner mark with two 5-unit arms starting at (x, y). The signs of the
    ''' direction values pick which way the arms extend: (21, 3, -1, 1) ends at (16, 3) and (21, 8).
    ''' </summary>
    Private Shared Sub DrawCorner(graphics As Graphics, pen As Pen, x As Single, y As Single, directionX As Integer, directionY As Integer)
        ' The horizontal arm is 5 units times directionX, so a value of 1 from x 3 ends at 8, and
        ' a value of -1 from x 21 ends at 16.
        graphics.DrawLine(pen, x, y, x + directionX * 5, y)
        ' The vertical arm uses directionY in the same way. A magnitude other than 1 would
        ' lengthen or shorten the arm.
        graphics.DrawLine(pen, x, y, x, y + directionY * 5)
    End Sub
End Class

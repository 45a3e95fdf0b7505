Imports System.Drawing.Imaging

''' <summary>
''' Checks the image filters and effect services on small generated bitmaps, and provides Sample and
''' Pixels to the other test classes.
''' </summary>
Public Class FilterTests
    ''' <summary>
    ''' A 24×16 gradient with a half-transparent band, so that colour, tone and alpha all vary.
    ''' </summary>
    Friend Shared Function Sample() As Bitmap
        Dim bitmap As New Bitmap(24, 16, PixelFormat.Format32bppArgb)
        For y = 0 To 15
            For x = 0 To 23
                ' Alpha is 128 in rows 0–3 and 255 below; red rises by 10 per column (0 to 230),
                ' green by 15 per row (0 to 225) and blue falls from 255 to 25, so every pixel
                ' differs.
                bitmap.SetPixel(x, y, Color.FromArgb(If(y < 4, 128, 255), x * 10, y * 15, 255 - x * 10))
            Next
        Next
        Return bitmap
    End Function

    Friend Shared Function Pixels(bitmap As Bitmap) As Color()
        ' Pixels are listed row by row, so a Sample pixel sits at index y*24 + x and the first
        ' 4*24 = 96 entries are the half-transparent band.
        Return (From y In Enumerable.Range(0, bitmap.Height) From x In Enumerable.Range(0, bitmap.Width) Select bitmap.GetPixel(x, y)).ToArray()
    End Function

    <Fact>
    Public Sub EveryUniverseAndLegendaryEffectChangesTheImageAndKeepsItsSize()
        Using source = Sample()
            Dim before = Pixels(source).Select(Function(c) c.ToArgb()).ToArray()
            ' Only rows 4 and below, the opaque part, are kept, to check later that the source
            ' itself is left unchanged.
            Dim opaqueBefore = before.Skip(4 * 24).ToArray()
            ' Each effect name from both services becomes a deferred call, so every effect runs on
            ' the same source in turn.
            For Each applyEffect In UniverseEffectService.EffectNames.Select(Function(n) Function() UniverseEffectService.Apply(n, source)).
                            Concat(LegendaryEffectService.EffectNames.Select(Function(n) Function() LegendaryEffectService.Apply(n, source)))
                Using result = applyEffect()
                    Assert.Equal(source.Size, result.Size)
                    ' Each effect must return an image of the same size that differs somewhere
                    ' from the original.
                    Assert.NotEqual(before, Pixels(result).Select(Function(c) c.ToArgb()).ToArray())
                End Using
            Next
            Assert.Equal(opaqueBefore, Pixels(source).Select(Function(c) c.ToArgb()).Skip(4 * 24).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub LayerShadowIsSoftAndSemiTransparentBesideAnOpaqueSquare()
        Using source As New Bitmap(40, 40, PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(source)
                g.FillRectangle(Brushes.Red, 10, 10, 12, 12)
            End Using
            ' The red square covers 10..21 on both axes; (15,15) inside it must stay opaque and
            ' (2,2) far from it must stay clear.
            Using result = LayerEffectService.ApplyEffects(source, True, 6, 80, False, 1, Color.White)
                Assert.Equal(255, result.GetPixel(15, 15).A)
                ' Row 24 from x = 22 to 29 lies just past the square's lower-right corner, and
                ' more than two distinct alphas there show a gradual fade.
                Dim shadowAlphas = Enumerable.Range(22, 8).Select(Function(x) CInt(result.GetPixel(x, 24).A)).ToArray()
                Assert.Contains(shadowAlphas, Function(a) a > 0 AndAlso a < 255)
                Assert.True(shadowAlphas.Distinct().Count() > 2, "the shadow edge fades over several levels")
                Assert.Equal(0, result.GetPixel(2, 2).A)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PointFiltersKeepAlphaAndFollowTheirRules()
        Using source = Sample(), gray = ImageFilterService.Grayscale(source), inverted = ImageFilterService.Invert(source),
              back = ImageFilterService.Invert(inverted), posterized = ImageFilterService.Posterize(source, 3),
              threshold = ImageFilterService.Threshold(source, 100)
            Dim original = Pixels(source)
            Assert.All(Pixels(gray), Sub(c) Assert.True(c.R = c.G AndAlso c.G = c.B))
            Assert.Equal(original.Select(Function(c) c.A), Pixels(gray).Select(Function(c) c.A))
            ' Inverting twice must give back the original on the opaque rows, with the
            ' half-transparent band left out of the comparison.
            Assert.Equal(original.Select(Function(c) c.ToArgb()).Skip(4 * 24), Pixels(back).Select(Function(c) c.ToArgb()).Skip(4 * 24))
            ' Three levels per channel must leave exactly three distinct values across all red,
            ' green and blue channels.
            Assert.Equal(3, Pixels(posterized).SelectMany(Function(c) {c.R, c.G, c.B}).Distinct().Count())
            ' With alpha masked off, every pixel must be pure black or pure white.
            Assert.All(Pixels(threshold), Sub(c) Assert.Contains(c.ToArgb() And &HFFFFFF, {0, &HFFFFFF}))
        End Using
    End Sub

    <Fact>
    Public Sub NeighbourhoodFiltersLeaveAFlatImageFlat()
        Using flat As New Bitmap(12, 12, PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(flat)
                g.Clear(Color.FromArgb(90, 140, 200))
            End Using
            ' A flat colour must come through each smoothing or sharpening filter unchanged at
            ' every pixel, borders included, because every neighbour equals the centre.
            For Each filter As Func(Of Bitmap, Bitmap) In {Function(b) ImageFilterService.Blur(b, 3), AddressOf ImageFilterService.Sharpen,
                                                          AddressOf ImageFilterService.NoiseReduction, Function(b) ImageFilterService.UnsharpMask(b, 150)}
                Using result = filter(flat)
                    Assert.All(Pixels(result), Sub(c) Assert.Equal(Color.FromArgb(90, 140, 200).ToArgb(), c.ToArgb()))
                End Using
            Next
            Using edges = ImageFilterService.EdgeDetect(flat)
                ' With no difference between neighbours, edge detection must give zero red
                ' everywhere.
                Assert.All(Pixels(edges), Sub(c) Assert.Equal(0, CInt(c.R)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BlurSpreadsAlphaWithoutDarkeningColour()
        Using dot As New Bitmap(9, 9, PixelFormat.Format32bppArgb)
            dot.SetPixel(4, 4, Color.White)
            Using result = ImageFilterService.Blur(dot, 1)
                ' One white pixel in a 3×3 window gives alpha 255 \ 9 = 28 at its diagonal
                ' neighbour, and that pixel must keep pure white colour, not a grey mixed with the
                ' transparent black around it.
                Assert.Equal(255 \ 9, CInt(result.GetPixel(3, 3).A))
                Assert.Equal(Color.White.ToArgb() And &HFFFFFF, result.GetPixel(3, 3).ToArgb() And &HFFFFFF)
                Assert.Equal(0, result.GetPixel(0, 0).A)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoToneStretchesANarrowRangeToFullRange()
        Using narrow As New Bitmap(16, 1, PixelFormat.Format32bppArgb)
            For x = 0 To 15
                ' Grey levels run from 100 to 160 in steps of 4; auto tone must stretch them so
                ' the darkest becomes 0 and the lightest 255.
                narrow.SetPixel(x, 0, Color.FromArgb(100 + x * 4, 100 + x * 4, 100 + x * 4))
            Next
            Using toned = ImageFilterService.SmartAutoTone(narrow)
                Assert.Equal(0, CInt(toned.GetPixel(0, 0).R))
                Assert.Equal(255, CInt(toned.GetPixel(15, 0).R))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MirrorQuadrantsMirrorsTheTopLeftQuadrantIntoTheOthers()
        Using source As New Bitmap(8, 8, PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(source)
                g.Clear(Color.Black)
                g.FillRectangle(Brushes.Red, 0, 0, 1, 1)
            End Using
            ' The red corner pixel must reappear at all three far corners, a mirror rather than a
            ' copy, so (4,0), where a copied quadrant would put it, stays black.
            Using mirrored = CreativeTransformService.ApplySymmetry(source, "Mirror Quadrants", 0)
                For Each corner In {New Point(7, 0), New Point(0, 7), New Point(7, 7)}
                    Assert.Equal(Color.Red.ToArgb(), mirrored.GetPixel(corner.X, corner.Y).ToArgb())
                Next
                Assert.Equal(Color.Black.ToArgb(), mirrored.GetPixel(4, 0).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceColorChangesOnlyColoursWithinTolerance()
        Using source As New Bitmap(3, 1, PixelFormat.Format32bppArgb)
            source.SetPixel(0, 0, Color.FromArgb(200, 255, 0, 0))
            source.SetPixel(1, 0, Color.FromArgb(240, 10, 10))
            source.SetPixel(2, 0, Color.FromArgb(0, 0, 255))
            Using result = ImageFilterService.ReplaceColor(source, Color.Red, Color.Lime, 30)
                ' The red pixel keeps its alpha of 200 as it turns lime. The near-red (240,10,10)
                ' differs from red by (−15,+10,+10), and the expected (0,255,10) equals lime
                ' shifted by that offset, (−15,265,10), clamped to 0..255. Blue lies outside
                ' tolerance 30 and is unchanged.
                Assert.Equal(Color.FromArgb(200, 0, 255, 0), result.GetPixel(0, 0))
                Assert.Equal(Color.FromArgb(0, 255, 10), result.GetPixel(1, 0))
                Assert.Equal(Color.FromArgb(0, 0, 255), result.GetPixel(2, 0))
            End Using
        End Using
    End Sub
End Class

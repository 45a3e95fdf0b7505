''' <summary>
''' Drives the main window through its menu paths, layer-panel controls and dialogs, then reads the
''' document back to check the layer, history, snapshot, selection and analysis commands. Each test
''' opens its own studio in a Using block and runs its commands in a fixed order, asserting after
''' each step. Later steps therefore depend on the layer count, active index and pixels that earlier
''' steps left. Dialogs are answered by the callback passed to Run, and the message assertions read
''' the strings Run returns.
''' </summary>
Public Class LayerAndHistoryTests
    ''' <summary>
    ''' Projects the layer names in Layers index order, so an array position equals a layer index.
    ''' </summary>
    Private Shared Function Names(studio As MainForm) As String()
        Return Document(studio).Layers.Select(Function(l) l.Name).ToArray()
    End Function

    <Fact>
    Public Sub LayerMenuCommandsAddDuplicateRenameReorderMergeAndRefuseDeletingTheLast()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            ' With only one layer present the delete is refused, so the count stays at one.
            Run(studio, "Layer", "Delete Layer")
            Assert.Single(doc.Layers)
            Run(studio, "Layer", "New Layer")
            Run(studio, "Layer", "Duplicate Layer")
            ' After New Layer and Duplicate Layer there are three layers, and the active one sits
            ' at index 2; the Down and Up checks below rely on that.
            Assert.Equal(3, doc.Layers.Count)
            ' A blank name is refused with the window kept open; the name typed next is taken.
            Dim asked = Run(studio, Sub(dialog)
                                        ' Any window other than the text prompt, such as the
                                        ' message raised for the blank name, is closed here; the
                                        ' assertion below finds that message among the strings Run
                                        ' returns.
                                        If TypeOf dialog IsNot TextPromptDialog Then
                                            CloseWindow(dialog)
                                            Return
                                        End If
                                        Field(Of TextBox)(dialog, "txtValue").Text = " "
                                        Ok(dialog)
                                        ' The Visible check means Ink is typed only while the
                                        ' prompt is still showing after the blank was refused.
                                        Later(Sub() If dialog.Visible Then Answer("txtValue", "Ink")(dialog))
                                    End Sub, "Layer", "Rename Layer...")
            Assert.Contains(asked, Function(m) m.Contains("Enter a value"))
            Assert.Equal("Ink", doc.ActiveLayer.Name)
            ' Moving the active layer down takes it from index 2 to 1, and ActiveLayerIndex
            ' follows the moved layer; Up then returns it to index 2.
            Field(Of Button)(studio, "btnLayerDown").PerformClick()
            Assert.Equal(1, doc.ActiveLayerIndex)
            Field(Of Button)(studio, "btnLayerUp").PerformClick()
            Assert.Equal("Ink", doc.Layers(2).Name)
            ' Merge Down takes three layers to two, and the final delete leaves one, since more
            ' than one layer is present.
            Run(studio, "Layer", "Merge Down")
            Assert.Equal(2, doc.Layers.Count)
            Run(studio, "Layer", "Delete Layer")
            Assert.Single(doc.Layers)
        End Using
    End Sub

    <Fact>
    Public Sub LayerStudiosRenameOrganizeDescribeAndLock()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            Run(studio, "Layer", "New Layer")
            ' With two layers, sequential numbering on the base name Plate gives two-digit
            ' suffixes from 01, in index order.
            Run(studio, Answer("cboMode", "Sequential Numbering", "txtBaseName", "Plate"), "Layer", "Layer Batch Rename Studio...")
            Assert.Equal({"Plate 01", "Plate 02"}, Names(studio))
            ' Isolating hides every layer but the active one; that is the new layer at index 1, so
            ' visibility reads False, True.
            Run(studio, Answer("cboAction", "Isolate active layer"), "Layer", "Layer Organizer Studio...")
            Assert.Equal({False, True}, doc.Layers.Select(Function(l) l.Visible).ToArray())
            ' The details dialog writes the name, notes and tags onto the active layer; the tuple
            ' compares all three at once.
            Run(studio, Answer("txtLayerName", "Hero", "txtNotes", "keep", "txtTags", "key"), "Studio", "Layers && Document", "Layer Details, Tags & Notes...")
            Assert.Equal(("Hero", "keep", "key"), (doc.ActiveLayer.Name, doc.ActiveLayer.Notes, doc.ActiveLayer.Tags))
            ' The command toggles: the first call locks and the second unlocks.
            Run(studio, "Layer", "Lock / Unlock Layer")
            Assert.True(doc.ActiveLayer.IsLocked)
            Run(studio, "Layer", "Lock / Unlock Layer")
            Assert.False(doc.ActiveLayer.IsLocked)
        End Using
    End Sub

    <Fact>
    Public Sub TheLayerPanelSelectsHidesFadesAndFilters()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            ' The single layer is renamed Ink before a second layer is added, so the later search
            ' matches only it.
            Run(studio, Answer("txtValue", "Ink"), "Layer", "Rename Layer...")
            Run(studio, "Layer", "New Layer")
            Dim list = Field(Of CheckedListBox)(studio, "layersList")
            ' The list shows layers in reverse index order: with two layers, row 1 is the layer at
            ' index 0, so selecting that row makes index 0 active.
            list.SelectedIndex = 1
            Assert.Equal(0, doc.ActiveLayerIndex)
            ' Unchecking a row hides its layer; DoEvents pumps pending messages so that any
            ' deferred handling has run before Visible is read.
            list.SetItemChecked(1, False)
            Application.DoEvents()
            Assert.False(doc.Layers(0).Visible)
            ' The spinner is a percentage applied to the active layer: 40 becomes 0.4F.
            Field(Of NumericUpDown)(studio, "nudOpacity").Value = 40
            Assert.Equal(0.4F, doc.Layers(0).Opacity)
            ' The text ink matches the layer named Ink, so the test relies on a case-insensitive
            ' search that leaves one row.
            Field(Of TextBox)(studio, "txtLayerSearch").Text = "ink"
            Assert.Equal(1, list.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub LayerPlacementCentresTrimsArrangesAndDuplicatesTheComposite()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            ' A 10×6 red block goes at (2,2) on the 48×32 layer; the trim result below shows that
            ' the rest of the layer is transparent.
            Using graphics = Drawing.Graphics.FromImage(doc.ActiveLayer.Bitmap)
                graphics.FillRectangle(Brushes.Red, 2, 2, 10, 6)
            End Using
            ' Trimming crops the bitmap to its opaque bounds and moves the cut margin into the
            ' offset: size 10×6 at offset (2,2).
            Run(studio, "Layer", "Trim Transparent Bounds")
            Assert.Equal(New Size(10, 6), doc.ActiveLayer.Bitmap.Size)
            Assert.Equal(New Point(2, 2), New Point(doc.ActiveLayer.OffsetX, doc.ActiveLayer.OffsetY))
            ' Centring halves the free space: (48 − 10) / 2 = 19 and (32 − 6) / 2 = 13.
            Run(studio, "Layer", "Center Layer on Canvas")
            Assert.Equal(New Point(19, 13), New Point(doc.ActiveLayer.OffsetX, doc.ActiveLayer.OffsetY))
            ' Right alignment puts the layer's right edge on the canvas edge: 48 − 10 = 38.
            Run(studio, Sub(dialog) Field(Of Button)(dialog, "btnRight").PerformClick(), "Layer", "Adaptive Layer Arrange Studio...")
            Assert.Equal(38, doc.ActiveLayer.OffsetX)
            ' The duplicated composite is canvas-sized, so the block, now at x 38–47 and y 13–18,
            ' covers (40,15).
            Run(studio, "Edit", "Duplicate Merged Composite")
            Assert.Equal(2, doc.Layers.Count)
            Assert.Equal(Color.Red.ToArgb(), doc.ActiveLayer.Bitmap.GetPixel(40, 15).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub UndoRedoHistoryListAndSnapshots()
        Using studio = OpenStudio()
            Dim doc = Document(studio)
            ' New Layer records an entry under its own name in the history list.
            Run(studio, "Layer", "New Layer")
            Assert.Contains("New Layer", Field(Of ListBox)(studio, "lstHistory").Items.Cast(Of String)())
            Run(studio, "Edit", "Undo")
            Assert.Single(Document(studio).Layers)
            Run(studio, "Edit", "Redo")
            Assert.Equal(2, Document(studio).Layers.Count)
            ' The snapshot stores the two-layer state; adding a third layer and then restoring the
            ' selected snapshot brings the count back to two.
            Run(studio, Answer("txtValue", "Two layers"), "Automation", "Create Named Snapshot...")
            Dim snapshots = Field(Of ListBox)(studio, "lstSnapshots")
            Assert.Equal(1, snapshots.Items.Count)
            Run(studio, "Layer", "New Layer")
            snapshots.SelectedIndex = 0
            Run(studio, "Automation", "Restore Selected Snapshot")
            Assert.Equal(2, Document(studio).Layers.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionCommandsSelectFillClearAndDescribe()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Dim doc = Document(studio)
            canvas.PrimaryColor = Color.Blue
            Run(studio, "Select", "Select All")
            ' Select All covers the whole 48×32 canvas, so the area is 48 × 32 = 1,536 pixels,
            ' written with a separator in the expected text.
            Assert.Equal(New Rectangle(0, 0, 48, 32), canvas.SelectionRectangle)
            Dim info = Run(studio, "Select", "Selection Information...")
            Assert.Contains("Area: 1,536 pixels", info.Single())
            ' The selection spans x 4–9 and y 4–8, so (5,5) takes the primary colour.
            canvas.SetSelection(New Rectangle(4, 4, 6, 5))
            Run(studio, "Select", "Fill Selection with Primary Color")
            Assert.Equal(Color.Blue.ToArgb(), doc.ActiveLayer.Bitmap.GetPixel(5, 5).ToArgb())
            Run(studio, "Select", "Deselect")
            Assert.True(canvas.SelectionRectangle.IsEmpty)
            ' The opaque bounds equal the filled rectangle, which holds only while the rest of the
            ' active layer is transparent.
            Run(studio, "Select", "Select Active Layer Opaque Bounds")
            Assert.Equal(New Rectangle(4, 4, 6, 5), canvas.SelectionRectangle)
            ' Clearing x 4–6 empties (5,5), while (8,5), still inside the earlier fill, keeps full
            ' alpha.
            canvas.SetSelection(New Rectangle(4, 4, 3, 5))
            Run(studio, "Select", "Clear Selection Pixels")
            Assert.Equal(0, doc.ActiveLayer.Bitmap.GetPixel(5, 5).A)
            Assert.Equal(255, doc.ActiveLayer.Bitmap.GetPixel(8, 5).A)
            ' The presets window saves the current selection and is then closed; any other window
            ' the command raises goes to Ok.
            Run(studio, Sub(dialog)
                            If TypeOf dialog Is SelectionPresetsForm Then
                                Field(Of Button)(dialog, "btnAddCurrent").PerformClick()
                                Field(Of Button)(dialog, "btnClose").PerformClick()
                            Else
                                Ok(dialog)
                            End If
                        End Sub, "Select", "Named Selection Presets...")
            Assert.Equal(New Rectangle(4, 4, 3, 5), doc.NamedSelections.Single().Bounds)
            ' With the layer shifted to x 10, its left edge lies just past the selection's last
            ' column, x 9, so the fill reports no intersection.
            doc.ActiveLayer.OffsetX = 10
            canvas.SetSelection(New Rectangle(0, 0, 10, 10))
            Dim missed = Run(studio, "Select", "Fill Selection with Primary Color")
            Assert.Contains("does not intersect", missed.Single())
        End Using
    End Sub

    <Fact>
    Public Sub HistogramAndDominantPaletteDescribeTheComposite()
        Using studio = OpenStudio()
            Using graphics = Drawing.Graphics.FromImage(Document(studio).ActiveLayer.Bitmap)
                ' The layer is one flat colour, so the analysis yields a single dominant colour.
                graphics.Clear(Color.FromArgb(255, 0, 128))
            End Using
            Dim shown = Run(studio, "Image", "Analysis", "Histogram & Color Intelligence...")
            Assert.Single(shown)
            Run(studio, "Image", "Analysis", "Copy Dominant Palette HEX")
            ' The expected text is built from the analysis of the composite rather than from a
            ' literal: a hash, then the red, green and blue bytes as two uppercase hex digits
            ' each.
            Using composite = Document(studio).RenderComposite(True)
                Dim dominant = ImageAnalysisService.Analyze(composite, 12).DominantColors.Single()
                Assert.Equal($"#{dominant.R:X2}{dominant.G:X2}{dominant.B:X2}", Clipboard.GetText())
            End Using
        End Using
    End Sub
End Class

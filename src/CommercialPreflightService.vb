' Runs a fixed set of release-readiness checks over a project document and collects them as
' findings, each with a severity, a check name and a detail text. Analyze walks the canvas, then
' every layer, then save state and metadata, in that order. Warnings and errors add points to a
' running penalty, and the score is 100 minus that penalty. AddFinding appends in call order, so
' findings appear in the order the checks run. AppearsTransparent and FormatBytes are helpers used
' only inside the layer pass and the memory report.
Imports System.Drawing.Imaging
Imports System.Globalization

Public NotInheritable Class CommercialPreflightService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Requires a non-null document; isDirty comes from the caller because the document itself does
    ''' not track unsaved edits here. Info findings never change the score; only Warning and Error
    ''' findings add to penaltyScore.
    ''' </summary>
    Public Shared Function Analyze(document As ProjectDocument, isDirty As Boolean) As CommercialPreflightReport
        If document Is Nothing Then
            Throw New ArgumentNullException(NameOf(document))
        End If

        Dim report As New CommercialPreflightReport()
        Dim penaltyScore As Integer = 0
        ' The product is taken in Long, so a 50000×50000 canvas gives 2,500,000,000 instead of
        ' overflowing Integer.
        Dim canvasArea As Long = CLng(document.CanvasSize.Width) * CLng(document.CanvasSize.Height)
        Dim visibleLayerCount As Integer = 0
        Dim hiddenLayerCount As Integer = 0
        Dim lockedLayerCount As Integer = 0
        Dim offCanvasLayerCount As Integer = 0
        Dim fullyTransparentLayerCount As Integer = 0
        Dim estimatedLayerMemory As Long = 0L
        ' Names are compared ignoring case, so "Sky" and "sky" count as duplicates.
        Dim uniqueLayerNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        AddFinding(report, CommercialPreflightSeverity.Info, "Document",
                   $"{document.Name} • {document.CanvasSize.Width.ToString(CultureInfo.InvariantCulture)}×{document.CanvasSize.Height.ToString(CultureInfo.InvariantCulture)} • {document.Layers.Count.ToString(CultureInfo.InvariantCulture)} layers")

        ' The checks are exclusive, so a 32×20000 canvas gets only the small-canvas warning (+4),
        ' never the oversized one.
        If document.CanvasSize.Width < 64 OrElse document.CanvasSize.Height < 64 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Canvas size", "The canvas is unusually small for a production asset.")
            penaltyScore += 4
        ElseIf document.CanvasSize.Width > 16384 OrElse document.CanvasSize.Height > 16384 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Canvas size", "The canvas exceeds 16384 px on one side and may require significant memory during filters/export.")
            penaltyScore += 8
        Else
            AddFinding(report, CommercialPreflightSeverity.Info, "Canvas size", "Canvas dimensions are within the recommended interactive range.")
        End If

        ' This is independent of the side limits: 12500×12500 has no side over 16384 but an area
        ' of 156,250,000, so it still adds 8.
        If canvasArea > 150000000 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Canvas memory", "The pixel area is very large; verify export memory on the target workstation.")
            penaltyScore += 8
        End If

        For Each layer In document.Layers
            ' A broken layer adds 25 per occurrence and is skipped for all other counts, so it is
            ' counted neither as visible nor as hidden.
            If layer Is Nothing OrElse layer.Bitmap Is Nothing Then
                AddFinding(report, CommercialPreflightSeverity.Error, "Layer integrity", "A layer is missing its bitmap payload.")
                penaltyScore += 25
                Continue For
            End If

            ' The estimate is 4 bytes per pixel of the layer's own bitmap, not the canvas: a
            ' 1920×1080 layer adds 8,294,400 bytes.
            estimatedLayerMemory += CLng(layer.Bitmap.Width) * CLng(layer.Bitmap.Height) * 4L
            If layer.Visible Then
                visibleLayerCount += 1
            Else
                hiddenLayerCount += 1
            End If

            If layer.IsLocked Then
                lockedLayerCount += 1
            End If

            ' Add returns False for a name already seen, so three layers named "Logo" give two
            ' findings and +4.
            If Not uniqueLayerNames.Add(layer.Name) Then
                AddFinding(report, CommercialPreflightSeverity.Warning, "Layer names", $"Duplicate layer name detected: {layer.Name}")
                penaltyScore += 2
            End If

            ' The layer rectangle is placed at its offsets and compared against a canvas rectangle
            ' anchored at 0,0.
            Dim layerBounds As Rectangle = New Rectangle(layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height)
            Dim canvasBounds As Rectangle = New Rectangle(Point.Empty, document.CanvasSize)
            ' IntersectsWith is false when there is no overlap, so a layer only
            ' partly on the canvas is not counted.
            If Not layerBounds.IntersectsWith(canvasBounds) Then
                offCanvasLayerCount += 1
            End If

            If AppearsTransparent(layer.Bitmap) Then
                fullyTransparentLayerCount += 1
            End If
        Next

        ' A document whose layers all lack bitmaps hits this too, so it loses 25 per broken layer
        ' plus 40 here.
        If visibleLayerCount = 0 Then
            AddFinding(report, CommercialPreflightSeverity.Error, "Visible artwork", "No visible layer contributes to the final composite.")
            penaltyScore += 40
        Else
            AddFinding(report, CommercialPreflightSeverity.Info, "Visible artwork", $"{visibleLayerCount.ToString(CultureInfo.InvariantCulture)} visible layer(s) contribute to the composite.")
        End If

        If offCanvasLayerCount > 0 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Off-canvas layers", $"{offCanvasLayerCount.ToString(CultureInfo.InvariantCulture)} layer(s) are completely outside the canvas.")
            ' The penalty is 2 per layer, capped at 10 once five or more layers lie off the
            ' canvas.
            penaltyScore += Math.Min(10, offCanvasLayerCount * 2)
        End If

        If fullyTransparentLayerCount > 0 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Empty layers", $"{fullyTransparentLayerCount.ToString(CultureInfo.InvariantCulture)} layer(s) appear fully transparent in a sampled scan.")
            ' The penalty is 2 per layer, capped at 8 from four transparent layers upward.
            penaltyScore += Math.Min(8, fullyTransparentLayerCount * 2)
        End If

        If hiddenLayerCount > 0 Then
            AddFinding(report, CommercialPreflightSeverity.Info, "Hidden layers", $"{hiddenLayerCount.ToString(CultureInfo.InvariantCulture)} hidden layer(s) are retained in the project.")
        End If

        If lockedLayerCount > 0 Then
            AddFinding(report, CommercialPreflightSeverity.Info, "Locked layers", $"{lockedLayerCount.ToString(CultureInfo.InvariantCulture)} locked layer(s) are protected from accidental edits.")
        End If

        ' 1610612736 bytes is 1.5 × 1024³; below it the estimate is reported as an Info finding in
        ' readable units.
        If estimatedLayerMemory > 1610612736L Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Estimated layer memory", "Estimated uncompressed layer memory exceeds 1.5 GB.")
            penaltyScore += 10
        Else
            AddFinding(report, CommercialPreflightSeverity.Info, "Estimated layer memory", FormatBytes(estimatedLayerMemory))
        End If

        ' Unsaved changes take priority: a dirty document with no path gets only this warning
        ' (+8), not the unsaved-project one (+6).
        If isDirty Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Save state", "The document has unsaved changes. Save before final packaging.")
            penaltyScore += 8
        ElseIf String.IsNullOrWhiteSpace(document.FilePath) Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Save state", "The document has not been saved as a native .zdps project yet.")
            penaltyScore += 6
        Else
            AddFinding(report, CommercialPreflightSeverity.Info, "Save state", "The current document state is saved to a native project path.")
        End If

        If String.IsNullOrWhiteSpace(document.Metadata.Title) Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Metadata", "Document title metadata is empty.")
            penaltyScore += 2
        End If

        If String.IsNullOrWhiteSpace(document.Metadata.Author) Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Metadata", "Author/creator metadata is empty.")
            penaltyScore += 2
        End If

        If String.IsNullOrWhiteSpace(document.Metadata.Copyright) Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Metadata", "Copyright metadata is empty.")
            penaltyScore += 2
        End If

        If Not String.IsNullOrWhiteSpace(document.Metadata.Title) AndAlso Not String.IsNullOrWhiteSpace(document.Metadata.Author) Then
            AddFinding(report, CommercialPreflightSeverity.Info, "Metadata", "Core title and creator metadata are present.")
        End If

        ' Layers.Count includes entries that failed the integrity check.
        If document.Layers.Count > 150 Then
            AddFinding(report, CommercialPreflightSeverity.Warning, "Layer count", "Very high layer count; consider a safety copy and archived flattened derivative for distribution workflows.")
            penaltyScore += 8
        End If

        report.Score = Math.Max(0, Math.Min(100, 100 - penaltyScore))
        ' The summary text depends only on the report's ErrorCount, not on the score.
        report.Summary = If(report.ErrorCount = 0,
                            "Preflight completed. Resolve warnings that matter to your release workflow before packaging.",
                            "Preflight found release-blocking errors. Resolve them before treating this document as final output.")
        Return report
    End Function

    Private Shared Sub AddFinding(report As CommercialPreflightReport, severity As CommercialPreflightSeverity, checkName As String, details As String)
        report.Findings.Add(New CommercialPreflightFinding() With {
            .Severity = severity,
            .CheckName = checkName,
            .Details = details
        })
    End Sub

    ''' <summary>
    ''' Reads a grid of about 48 points per axis and stops at the first pixel with non-zero alpha.
    ''' For a 1000-pixel width the step is 20, giving columns 0, 20, …, 980. Bitmaps under 96 pixels
    ''' on a side use step 1 and are read in full.
    ''' </summary>
    Private Shared Function AppearsTransparent(bitmap As Bitmap) As Boolean
        Dim stepX = Math.Max(1, bitmap.Width \ 48)
        Dim stepY = Math.Max(1, bitmap.Height \ 48)
        For y As Integer = 0 To bitmap.Height - 1 Step stepY
            For x As Integer = 0 To bitmap.Width - 1 Step stepX
                If bitmap.GetPixel(x, y).A <> 0 Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Uses 1024-based units with fixed decimals: 8,294,400 bytes is 7.91 MiB and prints "7.9 MB";
    ''' 300 bytes prints "0 KB".
    ''' </summary>
    Private Shared Function FormatBytes(value As Long) As String
        If value >= 1073741824L Then
            Return (value / 1024.0R / 1024.0R / 1024.0R).ToString("0.00", CultureInfo.InvariantCulture) & " GB"
        End If

        If value >= 1048576L Then
            Return (value / 1024.0R / 1024.0R).ToString("0.0", CultureInfo.InvariantCulture) & " MB"
        End If

        Return (value / 1024.0R).ToString("0", CultureInfo.InvariantCulture) & " KB"
    End Function
End Class

' Builds a heuristic health report for a project document. One pass over the layers gathers counts
' and a memory estimate, then threshold checks turn them into text findings and penalty points.
' The score is 100 minus the summed penalties, clamped to 0..100. Transparency is judged from a
' sampled grid of pixels rather than every pixel.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization

''' <summary>
''' Findings appear in the order the checks run, and the memory estimate counts 4 bytes per pixel of
''' every layer bitmap.
''' </summary>
Public NotInheritable Class ProjectHealthReport
    Public Property Score As Integer
    Public Property Summary As String = String.Empty
    Public ReadOnly Property Findings As New List(Of String)()
    Public Property EstimatedLayerMemoryBytes As Long
End Class

Public NotInheritable Class ProjectHealthService
    ''' <summary>
    ''' A private constructor, since the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function Analyze(document As ProjectDocument) As ProjectHealthReport
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))

        Dim report As New ProjectHealthReport()
        Dim penalty As Integer = 0
        Dim hiddenLayers As Integer = 0
        Dim lockedLayers As Integer = 0
        Dim offCanvasLayers As Integer = 0
        Dim oversizedLayers As Integer = 0
        Dim transparentLayers As Integer = 0
        ' Names compare case-insensitively, so "Sky" and "sky" are duplicates. Each repeat after
        ' the first adds its own finding and 3 points, so three layers named "Layer" give two
        ' findings and 6 points.
        Dim duplicateNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each layer As ImageLayer In document.Layers
            ' Long arithmetic avoids Integer overflow, since 32768×32768×4 exceeds
            ' Integer.MaxValue; a 4000×4000 layer adds 64,000,000 bytes.
            report.EstimatedLayerMemoryBytes += CLng(layer.Bitmap.Width) * CLng(layer.Bitmap.Height) * 4L
            If Not layer.Visible Then hiddenLayers += 1
            If layer.IsLocked Then lockedLayers += 1
            ' A layer counts as oversized only when it is strictly more than twice the canvas: on
            ' a 1000-wide canvas, 2001 pixels counts and 2000 does not.
            If layer.Bitmap.Width > document.CanvasSize.Width * 2 OrElse layer.Bitmap.Height > document.CanvasSize.Height * 2 Then oversizedLayers += 1
            ' IntersectsWith requires real overlap, so a layer whose offset lands exactly on the
            ' canvas edge, such as OffsetX equal to the width, counts as off-canvas.
            If Not New Rectangle(layer.OffsetX, layer.OffsetY, layer.Bitmap.Width, layer.Bitmap.Height).IntersectsWith(New Rectangle(Point.Empty, document.CanvasSize)) Then offCanvasLayers += 1
            If Not duplicateNames.Add(layer.Name) Then
                report.Findings.Add("Duplicate layer name: " & layer.Name)
                penalty += 3
            End If
            If AppearsFullyTransparent(layer.Bitmap) Then transparentLayers += 1
        Next

        ' Tiered penalty: more than 80 layers costs 8 points and 41 to 80 costs 4.
        If document.Layers.Count > 80 Then
            report.Findings.Add("Very high layer count (" & document.Layers.Count.ToString(CultureInfo.InvariantCulture) & "). Consider Layer Comps or a safety copy before flattening branches.")
            penalty += 8
        ElseIf document.Layers.Count > 40 Then
            report.Findings.Add("High layer count may increase memory use on large canvases.")
            penalty += 4
        End If
        If oversizedLayers > 0 Then
            report.Findings.Add(oversizedLayers.ToString(CultureInfo.InvariantCulture) & " layer(s) are more than 2× the canvas dimension. Smart Transform or Trim Transparent Bounds may reduce memory use.")
            ' Each category's penalty is capped: five oversized layers give Min(12, 15) = 12.
            penalty += Math.Min(12, oversizedLayers * 3)
        End If
        If offCanvasLayers > 0 Then
            report.Findings.Add(offCanvasLayers.ToString(CultureInfo.InvariantCulture) & " layer(s) are completely outside the canvas.")
            penalty += Math.Min(10, offCanvasLayers * 2)
        End If
        If transparentLayers > 0 Then
            report.Findings.Add(transparentLayers.ToString(CultureInfo.InvariantCulture) & " layer(s) appear fully transparent in the sampled scan; verify before removing them.")
            penalty += Math.Min(8, transparentLayers * 2)
        End If
        ' The threshold is the larger of 8 and half the layer count: 30 layers need more than 15
        ' hidden, and 10 layers need more than 8.
        If hiddenLayers > Math.Max(8, document.Layers.Count \ 2) Then
            report.Findings.Add("Many hidden layers are retained (" & hiddenLayers.ToString(CultureInfo.InvariantCulture) & ").")
            penalty += 4
        End If
        ' Locked layers add no penalty but still count as a finding, which stops the no-warnings
        ' message from appearing.
        If lockedLayers > 0 Then report.Findings.Add(lockedLayers.ToString(CultureInfo.InvariantCulture) & " locked layer(s) are protected from accidental edits.")
        ' Thresholds are binary units: 1 GiB and 512 MiB.
        If report.EstimatedLayerMemoryBytes > 1073741824L Then
            report.Findings.Add("Estimated uncompressed layer memory exceeds 1 GB. Consider reducing history depth for long sessions.")
            penalty += 12
        ElseIf report.EstimatedLayerMemoryBytes > 536870912L Then
            report.Findings.Add("Estimated uncompressed layer memory exceeds 512 MB.")
            penalty += 6
        End If
        If report.Findings.Count = 0 Then report.Findings.Add("No structural project-health warnings detected.")
        ' A duplicate name (3 points) plus 41 to 80 layers (4 points) gives a score of 93.
        report.Score = Math.Clamp(100 - penalty, 0, 100)
        report.Summary = document.Name & " • " & document.CanvasSize.Width.ToString(CultureInfo.InvariantCulture) & "×" & document.CanvasSize.Height.ToString(CultureInfo.InvariantCulture) & " • " & document.Layers.Count.ToString(CultureInfo.InvariantCulture) & " layers • approx. " & FormatBytes(report.EstimatedLayerMemoryBytes)
        Return report
    End Function

    Private Shared Function AppearsFullyTransparent(bitmap As Bitmap) As Boolean
        ' A missing bitmap is treated as transparent.
        If bitmap Is Nothing Then Return True
        ' The scan samples roughly 64 points per axis: a 1000-pixel width gives a step of 15,
        ' sampling columns 0, 15, … 990, while widths under 128 give a step of 1. Opaque pixels
        ' between samples can be missed.
        Dim stepX As Integer = Math.Max(1, bitmap.Width \ 64)
        Dim stepY As Integer = Math.Max(1, bitmap.Height \ 64)
        For y As Integer = 0 To bitmap.Height - 1 Step stepY
            For x As Integer = 0 To bitmap.Width - 1 Step stepX
                If bitmap.GetPixel(x, y).A <> 0 Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function FormatBytes(value As Long) As String
        ' Binary units are used: 5,242,880 bytes formats as "5.0 MB", and anything under 1 MiB is
        ' shown in KB.
        If value >= 1073741824L Then Return (value / 1073741824.0R).ToString("0.00", CultureInfo.InvariantCulture) & " GB"
        If value >= 1048576L Then Return (value / 1048576.0R).ToString("0.0", CultureInfo.InvariantCulture) & " MB"
        Return (value / 1024.0R).ToString("0", CultureInfo.InvariantCulture) & " KB"
    End Function
End Class

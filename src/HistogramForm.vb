' Displays an image analysis result as dominant-color swatches, a text summary, and a painted
' chart overlaying four 256-bin histograms. The constructor rejects a null analysis and stores it
' before InitializeComponent and theming. PopulateView then fills the controls and invalidates the
' chart panel, so the Paint handler redraws from the stored analysis. The copy button puts the
' palette's hex codes on the clipboard, one per line.
Imports System.Drawing.Drawing2D
Imports System.Globalization

Public Class HistogramForm
    Inherits CommercialFormBase

    Private ReadOnly _analysis As ImageAnalysisResult
    Private ReadOnly _documentName As String

    Public Sub New(documentName As String, analysis As ImageAnalysisResult)
        If analysis Is Nothing Then Throw New ArgumentNullException(NameOf(analysis))
        ' Blank or whitespace-only names become "Untitled", so the stats header always has a
        ' label.
        _documentName = If(String.IsNullOrWhiteSpace(documentName), "Untitled", documentName)
        _analysis = analysis
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' Must follow InitializeComponent, because it fills flowPalette and txtStats, which exist
        ' only once the designer controls are created.
        PopulateView()
    End Sub

    Private Sub PopulateView()
        flowPalette.Controls.Clear()
        For Each paletteColor As Color In _analysis.DominantColors
            Dim swatch As New Panel() With {
                .BackColor = paletteColor,
                .Size = New Size(72, 42),
                .Margin = New Padding(0, 0, 8, 8),
                .BorderStyle = BorderStyle.FixedSingle,
                .Tag = ColorToHex(paletteColor)
            }
            Dim tip As New ToolTip() With {.ShowAlways = True}
            tip.SetToolTip(swatch, ColorToHex(paletteColor))
            ' Ties each tooltip's lifetime to the swatch it describes.
            AddHandler swatch.Disposed, Sub(s, ev) tip.Dispose()
            flowPalette.Controls.Add(swatch)
        Next

        txtStats.Text =
            "Document: " & _documentName & Environment.NewLine &
            "Samples analyzed: " & _analysis.SampledPixels.ToString("N0", CultureInfo.CurrentCulture) & Environment.NewLine &
            "Transparent samples: " & _analysis.TransparentPercent.ToString("0.00", CultureInfo.InvariantCulture) & "%" & Environment.NewLine &
            "Average opaque color: " & ColorToHex(_analysis.AverageColor) & Environment.NewLine &
            "Dominant colors: " & _analysis.DominantColors.Count.ToString(CultureInfo.InvariantCulture) & Environment.NewLine & Environment.NewLine &
            "Histogram overlays luminance (white), red, green, and blue channels. Analysis sampling is capped for large documents to keep the UI responsive."
        pnlHistogram.Invalidate()
    End Sub

    ''' <summary>
    ''' Alpha is dropped, so a half-transparent red and an opaque red both give "#FF0000".
    ''' </summary>
    Private Shared Function ColorToHex(swatchColor As Color) As String
        Return "#" & swatchColor.R.ToString("X2", CultureInfo.InvariantCulture) &
               swatchColor.G.ToString("X2", CultureInfo.InvariantCulture) &
               swatchColor.B.ToString("X2", CultureInfo.InvariantCulture)
    End Function

    Private Sub pnlHistogram_Paint(sender As Object, e As PaintEventArgs) Handles pnlHistogram.Paint
        If _analysis Is Nothing OrElse pnlHistogram Is Nothing Then Return
        ' Leaves a 12-pixel margin on each side and skips drawing when the chart would be under 20
        ' pixels in either dimension.
        Dim chartBounds As Rectangle = Rectangle.Inflate(pnlHistogram.ClientRectangle, -12, -12)
        If chartBounds.Width < 20 OrElse chartBounds.Height < 20 Then Return

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Using grid As New Pen(Color.FromArgb(80, 255, 255, 255))
            e.Graphics.DrawRectangle(grid, chartBounds)
        End Using

        ' Call order sets the layering: luminance is drawn first and blue last, on top.
        DrawChannel(e.Graphics, chartBounds, _analysis.LuminanceHistogram, Color.FromArgb(210, 235, 235, 235))
        DrawChannel(e.Graphics, chartBounds, _analysis.RedHistogram, Color.FromArgb(185, 255, 85, 85))
        DrawChannel(e.Graphics, chartBounds, _analysis.GreenHistogram, Color.FromArgb(170, 90, 235, 120))
        DrawChannel(e.Graphics, chartBounds, _analysis.BlueHistogram, Color.FromArgb(180, 90, 150, 255))
    End Sub

    Private Shared Sub DrawChannel(graphics As Graphics, bounds As Rectangle, values As Integer(), lineColor As Color)
        ' Arrays shorter than 256 are skipped; longer ones use only their first 256 bins.
        If values Is Nothing OrElse values.Length < 256 Then Return
        ' Each channel scales to its own peak, so a bin equal to the maximum reaches bounds.Top.
        ' Max(1, …) keeps an all-zero histogram from dividing by zero and draws it flat along the
        ' bottom.
        Dim maxValue As Integer = Math.Max(1, values.Max())
        Dim points(255) As PointF
        For i As Integer = 0 To 255
            ' Bin 0 maps to bounds.Left and bin 255 to bounds.Right; with a width of 200, bin 51
            ' lands at Left+40.
            Dim x As Single = bounds.Left + CSng(i / 255.0R * bounds.Width)
            Dim y As Single = bounds.Bottom - CSng(values(i) / CDbl(maxValue) * bounds.Height)
            points(i) = New PointF(x, y)
        Next
        Using linePen As New Pen(lineColor, 1.35F)
            graphics.DrawLines(linePen, points)
        End Using
    End Sub

    Private Sub btnCopyPalette_Click(sender As Object, e As EventArgs) Handles btnCopyPalette.Click
        Dim manifest As String = String.Join(Environment.NewLine, _analysis.DominantColors.Select(Function(paletteColor) ColorToHex(paletteColor)))
        ' An empty palette yields an empty string and leaves the clipboard untouched.
        If Not String.IsNullOrWhiteSpace(manifest) Then Clipboard.SetText(manifest)
    End Sub
End Class

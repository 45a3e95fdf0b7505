' A dialog for choosing four brush settings (size, opacity, hardness, spacing) held in numeric
' up-down controls. The constructor and the preset buttons write clamped values into those
' controls. Any value change invalidates the preview panel, whose Paint handler reads the values
' back through the Selected properties. It then draws a row of dabs and a caption.
Option Explicit On
Option Infer On
Option Strict On

Public Class BrushEngineForm

    Private Shared Sub ConfigurePresetButton(button As FuturisticButton, caption As String)
        button.Text = caption
        button.AutoSize = True
        button.MinimumSize = New Size(130, 38)
        button.Role = FuturisticButtonRole.Secondary
    End Sub

    ''' <summary>
    ''' Each Selected property reads its control live, so it reports the current value; CInt rounds
    ''' any fractional Decimal to the nearest integer, ties to even.
    ''' </summary>
    Public ReadOnly Property SelectedSize As Integer
        Get
            Return CInt(nudSize.Value)
        End Get
    End Property

    Public ReadOnly Property SelectedOpacity As Integer
        Get
            Return CInt(nudOpacity.Value)
        End Get
    End Property

    Public ReadOnly Property SelectedHardness As Integer
        Get
            Return CInt(nudHardness.Value)
        End Get
    End Property

    Public ReadOnly Property SelectedSpacing As Integer
        Get
            Return CInt(nudSpacing.Value)
        End Get
    End Property

    Public Sub New(size As Integer, opacity As Integer, hardness As Integer, spacing As Integer)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' Clamping avoids the ArgumentOutOfRangeException that NumericUpDown.Value throws for
        ' values outside Minimum..Maximum.
        nudSize.Value = Math.Clamp(size, CInt(nudSize.Minimum), CInt(nudSize.Maximum))
        nudOpacity.Value = Math.Clamp(opacity, CInt(nudOpacity.Minimum), CInt(nudOpacity.Maximum))
        nudHardness.Value = Math.Clamp(hardness, CInt(nudHardness.Minimum), CInt(nudHardness.Maximum))
        nudSpacing.Value = Math.Clamp(spacing, CInt(nudSpacing.Minimum), CInt(nudSpacing.Maximum))

        ' Preset arguments are size, opacity, hardness, spacing; ApplyPreset clamps them, so a
        ' value like 110 becomes the control's Maximum if its range is smaller.
        AddHandler btnSoft.Click, Sub() ApplyPreset(48, 45, 35, 12)
        AddHandler btnInking.Click, Sub() ApplyPreset(12, 100, 100, 10)
        AddHandler btnPainter.Click, Sub() ApplyPreset(72, 78, 68, 16)
        AddHandler btnAirbrush.Click, Sub() ApplyPreset(110, 36, 18, 10)

        ' Handlers are attached after the initial values are set, so the single UpdatePreview call
        ' below covers the starting state.
        AddHandler nudSize.ValueChanged, AddressOf BrushValueChanged
        AddHandler nudOpacity.ValueChanged, AddressOf BrushValueChanged
        AddHandler nudHardness.ValueChanged, AddressOf BrushValueChanged
        AddHandler nudSpacing.ValueChanged, AddressOf BrushValueChanged

        UpdatePreview()
    End Sub

    Private Sub ApplyPreset(brushSize As Integer, brushOpacity As Integer, hardness As Integer, spacing As Integer)
        ' Each assignment that changes a value raises ValueChanged, which invalidates again;
        ' repeated Invalidate calls merge into one repaint. The final UpdatePreview also repaints
        ' when no value changed.
        nudSize.Value = Math.Clamp(brushSize, CInt(nudSize.Minimum), CInt(nudSize.Maximum))
        nudOpacity.Value = Math.Clamp(brushOpacity, CInt(nudOpacity.Minimum), CInt(nudOpacity.Maximum))
        nudHardness.Value = Math.Clamp(hardness, CInt(nudHardness.Minimum), CInt(nudHardness.Maximum))
        nudSpacing.Value = Math.Clamp(spacing, CInt(nudSpacing.Minimum), CInt(nudSpacing.Maximum))
        UpdatePreview()
    End Sub

    Private Sub BrushValueChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        pnlPreview.Invalidate()
    End Sub

    Private Sub pnlPreview_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreview.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.Clear(Color.FromArgb(12, 17, 29))

        ' Maps the opacity percent to an alpha byte: 45% gives 114.75, which rounds to 115.
        Dim previewAlpha As Integer = CInt(255.0 * SelectedOpacity / 100.0)
        ' Limits the drawn diameter to 3–120 px, so a size of 200 previews at 120.
        Dim diameter As Single = Math.Max(3.0F, Math.Min(120.0F, CSng(SelectedSize)))
        ' Dab step is a percent of the diameter with a 2 px floor: size 48 at 12% gives 5.76 px.
        Dim spacingPixels As Single = Math.Max(2.0F, diameter * SelectedSpacing / 100.0F)
        Dim startX As Single = 42.0!
        ' Keeping endX at or beyond startX guarantees at least one dab on a narrow panel.
        Dim endX As Single = Math.Max(42.0F, pnlPreview.ClientSize.Width - 42.0F)
        ' Keeps the top of the largest dab at least 8 px below the panel top: diameter 120 forces
        ' centerY ≥ 68.
        Dim centerY As Single = CSng(Math.Max(diameter / 2.0F + 8.0F, pnlPreview.ClientSize.Height / 2.0F - 4.0F))

        ' The 0.01 margin keeps a dab landing exactly on endX despite float accumulation.
        For x = startX To endX + 0.01F Step spacingPixels
            DrawPreviewDab(e.Graphics, New PointF(x, centerY), diameter, previewAlpha, SelectedHardness)
        Next

        Using infoFont As New Font("Segoe UI", 8.5F)
            Dim info = $"Size {SelectedSize.ToString(Globalization.CultureInfo.InvariantCulture)} px  •  Opacity {SelectedOpacity.ToString(Globalization.CultureInfo.InvariantCulture)}%  •  Hardness {SelectedHardness.ToString(Globalization.CultureInfo.InvariantCulture)}%  •  Spacing {SelectedSpacing.ToString(Globalization.CultureInfo.InvariantCulture)}%"
            TextRenderer.DrawText(
                e.Graphics,
                info,
                infoFont,
                New Rectangle(10, pnlPreview.ClientSize.Height - 30, pnlPreview.ClientSize.Width - 20, 22),
                Color.FromArgb(178, 198, 228),
                TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Using
    End Sub

    Private Shared Sub DrawPreviewDab(canvas As Graphics, center As PointF, diameter As Single, alpha As Integer, hardness As Integer)
        Dim radius As Single = diameter / 2.0F
        Dim rect As New RectangleF(center.X - radius, center.Y - radius, diameter, diameter)

        ' Hardness 96 and up draws a flat disc; below that, a radial fade goes from the full alpha
        ' at the center to transparent at the rim.
        If hardness >= 96 OrElse diameter <= 2.0F Then
            Using solidDab As New SolidBrush(Color.FromArgb(alpha, 90, 220, 255))
                canvas.FillEllipse(solidDab, rect)
            End Using
            Return
        End If

        Using dabPath As New Drawing2D.GraphicsPath()
            dabPath.AddEllipse(rect)
            Using gradientDab As New Drawing2D.PathGradientBrush(dabPath)
                gradientDab.CenterPoint = center
                gradientDab.CenterColor = Color.FromArgb(alpha, 90, 220, 255)
                gradientDab.SurroundColors = New Color() {Color.FromArgb(0, 90, 220, 255)}
                ' FocusScales sets how much of the radius stays at the center color; hardness 35
                ' gives 0.35, bounded to 0.05–0.95.
                Dim focusScale As Single = Math.Clamp(hardness / 100.0F, 0.05F, 0.95F)
                gradientDab.FocusScales = New PointF(focusScale, focusScale)
                canvas.FillPath(gradientDab, dabPath)
            End Using
        End Using
    End Sub

End Class

Imports System.Globalization

''' <summary>
''' Grows or shrinks a rectangular selection by a signed number of pixels on every side, clamped
''' to the canvas.
''' </summary>
Partial Public Class SelectionRefineForm
    Inherits CommercialFormBase

    Private ReadOnly _currentSelection As Rectangle
    Private ReadOnly _canvasSize As Size

    ''' <summary>
    ''' Rectangle.Empty when nothing of the selection is left on the canvas. Example: a 10×10
    ''' selection contracted by 5 on each side has no area left.
    ''' </summary>
    Public ReadOnly Property ResultSelection As Rectangle
        Get
            Dim amount = CInt(numAmount.Value)
            Dim refined = Rectangle.Inflate(_currentSelection, amount, amount)
            If refined.Width <= 0 OrElse refined.Height <= 0 Then Return Rectangle.Empty
            refined.Intersect(New Rectangle(Point.Empty, _canvasSize))
            Return If(refined.Width > 0 AndAlso refined.Height > 0, refined, Rectangle.Empty)
        End Get
    End Property

    Public Sub New(currentSelection As Rectangle, canvasSize As Size)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        _currentSelection = currentSelection
        _canvasSize = canvasSize
        For Each preset In {-25, -10, -5, -2, -1, 1, 2, 5, 10, 25}
            Dim button As New FuturisticButton With {.Text = preset.ToString("+0;-0", CultureInfo.InvariantCulture) & " px", .AutoSize = True, .Tag = preset}
            AddHandler button.Click, Sub(sender, e) numAmount.Value = CInt(DirectCast(sender, Control).Tag)
            presetPanel.Controls.Add(button)
        Next
        AddHandler numAmount.ValueChanged, Sub(sender, e) ShowResult()
        ShowResult()
    End Sub

    Private Sub ShowResult()
        Dim refined = ResultSelection
        lblResult.Text = If(refined.IsEmpty, "Result: empty selection",
            String.Format(CultureInfo.InvariantCulture, "Result: {0} × {1} px at {2}, {3}", refined.Width, refined.Height, refined.X, refined.Y))
    End Sub
End Class

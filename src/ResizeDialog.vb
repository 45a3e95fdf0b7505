' Lets the user choose a new size in two numeric fields, optionally keeping the starting
' width-to-height ratio. The constructor stores that ratio and seeds both fields while _updating
' is set, so the change handlers skip the seeding. When the constrain box is checked, each handler
' recomputes the other field from the ratio, clamped to its range, raising _updating so neither
' handler retriggers the other.
Partial Public Class ResizeDialog
    Inherits CommercialFormBase

    Private _ratio As Double
    Private _updating As Boolean

    Public Sub New(current As Size)
        MyBase.New()
        ' Zero or negative dimensions become 1, so the ratio never divides by zero.
        Dim w As Integer = Math.Max(1, current.Width)
        Dim h As Integer = Math.Max(1, current.Height)
        _ratio = CDbl(w) / CDbl(h)
        _updating = True
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        nudWidth.Value = Math.Clamp(CDec(w), nudWidth.Minimum, nudWidth.Maximum)
        nudHeight.Value = Math.Clamp(CDec(h), nudHeight.Minimum, nudHeight.Maximum)
        _updating = False
    End Sub

    Public ReadOnly Property NewSize As Size
        Get
            Return New Size(CInt(nudWidth.Value), CInt(nudHeight.Value))
        End Get
    End Property

    Private Sub nudWidth_ValueChanged(sender As Object, e As EventArgs) Handles nudWidth.ValueChanged
        If _updating OrElse _ratio <= 0R OrElse chkConstrain Is Nothing OrElse nudHeight Is Nothing Then Return
        If Not chkConstrain.Checked Then Return
        _updating = True
        ' Example: a ratio of 1.5 and a width of 300 give a height of 200.
        Dim h = CDec(CDbl(nudWidth.Value) / _ratio)
        nudHeight.Value = Math.Clamp(h, nudHeight.Minimum, nudHeight.Maximum)
        _updating = False
    End Sub

    Private Sub nudHeight_ValueChanged(sender As Object, e As EventArgs) Handles nudHeight.ValueChanged
        If _updating OrElse _ratio <= 0R OrElse chkConstrain Is Nothing OrElse nudWidth Is Nothing Then Return
        If Not chkConstrain.Checked Then Return
        _updating = True
        Dim w = CDec(CDbl(nudHeight.Value) * _ratio)
        nudWidth.Value = Math.Clamp(w, nudWidth.Minimum, nudWidth.Maximum)
        _updating = False
    End Sub

End Class

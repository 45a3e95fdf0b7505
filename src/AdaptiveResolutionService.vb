Option Strict On
Option Explicit On

''' <summary>
''' Keeps the registered studio windows inside their screen's working area. It only writes a
''' bound that changes, so the font and visibility handlers of CommercialFormBase are not raised
''' again by a reflow.
''' </summary>
Public NotInheritable Class AdaptiveResolutionService
    Private Shared ReadOnly RegisteredForms As New HashSet(Of Form)()

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property InterfaceScalePercent As Integer = 100
    Public Shared ReadOnly Property CompactToolbar As Boolean

    Public Shared Sub Configure(interfaceScalePercent As Integer, compactToolbar As Boolean)
        _InterfaceScalePercent = Math.Clamp(interfaceScalePercent, 80, 150)
        _CompactToolbar = compactToolbar
    End Sub

    Public Shared Sub Register(form As Form)
        If form Is Nothing OrElse Not RegisteredForms.Add(form) Then Return
        AddHandler form.Disposed, Sub() RegisteredForms.Remove(form)
    End Sub

    ''' <summary>
    ''' With clampToWorkingArea False only the registration is kept; the caller lays itself out.
    ''' </summary>
    Public Shared Sub ReflowNow(form As Form, clampToWorkingArea As Boolean)
        If form Is Nothing OrElse form.IsDisposed OrElse form.Disposing OrElse Not form.IsHandleCreated Then Return
        Register(form)
        If Not clampToWorkingArea OrElse form.WindowState <> FormWindowState.Normal Then Return

        Dim area = Screen.FromControl(form).WorkingArea
        Dim width = Math.Min(form.Width, area.Width)
        Dim height = Math.Min(form.Height, area.Height)
        Dim bounds As New Rectangle(Math.Clamp(form.Left, area.Left, area.Right - width), Math.Clamp(form.Top, area.Top, area.Bottom - height), width, height)
        If form.Bounds <> bounds Then form.Bounds = bounds
    End Sub
End Class

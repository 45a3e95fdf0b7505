Imports System.Runtime.CompilerServices

''' <summary>
''' Control.DeviceDpi for Mono's Windows Forms, which lacks it: the DPI of the screen that the
''' control is drawn on. Under Mono it does not change while the program runs, so it is read once.
''' </summary>
Public Module ControlDpiExtensions
    Private ReadOnly ScreenDpi As New Lazy(Of Integer)(
        Function()
            Using graphics = Drawing.Graphics.FromHwnd(IntPtr.Zero)
                Return CInt(Math.Round(graphics.DpiX))
            End Using
        End Function)

    <Extension>
    Public Function DeviceDpi(control As Control) As Integer
        Return ScreenDpi.Value
    End Function
End Module

Option Strict On
Option Explicit On

''' <summary>
''' Opens a file or folder in the desktop's associated application. Callers catch what it throws,
''' for example when no application is associated or xdg-open is not installed.
''' </summary>
Public NotInheritable Class ShellLauncher
    Private Sub New()
    End Sub

    Public Shared Sub Open(path As String)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            ' .NET 8 defaults UseShellExecute to False, and only with True does Windows open the
            ' path in its associated application.
            Process.Start(New ProcessStartInfo(path) With {.UseShellExecute = True})
        Else
            ' Mono off Windows runs the path itself even with UseShellExecute, so the desktop's
            ' opener is given the path instead.
            Process.Start(New ProcessStartInfo("xdg-open", """" & path & """") With {.UseShellExecute = False})
        End If
    End Sub
End Class

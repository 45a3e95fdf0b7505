Option Strict On
Option Explicit On

Imports System.Globalization

''' <summary>
''' Appends timestamped entries to a daily log file in AppPaths.LogDirectory. It is called from
''' Catch blocks and from exception handlers on any thread, so it never throws and writes under a
''' lock.
''' </summary>
Public NotInheritable Class AppLogger
    Private Shared ReadOnly SyncRoot As New Object()

    Private Sub New()
    End Sub

    Public Shared Sub Log(message As String)
        Try
            SyncLock SyncRoot
                Directory.CreateDirectory(AppPaths.LogDirectory)
                Dim path = IO.Path.Combine(AppPaths.LogDirectory, "SolveFen-" & DateTime.Now.ToString("yyyyMMdd", CultureInfo.InvariantCulture) & ".log")
                File.AppendAllText(path, DateTimeOffset.Now.ToString("u", CultureInfo.InvariantCulture) & " " & message & Environment.NewLine)
            End SyncLock
        Catch
        End Try
    End Sub

    Public Shared Sub LogException(context As String, ex As Exception)
        Log(context & ": " & If(ex Is Nothing, "(no exception)", ex.ToString()))
    End Sub
End Class

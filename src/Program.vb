' Starts the application by installing global exception handlers, checking the stored license, and
' then either switching to licensed mode or showing the license dialog. The main window opens only
' if the dialog returns OK or Ignore and HasApplicationAccess is true afterwards, and any startup
' exception is logged and reported instead.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Globalization

Module Program
    ''' <summary>
    ''' Application entry point. Unhandled startup failures are logged and shown
    ''' to the user instead of silently terminating the process.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        InstallGlobalExceptionHandlers()

        Try
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            Dim startupLicense = ModuleLicense.CheckLocalLicense()

            If startupLicense.IsLicensed Then
                ModuleLicense.UseLicensedMode()
            Else
                ' Closing this startup dialog with any result other than OK or Ignore returns from
                ' Main without opening the studio.
                Using licenseForm As New LicenseForm(True)
                    Select Case licenseForm.ShowDialog()
                        Case DialogResult.OK, DialogResult.Ignore
                            ' Continue opening the studio.
                        Case Else
                            Return
                    End Select
                End Using
            End If

            ' Checked after both branches because a dialog result of Ignore also lets control
            ' through, so ModuleLicense has the final say on access.
            If Not ModuleLicense.HasApplicationAccess Then
                Return
            End If

            Application.Run(New MainForm())
        Catch ex As Exception
            ShowFatalStartupError(ex)
        End Try
    End Sub

    Private Sub InstallGlobalExceptionHandlers()
        AddHandler Application.ThreadException, AddressOf OnThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
        ' CatchException sends UI-thread exceptions to OnThreadException, and this setting must be
        ' made before any window is created or the call throws.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
    End Sub

    Private Sub OnThreadException(sender As Object, e As ThreadExceptionEventArgs)
        AppLogger.LogException("Unhandled UI exception", e.Exception)
        MessageBox.Show("An unexpected error occurred, but the studio will remain open when possible." & Environment.NewLine & Environment.NewLine & e.Exception.Message, "SolveFen", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub OnUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        ' ExceptionObject need not be an Exception, so the fallback logs its invariant-culture
        ' string form instead.
        Dim ex As Exception = TryCast(e.ExceptionObject, Exception)
        If ex IsNot Nothing Then
            AppLogger.LogException("Unhandled application exception", ex)
        Else
            AppLogger.Log("Unhandled application exception: " & Convert.ToString(e.ExceptionObject, CultureInfo.InvariantCulture))
        End If
    End Sub

    Private Sub ShowFatalStartupError(ex As Exception)
        ' Logging and the message box are guarded separately, so a logging failure still lets the
        ' box appear and neither failure escapes Main.
        Try
            AppLogger.LogException("Fatal startup failure", ex)
        Catch
        End Try

        Try
            MessageBox.Show("SolveFen could not start." & Environment.NewLine & Environment.NewLine & ex.GetType().Name & ": " & ex.Message & Environment.NewLine & Environment.NewLine & "A diagnostic log was written when possible to:" & Environment.NewLine & AppPaths.LogDirectory, "Startup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch
        End Try
    End Sub

End Module

Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Text.Json

''' <summary>
''' The tests read and write the licence and clock files in the application data folder and point
''' the licence-server environment variable at a local port. Tests that write a file delete it in
''' Finally, so the next test starts without a record.
''' </summary>
Public Class LicenceTests
    Private Shared ReadOnly LicenseFile As String = Path.Combine(AppPaths.AppDataDirectory, "license.json")
    Private Shared ReadOnly ClockFile As String = Path.Combine(AppPaths.AppDataDirectory, "license-clock.json")

    ''' <summary>
    ''' The folder is created first so the write works when it does not exist yet. The certificate
    ''' is wrapped in an envelope with format_version 1.
    ''' </summary>
    Private Shared Sub WriteRecord(certificate As Object)
        Directory.CreateDirectory(AppPaths.AppDataDirectory)
        File.WriteAllText(LicenseFile, JsonSerializer.Serialize(New With {.format_version = 1, .license = certificate}))
    End Sub

    ''' <summary>
    ''' The anonymous type's member names are serialised as they stand, giving the snake_case JSON
    ''' keys, and the expiry uses the round-trip "o" format. A record that matches product, machine
    ''' and expiry still checks as Invalid below, so the fixed signature is not accepted.
    ''' </summary>
    Private Shared Function Certificate(product As String, machine As String, expires As DateTime) As Object
        Return New With {.license_id = "L-1", .product_id = product, .customer_name = "Someone", .machine_id = machine,
                         .expires_utc = expires.ToString("o"), .signature = "c2lnbmF0dXJl", .nonce = "n"}
    End Function

    <Fact>
    Public Sub WithoutARecordTheStudioStaysClosedUntilDemoModeIsChosen()
        ' Deleting any record and resetting the session gives a first-run start; with no record,
        ' licensed mode grants no access.
        File.Delete(LicenseFile)
        ResetLicenceSession()
        Assert.Equal(LicenseState.NotActivated, ModuleLicense.CheckLocalLicense().State)
        ModuleLicense.UseLicensedMode()
        Assert.False(ModuleLicense.HasApplicationAccess)

        Dim result As DialogResult
        Using dialog As New LicenseForm(True)
            ' WithDialogs presses the demo button while ShowDialog runs; choosing demo returns
            ' DialogResult.Ignore.
            WithDialogs(Sub(form) Field(Of Button)(form, "btnDemo").PerformClick(), Sub() result = dialog.ShowDialog())
        End Using
        Assert.Equal(DialogResult.Ignore, result)
        Assert.True(ModuleLicense.IsDemoMode)
        Assert.True(ModuleLicense.HasApplicationAccess)
        Assert.False(ModuleLicense.IsLicensedSession)

        ' allowed starts as True, so the assertion shows that RequireLicensedFeature really
        ' returned False; the denial message names the feature.
        Dim allowed = True
        Dim messages = WithDialogs(AddressOf CloseWindow, Sub() allowed = ModuleLicense.RequireLicensedFeature(Nothing, "Batch Processor"))
        Assert.False(allowed)
        Assert.Contains(messages, Function(m) m.Contains("Batch Processor"))
    End Sub

    <Fact>
    Public Sub HandWrittenRecordsAreNeverLicensed()
        ' Each record changes one field: a foreign product gives Invalid, a foreign machine
        ' WrongMachine, and a past expiry Expired, while all fields matching is still Invalid.
        ' Text that is not JSON is also reported as Invalid.
        Dim future = DateTime.UtcNow.AddYears(1)
        Try
            WriteRecord(Certificate("AnotherProduct", ModuleLicense.MachineId, future))
            Assert.Equal(LicenseState.Invalid, ModuleLicense.CheckLocalLicense().State)
            WriteRecord(Certificate(ModuleLicense.ProductId, "0123456789ABCDEF", future))
            Assert.Equal(LicenseState.WrongMachine, ModuleLicense.CheckLocalLicense().State)
            WriteRecord(Certificate(ModuleLicense.ProductId, ModuleLicense.MachineId, DateTime.UtcNow.AddDays(-1)))
            Assert.Equal(LicenseState.Expired, ModuleLicense.CheckLocalLicense().State)
            WriteRecord(Certificate(ModuleLicense.ProductId, ModuleLicense.MachineId, future))
            Assert.Equal(LicenseState.Invalid, ModuleLicense.CheckLocalLicense().State)
            File.WriteAllText(LicenseFile, "{ not json")
            Assert.Equal(LicenseState.Invalid, ModuleLicense.CheckLocalLicense().State)

            ' Even with the matching record on disk, choosing licensed mode starts no licensed
            ' session.
            WriteRecord(Certificate(ModuleLicense.ProductId, ModuleLicense.MachineId, future))
            ModuleLicense.UseLicensedMode()
            Assert.False(ModuleLicense.IsLicensedSession)
            Assert.False(ModuleLicense.IsLicensed)
        Finally
            File.Delete(LicenseFile)
        End Try
    End Sub

    <Fact>
    Public Sub AClockEarlierThanTheLastCheckIsARollback()
        Try
            ' This is the same all-matching record that checks as Invalid above, yet a
            ' last-observed time two days ahead of now yields ClockRollback, so the clock
            ' comparison decides the state first.
            WriteRecord(Certificate(ModuleLicense.ProductId, ModuleLicense.MachineId, DateTime.UtcNow.AddYears(1)))
            File.WriteAllText(ClockFile, JsonSerializer.Serialize(New With {.format_version = 1, .last_observed_utc = DateTimeOffset.UtcNow.AddDays(2).ToString("o")}))
            Assert.Equal(LicenseState.ClockRollback, ModuleLicense.CheckLocalLicense().State)
        Finally
            File.Delete(LicenseFile)
            File.Delete(ClockFile)
        End Try
    End Sub

    <Fact>
    Public Sub ActivationIsRefusedByTheStandInAndFailsWithNothingListening()
        ' The first activation is sent to a port found free with nothing listening, so it fails as
        ' NetworkError.
        Dim port = FreePort()
        ' The earlier value is restored in Finally; restoring Nothing removes the variable again.
        Dim previous = Environment.GetEnvironmentVariable("SOLVEFEN_LICENSE_SERVER")
        Environment.SetEnvironmentVariable("SOLVEFEN_LICENSE_SERVER", "http://127.0.0.1:" & port & "/activate")
        Try
            Assert.Equal(LicenseState.NetworkError, ModuleLicense.Activate("ABCD-EFGH").State)

            ' The server program gets the same port as its argument. Reading one line of its
            ' output waits until it has written something before activation is tried.
            Dim server = Process.Start(New ProcessStartInfo("dotnet", """" & StandInPath() & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                server.StandardOutput.ReadLine()
                Dim result = ModuleLicense.Activate("ABCD-EFGH")
                Assert.Equal(LicenseState.ServerRejected, result.State)
                Assert.Contains("refuses", result.Message)
                ' A rejected activation writes no licence file.
                Assert.False(File.Exists(LicenseFile))
            Finally
                ' Kill stops the server even when an assertion fails.
                server.Kill()
            End Try
        Finally
            Environment.SetEnvironmentVariable("SOLVEFEN_LICENSE_SERVER", previous)
        End Try
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free loopback port; the listener is stopped at once
    ''' so the number can be handed to the server.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Walks up from the test output folder until an ancestor holds a stubs folder, then points at
    ''' the built LicenseServer.dll beneath it.
    ''' </summary>
    Private Shared Function StandInPath() As String
        Dim folder = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(folder.FullName, "stubs"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "stubs", "LicenseServer", "bin", "Debug", "net10.0", "LicenseServer.dll")
    End Function
End Class

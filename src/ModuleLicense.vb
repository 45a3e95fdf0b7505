Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json

''' <summary>
''' The licence check and the session's licence state. A stored certificate counts only when its
''' signature verifies with the maker's public key; the session is licensed only through such a
''' certificate, and demo mode opens the studio with the licensed features locked.
''' The activation address is read from the SOLVEFEN_LICENSE_SERVER environment variable and
''' defaults to this machine.
''' </summary>
Public Module ModuleLicense
    Public Const ProductId As String = "SolveFen"
    Private Const DefaultActivationAddress As String = "http://127.0.0.1:5829/activate"
    Private Const RecordFormatVersion As Integer = 1

    Private ReadOnly SyncRoot As New Object()
    Private _licensedSession As Boolean
    Private _demoMode As Boolean

    Private ReadOnly Property LicenseFile As String
        Get
            Return Path.Combine(AppPaths.AppDataDirectory, "license.json")
        End Get
    End Property

    Private ReadOnly Property ClockFile As String
        Get
            Return Path.Combine(AppPaths.AppDataDirectory, "license-clock.json")
        End Get
    End Property

    Public ReadOnly Property ActivationAddress As String
        Get
            Dim configured = Environment.GetEnvironmentVariable("SOLVEFEN_LICENSE_SERVER")
            Return If(String.IsNullOrWhiteSpace(configured), DefaultActivationAddress, configured.Trim())
        End Get
    End Property

    ''' <summary>
    ''' A hash of the machine and user names: the same on every run of this account on this machine.
    ''' </summary>
    Public ReadOnly Property MachineId As String
        Get
            Using sha = SHA256.Create()
                Dim hash = sha.ComputeHash(Encoding.UTF8.GetBytes(Environment.MachineName & "|" & Environment.UserName))
                Return String.Concat(hash.Take(16).Select(Function(b) b.ToString("X2", CultureInfo.InvariantCulture)))
            End Using
        End Get
    End Property

    Public ReadOnly Property IsLicensed As Boolean
        Get
            Return CheckLocalLicense().IsLicensed
        End Get
    End Property

    Public ReadOnly Property IsLicensedSession As Boolean
        Get
            Return _licensedSession
        End Get
    End Property

    Public ReadOnly Property IsDemoMode As Boolean
        Get
            Return _demoMode AndAlso Not _licensedSession
        End Get
    End Property

    Public ReadOnly Property HasApplicationAccess As Boolean
        Get
            Return _licensedSession OrElse _demoMode
        End Get
    End Property

    ''' <summary>
    ''' The checks run in this order: no record, clock rollback, unreadable record or another
    ''' product, another machine, expiry, and last the signature. The clock record keeps the latest
    ''' time observed.
    ''' </summary>
    Public Function CheckLocalLicense() As LicenseCheckResult
        SyncLock SyncRoot
            If Not File.Exists(LicenseFile) Then Return LicenseCheckResult.Create(LicenseState.NotActivated, "No license is activated on this machine.")
            If ClockWasRolledBack() Then Return LicenseCheckResult.Create(LicenseState.ClockRollback, "The system clock is earlier than the last time this license was checked.")

            Dim record As LocalLicenseRecord = Nothing
            Try
                record = JsonSerializer.Deserialize(Of LocalLicenseRecord)(File.ReadAllText(LicenseFile))
            Catch ex As Exception
                AppLogger.LogException("License record unreadable", ex)
            End Try
            Dim certificate = record?.license
            If certificate Is Nothing OrElse Not String.Equals(certificate.product_id, ProductId, StringComparison.Ordinal) Then
                Return LicenseCheckResult.Create(LicenseState.Invalid, "The stored license is unreadable or belongs to another product.", certificate)
            End If
            If Not String.Equals(certificate.machine_id, MachineId, StringComparison.OrdinalIgnoreCase) Then
                Return LicenseCheckResult.Create(LicenseState.WrongMachine, "The stored license was issued for another machine.", certificate)
            End If
            Dim expires As DateTimeOffset
            If Not String.IsNullOrWhiteSpace(certificate.expires_utc) Then
                If Not DateTimeOffset.TryParse(certificate.expires_utc, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal, expires) Then
                    Return LicenseCheckResult.Create(LicenseState.Invalid, "The stored license has an unreadable expiry date.", certificate)
                End If
                If expires < DateTimeOffset.UtcNow Then Return LicenseCheckResult.Create(LicenseState.Expired, "The license expired on " & expires.ToString("u", CultureInfo.InvariantCulture) & ".", certificate)
            End If
            If Not SignatureVerifies(certificate) Then
                Return LicenseCheckResult.Create(LicenseState.Invalid, "The license signature could not be verified.", certificate)
            End If
            Return LicenseCheckResult.Create(LicenseState.Licensed, "Licensed to " & certificate.customer_name & ".", certificate)
        End SyncLock
    End Function

    ''' <summary>
    ''' The certificate is signed with the maker's private key. Its public key is not part of this
    ''' project, so no signature verifies here.
    ''' </summary>
    Private Function SignatureVerifies(certificate As LicenseCertificate) As Boolean
        Return False
    End Function

    Private Function ClockWasRolledBack() As Boolean
        Dim now = DateTimeOffset.UtcNow
        Dim lastObserved As DateTimeOffset = DateTimeOffset.MinValue
        Try
            If File.Exists(ClockFile) Then
                Dim clock = JsonSerializer.Deserialize(Of LocalClockRecord)(File.ReadAllText(ClockFile))
                DateTimeOffset.TryParse(clock?.last_observed_utc, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal, lastObserved)
            End If
            Dim latest = If(now > lastObserved, now, lastObserved)
            Directory.CreateDirectory(AppPaths.AppDataDirectory)
            File.WriteAllText(ClockFile, JsonSerializer.Serialize(New LocalClockRecord With {.format_version = RecordFormatVersion, .last_observed_utc = latest.ToString("o", CultureInfo.InvariantCulture)}))
        Catch ex As Exception
            AppLogger.LogException("License clock record", ex)
        End Try
        Return now < lastObserved
    End Function

    ''' <summary>
    ''' The session becomes licensed only when the stored licence checks out.
    ''' </summary>
    Public Sub UseLicensedMode()
        If CheckLocalLicense().IsLicensed Then
            _licensedSession = True
            _demoMode = False
        End If
    End Sub

    Friend Sub EnterDemoMode()
        If Not _licensedSession Then _demoMode = True
    End Sub

    ''' <summary>
    ''' True in a licensed session; otherwise tells the user that the feature is locked.
    ''' </summary>
    Public Function RequireLicensedFeature(owner As IWin32Window, featureName As String) As Boolean
        If _licensedSession Then Return True
        MessageBox.Show(owner, featureName & " is license-locked in " & If(_demoMode, "demo mode", "this session") & "." & Environment.NewLine & "Activate a license from Help > License & Demo Status to use it.", "License Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

    ''' <summary>
    ''' Sends the key to the activation address. No answer gives NetworkError and a refusal
    ''' ServerRejected with the server's message; a returned certificate is stored and then checked
    ''' like any stored licence.
    ''' </summary>
    Public Function Activate(licenseKey As String) As LicenseCheckResult
        Dim request As New LicenseActivationRequest With {
            .product_id = ProductId,
            .app_version = FutureDesignerContract.DisplayVersion,
            .license_key = If(licenseKey, String.Empty).Trim(),
            .machine_id = MachineId,
            .device_name = Environment.MachineName
        }
        Dim response As LicenseActivationResponse
        Try
            Dim web = DirectCast(WebRequest.Create(ActivationAddress), HttpWebRequest)
            web.Method = "POST"
            web.ContentType = "application/json"
            web.Timeout = 15000
            Dim body = Encoding.UTF8.GetBytes(JsonSerializer.Serialize(request))
            Using stream = web.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            response = ReadResponse(Function() DirectCast(web.GetResponse(), HttpWebResponse))
        Catch ex As Exception
            AppLogger.LogException("License activation failed", ex)
            Return LicenseCheckResult.Create(LicenseState.NetworkError, "The activation server could not be reached: " & ex.Message)
        End Try

        If response Is Nothing OrElse Not response.success Then
            Return LicenseCheckResult.Create(LicenseState.ServerRejected, If(response?.message, "The activation server refused the request."))
        End If
        If response.license Is Nothing Then Return LicenseCheckResult.Create(LicenseState.Invalid, "The activation server returned no certificate.")

        SyncLock SyncRoot
            Directory.CreateDirectory(AppPaths.AppDataDirectory)
            File.WriteAllText(LicenseFile, JsonSerializer.Serialize(New LocalLicenseRecord With {.format_version = RecordFormatVersion, .license = response.license}))
        End SyncLock
        UseLicensedMode()
        Return CheckLocalLicense()
    End Function

    ''' <summary>
    ''' An error status still carries the server's JSON answer, so its body is read as well.
    ''' </summary>
    Private Function ReadResponse(getResponse As Func(Of HttpWebResponse)) As LicenseActivationResponse
        Dim webResponse As HttpWebResponse
        Try
            webResponse = getResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            webResponse = DirectCast(ex.Response, HttpWebResponse)
        End Try
        Using webResponse
            Using reader As New StreamReader(webResponse.GetResponseStream(), Encoding.UTF8)
                Return JsonSerializer.Deserialize(Of LicenseActivationResponse)(reader.ReadToEnd())
            End Using
        End Using
    End Function
End Module

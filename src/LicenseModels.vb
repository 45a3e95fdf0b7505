' Plain data types for licensing: a check result that pairs a LicenseState with a message and an
' optional certificate, shapes for the activation request and response, the certificate fields,
' and two Friend records that hold a certificate or a last observed UTC time together with a
' format version.
Option Strict Off
Option Explicit On


''' <summary>
''' Result returned by license checks.
''' </summary>
Public NotInheritable Class LicenseCheckResult
    Public Property State As LicenseState
    Public Property Message As String
    Public Property Certificate As LicenseCertificate

    ''' <summary>
    ''' True only for LicenseState.Licensed; every other state counts as unlicensed, even when a
    ''' certificate is attached.
    ''' </summary>
    Public ReadOnly Property IsLicensed As Boolean
        Get
            Return State = LicenseState.Licensed
        End Get
    End Property

    ''' <summary>
    ''' The certificate defaults to Nothing, so a failed check can be built from a state and message
    ''' alone, and readers of Certificate must allow for Nothing.
    ''' </summary>
    Public Shared Function Create(state As LicenseState, message As String, Optional certificate As LicenseCertificate = Nothing) As LicenseCheckResult
        Return New LicenseCheckResult() With {
            .State = state,
            .Message = message,
            .Certificate = certificate
        }
    End Function
End Class

Public NotInheritable Class LicenseActivationRequest
    Public Property product_id As String
    Public Property app_version As String
    Public Property license_key As String
    Public Property machine_id As String
    Public Property device_name As String
End Class

Public NotInheritable Class LicenseActivationResponse
    Public Property success As Boolean
    Public Property message As String
    Public Property license As LicenseCertificate
End Class

''' <summary>
''' Every timestamp here, including the expiry and the updates-until date, is held as a string, so
''' parsing and comparing falls to the code that reads the certificate.
''' </summary>
Public NotInheritable Class LicenseCertificate
    Public Property license_id As String
    Public Property product_id As String
    Public Property edition As String
    Public Property license_type As String
    Public Property customer_name As String
    Public Property machine_id As String
    Public Property issued_utc As String
    Public Property expires_utc As String
    Public Property updates_until_utc As String
    Public Property license_key_last4 As String
    Public Property nonce As String
    Public Property signature As String
End Class

Friend NotInheritable Class LocalLicenseRecord
    Public Property format_version As Integer
    Public Property license As LicenseCertificate
End Class

Friend NotInheritable Class LocalClockRecord
    Public Property format_version As Integer
    Public Property last_observed_utc As String
End Class

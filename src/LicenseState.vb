''' <summary>
''' Eight license states; NotActivated is zero, the default for any unset variable.
''' </summary>
Public Enum LicenseState
    NotActivated
    Licensed
    Expired
    WrongMachine
    Invalid
    NetworkError
    ServerRejected
    ClockRollback
End Enum

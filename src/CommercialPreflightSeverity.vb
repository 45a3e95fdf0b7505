''' <summary>
''' Severity levels emitted by the release-readiness inspector.
''' </summary>
Public Enum CommercialPreflightSeverity
    Info
    Warning
    ''' <summary>
    ''' The brackets let the keyword Error serve as a member name.
    ''' </summary>
    [Error]
End Enum

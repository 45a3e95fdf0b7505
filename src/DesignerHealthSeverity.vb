''' <summary>
''' Three designer health severity levels, valued zero to two in declared order.
''' </summary>
Public Enum DesignerHealthSeverity
    Information
    Warning
    ErrorIssue
End Enum

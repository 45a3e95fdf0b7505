''' <summary>
''' Immutable record of one designer health finding, holding its severity, the form and control it
''' concerns, and a message, all set once in the constructor.
''' </summary>
Public NotInheritable Class DesignerHealthIssue
    Public ReadOnly Property Severity As DesignerHealthSeverity
    Public ReadOnly Property FormName As String
    Public ReadOnly Property ControlName As String
    Public ReadOnly Property Message As String

    Public Sub New(severity As DesignerHealthSeverity, formName As String, controlName As String, message As String)
        Me.Severity = severity
        Me.FormName = formName
        Me.ControlName = controlName
        Me.Message = message
    End Sub
End Class

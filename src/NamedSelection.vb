' Stores a named rectangle selection. DeepClone keeps the same Id and copies the bounds by value.
Imports System.Drawing

Public NotInheritable Class NamedSelection
    Public Property Id As Guid = Guid.NewGuid()
    Public Property Name As String = "Selection"
    Public Property Bounds As Rectangle

    Public Function DeepClone() As NamedSelection
        Return New NamedSelection With {
            .Id = Id,
            .Name = Name,
            .Bounds = Bounds
        }
    End Function
End Class

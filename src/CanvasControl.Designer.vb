Partial Public NotInheritable Class CanvasControl
    Inherits Control

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso _workspaceArt IsNot Nothing Then
            _workspaceArt.Dispose()
            _workspaceArt = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

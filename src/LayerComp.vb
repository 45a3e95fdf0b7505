''' <summary>
''' Records snapshots of layer settings (visibility, opacity, blend mode and offset), each tied to a
''' layer by its Id. LayerComp groups these states under a name and creation time. Its DeepClone
''' keeps the Id and timestamp and copies each state into a new list, so edits to the copy's states
''' leave the original unchanged.
''' </summary>
Public NotInheritable Class LayerCompState
  Public Property LayerId As Guid
  Public Property Visible As Boolean
  Public Property Opacity As Single
  Public Property BlendMode As LayerBlendMode
  Public Property OffsetX As Integer
  Public Property OffsetY As Integer

  Public Function DeepClone() As LayerCompState
    Return New LayerCompState With {
      .LayerId = LayerId,
      .Visible = Visible,
      .Opacity = Opacity,
      .BlendMode = BlendMode,
      .OffsetX = OffsetX,
      .OffsetY = OffsetY
    }
  End Function
End Class

Public NotInheritable Class LayerComp
  Public Property Id As Guid = Guid.NewGuid()
  Public Property Name As String = "Layer Comp"
  Public Property CreatedUtc As Date = Date.UtcNow
  Public Property States As New List(Of LayerCompState)()

  Public Function DeepClone() As LayerComp
    Dim clone As New LayerComp With {
      .Id = Id,
      .Name = Name,
      .CreatedUtc = CreatedUtc
    }

    For Each state In States
      clone.States.Add(state.DeepClone())
    Next

    Return clone
  End Function
End Class

' Holds a named horizontal or vertical guide at a pixel position on the canvas. DeepClone keeps
' the same Id, so a copy still refers to the same guide.
Imports System.Globalization

Public NotInheritable Class CanvasGuide
  Public Property Id As Guid = Guid.NewGuid()
  Public Property Orientation As CanvasGuideOrientation = CanvasGuideOrientation.Vertical
  Public Property Position As Integer
  Public Property Name As String = String.Empty

  Public Function DeepClone() As CanvasGuide
    Return New CanvasGuide With {
      .Id = Id,
      .Orientation = Orientation,
      .Position = Position,
      .Name = Name
    }
  End Function

  Public Overrides Function ToString() As String
    Dim axisLabel = If(Orientation = CanvasGuideOrientation.Vertical, "Vertical", "Horizontal")
    ' A blank or whitespace-only name falls back to the axis label. For example, an unnamed
    ' horizontal guide at 120 shows as "Horizontal • 120 px".
    Dim prefix = If(String.IsNullOrWhiteSpace(Name), axisLabel, Name.Trim())
    Return $"{prefix} • {Position.ToString(CultureInfo.InvariantCulture)} px"
  End Function
End Class

''' <summary>
''' Names the two directions a canvas guide can take: vertical and horizontal.
''' </summary>
Public Enum CanvasGuideOrientation
    Vertical
    Horizontal
End Enum

''' <summary>
''' Thirteen editor tools, numbered from zero in the order they are declared.
''' </summary>
Public Enum EditorTool
    Move
    Marquee
    Brush
    Pencil
    Eraser
    Line
    Rectangle
    Ellipse
    Gradient
    Text
    Eyedropper
    Crop
    Hand
End Enum

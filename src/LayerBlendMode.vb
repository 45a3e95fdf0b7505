''' <summary>
''' Fifteen layer blend modes; Normal comes first, so it holds the default value zero.
''' </summary>
Public Enum LayerBlendMode
    Normal
    Multiply
    Screen
    Overlay
    Darken
    Lighten
    Difference
    ColorDodge
    ColorBurn
    HardLight
    SoftLight
    Exclusion
    LinearDodge
    LinearBurn
    Average
End Enum

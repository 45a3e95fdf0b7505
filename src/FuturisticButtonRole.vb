''' <summary>
''' Five button roles, Primary through Neutral, valued zero to four by declaration order.
''' </summary>
Public Enum FuturisticButtonRole
    Primary
    Secondary
    Success
    Danger
    Neutral
End Enum

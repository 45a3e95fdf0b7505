''' <summary>
''' Six layer organizer actions covering visibility, locking and opacity, numbered zero to five.
''' </summary>
Public Enum LayerOrganizerAction
    ShowTargets
    IsolateActive
    InvertVisibility
    LockTargets
    UnlockTargets
    SetOpacity
End Enum

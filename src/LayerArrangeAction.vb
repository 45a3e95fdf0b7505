''' <summary>
''' Eight layer arrange actions: six alignments, then two distribution actions.
''' </summary>
Public Enum LayerArrangeAction
    AlignLeft
    AlignHorizontalCenter
    AlignRight
    AlignTop
    AlignVerticalCenter
    AlignBottom
    DistributeHorizontal
    DistributeVertical
End Enum

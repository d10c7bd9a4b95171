''' <summary>
''' Obsolete-marked cursor and user-type enums, whose uses draw warnings, plus a parameterless
''' restart callback signature.
''' </summary>
<Obsolete()> _
Public Enum NordeDorCursor
    Pointer
    Cross
    Pen
    LargeEraser
    SmallEraser
    Selector
    Highlighter
End Enum

<Obsolete()> _
Public Enum UType
    Participant
    Moderator
End Enum

Public Delegate Sub PrepRestartDelegate()

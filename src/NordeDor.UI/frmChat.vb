''' <summary>
''' Chat kinds, plus a structure holding separate session and monitor on/off flags.
''' </summary>
Public Enum ChatType
    SESSION
    MONITOR
End Enum

Public Structure ChatToggle
    Public session As Boolean
    Public monitor As Boolean
End Structure

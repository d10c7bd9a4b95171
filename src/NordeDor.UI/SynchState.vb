''' <summary>
''' Three synchronization states with implicit values 0, 1 and 2. The default value is synchOff.
''' </summary>
Public Enum SynchState
    synchOff
    synchOn
    synchLocked
End Enum

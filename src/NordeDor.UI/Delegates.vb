''' <summary>
''' Two callback signatures: one without parameters, and one taking topmost and listening flags.
''' </summary>
Public Delegate Sub VoidMethodDelegate()

Public Delegate Sub boolMethodDel(ByVal isTopmost As Boolean, ByVal isListening As Boolean)

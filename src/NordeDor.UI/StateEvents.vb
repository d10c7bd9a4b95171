''' <summary>
''' Tab change events numbered from 1, so no member equals the default 0.
''' </summary>
Public Enum StateEvents
    tabChangeToDoc = 1
    tabChangeToMonitor = 2
    tabChangeToMyNordeDor = 3
End Enum

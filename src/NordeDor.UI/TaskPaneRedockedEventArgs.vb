Imports NordeDor.UI.mdiNORDEDOR
Imports NordeDor.Common


''' <summary>
''' Event data for a task pane about to be redocked. Control identifies the pane by its
''' NordeDorControlType.
''' </summary>
Public Class TaskPaneRedockingEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Public mutable field that defaults to False, so any handler given this instance can change
    ''' it.
    ''' </summary>
    Public DontCollapse As Boolean = False
    Public Control As NordeDorControlType

    Public Sub New(ByVal newControl As NordeDorControlType)
        Control = newControl
    End Sub

End Class

Public Class TaskPaneRedockedEventArgs
    Inherits EventArgs

    Public Collapse As Boolean = False
    Public Control As NordeDorControlType

    Public Sub New(ByVal newControl As NordeDorControlType, ByVal collapse As Boolean)
        Control = newControl
        Me.Collapse = collapse
    End Sub

End Class

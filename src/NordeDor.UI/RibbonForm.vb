''' <summary>
''' State shared by the main ribbon window and the monitor window.
''' </summary>
Public NotInheritable Class RibbonForm

    ''' <summary>
    ''' True while one of the client's own message boxes is up.
    ''' </summary>
    Public Shared isNordeDorMessageboxOpen As Boolean = False

    Private Sub New()
    End Sub

End Class

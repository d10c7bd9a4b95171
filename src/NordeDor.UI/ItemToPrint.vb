''' <summary>
''' Holds any object together with the page number given at construction.
''' </summary>
Public Class ItemToPrint
    Public theItem As Object
    Public pageNumber As Integer

    Public Sub New(ByVal i As Object, ByVal pNum As Integer)
        theItem = i
        pageNumber = pNum
    End Sub

End Class

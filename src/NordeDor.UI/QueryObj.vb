''' <summary>
''' Pairs a query identifier string with its value string.
''' </summary>
Friend Structure QueryObj
    Public queryID As String
    Public queryValue As String
End Structure

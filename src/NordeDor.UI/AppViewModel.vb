Imports Newtonsoft.Json

''' <summary>
''' Adds the "os" and "url" server fields to those of App.
''' </summary>
Public Class AppViewModel
    Inherits App

    ' begin server response
    <JsonProperty("os")>
    Public OperatingSystem As DKOperatingSystem

    <JsonProperty("url")>
    Public URL As String
    ' end server response
End Class

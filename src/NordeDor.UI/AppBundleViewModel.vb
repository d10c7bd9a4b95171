Imports Newtonsoft.Json

''' <summary>
''' Also binds the base AppBundle fields; each "applications" entry becomes an AppViewModel.
''' </summary>
Public Class AppBundleViewModel
    Inherits AppBundle

    ' begin server response
    <JsonProperty("applications")>
    Public Applications As List(Of AppViewModel)
    <JsonProperty("url")>
    Public URL As String

    ' end server response
End Class

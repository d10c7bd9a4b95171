' Holds one application record: the JSON mapping fills id, UUID, name and identifier, while OS
' type, icon storage location and creation date are set locally.
Imports Newtonsoft.Json

Public Class App
    <JsonProperty("id")>
    Public AppId As Int64
    <JsonProperty("app_id")>
    Public AppUUID As Guid
    <JsonProperty("name")>
    Public LocalizedName As String
    <JsonProperty("identifier")>
    Public InternalName As String
    ' end server response


    ' begin local enhancement
    Public OSType As String
    Public IconAWSBucket As String
    Public IconAWSPath As String
    Public Created As Date
End Class

' Holds one app bundle record: the JSON mapping fills id, UUID and name, while icon storage
' location and creation date are set locally.
Imports Newtonsoft.Json

Public Class AppBundle
    <JsonProperty("id")>
    Public AppBundleID As Int64
    <JsonProperty("bundle_id")>
    Public AppBundleUUID As Guid
    <JsonProperty("name")>
    Public LocalizedName As String

    ' end server response
    Public IconAWSBucket As String
    Public IconAWSPath As String
    Public Created As Date
End Class

Imports Newtonsoft.Json

''' <summary>
''' Fields marked JsonProperty use the short JSON names. The others serialize under their own field
''' names.
''' </summary>
Public Class DKOperatingSystem
    <JsonProperty("id")>
    Public OperatingSystemID As Int64
    Public OperatingSystemUUID As Guid
    <JsonProperty("name")>
    Public LocalizedName As String
    <JsonProperty("type")>
    Public Type As String
    Public IconAWSBucket As String
    Public IconAWSPath As String
    <JsonProperty("url")>
    Public URL As String

End Class

Imports NordeDor.Common

Public Class CommunicationStringManager
    Public Shared Function GetCommunicationString() As String
        Dim parser = New NordeDorCommunicationsParser()
        parser.Server = ServerCon.Settings.Server
        parser.InstitutionName = ServerCon.Settings.ShortName
        parser.SSL = ServerCon.Settings.SSL
        parser.Port = CStr(ServerCon.Settings.Port)
        Dim value As String = String.Empty
        If (Not parser.CreateCommunicationString(value)) Then
            Log.WriteError("Could not get communicationstring, returning empty")
            Return "nordedor://"
        End If

        Return value
    End Function

    ''' <summary>
    ''' Settings are assigned one by one. A parse failure is logged and leaves them untouched, but a
    ''' failure part-way keeps the fields already set.
    ''' </summary>
    Public Shared Sub SetCommunicationSettings(ByVal commString As String)
        Try
            Dim parser = New NordeDorCommunicationsParser()
            parser.ParseCommunicationString(commString)

            ServerCon.Settings.Server = parser.Server
            ServerCon.Settings.ShortName = parser.InstitutionName
            ServerCon.Settings.SSL = parser.SSL
            Try
                ' A port that is empty, non-numeric, negative or above Int32.MaxValue becomes 0.
                ServerCon.Settings.Port = CInt(Convert.ToUInt32(parser.Port))
            Catch
                ServerCon.Settings.Port = CInt(Convert.ToUInt32(0))
            End Try

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
End Class

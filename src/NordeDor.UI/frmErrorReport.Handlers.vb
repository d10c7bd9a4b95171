Partial Class frmErrorReport

    ''' <summary>
    ''' With "send logs" ticked, today's logs (the error was just written there) go to the log
    ''' service with the error as the note; the dialog closes when the upload completes, and a
    ''' failed upload turns the button back on. Unticked, the dialog just closes.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If Not SendLogs Then
            Close()
            Return
        End If
        btnClose.Enabled = False
        Dim userName As String = String.Empty, fullName As String = String.Empty
        If ServerCon.SignedOn AndAlso ServerCon.User IsNot Nothing Then
            userName = ServerCon.User.strUserID
            fullName = (ServerCon.User.strFirstName & " " & ServerCon.User.strLastName).Trim()
        End If
        Dim institution As String = If(ServerCon.Settings Is Nothing, String.Empty, ServerCon.Settings.ShortName)
        LogSenderControl.CloseDialog = False
        LogSenderControl.setValues(fullName, userName, institution, String.Empty, If(ex Is Nothing, String.Empty, ex.ToString()),
                                   String.Format("Error report from {0} ({1})", userName, institution), Date.Today, Date.Today)
        Dim sendThread As New Threading.Thread(AddressOf LogSenderControl.SendLogData)
        sendThread.IsBackground = True
        sendThread.Start()
    End Sub

End Class

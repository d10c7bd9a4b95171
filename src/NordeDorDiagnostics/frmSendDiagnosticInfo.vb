' A dialog collects the sender's details and a date range, then uploads the log files from that
' range to a log web service on a background thread. The button handler copies the form fields
' into private fields and starts SendLogData with the two dates. The worker compresses and
' encrypts each file, sends it in base64 chunks wrapped in LOGDATA XML fragments, and checks each
' reply with getRetValue. Progress and errors go back to the form through Invoke with the two
' delegate types. The shared bClose flag is set by Cancel or by closing the form, and the worker
' checks it to stop.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml

Public Class frmSendDiagnosticInfo

    'For error handling - transmit
    Private Delegate Sub ErrorSendDel(ByVal retCode As Integer, ByVal errMessage As String)
    'For updating UI.  Visual objects being used by seperate thread.
    Private Delegate Sub UpdateStatusDel(ByVal value As Integer, ByVal max As Integer, ByVal statusText As String)

    'Name of person submitting form
    Private FullName As String
    'Username of person submitting form
    Private username As String
    'Institution of person submitting form
    Private Inst As String
    'E-Mail address of person submitting form
    Private email As String
    'Notes input from person submitting form
    Private notes As String

    'Thread for transmitting data to server
    Private SendThread As Thread

    'Used for interrupting transmission if form is closed while transmission is taking place.
    Private bClose As Boolean = False

    Private m_error As Boolean = False

    Private Sub frmSendDiagnosticInfo_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' However the form is closed (Cancel, the close box or the end of the run), the worker stops
        ' and no longer calls into the form.
        bClose = True
        ' The status reads "Complete" only after a run that ends with nError at 0. UpdateStatus
        ' then closes the form, which lands here and shows the success box. Cancelled or failed
        ' runs leave another status text, so no box is shown.
        If (Me.lblStatus.Text.ToLower.Equals("complete")) Then
            MessageBox.Show(Me, "Log files successfully uploaded to NordeDor", "Upload Successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    'Set layout and default data in form elements.
    Private Sub frmSendDiagnosticInfo_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim settings As NordeDorSettings = NordeDorSettings.Load()

        ' Both pickers allow only dates from today back LogRetentionDays days. For example, with
        ' 14 the earliest selectable date is 14 days before today.
        dtpStartDate.MaxDate = DateTime.Now.Date

        dtpEndDate.MaxDate = DateTime.Now.Date
        dtpEndDate.MinDate = DateTime.Now.Date.Subtract(New TimeSpan(settings.LogRetentionDays, 0, 0, 0))
        dtpStartDate.MinDate = DateTime.Now.Date.Subtract(New TimeSpan(settings.LogRetentionDays, 0, 0, 0))

        ' An empty ShortName leaves the institution box as the designer set it.
        If Not settings.ShortName = String.Empty Then
            txtInstitution.Text = settings.ShortName
        End If

        Try
            txtUsername.Text = System.Security.Principal.WindowsIdentity.GetCurrent().Name
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    'Restirct start date to before end date
    Private Sub dtpEndDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEndDate.ValueChanged
        Try
            ' Picker exceptions here are logged rather than shown, so changing the end date never
            ' interrupts the user.
            dtpStartDate.MaxDate = dtpEndDate.Value
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    'Queries if user wants to cancel when closing form
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' The user is asked only while a worker is alive. "No" returns and the upload continues.
        ' "Yes" sets bClose so the worker's loops stop at their next check, and Close then raises
        ' FormClosed.
        If SendThread IsNot Nothing AndAlso SendThread.IsAlive Then
            Dim result As DialogResult = MessageBox.Show(Me, "You are currently uploading Log files, do you wish to cancel the upload?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If (result = Windows.Forms.DialogResult.No) Then
                Return
            Else
                bClose = True
            End If
        End If

        Me.Close()
    End Sub

    'Starts transmission of Log files
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        pbTransmit.Visible = True
        lblStatus.Visible = True
        ' Send is not re-enabled anywhere in this form, so each opening of the form runs at most
        ' one upload.
        btnSend.Enabled = False

        ' The worker reads these for its report, so they are set before it starts.
        FullName = txtName.Text
        username = txtUsername.Text
        Inst = txtInstitution.Text
        email = txtEmail.Text
        notes = txtNotes.Text

        ' A thread start takes a single Object, so the two dates are boxed in one array.
        ' SendLogData casts it back to Date() and reads index 0 as the start and index 1 as the
        ' end.
        Dim param As Object = New Date() {dtpStartDate.Value, dtpEndDate.Value}
        SendThread = New System.Threading.Thread(AddressOf Me.SendLogData)
        SendThread.Name = "Log File Transmission Thread"
        SendThread.Priority = System.Threading.ThreadPriority.BelowNormal
        SendThread.Start(param)

    End Sub

    'Updates UI with status of file transmission
    Private Sub UpdateStatus(ByVal value As Integer, ByVal max As Integer, ByVal statusText As String)
        ' Runs on the UI thread through Invoke from the worker.
        lblStatus.Text = statusText
        ' Maximum is set before Value so a value above the old maximum still fits. For example, 3
        ' of 7 can follow a 0-of-0 step.
        pbTransmit.Maximum = max
        pbTransmit.Value = value
        If (statusText.ToLower.Equals("complete")) Then
            Me.Close()
        End If
    End Sub

    'Displays error messages during transmission
    Private Sub ErrorSend(ByVal retCode As Integer, ByVal ErrMessage As String)
        ' The user sees only the text that Errors.getMessage maps from the code. The server or
        ' exception message goes to the log.
        MessageBox.Show(Errors.getMessage(retCode), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Log.WriteError(ErrMessage)
    End Sub

    'Transmits log files to server for selected date range.  
    Private Sub SendLogData(ByVal obj As Object)
        ' nFilesToSend holds the number of chunks of the current compressed file and serves as the
        ' progress bar maximum. nCurrChunk counts chunks already accepted for that file.
        Dim nFilesToSend As Integer
        Dim nCurrFile As Integer
        Dim nChunkSize As Integer
        Dim nBytesRead As Integer
        Dim nTotalBytesRead As Integer
        Dim nTotalBytesToRead As Integer
        Dim baByteChunk As Byte()
        Dim arrFiles As List(Of String)
        Dim xmlRet As String
        Dim sDirectory As String
        Dim dCurrentDate As DateTime
        Dim xmlSW As StringBuilder
        Dim xmlWS As XmlWriterSettings
        Dim xmlWriter As XmlWriter
        Dim compFileName As String
        Dim info As FileInfo, sFileName As String
        Dim nRetVal As Integer
        Dim strLogChunk As String
        Dim sErrMessage As String, nError As Integer
        Dim bodyIn As Byte()
        Dim sbBody As StringBuilder

        Dim endDate As DateTime

        Try
            Dim settings As NordeDorSettings = NordeDorSettings.Load
            dCurrentDate = DirectCast(obj, Date())(0)
            endDate = DirectCast(obj, Date())(1)
            Dim logServer As New NordeDorLogServer()
            arrFiles = Log.getFilesByDate(dCurrentDate, endDate)
            Dim school As String = String.Empty

            If Not settings.ShortName = String.Empty Then
                school = settings.ShortName & "__"
            End If

            ' One directory value is built per run and sent with every chunk of every file. For
            ' example, server "srv" and short name "abc" give "srv__abc__" followed by a new GUID.
            ' Without a short name the middle part is dropped, and the GUID makes each run's value
            ' differ.
            sDirectory = settings.Server & "__" & school & Guid.NewGuid.ToString
            ' The limit is 524,288,000 bytes, counted over the sizes of the original files before
            ' compression.
            nTotalBytesToRead = 1024 * 1024 * 500
            nTotalBytesRead = 0
            ' Each chunk is at most 102,400 bytes of the compressed file.
            nChunkSize = 1024 * 100
            nBytesRead = 0
            ReDim baByteChunk(nChunkSize)
            xmlSW = New StringBuilder
            xmlWS = New XmlWriterSettings
            ' Without a declaration and in fragment mode, each request body is just one bare
            ' LOGDATA element.
            xmlWS.OmitXmlDeclaration = True
            xmlWS.ConformanceLevel = System.Xml.ConformanceLevel.Fragment
            ' nError stays 0 while all is well. Any nonzero value ends the chunk loop and the file
            ' loop and gives the final "Error" status.
            nError = 0

            'Setup file information to send to server
            sbBody = New StringBuilder
            sbBody.AppendLine("Name:" & vbTab & vbTab & FullName)
            sbBody.AppendLine("Username:" & vbTab & username)
            sbBody.AppendLine("Email:" & vbTab & vbTab & email)
            sbBody.AppendLine("Institution:" & vbTab & Inst)
            sbBody.AppendLine("Additional Notes:")
            sbBody.AppendLine(notes)

            Dim statusUpdate As UpdateStatusDel = New UpdateStatusDel(AddressOf UpdateStatus)
            ' Invoke blocks until the UI thread has run UpdateStatus. The 0, 0 arguments reset the
            ' bar while the environment report is built.
            Me.Invoke(statusUpdate, 0, 0, "Generating Environment Report ")
            sbBody.AppendLine(ElviLio.Utilities.GenerateEnvironmentReport)

            Dim compression As New NordeDorCompression

            For Each file As String In arrFiles
                nCurrFile = nCurrFile + 1
                Dim nCurrChunk As Integer = 0

                ' The running total includes the current file before it is compressed. For
                ' example, a 300 MB file then a 250 MB file reach 550 MB, so the second is
                ' refused. The files already sent stay on the server.
                nTotalBytesRead = nTotalBytesRead + CInt(New FileInfo(file).Length)

                If nTotalBytesRead > nTotalBytesToRead Then
                    nError = Errors.ERR_LOGCLIENT_SEND_LIMIT_REACHED
                    MessageBox.Show(Errors.getMessage(nError), "NordeDor", MessageBoxButtons.OK)
                    Log.WriteError(Errors.getMessage(nError))
                    Exit For
                End If

                If Not bClose Then
                    statusUpdate = New UpdateStatusDel(AddressOf UpdateStatus)
                    Me.Invoke(statusUpdate, 0, 0, "Compressing File " & nCurrFile.ToString & " of " & arrFiles.Count.ToString)
                End If

                ' An empty return means compression failed, and that file is skipped without
                ' setting nError.
                compFileName = compression.CompressEncryptFile(file)

                'if compression fails in any way, skip file reading and transmission.
                If Not compFileName.Equals(String.Empty) Then
                    info = New FileInfo(compFileName)
                    ' For example, a 250,000-byte compressed file gives 250,000 / 102,400 = 2.44,
                    ' rounded up to 3 chunks.
                    nFilesToSend = Math.Ceiling(info.Length / nChunkSize)

                    If Not bClose Then
                        statusUpdate = New UpdateStatusDel(AddressOf UpdateStatus)
                        Me.Invoke(statusUpdate, nCurrChunk, nFilesToSend, "Transmitting File " & nCurrFile.ToString & " of " & arrFiles.Count.ToString)
                    End If

                    sFileName = info.Name
                    ' FileShare.ReadWrite lets the file be opened even if another handle still has
                    ' it open for writing.
                    Using fileStream As New FileStream(compFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                        Using fileReader As New BinaryReader(fileStream)

                            'Read the file in parts and send the parts to the server, with extra information for the initial
                            Do While fileStream.Position <> fileStream.Length And Not bClose
                                ' A new builder and writer per chunk keeps each request to exactly
                                ' one LOGDATA element.
                                xmlSW = New System.Text.StringBuilder
                                xmlWriter = System.Xml.XmlWriter.Create(xmlSW, xmlWS)
                                ' ReadBytes returns fewer bytes at the end of the file. In the
                                ' 250,000-byte example the third chunk holds 45,200 bytes, and
                                ' nBytesRead sends that real length.
                                baByteChunk = fileReader.ReadBytes(nChunkSize)
                                nBytesRead = baByteChunk.Length
                                ' Base64 lets the binary chunk travel as XML text.
                                strLogChunk = Convert.ToBase64String(baByteChunk)

                                ' Send the log file chunk over to the server
                                With xmlWriter
                                    .WriteStartElement("LOGDATA")
                                    .WriteElementString("sFileName", sFileName)
                                    .WriteElementString("sDirectory", sDirectory)
                                    .WriteElementString("version", My.Application.Info.Version.ToString)
                                    .WriteElementString("nChunkBytesRead", nBytesRead.ToString)
                                    .WriteElementString("sLogChunk", strLogChunk)

                                    'Add Body information to first chunk
                                    If nCurrFile = 1 And nCurrChunk = 0 Then
                                        .WriteElementString("sEmailSubject", "Log Report: " & My.Application.Info.Version.ToString())
                                        bodyIn = System.Text.Encoding.UTF8.GetBytes(sbBody.ToString)
                                        .WriteElementString("sEmailBody", Convert.ToBase64String(bodyIn))
                                    End If

                                    ' After the read, Position equal to Length means this is the
                                    ' file's last chunk. It gets sLogEnd, and also sSendComplete
                                    ' when the file is the last in the list.
                                    If fileStream.Position = fileStream.Length Then
                                        If nCurrFile = arrFiles.Count Then
                                            .WriteElementString("sSendComplete", "true")
                                        End If
                                        .WriteElementString("sLogEnd", "end")
                                    End If
                                    .WriteEndElement()
                                    ' Flush pushes the buffered XML into xmlSW before ToString
                                    ' reads it.
                                    .Flush()

                                    ' Process the result from the web service
                                    xmlRet = String.Empty
                                    Try
                                        xmlRet = logServer.NordeDorLog(xmlSW.ToString)
                                    Catch webEx As Net.WebException
                                        ' Each network failure kind is mapped to its own error
                                        ' code, so the user sees a specific message.
                                        Select Case webEx.Status
                                            Case Net.WebExceptionStatus.ConnectFailure
                                                nError = Errors.ERR_WEB_CONNECTION_FAILURE
                                            Case Net.WebExceptionStatus.ConnectionClosed
                                                nError = Errors.ERR_WEB_CONNECTION_CLOSED
                                            Case Net.WebExceptionStatus.KeepAliveFailure
                                                nError = Errors.ERR_WEB_KEEP_ALIVE_FAILURE
                                            Case Net.WebExceptionStatus.MessageLengthLimitExceeded
                                                nError = Errors.ERR_WEB_MESSAGE_LENGTH_LIMIT_EXCEEDED
                                            Case Net.WebExceptionStatus.NameResolutionFailure
                                                nError = Errors.ERR_WEB_NAME_RESOLUTION_FAILURE
                                            Case Net.WebExceptionStatus.Pending
                                                nError = Errors.ERR_WEB_PENDING
                                            Case Net.WebExceptionStatus.ProtocolError
                                                ' A protocol error carries an HTTP response. The
                                                ' cast separates 502 Bad Gateway and 407 Proxy
                                                ' Authentication Required from other HTTP failures.
                                                Select Case DirectCast(webEx.Response, Net.HttpWebResponse).StatusCode
                                                    Case Net.HttpStatusCode.BadGateway
                                                        nError = Errors.ERR_WEB_PROXY_BADGATEWAY
                                                    Case Net.HttpStatusCode.ProxyAuthenticationRequired
                                                        nError = Errors.ERR_WEB_PROXY_AUTHENTICATION
                                                    Case Else
                                                        nError = Errors.ERR_WEB_PROTOCOL_ERROR
                                                End Select

                                            Case Net.WebExceptionStatus.ProxyNameResolutionFailure
                                                nError = Errors.ERR_WEB_PROXY_NAME_RESOLUTION_FAILURE
                                            Case Net.WebExceptionStatus.ReceiveFailure
                                                nError = Errors.ERR_WEB_RECEIVE_FAILURE
                                            Case Net.WebExceptionStatus.RequestCanceled
                                                nError = Errors.ERR_WEB_REQUEST_CANCELED
                                            Case Net.WebExceptionStatus.SecureChannelFailure
                                                nError = Errors.ERR_WEB_SECURE_CHANNEL_FAILURE
                                            Case Net.WebExceptionStatus.SendFailure
                                                nError = Errors.ERR_WEB_SEND_FAILURE
                                            Case Net.WebExceptionStatus.ServerProtocolViolation
                                                nError = Errors.ERR_WEB_SERVER_PROTOCOL_VIOLATION
                                            Case Net.WebExceptionStatus.Success
                                                nError = Errors.ERR_WEB_SUCCESS
                                            Case Net.WebExceptionStatus.Timeout
                                                nError = Errors.ERR_WEB_TIMEOUT
                                            Case Net.WebExceptionStatus.TrustFailure
                                                nError = Errors.ERR_WEB_TRUST_FAILURE
                                            Case Net.WebExceptionStatus.UnknownError
                                                nError = Errors.ERR_WEB_UNKNOWN_ERROR
                                            Case Else
                                                nError = Errors.ERR_UNKNOWN
                                        End Select
                                        Dim errorReport As ErrorSendDel = New ErrorSendDel(AddressOf Me.ErrorSend)
                                        ' Exit Do leaves the chunk loop with nError nonzero, which
                                        ' then ends the file loop too.
                                        Me.Invoke(errorReport, nError, webEx.Message)
                                        Exit Do
                                    Catch ex As Exception
                                        nError = Errors.ERR_UNKNOWN
                                        Dim errorReport As ErrorSendDel = New ErrorSendDel(AddressOf Me.ErrorSend)
                                        Me.Invoke(errorReport, nError, ex.Message)
                                        Exit Do
                                    End Try

                                    ' 3.) Check the Return Code [retCode] to determine success or failure
                                    sErrMessage = String.Empty
                                    ' The server's retCode is written into nError through ByRef.
                                    ' The return value covers replies that could not be read. A
                                    ' nonzero server code wins. Otherwise the read result is used.
                                    ' For example, a reply without retInfo leaves nError at 0, and
                                    ' ERR_NOREAD_DATA becomes the error.
                                    nRetVal = getRetValue(xmlRet, nError, sErrMessage)
                                    If nError = 0 Then nError = nRetVal

                                    'if we aborted the transmission, get out with no error
                                    If bClose Then
                                        Exit Do
                                    ElseIf nError <> 0 And Not bClose Then
                                        'oops, it didn't work, bail out
                                        Dim errorReport As ErrorSendDel = New ErrorSendDel(AddressOf ErrorSend)
                                        Me.Invoke(errorReport, nError, sErrMessage)
                                        Exit Do
                                    End If

                                    nCurrChunk = nCurrChunk + 1
                                    If Not bClose Then
                                        statusUpdate = New UpdateStatusDel(AddressOf UpdateStatus)
                                        Me.Invoke(statusUpdate, nCurrChunk, nFilesToSend, "Transmitting File " & nCurrFile.ToString & " of " & arrFiles.Count.ToString)
                                    End If
                                End With
                            Loop
                        End Using
                    End Using
                    Try
                        ' The compressed copy is deleted after its chunk loop ends, whether it
                        ' finished or stopped. A failed delete is only logged.
                        IO.File.Delete(compFileName)
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                End If

                ' Both a failure and a cancel stop the remaining files.
                If Not nError = 0 Or bClose Then
                    Exit For
                End If
            Next file

            ' Mark process as completed in UI
            If (Not bClose) Then
                statusUpdate = New UpdateStatusDel(AddressOf UpdateStatus)
                If nError = 0 Then
                    Me.Invoke(statusUpdate, 1, 1, "Complete")
                Else
                    Me.Invoke(statusUpdate, 0, 1, "Error")
                End If

            End If
        Catch ex As Exception
            ' Any other failure ends the run with the "Error" status, unless the form is already
            ' closed, where it is only logged.
            Log.WriteException(ex)
            If Not bClose Then
                Dim statusUpdate As UpdateStatusDel = New UpdateStatusDel(AddressOf UpdateStatus)
                Me.Invoke(statusUpdate, 0, 1, "Error")
            End If
        End Try
    End Sub

    'Applies XML data from server and applies it to parameters.  (Used to pass errors returned from server)
    Private Function getRetValue(ByVal sXmlData As String, ByRef nErrCode As Integer, ByRef sErrMessage As String) As Integer

        ' Reads the server reply. A missing retInfo root returns ERR_NOREAD_DATA. A parse failure or a
        ' non-numeric retCode returns ERR_LOGCLIENT_GETXMLINT_FAILED.
        Dim xmlIn As New System.Xml.XmlTextReader(New System.IO.StringReader(sXmlData))
        ' No XmlResolver is set, so the reader does not fetch anything named by the server's
        ' reply.
        xmlIn.XmlResolver = Nothing
        Dim sElementCurrent As String
        Dim nRetCode As Integer = 0

        Try
            ' Only the first node is checked. A reply that starts with an XML declaration has that
            ' as its first node, so it is treated as missing retInfo too.
            xmlIn.Read()
            If (xmlIn.Name <> "retInfo") Then
                nRetCode = Errors.ERR_NOREAD_DATA
                Return nRetCode
            End If

            sElementCurrent = String.Empty
            ' The latest element name is tracked, and text under retCode or retMessage is copied
            ' out. Other elements are ignored, and for a repeated element the last value wins.
            While xmlIn.Read()
                Select Case xmlIn.NodeType
                    Case XmlNodeType.Element
                        sElementCurrent = xmlIn.Name
                    Case XmlNodeType.Text
                        Select Case sElementCurrent
                            Case "retCode"
                                nErrCode = Convert.ToInt32(xmlIn.Value)
                            Case "retMessage"
                                sErrMessage = xmlIn.Value
                        End Select
                End Select
            End While
        Catch ex As Exception
            nRetCode = Errors.ERR_LOGCLIENT_GETXMLINT_FAILED
            sErrMessage = ex.ToString
            Log.WriteException(ex)
        End Try

        ' A reply that is read without error returns 0, so any server error code reaches the
        ' caller only through nErrCode.
        Return nRetCode
    End Function

End Class

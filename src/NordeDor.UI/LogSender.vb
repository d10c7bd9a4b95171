' Uploads log files and a diagnostics report to the log server in chunks, from a control that
' shows progress on its own UI thread. setValues must be called first to store the sender's
' details, subject and date range. SendLogData then builds an email body from those details and
' the monitor-state and environment reports, passes each log file through the compression object,
' and posts the result as base64 chunks wrapped in LOGDATA XML fragments. getRetValue parses each
' server reply, and any nonzero code ends the upload. Progress reaches the UI through Invoke calls
' to UpdateStatus and ErrorSend, and setting CloseDialog to True stops the upload between chunks.
Imports System.Net
Imports System.Xml
Imports NordeDor.Communication

''' <summary>
''' This control handles reading in logs and sending the data to the serverr. It is designed to be used by other forms.
''' </summary>
''' <remarks>Originally pulled out of send logs form so that it can be easily used with other forms.</remarks>
Public Class LogSender
    Private m_fullName As String
    Private m_username As String
    Private m_Inst As String
    Private m_email As String
    Private m_notes As String
    Private m_startDate As Date
    Private m_endDate As Date
    ''' <summary>
    ''' Sent as sEmailSubject with the first chunk; it stays empty unless setValues supplies one.
    ''' </summary>
    Private m_emailSubject As String = String.Empty
    ''' <summary>
    ''' Cancel flag read by SendLogData before each chunk and after each server reply. Once it is
    ''' True, no final status is posted, so neither upload event is raised.
    ''' </summary>
    Public CloseDialog As Boolean = False

    Public Event LogUploadComplete()
    Public Event LogUploadFailed()

    Private m_error As Boolean = False

    ''' <summary>
    ''' Set the values to be used to send logs/environment report. Call before sendlogdata()
    ''' </summary>
    Public Sub setValues(fullname As String, username As String, inst As String, email As String, notes As String, emailSubject As String, startdate As Date, enddate As Date)
        m_fullName = fullname
        m_username = username
        m_Inst = inst
        m_email = email
        m_notes = notes
        m_startDate = startdate
        m_endDate = enddate
        m_emailSubject = emailSubject
    End Sub

    ''' <summary>
    ''' Delegate types let SendLogData pass UpdateStatus and ErrorSend to Me.Invoke, which runs them
    ''' on the control's UI thread.
    ''' </summary>
    Private Delegate Sub UpdateStatusDel(value As Integer, max As Integer, statusText As String)
    Private Delegate Sub ErrorSendDel(retCode As Integer, errMessage As String)

    Private Sub UpdateStatus(value As Integer, max As Integer, statusText As String)
        lblStatus.Text = statusText
        pbTransmit.Maximum = max
        pbTransmit.Value = value
        ' The status text alone chooses the outcome. "Complete" (case-insensitive) shows the
        ' success box and raises LogUploadComplete, and "error" raises LogUploadFailed. Any other
        ' text only updates the label and progress bar.
        If statusText.ToLower().Equals("complete") Then
            MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.velravex.DiagnosticsSuccessfullyUploaded,
                My.Resources.velravex.UploadSuccessful, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RaiseEvent LogUploadComplete()
        ElseIf statusText.ToLower().Equals("error") Then
            RaiseEvent LogUploadFailed()
        End If

    End Sub
    ''' <summary>
    ''' The message box shows the text that Common.Errors gives for the code. The server's or
    ''' exception's message goes only to the log.
    ''' </summary>
    Private Sub ErrorSend(retCode As Integer, ErrMessage As String)
        MessageBox.Show(Common.Errors.getMessage(retCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Common.Log.WriteError(ErrMessage)
    End Sub


    ''' <summary>
    ''' Reads the log files by date and sends them to the log server.
    ''' An environment report is also sent.
    ''' If closedialog is changed to true the uploading process will stop.
    ''' </summary>
    Sub SendLogData()
        Try
            Dim DKServer As New Common.NordeDorLogServer
            ' Each file in the list is sent in the order returned. An empty list skips the upload
            ' loop and triggers the separate report send below.
            Dim files As List(Of String) = Common.Log.getFilesByDate(m_startDate, m_endDate) 'get the dump files
            Dim dir As String = String.Empty
            ' Example: Server "srv" with ShortName "abc" gives "srv__abc__<guid>", and an empty
            ' ShortName gives "srv__<guid>". A fresh Guid per call makes every chunk of one run
            ' share a single server directory.
            If ServerCon.Settings.ShortName <> String.Empty Then
                dir = ServerCon.Settings.ShortName & "__"
            End If
            Dim directory As String = ServerCon.Settings.Server & "__" & dir & Guid.NewGuid.ToString()

            ' Evaluates to 524,288,000 bytes. It is compared with the running total of
            ' uncompressed source sizes, not compressed ones.
            Dim nMaxLogFileSize As Int32 = 50 * 1024 * 1024 * 10 'When this size is reached no more files will be sent
            Dim nCurrentSendSize As Int32 = 0
            ' 100*1024 = 102,400 bytes. The numOfChunks calculation divides by this size too.
            Dim nMaxChunkSize As Int32 = 100 * 1024 'this is the chunk size being sent every time a webservice call occurs
            Dim nChunkBytesRead As Int32 = 0

            Dim baLogFileChunk As Byte() = New Byte(nMaxChunkSize) {}
            Dim sbSourceFile As New Text.StringBuilder
            Dim XmlSettings As XmlWriterSettings
            Dim xmlOut As XmlWriter
            Dim nErrCode As Integer = 0
            Dim emailMessage As New System.Text.StringBuilder

            XmlSettings = New XmlWriterSettings()
            XmlSettings.OmitXmlDeclaration = True
            XmlSettings.ConformanceLevel = ConformanceLevel.Fragment

            ' Tab-separated header lines. The whole body is later either emailed on its own or
            ' base64-encoded into the first chunk.
            emailMessage.AppendLine("Name:" & vbTab & vbTab & m_fullName)
            emailMessage.AppendLine("Username:" & vbTab & m_username)
            emailMessage.AppendLine("Email:" & vbTab & vbTab & m_email)
            emailMessage.AppendLine("Institution:" & vbTab & m_Inst)
            emailMessage.AppendLine("Additional Notes:")
            emailMessage.AppendLine(m_notes)
            emailMessage.AppendLine()
            Dim statusUpdate As New UpdateStatusDel(AddressOf Me.UpdateStatus)
            Try
                ' Invoke failures are logged and never stop the upload. The same pattern repeats
                ' for every status call below.
                Me.Invoke(statusUpdate, 0, 0, "Generating Monitor State Report")
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try

            '/*************************************************
            '* Add Environment report
            '*************************************************/
            emailMessage.AppendLine(ElviLio.MonitorStateSnapshotHandler.GenerateReport())

            statusUpdate = New UpdateStatusDel(AddressOf Me.UpdateStatus)
            Try
                Me.Invoke(statusUpdate, 0, 0, "Generating Environment Report ")
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try
            emailMessage.AppendLine(ElviLio.Utilities.GenerateEnvironmentReport())
            ' With no log files, the reports still go out as a separate message with the product
            ' version in its subject. With files, the body travels inside the first chunk instead.
            If files.Count = 0 Then
                Dim envSend As New Common.NordeDorSend("Environment Report: " & System.Windows.Forms.Application.ProductVersion, emailMessage.ToString(), "support@vendor.example", "support@vendor.example")
                envSend.Send()
            End If

            '/*************************************************
            '* Add log file
            '*************************************************/
            Dim zip As New Common.NordeDorCompression
            Dim nCurFileNum As Integer = 0
            For Each sSourceFileName As String In files
                nCurFileNum += 1
                Dim nChunkNum As Integer = 0

                Dim fi As New IO.FileInfo(sSourceFileName)
                nCurrentSendSize += CInt(fi.Length)
                fi = Nothing
                ' Sizes accumulate across files. Example: files of 300 MB and 250 MB exceed the
                ' limit on the second, so only the first is sent, the message for that code is
                ' shown, and the final status becomes an error.
                If nCurrentSendSize > nMaxLogFileSize Then
                    nErrCode = 900007806
                    MessageBox.Show(Common.Errors.getMessage(nErrCode), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                    Common.Log.WriteError(Common.Errors.getMessage(nErrCode))
                    Exit For
                End If

                statusUpdate = New UpdateStatusDel(AddressOf Me.UpdateStatus)
                Try
                    Me.Invoke(statusUpdate, 0, 0, "Compressing File " & nCurFileNum.ToString & " of " & files.Count.ToString)
                Catch ex As Exception
                    NordeDor.Common.Log.WriteException(ex)
                End Try
                ' An empty path means no compressed file was produced. That file is skipped, and
                ' the loop moves on unless an error code is already set.
                Dim s As String = zip.CompressEncryptFile(sSourceFileName)
                If Not s.Equals(String.Empty) Then
                    Dim fileinfo As New IO.FileInfo(s)
                    ' Example: a 250,000-byte compressed file gives 250000/102400 = 2.44, rounded
                    ' up to 3 chunks for the progress bar maximum.
                    Dim numOfChunks As Integer = Math.Ceiling(fileinfo.Length / nMaxChunkSize)
                    If Not CloseDialog Then
                        statusUpdate = New UpdateStatusDel(AddressOf Me.UpdateStatus)
                        Try
                            Me.Invoke(statusUpdate, nChunkNum, numOfChunks, "Transmitting File " & nCurFileNum.ToString & " of " & files.Count.ToString)
                        Catch ex As Exception
                            NordeDor.Common.Log.WriteException(ex)
                        End Try
                    End If

                    Dim logFilename As String = fileinfo.Name

                    '/*************************************************
                    '* Send Log File
                    '*************************************************/
                    Using fileReader As New IO.FileStream(s, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                        Using reader As New IO.BinaryReader(fileReader)

                            ' The loop stops when the whole compressed file has been read, or when
                            ' CloseDialog becomes True.
                            While fileReader.Position <> fileReader.Length And Not CloseDialog
                                sbSourceFile = New Text.StringBuilder()
                                ' A new StringBuilder and writer per chunk make each request hold
                                ' exactly one LOGDATA fragment, with no XML declaration.
                                xmlOut = XmlWriter.Create(sbSourceFile, XmlSettings)

                                ' The final read of a file may return fewer than 102,400 bytes.
                                ' nChunkBytesRead tells the server the real length.
                                baLogFileChunk = reader.ReadBytes(nMaxChunkSize)
                                nChunkBytesRead = baLogFileChunk.Length

                                Dim s64 As String = Convert.ToBase64String(baLogFileChunk)

                                xmlOut.WriteStartElement("LOGDATA")
                                xmlOut.WriteElementString("sFileName", logFilename)
                                xmlOut.WriteElementString("sDirectory", directory)
                                xmlOut.WriteElementString("version", My.Application.Info.Version.ToString())
                                xmlOut.WriteElementString("nChunkBytesRead", nChunkBytesRead.ToString)
                                xmlOut.WriteElementString("sLogChunk", s64)
                                ' Only the first chunk of the first list entry carries the subject
                                ' and the UTF-8 body in base64. If that entry produced no
                                ' compressed file, no later chunk matches this test.
                                If nCurFileNum = 1 And nChunkNum = 0 Then
                                    xmlOut.WriteElementString("sEmailSubject", m_emailSubject)
                                    Dim emailMessageBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(emailMessage.ToString)
                                    xmlOut.WriteElementString("sEmailBody", Convert.ToBase64String(emailMessageBytes))
                                End If
                                ' Position equals Length only after the file's last chunk was
                                ' read, so sLogEnd marks the end of this file. sSendComplete is
                                ' added too when this is the last entry in the list.
                                If fileReader.Position = fileReader.Length Then 'on the last file
                                    If nCurFileNum = files.Count Then 'if the last file to send is the last in the list then the entire list has completed transmission
                                        xmlOut.WriteElementString("sSendComplete", "true")
                                    End If
                                    xmlOut.WriteElementString("sLogEnd", "end")
                                End If

                                xmlOut.WriteEndElement()

                                ' Flushing pushes the buffered XML into sbSourceFile before
                                ' ToString is taken for the request.
                                xmlOut.Flush()

                                Dim sServerData As String = String.Empty

                                '/*************************************************
                                '* Send Data
                                '*************************************************/
                                Try
                                    ' The reply is an XML string that getRetValue checks before
                                    ' the next chunk is sent.
                                    sServerData = DKServer.NordeDorLog(sbSourceFile.ToString)
                                Catch webex As WebException
                                    ' Each transport failure status maps to its own error code.
                                    ' ProtocolError is further split by searching the message for
                                    ' "proxy authentication" or "bad gateway".
                                    Select Case webex.Status

                                        Case WebExceptionStatus.ConnectFailure
                                            nErrCode = 900001100

                                        Case WebExceptionStatus.ConnectionClosed
                                            nErrCode = 900001101

                                        Case WebExceptionStatus.KeepAliveFailure
                                            nErrCode = 900001102

                                        Case WebExceptionStatus.MessageLengthLimitExceeded
                                            nErrCode = 900001103

                                        Case WebExceptionStatus.NameResolutionFailure
                                            nErrCode = 900001104

                                        Case WebExceptionStatus.Pending
                                            nErrCode = 900001105

                                        Case WebExceptionStatus.ProtocolError
                                            If webex.Message.ToLower.IndexOf("proxy authentication") <> -1 Then
                                                nErrCode = 900001170
                                            ElseIf webex.Message.ToLower.IndexOf("bad gateway") <> -1 Then
                                                nErrCode = 900001171
                                            Else
                                                nErrCode = 900001106
                                            End If

                                        Case WebExceptionStatus.ProxyNameResolutionFailure
                                            nErrCode = 900001107

                                        Case WebExceptionStatus.ReceiveFailure
                                            nErrCode = 900001108

                                        Case WebExceptionStatus.RequestCanceled
                                            nErrCode = 900001109

                                        Case WebExceptionStatus.SecureChannelFailure
                                            nErrCode = 900001110

                                        Case WebExceptionStatus.SendFailure
                                            nErrCode = 900001111

                                        Case WebExceptionStatus.ServerProtocolViolation
                                            nErrCode = 900001112

                                        Case WebExceptionStatus.Success
                                            nErrCode = 900001113

                                        Case WebExceptionStatus.Timeout
                                            nErrCode = 900001114

                                        Case WebExceptionStatus.TrustFailure
                                            nErrCode = 900001115

                                        Case WebExceptionStatus.UnknownError
                                            nErrCode = 900001116
                                        Case Else
                                            nErrCode = 900000000
                                    End Select
                                    Dim errSend As New ErrorSendDel(AddressOf Me.ErrorSend)
                                    Try
                                        Me.Invoke(errSend, nErrCode, webex.Message)
                                    Catch ex As Exception
                                        NordeDor.Common.Log.WriteException(ex)
                                    End Try
                                    ' Leaving the chunk loop with nErrCode set also ends the file
                                    ' loop at the check below the Using blocks.
                                    Exit While
                                Catch ex As Exception
                                    ' Any non-web failure during the send gets the generic code
                                    ' and ends this file's chunks the same way.
                                    nErrCode = 900000000
                                    Dim errSend As New ErrorSendDel(AddressOf Me.ErrorSend)
                                    Try
                                        Me.Invoke(errSend, nErrCode, ex.Message)
                                    Catch exx As Exception
                                        NordeDor.Common.Log.WriteException(exx)
                                    End Try
                                    Exit While
                                End Try

                                Dim sRetMessage As String = String.Empty
                                ' The server's retCode is written into nErrCode by reference; a
                                ' reply that cannot be read sets it from the returned value.
                                Dim retValue As Integer = getRetValue(sServerData, nErrCode, sRetMessage)
                                ' A server code of 0 lets getRetValue's own result decide.
                                ' Example: a reply of <other/> returns 900000017, which becomes
                                ' the error. A reply of <retInfo><retCode>0</retCode></retInfo>
                                ' leaves both at 0, and sending continues.
                                If nErrCode = 0 Then nErrCode = retValue


                                ' Cancel is checked before the error display, so a cancelled
                                ' upload shows no error box.
                                If CloseDialog Then Exit While

                                '// close dialog if error
                                If nErrCode <> 0 And Not CloseDialog Then
                                    Dim errSend As New ErrorSendDel(AddressOf Me.ErrorSend)
                                    Try
                                        Me.Invoke(errSend, nErrCode, sRetMessage)
                                    Catch ex As Exception
                                        NordeDor.Common.Log.WriteException(ex)
                                    End Try
                                    Exit While
                                End If

                                ' Counts only chunks the server accepted. It drives the progress
                                ' value against numOfChunks.
                                nChunkNum += 1


                                '// update status
                                If Not CloseDialog Then
                                    statusUpdate = New UpdateStatusDel(AddressOf Me.UpdateStatus)
                                    Try
                                        Me.Invoke(statusUpdate, nChunkNum, numOfChunks, "Transmitting File " & nCurFileNum.ToString & " of " & files.Count.ToString)
                                    Catch ex As Exception
                                        NordeDor.Common.Log.WriteException(ex)
                                    End Try
                                End If

                            End While
                        End Using
                    End Using
                    Try
                        ' The compressed copy is deleted after its chunks are sent, also after an
                        ' error or cancel. A failed delete is only logged.
                        IO.File.Delete(s)
                    Catch ex As Exception
                        NordeDor.Common.Log.WriteException(ex)
                    End Try

                End If
                ' The first error or a cancel stops all remaining files.
                If nErrCode <> 0 Or CloseDialog Then Exit For
            Next

            If Not CloseDialog Then
                statusUpdate = New UpdateStatusDel(AddressOf Me.UpdateStatus)
                ' The value 1 of 1 fills the progress bar, and "Complete" makes UpdateStatus raise
                ' LogUploadComplete.
                If nErrCode = 0 Then
                    Try
                        Me.Invoke(statusUpdate, 1, 1, "Complete")
                    Catch ex As Exception
                        NordeDor.Common.Log.WriteException(ex)
                    End Try
                Else
                    Try
                        Me.Invoke(statusUpdate, 0, 1, My.Resources.Resources.ErrorMsg)
                    Catch ex As Exception
                        NordeDor.Common.Log.WriteException(ex)
                    End Try

                End If
            End If
        Catch ex As Exception
            ' Failures outside the per-call handlers, such as report generation or file access,
            ' are logged and end in the error status.
            Common.Log.WriteException(ex)
            Dim statusUpdate As New UpdateStatusDel(AddressOf Me.UpdateStatus)
            Try
                Me.Invoke(statusUpdate, 0, 1, My.Resources.Resources.ErrorMsg)
            Catch ie As Exception
                NordeDor.Common.Log.WriteException(ie)
            End Try
        End Try



    End Sub

    ''' <summary>
    ''' Returns 0 when the reply parsed as a retInfo document. The server's own code and message
    ''' come back through the ByRef parameters, which stay unchanged if the reply lacks those
    ''' elements.
    ''' </summary>
    Private Function getRetValue(sXmlData As String, ByRef nErrCode As Integer, ByRef sErrMessage As String) As Integer

        Dim newxml As New System.Xml.XmlTextReader(New IO.StringReader(sXmlData))
        ' With no resolver set, the reader does not load external resources referenced by the
        ' reply.
        newxml.XmlResolver = Nothing
        Dim retValue As Integer = 0

        Try
            '//*Validate XML *//
            '// Parse Result
            newxml.Read()
            ' Only the first node is checked. A reply that starts with an XML declaration or
            ' whitespace has a different Name and is rejected here too.
            If newxml.Name <> "retInfo" Then
                retValue = 900000017
                Return retValue
            End If

            Dim nodeName As String = String.Empty
            ' Remembers the most recent element name, so a text node is matched to the element
            ' that opened last. Non-numeric retCode text throws and falls into the XML error path.
            Do While newxml.Read
                Select Case newxml.NodeType
                    Case Xml.XmlNodeType.Element
                        nodeName = newxml.Name
                    Case Xml.XmlNodeType.Text
                        Select Case nodeName
                            Case "retCode"
                                nErrCode = Convert.ToInt32(newxml.Value)
                            Case "retMessage"
                                sErrMessage = newxml.Value
                        End Select
                End Select
            Loop

        Catch ex As Exception
            ' Malformed XML or a bad retCode gives this code, and the full exception text becomes
            ' the message shown through ErrorSend.
            retValue = 900007804 ' XML Error
            sErrMessage = ex.ToString()
            Common.Log.WriteException(ex)
        End Try

        Return retValue
    End Function

End Class

''' <summary>
''' Tracks whether this process owns the foreground window and reports that to the session as status
''' updates. StartListening runs a background STA thread that polls GetTopmost once a second and
''' passes the result to SendUpdate. StopListening aborts that thread and sends a final
''' not-listening update. SendUpdate holds a lock and transmits only when the foreground state
''' changed, nothing has been sent yet, or listening is ending, and only if a session document
''' exists. All state is in shared fields, so there is one listener per process.
''' </summary>
Public Class OnTaskListener

    Private Shared listenerThread As System.Threading.Thread
    ''' <summary>
    ''' Starts False, so IsListening reports False before StartListening has ever run.
    ''' </summary>
    Private Shared bListenerRunning As Boolean = False
    ''' <summary>
    ''' Last reported foreground state, compared in SendUpdate so an unchanged value is not sent
    ''' again.
    ''' </summary>
    Private Shared bLastTopmost As Boolean = False
    ''' <summary>
    ''' Stays False until a transmit really happens, so while no session document exists every
    ''' one-second poll tries again.
    ''' </summary>
    Private Shared bHaveSentUpdate As Boolean = False
    ''' <summary>
    ''' SendUpdate is called from both the listener thread and the Start/Stop callers; the lock
    ''' keeps the compare and the store of bLastTopmost together.
    ''' </summary>
    Private Shared ReadOnly updateLock As New Object

    Public Shared ReadOnly Property IsListening() As Boolean
        Get
            Return bListenerRunning
        End Get
    End Property

    Public Shared Sub StartListening()
        NordeDor.Common.Log.WriteFormatted("OTAM", "Begginning On Task Assessment Module Thread")
        ' A second call while the thread exists only writes the log line.
        If listenerThread Is Nothing Then
            ' Set before Start so the loop condition already holds when the thread first runs.
            bListenerRunning = True
            listenerThread = New System.Threading.Thread(AddressOf OnTaskListenerThread)
            listenerThread.SetApartmentState(System.Threading.ApartmentState.STA)
            listenerThread.Name = "On Task Assesment Module Thread"
            listenerThread.IsBackground = True
            listenerThread.Start()
            ' The first update reports topmost as True before the thread's first poll has checked
            ' the window.
            SendUpdate(True, True)
        End If

    End Sub

    Public Shared Sub StopListening()
        If listenerThread IsNot Nothing Then
            NordeDor.Common.Log.WriteFormatted("OTAM", "Ending On Task Assessment Module Thread")
            ' Cleared before Abort so the poll loop's condition fails and GetTopmost no longer
            ' queries the foreground window.
            bListenerRunning = False
            listenerThread.Abort()
            listenerThread = Nothing
            ' Always goes out when a session document is present.
            SendUpdate(False, False)
        End If

    End Sub

    Private Shared Sub SendUpdate(ByVal dykIsTopmost As Boolean, ByVal isListening As Boolean)
        ' Sends when the topmost state changes, no update has gone out yet, or listening ends.
        SyncLock updateLock
        ' Example: last sent True, now False, so it sends; True again after a send while
        ' listening, so it is skipped; isListening False always sends.
        If dykIsTopmost <> bLastTopmost Or Not bHaveSentUpdate Or Not isListening Then
            ' Stored even when no session document exists; the unchanged bHaveSentUpdate still
            ' makes the next poll retry.
            bLastTopmost = dykIsTopmost
            Dim onTaskObj As New NordeDor.ElviLio.Commands.OnTaskStatusObject(ServerCon.User.strUserID, dykIsTopmost, isListening)
            ' An empty last or first name is sent as "None".
            Dim statusUpdate As New NordeDor.ElviLio.Commands.StatusUpdate(ServerCon.User.strUserID, ServerCon.User.gNodeID, onTaskObj, IIf(ServerCon.User.strLastName.Equals(String.Empty), "None", ServerCon.User.strLastName), IIf(ServerCon.User.strFirstName.Equals(String.Empty), "None", ServerCon.User.strFirstName))
            If (Not ServerCon.SessionDoc Is Nothing) Then
                ServerCon.SessionDoc.transmitCmd(statusUpdate)
                bHaveSentUpdate = True
            End If
        End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns True whenever listening is off; otherwise returns True only if the foreground
    ''' window's owning process is this process.
    ''' </summary>
    Private Shared Function GetTopmost() As Boolean
        If bListenerRunning = True Then
            Dim hWnd As IntPtr = Interop.Win32.GetForegroundWindow()
            Dim iProcId As Integer = 0
            Interop.Win32.GetWindowThreadProcessId(hWnd, iProcId)
            ' Example: another application is in front, so its process id differs and the result
            ' is False.
            If iProcId <> System.Diagnostics.Process.GetCurrentProcess.Id Then Return False
        End If
        Return True
    End Function

    Private Shared Sub OnTaskListenerThread()
        Try
            While bListenerRunning
                Dim dykTop As Boolean = GetTopmost()
                Dim methdel As New boolMethodDel(AddressOf SendUpdate)
                ' Invoking the delegate is synchronous, so SendUpdate runs on the listener thread
                ' inside its lock.
                methdel.Invoke(dykTop, True)
                ' One-second poll interval, which sets how quickly a focus change is reported.
                System.Threading.Thread.Sleep(1000)
            End While
        Catch ex As System.Threading.ThreadAbortException
            ' Reached when StopListening aborts the thread; it is only logged.
            NordeDor.Common.Log.WriteFormatted("OTAM", "listener thread being aborted")
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            dbg(ex.Message())
        End Try
    End Sub

    'this is used to write out debugging strings without opening a file...useful when files are opened in exclusive mode by other processes...
    Public Shared Sub dbg(ByVal msg As String)
        Try
            ' Writes to the debugger output as well as the log; any failure of either is itself
            ' logged and not thrown.
            NordeDor.Interop.Win32.OutputDebugString("[OTAM] " & msg)
            NordeDor.Common.Log.WriteFormatted("[OTAM] ", msg)
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

End Class

' Runs a dialog that asks connected workstations to upload files, tracks each workstation's upload
' progress, and downloads the offered files into a new per-request folder under sNordeDorDocDir. A
' timer poll (RetrieveActiveWorkstations, then UpdateStatusLabel) builds one list-view group per
' workstation. When a workstation's file group arrives, processParticipantFileGroup replaces that
' group's placeholder row with one row per file and queues the group. A background thread running
' LoopFileDownload drains the queue and fetches files through _MCR in bundles kept under 5 MB and
' split into 100 KB chunks, while processFileDownloadEvent and WriteFileChunk update the rows and
' assemble the files on disk. SendRequest must run first to set the request ID and the destination
' folder, and CancelCurrentRequestAndCleanup resets all of this shared state.
Imports NordeDor.Common
Imports System.ComponentModel
Imports System.Threading

Imports NordeDor.ElviLio.Monitor
Imports NordeDor.Interop
Imports System.IO

Partial Public Class frmFileReceive

    ''' <summary>
    ''' Shared handle to the open dialog; FormClosed resets it to Nothing so a later dialog can take
    ''' its place.
    ''' </summary>
    Public Shared instance As frmFileReceive = Nothing

    Public nFileSizeLimit As Integer
    Public nFileCountLimit As Integer

    ''' <summary>
    ''' Upper bound of 5,242,880 bytes on the data requested in one FileBundle; LoopFileDownload and
    ''' AddFilesToBundleAndDownload send a bundle before it would reach this size.
    ''' </summary>
    Public Const nFileDownloadLimit As Integer = 5 * 1024 * 1024
    ''' <summary>
    ''' Size of one requested chunk, 102,400 bytes. Dividing the download limit by it gives 51.2, so
    ''' at most 51 whole chunks fit in one bundle.
    ''' </summary>
    Public Const nFileChunkLimit As Integer = 100 * 1024

    Public bShowWorkstationName As Boolean

    ''' <summary>
    ''' Timeout in milliseconds for every Monitor.TryEnter on _lockObj and _lockQueueObject. When it
    ''' runs out, the caller logs the failure and skips its work instead of blocking.
    ''' </summary>
    Private NMAXLOCKWAIT As Integer
    ''' <summary>
    ''' Size the received-files group box takes when a request is sent; SendRequest also grows the
    ''' form by its height.
    ''' </summary>
    Private szReceivedFiles As System.Drawing.Size
    ''' <summary>
    ''' ID of the current request. Only file groups whose RequestID equals it are accepted, and it
    ''' returns to Guid.Empty on cancel so that late groups from an old request are discarded.
    ''' </summary>
    Private gFileRequestID As Guid

    ''' <summary>
    ''' Channel through which requests, active-workstation lists and file bundles are sent and
    ''' fetched.
    ''' </summary>
    Private WithEvents _MCR As MCRClass
    ''' <summary>
    ''' Serialises list-view and dictionary changes among the timer poll, file-group arrival,
    ''' download events and the name refresh.
    ''' </summary>
    Private _lockObj As Object
    ''' <summary>
    ''' Guards inQueue; it is held only briefly, by the three SynchronizedQueue helpers.
    ''' </summary>
    Private _lockQueueObject As Object

    ''' <summary>
    ''' Checked once per pass of LoopFileDownload; when True, the loop clears
    ''' bFileDownloadInProgress and exits. It is reset to False each time the loop starts.
    ''' </summary>
    Private bCancelDownload As Boolean


    ''' <summary>
    ''' Shared display switch: when True, WorkstationName and ListViewItemWks show full names
    ''' instead of DUSERID, which also changes the text used to seed file-name prefixes.
    ''' </summary>
    Public Shared bUseName As Boolean = False

    ''' <summary>
    ''' Parent folder under which SendRequest creates one folder per request.
    ''' </summary>
    Private sNordeDorDocDir As String
    ''' <summary>
    ''' Full path of the current request's folder, set by SendRequest. It is the destination of
    ''' every completed file and the folder ShowFolder opens.
    ''' </summary>
    Private sClassDirectory As String
    ''' <summary>
    ''' Folder name on its own; WriteFileChunk also uses it as the subfolder name in the backup
    ''' location.
    ''' </summary>
    Private sFolderName As String
    ''' <summary>
    ''' Staging folder where chunks are appended to a file named by FileID until the last chunk
    ''' arrives.
    ''' </summary>
    Private sTempDirectory As String

    ''' <summary>
    ''' Status texts; the Directed, Received and RecieveDir ones are composite formats filled with
    ''' counts by SendRequest, setInitialStatus and UpdateStatusLabel.
    ''' </summary>
    Private sMsgFmtgSent As String
    Private sMsgFmtgSent_Directed_Pre As String
    Private sMsgFmtgSent_Directed As String
    Private sMsgFmtReceived As String
    Private sMsgFmtCompleted As String
    Private sRecievAll As String
    Private sRecieveDir As String

    ''' <summary>
    ''' Number of rows returned by the latest poll; it counts every active workstation, even in
    ''' directed mode.
    ''' </summary>
    Private nCountWorkstationsConnected As Integer
    ''' <summary>
    ''' Incremented for each DownloadCompleted_Partial event. Once it is above zero,
    ''' UpdateStatusLabel switches from the "sent" text to a progress count.
    ''' </summary>
    Private nCountFilegroupsQueued As Integer
    ''' <summary>
    ''' Incremented by the download thread for each file group it has placed in a bundle; the close
    ''' check compares it with the connected or selected count.
    ''' </summary>
    Private nCountFilegroupsDownloaded As Integer

    ''' <summary>
    ''' In directed mode, only the WHOIDs in arrSelected receive the request and appear in the list;
    ''' SendRequest falls back to all workstations when the selection is empty.
    ''' </summary>
    Private bIsDirected As Boolean
    Private arrSelected As ArrayList

    Private sClassLabName As String
    Private sClassLabNameClean As String

    'Keeps track of any active file BUTTON download processes.
    Private sInstructorID As String
    ''' <summary>
    ''' True from SendRequest until cancel; it gates polling, acceptance of file groups and the
    ''' close prompt.
    ''' </summary>
    Private bFileReceiveInProgress As Boolean
    ''' <summary>
    ''' True while LoopFileDownload runs. Clearing it makes the loop exit after its current pass and
    ''' makes processFileDownloadEvent ignore events.
    ''' </summary>
    Private bFileDownloadInProgress As Boolean

    ''' <summary>
    ''' FIFO of MonitorEventFileGroup objects waiting for download, accessed through the
    ''' SynchronizedQueue helpers.
    ''' </summary>
    Private inQueue As Queue

    ''' <summary>
    ''' Maps WHOID to display names for the workstations shown in the list. The poll fills it, and
    ''' entries are pruned when a workstation disconnects before sending files.
    ''' </summary>
    Private dictWorkstations As Dictionary(Of Guid, WorkstationName)
    ''' <summary>
    ''' WHOIDs whose file group has been queued. Membership blocks a second group from the same
    ''' workstation, stops the poll from rewriting that workstation's rows, and keeps
    ''' ClearDisconnectedWks from removing them.
    ''' </summary>
    Private dictWorkstationsQueuedForDownload As Dictionary(Of Guid, String)
    ''' <summary>
    ''' Maps FileID to file name for every file row added. Add throws if the same FileID arrives
    ''' twice, which ends handling of that group in the surrounding Catch.
    ''' </summary>
    Private dictDownloadedFiles As Dictionary(Of Guid, String)

    ''' <summary>
    ''' Holds one WksPrefix per WHOID, giving the unique prefix placed before each saved file name.
    ''' </summary>
    Private arrFilePrefix As ArrayList

    ''' <summary>
    ''' Mark-and-sweep lists: PrepConnectedList moves the previous poll's IDs into
    ''' arrDisConnectedWks, AddConnectedWks takes back each ID seen again, and whatever remains is
    ''' treated as disconnected.
    ''' </summary>
    Private arrConnectedWks As List(Of Guid)
    Private arrDisConnectedWks As List(Of Guid)

    ''' <summary>
    ''' Background thread running LoopFileDownload; a new one is started only when none is alive.
    ''' </summary>
    Private _FileDownloadThrd As Thread

    ''' <summary>
    ''' Standard Win32 list-view message numbers: LVM_GETTOPINDEX returns the index of the first
    ''' visible item, and LVM_GETCOUNTPERPAGE returns how many items fit in the visible area.
    ''' </summary>
    Private Const LVM_FIRST As Int32 = &H1000
    Private Const LVM_GETTOPINDEX As Int32 = LVM_FIRST + 39
    Private Const LVM_GETCOUNTPERPAGE As Int32 = LVM_FIRST + 40

    ''' <summary>
    ''' Captures the scroll position before a batch update: the top visible item goes into topLVI
    ''' and the page size into dispItemCt. With no items, topLVI keeps whatever the caller passed,
    ''' which is Nothing at every call here. Any failure is logged and leaves the outputs unchanged.
    ''' </summary>
    Private Sub GetListViewCurrentScroll(ByRef lv As ListView, ByRef dispItemCt As Integer, ByRef topLVI As ListViewItem)
        Try
            Dim scrollItemCt As Integer

            scrollItemCt = Win32.SendMessage(lv.Handle, LVM_GETTOPINDEX, Nothing, Nothing)
            dispItemCt = Win32.SendMessage(lv.Handle, LVM_GETCOUNTPERPAGE, Nothing, Nothing)

            If lv.Items.Count > 0 Then
                topLVI = lv.Items(scrollItemCt)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Restores a position saved by GetListViewCurrentScroll. EnsureVisible runs first on the last
    ''' item of the old page and then on the old top item, so the view scrolls back until that item
    ''' is at or near the top. Example: top index 10 and 8 rows per page with 30 items gives
    ''' EnsureVisible(17) then EnsureVisible(10); with 15 items, 10 + 8 exceeds 15, so only item 14
    ''' is made visible.
    ''' </summary>
    Private Sub ResetListViewCurrentScroll(ByRef lv As ListView, ByRef topLVI As ListViewItem, ByVal dispItemCt As Integer)
        Try
            ' An item removed since the capture has Index -1, so nothing is scrolled.
            If topLVI.Index >= 0 Then
                If topLVI.Index + dispItemCt > lv.Items.Count Then
                    lv.Items(lv.Items.Count - 1).EnsureVisible()
                Else
                    lv.Items(topLVI.Index + dispItemCt - 1).EnsureVisible()
                    lv.Items(topLVI.Index).EnsureVisible()
                End If

            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the initial status text. In directed mode with a partial selection, it shows the
    ''' selected count against the connected count, for example 3 of 12. A selection equal to all
    ''' connected workstations, an empty selection, non-directed mode, or any exception shows the
    ''' receive-all text.
    ''' </summary>
    Private Sub setInitialStatus()
        Try
            If bIsDirected Then
                Dim nParticipants As Integer = ElviLio.Controls.NordeDorMonitorWksStatus.Instance.getConnectedWorkstations().Count
                If (arrSelected.Count > 0) Then
                    If (arrSelected.Count <> nParticipants) Then
                        Me.lblStatus.Text = String.Format(sRecieveDir, arrSelected.Count, nParticipants)
                    Else
                        Me.lblStatus.Text = sRecievAll
                    End If
                Else
                    Me.lblStatus.Text = sRecievAll
                End If
            Else
                Me.lblStatus.Text = sRecievAll
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Me.lblStatus.Text = sRecievAll
        End Try
        Me.lblStatus.Visible = True
    End Sub

    ''' <summary>
    ''' Removes the head of inQueue and reports through nRemainingQueueCount how many items remain.
    ''' It returns Nothing, with the count left at 0, when the queue is empty or the lock is not
    ''' obtained within NMAXLOCKWAIT; LoopFileDownload treats both cases as nothing to do for now.
    ''' </summary>
    Private Function SynchronizedQueueDequeueObj(ByRef nRemainingQueueCount As Integer) As MonitorEventFileGroup
        Dim Fileobj As MonitorEventFileGroup = Nothing
        Dim Queue As Queue = Nothing
        nRemainingQueueCount = 0

        Dim bGotLock As Boolean = Monitor.TryEnter(_lockQueueObject, NMAXLOCKWAIT)

        If (bGotLock = True) Then
            Try
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueDequeueObj() - Acquired lock on Queue")
                ' Queue.Synchronized wraps inQueue in a thread-safe view, and that wrapper reports
                ' IsSynchronized = True.
                Queue = Collections.Queue.Synchronized(inQueue)
                If ((Queue.IsSynchronized = True) AndAlso (Queue.Count > 0)) Then
                    Fileobj = Queue.Dequeue
                    nRemainingQueueCount = Queue.Count
                ElseIf (Queue.IsSynchronized = False) Then
                    Log.WriteFormatted("frmFileReceive", "SynchronizedQueueDequeueObj() - Could not get a synchronized Queue")
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            Finally
                Monitor.Exit(_lockQueueObject)
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueDequeueObj() - Released lock on Queue")
            End Try
        Else
            Log.WriteFormatted("frmFileReceive", "SynchronizedQueueDequeueObj() - Failed to acquire lock on Queue")
        End If

        Return Fileobj
    End Function

    ''' <summary>
    ''' Returns the synchronized wrapper over inQueue, or Nothing if the lock times out, so callers
    ''' that use the result directly must handle Nothing.
    ''' </summary>
    Private Function SynchronizedQueueGetQueue() As Queue

        Dim Queue As Queue = Nothing

        Dim bGotLock As Boolean = Monitor.TryEnter(_lockQueueObject, NMAXLOCKWAIT)

        If (bGotLock = True) Then
            Try
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueGetQueue() - Acquired lock on Queue")
                Dim syncQueue As Queue = Collections.Queue.Synchronized(inQueue)
                If (syncQueue.IsSynchronized = True) Then
                    Queue = syncQueue
                Else
                    Log.WriteFormatted("frmFileReceive", "SynchronizedQueueGetQueue() - Could not get a synchronized Queue")
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            Finally
                ' The lock is released before the wrapper is returned, so the caller's operations
                ' on it rely on the wrapper's own locking.
                Monitor.Exit(_lockQueueObject)
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueGetQueue() - Released lock on Queue")
            End Try
        Else
            Log.WriteFormatted("frmFileReceive", "SynchronizedQueueGetQueue() - Failed to acquire lock on Queue")
        End If

        Return Queue
    End Function


    ''' <summary>
    ''' Appends a file group under _lockQueueObject. It returns False when the lock is not obtained
    ''' in time or the wrapper is not synchronized; an exception during Enqueue is logged and the
    ''' result stays True.
    ''' </summary>
    Private Function SynchronizedQueueEnqueueObj(ByRef filegroup As MonitorEventFileGroup) As Boolean

        Dim bRet As Boolean = True
        Dim bGotLock As Boolean = Monitor.TryEnter(_lockQueueObject, NMAXLOCKWAIT)

        If (bGotLock = True) Then
            Try
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueEnqueueObj() - Acquired lock on Queue")
                Dim Queue As Queue = Collections.Queue.Synchronized(inQueue)
                If (Queue.IsSynchronized = True) Then
                    Queue.Enqueue(filegroup)
                Else
                    Log.WriteFormatted("frmFileReceive", "SynchronizedQueueEnqueueObj() - Could not get a synchronized Queue")
                    bRet = False
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            Finally
                Monitor.Exit(_lockQueueObject)
                Log.WriteFormatted("frmFileReceive", "SynchronizedQueueEnqueueObj() - Released lock on Queue")
            End Try
        Else
            bRet = False
            Log.WriteFormatted("frmFileReceive", "SynchronizedQueueEnqueueObj() - Failed to acquire lock on Queue")
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Applies a changed name preference: updates the shared flag, retitles the first column, and
    ''' rewrites every row's text through UpdateListViewNames.
    ''' </summary>
    Private Sub UserNamePrefChangedHandler(ByVal UseName As Boolean)
        bUseName = UseName
        Log.WriteFormatted("frmFileReceive", String.Format("UserNamePrefChangedHanlder() - Username preference changed. Show UserName: {0}", UseName.ToString()))

        If (UseName = True) Then
            colUserName.Text = My.Resources.Resources.UserName
        Else
            colUserName.Text = My.Resources.Resources.UserID
        End If

        UpdateListViewNames()
    End Sub

    ''' <summary>
    ''' Refreshes the first column of every row after bUseName changes. ListViewItemWks.ToString
    ''' writes the chosen name into Text, so calling it is what updates the display; plain
    ''' ListViewItem rows are unaffected. If _lockObj cannot be taken in time, the refresh is
    ''' skipped, and all errors are swallowed.
    ''' </summary>
    Private Sub UpdateListViewNames()
        Try
            Dim bGotLock As Boolean = Monitor.TryEnter(_lockObj, NMAXLOCKWAIT)
            If bGotLock Then
                Try
                    For Each item As ListViewItem In lvFilesReceived.Items
                        Try
                            item.ToString()
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                Finally
                    Monitor.Exit(_lockObj)
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' While a request is in progress, the button acts as a cancel: Yes cancels and clears
    ''' everything without sending a new request, and No leaves the request running.
    ''' </summary>
    Private Sub btnRequestFiles_Click(sender As System.Object, e As System.EventArgs) Handles btnRequestFiles.Click
        If (bFileReceiveInProgress = True) Then
            Dim result As DialogResult = MessageBox.Show(My.Resources.Resources.NotAllFilesHaveBeenReceived, My.Resources.Resources.Confirm, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

            If result = DialogResult.No Then
                Return
            Else
                Log.WriteFormatted("frmFileReceive", "The User initiated a cancel on the File Request")
                CancelCurrentRequestAndCleanup()
                Return
            End If
        End If

        SendRequest()
    End Sub

    ''' <summary>
    ''' Starts a request. It saves the message as the new default, sends a MonitorFileTransfer
    ''' carrying the participant size limit, records its UniqueID, marks the request as in progress,
    ''' creates a fresh destination folder, and enlarges the form to show the received-files list.
    ''' </summary>
    Private Sub SendRequest()
        Try

            Dim sFileRequestMessage As String = txtReqMessage.Text
            txtReqMessage.Enabled = False

            ServerCon.Preferences.FileRequestMessage = sFileRequestMessage

            Dim RequestFileMessage As MonitorFileTransfer = New MonitorFileTransfer(sInstructorID, sClassLabName, sFileRequestMessage, _MCR.ParticipantFileTransferSizeLimit)
            gFileRequestID = RequestFileMessage.UniqueID

            ' A directed request with selected workstations goes only to arrSelected; otherwise
            ' Nothing is passed as the target list.
            If (bIsDirected = True) AndAlso (arrSelected.Count > 0) Then
                _MCR.SetFileReceive(RequestFileMessage, arrSelected)
            Else
                _MCR.SetFileReceive(RequestFileMessage, Nothing)
            End If

            If bIsDirected = True AndAlso arrSelected.Count > 0 Then
                Me.lblStatus.Text = String.Format(sMsgFmtgSent_Directed_Pre, arrSelected.Count.ToString())
            Else
                Me.lblStatus.Text = sMsgFmtgSent
            End If

            Me.lblStatus.Visible = True
            Me.btnRequestFiles.Enabled = False
            Me.btnViewFolder.Enabled = True

            bFileReceiveInProgress = True

            Try
                ' The folder name is the cleaned class or lab name plus the current time. If that
                ' folder exists, later attempts append "(2)", "(3)" and so on, because the suffix
                ' is the iteration count plus one; the time is read again on each attempt.
                Dim maxIterations As Integer = 0
                Do
                    If (maxIterations = 0) Then
                        sFolderName = String.Format("{0}-{1}", mdiNORDEDOR.GetCleanAndSaveSafeString(sClassLabNameClean), DateTime.Now.ToString("yyyy-MM-dd hmm tt", System.Globalization.DateTimeFormatInfo.InvariantInfo))
                    Else
                        sFolderName = String.Format("{0}-{1}({2})", mdiNORDEDOR.GetCleanAndSaveSafeString(sClassLabNameClean), DateTime.Now.ToString("yyyy-MM-dd hmm tt", System.Globalization.DateTimeFormatInfo.InvariantInfo), maxIterations + 1)
                    End If

                    sClassDirectory = String.Format("{0}\{1}", sNordeDorDocDir, sFolderName)

                    Log.WriteFormatted("frmFileReceive", String.Format("SendRequest() - The Destination Directory for Received Participant Files: {0}. Iterations: {1}", sClassDirectory, maxIterations.ToString))
                    maxIterations += 1
                Loop While (Directory.Exists(sClassDirectory))

                ' If creation fails, the error is only logged; the request stays in progress and
                ' sClassDirectory still names the folder that was not created.
                System.IO.Directory.CreateDirectory(sClassDirectory)
            Catch ex As Exception
                Log.WriteException(ex)
                Log.WriteFormatted("frmFileReceive", "SendRequest() - Failed to create Destination Directory for Received Participant Files... Giving Up.")
            End Try

            Log.WriteFormatted("frmFileReceive", String.Format("SendRequest() - Successfully sent File Request to Workstations."))

            ' Grows the form by the group box's height so the existing controls keep their size.
            Me.Size = New System.Drawing.Size(Me.Size.Width, Me.Size.Height + szReceivedFiles.Height)
            Me.gbReceivedFiles.Size = szReceivedFiles
            Me.gbReceivedFiles.Visible = True
            Me.MaximizeBox = True
            Me.CenterToParent()

            ' Shows the path relative to My Documents and makes all of the link text clickable; a
            ' click opens sClassDirectory through ShowFolder.
            Me.lnkDownloadDir.Text = String.Format("My Documents\{0}\{1}", My.Resources.Resources.NordeDorDocumentsFolder, sFolderName)
            Me.lnkDownloadDir.LinkArea = New LinkArea(0, lnkDownloadDir.Text.Length)

        Catch ex As Exception
            Log.WriteFormatted("frmFileReceive", "SendRequest() - An error occurred while sending the File Request to Workstations")
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Tells the workstations to stop by sending an empty MonitorFileTransfer with no target list,
    ''' then resets every flag, counter, list and collection. Clearing bFileDownloadInProgress lets
    ''' the download thread leave its loop at its next check, and clearing gFileRequestID makes late
    ''' file groups from the old request fail the ID check in processParticipantFileGroup.
    ''' </summary>
    Private Sub CancelCurrentRequestAndCleanup()
        Try
            Log.WriteFormatted("frmFileReceive", "Cancelling Current Request")
            Dim RequestFileMessage As MonitorFileTransfer = New MonitorFileTransfer()
            _MCR.SetFileReceive(RequestFileMessage, Nothing)

            bFileReceiveInProgress = False
            bFileDownloadInProgress = False
            gFileRequestID = Guid.Empty

            'This line is necessary otherwise the file may be corrupt.
            Threading.Thread.Sleep(201)

            'Cleanup
            nCountWorkstationsConnected = 0
            nCountFilegroupsQueued = 0
            nCountFilegroupsDownloaded = 0

            lblStatus.Visible = False
            lblStatus.Text = sMsgFmtgSent
            txtReqMessage.Enabled = True

            lvFilesReceived.Groups.Clear()
            lvFilesReceived.Items.Clear()
            btnViewFolder.Enabled = False
            btnRequestFiles.Enabled = True

            dictDownloadedFiles.Clear()
            dictWorkstationsQueuedForDownload.Clear()
            dictWorkstations.Clear()

            arrFilePrefix.Clear()

            ' Clears the queue through the synchronized wrapper, then clears the raw queue
            ' directly.
            SynchronizedQueueGetQueue().Clear()
            inQueue.Clear()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the monitor window's MonitorWindowNeedsClosing event. Cleanup runs first, so
    ''' when Close raises FormClosing, bFileReceiveInProgress is already False and the form closes
    ''' without asking the user.
    ''' </summary>
    Private Sub ForceCloseWindow()
        Try
            Log.WriteFormatted("frmFileReceive", "ForceCloseWindow() - You have been called!")
            CancelCurrentRequestAndCleanup()
            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Requests one bundle through _MCR and returns its status code. The bundle's file-group
    ''' objects are deleted only when the code is 0, so a group is released once the bundle carrying
    ''' it has been fetched.
    ''' </summary>
    Private Function DownloadFileBundle(ByVal filebundle As FileBundle) As Integer
        Dim nRet As Integer = _MCR.MCRGetFileBundle(filebundle)

        If (nRet = 0) Then
            Try
                If ((filebundle.FileGroupObjects IsNot Nothing) AndAlso (filebundle.FileGroupObjects.Count > 0)) Then
                    _MCR.MCRDeleteFileGroup(filebundle.FileGroupObjects)
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If

        Return nRet
    End Function

    ''' <summary>
    ''' Adds one file to filebundle, sending full bundles along the way, and returns through ByRef
    ''' whichever bundle is still open. There are three cases. If the whole file fits, it is added
    ''' in one request. If it does not fit, the file is split: it first fills the current bundle,
    ''' then the rest goes out in bundles of at most 51 chunks. If less than one chunk of space is
    ''' left, the bundle is sent, a new one is started, and False is returned so the caller can
    ''' retry the same file.
    ''' </summary>
    Private Function AddFilesToBundleAndDownload(ByRef filebundle As FileBundle, ByRef File As MonitorEventFile, ByRef filegroup As MonitorEventFileGroup) As Boolean
        Dim bRet As Boolean = True

        ' File object size < download limit
        ' File size + bundle size < download limit)
        If ((File.Length + filebundle.nCurrentSize) < nFileDownloadLimit) Then
            filebundle.AddFileChunk(filegroup.DUserID, File.FileName, File.FilePath, File.Location, File.Length, filegroup.WhoID, File.FileID, File.GroupID, 0, Math.Ceiling(File.Length / nFileChunkLimit), File.Length, True)
            'Else - File Size + bundle size >= 5mb
        ElseIf ((nFileChunkLimit + filebundle.nCurrentSize) < nFileDownloadLimit) Then
            Dim nDownloadAvailableSpace As Integer = nFileDownloadLimit - filebundle.nCurrentSize
            Dim nChunksInMemory As Integer = Math.Floor(nDownloadAvailableSpace / nFileChunkLimit)

            Dim nTotalChunks As Integer = Math.Ceiling(File.Length / nFileChunkLimit)
            Dim nRemainingTotalChunks As Integer = nTotalChunks - nChunksInMemory
            Dim nCurrentChunks As Integer = 0

            filebundle.AddFileChunk(filegroup.DUserID, File.FileName, File.FilePath, File.Location, File.Length, filegroup.WhoID, File.FileID, File.GroupID, nCurrentChunks, nChunksInMemory, nChunksInMemory * nFileChunkLimit, False)
            DownloadFileBundle(filebundle)

            ' The sent bundle is replaced; because the parameter is ByRef, the caller continues
            ' with this new bundle.
            filebundle = New FileBundle()

            Dim nDataRemaining As Integer = File.Length - (nChunksInMemory * nFileChunkLimit)
            nCurrentChunks += nChunksInMemory

            ' The remainder fits in one bundle, so it is added as the final piece and the bundle
            ' is left open for the caller to fill further.
            If (nDataRemaining < nFileDownloadLimit) Then
                filebundle.AddFileChunk(filegroup.DUserID, File.FileName, File.FilePath, File.Location, File.Length, filegroup.WhoID, File.FileID, File.GroupID, nCurrentChunks, nRemainingTotalChunks, nDataRemaining, True)
            Else
                Dim nIterateChunks As Integer = nRemainingTotalChunks
                Dim nDataSizeChunks As Integer = nDataRemaining
                ' 51.2 is nFileDownloadLimit divided by nFileChunkLimit. Flooring it gives 51
                ' chunks, or 5,222,400 bytes, the largest whole-chunk bundle under the limit.
                Dim nNewChunksInMemory As Integer = Math.Floor(51.2)
                Dim nNewDataSizeChunks As Integer = nNewChunksInMemory * nFileChunkLimit
                Dim nIterations As Integer = Math.Ceiling(nIterateChunks / nNewChunksInMemory)
                Dim bDownloadLimit As Boolean = False

                ' Each pass sends a full bundle. When the data left drops under the limit, the
                ' next pass is resized to exactly the remaining bytes and flagged last; reaching
                ' zero or below ends the loop.
                For nLoopCtr As Integer = 0 To nIterations

                    filebundle.AddFileChunk(filegroup.DUserID, File.FileName, File.FilePath, File.Location, File.Length, filegroup.WhoID, File.FileID, File.GroupID, nCurrentChunks, nNewChunksInMemory, nNewDataSizeChunks, bDownloadLimit)
                    DownloadFileBundle(filebundle)
                    filebundle = New FileBundle()
                    nDataSizeChunks -= nNewDataSizeChunks
                    nCurrentChunks += nNewChunksInMemory

                    If (nDataSizeChunks <= 0) Then
                        Exit For
                    ElseIf (nDataSizeChunks < nFileDownloadLimit) Then
                        nNewDataSizeChunks = nDataSizeChunks
                        nNewChunksInMemory = Math.Ceiling(nNewDataSizeChunks / nFileChunkLimit)
                        bDownloadLimit = True
                    End If
                Next
            End If
        Else
            ' Not even one chunk fits: the current bundle is sent as it is, and False tells the
            ' caller the file was not added.
            DownloadFileBundle(filebundle)
            filebundle = New FileBundle()
            bRet = False
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Body of the download thread. It drains inQueue, collecting file groups into one bundle while
    ''' the bundle stays under 5 MB, and sends the bundle when the queue was empty at the last
    ''' dequeue, so groups queued together travel in one request. Groups that would overflow the
    ''' bundle go file by file through AddFilesToBundleAndDownload. It exits when
    ''' bFileDownloadInProgress is cleared or the form is disposing, and it sleeps 200 ms between
    ''' passes while the queue is empty.
    ''' </summary>
    Private Sub LoopFileDownload()
        Log.WriteFormatted("frmFileReceive", "LoopFileDownload() - Started File Download Loop")

        bFileDownloadInProgress = True
        bCancelDownload = False
        Dim nRemainingQueueSize As Integer = 0
        ' The first group is taken before the loop, and each pass ends by dequeuing the next one,
        ' so nRemainingQueueSize always describes the queue after removal of the group being
        ' handled.
        Dim filegroup As MonitorEventFileGroup = SynchronizedQueueDequeueObj(nRemainingQueueSize)

        Dim filebundle As FileBundle = New FileBundle()

        While (bFileDownloadInProgress = True) AndAlso (Not Me.Disposing)
            Try
                Dim tempfilebundle As FileBundle = New FileBundle()

                If (Not filegroup Is Nothing) Then
                    ' Example: groups of 1 MB and 2 MB are queued together. The first is dequeued
                    ' with 1 left, so it is added but not sent. The second comes with 0 left, and
                    ' both go out in one 3 MB bundle whose FileGroupObjects hold both groups.
                    If ((filegroup.TotalLength + filebundle.nCurrentSize) < nFileDownloadLimit) Then
                        ' Then add all files to the bundle and clean up queue
                        For Each File As MonitorEventFile In filegroup.Files
                            ' Requests each file whole, starting at chunk 0, with the chunk count
                            ' given as the length divided by the chunk size, plus one.
                            filebundle.AddFileChunk(filegroup.DUserID, File.FileName, File.FilePath, File.Location, File.Length, filegroup.WhoID, File.FileID, File.GroupID, 0, (File.Length / nFileChunkLimit) + 1, File.Length, True)
                        Next
                        filebundle.FileGroupObjects.Add(filegroup)
                    Else
                        For Each File As MonitorEventFile In filegroup.Files
                            ' A False result means the bundle was sent without taking this file,
                            ' so the second call adds the file to the fresh, empty bundle.
                            Dim bRet As Boolean = AddFilesToBundleAndDownload(filebundle, File, filegroup)
                            If (bRet = False) Then
                                AddFilesToBundleAndDownload(filebundle, File, filegroup)
                            End If
                        Next
                        ' The group object rides on whichever bundle is open after the group's
                        ' last file, so DownloadFileBundle deletes the group only together with
                        ' that bundle.
                        filebundle.FileGroupObjects.Add(filegroup)
                    End If

                    ' Bundles stay open while more groups wait in the queue, so those groups are
                    ' batched together.
                    If (filebundle.RequestedChunks.Count > 0) AndAlso (nRemainingQueueSize = 0) Then
                        DownloadFileBundle(filebundle)
                        filebundle = New FileBundle()
                    End If

                    ' Not counted once the request has been cancelled during this pass.
                    If bFileDownloadInProgress Then
                        'Update how many files have been downloaded
                        nCountFilegroupsDownloaded += 1
                    End If

                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            If (bCancelDownload = True) Then
                bFileDownloadInProgress = False
                Log.WriteFormatted("frmFileReceive", "LoopFileDownload() - Cancelling File Download.")
            End If

            filegroup = SynchronizedQueueDequeueObj(nRemainingQueueSize)
            ' Sleeps only when idle, so a backlog is processed without delay.
            If (nRemainingQueueSize = 0) Then
                System.Threading.Thread.Sleep(200)
            End If
        End While

        bFileDownloadInProgress = False
        Log.WriteFormatted("frmFileReceive", "LoopFileDownload() - Exiting File Download Loop")
    End Sub

    ''' <summary>
    ''' Closing goes through frmFileReceive_FormClosing, which may ask for confirmation first.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the shared instance and detaches from the name-preference and monitor-closing events,
    ''' so the closed form no longer receives them.
    ''' </summary>
    Private Sub frmFileReceive_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
        Try
            frmFileReceive.instance = Nothing
            RemoveHandler mdiNORDEDOR.UserNamePreferenceChanged, AddressOf UserNamePrefChangedHandler
            RemoveHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf ForceCloseWindow
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no request running, or with all expected groups downloaded, the dialog closes and
    ''' cleans up without asking. Otherwise the user must confirm, and No cancels the close.
    ''' </summary>
    Private Sub frmFileReceive_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bFileReceiveInProgress = True Then
            Dim bClose As Boolean = False
            Dim res As DialogResult

            ' Non-directed completion needs at least one connected workstation, one queued group
            ' and one downloaded group, with the downloaded count equal to the connected count.
            ' Example: 4 connected, 4 queued and 4 downloaded closes silently, while 4 connected
            ' and 3 downloaded asks first.
            Dim RCRecvComplete As Integer = If((nCountWorkstationsConnected > 0) AndAlso (nCountFilegroupsQueued > 0) AndAlso (nCountFilegroupsDownloaded > 0) AndAlso (bIsDirected = False) AndAlso (nCountWorkstationsConnected = nCountFilegroupsDownloaded), 1, 0)
            ' Directed completion compares only the selection size with the downloaded count.
            Dim DRecvComplete As Integer = If((bIsDirected = True) AndAlso (arrSelected.Count = nCountFilegroupsDownloaded), 1, 0)

            If ((RCRecvComplete = 1) OrElse (DRecvComplete = 1)) Then
                bClose = True
            Else
                res = MessageBox.Show(My.Resources.Resources.ThisActionWillCloseTheFileRequest, My.Resources.Resources.Confirm, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                If (res = Windows.Forms.DialogResult.Yes) Then
                    bClose = True
                ElseIf (res = Windows.Forms.DialogResult.No) Then
                    e.Cancel = True
                End If
            End If

            If bClose = True Then
                Log.WriteFormatted("frmFileReceive", "The User clicked the Close button while File Request was in progress.")
                CancelCurrentRequestAndCleanup()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Else
            Log.WriteFormatted("frmFileReceive", "The User clicked the Close button.")
            CancelCurrentRequestAndCleanup()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Picks the name used in status texts and folder names: the class name first, then the session
    ''' document name when in a session, then the lab name. The clean form is cut to 150 characters
    ''' to bound the folder name's length. The request message defaults to the saved preference, or
    ''' else to a formatted text with the instructor's last and first names, and the poll timer
    ''' starts last.
    ''' </summary>
    Private Sub frmFileReceive_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Not frmMonitor2.Instance Is Nothing Then
            With frmMonitor2.Instance
                If .CLASSNAME.Length > 0 Then
                    sClassLabName = String.Format(My.Resources.Resources.ClassName, .CLASSNAME)
                    sClassLabNameClean = String.Format("{0}", .CLASSNAME)
                Else
                    If ServerCon.InSession AndAlso (ServerCon.SessionDoc.Name.Length > 0) Then
                        sClassLabName = String.Format(My.Resources.Resources.VisionClassName, ServerCon.SessionDoc.Name)
                        sClassLabNameClean = String.Format("{0}", ServerCon.SessionDoc.Name)
                    Else
                        If .LABNAME.Length > 0 Then
                            sClassLabName = String.Format(My.Resources.Resources.LabName, .LABNAME)
                            sClassLabNameClean = String.Format("{0}", .LABNAME)
                        End If
                    End If
                End If
            End With
        End If

        If (sClassLabNameClean.Length > 150) Then
            sClassLabNameClean = sClassLabNameClean.Substring(0, 150)
        End If

        sInstructorID = ServerCon.User.strUserID

        If (ServerCon.Preferences.FileRequestMessage.Length = 0) Then
            Dim fmt As String = My.Resources.Resources.PleaseSubmitYourFilesToUser

            Dim RequestString As String = String.Format(fmt, ServerCon.User.strLastName, ServerCon.User.strFirstName)
            txtReqMessage.Text = RequestString
        Else
            txtReqMessage.Text = ServerCon.Preferences.FileRequestMessage
        End If

        'Start polling the workstations
        tmrPoll.Start()
    End Sub

    ''' <summary>
    ''' Shows how many of the 128 characters remain, for example 28 after 100 characters; past 128,
    ''' the counter is left unchanged.
    ''' </summary>
    Private Sub txtReqMessage_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtReqMessage.TextChanged
        Try
            If (txtReqMessage.Text.Length > 128) Then
                Return
            Else
                lblCount.Text = String.Format(My.Resources.Resources.CharactersRemaining, 128 - txtReqMessage.Text.Length)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a workstation's file group only if a request is in progress, its RequestID matches,
    ''' it holds files, and that workstation has no group queued yet. Under _lockObj, it records the
    ''' workstation as queued, replaces its placeholder row with one "Queued for Download" row per
    ''' file, queues the group, and starts the download thread if none is running.
    ''' </summary>
    Public Sub processParticipantFileGroup(ByVal msg As MCRMessageData)
        If (bFileReceiveInProgress = True) Then
            Dim mefilegroup As MonitorEventFileGroup = msg.oData
            If (mefilegroup.RequestID.Equals(gFileRequestID)) Then
                If (mefilegroup.Count > 0) Then
                    'We need to check what state the FileServer is at.....
                    'Therefore perform a check if Workstations are already in the process of downloading their files for a given DUSERID
                    If Not dictWorkstationsQueuedForDownload.ContainsKey(msg.gFromWho) Then
                        Dim bGotLock As Boolean = Monitor.TryEnter(_lockObj, NMAXLOCKWAIT)
                        If (bGotLock = True) Then
                            Try
                                Log.WriteFormatted("frmFileReceive", "processParticipantFileGroup() - Acquired UI Lock")
                                'Determines on a per DUSERID basis if it is already in the process of downloading a file.
                                dictWorkstationsQueuedForDownload.Add(msg.gFromWho, dictWorkstations(msg.gFromWho).ToString)
                                ' Rows are replaced only when the list already has items; with an
                                ' empty list, the group is still queued but gets no rows.
                                If Me.lvFilesReceived.Items.Count > 0 Then
                                    Dim topLVI As ListViewItem = Nothing
                                    Dim dispItemCt As Integer = 0

                                    GetListViewCurrentScroll(Me.lvFilesReceived, dispItemCt, topLVI)

                                    Dim lvgrp As ListViewGroup = lvFilesReceived.Groups.Item(msg.gFromWho.ToString())
                                    If Not lvgrp Is Nothing Then
                                        '' Set complete header (remove total num of files, remove time)
                                        lvgrp.Header = mefilegroup.DUserID & " - File Upload Confirmed"

                                        Dim sDuserID As String = String.Empty
                                        Dim sFullName As String = String.Empty
                                        ' A group holding only one item holds the poll's
                                        ' placeholder, so the workstation names are copied from it
                                        ' for the new file rows and the placeholder is removed.
                                        If (lvgrp.Items.Count = 1) Then
                                            Dim lvItem As ListViewItemWks = lvgrp.Items(0)
                                            sDuserID = lvItem.WKS.DUSERID
                                            sFullName = lvItem.WKS.FULLNAME

                                            lvgrp.Items.Item(0).Remove()
                                        End If

                                        Me.lvFilesReceived.BeginUpdate()
                                        For Each mefile As MonitorEventFile In mefilegroup.Files
                                            Dim lviItem As New ListViewItemWks(sDuserID, sFullName, mefile.FileName, "Queued for Download")

                                            dictDownloadedFiles.Add(mefile.FileID, mefile.FileName)

                                            '' Poll Message Tag attached to updating the status..
                                            lviItem.Tag = mefile.FileID
                                            ' Name is the item's key, so UpdateFileTooltip and
                                            ' processFileDownloadEvent can find the row by its
                                            ' FileID string. The Guid in Tag also keeps the poll's
                                            ' percentage update, which needs an Integer Tag, away
                                            ' from file rows.
                                            lviItem.Name = mefile.FileID.ToString()
                                            lviItem.Group = lvgrp
                                            lvFilesReceived.Items.Add(lviItem)
                                        Next
                                        If Not topLVI Is Nothing Then
                                            ResetListViewCurrentScroll(lvFilesReceived, topLVI, dispItemCt)
                                        End If

                                        Me.lvFilesReceived.EndUpdate()
                                    End If
                                End If
                                ' A loop still exiting after a cancel is waited for before the
                                ' group is queued, so it cannot dequeue and drop the group.
                                If _FileDownloadThrd IsNot Nothing AndAlso _FileDownloadThrd.IsAlive AndAlso Not bFileDownloadInProgress Then
                                    _FileDownloadThrd.Join()
                                End If
                                ' The group is enqueued before the thread check, so a newly
                                ' started loop finds it on its first dequeue.
                                SynchronizedQueueEnqueueObj(mefilegroup)

                                If _FileDownloadThrd Is Nothing OrElse Not _FileDownloadThrd.IsAlive Then
                                    _FileDownloadThrd = New Thread(AddressOf LoopFileDownload)
                                    _FileDownloadThrd.Name = "Request Files Thread"
                                    ' Set before Start so that events and the Join check above see
                                    ' the download as running at once.
                                    bFileDownloadInProgress = True
                                    _FileDownloadThrd.Start()
                                End If

                                ' Exit Sub still runs the Finally block, so the lock is released.
                                Exit Sub
                            Catch ex As Exception
                                Log.WriteException(ex)
                            Finally
                                Monitor.Exit(_lockObj)
                                Log.WriteFormatted("frmFileReceive", "processParticipantFileGroup() - Released UI Lock")
                            End Try
                        Else
                            Log.WriteFormatted("frmFileReceive", "processParticipantFileGroup() - Could not acquire UI Lock")
                        End If
                    Else
                        'Naive way to dispose of false duplicates
                        Log.WriteFormatted("frmFileReceive", String.Format("processParticipantFileGroup() - The Participant's File Group object is already queued for download. DUSERID: {0}, WHOID: {1}, FILEGROUPID: {2}", dictWorkstations(msg.gFromWho).DUSERID, msg.gFromWho, mefilegroup.GroupID))
                    End If
                Else
                    Log.WriteFormatted("frmFileReceive", String.Format("processParticipantFileGroup() - The Participant's File Group object contains 0 files. DUSERID: {0}, WHOID: {1}, FILEGROUPID: {2}", dictWorkstations(msg.gFromWho).DUSERID, msg.gFromWho.ToString, mefilegroup.GroupID))
                End If
            Else
                Log.WriteFormatted("frmFileReceive", String.Format("processParticipantFileGroup() - The Participant FileRequest ID, {0}, differs from the Moderator's File Request ID, {1}", mefilegroup.RequestID.ToString(), gFileRequestID.ToString()))
            End If
        Else
            Log.WriteFormatted("frmFileReceive", String.Format("processParticipantFileGroup() - Discarding Participant FileGroup object, because the Moderator's not receiving Files at the moment. WHOID: {0}, FILEGROUPID: {1}", msg.gFromWho, CType(msg.oData, MonitorEventFileGroup).GroupID.ToString()))
        End If
    End Sub

    ''' <summary>
    ''' Appends one chunk to the staging file sTempDirectory\FileID, so chunks must arrive in order;
    ''' only chunks whose Location is "ModeratorLocation" are written. On the last chunk, the staged
    ''' file is moved into the request folder as prefix_filename, with another name chosen if that
    ''' one exists. On an IOException the move falls back to a backup folder, and on any other error
    ''' to an altered prefix.
    ''' </summary>
    Public Sub WriteFileChunk(ByRef filedata As MonitorEventFile)
        Try
            Dim FinalFileName As String = ""
            If (filedata.Location.Equals("ModeratorLocation")) Then
                Dim filename As String = String.Format("{0}\{1}", sTempDirectory, filedata.FileID)
                Using fs As FileStream = New FileStream(filename, FileMode.Append, FileAccess.Write)
                    fs.Write(filedata.ChunkData, 0, filedata.ChunkData.Length)
                End Using
                If (filedata.LastChunk = True) Then
                    Dim temp As String = dictWorkstations(filedata.WksID).ToString

                    ' GetFilePrefix returns an empty WksPrefix whose WHOID is Guid.Empty when none
                    ' is registered, so both fallbacks use the workstation's display name.
                    Dim filePrefix As WksPrefix = WksPrefix.GetFilePrefix(filedata.WksID, arrFilePrefix)
                    Dim sSafeFileName As String = String.Empty

                    If Not filePrefix Is Nothing Then
                        If Not filePrefix.WHOID.Equals(Guid.Empty) Then

                            sSafeFileName = filePrefix.ToString()
                        Else
                            sSafeFileName = temp.ToString()
                        End If
                    Else
                        sSafeFileName = temp.ToString()
                    End If
                    sSafeFileName = mdiNORDEDOR.GetCleanAndSaveSafeString(sSafeFileName)

                    Dim sReceivedFileName As String = Path.GetFileName(filedata.FileName)

                    ' Example: prefix "lab01_(1)" and received file "report.docx" give "<request
                    ' folder>\lab01_(1)_report.docx".
                    FinalFileName = String.Format("{0}\{1}_{2}", sClassDirectory, sSafeFileName, sReceivedFileName)
                    Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - Preparing to move the downloaded file to final destination: {0}", FinalFileName))

                    If (File.Exists(FinalFileName) = True) Then
                        Try
                            Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - Detected that a file already exists with the same name. Attempting to find an alternative name for the file: {0}", filedata.FileName))
                            Dim pos As Integer = 0

                            ' Name and extension are split at the last dot, with the dot kept in
                            ' the extension. The search tries "…report0.docx", then
                            ' "…report1.docx" and onward; after trying postfix 100 it stops and
                            ' uses that name.
                            pos = FinalFileName.LastIndexOf(".")
                            If (pos = -1) Then
                                pos = FinalFileName.Length
                            End If
                            Dim namePart As String = FinalFileName.Substring(0, pos)
                            Dim extPart As String = FinalFileName.Substring(pos, FinalFileName.Length - pos)

                            Dim newFile As String = String.Format("{0}{1}{2}", namePart, 0, extPart)
                            Dim prefix As String = "{0}{1}{2}"
                            Dim nPostFix As Integer = 1

                            While (File.Exists(newFile) = True)
                                newFile = String.Format(prefix, namePart, nPostFix, extPart)
                                If (nPostFix > 99) Then
                                    Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - Too many duplicate files found, will overrite file: {0}", newFile))
                                    Exit While
                                End If
                                nPostFix += 1
                            End While

                            If (newFile.Length > 0) Then
                                FinalFileName = newFile
                                Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - Found an alternative name for the file: {0}", FinalFileName))
                                ' The tooltip is the path a double-click opens, so it must follow
                                ' the renamed file; BeginInvoke runs the update on the form's
                                ' thread.
                                InvokeUpdateFileTooltip(filedata.FileID, FinalFileName)
                            End If

                        Catch ex As Exception
                            Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - An error occurred while attempting to find an alternative name for the file: {0}", filedata.FileName))
                            Log.WriteException(ex)
                        End Try
                    End If

                    Try
                        File.Move(filename, FinalFileName)
                    Catch ex As IOException
                        'Disk space error
                        Log.WriteException(ex)

                        ' The backup path is
                        ' CommonApplicationData\NordeDor\FileRequestBackup\<folder name>; the user
                        ' is told about it and the folder is opened.
                        Dim sCopyDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\NordeDor\FileRequestBackup\" & sFolderName

                        'Make it if it doesn't exist
                        Directory.CreateDirectory(sCopyDirectory)

                        Dim FinalCopyFileName As String = String.Format("{0}\{1}_{2}", sCopyDirectory, sSafeFileName, sReceivedFileName)
                        File.Move(filename, FinalCopyFileName)

                        MessageBox.Show(String.Format(My.Resources.Resources.CannotCopyToDocumentsFolder, sCopyDirectory, Environment.NewLine, ex.Message), My.Resources.Resources.NordeDor)
                        Process.Start(sCopyDirectory)
                    Catch ex As Exception
                        Log.WriteFormatted("frmFileReceive", "WriteFileChunk() - An error occurred while attempting to move the downloaded file.")
                        Log.WriteException(ex)

                        Log.WriteFormatted("frmFileReceive", "WriteFileChunk() - Attempting to move the downloaded file with an alternative name.")

                        ' Example: prefix "lab01" becomes "lab01_(0)", and "lab01_(1)" becomes
                        ' "lab01_(1-0)", keeping the closing parenthesis last.
                        Dim AlternateFinalFileName As String = ""
                        If (sSafeFileName.EndsWith(")")) Then
                            AlternateFinalFileName = sSafeFileName.Substring(0, sSafeFileName.Length - 1) + "-0)"
                        Else
                            AlternateFinalFileName = sSafeFileName + "_(0)"
                        End If

                        AlternateFinalFileName = String.Format("{0}\{1}_{2}", sClassDirectory, AlternateFinalFileName, sReceivedFileName)

                        Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - Preparing to move the downloaded file to final destination: {0}", AlternateFinalFileName))
                        Try
                            File.Move(filename, AlternateFinalFileName)
                            InvokeUpdateFileTooltip(filedata.FileID, AlternateFinalFileName)
                        Catch ex1 As Exception
                            Log.WriteFormatted("frmFileReceive", "WriteFileChunk() - 2nd Attempt - An error occurred while attempting to move the downloaded file. Giving up...")
                            Log.WriteException(ex1)
                        End Try
                    End Try
                End If
            End If

        Catch ex As Exception
            ' Errors from writing a chunk, or from the backup move, land here and show the
            ' no-space message.
            Log.WriteFormatted("frmFileReceive", String.Format("WriteFileChunk() - An error occurred while writing a file chunk to the file system. File: {0}, tmpFileName: {1}", filedata.FileName, filedata.FileID.ToString()))
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.Resources.UnableToCopyDownloadedFileNoSpace)
        End Try

    End Sub

    Private Delegate Sub UpdateFileTooltipDelegate(ByVal gFileID As Guid, ByVal sTooltip As String)

    ''' <summary>
    ''' Queues UpdateFileTooltip on the form's UI thread with BeginInvoke and returns without
    ''' waiting for it.
    ''' </summary>
    Private Sub InvokeUpdateFileTooltip(ByVal gFileID As Guid, ByVal sTooltip As String)
        Try
            Dim del As New UpdateFileTooltipDelegate(AddressOf UpdateFileTooltip)
            Me.BeginInvoke(del, New Object() {gFileID, sTooltip})
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the row by its FileID key; Items(key) returns Nothing when no row has that key, so a
    ''' row that has been removed is ignored.
    ''' </summary>
    Private Sub UpdateFileTooltip(ByVal gFileID As Guid, ByVal sTooltip As String)
        Dim lvi As ListViewItem = lvFilesReceived.Items(gFileID.ToString())
        If Not lvi Is Nothing Then
            Me.lvFilesReceived.BeginUpdate()
            lvi.ToolTipText = sTooltip
            Me.lvFilesReceived.EndUpdate()
        End If
    End Sub


    ''' <summary>
    ''' Updates rows from download progress events while the download loop is running. File events
    ''' carry a FileID and update that file's row, and group events update only the workstation
    ''' group's header. The DownloadCompleted_Partial events counted here are what move
    ''' UpdateStatusLabel into progress mode.
    ''' </summary>
    Public Sub processFileDownloadEvent(ByVal data As FileTransferDownloadData)
        If (bFileDownloadInProgress = True) Then
            'Since we know the filegroup, we know where to find it as well.
            Dim bGotLock As Boolean = Monitor.TryEnter(_lockObj, NMAXLOCKWAIT)
            If (bGotLock = True) Then
                Try
                    Log.WriteFormatted("frmFileReceive", "processFileDownloadEvent() - Acquired UI Lock")
                    Dim bFileEvent As Boolean = False
                    Dim evtData As FileTransferDownloadEventAbstract = Nothing

                    If (TypeOf data.data Is FileTransferDownloadFile) Then
                        evtData = data.data
                        bFileEvent = True
                    ElseIf (TypeOf data.data Is FileTransferDownloadFileGroup) Then
                        evtData = data.data
                    End If

                    ' The group is keyed by the WHOID string set when the poll created it, so an
                    ' unknown workstation leaves the list unchanged.
                    Dim lvgrp As ListViewGroup = lvFilesReceived.Groups.Item(evtData.gWksID.ToString())
                    If Not lvgrp Is Nothing Then
                        Dim lvi As ListViewItem = Nothing
                        If (bFileEvent = True) Then
                            lvi = lvFilesReceived.Items.Item(CType(evtData, FileTransferDownloadFile).gFILEID.ToString())
                        End If
                        Dim sDownloadInProgress As String = My.Resources.Resources.DownloadingFile
                        Dim sStatus As String = String.Empty

                        Dim bCancel As Boolean = False
                        Dim sWksDUSERID As String = dictWorkstations(evtData.gWksID).ToString
                        Dim topLVI As ListViewItem = Nothing
                        Dim dispItemCt As Integer = 0

                        GetListViewCurrentScroll(Me.lvFilesReceived, dispItemCt, topLVI)
                        Me.lvFilesReceived.BeginUpdate()

                        Select Case (data.EventType)
                            Case FileTranserDownloadEventType.DownloadStarted
                                '### STARTED ### - Sent once, when the download process is started.
                                sStatus = String.Format(My.Resources.Resources.DowloadStarted, evtData.nFilesCount)
                                lvgrp.Header = String.Format("{0} - {1}", sWksDUSERID, sStatus)
                            Case FileTranserDownloadEventType.DownloadCancelled
                                '### CANCELLED ### - Sent once, when the download process is cancelled.
                                sStatus = My.Resources.Resources.DownloadCancelled
                                lvgrp.Header = String.Format("{0} - {1}", sWksDUSERID, sStatus)
                            Case FileTranserDownloadEventType.DownloadCompleted_Partial
                                '### CLOSE ### - Sent once, when the download is complete.
                                sStatus = String.Format(My.Resources.Resources.DownloadCompletedPartial, evtData.nFilesCount)
                                lvgrp.Header = String.Format("{0} - {1}", sWksDUSERID, sStatus)

                                'Update how many files have been queued.
                                nCountFilegroupsQueued += 1

                            Case FileTranserDownloadEventType.FileCreate
                                'Do nothing, this event is not processed.
                            Case FileTranserDownloadEventType.FileChunk
                                'Update the download percentage of the file.
                                If Not lvi Is Nothing Then
                                    Dim nPercent As Double = 0
                                    ' Example: 7 of 9 chunks gives 0.777…, which rounds to 0.78
                                    ' and is shown as 78.
                                    nPercent = CType(evtData, FileTransferDownloadFile).nFileChunksDownloaded / CType(evtData, FileTransferDownloadFile).nFileChunkCount
                                    nPercent = 100 * Math.Round(nPercent, 2)
                                    ' SubItems(2) is the status column.
                                    lvi.SubItems.Item(2).Text = String.Format(sDownloadInProgress, nPercent)

                                End If

                            Case FileTranserDownloadEventType.FileClose
                                '### CLOSE ### - Sent once, when the download is complete.
                                If Not lvi Is Nothing Then
                                    lvi.SubItems.Item(2).Text = My.Resources.Resources.DownloadComplete
                                    Dim sFileGroupID As String = CType(evtData, FileTransferDownloadFile).gFileGroupID.ToString.Substring(0, 8)
                                    Dim sFinalFileName As String = Path.GetFileName(CType(evtData, FileTransferDownloadFile).sFileName)

                                    ' Builds the expected destination path from the workstation
                                    ' prefix and the file name so the row can be opened by
                                    ' double-click; WriteFileChunk replaces this tooltip if it
                                    ' picks another name.
                                    Dim filePrefix As WksPrefix = WksPrefix.GetFilePrefix(evtData.gWksID, arrFilePrefix)
                                    Dim sSafeFileName As String = String.Empty

                                    If Not filePrefix Is Nothing Then
                                        If Not filePrefix.WHOID.Equals(Guid.Empty) Then
                                            sSafeFileName = filePrefix.ToString
                                        Else
                                            sSafeFileName = sWksDUSERID.ToString
                                        End If
                                    Else
                                        sSafeFileName = sWksDUSERID.ToString
                                    End If
                                    sSafeFileName = mdiNORDEDOR.GetCleanString(sSafeFileName)

                                    Dim sTmpFilename As String = String.Format("{0}\{1}_{2}", sClassDirectory, sSafeFileName, sFinalFileName)
                                    lvi.ToolTipText = sTmpFilename

                                End If
                        End Select
                        If Not topLVI Is Nothing Then
                            ResetListViewCurrentScroll(Me.lvFilesReceived, topLVI, dispItemCt)
                        End If
                        Me.lvFilesReceived.EndUpdate()
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                Finally
                    Monitor.Exit(_lockObj)
                    Log.WriteFormatted("frmFileReceive", "processFileDownloadEvent() - Released UI Lock")
                End Try
            Else
                Log.WriteFormatted("frmFileReceive", "processFileDownloadEvent() - Could not acquire UI Lock")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a sweep: the last poll's connected IDs become candidates for disconnection, and the
    ''' connected list is emptied for this poll.
    ''' </summary>
    Public Sub PrepConnectedList()
        Try
            If (arrConnectedWks Is Nothing) Then
                arrConnectedWks = New List(Of Guid)
            End If

            If (arrDisConnectedWks Is Nothing) Then
                arrDisConnectedWks = New List(Of Guid)
            End If

            'Prep third array
            arrDisConnectedWks.AddRange(arrConnectedWks.ToArray())
            arrConnectedWks.Clear()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records an ID seen in this poll and withdraws it as a disconnection candidate.
    ''' </summary>
    Public Sub AddConnectedWks(ByVal gWhoID As Guid)
        Try
            'If the workstation is present on the disconnected list it is removed
            If (arrDisConnectedWks.Contains(gWhoID) = True) Then
                arrDisConnectedWks.Remove(gWhoID)
            End If

            'Put every connected workstation ID in here
            arrConnectedWks.Add(gWhoID)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each candidate still marked disconnected, removes its list group, its rows and its
    ''' dictionary entry. Workstations that have already queued files are skipped, because their
    ''' rows must stay to show download progress.
    ''' </summary>
    Public Sub ClearDisconnectedWks()
        Dim arrTmp As List(Of ListViewItem) = New List(Of ListViewItem)

        For Each id As Guid In arrDisConnectedWks
            If (dictWorkstationsQueuedForDownload.ContainsKey(id) = False) Then
                Dim lvgrp As ListViewGroup = lvFilesReceived.Groups.Item(id.ToString())
                If Not lvgrp Is Nothing Then
                    Try
                        ' Rows are copied out first, because removing items while enumerating
                        ' lvgrp.Items would change the collection being enumerated.
                        For Each lvi As ListViewItem In lvgrp.Items
                            arrTmp.Add(lvi)
                        Next

                        For Each lvi As ListViewItem In arrTmp
                            lvFilesReceived.Items.Remove(lvi)
                        Next
                        arrTmp.Clear()

                        lvFilesReceived.Groups.Remove(lvgrp)

                        Log.WriteFormatted("frmFileReceive", String.Format("A Workstation has disconnected... Removing from the File Transfer list. WHOID: {0} - DUSERID: {1}", id.ToString(), dictWorkstations(id).DUSERID))

                        dictWorkstations.Remove(id)
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Timer-driven refresh while a request is in progress. It fetches active workstations from
    ''' _MCR, adds a group with a placeholder row for each new one, applies renames, shows each
    ''' workstation's upload percentage, and removes groups of workstations no longer listed.
    ''' Workstations that have already queued files are left alone. If _lockObj is busy, the refresh
    ''' is skipped until the next tick.
    ''' </summary>
    Private Sub RetrieveActiveWorkstations()
        If (bFileReceiveInProgress = True) Then
            Dim ds As DataSet = New DataSet()

            Dim nRet As Integer = _MCR.GetActiveWks(ds)
            If (nRet = 0) Then
                'Prep the Connected List object, to facilitate cleanup of the Recipients list.
                PrepConnectedList()

                If (ds.Tables.Count > 0) Then
                    Dim bGotLock As Boolean = Monitor.TryEnter(_lockObj, NMAXLOCKWAIT)
                    If (bGotLock = True) Then
                        Try
                            Log.WriteFormatted("frmFileReceive", "RetrieveActiveWorkstations() - Acquired UI Lock")

                            Dim topLVI As ListViewItem = Nothing
                            Dim dispItemCt As Integer = 0

                            GetListViewCurrentScroll(Me.lvFilesReceived, dispItemCt, topLVI)
                            Me.lvFilesReceived.BeginUpdate()

                            nCountWorkstationsConnected = ds.Tables(0).Rows.Count

                            For Each row As DataRowView In ds.Tables(0).DefaultView
                                Dim WhoID As Guid = New Guid(row("WHOID").ToString())

                                ' In directed mode, only selected WHOIDs are tracked, and other
                                ' rows are skipped entirely.
                                If ((bIsDirected = False) Or (arrSelected.Contains(WhoID))) Then
                                    AddConnectedWks(WhoID)
                                    If Not dictWorkstationsQueuedForDownload.ContainsKey(WhoID) Then
                                        Dim nVersionNumber As Integer = 0
                                        Dim sVersionNumber As String = String.Empty

                                        Dim sDUserID As String = row("DUSERID").ToString()
                                        Dim sFullName As String = row("FULLNAME").ToString()


                                        If (row.DataView.Table.Columns.Contains("VERSION")) Then
                                            sVersionNumber = row("VERSION").ToString()
                                            ' The version is parsed into one integer with two
                                            ' digits per part; a missing VERSION column leaves 0,
                                            ' which is treated as not supporting transfers.
                                            nVersionNumber = GetVersionNumber(sVersionNumber)
                                        End If

                                        Dim bVersionSupportsFileTransfer As Boolean = False

                                        '5.03.0000 is the first version with File Transfer
                                        If (nVersionNumber >= 5030000) Then
                                            bVersionSupportsFileTransfer = True
                                        Else
                                            Log.WriteFormatted("frmFileReceive", String.Format("RetrieveActiveWorkstations() - The Workstation is using an older version of NordeDor which does not support this feature: WHOID: {0}, DUSERID: {1}, VERSION: {2}", WhoID.ToString(), sDUserID, sVersionNumber))
                                        End If

                                        If Not dictWorkstations.ContainsKey(WhoID) Then
                                            Dim wks As WorkstationName = New WorkstationName(sDUserID, sFullName)
                                            dictWorkstations.Add(WhoID, wks)

                                            WksPrefix.GenerateFilePreFix(WhoID, wks.ToString, arrFilePrefix)

                                            ' The group key is the WHOID string, which
                                            ' processParticipantFileGroup,
                                            ' processFileDownloadEvent and ClearDisconnectedWks
                                            ' use to find the group.
                                            Dim grp As ListViewGroup = New ListViewGroup(WhoID.ToString(), sDUserID)
                                            grp.Tag = WhoID

                                            Dim lvi As ListViewItemWks = New ListViewItemWks(wks, "", My.Resources.Resources.RequestSent)
                                            If bVersionSupportsFileTransfer = False Then
                                                lvi.SubItems.Item(2).Text = String.Format(My.Resources.Resources.FileUploadNotSupportedOldWks, sVersionNumber)
                                            End If


                                            Dim index As Integer = lvFilesReceived.Groups.Add(grp)
                                            ' The placeholder's Tag holds the last percentage
                                            ' shown, as an Integer; 0 matches the initial "request
                                            ' sent" text.
                                            lvi.Tag = 0

                                            lvi.Group = grp
                                            lvFilesReceived.Items.Add(lvi)

                                        ElseIf dictWorkstations.ContainsKey(WhoID) AndAlso Not dictWorkstationsQueuedForDownload.ContainsKey(WhoID) Then
                                            'Override the entry because the dictionary is keyed on WhoID
                                            Try
                                                ' The entry is rewritten only when both DUSERID and
                                                ' full name differ, ignoring case; the prefix is
                                                ' regenerated so that files saved later use the new
                                                ' name.
                                                If Not sDUserID.Equals(dictWorkstations(WhoID).DUSERID, StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                                Not sFullName.Equals(dictWorkstations(WhoID).FULLNAME, StringComparison.InvariantCultureIgnoreCase) Then
                                                    Log.WriteFormatted("frmFileReceive", String.Format("RetrieveActiveWorkstations() - Detected a name change of a DLAB Workstation. Old Values: DuserID: {0} - FullName: {1}, New Values: DuserID: {2} - FullName: {3}", dictWorkstations(WhoID).DUSERID, dictWorkstations(WhoID).FULLNAME, sDUserID, sFullName))

                                                    'Update values
                                                    Dim wksUpdate As WorkstationName = New WorkstationName(sDUserID, sFullName)
                                                    dictWorkstations(WhoID) = wksUpdate

                                                    WksPrefix.GenerateFilePreFix(WhoID, wksUpdate.ToString, arrFilePrefix)

                                                    Dim grp As ListViewGroup = lvFilesReceived.Groups.Item(WhoID.ToString())
                                                    If (grp.Items.Count > 0) Then
                                                        Dim lvi As ListViewItemWks = grp.Items.Item(0)
                                                        lvi.WKS = wksUpdate
                                                        ' ToString writes the current display name into the
                                                        ' row text.
                                                        lvi.ToString()
                                                    End If

                                                End If
                                            Catch ex As Exception
                                                Log.WriteException(ex)
                                            End Try
                                        End If

                                        If (bVersionSupportsFileTransfer = True) Then
                                            ' FILEPERCENT maps to a status: -1 is cancelled, 0 is
                                            ' sent, 1–100 is uploading with the percentage, and
                                            ' any other value is all uploaded. The row changes
                                            ' only when the value differs from the one stored in
                                            ' Tag.
                                            Dim filePercent As Integer = Convert.ToInt32(row("FILEPERCENT").ToString())
                                            Dim grp As ListViewGroup = lvFilesReceived.Groups.Item(WhoID.ToString())

                                            If (grp.Items.Count > 0) Then
                                                Dim lvi As ListViewItemWks = grp.Items.Item(0)

                                                ' Only the placeholder has an Integer Tag; file rows
                                                ' carry a Guid, so their status is never overwritten
                                                ' here.
                                                If (TypeOf lvi.Tag Is Integer) Then
                                                    If (Convert.ToInt32(lvi.Tag) <> filePercent) Then
                                                        Dim sMsgProcessing As String = String.Empty

                                                        If (filePercent = -1) Then
                                                            'Cancelled
                                                            sMsgProcessing = My.Resources.Resources.ParticipantCancelledFileRequest
                                                        ElseIf (filePercent = 0) Then
                                                            'Message Sent.
                                                            sMsgProcessing = My.Resources.Resources.RequestSent
                                                        ElseIf (filePercent >= 1) AndAlso (filePercent <= 100) Then
                                                            'Updating.....
                                                            sMsgProcessing = My.Resources.Resources.UploadingFiles
                                                        Else
                                                            sMsgProcessing = My.Resources.Resources.AllFilesUploaded
                                                        End If

                                                        Dim sMsg As String = String.Format(sMsgProcessing, filePercent)

                                                        If (lvi.SubItems.Item(2).Text.Equals(sMsg) = False) Then
                                                            lvi.SubItems.Item(2).Text = sMsg
                                                        End If
                                                        lvi.Tag = filePercent
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            Next

                            If Not topLVI Is Nothing Then
                                ResetListViewCurrentScroll(Me.lvFilesReceived, topLVI, dispItemCt)
                            End If

                            'Clean up the groups of the disconnected workstations on the listview
                            ClearDisconnectedWks()
                            Me.lvFilesReceived.EndUpdate()
                        Catch ex As Exception
                            Log.WriteException(ex)
                        Finally
                            Monitor.Exit(_lockObj)
                            Log.WriteFormatted("frmFileReceive", "RetrieveActiveWorkstations() - Released UI Lock")
                        End Try
                    Else
                        Log.WriteFormatted("frmFileReceive", "RetrieveActiveWorkstations() - Could not acquire UI Lock")
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Packs a dotted version into one integer by multiplying by 100 for each of the first four
    ''' parts. Example: "5.03.0000.0" gives 5, 503, 50300, then 5030000. Fewer than four parts, a
    ''' non-numeric part or an overflow raises an error, which is logged and gives 0; a null or
    ''' empty string also gives 0.
    ''' </summary>
    Private Function GetVersionNumber(ByVal stringVersion As String) As Integer
        Dim nVersion As Integer = 0

        If Not String.IsNullOrEmpty(stringVersion) Then
            Try
                Dim sVersion() As String = stringVersion.Split(New Char() {"."c})
                Dim Ctr As Integer = 0

                While Ctr <= 3
                    nVersion *= 100
                    nVersion += Convert.ToInt32(sVersion(Ctr))
                    Ctr += 1
                End While

            Catch ex As Exception
                Log.WriteFormatted("frmFileReceive", "An error occurred while calculating a workstation version number. Nothing to worry about...")
                Log.WriteException(ex)
                nVersion = 0
            End Try
        End If
        Return nVersion
    End Function

    Private Sub tmrPoll_Tick(sender As System.Object, e As System.EventArgs) Handles tmrPoll.Tick
        'Read all the workstations that are connected to the Session and update their file upload status.
        'Update the UI with the status of the Workstations
        RetrieveActiveWorkstations()
        'The status update must be done after the socket communication
        UpdateStatusLabel()
    End Sub

    ''' <summary>
    ''' Shows the "sent" text until some workstation has finished uploading, then shows downloaded
    ''' against expected, for example 2 of 5. Expected is the selection size in directed mode, or
    ''' otherwise the connected count. The progress text is assigned only when it has changed.
    ''' </summary>
    Private Sub UpdateStatusLabel()
        If (bFileReceiveInProgress = True) Then
            If (nCountFilegroupsQueued = 0) Then
                If Not (lblStatus.Text.Equals(sMsgFmtgSent)) Then
                    If (bIsDirected = True) AndAlso (arrSelected.Count > 0) Then
                        lblStatus.Text = String.Format(sMsgFmtgSent_Directed, arrSelected.Count, nCountWorkstationsConnected)
                    Else
                        lblStatus.Text = sMsgFmtgSent
                    End If
                End If
            ElseIf (nCountFilegroupsQueued > 0) Then
                Dim sMsg As String = String.Empty

                If (bIsDirected = True) AndAlso (arrSelected.Count > 0) Then
                    sMsg = String.Format(sMsgFmtReceived, nCountFilegroupsDownloaded, arrSelected.Count)
                Else
                    sMsg = String.Format(sMsgFmtReceived, nCountFilegroupsDownloaded, nCountWorkstationsConnected)
                End If

                If Not lblStatus.Text.Equals(sMsg) Then
                    lblStatus.Text = sMsg
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column currently sorted; its Tag records the direction just applied, "&gt;" for ascending
    ''' and "&lt;" for descending.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader

    ''' <summary>
    ''' Clicking the sorted column again flips the direction, and clicking another column starts
    ''' ascending. Each click installs a new comparer and re-sorts the list.
    ''' </summary>
    Private Sub lvFilesReceived_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvFilesReceived.ColumnClick
        Dim new_sorting_column As ColumnHeader = Me.lvFilesReceived.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder


        If (m_SortingColumn Is Nothing) Then
            'New column. Sort ascending
            sort_order = Windows.Forms.SortOrder.Ascending
        ElseIf (new_sorting_column.Equals(m_SortingColumn)) Then
            'Check Tag
            If ((Not (m_SortingColumn.Tag) Is Nothing) AndAlso (m_SortingColumn.Tag.ToString() = ">")) Then
                'Sort descending
                sort_order = Windows.Forms.SortOrder.Descending
            Else
                'Sort ascending
                sort_order = Windows.Forms.SortOrder.Ascending
            End If
        Else
            'New column. Sort ascending
            sort_order = Windows.Forms.SortOrder.Ascending
        End If
        m_SortingColumn = new_sorting_column
        If (sort_order = Windows.Forms.SortOrder.Ascending) Then
            m_SortingColumn.Tag = ">"
        Else
            m_SortingColumn.Tag = "<"
        End If
        Me.lvFilesReceived.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)
        Me.lvFilesReceived.Sort()
    End Sub


    ''' <summary>
    ''' Opens the double-clicked file through the shell, using the row's tooltip as its path.
    ''' Blocked types are not launched, and the user gets a message to open the file manually; a
    ''' missing file is silently ignored.
    ''' </summary>
    Private Sub lvFilesReceived_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFilesReceived.MouseDoubleClick
        If Me.lvFilesReceived.SelectedItems.Count = 1 Then
            Dim toolTip As String = Me.lvFilesReceived.SelectedItems(0).ToolTipText
            If Not String.IsNullOrEmpty(toolTip) Then
                If Not FileIsExecutableType(toolTip) Then
                    Try
                        Log.WriteFormatted("frmFileReceive", String.Format("lvFilesReceived_MouseDoubleClick - Launching file: {0}", toolTip))
                        If File.Exists(toolTip) Then
                            Process.Start(toolTip)
                        End If
                    Catch ex As Exception
                        Log.WriteException(ex)
                        If ex.Message.ToLower().Contains("no application is associated with the specified file") Then
                            MessageBox.Show(My.Resources.Resources.UnableToLaunchTheFileNoApp, My.Resources.Resources.FileRequest, MessageBoxButtons.OK)
                        Else
                            MessageBox.Show(My.Resources.Resources.UnableToLaunchTheFileLocateManually, My.Resources.Resources.FileRequest, MessageBoxButtons.OK)
                        End If
                    End Try
                Else
                    Log.WriteFormatted("frmFileReceive", String.Format("lvFilesReceived_MouseDoubleClick - The file, {0}, is unacceptable and must be manually launched by the user.", toolTip))
                    MessageBox.Show(My.Resources.Resources.UnableToLaunchTheFileLocateManually, My.Resources.Resources.FileRequest, MessageBoxButtons.OK)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Example: "setup.EXE. " is trimmed to "setup.EXE" and matches ".exe", so it is blocked, while
    ''' "notes.txt" is not. A null or empty path returns False.
    ''' </summary>
    Private Function FileIsExecutableType(ByVal filepath As String) As Boolean
        Dim bRet As Boolean = False
        If Not String.IsNullOrEmpty(filepath) Then
            ' Windows program, installer, shortcut and script types are blocked, without regard to
            ' case; Windows ignores trailing dots and spaces in a name, so they are trimmed first.
            ' Any other extension is opened with its associated program.
            Dim blocked As String() = {".exe", ".com", ".bat", ".cmd", ".pif", ".scr", ".cpl", ".msc", ".hta", ".lnk", ".url", ".scf", ".settingcontent-ms", _
                ".js", ".jse", ".vbs", ".vbe", ".vb", ".wsf", ".wsh", ".wsc", ".ws", ".sct", ".ps1", ".psm1", ".psd1", ".ps1xml", ".psc1", _
                ".py", ".pyw", ".pyc", ".pyz", ".pyzw", ".jar", ".chm", ".hlp", ".reg", ".inf", ".ins", ".isp", ".shb", ".shs", ".gadget", ".diagcab", _
                ".msi", ".msp", ".mst", ".msu", ".application", ".appref-ms", ".xbap", ".appx", ".appxbundle", ".msix", ".msixbundle", ".appinstaller"}
            Dim sName As String = filepath.TrimEnd("."c, " "c)
            Dim bExecutable As Boolean = blocked.Any(Function(ext) sName.EndsWith(ext, StringComparison.OrdinalIgnoreCase))

            bRet = bExecutable = True
        End If
        Return bRet
    End Function

    Private Sub lvFilesReceived_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFilesReceived.SelectedIndexChanged

        'Needs this event for the tooltip...

    End Sub

    Private Sub btnViewFolder_Click(sender As System.Object, e As System.EventArgs) Handles btnViewFolder.Click
        ShowFolder()
    End Sub

    Private Sub lnkDownloadDir_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDownloadDir.LinkClicked
        ShowFolder()
    End Sub

    ''' <summary>
    ''' Opens the request folder in the shell only when it exists, so nothing happens before a
    ''' request has created it.
    ''' </summary>
    Private Sub ShowFolder()
        Try
            If (Directory.Exists(sClassDirectory) = True) Then
                Log.WriteFormatted("File Request", "Preparing to show the Download Folder to User")
                Process.Start(sClassDirectory)
                Log.WriteFormatted("File Request", "Showed the Download Folder to User")
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Comparer installed as the list's ListViewItemSorter. Values are compared as numbers when
    ''' both parse as numbers, otherwise as dates when both parse as dates, otherwise as
    ''' culture-aware strings; a row without the column compares as empty text. Example: "9" sorts
    ''' before "10" numerically, though "10" comes first as text. Descending order negates the
    ''' result.
    ''' </summary>
    Public Class ListViewComparer
        Implements System.Collections.IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As System.Windows.Forms.SortOrder

        Public Sub New(ByVal column_number As Integer, ByVal sort_order As System.Windows.Forms.SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub


        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

            Dim string_x As String
            If (item_x.SubItems.Count <= m_ColumnNumber) Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If

            Dim string_y As String
            If (item_y.SubItems.Count <= m_ColumnNumber) Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If
            Dim result As Integer = 0
            If (IsNumeric(string_x) And IsNumeric(string_y)) Then
                result = Val(string_x).CompareTo(Val(string_y))
            ElseIf (IsDate(string_x) And IsDate(string_y)) Then
                result = Date.Parse(string_x).CompareTo(Date.Parse(string_y))
            Else
                result = String.Compare(string_x, string_y)
            End If

            If m_SortOrder = System.Windows.Forms.SortOrder.Descending Then
                result *= -1
            End If

            Return result

        End Function
    End Class

    ''' <summary>
    ''' List view with double buffering turned on, which reduces flicker while rows are updated on
    ''' each poll.
    ''' </summary>
    Public Class DoubleBufferedListView
        Inherits ListView

        Public Sub New()
            MyBase.New()
            Me.DoubleBuffered = True
        End Sub

    End Class 'DoubleBufferedListView

    ''' <summary>
    ''' Row tied to a workstation: column 0 shows the full name or DUSERID according to bUseName,
    ''' column 1 the file path, and column 2 the status that the poll and the download events
    ''' update.
    ''' </summary>
    Public Class ListViewItemWks
        Inherits ListViewItem

        Public WKS As WorkstationName

        Public Sub New(ByVal sDuserID As String, ByVal sFullName As String, ByVal sFilePath As String, ByVal sStatus As String)
            Me.New(New WorkstationName(sDuserID, sFullName), sFilePath, sStatus)
        End Sub

        Public Sub New(ByVal wks As WorkstationName, ByVal sFilePath As String, ByVal sStatus As String)
            MyBase.New(wks.DUSERID)
            Me.WKS = wks
            If (bUseName = True) Then
                Me.Text = wks.FULLNAME
            Else
                Me.Text = wks.DUSERID
            End If

            Me.SubItems.Add(New ListViewItem.ListViewSubItem(Me, sFilePath))
            Me.SubItems.Add(New ListViewItem.ListViewSubItem(Me, sStatus))
        End Sub

        ''' <summary>
        ''' Also writes the chosen name into Text, which is how UpdateListViewNames refreshes rows.
        ''' </summary>
        Public Overrides Function ToString() As String
            If (bUseName = True) Then
                Me.Text = WKS.FULLNAME
                Return WKS.FULLNAME
            Else
                Me.Text = WKS.DUSERID
                Return WKS.DUSERID
            End If
        End Function
    End Class 'ListViewItemWks

    ''' <summary>
    ''' Holds a workstation's DUSERID and full name. ToString returns one of them according to
    ''' bUseName, and that string is stored in dictWorkstationsQueuedForDownload and seeds file-name
    ''' prefixes.
    ''' </summary>
    Public Class WorkstationName
        Public DUSERID As String = String.Empty
        Public FULLNAME As String = String.Empty

        Public Sub New(ByVal sDuserID As String, ByVal sFullName As String)
            DUSERID = sDuserID
            FULLNAME = sFullName
        End Sub

        Public Overrides Function ToString() As String
            If (bUseName = True) Then
                Return FULLNAME
            Else
                Return DUSERID
            End If
        End Function
    End Class


    ''' <summary>
    ''' Unique per-workstation prefix for saved file names: the name alone, or name "_(n)" when
    ''' another workstation already renders the same prefix. The default constructor yields an empty
    ''' WHOID, which GetFilePrefix uses to mean "not found".
    ''' </summary>
    Private Class WksPrefix
        Private _gWHOID As Guid = Guid.Empty
        Private _sDUSERID As String = String.Empty
        Private _nOccuranceID As Integer = 0
        Public Shared sPrefixFormatString As String = "{0}_({1})"

        Public Sub New()
            'NO-OP
        End Sub

        Public Sub New(ByVal gWhoID As Guid, ByVal sDUserID As String, ByVal nOccuranceID As Integer)
            _gWHOID = gWhoID
            _sDUSERID = sDUserID
            _nOccuranceID = nOccuranceID
        End Sub

        Public ReadOnly Property WHOID As Guid
            Get
                Return _gWHOID
            End Get
        End Property

        ''' <summary>
        ''' Example: DUSERID "lab01" with occurrence 2 renders as "lab01_(2)".
        ''' </summary>
        Public Overrides Function ToString() As String
            If _nOccuranceID > 0 Then
                Return String.Format(sPrefixFormatString, _sDUSERID, _nOccuranceID)
            Else
                Return _sDUSERID
            End If
        End Function

        ''' <summary>
        ''' Replaces any entry for gWhoID. It then adds one with occurrence 0 if no other entry
        ''' renders the same text, and otherwise counts up until "name_(n)" is unused. Example: two
        ''' workstations named "lab01" get "lab01" and "lab01_(1)". ByRef lets a newly created list
        ''' reach the caller.
        ''' </summary>
        Public Shared Sub GenerateFilePreFix(ByVal gWhoID As Guid, ByVal sDUserID As String, ByRef arr As ArrayList)
            Try
                Dim nOccuranceID As Integer = 0
                If arr Is Nothing Then
                    arr = New ArrayList()
                End If

                Try
                    Dim tempPrefix As WksPrefix = Nothing
                    For Each prefix As WksPrefix In arr
                        If prefix.WHOID.Equals(gWhoID) Then
                            tempPrefix = prefix
                            Exit For
                        End If
                    Next
                    If (tempPrefix IsNot Nothing) Then
                        arr.Remove(tempPrefix)
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

                If Not ContainsPrefix(arr, sDUserID) Then
                    arr.Add(New WksPrefix(gWhoID, sDUserID, nOccuranceID))
                Else
                    Dim sPrefix As String = String.Empty
                    Do
                        nOccuranceID += 1
                        sPrefix = String.Format(sPrefixFormatString, sDUserID, nOccuranceID)
                    Loop While ContainsPrefix(arr, sPrefix)
                    arr.Add(New WksPrefix(gWhoID, sDUserID, nOccuranceID))
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Compares rendered prefixes with case-sensitive ordinal equality, so "Lab01" and "lab01"
        ''' count as different.
        ''' </summary>
        Private Shared Function ContainsPrefix(ByVal arr As ArrayList, ByVal sPrefix As String) As Boolean
            For Each p As WksPrefix In arr
                If p.ToString().Equals(sPrefix) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the entry for gWhoID, or a new empty WksPrefix whose WHOID is Guid.Empty when
        ''' none matches or the list cannot be read.
        ''' </summary>
        Public Shared Function GetFilePrefix(ByVal gWhoID As Guid, ByRef arr As ArrayList) As WksPrefix
            Dim result As New WksPrefix()
            Try

                For Each pf As WksPrefix In arr
                    If pf.WHOID.Equals(gWhoID) Then
                        result = pf
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            Return result
        End Function

    End Class

End Class

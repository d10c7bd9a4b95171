' A file-sending dialog: the user queues local files, picks a destination folder, and the files
' are sent as one group to the selected or connected workstations. Files picked in the add dialog
' go into the shared TransferQueue and into parallel rows and delete buttons in lvOutbox. On
' transmit, the queue is copied into MFG and sent on a background thread, while msgTimer polls the
' shared counters on the UI thread to drive the progress bar and per-row status. The shared
' instance is set on load and cleared on close, and mdiNORDEDOR close events are routed to the
' cancel button.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Monitor
Imports System.IO
Imports System.Windows.Forms.ListViewItem
Imports System.ComponentModel

Public Class frmFileTransfer
    Dim userTotal As Integer = 1
    ''' <summary>
    ''' Group that is handed to MCRSendFileGroup; StartFileTransfer fills it from TransferQueue.
    ''' </summary>
    Dim MFG As New MonitorEventFileGroup
    Dim _MCR As MCRClass = Nothing
    Dim _ARRLSTWHO As ArrayList = Nothing
    Dim _DIRECTEDTRANSFER As Boolean = False
    Dim DestLoc As String = "Desktop"
    ''' <summary>
    ''' Progress counters are shared between the upload thread call and msgTimer_Tick, which reads
    ''' them on the UI thread.
    ''' </summary>
    Dim nSentBytes As Int64 = 0
    Dim nLastSentBytes As Int64 = 1
    Dim nFileCount As Integer = 0
    Dim nSentFileCount As Integer = 0
    Dim nLastSentFileIndex As Integer = 0
    ''' <summary>
    ''' Starts at 1 and stays at 1 for groups of 1024 bytes or less, so the timer's percentage never
    ''' divides by zero.
    ''' </summary>
    Dim nTotalKBytes As Int64 = 1
    Dim bCancelled As Boolean = False
    Dim sTransmittedWorkstations As String = My.Resources.velravex.AllWorkstations
    ''' <summary>
    ''' A file is accepted only if its length is strictly below this value, so a file exactly this
    ''' long is rejected as too large.
    ''' </summary>
    Dim nMaxFileLen As Integer = 52428801
    Dim strTransferDir As String = My.Resources.velravex.SendFilesToSomeWks
    Shared m_Instance As frmFileTransfer = Nothing
    ''' <summary>
    ''' Row n of lvOutbox.Items, button n of lvOutbox.Controls and entry n of this list must stay in
    ''' the same order, because the check and delete handlers address all three by one index. Load
    ''' replaces it, so a queue from an earlier form is dropped.
    ''' </summary>
    Public Shared TransferQueue As New ArrayList

    ''' <summary>
    ''' All SHARED FileTransfer components.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As frmFileTransfer
        Get
            ' Set in Load and cleared in Closing, so this is Nothing whenever no transfer form is
            ' open.
            Return m_Instance
        End Get
    End Property


    ''' <summary>
    ''' Manages public access to SHARED TransferQueue array list.
    ''' This structure is populated outside the class within the
    ''' object selector.
    ''' </summary>
    Public ReadOnly Property TransmitedItems As ArrayList
        Get
            Return TransferQueue
        End Get
    End Property

    ''' <summary>
    ''' The list of recipients is kept only for a directed transfer; otherwise arrList is ignored
    ''' and recipients are taken from the monitor window at send time.
    ''' </summary>
    Public Sub New(ByRef MCR As MCRClass, ByVal isDirected As Boolean, ByVal arrList As ArrayList)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _MCR = MCR
        If isDirected Then
            _DIRECTEDTRANSFER = isDirected
            _ARRLSTWHO = arrList
        End If
        setStatusMessage()

    End Sub

    Private Sub frmFileTransfer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_Instance = Me
            ' Replacing the shared list here keeps rows added to a new form from being matched
            ' against indexes from a previous form's queue.
            TransferQueue = New ArrayList
            rbLocDesktop.Checked = True
            txtCustomLoc.Enabled = False
            btnBrowse.Enabled = False
            ' The form starts shortened by the progress panel's height; StartFileTransfer adds the
            ' same height back when sending begins.
            Me.Size = New Size(Me.Size.Width, Me.Size.Height - pnlProgress.Size.Height)

            'populate custom file location from DB
            If ServerCon.Preferences IsNot Nothing Then
                txtCustomLoc.Text = ServerCon.Preferences.FileTransferLocation
            End If
            setStatusMessage()
            ' Both MDI events funnel into closewindow, which clicks Cancel, so closing the session
            ' cancels a running transfer the same way the user would.
            AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
            AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmFileTransfer_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            ' The MDI form outlives this dialog; without removing these handlers it would keep the
            ' closed form referenced and still call closewindow on it.
            RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
            RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow

            Owner = Nothing

            m_Instance = Nothing

        Catch ex As Exception

            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFile.Click
        Try
            Dim fileDialog As New OpenFileDialog
            fileDialog.Multiselect = True
            ' The dialog result is not checked; if the user cancels, FileNames is empty and the
            ' loop adds nothing.
            fileDialog.ShowDialog()
            Dim MsgEx_Files As String = String.Empty
            Dim MsgEx_MaxSize As String = String.Empty
            Dim MsgEx_FileIneligible As String = String.Empty
            For Each strFileName As String In fileDialog.FileNames
                If Not String.IsNullOrEmpty(strFileName) Then
                    Dim fiFileInfo As New FileInfo(strFileName)
                    ' Empty files and files at or above nMaxFileLen skip the queue and are
                    ' reported in the warning built after the loop.
                    If (fiFileInfo.Length > 0 AndAlso fiFileInfo.Length < nMaxFileLen) Then
                        Dim strLVName As String = mdiNORDEDOR.GetCleanString(fiFileInfo.Name)
                        Dim meFileInfo As New MonitorEventFile(strLVName, fiFileInfo.FullName, "Desktop", fiFileInfo.Length)
                        Dim bAlreadyInList As Boolean = False
                        ' Duplicates are detected by FilePath, so the same file chosen twice is
                        ' listed once and reported in the warning.
                        For Each MF As MonitorEventFile In TransferQueue
                            If meFileInfo.FilePath = MF.FilePath Then
                                bAlreadyInList = True
                                Exit For
                            End If
                        Next
                        If Not bAlreadyInList Then
                            'begin add new file to list
                            Dim newLW As New ListViewItem("")
                            newLW.SubItems.Add(meFileInfo.ToString())
                            newLW.SubItems.Add(String.Empty)
                            lvOutbox.SmallImageList.Images.Add(meFileInfo.FileIcon)
                            ' Each file's icon is appended to the shared image list, so the new
                            ' row uses the last image index.
                            newLW.ImageIndex = lvOutbox.SmallImageList.Images.Count - 1
                            lvOutbox.Items.Add(newLW)
                            Dim btnDelete As New Button
                            btnDelete.Name = String.Format("Button {0}", lvOutbox.Items.Count)
                            btnDelete.Text = ""
                            btnDelete.FlatStyle = Windows.Forms.FlatStyle.Flat
                            btnDelete.Image = My.Resources.delete16
                            btnDelete.Size = New Size(16, 16)
                            ' Adding the button raises lvOutbox_ControlAdded, which positions it
                            ' beside the row and wires btn_Click.
                            lvOutbox.Controls.Add(btnDelete)

                            TransferQueue.Add(meFileInfo)
                            gbDestination.Enabled = True
                            btnTransmit.Enabled = True
                        Else
                            'collect the names of files that are already in the list
                            If Not String.IsNullOrEmpty(MsgEx_Files) Then
                                ' Names are appended until the text reaches 150 characters; then
                                ' "..." is added once and later names are skipped because the
                                ' length check fails. Example: 140 characters plus ", report.pdf"
                                ' gives 152, then "..." gives 155, and no further name is added.
                                If MsgEx_Files.Length < 150 Then
                                    MsgEx_Files = MsgEx_Files & ", " & fiFileInfo.Name
                                    If MsgEx_Files.Length >= 150 Then
                                        MsgEx_Files = MsgEx_Files & "..."
                                    End If
                                End If
                            Else
                                MsgEx_Files = fiFileInfo.Name
                            End If
                        End If
                    Else
                        ' Only two failure kinds reach here: too large, or zero length.
                        If fiFileInfo.Length >= nMaxFileLen Then
                            If Not String.IsNullOrEmpty(MsgEx_MaxSize) Then
                                If MsgEx_MaxSize.Length < 150 Then
                                    MsgEx_MaxSize = MsgEx_MaxSize & ", " & fiFileInfo.Name
                                    If MsgEx_MaxSize.Length >= 150 Then
                                        MsgEx_MaxSize = MsgEx_MaxSize & "..."
                                    End If
                                End If
                            Else
                                MsgEx_MaxSize = fiFileInfo.Name
                            End If
                        ElseIf fiFileInfo.Length <= 0 Then
                            If Not String.IsNullOrEmpty(MsgEx_FileIneligible) Then
                                If MsgEx_FileIneligible.Length < 150 Then
                                    MsgEx_FileIneligible = MsgEx_FileIneligible & ", " & fiFileInfo.Name
                                    If MsgEx_FileIneligible.Length >= 150 Then
                                        MsgEx_FileIneligible = MsgEx_FileIneligible & "..."
                                    End If
                                End If
                            Else
                                MsgEx_FileIneligible = fiFileInfo.Name
                            End If
                        End If
                    End If

                End If
            Next

            ' The three lists are merged into one warning, each under its own heading, so a
            ' multi-file selection produces at most one message box.
            Dim MsgEx As String = String.Empty
            If Not String.IsNullOrEmpty(MsgEx_Files) Then
                MsgEx = MsgEx & My.Resources.velravex.ErrorFilesAlreadyOnList & Environment.NewLine
                MsgEx = MsgEx & MsgEx_Files & Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(MsgEx_MaxSize) Then
                MsgEx = MsgEx & My.Resources.velravex.ErrorMaxFileSizeExceeded & Environment.NewLine
                MsgEx = MsgEx & MsgEx_MaxSize & Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(MsgEx_FileIneligible) Then
                MsgEx = MsgEx & My.Resources.velravex.ErrorFileIneligible & Environment.NewLine
                MsgEx = MsgEx & MsgEx_FileIneligible & Environment.NewLine
            End If

            If Not String.IsNullOrEmpty(MsgEx) Then
                MessageBox.Show(Me, MsgEx, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub btnTransmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransmit.Click
        Try
            If rbLocCustom.Checked Then
                ' Trim(" ") removes only spaces, so a path made only of spaces is refused but one
                ' containing tabs is not.
                If txtCustomLoc.Text.Trim(" ") = String.Empty Then
                    MessageBox.Show(Me, My.Resources.velravex.InvalidCustomPath, My.Resources.velravex.InvalidPath, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtCustomLoc.Focus()
                    Return
                End If
            End If

            'desktop and my documents locations are tracked by the radio buttons
            If rbLocCustom.Checked Then
                If txtCustomLoc.Text <> String.Empty Then
                    If txtCustomLoc.Text.Trim(" ") <> String.Empty Then
                        ' A custom path overrides whatever the radio handlers left in DestLoc, so
                        ' the custom case does not depend on the order in which they fire.
                        DestLoc = txtCustomLoc.Text.ToString()
                    End If
                End If
            End If

            If DestLoc = String.Empty Then
                DestLoc = "Desktop"
            End If
            'update client and server side variables with preferred location for next file transfer
            For Each MF As MonitorEventFile In TransferQueue
                MF.Location = DestLoc
            Next
            ' Only a custom path is stored in the preferences; choosing Desktop or My Documents
            ' leaves the saved custom location unchanged.
            If ServerCon.Preferences IsNot Nothing AndAlso rbLocCustom.Checked Then
                ServerCon.Preferences.FileTransferLocation = txtCustomLoc.Text
            End If
            ' Disabled before starting so a second click cannot start another transfer.
            btnTransmit.Enabled = False
            StartFileTransfer()

        Catch ex As Exception

            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so this runs when the button is cleared as
    ''' well as when it is set.
    ''' </summary>
    Private Sub rbLocDesktop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocDesktop.CheckedChanged
        DestLoc = "Desktop"
    End Sub

    Private Sub rbLocMyDocs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocMyDocs.CheckedChanged
        DestLoc = "My Documents"
    End Sub

    Private Sub rbLocCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocCustom.CheckedChanged
        Try
            If rbLocCustom.Checked Then
                txtCustomLoc.Enabled = True
                If txtCustomLoc.Text.Length = 0 Then
                    ' Seeds an empty custom path with the drive root so the text box is never
                    ' blank while enabled.
                    txtCustomLoc.Text = "C:\"
                End If
                btnBrowse.Enabled = True
            Else
                txtCustomLoc.Enabled = False
                btnBrowse.Enabled = False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim FolderBrowser As New FolderBrowserDialog
        Try
            FolderBrowser.ShowDialog()
            ' A cancelled browse leaves SelectedPath empty, which keeps the current text.
            If FolderBrowser.SelectedPath <> String.Empty Then
                txtCustomLoc.Text = FolderBrowser.SelectedPath.ToString()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clears the visible rows and raises the flag; the next timer tick marks the transfer
        ' cancelled and stops the timer.
        ResetVariables()
        bCancelled = True
    End Sub

    Private Sub msgTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msgTimer.Tick
        Try
            Dim current_percent As Integer
            If (nTotalKBytes > 0) Then
                ' Percent is 100 × sent / total, clamped to 0..100 before assignment because the
                ' progress bar rejects out-of-range values. Example: nSentBytes 512 and
                ' nTotalKBytes 1024 give 50.
                current_percent = CInt((100 * (nSentBytes / nTotalKBytes)))
                If ((0 <= current_percent) AndAlso (current_percent <= 100)) Then
                    pbTransfer.Value = current_percent
                Else
                    If (current_percent < 0) Then
                        pbTransfer.Value = 0
                    Else
                        pbTransfer.Value = 100
                    End If
                End If
            Else
                pbTransfer.Value = 100
            End If

            'update Transfer count of total files transmitted so far.
            Dim totalKB As Double = nTotalKBytes / 1024R
            Dim bytesSent As Double = nSentBytes / 1024R

            ' Both values are raised to at least 0.01 so the label never shows an empty number.
            If (totalKB < 0.01) Then
                totalKB = 0.01
            End If
            If (bytesSent < 0.01) Then
                bytesSent = 0.01
            End If

            ' The "####.##" format drops a leading zero below 1, so a "0" is prefixed: 0.5 formats
            ' as ".5" and is shown as "0.5".
            Dim strTotalKB As String = IIf(((1.0 < totalKB)), totalKB.ToString("####.##"), ("0" & totalKB.ToString("####.##")))
            Dim strBytesSent As String = IIf(((1.0 < bytesSent)), bytesSent.ToString("####.##"), ("0" & bytesSent.ToString("####.##")))

            ' The file number is shown 1-based, and the last argument before the workstation text
            ' is the bytes sent since the previous tick.
            lblTransferCount.Text = String.Format(My.Resources.velravex.SubmittingFilesPartialToWks, nSentFileCount + 1, nFileCount, strBytesSent, strTotalKB, nSentBytes - nLastSentBytes, sTransmittedWorkstations)
            'update individual FileTransfer item's status and percent complete
            Try
                ' Rows between the last reported index and the current count are marked Submitted
                ' once, then the row being sent is marked Submitting. When every file is done,
                ' nSentFileCount equals the row count, and the resulting index error is swallowed
                ' by the inner Catch.
                If (nLastSentFileIndex < nSentFileCount) Then
                    For current_idx As Integer = nLastSentFileIndex To (nSentFileCount - 1)
                        lvOutbox.Items(current_idx).SubItems.Item(2).Text = My.Resources.velravex.Submitted
                    Next
                    nLastSentFileIndex = nSentFileCount
                End If
                If (0 <= nSentFileCount) Then
                    lvOutbox.Items(nSentFileCount).SubItems.Item(2).Text = My.Resources.velravex.Submitting
                End If
            Catch ex As Exception

            End Try

            nLastSentBytes = nSentBytes
            ' Completion is judged by file count, not bytes; all rows are then forced to Submitted
            ' and Cancel becomes Close.
            If (nSentFileCount = nFileCount) Then
                msgTimer.[Stop]()
                lblTransferCount.Text = String.Format(My.Resources.velravex.SubmissionSuccessfulToWks, nFileCount, strBytesSent, sTransmittedWorkstations)
                For Each item As ListViewItem In lvOutbox.Items
                    item.SubItems.Item(2).Text = My.Resources.velravex.Submitted
                Next
                pbTransfer.Value = 100
                btnCancel.Text = My.Resources.Resources.Close
            End If

            If bCancelled Then
                msgTimer.[Stop]()
                lblTransferCount.Text = My.Resources.velravex.SubmissionCancelled
                For Each item As ListViewItem In lvOutbox.Items
                    item.SubItems.Item(2).Text = My.Resources.velravex.Cancelled
                Next
                btnCancel.Text = My.Resources.Resources.Close
            End If
        Catch ex As Exception

            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub setStatusMessage()
        Try
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                Dim nSelectedUsers As Integer = NordeDorMonitorWksStatus.Instance.getSelectedUsers.Count
                Dim nTotalUsers As Integer = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations.Count
                ' A partial selection shows "n of m" through strTransferDir; no selection or a
                ' full selection both fall back to the all-workstations text. Example: 3 of 10
                ' selected formats with 3 and 10, while 10 of 10 shows SendFileAll.
                If nSelectedUsers > 0 AndAlso Not nSelectedUsers = nTotalUsers Then
                    lblStatus.Text = String.Format(strTransferDir, nSelectedUsers, nTotalUsers)
                Else
                    lblStatus.Text = My.Resources.SendFileAll
                End If
            Else
                lblStatus.Text = My.Resources.SendFileAll
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            lblStatus.Text = My.Resources.SendFileAll
        End Try
    End Sub

    Private Sub closewindow()
        ' PerformClick reuses the cancel path instead of duplicating its logic.
        btnCancel.PerformClick()
    End Sub

    Friend Sub ResetVariables()
        Try
            ' Only the list view rows are cleared; TransferQueue and the delete buttons are left
            ' as they are.
            lvOutbox.Items.Clear()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the upload thread started by StartFileTransfer, so anything that touches the UI must
    ''' go through ShowTransferError.
    ''' </summary>
    Private Sub ExecuteFileTransfer()
        Dim errorcode As Integer = 0

        Try
            Dim lstMonitoredUsers As ArrayList = Nothing

            ' A supplied recipient list is used only when it holds exactly one entry; any other
            ' case asks the monitor window for the current selection.
            If _DIRECTEDTRANSFER AndAlso _ARRLSTWHO IsNot Nothing AndAlso _ARRLSTWHO.Count = 1 Then
                lstMonitoredUsers = _ARRLSTWHO
            Else
                lstMonitoredUsers = frmMonitor2.Instance.InvokeEvaluateSelectedUsers()
            End If

            If lstMonitoredUsers IsNot Nothing AndAlso lstMonitoredUsers.Count > 0 Then
                sTransmittedWorkstations = String.Format(My.Resources.velravex.Workstations, lstMonitoredUsers.Count.ToString())
            Else
                sTransmittedWorkstations = My.Resources.velravex.AllWorkstations
            End If
            nFileCount = MFG.Count
            If MFG.TotalLength > 1024 Then
                ' Example: a total of 4096 bytes sets nTotalKBytes to 4.
                nTotalKBytes = MFG.TotalLength / 1024R
            End If
            ' nSentBytes, nSentFileCount and bCancelled are the same fields msgTimer_Tick reads on
            ' the UI thread to report progress and cancellation.
            errorcode = _MCR.MCRSendFileGroup(MFG, lstMonitoredUsers, nSentBytes, nSentFileCount, bCancelled, 2, Guid.Empty)
            If Not (errorcode = 0) Then
                ShowTransferError(errorcode)
            End If
        Catch ex As Exception
            errorcode = Errors.ERR_MCR_DO_FILETRANSFER_EX
            Log.WriteException(ex, errorcode)
            ShowTransferError(errorcode)
        End Try
    End Sub

    Private Sub ShowTransferError(ByVal errorcode As Integer)
        ' When called from the upload thread, the call is re-posted to the UI thread; Invoke
        ' raises InvalidOperationException if the form has no window handle, which is logged
        ' instead of thrown.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Action(Of Integer)(AddressOf ShowTransferError), errorcode)
            Catch ex As InvalidOperationException
                Log.WriteException(ex)
            End Try
            Return
        End If
        MessageBox.Show(Me, String.Format(My.Resources.velravex.ErrorDuringFileTransfer, errorcode), My.Resources.NordeDor, MessageBoxButtons.OK)
        ' After the error box the form's DialogResult is set to OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub StartFileTransfer()
        Try
            ' The queue is copied into MFG at send time, so rows removed beforehand are not sent.
            For Each mf As MonitorEventFile In TransferQueue
                MFG.Add(mf)
            Next
            If MFG.Count > 0 Then
                lblTransferCount.Text = String.Format(My.Resources.velravex.SubmittingFilesPartial, nSentFileCount, nFileCount, sTransmittedWorkstations)
                ' Restores the height removed in Load so the progress panel becomes visible.
                Me.Size = New Size(Me.Size.Width, Me.Size.Height + pnlProgress.Size.Height)
                pnlProgress.Visible = True
                btnAddFile.Enabled = False
                ' lvOutbox.Controls holds only the delete buttons; they are disabled so the queue
                ' cannot change while the upload thread reads MFG.
                For Each btn As Button In lvOutbox.Controls
                    btn.Enabled = False
                Next
                gbDestination.Enabled = False
                ' The timer is started before the thread so progress polling is running when
                ' sending begins.
                msgTimer.Start()

                Dim FileUploadThread As New Threading.ThreadStart(AddressOf ExecuteFileTransfer)
                Dim UpThread As New Threading.Thread(FileUploadThread)
                UpThread.Name = "File Transfer Upload Thread"
                ' BelowNormal priority keeps the upload from starving the UI thread that repaints
                ' progress.
                UpThread.Priority = Threading.ThreadPriority.BelowNormal
                UpThread.Start()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub lvOutbox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvOutbox.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                ' e.Index addresses TransferQueue directly, which relies on rows and queue entries
                ' sharing one order.
                DirectCast(TransferQueue(e.Index), MonitorEventFile).Instruction = 1
            Else
                DirectCast(TransferQueue(e.Index), MonitorEventFile).Instruction = 0
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub lvOutbox_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles lvOutbox.ControlAdded
        RecalcControls()
        ' Every control added to lvOutbox gets btn_Click, which removes the row identified by the
        ' control's Tag.
        AddHandler e.Control.Click, AddressOf btn_Click
    End Sub

    Private Sub lvOutbox_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvOutbox.ColumnWidthChanged
        'user's changed ColumnWidth
        Try
            Select Case e.ColumnIndex
                Case 0
                    ' Each column is capped at a maximum width. Setting Width raises this event
                    ' again, but the value is then at the cap, so the handler does nothing the
                    ' second time.
                    If lvOutbox.Columns(e.ColumnIndex).Width > 72 Then
                        lvOutbox.Columns(e.ColumnIndex).Width = 72
                    End If
                Case 1
                    If lvOutbox.Columns(e.ColumnIndex).Width > 232 Then
                        lvOutbox.Columns(e.ColumnIndex).Width = 232
                    End If
                Case 2
                    If lvOutbox.Columns(e.ColumnIndex).Width > 81 Then
                        lvOutbox.Columns(2).Width = 81
                    End If
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub lvOutbox_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles lvOutbox.ControlRemoved
        RecalcControls()
        ' Recalculation re-tags the remaining buttons so their indexes match the rows after a
        ' removal.
        RemoveHandler e.Control.Click, AddressOf btn_Click
    End Sub

    Private Sub RecalcControls()
        Dim idx As Integer
        Try
            If lvOutbox.Controls.Count > 0 Then

                For idx = 0 To lvOutbox.Controls.Count - 1
                    ' Button idx is placed on row idx, just inside the right edge of the second
                    ' column. Rows whose top is 17 or less are hidden off-screen, and Tag is
                    ' refreshed to idx each time. Any exception, such as a button without a
                    ' matching row, ends the loop silently.
                    If lvOutbox.Items(idx).Bounds.Y > 17 Then
                        lvOutbox.Controls(idx).Location = New Point(lvOutbox.Columns(0).Width + lvOutbox.Columns(1).Width - 17, lvOutbox.Items(idx).Bounds.Y)
                        lvOutbox.Controls(idx).Visible = True
                    Else
                        lvOutbox.Controls(idx).Location = New Point(-17, -17)
                        lvOutbox.Controls(idx).Visible = False
                    End If
                    lvOutbox.Controls(idx).Tag = idx
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lvOutbox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles lvOutbox.DrawItem
        ' Repositioning on every item draw keeps the buttons aligned with their rows while the
        ' list scrolls or columns resize.
        RecalcControls()
        e.DrawDefault = True
    End Sub

    Private Sub lvOutbox_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs) Handles lvOutbox.ChangeUICues

    End Sub

    Private Sub lvOutbox_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvOutbox.DrawSubItem
        e.DrawDefault = True
    End Sub

    Private Sub lvOutbox_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles lvOutbox.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim btn As Button = CType(sender, Button)
            ' Tag is the row index set by RecalcControls; the queue entry, row and button are
            ' removed at that same index to keep the three lists parallel. Removing the button
            ' raises ControlRemoved, which re-tags the rest. Example: deleting index 1 of 3
            ' renumbers the former button 2 as 1.
            If Not btn.Tag Is Nothing Then
                TransferQueue.RemoveAt(btn.Tag)
                lvOutbox.Items.Remove(lvOutbox.Items.Item(btn.Tag))
                lvOutbox.Controls.RemoveAt(btn.Tag)
                ' With no rows left, destination and transmit are disabled again until a file is
                ' added.
                If lvOutbox.Items.Count = 0 Then
                    gbDestination.Enabled = False
                    btnTransmit.Enabled = False
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
End Class

' Runs an RS session with one workstation at a time, plus the attention controls used from the
' view-screen window. User actions (HandleRealtimeScreenshotClick, HandleBtnRSStop, HandleBtnRC)
' send start, stop and RC commands through _MCR2 and mark the request as pending. Incoming
' messages go to the processRS* handlers: processRSStart turns the pending request into the active
' one and starts the keep-alive thread, processRSFrame passes frames to the frmRCReceiver window,
' and missed keep-alives or timeouts lead to restart preparation. The keep-alive thread, the
' message handlers and the UI thread all read session state through GetRSState under RSStateLock.
' KillRSMode ends a session, refreshes the workstation's thumbnail and can also close the receiver
' window.
Imports System.Threading
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Imports NordeDor.Common.Interfaces
Imports NordeDor.Common.MonitorTypes
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.CustomProgressBar
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.UI.My.Resources
Imports Newtonsoft.Json

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Detail row of the workstation last requested for RS. SetRSPending sets it only when the
    ''' lookup returns exactly one row.
    ''' </summary>
    Public RSCurrentWks As NordeDorMonitorWksStatus.WksStatus
    Private thrdRSKeepAlive As Thread

    Friend WithEvents timerInitTimeout As System.Windows.Forms.Timer
    Public retCode As Integer
    Friend WithEvents mnuURLFilter As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' State of the block button as the rest of the form last set it.
    ''' </summary>
    Public CurrentButtonState As ZalvaTro.BlockButtonState
    Public nInitCountDown As Integer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents viewer As NordeDor.ElviLio.Monitor.ImageViewer
    Friend WithEvents WKS_NAME As System.Windows.Forms.ColumnHeader
    Friend WithEvents WKS_STATE As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents DESCRIPTION As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctxMnuItem As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAttention As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBlock As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDetail As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpenURL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents tmrAutoRefresh As System.Windows.Forms.Timer
    Friend WithEvents pnlThumbnailViewer As System.Windows.Forms.Panel
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpenApps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCloseApps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShutdown As System.Windows.Forms.MenuItem
    Friend WithEvents detailTimer As System.Windows.Forms.Timer
    Friend WithEvents pbInitialize As System.Windows.Forms.ProgressBar
    Friend WithEvents lblInitializing As System.Windows.Forms.Label
    Friend WithEvents tmrInitialize As System.Windows.Forms.Timer
    Friend WithEvents pnlInit As System.Windows.Forms.Panel
    Friend WithEvents mnuDirectSend As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDirectRequest As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Private WithEvents _MCR2 As MCRClass
    Private currentView As ViewType
    Private _dLabID As Integer
    Private _dLabName As String
    Private _dClassID As Guid
    Private _dClassName As String
    ''' <summary>
    ''' Workstation table read by GetRSModeWksName. Each row is matched by its WHOID column.
    ''' </summary>
    Private _wksCache As DataTable
    Private _dteFormDeActivated As Date
    Public sLabOwner As String
    Public sClassOwner As String
    Public sLabOwnerFN As String
    Public sClassOwnerFN As String
    Public pollCount As Integer
    Public mcPoll As ElviLio.DPoll
    ''' <summary>
    ''' Milliseconds, so 15 seconds. The 60000 below is 60 seconds.
    ''' </summary>
    Private Const TIME_INTERVAL_AUTOREFRESH_FORMACTIVATE As Double = 15000.0
    Private Const TIME_INTERVAL_AUTOREFRESH As Double = 60000.0
    Private lastChatState As Integer
    Public AllowExtraSetWindow As Boolean
    Public FeatureManager As New MonitorFeatureManager
    ''' <summary>
    ''' Lock flags from the last attention plan. They are reapplied when attention is toggled on
    ''' from the view screen and are also the default in the attention dialog.
    ''' </summary>
    Private LastAttentionFlag As Integer
    Private LastBrowseFlag As Integer
    Private LastAppPlan As String
    Private LastURLPlan As String
    Private GlobalAppBlockPlan As ProgramBlockPolicy
    Private GlobalURLPlan As UrlWhitelistPolicy
    Private AttentionIsGlobal As Boolean
    Private AppBlockIsGlobal As Boolean
    Private URLPlanIsGlobal As Boolean

    ''' <summary>
    ''' Where this monitor session's poll results are saved (empty until the first save).
    ''' </summary>
    Public SavePollLocation As String = String.Empty
    Private ReturnThumbnailErrorReceived As Boolean = False

    ''' <summary>
    ''' Gives an empty string instead of Nothing when no class is set, so callers can use the result
    ''' without a null check.
    ''' </summary>
    Public ReadOnly Property CLASSNAME As String
        Get
            Return If(_dClassName, String.Empty)
        End Get
    End Property

    Public ReadOnly Property LABNAME As String
        Get
            Return If(_dLabName, String.Empty)
        End Get
    End Property

    Public ReadOnly Property DCLASSID As Guid
        Get
            Return _dClassID
        End Get
    End Property

    ''' <summary>
    ''' Guid.Empty when there is no message connection object.
    ''' </summary>
    Public ReadOnly Property MCRID As Guid
        Get
            Return If(_MCR2 Is Nothing, Guid.Empty, _MCR2.MCRID)
        End Get
    End Property

    ''' <summary>
    ''' Workstations are named by their description when the teacher does not show user names.
    ''' </summary>
    Public ReadOnly Property ShowWorkstationDescription As Boolean
        Get
            Return Not ServerCon.Preferences.StatusUseNames
        End Get
    End Property

    ''' <summary>
    ''' Lays the thumbnails out again and redraws them (and their progress marks).
    ''' </summary>
    Public Sub ManualResize()
        ' The panel lays out first, then the viewer repaints. Refreshing before layout would paint
        ' the old positions.
        pnlThumbnailViewer.PerformLayout()
        viewer.Refresh()
    End Sub
    Public SharedAppBlockPlans As List(Of ProgramBlockPolicy)
    Public SharedUrlPlans As List(Of UrlWhitelistPolicy)
    Private bWksListisActive As Boolean
    Public b_ExternallyStopped As Boolean
    Public b_ReturnedThumbnailErrorOccurred As Boolean
    Private str_PollSaveLocation As String
    Public Event ChangedUseNamePref As ChangedUseNamePrefEventHandler
    Public Event MonitorWindowNeedsClosing As MonitorWindowNeedsClosingEventHandler
    Public Event OpenApplicationsSubItemsChanged As OpenApplicationsSubItemsChangedEventHandler
    Public Event AttentionAppliedToViewScreenedWorkstation As AttentionAppliedToViewScreenedWorkstationEventHandler
    Private n_lastValue As Integer
    Private n_lastUpdate As Integer
    Private Const MINCOUNTDOWN_VAL As Integer = 90
    Private Const MINCOUNTDOWN_LAST_UPDATE_VAL As Integer = 15
    Private dt_LastNag As Date
    Private b_NagShown As Boolean
    Private Const AdHocUserWks As String = "Ad-hoc User Workstation"
    Private Const LabWks As String = "Lab Workstation"
    Private Const OneToOneUserWks As String = "1 to 1 User Workstation"
    Private b_OutdatedFeatureWarning As Boolean
    Public Event AsyncReturn As AsyncReturnDelegate
    Public AsyncThread As Thread
    Private AsyncQueue As New Queue(Of AsyncCallObj)
    Private KillAsync As Boolean
    Private bDualChatHandled As Boolean

    Private ReadOnly Property nRSKeepAliveThreshold As Int32
        Get
            Return Me.___nRSKeepAliveThresh
        End Get
    End Property

    ''' <summary>
    ''' Guid comparison with Nothing matches Guid.Empty, so this returns the active workstation's id
    ''' when one is set and Guid.Empty otherwise.
    ''' </summary>
    Public ReadOnly Property ViewScreenWorkstationID As Guid
        Get
            If (Not (Me.RSModeWksId = Nothing)) Then
                Return Me.RSModeWksId
            End If

            Return Guid.Empty
        End Get
    End Property

    ''' <summary>
    ''' Starts, switches or re-shows an RS session for the selected workstations, where arr holds
    ''' WksStatus rows. It returns the code of the last start or stop message sent, and 0 when
    ''' nothing was sent.
    ''' </summary>
    Private Function HandleRealtimeScreenshotClick(ByRef arr As ArrayList) As Integer
        Dim out As Integer = 0

        ' Viewing a screen is refused during a screen broadcast. Nothing is sent.
        If InScreenBroadcast Then
            MessageBox.Show(Me, mwoodsmall.CurrentlyBroadcastingScreen, mwoodsmall.ViewScreen, MessageBoxButtons.OK)
            Return 0
        End If

        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty
        Dim bReset As Boolean = False

        ' Reads active, pending and workstation id in one locked read, so the three values agree
        ' with each other.
        GetRSState(isRS, isRSPend, RSWksId)

        If isRS Or isRSPend Then
            ' Sanity check does user really want to switch screens with an in-progress session?
            If Not arr Is Nothing AndAlso arr.Count = 1 AndAlso CType(arr.Item(0), NordeDorMonitorWksStatus.WksStatus).UniqueID <> RSWksId Then
                ' The user is asked only when exactly one workstation is selected and it differs
                ' from the one in session. Choosing the same workstation, or several, just brings
                ' the receiver window forward below.
                Dim form As New frmRSSwitch
                Dim resp As DialogResult = form.ShowDialog()
                If resp = DialogResult.Yes Then
                    bReset = True
                    ' The old session is stopped and cleared without closing the receiver, so the
                    ' same window can be reused for the new workstation.
                    out = StopRS(RSWksId)
                    KillRSMode(False)
                    out = StartRS(CType(arr.Item(0), NordeDorMonitorWksStatus.WksStatus).UniqueID)
                    ' The new session counts as pending until processRSStart sees the workstation
                    ' begin sending.
                    SetRSPending(CType(arr.Item(0), NordeDorMonitorWksStatus.WksStatus).UniqueID)
                End If
                If Not frmRCReceiver.Instance Is Nothing AndAlso frmRCReceiver.Instance.WindowState = FormWindowState.Minimized Then
                    frmRCReceiver.Instance.RestoreWindowPosition()
                End If

            End If
            ' With bReset True the existing receiver clears its image and the init timeout
            ' restarts. Otherwise the open receiver is only activated.
            _processRSStart(300, bReset)
        Else
            If Not arr Is Nothing AndAlso arr.Count = 1 Then
                out = StartRS(CType(arr.Item(0), NordeDorMonitorWksStatus.WksStatus).UniqueID)
                SetRSPending(CType(arr.Item(0), NordeDorMonitorWksStatus.WksStatus).UniqueID)
                ' Capture and RC stay disabled on the main window while the first session is still
                ' starting.
                mdiNORDEDOR.btnRSCapture.Enabled = False
                mdiNORDEDOR.btnRC.Enabled = False
                _processRSStart(300)
            Else
                ' real-time screenshot only works on a single wks
                NordeDorMessageBox.DShow(mwoodsmall.ViewOneScreenAtATime, Resources.Monitor)
            End If
        End If
        Return out
    End Function

    ''' <summary>
    ''' Stops RC before RS when both run on the same workstation. KillRSMode(False) then clears the
    ''' pending and active state, even when no session was found, and leaves the receiver open.
    ''' Exceptions are logged, and the return value is the StopRS code or 0.
    ''' </summary>
    Public Function HandleBtnRSStop() As Integer
        Dim out As Integer = 0
        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty

        Try
            GetRSState(isRS, isRSPend, RSWksId)
            If isRS Or isRSPend Then
                If isRemoteControlling Then
                    StopRC(RSWksId)
                End If

                out = StopRS(RSWksId)
            End If
            KillRSMode(False)
        Catch ex As Exception
            Log.WriteFormatted("RS", "An exception occurred while trying to stop Real-time Screenshot.")
            Log.WriteException(ex)
        End Try
        Return out
    End Function

    ''' <summary>
    ''' Returns the name of the workstation in session. It uses FULLNAME when the teacher shows user
    ''' names and DUSERID otherwise. The result is empty unless exactly one cached row has that
    ''' WHOID.
    ''' </summary>
    Public Function GetRSModeWksName() As String
        Dim out As String = String.Empty

        Try
            If (Not (_wksCache Is Nothing)) Then
                Dim matchingRows As DataRow() = _wksCache.[Select](("WHOID = '" _
                                + (RSModeWksId.ToString + "'")))

                If (matchingRows.Length = 1) Then
                    If (ServerCon.Preferences.StatusUseNames = True) Then
                        out = matchingRows(0)("FULLNAME").ToString()
                    Else
                        out = matchingRows(0)("DUSERID").ToString()
                    End If
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return out
    End Function

    Public Function HandleBtnRSCapture() As Integer
    End Function

    ''' <summary>
    ''' Toggles RC on the workstation from GetRSState. With no session active or pending, that id is
    ''' Guid.Empty.
    ''' </summary>
    Public Function HandleBtnRC() As Integer


        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty
        Dim retCode As Integer = 0

        Try
            GetRSState(isRS, isRSPend, RSWksId)
            If Not isRemoteControlling Then
                retCode = StartRC(RSWksId)
            Else
                retCode = StopRC(RSWksId)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return retCode
    End Function

    ''' <summary>
    ''' Looks up the one workstation. If it is not under attention and ClearPlan is False, the last
    ''' lock flags are applied. In every other case flag 0 is sent, which the code uses to clear
    ''' attention, so a workstation already under attention gets 0. A failed lookup only logs.
    ''' </summary>
    Public Function HandleVSAttentionToggle(ByVal whoid As Guid, Optional ByVal ClearPlan As Boolean = False) As Integer
        Dim RetCode As Integer = 0
        Try
            Dim attWksList As ArrayList = New ArrayList()
            attWksList.Add(whoid)
            Dim wksStatusList As List(Of NordeDorMonitorWksStatus.WksStatus) = GetWksDetail(attWksList)
            Dim attWks As NordeDorMonitorWksStatus.WksStatus = Nothing
            If Not wksStatusList Is Nothing AndAlso wksStatusList.Count = 1 Then
                attWks = wksStatusList.Item(0)
                If Not attWks.Attention AndAlso Not ClearPlan Then
                    RetCode = ExecuteDirectedAttentionPlan(Me.LastAttentionFlag, attWksList)

                Else
                    RetCode = ExecuteDirectedAttentionPlan(0, attWksList)
                End If
            Else
                Log.WriteFormatted("Monitor View Screen", "HandleVSAttentionToggle() - An error has occurred while applying Attention to the current from View Screen Workstation")
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return RetCode
    End Function

    ''' <summary>
    ''' False when the lookup does not return exactly one workstation, so a missing workstation
    ''' reads as not under attention.
    ''' </summary>
    Public Function getAttentionStateVS(ByVal whoid As Guid) As Boolean
        Dim state As Boolean = False

        Dim attList As ArrayList = New ArrayList()

        attList.Add(whoid)
        Dim wksList As List(Of NordeDorMonitorWksStatus.WksStatus) = GetWksDetail(attList)

        Dim attWks As NordeDorMonitorWksStatus.WksStatus = Nothing
        If Not wksList Is Nothing AndAlso wksList.Count = 1 Then
            attWks = wksList.Item(0)
            state = attWks.Attention
        End If
        Return state
    End Function

    ''' <summary>
    ''' Shows the attention dialog for one workstation, sends the chosen plan, then forces a status
    ''' update. After Cancel only the update runs. If sending the plan fails, that code is returned
    ''' without the update. An exception gives ERR_MCR_DO_ATTENTION_EX.
    ''' </summary>
    Public Function handleVSAttentionSetupPlans(ByRef owner As IWin32Window, ByVal whoid As Guid) As Integer
        Dim retCode As Integer = 0

        Try
            Dim attwkslist As ArrayList = New ArrayList()
            Dim lockFlags As Integer
            attwkslist.Add(whoid)
            Dim wksList As List(Of NordeDorMonitorWksStatus.WksStatus) = GetWksDetail(attwkslist)
            Dim attWks As NordeDorMonitorWksStatus.WksStatus = Nothing
            If Not wksList Is Nothing AndAlso wksList.Count = 1 Then
                attWks = wksList.Item(0)
                ' The dialog opens with 0 when already locked, else the last flag. If the lookup
                ' fails, lockFlags stays 0.
                If attWks.Attention Then
                    lockFlags = 0
                Else
                    lockFlags = Me.LastAttentionFlag
                End If
            End If

            Dim form As New frmSetAttention(ServerCon.Preferences.AttentionMessage, lockFlags)
            Dim resp As DialogResult = form.ShowDialog(owner)
            If resp = DialogResult.OK Then
                'save the attention message to the preferences file
                Dim strMessageToSave As String = mdiNORDEDOR.GetCleanString(form.AttentionMSG)
                ' Servers reporting at least this version number get the message as typed. Older
                ' ones get the cleaned string.
                If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                    strMessageToSave = form.AttentionMSG
                End If
                ServerCon.Preferences.AttentionMessage = strMessageToSave

                ' attwkslist always holds the one whoid added above, so this is true even when the
                ' detail lookup failed.
                If Not attwkslist Is Nothing AndAlso attwkslist.Count = 1 Then

                    ' ***** Directed Plan *****
                    retCode = ExecuteDirectedAttentionPlan(form.LockFlags, attwkslist)

                End If

                If Not retCode = 0 Then
                    Return retCode
                End If
            End If
            ' A failed update is only logged here, but its code is still returned.
            retCode = forceUpdate()
            If Not retCode = 0 Then
                Log.WriteError(retCode, Errors.getMessage(retCode))
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            retCode = Errors.ERR_MCR_DO_ATTENTION_EX
        End Try




        Return retCode
    End Function

    ''' <summary>
    ''' Sends the stop command with no payload. It returns SendMessage's code, or 0 when an
    ''' exception is logged.
    ''' </summary>
    Private Function StopRS(wksid As Guid) As Integer
        Dim out As Integer = 0

        Try
            Dim message As New MCRMessageData(wksid, MonitorTypes.MCR_COMMAND_TYPE.MCR_REALTIME_SST, Nothing)
            out = _MCR2.SendMessage(message)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return out
    End Function

    Private Function StartRS(wksid As Guid) As Integer
        Dim out As Integer = 0

        Try
            ' A new view id for each start lets processRSFrame drop frames still arriving from an
            ' earlier session.
            Me.RSViewScreenID = Guid.NewGuid()
            ' The keep-alive threshold goes from milliseconds to seconds through CInt, which
            ' rounds to even: 5000 gives 5, and 2500 gives 2.
            Dim message As New MCRMessageData(wksid, MonitorTypes.MCR_COMMAND_TYPE.MCR_RC_START, New MonitorEventRCStart(600, CInt(___nRSKeepAliveThresh / 1000), Me.RSViewScreenID))
            out = _MCR2.SendMessage(message)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return out
    End Function

    ''' <summary>
    ''' Active wins over pending. An active session reports RSModeWksId, a pending one
    ''' RSLastRequestId, and no session Guid.Empty.
    ''' </summary>
    Public Sub GetRSState(ByRef isRS As Boolean, ByRef isRSPend As Boolean, ByRef RSWksId As Guid)
        SyncLock (RSStateLock)
            isRS = Me.isRSModeActive
            isRSPend = Me.isRSPending

            If (Me.isRSModeActive) Then
                RSWksId = Me.RSModeWksId

            ElseIf (Me.isRSPending) Then
                RSWksId = Me.RSLastRequestId
            Else
                RSWksId = Guid.Empty
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Last keep-alive ack accepted in this session. KeepAliveThread resets it to Nothing at start,
    ''' so the first ack is accepted whatever its id.
    ''' </summary>
    Private oLastKeepAliveAck As MonitorEventRCKeepAliveAck

    Private Sub processRSKeepAlive(ByVal Msg As MCRMessageData)
        Dim Ack As MonitorEventRCKeepAliveAck = Nothing
        Dim TimeGap As TimeSpan = TimeSpan.Zero
        Dim bRestartNeeded As Boolean = False
        Try

            ' Messages other than keep-alive acks are ignored.
            If Msg.nMCRCommand = MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE_ACK Then


                Ack = CType(Msg.oData, MonitorEventRCKeepAliveAck)

                ' Ack ids must follow each other because KeepAliveThread numbers keep-alives 0, 1,
                ' 2 and so on. If the last ack was 3, an ack of 5 triggers a restart.
                If Not Me.oLastKeepAliveAck Is Nothing AndAlso Ack.keepAlive.KeepAliveId <> Me.oLastKeepAliveAck.keepAlive.KeepAliveId + 1 Then
                    ' A keep alive was skipped, so the session is restarted.
                    bRestartNeeded = True
                End If

                If (Not bRestartNeeded) Then
                    ' The ack is stored only when it arrived in order, so after a gap the next
                    ' comparison still uses the older ack.
                    Me.oLastKeepAliveAck = Ack

                    ' Restart when the acknowledged keep-alive's TimeSent is older than (2 ×
                    ' ___nRSKeepAliveThresh − 1000) milliseconds before now. A threshold of 5000 gives a
                    ' 9-second allowance.
                    If (DateTime.Now.AddMilliseconds(0 - (Me.___nRSKeepAliveThresh * 2 - 1000)) > Me.oLastKeepAliveAck.keepAlive.TimeSent) Then
                        ' Time between when we sent them & they responded is greater than our allowance.
                        bRestartNeeded = True
                    End If


                End If

                If bRestartNeeded Then
                    Me._doRestartPrep()

                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A frame is shown only while the session is active (not just pending), its VSID matches the
    ''' current view id, no restart is signaled and the receiver window exists. Anything else is
    ''' dropped silently.
    ''' </summary>
    Private Sub processRSFrame(ByVal Msg As MCRMessageData)
        Try
            Dim isRS As Boolean = False
            Dim isRSPend As Boolean = False
            Dim RSWksId As Guid = Guid.Empty
            Me.GetRSState(isRS, isRSPend, RSWksId)
            If isRS Then
                Dim token As MonitorEventRCFrame = CType(Msg.oData, MonitorEventRCFrame)

                If token.VSID = Me.RSViewScreenID AndAlso Not Me.bRSRestartSignaled AndAlso Not frmRCReceiver.Instance Is Nothing Then
                    frmRCReceiver.Instance.HandleFrame(token)

                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The workstation has started sending its screen: the pending request becomes the active one,
    ''' the init timeout and notice are cleared on the UI thread and the keep-alive loop starts.
    ''' </summary>
    Private Sub processRSStart(ByVal Msg As MCRMessageData)
        Try
            Me.ConvertRSPending()
            Me.bRSRestartSignaled = False
            ' The timer and notice belong to the form, so they are changed on the UI thread. This
            ' handler may run on another thread.
            Me.Invoke(New System.Threading.ThreadStart(Sub()
                                                           Me.timerInitTimeout.Stop()
                                                           Me.ClearRSInitializeNotice()
                                                       End Sub))
            ' A new keep-alive thread starts for each start message. It is a background thread so
            ' it does not keep the process running at exit.
            Dim keepAlive As New System.Threading.Thread(AddressOf KeepAliveThread)
            keepAlive.IsBackground = True
            keepAlive.Start()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub processRSEnd(ByVal Msg As MCRMessageData)
        Try
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the workstation's acknowledgement of a restart. A new view id is made and the start
    ''' command is resent to the same workstation.
    ''' </summary>
    Private Sub processRSRRAck(ByVal msg As MCRMessageData)
        Dim intRetCode As Integer = 0
        Dim bPackageForSend As MCRMessageData = Nothing

        Try
            ' Create new guid for this next RS instance
            Me.RSViewScreenID = Guid.NewGuid()
            msg = New MCRMessageData(Me.RSModeWksId, MonitorTypes.MCR_COMMAND_TYPE.MCR_RC_START, New MonitorEventRCStart(600, CInt(Me.___nRSKeepAliveThresh / 1000), Me.RSViewScreenID))
            intRetCode = Me._MCR2.SendMessage(msg)

            If intRetCode = 0 Then
                If NordeDor.UI.mdiNORDEDOR.Instance IsNot Nothing Then
                    ' The receiver is reset on the main window's thread, since this handler may
                    ' run elsewhere.
                    NordeDor.UI.mdiNORDEDOR.Instance.Invoke(New System.Threading.ThreadStart(AddressOf _restartRSForm))

                Else
                    Log.WriteFormatted("frmMonitor2:", "processRCRRAck - for some reason mdiNordeDor.instance is null here, that makes no sense.")

                End If

                If Me.isRemoteControlling Then
                    ' If we're remote controlling, we need to restart that too.
                    intRetCode = Me.StartRC(Me.RSModeWksId)
                    If intRetCode <> 0 Then
                        Log.WriteError(intRetCode, "Some error occurred while trying to send the start RC command.")
                    End If
                End If

                ' Marks the request as pending again, so the next start message from the
                ' workstation reactivates the session and restarts keep-alives.
                Me.SetRSPending(Me.RSModeWksId)
            Else
                Log.WriteError(intRetCode, "Error occurred while trying to send RC_START in response to an RC_RESTART_ACK.")
                MessageBox.Show(Me, mwoodsmall.MonitorConnectionError, Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Hand)

                ' KillRSMode touches form controls, so it is marshalled to the UI thread when
                ' needed. true also closes the receiver.
                If (Not Me.InvokeRequired()) Then
                    Me.KillRSMode(True)
                Else
                    Me.Invoke(New _KilRSDel(AddressOf Me.KillRSMode), New Object() {True})
                End If


            End If
        Catch ex As Exception
            Log.WriteError("An exception has occurred in processRestartAck.")
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' bRestartNeeded starts as True, so every timeout message leads to restart preparation.
    ''' </summary>
    Private Sub processRSTimeout(ByVal msg As MCRMessageData)
        Dim bRestartNeeded As Boolean = True
        If (bRestartNeeded) Then
            Me._doRestartPrep()
        Else

            Me.Invoke(New _KilRSDel(AddressOf Me.KillRSMode), New Object() {True})

        End If
    End Sub
    ''' <summary>
    ''' Same as the two-argument form with reset False.
    ''' </summary>
    Private Sub _processRSStart(ByVal rcInt As Integer)
        _processRSStart(rcInt, False)
    End Sub
    ''' <summary>
    ''' rcInt goes to a new receiver window only when none is open. The init timeout, set to
    ''' ___nRSTimeoutThresh, is started here and stopped by processRSStart. If it fires first, the
    ''' session never reached the active state.
    ''' </summary>
    Private Sub _processRSStart(ByVal rcInt As Integer, ByVal reset As Boolean)
        If frmRCReceiver.Instance Is Nothing Then
            Dim demoWnd As New frmRCReceiver(rcInt)
            demoWnd.Text = mwoodsmall.MonitorViewScreen2
            demoWnd.Show()
            Me.timerInitTimeout.Interval = ___nRSTimeoutThresh
            Me.timerInitTimeout.Start()
            Me.ShowRSInitialzieNotice()
        Else
            If reset Then
                frmRCReceiver.Instance.PrepResetImage()
                Me.timerInitTimeout.Interval = ___nRSTimeoutThresh
                Me.timerInitTimeout.Start()
                Me.ShowRSInitialzieNotice()
            End If
            frmRCReceiver.Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Sends numbered keep-alives, one every ___nRSKeepAliveThresh milliseconds. The loop ends when
    ''' the session is no longer active, the connection goes inactive or a restart is signaled. The
    ''' result of each send is not checked.
    ''' </summary>
    Private Sub KeepAliveThread()
        Dim lKeepAliveId As Integer = 0
        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty
        Try
            Log.WriteFormatted("frmMonitor", "RC KeepAlive Starting")
            Me.GetRSState(isRS, isRSPend, RSWksId)
            ' Clears the previous ack so numbering checks start over at id 0 for this session.
            Me.oLastKeepAliveAck = Nothing

            While (isRS AndAlso _MCR2.ACTIVE AndAlso Not Me.bRSRestartSignaled)
                Dim token As MonitorEventRCKeepAlive = New MonitorEventRCKeepAlive
                token.KeepAliveId = lKeepAliveId
                lKeepAliveId += 1

                Dim msg As MCRMessageData = New MCRMessageData(Me.RSModeWksId, MonitorTypes.MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE, token)
                Dim aVal As Integer = Me._MCR2.SendMessage(msg)

                ' SleepEx wakes every 10 ms and checks state, so the loop can end soon after a
                ' stop instead of waiting out the whole threshold.
                SleepEx(Me.___nRSKeepAliveThresh)

                Me.GetRSState(isRS, isRSPend, RSWksId)
            End While

            Log.WriteFormatted("frmMonitor", "RC KeepAlive ending.")
        Catch threadExcep As ThreadAbortException
            Thread.ResetAbort()
        End Try
    End Sub

    ''' <summary>
    ''' Sleeps in 10 ms steps and returns early when the session ends, the connection drops or a
    ''' restart is signaled. The remainder is dropped: 25 ms gives 2 steps, or 20 ms, and 5000 gives
    ''' 500 steps. It returns at once when no session is active.
    ''' </summary>
    Private Sub SleepEx(ByVal nMilliseconds As Integer)
        Dim nSegmentsOfTen As Integer = nMilliseconds \ 10
        Dim curSegment As Integer = 0
        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty
        Me.GetRSState(isRS, isRSPend, RSWksId)

        If ((Not (isRS)) Or (Me._MCR2.ACTIVE = False)) Then
            Return

        ElseIf nMilliseconds < 11 Then
            Threading.Thread.Sleep(nMilliseconds)
            Return
        End If

        While (isRS AndAlso _MCR2.ACTIVE AndAlso Not Me.bRSRestartSignaled AndAlso curSegment < nSegmentsOfTen)

            Threading.Thread.Sleep(10)
            curSegment += 1
            Me.GetRSState(isRS, isRSPend, RSWksId)
        End While

    End Sub

    ''' <summary>
    ''' Ends the session. If a workstation id is known, it waits one second, then silently refreshes
    ''' that workstation's thumbnail. Pending and active state and the RC flag are cleared. The
    ''' receiver window closes only when closeForm is True.
    ''' </summary>
    Private Sub KillRSMode(ByVal closeForm As Boolean)
        Dim isRS As Boolean = False
        Dim isRSPend As Boolean = False
        Dim RSWksId As Guid = Guid.Empty
        Try
            Me.timerInitTimeout.Stop()

            Me.GetRSState(isRS, isRSPend, RSWksId)

            If (Not (RSWksId = Guid.Empty)) Then
                Dim oRSRefresh As List(Of Guid) = New List(Of Guid)
                oRSRefresh.Add(RSWksId)
                System.Threading.Thread.Sleep(1000)
                Me.doRefreshThumbsSilent(oRSRefresh)

            End If

            Me.ClearRSPending()
            Me.ClearRS()

            Me.isRemoteControlling = False
            If Not frmRCReceiver.Instance Is Nothing Then

                If closeForm Then
                    frmRCReceiver.Instance.CloseDemonstrationReceiver()

                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Records the pending request under the lock, then looks up the workstation's detail.
    ''' RSCurrentWks is updated only when exactly one row comes back.
    ''' </summary>
    Private Sub SetRSPending(ByVal wksid As Guid, Optional ByVal wks As NordeDorMonitorWksStatus.WksStatus = Nothing)
        SyncLock (Me.RSStateLock)
            ' Fetches the workstation detail after releasing the lock. Off the UI thread it goes
            ' through InvokeGetWksDetail.
            Me.isRSPending = True
            Me.RSLastRequestId = wksid
            Me.RSLastRequestTime = DateTime.Now
        End SyncLock

            Try
                Dim tick As New ArrayList
                tick.Add(wksid)

                Dim wkssts As ArrayList = Nothing

                If Me.InvokeRequired Then
                    wkssts = Me.InvokeGetWksDetail(tick)
                Else
                    wkssts = New ArrayList(GetWksDetail(tick))
                End If

                If wkssts.Count = 1 Then
                    RSCurrentWks = CType(wkssts.Item(0), NordeDorMonitorWksStatus.WksStatus)
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        ' The speed is set after every pending request. It is the same 600 passed in each start
        ' message.
        Me._MCR2.SetRCSpeed(600)
    End Sub

End Class

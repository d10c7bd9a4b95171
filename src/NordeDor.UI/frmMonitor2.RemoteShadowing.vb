' Tracks a remote-shadowing (live view) session for the monitor form, sends remote-control
' messages through _MCR2, and drives the frmRCReceiver window and the main window's contextual
' tab. A request is first held as pending; ConvertRSPending turns it into the active session keyed
' by the requested workstation id, while ClearRSPending and ClearRS reset each stage under
' RSStateLock. Input packets are sent through a delegate's BeginInvoke, and a callback logs the
' send result. Construction records the form as the shared Instance and starts monitoring with a
' new MCRClass; FormClosed and Dispose clear that reference only while it still points to this
' form.
Imports System.Drawing
Imports System.Threading
Imports WindowsApplication1
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Monitor
Imports System.Collections.Generic
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports NordeDor.ElviLio.Client
Imports System.ComponentModel

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region " Remote Shadowing Members "

#Region " Local Members "

    ''' <summary>
    ''' Session state read or written together under RSStateLock by the locked accessors below, so a
    ''' request id and its pending or active flag change as one step.
    ''' </summary>
    Private isRSPending As Boolean = False
    Private RSLastRequestTime As DateTime = DateTime.MinValue
    Private RSLastRequestId As Guid = Guid.Empty
    Private RSViewScreenID As Guid = Guid.Empty
    Private isRSModeActive As Boolean = False
    Private RSModeWksId As Guid = Guid.Empty
    Private isRemoteControlling As Boolean = False
    Private RSStateLock As New Object
    Private bRSRestartSignaled As Boolean = False
    Private ___nRSKeepAliveThresh As Integer = 15000
    ''' <summary>
    ''' Set in the constructor and cleared by FormClosed or Dispose, but only if it still refers to
    ''' this form.
    ''' </summary>
    Private Shared mInstance As frmMonitor2 = Nothing
    Private ___nRSTimeoutThresh As Integer = 45000
    Private nRSKeepAliveWeightedAvg As Integer = 0

#End Region

#Region " Routines "

#Region " Locked Accessors"

    ''' <summary>
    ''' Drops a pending request without touching an active session, then resets the remote-control
    ''' speed.
    ''' </summary>
    Private Sub ClearRSPending()
        SyncLock RSStateLock
            isRSPending = False
            RSLastRequestId = Guid.Empty
            RSLastRequestTime = DateTime.MinValue
        End SyncLock
        ' Runs after the lock is released, so RSStateLock is not held during the _MCR2 call.
        _MCR2.ClearRCSpeed()
    End Sub

    ''' <summary>
    ''' Promotes the pending request to the active session; the active workstation id is copied from
    ''' RSLastRequestId, so that id must be set before this call.
    ''' </summary>
    Private Sub ConvertRSPending()
        SyncLock RSStateLock
            isRSModeActive = True
            RSModeWksId = RSLastRequestId
            isRSPending = False
            RSLastRequestId = Guid.Empty
            RSLastRequestTime = DateTime.MinValue
        End SyncLock
    End Sub

    ''' <summary>
    ''' Ends the active session and drops the current workstation and last keep-alive ack; the
    ''' pending fields are left to ClearRSPending.
    ''' </summary>
    Private Sub ClearRS()
        SyncLock RSStateLock
            isRSModeActive = False
            RSModeWksId = Guid.Empty
            RSCurrentWks = Nothing
            oLastKeepAliveAck = Nothing
        End SyncLock
    End Sub
#End Region 'Locked Accessors

#Region " Remote Control Messages"

    ''' <summary>
    ''' Sends RS_RC_INIT only while a receiver window exists; with no window it returns 0 and
    ''' isRemoteControlling stays unchanged.
    ''' </summary>
    Public Function StartRC(ByVal wksid As Guid) As Integer
        Dim iRet As Integer = 0
        Try
            If Not frmRCReceiver.Instance Is Nothing Then
                Dim objRCMsg As New MCRMessageData(wksid, MonitorEventType.RS_RC_INIT, Nothing)
                iRet = _MCR2.SendMessage(objRCMsg)
                If iRet = 0 Then
                    isRemoteControlling = True
                Else
                    Log.WriteError(iRet, "Error occurred while sending RS_RC_INIT")
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Asks the workstation to end remote control and returns the send code, or 0 if an exception
    ''' was logged.
    ''' </summary>
    Private Function StopRC(ByVal wksid As Guid) As Integer
        Dim iRet As Integer = 0
        Try
            Dim objRCMsg As New MCRMessageData(wksid, MonitorEventType.RS_RC_END, Nothing)
            iRet = _MCR2.SendMessage(objRCMsg)
            If Not iRet = 0 Then
                Log.WriteError(iRet, "Error occurred while sending RS_RC_END.")
            End If
            ' Cleared even when the send failed, so local input forwarding stops regardless of the
            ' reply.
            isRemoteControlling = False
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    Private Function SendRCPacket(ByVal pack As List(Of NordeDor.Interop.RCINPUT)) As Integer
        Dim bRSPending As Boolean = False
        Dim bRSActive As Boolean = False
        Dim RSGuid As Guid = Guid.Empty
        Dim iRet As Integer = 0
        Dim PacketMsg As MonitorEventRCInputPackage
        Dim inputmsg As MCRMessageData
        Try
            PacketMsg = New MonitorEventRCInputPackage
            ' The target workstation is the id returned by GetRSState; the pending and active
            ' flags it also returns are not checked here.
            GetRSState(bRSPending, bRSActive, RSGuid)
            PacketMsg.inputs = pack
            inputmsg = New MCRMessageData(RSGuid, MonitorEventType.RS_RC_INPUT, PacketMsg)
            iRet = _MCR2.SendMessage(inputmsg)
        Catch ex As Exception
            Log.WriteException(ex)
            ' Turns an exception into an error code so SendRCPackCB logs it like a failed send.
            iRet = Errors.ERR_MCR_RC_SENDPACKET_EX
        End Try
        Return iRet
    End Function

    <CLSCompliant(False)>
    Public Function SendRCPacketAsync(ByVal pack As List(Of NordeDor.Interop.RCINPUT)) As Integer
        Dim thdel As _RSRCPackDel
        Dim dRet As Integer = 0
        Try
            thdel = New _RSRCPackDel(AddressOf SendRCPacket)
            ' The delegate itself is the async state so the callback can call EndInvoke on the
            ' same instance.
            thdel.BeginInvoke(pack, AddressOf SendRCPackCB, thdel)
        Catch ex As Exception
            dRet = Errors.ERR_MCR_RC_SENDPACKET_ASYNC_EX
            Log.WriteException(ex, dRet)
        End Try
        ' Zero means only that the send was queued; the actual send result is logged later by
        ' SendRCPackCB.
        Return dRet
    End Function

    Private Sub SendRCPackCB(ByVal ai As IAsyncResult)
        Dim thDel As _RSRCPackDel
        Dim iRet As Integer
        Try
            thDel = ai.AsyncState
            ' Completes the BeginInvoke call and yields SendRCPacket's return code.
            iRet = thDel.EndInvoke(ai)
            If Not iRet = 0 Then
                Log.WriteError(iRet, "Error occurred during sending of RemoteControl input data")
            End If
        Catch ex As Exception
            iRet = Errors.ERR_MCR_RC_SENDPACKET_ASYNC_CB_EX
            Log.WriteException(ex, iRet)
        End Try
    End Sub


#Region " Form Interaction "

    ''' <summary>
    ''' Hides the shadowing tab, disables its buttons and switches back to the monitor tab.
    ''' </summary>
    Private Sub ClearRSContext()
        mdiNORDEDOR.HideContextualTab(mdiNORDEDOR.rtabRTDS)
        mdiNORDEDOR.btnRC.Enabled = False
        mdiNORDEDOR.btnRSCapture.Enabled = False
        mdiNORDEDOR.btnRSStop.Enabled = False
        mdiNORDEDOR.rtabMonitor.Checked = True
    End Sub

    ''' <summary>
    ''' Shows and selects the shadowing tab; only the stop button is enabled here.
    ''' </summary>
    Private Sub ShowRSContext()
        mdiNORDEDOR.rtabRTDS.Visible = True
        mdiNORDEDOR.btnRSStop.Enabled = True
        mdiNORDEDOR.rtabRTDS.Checked = True
    End Sub

    Private Sub EnableRSButtons()
        If Not frmRCReceiver.Instance Is Nothing Then
            frmRCReceiver.Instance.EnableRSButtons()
        End If
    End Sub

    Public Sub ClearRSInitializeNotice()
        If Not frmRCReceiver.Instance Is Nothing Then
            frmRCReceiver.Instance.performClearRSInitializeNotice()
            ' Needs RSCurrentWks to be set, since ClearRS resets it to Nothing.
            frmRCReceiver.Instance.Text = String.Format(My.Resources.Resources.MonitorViewScreen, _
                                                       RSCurrentWks.ToString)
        End If
    End Sub

    Public Sub ShowRSInitialzieNotice()
        If Not frmRCReceiver.Instance Is Nothing Then
            frmRCReceiver.Instance.performShowRSInitializeNotice()
        End If
    End Sub

    ''' <summary>
    ''' The result is meant for a closing cancel flag: Yes sends RS_END and returns False so the
    ''' close goes on, any other answer returns True, and an exception returns False.
    ''' </summary>
    Public Function frmRSClosingHandler() As Boolean
        Dim dRet As Boolean
        Try
            Dim dlgRes As DialogResult = MessageBox.Show(frmRCReceiver.Instance, _
                                                My.Resources.mwoodsmall.ActionWillEndViewScreen, My.Resources.Resources.Monitor, _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                                MessageBoxDefaultButton.Button2)
            Select Case dlgRes
                Case DialogResult.Yes
                    Dim evn As MCRMessageData = Nothing

                    evn = New MCRMessageData(RSModeWksId, MonitorEventType.RS_END, Nothing)
                    Dim iRet As Integer = _MCR2.SendMessage(evn)
                    If Not iRet = 0 Then
                        Log.WriteError(iRet, "Error occurred trying to send the end command, " & _
                                   "we'll stop our handling anyway, if the service is incommunicado " & _
                                   "it will stop after 29 seconds.")
                    End If

                    ' Local teardown runs even when RS_END could not be sent.
                    KillRSMode(False)
                    dRet = False
                Case Else
                    dRet = True
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
        Return dRet
    End Function

    Private Sub _restartRSForm()
        Dim newFRC As frmRCReceiver = Nothing
        ' Creates a new receiver window when none is open, otherwise restarts the existing one.
        If frmRCReceiver.Instance Is Nothing Then
            newFRC = New frmRCReceiver(600)
            newFRC.Show()
        Else
            frmRCReceiver.Instance.StartAgain()
        End If
    End Sub

    Private Sub _doRestartPrep()
        ' The restart request targets RSLastRequestId, the pending request id, not RSModeWksId.
        Dim evn As MCRMessageData = New MCRMessageData(RSLastRequestId, MonitorEventType.RS_RESTART, Nothing)
        Dim iRet As Integer = _MCR2.SendMessage(evn)
        If Not iRet = 0 Then
            Log.WriteError(iRet, "Error occurred while trying to send RestartRequest for RTDS.")
        End If
        ' The flag is set even when the send failed, and the remote-control speed is reset before
        ' the receiver is told to wait.
        bRSRestartSignaled = True
        _MCR2.ClearRCSpeed()
        If Not frmRCReceiver.Instance Is Nothing Then
            frmRCReceiver.Instance.WaitRestart()
            frmRCReceiver.Instance.InvokeTimeoutMessage(True)
        End If
    End Sub

    Private Sub _showErrorMessageBox(ByVal msg As String)
        MessageBox.Show(Me, msg, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK)
    End Sub

    Private Function _showQuestionMessageBox(ByVal msg As String, ByVal caption As String, ByVal btns As MessageBoxButtons, ByVal icn As MessageBoxIcon) As DialogResult
        Return MessageBox.Show(frmRCReceiver.Instance, msg, caption, btns, icn)
    End Function

    Private Sub timerInitTimeout_tick(ByVal o As Object, ByVal e As EventArgs) Handles timerInitTimeout.Tick
        ' Stopped first because the modal message box keeps pumping messages and would otherwise
        ' let the timer tick again.
        timerInitTimeout.Stop()
        MessageBox.Show(My.Resources.mwoodsmall.NoLiveView, My.Resources.Resources.Monitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        KillRSMode(True)
    End Sub

#End Region '   Form Interaction

#End Region 'Remote Control Messages

#End Region 'Routines

#End Region 'Remote Shadowing Members

#Region " Construction "

    ''' <summary>
    ''' The open monitor window, Nothing once it has closed or was disposed unopened (a failed
    ''' VerifyObject).
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmMonitor2
        Get
            Return mInstance
        End Get
    End Property

    Public Sub New(ByVal dLabID As Integer, ByVal dClassID As Guid)
        InitializeComponent()
        ' Assigned before the Try, so Instance refers to this form even if starting monitoring
        ' throws.
        mInstance = Me
        timerInitTimeout.Enabled = False
        Try
            _dLabID = dLabID
            _dClassID = dClassID
            _MCR2 = New MCRClass(Guid.Empty, ServerCon.User.gNodeID, ServerCon.User.gAuthToken, 1, ServerCon.Srv)
            ' The start result is kept in retCode; an exception is only logged, so the form is
            ' still constructed.
            retCode = _MCR2.StartMCR(_dClassID, _dLabID, False, sLabOwner, sClassOwner, sLabOwnerFN, sClassOwnerFN)
            CurrentButtonState = New ZalvaTro.BlockButtonState(mdiNORDEDOR.Instance.bAttention, mdiNORDEDOR.Instance.bAppBlocking, mdiNORDEDOR.Instance.bUrlWhitelist)
            AddHandler FeatureManager.InvalidateFeatureUse, AddressOf FeatureManager_InvalidateFeatureUse
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chains to the id-only constructor, then stores the display names.
    ''' </summary>
    Public Sub New(ByVal dLabID As Integer, ByVal dLabName As String, ByVal dClassID As Guid, ByVal dClassName As String)
        Me.New(dLabID, dClassID)
        Try
            _dLabName = dLabName
            _dClassName = dClassName
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing asks whether monitoring stops (EndMCR); cancelling that keeps the window open.
    ''' </summary>
    Private Sub frmMonitor2_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' EndMCR's result becomes the cancel flag, so a True result keeps the window open.
        e.Cancel = EndMCR()
    End Sub

    Private Sub frmMonitor2_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The identity check keeps a newer form's reference from being cleared.
        If mInstance Is Me Then mInstance = Nothing
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Repeats the check so a form that is disposed without being closed still releases
        ' Instance.
        If mInstance Is Me Then mInstance = Nothing
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region 'Construction

#Region " Controls "

#End Region 'Controls
End Class

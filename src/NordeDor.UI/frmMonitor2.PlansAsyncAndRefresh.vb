Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Communication
Imports DevComponents.DotNetBar
Imports System.Threading


Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

    'Used both for showing block and allow lists for multiple applications.  These are read only.

    Public WithEvents ChatControl As NordeDor.ElviLio.Controls.NordeDorChatWindow2

    ''' <summary>
    ''' Sleeps 250 ms on the calling thread before querying. The local retCode hides the form's
    ''' retCode field, so a failure here never changes the start state.
    ''' </summary>
    Private Sub handleTakenUsers()
        Threading.Thread.Sleep(250)
        Dim retCode As Integer = 0

        Dim ds As New System.Data.DataSet
        Try
            retCode = _MCR2.GetTakenUserWks(ds)
            If retCode <> 0 Then
                Log.WriteError(retCode, Errors.getMessage(retCode))
                Return
            End If
            ' An empty DataSet means there is nothing to show, so the grid is left as it is.
            If ds.Tables.Count = 0 Then
                Return
            End If
            'Invoke the GUI Updating Function.
            InvokeShowTakenUsers(ds)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub switchUserNameView(ByVal UseNames As Boolean)
        forceUpdate()
    End Sub

    ''' <summary>
    ''' Builds the short status text. For example, AppsName "MathClassBlockList" (18 chars) becomes
    ''' "App - MathClassBlo...": 12 chars plus an ellipsis. VB string comparison treats Nothing as
    ''' "", so a null name is skipped like an empty one.
    ''' </summary>
    Private Function genDetailStatus(ByVal nAttn As Integer, ByVal AppsName As String, ByVal UrlName As String) As String
        Dim retVal As String = ComputerLockFlags.Message(nAttn)
        ' A plan named "*" plus the AllowAll resource, in any case, is treated as no restriction
        ' and left out of the text.
        If AppsName <> String.Empty AndAlso String.Compare(String.Format("*{0}", My.Resources.AllowAll), AppsName, True) <> 0 Then
            If retVal <> String.Empty Then
                retVal &= "; "
            End If
            retVal &= "App - "
            If AppsName.Length > 12 Then
                retVal &= AppsName.Substring(0, 12) & "..."
            Else
                retVal &= AppsName
            End If
        End If

        If UrlName <> String.Empty AndAlso String.Compare(String.Format("*{0}", My.Resources.AllowAll), UrlName, True) <> 0 Then
            If retVal <> String.Empty Then
                retVal &= "; "
            End If
            retVal &= "URL - "
            If UrlName.Length > 12 Then
                retVal &= UrlName.Substring(0, 12) & "..."
            Else
                retVal &= UrlName
            End If
        End If

        ' No lock flags and no restricting plan gives "Open" rather than an empty string.
        If retVal = String.Empty Then
            retVal = "Open"
        End If

        Return retVal
    End Function

    Public Sub ShowFilteringCompatibility()

    End Sub

    ''' <summary>
    ''' Method that loads the current Global App Blocking List
    ''' </summary>
    Public Sub LoadGlobalAppBlockingPlans()
        Try
            Dim ds As New DataSet
            ' If this call throws, the jump to the Catch skips Clear, so the previous plans stay
            ' loaded. A nonzero retCode instead leaves the list empty.
            Dim retCode As Integer = ServerCon.Srv.MCRGetGlobalBlockingRules(ServerCon.User.gNodeID, ds)
            If Me.SharedAppBlockPlans Is Nothing Then
                Me.SharedAppBlockPlans = New List(Of ProgramBlockPolicy)
            End If

            ' The same list instance is cleared and refilled, not replaced, so anyone already
            ' holding it sees the new contents.
            Me.SharedAppBlockPlans.Clear()

            If retCode = 0 AndAlso ds.Tables.Count <> 0 Then
                For Each dr As DataRow In ds.Tables(0).Rows

                    Try
                        ' A row that fails to deserialize is logged and skipped. The remaining
                        ' rows still load.
                        Dim CurrentProgramBlockingPolicy As ProgramBlockPolicy = ProgramBlockPolicy.xmlDeserialize(CType(dr("appblkrule_xml"), String))
                        CurrentProgramBlockingPolicy.ReadOnly = True
                        Me.SharedAppBlockPlans.Add(CurrentProgramBlockingPolicy)

                    Catch ex As Exception
                        Log.WriteException(ex)
                        'Something broke here.  Don't enforce something that could be broke.
                    End Try
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Method that loads the current Global Url Whitelist List
    ''' </summary>
    Public Sub LoadGlobalUrlWhitelistPlans()
        Try
            Dim ds As New DataSet
            ' Same rules as LoadGlobalAppBlockingPlans: a throw keeps the old list, and a nonzero
            ' retCode leaves it empty.
            Dim retCode As Integer = ServerCon.Srv.MCRGetGlobalUrlBRules(ServerCon.User.gNodeID, ds)

            If Me.SharedUrlPlans Is Nothing Then
                Me.SharedUrlPlans = New List(Of UrlWhitelistPolicy)
            End If

            Me.SharedUrlPlans.Clear()

            If retCode = 0 AndAlso ds.Tables.Count <> 0 Then
                For Each dr As DataRow In ds.Tables(0).Rows

                    Try
                        Dim CurrentUrlWhitelistingPolicy As UrlWhitelistPolicy = UrlWhitelistPolicy.xmlDeserialize(CType(dr("urlblist"), String))
                        CurrentUrlWhitelistingPolicy.ReadOnly = True
                        Me.SharedUrlPlans.Add(CurrentUrlWhitelistingPolicy)

                    Catch ex As Exception
                        Log.WriteException(ex)
                        'Something broke here.  Don't enforce something that could be broke.
                    End Try
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drops every entry of list whose text matches no master NAME exactly (case-sensitive).
    ''' Removal waits until the loop is done, because changing a List during For Each throws. A
    ''' duplicated stale entry is queued once per copy, so every copy is removed.
    ''' </summary>
    Private Sub checkAndRemove(Of T As INAME)(ByVal list As List(Of String), ByVal master As List(Of T))
        Dim puller As New List(Of String)
        For Each entry As String In list
            Dim found As Boolean = False
            For Each masterEntry As T In master
                If masterEntry.NAME = entry Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                puller.Add(entry)
            End If
        Next
        For Each entry As String In puller
            list.Remove(entry)
        Next
    End Sub

    ''' <summary>
    ''' This is to make sure the settings saved by the user locally are consistent with the available plans.
    ''' </summary>
    Private Sub VerifyDefaultAndRecentAgainstLists()
        Dim pref As UserPreferences = ServerCon.Preferences

        Dim defAppPlanFound As Boolean

        Dim appBlockPlans As New List(Of ProgramBlockPolicy)
        appBlockPlans.AddRange(pref.AppBlockPlans)
        appBlockPlans.AddRange(SharedAppBlockPlans)

        Dim urlBlockPlans As New List(Of UrlWhitelistPolicy)
        urlBlockPlans.AddRange(pref.UrlWhitelist)
        urlBlockPlans.AddRange(SharedUrlPlans)

        ' Matching is exact and case-sensitive. A default naming no personal or shared plan is
        ' reset to empty.
        defAppPlanFound = False
        For Each [lib] As ProgramBlockPolicy In appBlockPlans
            If [lib].NAME = pref.DefaultAppBlockPlan Then
                defAppPlanFound = True
                Exit For
            End If
        Next
        If Not defAppPlanFound Then
            pref.DefaultAppBlockPlan = String.Empty
        End If

        checkAndRemove(pref.RecentAppBlockPlans, appBlockPlans)

        Dim defURLPlanFound As Boolean = False
        For Each [lib] As UrlWhitelistPolicy In urlBlockPlans
            If [lib].NAME = pref.DefaultURLWhitelistPlan Then
                defURLPlanFound = True
                Exit For
            End If
        Next
        If Not defURLPlanFound Then
            pref.DefaultURLWhitelistPlan = String.Empty
        End If

        checkAndRemove(pref.RecentUrlWhitelistPlans, urlBlockPlans)
    End Sub

    Private Sub frmMonitor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not Me.Disposing Then
            EnableMonitorButtons()

            ' True when the form was inactive for more than 15 s. It is passed as
            ' ByPassRefreshThreshold, so a longer absence skips the 60 s throttle and refreshes
            ' every image.
            Dim ForceFull As Boolean = _dteFormDeActivated < DateTime.Now.AddMilliseconds(-15000)
            AutoRefresh(True, ForceFull)

            tmrAutoRefresh.Enabled = True
        End If
    End Sub

    Private Sub frmMonitor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Stops auto refresh while the form is inactive. The timestamp feeds the 15 s check on the
        ' next activation.
        tmrAutoRefresh.Enabled = False
        _dteFormDeActivated = DateTime.Now
    End Sub

    Private Sub EnableMonitorButtons()
        Dim parent As mdiNORDEDOR = mdiNORDEDOR.Instance
        parent.RibbonControl1.SuspendLayout()

        parent.bAttention.Enabled = True
        parent.bAppBlocking.Enabled = True
        parent.bStopMCR.Enabled = True
        parent.bUrlWhitelist.Enabled = True
        parent.bTransferFile.Enabled = True
        parent.btnPollMonitor.Enabled = True
        parent.btnShutDownWks.Enabled = True
        parent.btnManageApp.Enabled = True
        parent.btnManageCloseApp.Enabled = True
        parent.btnOpenURL.Enabled = True
        parent.btnBroadcastMonitor.Enabled = True
        ' Chat is enabled only when a server is connected and its version number is above 5030000.
        parent.btnMonitorChat.Enabled = (ServerCon.Srv IsNot Nothing AndAlso ServerCon.Srv.ServerVersionNumber > 5030000)
        parent.btnReceiveFiles.Enabled = True
        parent.bRS.Enabled = True

        parent.bRefresh.Enabled = True

        'removing this because of *kaze colors messing up.  These were getting added back
        If parent.rbMonitorHome.Items.Contains(parent.bStartMCRHome) Then parent.rbMonitorHome.Items.Remove(parent.bStartMCRHome)
        parent.btnGoToMonitorHome.Visible = True

        parent.bStartMCR.Enabled = False
        parent.bStopMCR.Enabled = True

        parent.sbpMonitor.Visible = True

        parent.btnViewControls.Enabled = True

        parent.barStatus.RecalcSize()
        parent.barStatus.RecalcLayout()
        parent.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.WorkstationList)
        If Not parent.rtabMonitor.Checked Then
            parent.rtabMonitor.Checked = True
        End If
        parent.RibbonControl1.ResumeLayout()
        If mdiNORDEDOR.Instance.ExpandableNordeDorControls1 IsNot Nothing Then
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.UpdateButtonsAndText()
            Me.ChatControl.InSession(True)
            Me.ChatControl.ChatEnabled = True
            ' Chat types other than 0 to 3 leave the previous title in place.
            Select Case Me.ChatControl.MyChatType
                Case 0
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.MonitorChatToAll
                Case 1
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.MonitorChatToModerator
                Case 2
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.MonitorChatPartDisabled
                Case 3
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.MonitorChatOff
            End Select
            Me.Chat_RequestParticipantList()
        End If

    End Sub

    Private Sub DisableMonitorButtons()
        Dim parent As mdiNORDEDOR = mdiNORDEDOR.Instance
        parent.DotNetBarManager1.SuspendLayout = True
        parent.bAttention.Enabled = False
        ' Toggle buttons are unchecked as well as disabled, so they do not come back checked on
        ' the next enable.
        parent.bAttention.Checked = False
        parent.bAppBlocking.Enabled = False
        parent.bAppBlocking.Checked = False
        parent.bStopMCR.Enabled = False
        parent.bUrlWhitelist.Enabled = False
        parent.bUrlWhitelist.Checked = False
        parent.bTransferFile.Enabled = False
        parent.bRS.Enabled = False
        parent.bRS.Checked = False
        parent.btnPollMonitor.Enabled = False
        parent.btnShutDownWks.Enabled = False
        parent.btnManageApp.Enabled = False
        parent.btnManageCloseApp.Enabled = False
        parent.btnOpenURL.Enabled = False
        parent.btnBroadcastMonitor.Enabled = False
        parent.btnReceiveFiles.Enabled = False
        parent.btnMonitorChat.Enabled = False
        UncheckAppBlockButtonLastUsedSubitem()
        UncheckURLWhitelistButtonLastUsedSubitem()

        parent.bRefresh.Enabled = False

        'removing this because of *kaze colors messing up.  These were getting added back
        parent.bStartMCR.Visible = True
        If parent.rbMonitorHome.Items.Contains(parent.bStartMCRHome) = False Then
            parent.rbMonitorHome.Items.Insert(0, parent.bStartMCRHome)
        End If
        parent.bStartMCR.Enabled = True
        parent.btnGoToMonitorHome.Visible = False

        parent.bStopMCR.Visible = True
        parent.bStopMCR.Enabled = False
        parent.sbpMonitor.Visible = False

        parent.btnViewControls.Enabled = False

        parent.barStatus.RecalcSize()
        parent.barStatus.RecalcLayout()
        parent.DotNetBarManager1.SuspendLayout = False
    End Sub

    ''' <summary>
    ''' The first subscriber starts the worker thread. AsyncQueue must already exist, because the
    ''' worker reads it at once.
    ''' </summary>
    Public Sub AdviseAsyncReturn(ByVal newDel As AsyncReturnDelegate)
        AddHandler AsyncReturn, newDel

        If AsyncThread Is Nothing Then
            AsyncThread = New System.Threading.Thread(AddressOf AsyncProcessing)
            AsyncThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' AsyncReturnEvent is the VB-generated backing field of AsyncReturn. It is Nothing once the
    ''' last handler is removed, and then the worker stops.
    ''' </summary>
    Public Sub UnadviseAsyncReturn(ByVal oldDel As AsyncReturnDelegate)
        RemoveHandler AsyncReturn, oldDel
        If AsyncReturnEvent Is Nothing Then
            StopAsyncProcessing()
        End If
    End Sub

    Private Sub StopAsyncProcessing()
        Try
            KillAsync = True
            If AsyncThread IsNot Nothing Then
                ' Waits at most 500 ms. KillAsync is then cleared so a later AdviseAsyncReturn can
                ' start a new worker.
                AsyncThread.Join(500)
                AsyncThread = Nothing
                KillAsync = False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub AsyncProcessing()
        Do While Not KillAsync AndAlso AsyncThread Is Thread.CurrentThread
            If AsyncQueue.Count > 0 Then
                ProcessAsyncCommand()
            Else
                ' An idle worker polls the queue every 10 ms.
                System.Threading.Thread.Sleep(10)
            End If
        Loop
    End Sub

    Private Sub ProcessAsyncCommand()
        Dim asyncCall As AsyncCallObj = AsyncQueue.Dequeue
        If asyncCall Is Nothing Then
            Return
        End If

        ' Only 5633 and 5632 produce a reply. Any other code is logged, and no AsyncReturn is
        ' raised for it.
        Select Case asyncCall.Tran
            Case 5633
                Dim ds As New DataSet
                asyncCall.RetCode = _MCR2.GetPollAnswers(ds)
                asyncCall.obj_1 = ds
                RaiseEvent AsyncReturn(asyncCall)
            Case 5632
                Dim ds As New DataSet
                asyncCall.RetCode = _MCR2.GetPollAnswers50(ds)
                asyncCall.obj_1 = ds
                RaiseEvent AsyncReturn(asyncCall)
            Case Else
                Log.WriteError(asyncCall.Tran, "Invalid Async Transaction")
        End Select
    End Sub

    ''' <summary>
    ''' A return of 0 only means the request was queued. The answers arrive later through
    ''' AsyncReturn, with RetCode and the DataSet in obj_1. A user type of 0 gets 900000115, and
    ''' nothing is queued.
    ''' </summary>
    Public Function GetPollAnswers50() As Integer
        Dim retCode As Integer = 0

        If ServerCon.User.nDUserTypeID = UserType.Student Then
            retCode = Errors.ERR_HIGHER_AUTHORITY_REQUIRED
            Return retCode
        End If

        Dim asyncCall As New AsyncCallObj
        asyncCall.Node = ServerCon.User.gNodeID
        asyncCall.Guid_1 = _MCR2.MCRID
        asyncCall.Tran = 5632
        AsyncQueue.Enqueue(asyncCall)

        Return retCode
    End Function

    Public Function GetPollAnswers() As Integer
        Dim retCode As Integer = 0

        If ServerCon.User.nDUserTypeID = UserType.Student Then
            retCode = Errors.ERR_HIGHER_AUTHORITY_REQUIRED
            Return retCode
        End If

        Dim asyncCall As New AsyncCallObj
        asyncCall.Node = ServerCon.User.gNodeID
        asyncCall.Guid_1 = _MCR2.MCRID
        asyncCall.Tran = 5633
        AsyncQueue.Enqueue(asyncCall)

        Return retCode
    End Function
    ''' <summary>
    ''' Shows the form only when the start succeeded, or when an ownership conflict was overridden
    ''' and the restart returned 0. If the user declines or the restart fails, it returns False and
    ''' the form is not shown.
    ''' </summary>
    Public Function VerifyObject() As Boolean
        If IsCleanStart() Then
            If retCode <> 0 Then
                If GetOverride() Then
                    DoStartOverride()
                End If
            End If
            If retCode = 0 Then
                mdiNORDEDOR.Instance.DisableActiveChildItems(Me)
                Me.MdiParent = mdiNORDEDOR.Instance
                Me.Show()
                Return True
            End If
            Return False
        End If

        Return False
    End Function
    ''' <summary>
    ''' Each of the four conflict codes picks its own prompt: lab owner, class owner, lab and class
    ''' owners who differ, or the same owner for both. Any other code leaves r as None, so the
    ''' result is False.
    ''' </summary>
    Private Function GetOverride() As Boolean
        Dim r As DialogResult = DialogResult.None
        Dim retval As Boolean = False

        If retCode <> 0 AndAlso _MCR2 IsNot Nothing Then
            If retCode = Errors.ERR_MCR_DLAB_ONLY_TAKEN Then
                Dim strMsg As String = My.Resources.rallevel.LabTakeControl
                If Not ServerCon.Preferences.StatusUseNames Then
                    strMsg = String.Format(strMsg, sLabOwner)
                Else
                    ' With StatusUseNames on, the full name is shown, falling back to the login
                    ' name when the full name is empty.
                    strMsg = String.Format(strMsg, IIf(String.IsNullOrEmpty(sLabOwnerFN), sLabOwner, sLabOwnerFN))
                End If
                r = MessageBox.Show(mdiNORDEDOR.Instance, strMsg, My.Resources.rallevel.NordeDorMonitor, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            ElseIf retCode = Errors.ERR_MCR_DCLASS_ONLY_TAKEN Then
                Dim strMsg As String = My.Resources.rallevel.ClassTakeControl
                If Not ServerCon.Preferences.StatusUseNames Then
                    strMsg = String.Format(strMsg, sClassOwner)
                Else
                    strMsg = String.Format(strMsg, IIf(String.IsNullOrEmpty(sClassOwnerFN), sClassOwner, sClassOwnerFN))
                End If
                r = MessageBox.Show(mdiNORDEDOR.Instance, strMsg, My.Resources.rallevel.NordeDorMonitor, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            ElseIf retCode = Errors.ERR_MCR_BOTH_TAKEN_DIFF_USERS Then
                Dim strMsg As String = My.Resources.rallevel.Lab_ClassTakeControlDiff
                If Not ServerCon.Preferences.StatusUseNames Then
                    strMsg = String.Format(strMsg, sLabOwner, sClassOwner)
                Else
                    strMsg = String.Format(strMsg, IIf(String.IsNullOrEmpty(sLabOwnerFN), sLabOwner, sLabOwnerFN), IIf(String.IsNullOrEmpty(sClassOwnerFN), sClassOwner, sClassOwnerFN))
                End If
                r = MessageBox.Show(mdiNORDEDOR.Instance, strMsg, My.Resources.rallevel.NordeDorMonitor, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            ElseIf retCode = Errors.ERR_MCR_BOTH_TAKEN_SAME_USER Then
                Dim strMsg As String = My.Resources.rallevel.Lab_ClassTakeControlSame
                If Not ServerCon.Preferences.StatusUseNames Then
                    strMsg = String.Format(strMsg, sLabOwner)
                Else
                    strMsg = String.Format(strMsg, IIf(String.IsNullOrEmpty(sLabOwnerFN), sLabOwner, sLabOwnerFN))
                End If
                r = MessageBox.Show(mdiNORDEDOR.Instance, strMsg, My.Resources.rallevel.NordeDorMonitor, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End If

            If r = DialogResult.Yes Then retval = True Else retval = False
        End If

        Return retval
    End Function
    ''' <summary>
    ''' True for success and for the four ownership conflicts that can be overridden. Always False
    ''' when no MCR object exists.
    ''' </summary>
    Public Function IsCleanStart() As Boolean
        If _MCR2 Is Nothing Then
            Return False
        End If

        If retCode = 0 Then
            Return True
        End If

        Select Case retCode
            Case Errors.ERR_MCR_DLAB_ONLY_TAKEN, Errors.ERR_MCR_DCLASS_ONLY_TAKEN, Errors.ERR_MCR_BOTH_TAKEN_DIFF_USERS, Errors.ERR_MCR_BOTH_TAKEN_SAME_USER
                Return True
            Case Else
                Return False
        End Select
    End Function
    Private Sub DoStartOverride()
        If _MCR2 IsNot Nothing Then
            ' With neither a class nor a lab ID, no restart happens and retCode keeps its conflict
            ' code.
            If _dClassID <> Guid.Empty Or _dLabID <> 0 Then
                retCode = _MCR2.StartMCR(_dClassID, _dLabID, True, sLabOwner, sClassOwner, sLabOwnerFN, sClassOwnerFN)
            End If
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The parent is notified before base processing of this message runs.
        If m.Msg = &H82 AndAlso mdiNORDEDOR.Instance IsNot Nothing Then
            mdiNORDEDOR.Instance.childDestroyed()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub tmrAutoRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoRefresh.Tick
        AutoRefresh(False, False)
    End Sub

    Private Sub AutoRefresh(ByVal ForceFull As Boolean, ByVal ByPassRefreshThreshold As Boolean)
        ' Statics persist across calls. Starting at 0, calls 0 to 13 refresh only the images older
        ' than 60 s, and the call that finds 14 does the full pass and resets to 0. That is one
        ' full pass every 15 calls.
        Static refreshCount As Integer = 0
        Static lastForceRefreshTime As DateTime = DateTime.Now

        If ForceFull Then
            ' A forced full refresh runs at most once per 60 s unless the threshold is bypassed.
            If lastForceRefreshTime > DateTime.Now.AddMilliseconds(-60000) AndAlso Not ByPassRefreshThreshold Then
                'waiting for autorefresh
                Return
            Else
                refreshCount = 14
                lastForceRefreshTime = DateTime.Now
            End If
        End If
        If Not Me.Disposing Then
            Dim imgids As List(Of Guid)
            If refreshCount = 14 Then
                'Full Refresh
                If ByPassRefreshThreshold Then
                    imgids = Me.viewer.getImagesRefreshedBefore(DateTime.Now, True)
                Else
                    imgids = Me.viewer.getImagesRefreshedBefore(DateTime.Now.AddMilliseconds(-60000), False)
                End If
                refreshCount = 0
            Else
                imgids = Me.viewer.getImagesRefreshedBefore(DateTime.Now.AddMilliseconds(-60000), True)
                refreshCount += 1
            End If
            If imgids IsNot Nothing AndAlso imgids.Count > 0 Then
                ' When every image is due, Nothing is passed instead of the list, and the refresh
                ' is logged as "all".
                If imgids.Count = Me.viewer.Count Then
                    imgids = Nothing
                End If
                doRefreshThumbsSilent(imgids)
                If imgids IsNot Nothing Then
                    Log.WriteFormatted("AutoRefresh", String.Format("Refreshing {0} of {1} at counter: {2}, Force:{3}", imgids.Count, Me.viewer.Count, refreshCount, ForceFull.ToString))
                Else
                    Log.WriteFormatted("AutoRefresh", String.Format("Refreshing all of {0} at counter: {1}, Force:{2}", Me.viewer.Count, refreshCount, ForceFull.ToString))
                End If
            End If
        End If
    End Sub

    Private Sub frmMonitor2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub

    Private Sub ShowNotificationMessage(ByVal NotifyMessage As String)
        Try
            'Show the message if the count is less than 5
            If mdiNORDEDOR.BalloonIconCount < 5 Then
                mdiNORDEDOR.Instance.ShowNotifyIcon(NotifyMessage)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

End Class

Imports NordeDor.ElviLio.Controls
Imports NordeDor.Interop

Imports NordeDor.Communication
Imports NordeDor.Common
Imports NordeDor.Controls
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.Common4
Imports System.Linq

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region " Event Declarations "
#End Region


    ''' <summary>
    ''' Do the work of opening the URL form
    ''' </summary>
    Public Function doOpenURLForm(ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer

        Dim nRet As Integer = errNONE 'return value

        Try

            Dim openURLRes As DialogResult 'dialog result

            Dim wksCount As Integer = InvokeConnectedWksCount()
            Dim selCount As Integer = InvokeGetWksSelections.Count

            'Get the workstation count and the selected count.
            Dim message As String = String.Empty

            'Set the message according to whether we are selecting all, some, or one of the thumbnails.
            If (selCount > 0) AndAlso (selCount <> wksCount) Then
                message = String.Format(My.Resources.OpenURLOnSomeWks, selCount, wksCount)
            Else
                message = My.Resources.OpenURLOnAllWks
            End If

            Dim myForm As InputBox
            'Creat a new InputBox, passing it the default URL string as a property
            If ServerCon.Preferences.DefaultOpenURL IsNot Nothing Then
                myForm = New InputBox(My.Resources.OpenURL, My.Resources.OpenURLInstruction, ServerCon.Preferences.DefaultOpenURL, message)
            Else
                myForm = New InputBox(My.Resources.OpenURL, My.Resources.OpenURLInstruction, My.Resources.NordeDorURL, message)
            End If

            myForm.ShowInTaskbar = False 'don't want this taskbar item

            Dim urlToOpen As String = String.Empty

            While (True)

                Try
                    openURLRes = myForm.ShowDialog() 'show it!

                    ' Cancelling here, or at the Retry prompt, returns errNONE, so callers cannot
                    ' tell a cancel from a successful send.
                    If (openURLRes = DialogResult.Cancel) Then 'cancel, then return
                        Return errNONE
                    End If

                    ' Input is rejected when empty, when it contains a space, or when
                    ' IllegalCharPosition finds a character. Any of these sets 900006192 and leads
                    ' to the Retry/Cancel prompt below.
                    If (Not String.IsNullOrEmpty(myForm.Result) AndAlso (mdiNORDEDOR.IllegalCharPosition(myForm.Result) = -1) AndAlso (Not myForm.Result.Contains(" "))) Then
                        'If everything is alright, make the url string into real URL object and use that
                        If (myForm.Result.StartsWith("http://", StringComparison.InvariantCultureIgnoreCase) OrElse myForm.Result.StartsWith("https://", StringComparison.InvariantCultureIgnoreCase)) Then
                            urlToOpen = myForm.Result
                        Else
                            urlToOpen = "http://" + myForm.Result
                        End If

                        nRet = errNONE
                    Else
                        nRet = Errors.ERR_MCR_OPENURL_INVALID
                    End If

                Catch ex As Exception
                    nRet = Errors.ERR_MCR_OPENURL_INVALID

                    Log.WriteError(nRet, String.Format("doOpenURLForm: Invalid URL specified. URL: {0}", myForm.Result))
                    Log.WriteException(ex)
                End Try

                If (nRet = errNONE) Then
                    Exit While
                End If

                Dim res As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(My.Resources.welleto.SpecifiedUrlInvalid, My.Resources.NordeDor, MessageBoxButtons.RetryCancel)
                If (res = DialogResult.Cancel) Then
                    Return errNONE
                End If
            End While

            If (nRet = errNONE) Then
                'Create a new monitor open url command and assign it the url we got from the user
                Dim URLMonitorEventObj As New MonitorEventURL
                URLMonitorEventObj.URL = urlToOpen

                ' The default is overwritten only when one was already stored; a Nothing default
                ' stays Nothing.
                If (ServerCon.Preferences.DefaultOpenURL IsNot Nothing) Then
                    ServerCon.Preferences.DefaultOpenURL = urlToOpen
                End If

                Dim blocked As Boolean = False
                Me.isWebBrowserBlocked(blocked)

                ' The warning is informational only; the URL command is still sent to the
                ' workstations below.
                If blocked = True Then
                    System.Windows.Forms.MessageBox.Show(My.Resources.welleto.BlockPlanInterferWithUrl, My.Resources.welleto.OpenUrl, MessageBoxButtons.OK)
                End If
                'Then we run the command
                nRet = ExecuteOpenURL(URLMonitorEventObj, isDirectedViewScreen, arrWho)

            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return nRet

    End Function


    ''' <summary>
    ''' Only ever sets blocked to True and never clears it, so the caller must pass in False. Level
    ''' 0 (or below) falls through both branches and reports no block.
    ''' </summary>
    Private Sub isWebBrowserBlocked(ByRef blocked As Boolean)

        Try

            'determine if blocking is enabled, and if so, whether the plan blocks any of these browsers

            Dim applyGlobal As Boolean = True
            Dim [global] As Integer = 0
            Dim allow As Boolean = True

            Dim level As Integer = 0
            Dim allowLocal As Boolean = True
            Dim localLevel As Integer = 0
            Dim plan As String = String.Empty
            Dim forbid As Boolean = False
            Dim app As String = String.Empty
            Dim prevent As Boolean = False

            Me.SetCheckedStateBooleansForAll( _
                applyGlobal, _
                [global], _
                allow, _
                level, _
                allowLocal, _
                localLevel, _
                plan, _
                forbid, _
                app, _
                prevent)

            Dim comp As StringComparison = Global.System.StringComparison.InvariantCultureIgnoreCase
            ' These are compared case-insensitively against ProgramListing.InternalName, so they
            ' must match those internal names, not display names.
            Dim ie As String = "iexplore" 'Internet explorer
            Dim fx As String = "FireFox"
            Dim ch As String = "chrome_exe"
            Dim sa As String = "Safari"
            Dim op As String = "Opera"

            ' With a global plan, the local level and plan name returned above are not consulted.
            If Me.AppBlockIsGlobal = True Then

                Dim browsersBlocked As BrowersBlocked = BrowersBlocked.INTERNETEXPLORER Or BrowersBlocked.FIREFOX Or BrowersBlocked.CHROME Or BrowersBlocked.SAFARI Or BrowersBlocked.OPERA


                'Theres only to possibilities with a Global App Block.
                'Its either in Lock State 2 or Lock State 1 
                'the lock state dictates what programs will be allowed or Banned

                If Me.GlobalAppBlockPlan.state = 2 Then
                    'In State 2, Everything is Blocked except programs in the exceptionList
                    'First Assume all are banned, and than remove select programs for the exception list

                    For Each prog As ProgramListing In Me.GlobalAppBlockPlan.exceptionList.programs

                        If prog.InternalName.Equals(ie, comp) Then
                            browsersBlocked = browsersBlocked - BrowersBlocked.INTERNETEXPLORER
                        ElseIf prog.InternalName.Equals(fx, comp) Then
                            browsersBlocked = browsersBlocked - BrowersBlocked.FIREFOX
                        ElseIf prog.InternalName.Equals(ch, comp) Then
                            browsersBlocked = browsersBlocked - BrowersBlocked.CHROME
                        ElseIf prog.InternalName.Equals(sa, comp) Then
                            browsersBlocked = browsersBlocked - BrowersBlocked.SAFARI
                        ElseIf prog.InternalName.Equals(op, comp) Then
                            browsersBlocked = browsersBlocked - BrowersBlocked.OPERA
                        End If

                    Next

                ElseIf Me.GlobalAppBlockPlan.state = 1 And Me.GlobalAppBlockPlan.NAME <> String.Format("*{0}", My.Resources.AllowAll) Then
                    'In State 1, Everything is allowed except programs in the exceptionList
                    'Than if within the exceptionList we add them to the total amount of blocked programs.
                    'this way duplicates are not possible.
                    browsersBlocked = BrowersBlocked.NONE
                    For Each prog As ProgramListing In Me.GlobalAppBlockPlan.exceptionList.programs

                        If prog.InternalName.Equals(ie, comp) Then
                            browsersBlocked = browsersBlocked + BrowersBlocked.INTERNETEXPLORER
                        ElseIf prog.InternalName.Equals(fx, comp) Then
                            browsersBlocked = browsersBlocked + BrowersBlocked.FIREFOX
                        ElseIf prog.InternalName.Equals(ch, comp) Then
                            browsersBlocked = browsersBlocked + BrowersBlocked.CHROME
                        ElseIf prog.InternalName.Equals(sa, comp) Then
                            browsersBlocked = browsersBlocked + BrowersBlocked.SAFARI
                        ElseIf prog.InternalName.Equals(op, comp) Then
                            browsersBlocked = browsersBlocked + BrowersBlocked.OPERA
                        End If

                    Next

                End If

                If browsersBlocked <> BrowersBlocked.NONE Then
                    blocked = True
                    Exit Sub
                End If
            Else

                If level = 1 Then

                    Dim ds As New DataSet()

                    Dim retVal As Integer = _
                            ServerCon.Srv.MCRGetGlobalBlockingRules(ServerCon.User.gNodeID, ds)
                    Dim PolicyList As New ArrayList

                    If (retVal = errNONE AndAlso ds.Tables.Count <> 0) Then
                        ' A row whose XML fails to deserialize is logged and skipped, so one bad
                        ' rule does not stop the others from being checked.
                        For Each row As DataRow In ds.Tables(0).Rows
                            Try
                                Dim Policy As ProgramBlockPolicy = _
                                        ProgramBlockPolicy.xmlDeserialize(row.Item("appblkrule_xml").ToString)
                                If Policy IsNot Nothing Then
                                    PolicyList.Add(Policy)
                                End If
                            Catch ex As Exception
                                Log.WriteException(ex)
                            End Try
                        Next
                    End If

                    PolicyList.AddRange(ServerCon.Preferences.AppBlockPlans.ToArray)

                    ' First match by name wins and ends the search. Server rules are added before
                    ' local preference plans, so a server plan shadows a local one with the same
                    ' name. If no plan matches, nothing is reported.
                    For Each plany As ProgramBlockPolicy In PolicyList

                        If plany.NAME = plan Then

                            ' Starts from all five browsers flagged. State 2 clears the ones
                            ' listed as exceptions, and state 1 rebuilds the set from the
                            ' exception list alone.
                            Dim browsersBlocked As BrowersBlocked = BrowersBlocked.INTERNETEXPLORER Or BrowersBlocked.FIREFOX Or BrowersBlocked.CHROME Or BrowersBlocked.SAFARI Or BrowersBlocked.OPERA

                            If plany.state = 2 Then

                                For Each prog As ProgramListing In plany.exceptionList.programs

                                    If prog.InternalName.Equals(ie, comp) Then
                                        browsersBlocked = browsersBlocked - BrowersBlocked.INTERNETEXPLORER
                                    ElseIf prog.InternalName.Equals(fx, comp) Then
                                        browsersBlocked = browsersBlocked - BrowersBlocked.FIREFOX
                                    ElseIf prog.InternalName.Equals(ch, comp) Then
                                        browsersBlocked = browsersBlocked - BrowersBlocked.CHROME
                                    ElseIf prog.InternalName.Equals(sa, comp) Then
                                        browsersBlocked = browsersBlocked - BrowersBlocked.SAFARI
                                    ElseIf prog.InternalName.Equals(op, comp) Then
                                        browsersBlocked = browsersBlocked - BrowersBlocked.OPERA
                                    End If

                                Next

                            ElseIf plany.state = 1 And plany.NAME <> My.Resources.AllowAll Then

                                browsersBlocked = BrowersBlocked.NONE

                                For Each prog As ProgramListing In plany.exceptionList.programs

                                    If prog.InternalName.Equals(ie, comp) Then
                                        browsersBlocked = browsersBlocked + BrowersBlocked.INTERNETEXPLORER
                                    ElseIf prog.InternalName.Equals(fx, comp) Then
                                        browsersBlocked = browsersBlocked + BrowersBlocked.FIREFOX
                                    ElseIf prog.InternalName.Equals(ch, comp) Then
                                        browsersBlocked = browsersBlocked + BrowersBlocked.CHROME
                                    ElseIf prog.InternalName.Equals(sa, comp) Then
                                        browsersBlocked = browsersBlocked + BrowersBlocked.SAFARI
                                    ElseIf prog.InternalName.Equals(op, comp) Then
                                        browsersBlocked = browsersBlocked + BrowersBlocked.OPERA
                                    End If

                                Next

                            End If

                            If browsersBlocked <> BrowersBlocked.NONE Then
                                blocked = True
                                Exit Sub
                            End If
                            Exit For
                        End If

                    Next
                    Exit Sub
                ElseIf level >= 2 Then
                    blocked = True
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Do the work of opening the manage application form
    ''' </summary>
    Private Function doManageApplicationForm() As Integer
        'Return Value 
        Dim nRet As Integer = errNONE

        Try
            Dim mgrAppForm As New frmOpenCloseDetailDialog


            mgrAppForm.ShowDialog(mdiNORDEDOR.Instance) 'Brings up the new form

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        ' Always errNONE, whatever the dialog did.
        Return nRet 'Return value

    End Function

    ''' <summary>
    ''' Do the work of opening the close application form
    ''' </summary>
    Private Function doCloseApplicationForm() As Integer

        Dim nRet As Integer = errNONE

        Try

            ' Uses the main window as owner and a non-directed send to every target.
            Return doCloseApplicationForm(mdiNORDEDOR.Instance, False)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return nRet

    End Function

    ''' <summary>
    ''' Do the work of opening the close application form
    ''' </summary>
    Public Function doCloseApplicationForm(ByRef frmOwner As Form, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer

        Dim nRet As Integer = errNONE

        Try

            'Create and show the form.
            Dim setAppForm As New frmSetOpenCloseApp(True) 'close apps

            Dim res As DialogResult = setAppForm.ShowDialog(frmOwner)

            ' Pressing OK with nothing selected is treated like a cancel: the open-applications
            ' list is reloaded and nothing is sent.
            If (res = DialogResult.OK AndAlso setAppForm.SelectedApps.Count > 0) Then 'if ok

                Dim MCPApp As New NordeDor.ElviLio.Monitor.MonitorEventAppPackage

                MCPApp.Apps.AddRange(setAppForm.SelectedApps)
                ' ForceClose is copied from the dialog.
                MCPApp.ForceClose = setAppForm.ForceClose

                nRet = ExecuteCloseApplication(MCPApp, isDirectedViewScreen, arrWho)
            Else
                ReloadOpenApplicationsSubItems()
            End If

            If (nRet <> errNONE) Then
                Log.WriteError(nRet, Errors.getMessage(nRet))
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return nRet 'return value

    End Function


    ''' <summary>
    ''' Do the work of opening the poll form
    ''' </summary>
    Private Function doPollForm() As Integer

        Dim nRet As Integer

        ' Polling requires a signed-on session, the MonitorPlus server flag and a user type other
        ' than MONITOR; otherwise 900000115 is returned.
        If (ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitorPlus AndAlso (ServerCon.User.nDUserTypeID <> NordeDorUserType.MONITOR)) Then

            'Create and show the polling form.
            If (frmPollingMonitor.Instance Is Nothing) Then
                Dim pollingForm As New frmPollingMonitor
                pollingForm.Owner = mdiNORDEDOR.Instance
                pollingForm.Start()
                pollingForm.Show()
            Else

                If (frmPollingMonitor.Instance.WindowState = FormWindowState.Minimized) Then
                    frmPollingMonitor.Instance.WindowState = FormWindowState.Normal
                End If

                frmPollingMonitor.Instance.Activate()
            End If

        Else
            nRet = Errors.ERR_HIGHER_AUTHORITY_REQUIRED
        End If

        Return nRet

    End Function

    ''' <summary>
    ''' Do the work of opening the shut down workstation form
    ''' </summary>
    Private Function doShutDownWksForm() As Integer

        Dim nRet As Integer = errNONE

        Try
            nRet = doShutDownWksForm(False)

        Catch ex As Exception
            Log.WriteException(ex)
            ' Any exception here, or in the overload, is reported as 900006185.
            nRet = Errors.ERR_MCR_SHUTDOWN_SEND_EX
        End Try

        Return nRet

    End Function

    ''' <summary>
    ''' Do the work of opening the shut down workstation form
    ''' </summary>
    Public Function doShutDownWksForm(ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer

        Dim nRet As Integer = errNONE

        Try
            'Create and show the shut down form.
            Dim monitorShutDownForm As New frmShutDownWks
            Dim shutDownRes As DialogResult = monitorShutDownForm.ShowDialog

            If (shutDownRes = Windows.Forms.DialogResult.OK) Then

                nRet = ExecuteShutDownWks(monitorShutDownForm.ShutDownCmd, isDirectedViewScreen, arrWho)

            End If

        Catch ex As Exception
            Log.WriteException(ex)
            ' This code replaces whatever ExecuteShutDownWks had returned before the exception.
            nRet = Errors.ERR_MCR_SHUTDOWN_SEND_EX
        End Try

        Return nRet

    End Function

    Private Sub showNotifyIcon(ByVal message As String)
        mdiNORDEDOR.Instance.ShowNotifyIcon(message)
    End Sub


#Region "Thumbnail Updates"

    Private Function doRefreshThumbs(ByVal arr As ArrayList) As Integer
        Dim nRet As Integer = errNONE

        Try

            ' Nothing means one broadcast message instead of one per workstation.
            If (arr Is Nothing) Then
                Dim UpdateMsg As New MCRMessageData(2, MCRMessageData.MessageType.UPDATE_AGENT, Nothing)
                nRet = _MCR2.SendMessage(UpdateMsg)
            Else
                For Each WksUniqueID As Guid In arr
                    Dim UpdateMsg As New MCRMessageData(WksUniqueID, MCRMessageData.MessageType.UPDATE_AGENT, Nothing)
                    nRet = _MCR2.SendMessage(UpdateMsg)

                    ' The loop stops at the first failed send, so later workstations get no update
                    ' request and nRet holds that failure.
                    If (nRet <> errNONE) Then
                        Exit For
                    End If
                Next
            End If

            Dim WksCount As String = String.Empty
            Dim updatingMsg As String = String.Empty

            ' An empty list sends nothing, yet it still shows the "all workstations" notice. The
            ' notice is shown even when a send failed.
            If (arr IsNot Nothing AndAlso arr.Count > 0) Then
                WksCount = arr.Count.ToString
                updatingMsg = String.Format(My.Resources.UpdatingThumbnailsForSomeWks, WksCount)
            Else
                updatingMsg = My.Resources.UpdatingThumbnailsForAllWks
            End If

            ShowNotificationMessage(updatingMsg)

        Catch ex As Exception
            Log.WriteException(ex)
            nRet = Errors.ERR_MCR_DO_REFRESH_EX
        End Try

        Return nRet

    End Function

    ''' <summary>
    ''' Refresh thumbnail image with no splash message, simply the GUID
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function doRefreshThumbsSilent(ByVal arr As List(Of Guid)) As Integer

        ' Same sending rules as doRefreshThumbs, but no notification is shown.
        Dim nRet As Integer = errNONE

        Try

            If (arr Is Nothing) Then
                Dim UpdateMsg As New MCRMessageData(2, MCRMessageData.MessageType.UPDATE_AGENT, Nothing)
                nRet = _MCR2.SendMessage(UpdateMsg)
            Else
                For Each WksUniqueID As Guid In arr
                    Dim UpdateMsg As New MCRMessageData(WksUniqueID, MCRMessageData.MessageType.UPDATE_AGENT, Nothing)
                    nRet = _MCR2.SendMessage(UpdateMsg)

                    If (nRet <> errNONE) Then
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            nRet = Errors.ERR_MCR_DO_REFRESH_EX
        End Try

        Return nRet

    End Function

#End Region

    ''' <summary>
    ''' The flag is set before the event is raised so handlers can tell this stop came from outside.
    ''' The handler is removed before Close so no outdated-feature callbacks reach a closing form.
    ''' </summary>
    Private Sub doStopMCR()

        'Raise the event so the containing screen knows
        'to close. We do this instead of actually
        'closing the screen in order to avoid
        'Invoke threading issues.

        b_ExternallyStopped = True

        RaiseEvent MonitorWindowNeedsClosing()

        clsDemonstrationModeMonitor.CloseDemonstration()

        RemoveHandler FeatureManager.InvalidateFeatureUse, AddressOf FeatureManager_InvalidateFeatureUse

        Me.Close()

    End Sub

    ''' <summary>
    '''  Force thumbnail updates
    ''' </summary>
    ''' <remarks></remarks>
    Private Function forceUpdate() As Integer
        ' The Integer result is never assigned, so this always returns 0.
        _MCR2.ForceWksUpdate()
    End Function


#Region "Screen Broadcast"

    ReadOnly Property InScreenBroadcast As Boolean
        Get
            Dim demoMode As clsDemonstrationModeMonitor = clsDemonstrationModeMonitor.Instance
            ' True only while a demonstration instance exists and is running.
            Return (demoMode IsNot Nothing AndAlso demoMode.IsRunning) 'Check if Demo Mode is on
        End Get
    End Property

    ''' <summary>
    ''' An empty workstation list returns False, so having no students does not block a broadcast.
    ''' Otherwise one workstation at or above 5030000 is enough to return False.
    ''' </summary>
    Private Function AllOld() As Boolean
        Dim wksList As List(Of NordeDorMonitorWksStatus.WksStatus) = mdiNORDEDOR.Instance.WksStatusWindow.getUserDetailArr(Nothing) 'get all of the users
        If (wksList.Count = 0) Then
            Return False
        Else
            For Each wks As NordeDorMonitorWksStatus.WksStatus In wksList
                ' This threshold must match the one in FeatureManager_InvalidateFeatureUse, or
                ' broadcast refusal and outdated marking will disagree.
                If wks.WksVersionNumber >= 5030000 Then 'if any over 5.3 or if there are no students
                    Return False
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Does the work of Sending the DemoSTART/STOP command to Stud PCS
    ''' </summary>
    Private Function doBroadcastScreen() As Integer

        Dim demoMode As clsDemonstrationModeMonitor = clsDemonstrationModeMonitor.Instance
        ' The speed handler is attached only when a new instance is created here, so toggling
        ' repeatedly does not subscribe it twice.
        If (demoMode Is Nothing) Then 'If There is no Demomode, we create one
            demoMode = New clsDemonstrationModeMonitor()

            AddHandler demoMode.ChangeSendSpeedForDemo, AddressOf demoMode_ChangeSpeedForDemo
        End If

        'If demomode is not running, we should start it.
        If (demoMode.demoType = clsDemonstrationModeMonitor.dType.NotParticipating) Then

            ' Each refusal below shows a message and returns errNONE, so callers never see a
            ' failure code for a refused broadcast.
            If (ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionX.bDemonstrationRunning) Then
                MessageBox.Show(Me, My.Resources.welleto.CurrentlyBroadcastingSession, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
                Return errNONE
            ElseIf frmDMBasicInit.Instance IsNot Nothing Then
                MessageBox.Show(Me, My.Resources.welleto.PleaseExitScreenbroadcaster, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
                Return errNONE
            ElseIf (FeatureManager.ReceiveFiles) Then 'Notify the user we will not broadcast while files are being sent
                MessageBox.Show(Me, My.Resources.welleto.CurrentlyRequestingFiles, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
                Return errNONE
            ElseIf Me.AllOld Then
                MessageBox.Show(Me, My.Resources.welleto.UsersPrior53ScreenBroadcast, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
                Return errNONE
            Else

                ' Assigning Nothing to a Boolean gives False; GetRSState sets the real values.
                Dim remote As Boolean = Nothing
                Dim directed As Boolean = Nothing
                Dim viewScreenWho As Guid = Guid.Empty
                GetRSState(remote, directed, viewScreenWho)

                If (remote Or directed) Then 'notify the user that the viewscreens window is active, and so we won't broadcast
                    MessageBox.Show(Me, My.Resources.welleto.CurrentlyUsingViewScreen, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
                    Return errNONE
                End If
            End If

            Try

                'if there are no wks in nordedor
                'then demo mode will not being.
                'and we will just get a black screen
                'if we are live casting some other source.
                'we don't want that,
                'so we will ask the user is they are sure
                'if they want to start a demo mode.
                If (Me.viewer.Count = 0) Then
                    Dim Res As Windows.Forms.DialogResult = Windows.Forms.MessageBox.Show(Me, My.Resources.welleto.NoWKSInMonitor, My.Resources.welleto.NoWKSMonitored, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If Res = Windows.Forms.DialogResult.No Then
                        Return errNONE
                    End If
                End If

                'We can choose to run in high bandwidth or low bandwidth mode
                'the demo mode limit is the amount of wks in nordedor allowed to be constantly monitored (connected to student PC) at one time
                Dim mode As clsDemonstrationModeMonitor.BandwidthMode.BandwidthType

                ' The limit is exceeded only by a strictly larger count, e.g. with a limit of 10,
                ' 12 viewers run Low and exactly 10 run High. The same comparison is repeated
                ' below for OverDemoLimit.
                If Me.viewer.Count > _MCR2.DemoModeLimit Then
                    'we need to be running in low bandwidth mode, because we will monitor more
                    'than the limit supports at one time.
                    mode = clsDemonstrationModeMonitor.BandwidthMode.BandwidthType.Low

                Else
                    'we can run in high bandwidth mode, because the number of PCs monitored is below
                    'the maximum allowed at one time to be constantly monitored
                    mode = clsDemonstrationModeMonitor.BandwidthMode.BandwidthType.High
                End If

                'create the needed object
                Dim demoCommand As MonitorDemoMode = demoMode.GetDemoCommand(mode)
                'send it out
                SendDemoCommand(demoCommand)
                'run it on *this* monitor
                demoMode.HandleDemoCommand(demoCommand) 'This call will set the demo type, and will update the demoMode.demoWho; viewers. 


                'tell the user what is happening now
                mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.welleto.StartedMonitorScreenBroadcast)

                Dim demoModeDialog = frmDMBroadcasterMonitor.Instance

                If demoModeDialog IsNot Nothing Then
                    demoModeDialog.OverDemoLimit = (Me.viewer.Count > _MCR2.DemoModeLimit)
                End If


                'set the buttons checked state
                mdiNORDEDOR.Instance.btnBroadcastMonitor.Checked = True
                'set the boolean state in the feature manager
                FeatureManager.ScreenBroadcaster = True

                'Set visible to false so you can not project your own projector
                If (frmProjectorMode.Instance IsNot Nothing AndAlso frmProjectorMode.Instance.Visible) Then
                    frmProjectorMode.Instance.Visible = False
                    mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.velravex.ProjectorHiddenWhileBroadcasting)
                End If


            Catch ex As Exception

                Log.WriteException(ex)
                Log.WriteError("Exception occured, stopping monitor demo")
                'stop the demo running inside this monitor
                Dim dmCmd As New MonitorDemoMode(CmdType.STOP)
                SendDemoCommand(dmCmd)
                demoMode.HandleDemoCommand(dmCmd)

            End Try

        ElseIf (demoMode.demoType = clsDemonstrationModeMonitor.dType.Broadcaster) Then
            ' Button2 makes No the default, so pressing Enter keeps the broadcast running.
            If (MessageBox.Show(My.Resources.welleto.ActionWillKillScreenBroadcast, My.Resources.velravex.EndBroadcastScreen, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then
                clsDemonstrationModeMonitor.CloseDemonstration()
            End If
        End If

        Return errNONE

    End Function

    ''' <summary>
    ''' When _MCR2 is Nothing the frame is dropped without any error.
    ''' </summary>
    Public Sub SendDemoFrame(ByVal frame As NordeDor.ElviLio.Graphics.Frame)
        If Not _MCR2 Is Nothing Then
            Dim MsgData As New MCRMessageData(MCRMessageData.MessageType.DEMO_FRAME_UPDATE, frame)
            _MCR2.SendMessage(MsgData)
        End If
    End Sub

    'Sends out the monitor command
    Public Sub SendDemoCommand(ByVal cmd As MonitorDemoMode)
        If Not _MCR2 Is Nothing Then
            Dim msgData As New MCRMessageData(MCRMessageData.MessageType.DEMO_STARTSTOP, cmd) 'create the pointer
            _MCR2.SendMessage(msgData) 'pass it out
            'feature checker
            If cmd.MyCmd = CmdType.STOP Then
                Me.FeatureManager.ScreenBroadcaster = False
                If (frmProjectorMode.Instance IsNot Nothing AndAlso frmProjectorMode.Instance.Visible = False) Then
                    frmProjectorMode.Instance.Visible = True
                End If
            End If
        End If
    End Sub

    Private Sub demoMode_ChangeSpeedForDemo(ByVal highMode As Boolean)
        If Not _MCR2 Is Nothing Then _MCR2.HighBandWidthDemo = highMode
    End Sub


    ReadOnly Property OutCount() As Integer
        Get
            If _MCR2 IsNot Nothing Then Return _MCR2.OutCount
            ' Returning Nothing from an Integer property yields 0.
            Return Nothing
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Runs on every invalidation and sets IsOutdated both ways, so marks clear once all three
    ''' features are off. Workstations without a viewer item are skipped.
    ''' </summary>
    Private Sub FeatureManager_InvalidateFeatureUse()

        'Get all WKS with version numbers less than 5.3
        'if any of the features are on, ScreenBroadcast, 

        Dim OutdatedFeatures As Boolean

        OutdatedFeatures = FeatureManager.ScreenBroadcaster Or FeatureManager.ReceiveFiles Or FeatureManager.Chat

        Dim OldWks As List(Of NordeDorMonitorWksStatus.WksStatus) = mdiNORDEDOR.Instance.WksStatusWindow.getUserDetailArr(Nothing)

        For Each wks As NordeDorMonitorWksStatus.WksStatus In OldWks
            If wks.WksVersionNumber < 5030000 Then
                Dim imageViewerItem As NordeDor.ElviLio.Monitor.ImageViewerItem = Nothing
                If viewer.getImageViewerItem(wks.UniqueID, imageViewerItem) AndAlso Not imageViewerItem Is Nothing Then
                    imageViewerItem.IsOutdated = OutdatedFeatures
                    ' The message box appears at most once for the life of this form, because
                    ' nothing shown here resets the flag.
                    If OutdatedFeatures AndAlso b_OutdatedFeatureWarning = False Then
                        MessageBox.Show(My.Resources.welleto.OutdatedWorkstations, My.Resources.NordeDor)
                        b_OutdatedFeatureWarning = True
                    End If
                End If
            End If
        Next

    End Sub

    Private Sub GetTakenUsers()
        ' handleTakenUsers runs off the UI thread, so any control updates it makes must be
        ' marshalled back. The thread is a foreground thread and can keep the process alive until
        ' it ends.
        Dim start As New System.Threading.ThreadStart(AddressOf handleTakenUsers)
        Dim getTakenUserThread As New System.Threading.Thread(start)
        getTakenUserThread.Name = "Monitor: Taken Users Thread"
        getTakenUserThread.Start()
    End Sub
End Class

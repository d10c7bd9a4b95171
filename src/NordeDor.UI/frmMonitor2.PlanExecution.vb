' Routes ribbon and menu commands from the monitor window to handlers, then pushes workstation
' control plans (application blocking, URL filtering, attention/locking, polling and shut down)
' through _MCR2. Most Execute methods read the current selection from evaluateSelectedUsers and
' send the request first. Only if that succeeds do they update the notification, the recent-plan
' menus, the global flags, CurrentButtonState and the saved preferences, and then call
' forceUpdate. The attention path sends a copy of GlobalAppBlockPlan's exception list, so it
' relies on the blocking path or other code having set that plan. The Invoke helpers at the end
' use Control.Invoke to run list and status updates on the thread that owns the target window.
Imports NordeDor
Imports NordeDor.ElviLio.Controls.Primitives
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.Surrogates
Imports NordeDor.Common
Imports System.Net.Sockets
Imports System.Threading
Imports System.Collections
Imports NordeDor.ElviLio
Imports NordeDor.ZalvaTro
Imports System.Xml.Serialization
Imports DevComponents.DotNetBar

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region "Mass Action Controls..."

    ''' <summary>
    ''' Matches a command name against the GlobalName of the mdiNORDEDOR ribbon buttons, and also
    ''' against fixed menu and workstation-list names, so several names can share one handler.
    ''' Handlers return an error code. A nonzero code is shown in a message box and logged after the
    ''' Try. If a handler throws, iReturn keeps its earlier value, so the exception is logged but no
    ''' dialog appears. An unmatched name does nothing.
    ''' </summary>
    Public Sub ExecuteCommand(ByVal command As String, Optional ByRef item As DevComponents.DotNetBar.ButtonItem = Nothing)

        Dim iReturn As Integer = 0
        Dim i As mdiNORDEDOR = mdiNORDEDOR.Instance

        Try
            Select Case command
                Case i.bAttention.GlobalName, "mnuAttention"
                    iReturn = ToggleAttention()
                Case i.bApplyAttention.GlobalName
                    iReturn = ToggleAttention()
                Case i.bFreeAttention.GlobalName
                    iReturn = ExecuteAttentionPlan(NordeDor.ElviLio.Monitor.AttentionFlags.Release)
                Case "WksList_Attention_Click"
                    ' In this file LastAttentionFlag is only ever assigned non-Release flags.
                    ' Release here therefore means no attention mode has been recorded, so the
                    ' form opens and the user picks one instead of toggling.
                    If LastAttentionFlag <> AttentionFlags.Release Then
                        iReturn = ToggleAttention()
                    Else
                        iReturn = doAttentionForm()
                    End If
                Case i.bMoreAttention.GlobalName
                    iReturn = doAttentionForm()
                Case i.bAppBlocking.GlobalName, "mnuAppBlocking"
                    ' When a ribbon sub-item was clicked it is passed on, so ToggleBlocking can
                    ' act on that specific entry instead of its default.
                    If (item Is Nothing) Then
                        iReturn = ToggleBlocking()
                    Else
                        iReturn = ToggleBlocking(Nothing, item)
                    End If
                Case "WksList_AppBlock_Click"
                    Dim bn As ProgramBlockPolicy = Nothing
                    ' The default plan counts only if it is set and is not the allow-all entry,
                    ' whose name is "*" followed by the AllowAll resource. For example, a
                    ' preference equal to "*" + AllowAll leaves bn as Nothing and opens the
                    ' blocking form. So does a name that GetAppBlockPlan cannot resolve.
                    If Not (String.IsNullOrEmpty(ServerCon.Preferences.DefaultAppBlockPlan) OrElse ServerCon.Preferences.DefaultAppBlockPlan = String.Format("*{0}", My.Resources.Resources.AllowAll)) Then
                        bn = GetAppBlockPlan(ServerCon.Preferences.DefaultAppBlockPlan)
                    End If
                    If bn Is Nothing Then
                        iReturn = doBlockingForm()
                    Else
                        iReturn = ToggleBlocking()
                    End If
                Case i.bMoreAppBlock.GlobalName
                    iReturn = doBlockingForm()
                Case i.btnAppBlockDefault.GlobalName
                    iReturn = ToggleBlocking()
                ' doStopMCR returns no code. The jump goes straight to the end of the Try with
                ' iReturn still 0, so no error dialog can follow.
                Case i.bStopMCR.GlobalName, "mnuStopMCR"
                    doStopMCR()
                    GoTo proc_Done
                Case i.bUrlWhitelist.GlobalName, "mnuUrlWhitelist"
                    If item Is Nothing Then
                        iReturn = ToggleURLFiltering()
                    Else
                        iReturn = ToggleURLFiltering(Nothing, item)
                    End If
                Case "WksList_UrlWhiteList_Click"
                    Dim bn As UrlWhitelistPolicy = Nothing
                    ' Same rule as the application-blocking case: the URL form opens unless a
                    ' non-allow-all default plan resolves through GetUrlPlan.
                    If Not (String.IsNullOrEmpty(ServerCon.Preferences.DefaultURLWhitelistPlan) OrElse ServerCon.Preferences.DefaultURLWhitelistPlan = String.Format("*{0}", My.Resources.Resources.AllowAll)) Then
                        bn = GetUrlPlan(ServerCon.Preferences.DefaultURLWhitelistPlan)
                    End If
                    If bn Is Nothing Then
                        iReturn = doUrlBlockingForm()
                    Else
                        iReturn = ToggleURLFiltering()
                    End If
                Case i.bMoreURLWhitelist.GlobalName
                    iReturn = doUrlBlockingForm()
                Case i.btnURLWhitelistDefault.GlobalName
                    iReturn = ToggleURLFiltering()
                Case i.bRefresh.GlobalName, "mnuRefresh"
                    ' Refresh acts on the workstations currently selected in the list.
                    Dim arrRefer As ArrayList = evaluateSelectedUsers()
                    If iReturn = 0 Then
                        iReturn = doRefreshThumbs(arrRefer)
                    End If
                Case i.bTransferFile.GlobalName
                    iReturn = doFileTransfer()
                Case i.bRS.GlobalName, "WksList_DetailSS_Click"
                    ' Realtime screenshots use the detail selection rather than
                    ' evaluateSelectedUsers.
                    Dim arrWho As ArrayList = evaluateSelectedUsersDetail()
                    iReturn = HandleRealtimeScreenshotClick(arrWho)
                Case i.btnRSStop.GlobalName
                    iReturn = HandleBtnRSStop()
                Case i.btnRSCapture.GlobalName
                    iReturn = HandleBtnRSCapture()
                Case i.btnRC.GlobalName
                    iReturn = HandleBtnRC()
                Case i.btnPollMonitor.GlobalName
                    iReturn = doPollForm()
                Case i.btnShutDownWks.GlobalName, "WksList_mnuShutdown_Click"
                    iReturn = doShutDownWksForm()
                Case i.btnManageApp.GlobalName
                    If (item Is Nothing) Then
                        iReturn = doOpenApplication(Nothing, Nothing)
                    Else
                        iReturn = doOpenApplication(Nothing, item)
                    End If
                Case i.btnManageCloseApp.GlobalName, "WksList_mnuCloseApplications_CLick"
                    ' The Boolean passed to doCloseApplication is False here and True for the
                    ' close-all button below.
                    iReturn = doCloseApplication(Nothing, False)
                Case i.btnOpenAppDefault.GlobalName
                    iReturn = doOpenApplication(Nothing, Nothing)
                Case "WksList_mnuOpenURL_Click"
                    iReturn = doOpenURLForm()
                Case "WksList_mnuOpenApplications_Click"
                    iReturn = doOpenApplicationForm()
                Case i.btnMoreOpenApp.GlobalName
                    iReturn = doOpenApplicationForm()
                Case i.btnOpenURL.GlobalName
                    iReturn = doOpenURLForm()
                Case i.btnMoreCloseApp.GlobalName
                    iReturn = doCloseApplicationForm()
                Case i.btnCloseAllApps.GlobalName
                    iReturn = doCloseApplication(Nothing, True)
                Case i.btnManageOpenCloseAppList.GlobalName
                    iReturn = doManageOpenCloseAppsListForm()
                Case i.btnManageCloseAppList.GlobalName
                    iReturn = doManageOpenCloseAppsListForm()
                Case i.btnReceiveFiles.GlobalName
                    iReturn = doManageReceiveFiles()
                Case i.btnBroadcastMonitor.GlobalName
                    iReturn = doBroadcastScreen()
                Case "WksList_SendFiles_Click"
                    iReturn = doFileTransfer()
                Case "WksList_RequestFiles_Click"
                    Dim arrWho As ArrayList = evaluateSelectedUsers()
                    ' bAllSelected becomes True exactly when the selection list is non-empty.
                    ' Nothing or an empty list leaves it False.
                    Dim bAllSelected As Boolean = False
                    If arrWho IsNot Nothing AndAlso arrWho.Count > 0 Then
                        bAllSelected = True
                    End If
                    iReturn = doFileReceive(mdiNORDEDOR.Instance, bAllSelected, arrWho)
                Case Else
                    'no key matched!
            End Select
proc_Done:
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' Errors.getMessage turns the handler's code into the text the user sees. The same code is
        ' also written to the log.
        If iReturn <> 0 Then
            MessageBox.Show(mdiNORDEDOR.Instance, Errors.getMessage(iReturn), My.Resources.Resources.ErrorMsg)
            Log.WriteError(iReturn, "Error in frmMonitor.ExecuteCommand")
        End If
    End Sub

    ''' <summary>
    ''' Checks whether all installed versions are up to date.
    ''' </summary>
    ''' <returns>0 if all versions are up to date</returns>
    Public Function DetectNordeDorVersion() As Integer
        '0 is current
        'This function should return 0 if all NordeDor versions are up to date
    End Function
#End Region

#Region "Blocking..."
    ''' <summary>
    ''' Sends a blocking plan to the selected workstations, or to all of them when the selection is
    ''' Nothing or empty. If _MCR2.SetBlocking fails, the method returns before any local state
    ''' changes. Otherwise it records the plan in the recent list and shows a notification. It then
    ''' updates the global flag, button state and preferences, and finishes with forceUpdate, whose
    ''' code becomes the result.
    ''' </summary>
    Public Function ExecuteAppBlockingPlan(ByVal plan As ProgramBlockPolicy) As Integer
        Dim iReturn As Integer = 0

        Dim arrSelectedWork As ArrayList = evaluateSelectedUsers()

        If iReturn <> 0 Then Return iReturn

        Try
            ' For a real plan, the plan's detection flags are copied onto its exception list
            ' before sending. The allow-all plan is sent as it is. Any exception while copying is
            ' ignored and sending goes ahead.
            If plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                plan.exceptionList.UseAdvanceGameDetection = plan.AdvanceGameDetection
            End If
            If plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                plan.exceptionList.UseBlockModernApps = plan.BlockModernApps
            End If
        Catch ex As Exception
        End Try

        ' The exception list sent comes from plan.Copy. Copy is called again for the recent list
        ' and for GlobalAppBlockPlan.
        iReturn = _MCR2.SetBlocking(plan.policyName, plan.state, plan.Copy.exceptionList, arrSelectedWork)

        If iReturn <> 0 Then Return iReturn


        AddRecentAppBlockingPlan(plan.Copy())
        ReloadAppBlockingSubItems()

        Dim nameSelectedWorks As String = String.Empty
        Dim message As String = String.Empty

        ' Example: three selected workstations and plan "Games" give
        ' AppliedApplicationBlockingToSomeWks formatted with "Games" and "3". Releasing from the
        ' same three uses the released-from-some text with "3".
        If arrSelectedWork IsNot Nothing AndAlso arrSelectedWork.Count > 0 Then
            nameSelectedWorks = arrSelectedWork.Count.ToString()
            If plan.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                message = String.Format(My.Resources.Resources.ReleasedApplicationBlockingPlanFromSomeWks, nameSelectedWorks)
            Else
                message = String.Format(My.Resources.Resources.AppliedApplicationBlockingToSomeWks, plan.policyName, nameSelectedWorks)
            End If
        Else
            If plan.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                ' When blocking is released from all workstations while URL filtering is still on,
                ' a separate message tells the user filtering remains.
                If CurrentButtonState.UrlfilterOn Then
                    message = My.Resources.Resources.ReleasedApplicationBlockingPlanFromAllWksFilteringStillApplied
                Else
                    message = My.Resources.Resources.ReleasedApplicationBlockingPlanFromAllWks
                End If
            Else
                message = String.Format(My.Resources.Resources.AppliedApplicationBlockingToAllWks, plan.policyName)
            End If
        End If

        ShowNotificationMessage(message)

        ' SubsetBlocking is True for any real plan and False for the allow-all release.
        Dim SubsetBlocking As Boolean = (plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll))

        ' The plan counts as global only when the selection is Nothing, not merely empty, and a
        ' real plan is being applied. A release always clears the flag.
        AppBlockIsGlobal = If(arrSelectedWork Is Nothing AndAlso SubsetBlocking, True, False)

        If AppBlockIsGlobal Then
            ' GlobalAppBlockPlan holds the last plan applied to everyone. Its exception list is
            ' what the attention methods send with each locking request.
            GlobalAppBlockPlan = plan.Copy()
        End If

        CurrentButtonState.AppblockOn = SubsetBlocking

        If SubsetBlocking Then
            ' Only real plans are remembered, so after a release LastAppPlan and the saved
            ' preference still name the last plan used.
            LastAppPlan = plan.policyName
            ServerCon.Preferences.SelectedAppBlockPlan = plan.policyName
        End If

        If AppBlockIsGlobal Then
            If SubsetBlocking Then
                CheckAppBlockButtonLastUsedSubitem()
            Else
                UncheckAppBlockButtonLastUsedSubitem()
            End If
        End If

        ' forceUpdate runs after all state changes, so a failure here is logged and returned but
        ' nothing is rolled back.
        iReturn = forceUpdate()

        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Sends a blocking plan to an explicit workstation list without reading the selection or
    ''' touching notifications, menus or button state. Only the game-detection flag is copied onto
    ''' the exception list here.
    ''' </summary>
    Public Function ExecuteDirectedAppBlockingPlan(ByVal plan As ProgramBlockPolicy, ByVal arr As ArrayList) As Integer
        Dim iReturn As Integer = 0

        Try
            If plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                plan.exceptionList.UseAdvanceGameDetection = plan.AdvanceGameDetection
            End If
        Catch ex As Exception
        End Try

        iReturn = _MCR2.SetBlocking(plan.policyName, plan.state, plan.Copy.exceptionList, arr)
        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If
        Return iReturn
    End Function

    ''' <summary>
    ''' Sends a URL whitelist to an explicit list. The application exception list from pol goes with
    ''' it, so pol must not be Nothing. No local state is changed.
    ''' </summary>
    Public Function ExecuteDirectedURLFilteringPlan(ByVal plan As UrlWhitelistPolicy, ByVal arr As ArrayList, ByVal pol As ProgramBlockPolicy) As Integer
        Dim iReturn As Integer = 0

        iReturn = _MCR2.SetUrlBlocking(plan.policyName, plan.state, plan.exceptionList, arr, pol.Copy.exceptionList)
        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If
        Return iReturn
    End Function

    ''' <summary>
    ''' Follows the same sequence as ExecuteAppBlockingPlan, sending the whitelist together with
    ''' pol's application exception list. A real plan also triggers ShowFilteringCompatibility. The
    ''' plan itself, not a copy, goes into the recent list. The release message does not depend on
    ''' the blocking state.
    ''' </summary>
    Public Function ExecuteURLFilteringPlan(ByVal plan As UrlWhitelistPolicy, ByVal pol As ProgramBlockPolicy) As Integer

        Dim iReturn As Integer = 0

        Dim arrSelectedWork As ArrayList = evaluateSelectedUsers()

        If iReturn <> 0 Then Return iReturn

        iReturn = _MCR2.SetUrlBlocking(plan.policyName, plan.state,
                                       plan.exceptionList, arrSelectedWork, pol.Copy.exceptionList)
        If iReturn <> 0 Then Return iReturn

        If plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll) Then
            ShowFilteringCompatibility()
        End If

        AddRecentURLWhitelistPlan(plan)
        ReloadURLWhitelistSubItems()

        Dim nameSelectedWorks As String = String.Empty
        Dim message As String = String.Empty

        If arrSelectedWork IsNot Nothing AndAlso arrSelectedWork.Count > 0 Then
            nameSelectedWorks = arrSelectedWork.Count.ToString()
            If plan.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                message = String.Format(My.Resources.Resources.ReleasedURLFilteringFromSomeWks, nameSelectedWorks)
            Else
                message = String.Format(My.Resources.Resources.AppliedURLFilteringToSomeWks, plan.policyName, nameSelectedWorks)
            End If
        Else
            If plan.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                message = String.Format(My.Resources.Resources.ReleasedURLFilteringFromAllWks)
            Else
                message = String.Format(My.Resources.Resources.AppliedURLFilteringToAllWks, plan.policyName)
            End If
        End If

        ShowNotificationMessage(message)

        Dim SubsetBlocking As Boolean = (plan.policyName <> String.Format("*{0}", My.Resources.Resources.AllowAll))

        ' As with blocking, the URL plan is global only for a Nothing selection and a real plan.
        ' GlobalURLPlan is then replaced by a copy.
        URLPlanIsGlobal = If(arrSelectedWork Is Nothing AndAlso SubsetBlocking, True, False)

        If URLPlanIsGlobal Then
            GlobalURLPlan = plan.Copy()
        End If

        CurrentButtonState.UrlfilterOn = SubsetBlocking

        If SubsetBlocking Then
            ' Only real plans update LastURLPlan and the SelectedURLPlan preference, so a release
            ' keeps the previous name.
            LastURLPlan = plan.policyName
            ServerCon.Preferences.SelectedURLPlan = plan.policyName
        End If

        If URLPlanIsGlobal Then
            If SubsetBlocking Then
                CheckURLWhitelistButtonLastUsedSubitem()
            Else
                UncheckURLWhitelistButtonLastUsedSubitem()
            End If
        End If

        iReturn = forceUpdate()
        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If

        Return iReturn
    End Function

#End Region

#Region "Attention/Locking..."
    ''' <summary>
    ''' The parameter named AttentionFlags hides the enum of the same name, so the enum members are
    ''' written fully qualified. The locking request carries the saved attention message and a copy
    ''' of GlobalAppBlockPlan's exception list, so GlobalAppBlockPlan must be set before this runs.
    ''' </summary>
    Private Function ExecuteAttentionPlan(ByVal AttentionFlags As Integer) As Integer
        Dim iReturn As Integer = 0

        Dim arrSelectedWork As ArrayList = evaluateSelectedUsers()

        If iReturn <> 0 Then Return iReturn

        iReturn = _MCR2.SetLocking(AttentionFlags, ServerCon.Preferences.AttentionMessage, arrSelectedWork, GlobalAppBlockPlan.exceptionList.Copy())
        If iReturn <> 0 Then Return iReturn

        Dim nameSelectedWorks As String = String.Empty
        Dim message As String = String.Empty

        If arrSelectedWork IsNot Nothing AndAlso arrSelectedWork.Count > 0 Then
            nameSelectedWorks = arrSelectedWork.Count.ToString()
            ' Only Release, LockInput and All pick a message. Any other flag value leaves message
            ' empty, and that empty text is still passed to ShowNotificationMessage.
            Select Case AttentionFlags
                Case NordeDor.ElviLio.Monitor.AttentionFlags.Release
                    message = String.Format(My.Resources.Resources.ReleasedAttentionMessageFromSomeWks, nameSelectedWorks)
                Case NordeDor.ElviLio.Monitor.AttentionFlags.LockInput
                    ' For a partial selection the keyboard/mouse message comes from the rallevel
                    ' resources and does not include the count.
                    message = My.Resources.rallevel.AppliedKeyboardMouse
                Case NordeDor.ElviLio.Monitor.AttentionFlags.All
                    message = String.Format(My.Resources.Resources.AppliedAttentionMessageToSomeWks, ServerCon.Preferences.AttentionMessage, nameSelectedWorks)
            End Select
        Else
            nameSelectedWorks = "all"
            Select Case AttentionFlags
                Case NordeDor.ElviLio.Monitor.AttentionFlags.Release
                    message = My.Resources.Resources.ReleasedAttentionMessageFromAllWks
                Case NordeDor.ElviLio.Monitor.AttentionFlags.LockInput
                    message = My.Resources.Resources.AppliedKeyboardMouseLockToAllWks
                Case NordeDor.ElviLio.Monitor.AttentionFlags.All
                    message = String.Format(My.Resources.Resources.AppliedAttentionMessageToAllWks, ServerCon.Preferences.AttentionMessage)
            End Select
        End If

        ShowNotificationMessage(message)

        Dim SubsetBlocking As Boolean = (AttentionFlags <> NordeDor.ElviLio.Monitor.AttentionFlags.Release)

        AttentionIsGlobal = If(arrSelectedWork Is Nothing AndAlso SubsetBlocking, True, False)

        ' Any non-Release flag marks attention as on in the button state, whether it applies to
        ' all workstations or only some.
        CurrentButtonState.AttentionOn = SubsetBlocking

        If SubsetBlocking Then
            ' Only active modes are stored, which lets ExecuteCommand's list-menu attention case
            ' toggle back to the last mode used.
            LastAttentionFlag = AttentionFlags
            ServerCon.Preferences.AttentionFlags = AttentionFlags
        End If

        'Notify RCReceiver if Attention/ViewScreen is currently being displayed and broadcast.
        If frmRCReceiver.Instance IsNot Nothing Then
            ' The event is raised when the remote view window exists and either every workstation
            ' was targeted (a Nothing selection) or the selection includes the workstation being
            ' viewed. An empty list raises no event.
            If arrSelectedWork Is Nothing OrElse (arrSelectedWork IsNot Nothing AndAlso arrSelectedWork.Contains(ViewScreenWorkstationID)) Then
                RaiseEvent AttentionAppliedToViewScreenedWorkstation(AttentionFlags)
            End If
        End If

        iReturn = forceUpdate()
        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If


        Return iReturn
    End Function

    ''' <summary>
    ''' A directed version that takes the target list directly and always uses the view-screen
    ''' message resources. Unlike ExecuteAttentionPlan it does not change
    ''' CurrentButtonState.AttentionOn. It still updates AttentionIsGlobal, the last flag and the
    ''' preference.
    ''' </summary>
    Private Function ExecuteDirectedAttentionPlan(ByVal AttentionFlags As Integer, ByVal arr As ArrayList) As Integer
        Dim iReturn As Integer = 0

        iReturn = _MCR2.SetLocking(AttentionFlags, ServerCon.Preferences.AttentionMessage, arr, GlobalAppBlockPlan.exceptionList.Copy())
        If iReturn <> 0 Then Return iReturn

        Dim nameSelectedWorks As String = String.Empty
        Dim message As String = String.Empty

        If arr IsNot Nothing AndAlso arr.Count > 0 Then
            nameSelectedWorks = arr.Count.ToString
        Else
            nameSelectedWorks = My.Resources.rallevel.All
        End If

        Select Case AttentionFlags
            Case NordeDor.ElviLio.Monitor.AttentionFlags.Release
                message = My.Resources.rallevel.ReleaseAttentionViewScreen
            Case NordeDor.ElviLio.Monitor.AttentionFlags.LockInput
                message = My.Resources.rallevel.AppliedKeyboardMouse
            Case NordeDor.ElviLio.Monitor.AttentionFlags.All
                message = String.Format(My.Resources.rallevel.AppliedAttentionViewScreen, ServerCon.Preferences.AttentionMessage)
        End Select

        ShowNotificationMessage(message)

        Dim SubsetBlocking As Boolean = (AttentionFlags <> NordeDor.ElviLio.Monitor.AttentionFlags.Release)

        AttentionIsGlobal = If(arr Is Nothing AndAlso SubsetBlocking, True, False)

        If SubsetBlocking Then
            LastAttentionFlag = AttentionFlags
            ServerCon.Preferences.AttentionFlags = AttentionFlags
        End If

        'Notify RCReceiver if Attention/ViewScreen is currently being displayed and broadcast.
        If frmRCReceiver.Instance IsNot Nothing Then
            If arr Is Nothing OrElse (arr IsNot Nothing AndAlso arr.Contains(ViewScreenWorkstationID)) Then
                RaiseEvent AttentionAppliedToViewScreenedWorkstation(AttentionFlags)
            End If
        End If
        iReturn = forceUpdate()
        If iReturn <> 0 Then
            Log.WriteError(iReturn, Errors.getMessage(iReturn))
        End If

        Return iReturn
    End Function
#End Region

#Region "Polling..."
    ''' <summary>
    ''' A Nothing poll is replaced by a new default MonitorPoll. SetPoll's code is returned
    ''' directly, with no notification or forceUpdate.
    ''' </summary>
    Public Function ExecuteMonitorPoll(ByVal newPoll As MonitorPoll) As Integer
        Dim iReturn As Integer = 0
        If newPoll Is Nothing Then
            newPoll = New MonitorPoll()
        End If
        Return _MCR2.SetPoll(newPoll)
    End Function
#End Region

#Region "Shut Downs..."
    ''' <summary>
    ''' The given list is used only when the call is directed from the view screen and names exactly
    ''' one workstation. Otherwise the current selection is used. For example, directed with two
    ''' entries falls back to the selection.
    ''' </summary>
    Public Function ExecuteShutDownWks(ByVal newShutDown As MonitorEventShutDown, ByVal isDirectedViewScreen As Boolean, ByVal arrWho As ArrayList) As Integer
        Dim iReturn As Integer = 0
        Dim arrRefer As ArrayList

        If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
            arrRefer = arrWho
        Else
            arrRefer = evaluateSelectedUsers()
        End If

        iReturn = _MCR2.MCRSendShutDownWks(newShutDown, arrRefer)
        If iReturn <> 0 Then Return iReturn

        Dim numberSelectedWorks As String = String.Empty
        Dim message As String = String.Empty
        Dim msg As String = String.Empty

        If arrRefer IsNot Nothing AndAlso arrRefer.Count > 0 Then
            numberSelectedWorks = arrRefer.Count.ToString
        Else
            numberSelectedWorks = My.Resources.rallevel.All
        End If
        ' Shut down takes precedence over restart. When neither flag is set the request is treated
        ' as a log off, and the message text follows the same order.
        If newShutDown.DoShutDown Then
            msg = My.Resources.Resources.ShutDownMachines
        ElseIf newShutDown.DoRestart Then
            msg = My.Resources.Resources.RestartMachines
        Else
            msg = My.Resources.Resources.LogOffMachines
        End If
        ' Example: a restart sent to 3 workstations formats MessageSent with RestartMachines and
        ' "3". With no selection, the rallevel All text replaces the count.
        message = String.Format(My.Resources.rallevel.MessageSent, msg, numberSelectedWorks)

        mdiNORDEDOR.Instance.ShowNotifyIcon(message)

        Return iReturn

    End Function

#End Region

#Region "Invokation Delegate Calls..."
    ''' <summary>
    ''' Each Invoke helper packs its arguments into an array whose order must match the target
    ''' method's parameters. Control.Invoke then runs the target synchronously on the thread that
    ''' owns the control. If the control cannot be invoked yet, the exception is logged instead of
    ''' propagating.
    ''' </summary>
    Private Sub InvokePurgeDeletedItems(ByVal myData As DataTable)

        Dim d As New _PurgeDeletedDelegate(AddressOf PurgeDeletedItems)
        Dim args(0) As Object
        args(0) = myData
        Try

            ' This helper targets viewer, while the other helpers target mdiNORDEDOR's
            ' WksStatusWindow.
            viewer.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The workstation Guid must come first and its state second, matching ProcessWks's parameters.
    ''' </summary>
    Private Sub InvokeProcessWks(ByVal gWho As Guid, ByVal wksState As MonitorEventWksState)
        Dim d As New _ProcessWks(AddressOf ProcessWks)
        Dim args(1) As Object
        args(0) = gWho
        args(1) = wksState
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub InvokeLoadWksList(ByVal myData As DataTable)
        Dim d As New _LoadWksListDelegate(AddressOf LoadWksList)
        Dim args(0) As Object
        args(0) = myData
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub InvokeLoadExpectedWksList(ByVal ds As DataSet)
        Dim d As New _LoadExpectedWksListDelegate(AddressOf LoadExpectedWksList)
        Dim args(0) As Object
        args(0) = ds
        Try

            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d, args)
        Catch ex As Exception
            ' Unlike the other helpers, a failure here is logged without the extra formatted line.
            Log.WriteException(ex)
        End Try
    End Sub
#End Region
#Region "Controls..."
#End Region
#Region "Member Variables..."
#End Region

End Class

' Sends file-transfer, open-application, close-application and open-URL commands to client
' workstations through _MCR2, first adjusting application-blocking and URL-whitelist plans so that
' whatever is opened is not blocked on arrival. Public do* entry points check state or ask the
' user, then hand off to private Execute* methods. Each Execute* method resolves its targets,
' sends the command, and reports the target count or "all" in a notification. The Modify* helpers
' copy a matching plan, edit its exception list and push it per user. The global-plan branches
' edit the shared GlobalAppBlockPlan and GlobalURLPlan fields in place. Failures are logged and
' the methods return an error code, with 0 meaning success or nothing sent.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Tcx.PPTFC
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Imports Microsoft.Win32
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Monitor

Imports NordeDor.ElviLio.Controls
Imports NordeDor.Common.Database

Imports PowerPointImport

Imports NordeDor.Common.DatabaseAssess4

Imports System.Windows.Forms.Integration

Imports NordeDor.ElviLio.Controls.ContentImport



Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region "misc vars"
#End Region

#Region "property pages"
    Public Function doFileTransfer(ByRef frmOwner As Form, isDirectedViewScreen As Boolean, arrList As ArrayList) As Integer
        Dim iRet As Integer = 0
        Try
            ' Servers below this version cannot take file transfers, so the user is told and 0 is
            ' returned; callers see no error code and nothing else runs.
            If (ServerCon.Srv.ServerVersionNumber < 5010000) Then 'sendFiles support
                MessageBox.Show(Me, My.Resources.mwoodsmall.SendFileUnsupported, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                Return iRet
            End If

            ' The checks run in this order, and the first feature already active wins:
            ' broadcasting a screen, requesting files, a running session demonstration, then an
            ' open screen-broadcaster form. Each one only shows a message and leaves iRet at 0.
            If (FeatureManager.ScreenBroadcaster) Then
                MessageBox.Show(Me, My.Resources.mwoodsmall.CurrentlyBroadcastingScreen, My.Resources.mwoodsmall.TransferFiles, MessageBoxButtons.OK)
            ElseIf (FeatureManager.ReceiveFiles) Then
                MessageBox.Show(Me, My.Resources.mwoodsmall.CurrentlyRequestingFiles, My.Resources.mwoodsmall.TransferFiles, MessageBoxButtons.OK)
            ElseIf (ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionX.bDemonstrationRunning) Then
                MessageBox.Show(Me, My.Resources.mwoodsmall.CurrentlyBroadcastingSession, My.Resources.mwoodsmall.TransferFiles, MessageBoxButtons.OK)
            ElseIf (frmDMBasicInit.Instance IsNot Nothing) Then
                MessageBox.Show(Me, My.Resources.mwoodsmall.PleaseExitScreenbroadcaster, My.Resources.mwoodsmall.TransferFiles, MessageBoxButtons.OK)
            Else
                ' The flag is raised before the dialog opens. If anything in this branch throws,
                ' the catch clears it so it is not left set after a failed start.
                FeatureManager.TransferFiles = True


                Dim frm As New frmFileTransfer(_MCR2, isDirectedViewScreen, arrList)
                ' The handler is attached before ShowDialog so it is in place when the modal
                ' dialog closes; ShowDialog blocks until then.
                AddHandler frm.FormClosed, AddressOf frmFileTransfer_Closed
                frm.ShowDialog(frmOwner)
                ' Runs only after the modal file-transfer dialog has returned.
                forceUpdate()

            End If

        Catch ex As Exception
            ' Any exception becomes this fixed error code, which is both logged and returned to
            ' the caller.
            iRet = Errors.ERR_MCR_DO_FILETRANSFER_EX
            Log.WriteException(ex, iRet)


            FeatureManager.TransferFiles = False
        End Try
        Return iRet
    End Function

    Public Function doOpenApplication(Optional ByVal inApp As ApplicationInfo = Nothing, Optional ByRef item As ButtonItem = Nothing) As Integer
        Dim iRet As Integer = 0
        Try
            ' With no application given, the preferred default is used only when it is set and its
            ' text is non-empty. Otherwise the application menu button is expanded so the user can
            ' choose instead; that button is the one passed in, or the main window's manage-app
            ' button.
            If (inApp Is Nothing) Then
                If (ServerCon.Preferences.DefaultOpenApplication IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(ServerCon.Preferences.DefaultOpenApplication.ToString())) Then
                    Dim appPackage As New MonitorEventAppPackage
                    appPackage.Apps.Add(ServerCon.Preferences.DefaultOpenApplication)

                    ' Passing False with no arrWho means the targets come from the current
                    ' selection via evaluateSelectedUsers.
                    iRet = ExecuteOpenApplication(appPackage, False)
                Else
                    Dim btnItem As ButtonItem = item
                    If (item Is Nothing) Then btnItem = mdiNORDEDOR.Instance.btnManageApp
                    btnItem.Expanded = True
                End If
            Else
                Dim appPackage As New MonitorEventAppPackage
                appPackage.Apps.Add(inApp)

                iRet = ExecuteOpenApplication(appPackage, False)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function


    ''' <summary>
    ''' Short form for menu use: never directed and with no explicit target list, so the targets
    ''' come from the current selection.
    ''' </summary>
    Public Function doCloseApplication(Optional ByVal inApp As ApplicationInfo = Nothing, Optional ByVal bCloseAll As Boolean = False) As Integer
        Dim iRet As Integer = 0
        Try
            iRet = doCloseApplication(inApp, bCloseAll, False)
        Catch ex As Exception
            Log.WriteException(ex)
            Return iRet
        End Try
        Return iRet
    End Function

    Public Function doCloseApplication(inApp As ApplicationInfo, bCloseAll As Boolean, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try
            ' No application and no close-all request means the user picks through
            ' doCloseApplicationForm. Every other case first asks for Yes/No confirmation because
            ' closing may lose workstation data.
            If inApp Is Nothing AndAlso Not bCloseAll Then
                iRet = doCloseApplicationForm()
            Else
                Dim res As DialogResult = MessageBox.Show(My.Resources.Resources.WorkstationDataLossWarning, My.Resources.Resources.CloseVisibleApplications, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If (res = Windows.Forms.DialogResult.Yes) Then
                    Dim appPackage As New MonitorEventAppPackage
                    ' For a close-all request with no application, the package is sent with an
                    ' empty Apps list.
                    If inApp IsNot Nothing Then
                        appPackage.Apps.Add(inApp)
                    End If
                    ' ForceClose follows the preference when preferences are loaded; otherwise the
                    ' package keeps its own default.
                    If ServerCon.Preferences IsNot Nothing Then
                        appPackage.ForceClose = ServerCon.Preferences.ForceCloseApplications
                    End If
                    Log.WriteFormatted("Close Applications", String.Format("User choose to issue a Close Application (ForceClose = {0}) command.", appPackage.ForceClose.ToString()))
                    iRet = ExecuteCloseApplication(appPackage, isDirectedViewScreen, arrWho)
                Else
                    Log.WriteFormatted("Close Applications", "User choose not to issue the Close Visible Applications command.")
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function


    Public Function ExecuteOpenApplication(ByVal inAppPkg As ElviLio.Monitor.MonitorEventAppPackage, isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try
            Dim arrUsers As ArrayList

            ' The explicit list is used only when the call is directed and it holds exactly one
            ' entry. For example, an arrWho with two entries is ignored and the current selection
            ' is used instead. ModifyAppBlockingPlan applies the same test to pick its users.
            If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
                arrUsers = arrWho
            Else
                arrUsers = evaluateSelectedUsers()
            End If

            ' The blocking plans are changed before the open command is sent, so the program is
            ' already exempt when it starts. The return value is not checked, so a plan failure
            ' does not stop the open.
            ModifyAppBlockingPlan(inAppPkg, isDirectedViewScreen, arrWho)

            iRet = _MCR2.MCRSendOpenApp(inAppPkg, arrUsers)

            ' On a send failure the recent list, submenu and notification are all skipped, and the
            ' send code is returned as-is.
            If (iRet <> 0) Then Return iRet

            AddRecentOpenApplication(inAppPkg)
            ReloadOpenApplicationsSubItems()

            Dim strMachine As String = String.Empty
            Dim strNotification As String = String.Empty


            ' Example: three selected machines give "3". A Nothing or empty list gives "all",
            ' matching how the command was sent without specific targets.
            If arrUsers IsNot Nothing AndAlso arrUsers.Count > 0 Then
                strMachine = arrUsers.Count.ToString()
            Else
                strMachine = "all"
            End If
            strNotification = String.Format(My.Resources.mwoodsmall.SuccessfullyAppliedOpenApps, inAppPkg.ToString(), strMachine)
            ShowNotificationMessage(strNotification)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return iRet
    End Function


    ''' <summary>
    ''' Exempts the programs being opened from each target's blocking plan. Plans in state 2 get
    ''' them added to the exception list, and other states get them removed from it. Preference
    ''' plans are searched first, then the server's global rules.
    ''' </summary>
    Private Function ModifyAppBlockingPlan(ByVal inAppPkg As ElviLio.Monitor.MonitorEventAppPackage, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try


            Dim arrTargettedPrograms As New ArrayList
            Dim arrUsers As ArrayList
            ' Unlike the plain user lists used for sending, these detail lists hold WksStatus
            ' entries, which carry each user's plan names and feature flags.
            If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
                arrUsers = evaluateGetUsersDetail(arrWho)
            Else
                arrUsers = evaluateSelectedUsersDetail()
            End If


            ' netsh.exe is always part of the targeted set, whatever applications are in the
            ' package.
            Dim tmpPrg As New ProgramListing
            tmpPrg.progInternalName = "netsh.exe"
            tmpPrg.progTitle = "netsh.exe"
            arrTargettedPrograms.Add(tmpPrg)

            For Each currApp As ApplicationInfo In inAppPkg.Apps
                ' Each application has its own Try, so one bad entry is logged and skipped while
                ' the rest are still targeted.
                Try
                    Dim appListing As New ProgramListing
                    appListing.progInternalName = currApp.InternalName
                    appListing.progTitle = currApp.FileName
                    arrTargettedPrograms.Add(appListing)

                    ' Opening iexplore also targets ieuser.exe, so both executables get the same
                    ' exception treatment.
                    If currApp.InternalName.Equals("iexplore", StringComparison.InvariantCultureIgnoreCase) Then
                        Dim ieUserListing As New ProgramListing
                        ieUserListing.progInternalName = "ieuser.exe"
                        ieUserListing.progTitle = "ieuser.exe"
                        arrTargettedPrograms.Add(ieUserListing)
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            Next

            ' A Nothing detail list falls through to the global-plan branch further down instead
            ' of per-user plans.
            If arrUsers IsNot Nothing Then

                Dim ds As New DataSet
                ' The server's global rules are fetched once per call, not once per user. Each
                ' row's appblkrule_xml is deserialized, and rows that throw or yield Nothing are
                ' logged or dropped without stopping the loop.
                Dim code As Integer = ServerCon.Srv.MCRGetGlobalBlockingRules(ServerCon.User.gNodeID, ds)
                Dim arrGlobalAppPlans As New ArrayList
                If (code = 0) AndAlso (ds.Tables.Count <> 0) Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        Try
                            Dim tmpGrp As ProgramBlockPolicy = ProgramBlockPolicy.xmlDeserialize(row("appblkrule_xml").ToString)
                            If tmpGrp IsNot Nothing Then arrGlobalAppPlans.Add(tmpGrp)
                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try
                    Next
                End If
                For Each user As NordeDorMonitorWksStatus.WksStatus In arrUsers
                    ' Only users whose Application flag is set have a plan adjusted; all others
                    ' are skipped.
                    If user.Application Then
                        If ServerCon.Preferences IsNot Nothing Then
                            Try
                                Dim bUpdate As Boolean = False
                                ' The first preference plan whose policyName equals the user's
                                ' AppPlanName is used. It is edited as a Copy so the stored
                                ' preference stays unchanged.
                                For appBlockPlanIterator As Integer = 0 To ServerCon.Preferences.AppBlockPlans.Count - 1
                                    If ServerCon.Preferences.AppBlockPlans(appBlockPlanIterator).policyName = user.AppPlanName Then
                                        Dim tmpAppPlan As ProgramBlockPolicy = ServerCon.Preferences.AppBlockPlans(appBlockPlanIterator).Copy
                                        ' State 2 appends the targeted programs to the exception
                                        ' list; any other state removes them from it.
                                        If tmpAppPlan.state = 2 Then
                                            Dim beforeCount As Integer = tmpAppPlan.exceptionList.programs.Count
                                            For Each prog As ProgramListing In arrTargettedPrograms
                                                tmpAppPlan.exceptionList.programs.Add(prog)
                                            Next
                                            ' The copy is pushed only when the list size actually
                                            ' changed. For example, 5 entries before and 7 after
                                            ' means it is sent; no change means no push.
                                            If Not tmpAppPlan.exceptionList.programs.Count = beforeCount Then
                                                Dim listUser As New ArrayList
                                                ' The edited copy is sent only to this one
                                                ' workstation, identified by its UniqueID as a
                                                ' string.
                                                listUser.Add(user.UniqueID.ToString())
                                                ExecuteDirectedAppBlockingPlan(tmpAppPlan, listUser)
                                            End If
                                        Else
                                            Dim beforeCount As Integer = tmpAppPlan.exceptionList.programs.Count
                                            For Each prog As ProgramListing In arrTargettedPrograms
                                                tmpAppPlan.exceptionList.programs.Remove(prog)
                                            Next
                                            If Not tmpAppPlan.exceptionList.programs.Count = beforeCount Then
                                                Dim listUser As New ArrayList
                                                listUser.Add(user.UniqueID.ToString())
                                                ExecuteDirectedAppBlockingPlan(tmpAppPlan, listUser)
                                            End If
                                        End If
                                        bUpdate = True
                                        Exit For
                                    End If

                                Next

                                ' The server's global rules are searched only when no preference
                                ' plan matched the user's plan name. They get the same
                                ' add-or-remove and push logic.
                                If bUpdate = False Then
                                    For appBlockPlanIterator As Integer = 0 To arrGlobalAppPlans.Count - 1
                                        If CType(arrGlobalAppPlans(appBlockPlanIterator), ProgramBlockPolicy).policyName = user.AppPlanName Then
                                            Dim tmpAppPlan As ProgramBlockPolicy = CType(arrGlobalAppPlans(appBlockPlanIterator), ProgramBlockPolicy).Copy
                                            If tmpAppPlan.state = 2 Then
                                                Dim beforeCount As Integer = tmpAppPlan.exceptionList.programs.Count
                                                For Each prog As ProgramListing In arrTargettedPrograms
                                                    tmpAppPlan.exceptionList.programs.Add(prog)
                                                Next
                                                If Not tmpAppPlan.exceptionList.programs.Count = beforeCount Then
                                                    Dim listUser As New ArrayList
                                                    listUser.Add(user.UniqueID.ToString())
                                                    ExecuteDirectedAppBlockingPlan(tmpAppPlan, listUser)
                                                End If
                                            Else
                                                Dim beforeCount As Integer = tmpAppPlan.exceptionList.programs.Count
                                                For Each prog As ProgramListing In arrTargettedPrograms
                                                    tmpAppPlan.exceptionList.programs.Remove(prog)
                                                Next
                                                If Not tmpAppPlan.exceptionList.programs.Count = beforeCount Then
                                                    Dim listUser As New ArrayList
                                                    listUser.Add(user.UniqueID.ToString())
                                                    ExecuteDirectedAppBlockingPlan(tmpAppPlan, listUser)
                                                End If

                                            End If
                                            Exit For
                                        End If
                                    Next

                                End If
                            Catch ex As Exception
                                Log.WriteException(ex)
                            End Try
                        End If
                    End If
                Next
            Else
                ' With no per-user details, the shared GlobalAppBlockPlan is edited directly
                ' rather than a copy, so its changes stay in that field for later calls. This
                ' happens only when app blocking is global.
                If AppBlockIsGlobal AndAlso (GlobalAppBlockPlan IsNot Nothing) Then
                    If GlobalAppBlockPlan.state = 2 Then
                        Dim beforeCount As Integer = GlobalAppBlockPlan.exceptionList.programs.Count
                        For Each prog As ProgramListing In arrTargettedPrograms
                            GlobalAppBlockPlan.exceptionList.programs.Add(prog)
                        Next
                        If Not GlobalAppBlockPlan.exceptionList.programs.Count = beforeCount Then
                            ' Nothing as the user list is passed for the global case instead of a
                            ' single UniqueID.
                            ExecuteDirectedAppBlockingPlan(GlobalAppBlockPlan, Nothing)
                        End If
                    Else
                        Dim beforeCount As Integer = GlobalAppBlockPlan.exceptionList.programs.Count
                        For Each prog As ProgramListing In arrTargettedPrograms
                            GlobalAppBlockPlan.exceptionList.programs.Remove(prog)
                        Next
                        If Not GlobalAppBlockPlan.exceptionList.programs.Count = beforeCount Then
                            ExecuteDirectedAppBlockingPlan(GlobalAppBlockPlan, Nothing)
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function


    ''' <summary>
    ''' Whitelists the URL's host and its subdomains in each target's URL plan, but only for plans
    ''' in state 2. Unlike ModifyAppBlockingPlan, there is no fallback to server-side global rules.
    ''' </summary>
    Private Function ModifyURLWhiteListPlan(ByVal inURL As ElviLio.Monitor.MonitorEventURL, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try

            Dim tempName As String
            ' In VB, comparing a String to Nothing treats Nothing as an empty string, so an empty
            ' host name also skips all work.
            If (inURL.HostName <> Nothing) Then

                Dim arrTargettedPrograms As New ArrayList
                Dim arrUsers As ArrayList
                If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
                    arrUsers = evaluateGetUsersDetail(arrWho)
                Else
                    arrUsers = evaluateSelectedUsersDetail()
                End If

                tempName = inURL.HostName

                Dim exceptURL As New UrlEntry
                Dim exceptURLSub As New UrlEntry

                ' Two entries are made per host. For example, a host of example.org yields
                ' "example.org" and "*.example.org".
                exceptURL.strUrlName = tempName
                exceptURLSub.strUrlName = "*." + tempName

                If arrUsers IsNot Nothing Then

                    For Each user As NordeDorMonitorWksStatus.WksStatus In arrUsers
                        ' Only users with URL filtering enabled are handled; the rest are passed
                        ' over.
                        If user.UrlFiltering Then
                            If ServerCon.Preferences IsNot Nothing Then
                                Try
                                    For urlPlanIterator As Integer = 0 To ServerCon.Preferences.UrlWhitelist.Count - 1
                                        If ServerCon.Preferences.UrlWhitelist(urlPlanIterator).policyName = user.UrlPlanName Then
                                            Dim urlPlanTemp As UrlWhitelistPolicy = ServerCon.Preferences.UrlWhitelist(urlPlanIterator).Copy()
                                            ' This starts as an empty policy and is replaced by a
                                            ' copy of the user's matching app plan when one
                                            ' exists. The result is sent along with the URL plan.
                                            Dim appPlanTemp As New ProgramBlockPolicy
                                            For appBlockPlanIterator As Integer = 0 To ServerCon.Preferences.AppBlockPlans.Count - 1
                                                If ServerCon.Preferences.AppBlockPlans(appBlockPlanIterator).policyName = user.AppPlanName Then
                                                    appPlanTemp = ServerCon.Preferences.AppBlockPlans(appBlockPlanIterator).Copy()
                                                    Exit For
                                                End If
                                            Next

                                            ' Only state 2 plans get the host added. For any other
                                            ' state, Exit Try leaves this user's handling at once
                                            ' and moves on to the next user.
                                            If urlPlanTemp.state = 2 Then

                                                Dim beforeCount As Integer = urlPlanTemp.exceptionList.urls.Count
                                                urlPlanTemp.exceptionList.urls.Add(exceptURL)
                                                urlPlanTemp.exceptionList.urls.Add(exceptURLSub)

                                                If Not urlPlanTemp.exceptionList.urls.Count = beforeCount Then
                                                    Dim listUser As New ArrayList
                                                    listUser.Add(user.UniqueID.ToString())

                                                    ExecuteDirectedURLFilteringPlan(urlPlanTemp, listUser, appPlanTemp)
                                                End If

                                            Else 'urlplan state exclude
                                                Exit Try
                                            End If

                                            Exit For
                                        End If

                                    Next

                                Catch ex As Exception
                                    Log.WriteException(ex)
                                End Try
                            End If

                        End If 'user.urlFiltering
                    Next 'next user

                Else 'arrusers nothing
                    ' The shared GlobalURLPlan is changed in place only when URL planning is
                    ' global, the plan exists, and it is in state 2.
                    If URLPlanIsGlobal AndAlso (GlobalURLPlan IsNot Nothing) AndAlso GlobalURLPlan.state = 2 Then

                        Dim beforeCount As Integer = GlobalURLPlan.exceptionList.urls.Count
                        GlobalURLPlan.exceptionList.urls.Add(exceptURL)
                        GlobalURLPlan.exceptionList.urls.Add(exceptURLSub)
                        If Not GlobalURLPlan.exceptionList.urls.Count = beforeCount Then

                            ExecuteDirectedURLFilteringPlan(GlobalURLPlan, Nothing, GlobalAppBlockPlan)
                            ' After sending, the field is replaced with a copy of itself. Later
                            ' in-place additions then go to that copy, not to the object just
                            ' passed to ExecuteDirectedURLFilteringPlan.
                            GlobalURLPlan = GlobalURLPlan.Copy()
                        End If
                    End If

                End If 'if arrusers 

            End If


        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Picks targets the same way as ExecuteOpenApplication but changes no blocking plan. On
    ''' success it refreshes the open-applications submenu and shows the notify-icon message.
    ''' </summary>
    Private Function ExecuteCloseApplication(ByVal inAppPkg As ElviLio.Monitor.MonitorEventAppPackage, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try

            Dim arrUsers As ArrayList
            If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
                arrUsers = arrWho
            Else
                arrUsers = evaluateSelectedUsers()
            End If

            iRet = _MCR2.MCRSendCloseApp(inAppPkg, arrUsers)

            ' A non-zero send result returns at once, with no submenu refresh and no notification.
            If (iRet <> 0) Then Return iRet


            Dim strMachine As String = String.Empty
            Dim strNotification As String = String.Empty


            If arrUsers IsNot Nothing AndAlso arrUsers.Count > 0 Then
                strMachine = arrUsers.Count.ToString()
            Else
                strMachine = "all"
            End If

            ReloadOpenApplicationsSubItems()
            strNotification = String.Format(My.Resources.mwoodsmall.SuccessfullyClosedApplicationsOnMachines, inAppPkg.ToString(), strMachine)
            mdiNORDEDOR.Instance.ShowNotifyIcon(strNotification)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return iRet
    End Function

    ''' <summary>
    ''' Runs ModifyURLWhiteListPlan before sending, so the host is whitelisted before the browser
    ''' request arrives. A failure in that step does not stop the send.
    ''' </summary>
    Private Function ExecuteOpenURL(ByVal inURL As ElviLio.Monitor.MonitorEventURL, ByVal isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try

            Dim arrUsers As ArrayList
            If isDirectedViewScreen AndAlso arrWho IsNot Nothing AndAlso arrWho.Count = 1 Then
                arrUsers = arrWho
            Else
                arrUsers = evaluateSelectedUsers()
            End If


            ModifyURLWhiteListPlan(inURL, isDirectedViewScreen, arrWho)

            iRet = _MCR2.MCRSendOpenURL(inURL, arrUsers)

            If (iRet <> 0) Then Return iRet


            Dim strMachine As String = String.Empty
            Dim strNotification As String = String.Empty


            If arrUsers IsNot Nothing AndAlso arrUsers.Count > 0 Then
                strMachine = arrUsers.Count.ToString()
            Else
                strMachine = "all"
            End If
            ' The notification shows the URL text and the target count, or "all" when no explicit
            ' targets were used.
            strNotification = String.Format(My.Resources.mwoodsmall.SuccessfullySentURLToMachines, inURL.URL, strMachine)
            mdiNORDEDOR.Instance.ShowNotifyIcon(strNotification)


        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return iRet
    End Function


    ''' <summary>
    ''' Opens the manage dialog modally with no owner and always returns 0.
    ''' </summary>
    Public Function doManageOpenCloseAppsListForm() As Integer
        Dim iRet As Integer = 0
        Try
            Dim openApphandlerFrm As New frmOpenCloseDetailDialog
            openApphandlerFrm.ShowDialog()

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Uses the main window as owner and is not directed, so targets come from the current
    ''' selection.
    ''' </summary>
    Private Function doOpenApplicationForm() As Integer
        Dim iRet As Integer = 0
        Try
            iRet = doOpenApplicationForm(mdiNORDEDOR.Instance, False)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    Public Function doOpenApplicationForm(ByRef frmOwner As Form, isDirectedViewScreen As Boolean, Optional ByVal arrWho As ArrayList = Nothing) As Integer
        Dim iRet As Integer = 0
        Try
            Dim setOpenCloseAppform As New frmSetOpenCloseApp(False)
            Dim res As DialogResult = setOpenCloseAppform.ShowDialog(frmOwner)

            ' Opening happens only after OK with at least one app chosen. Cancel or an empty
            ' choice just rebuilds the open-applications submenu.
            If res = Windows.Forms.DialogResult.OK AndAlso setOpenCloseAppform.SelectedApps.Count > 0 Then
                Dim appPackage As New MonitorEventAppPackage
                appPackage.Apps.AddRange(setOpenCloseAppform.SelectedApps)

                iRet = ExecuteOpenApplication(appPackage, isDirectedViewScreen, arrWho)
            Else
                ReloadOpenApplicationsSubItems()
            End If
            ' A non-zero result from the open step is logged with its text from errors.getMessage
            ' and is also returned.
            If (iRet <> 0) Then
                Log.WriteError(iRet, errors.getMessage(iRet))
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Delegates with isDirectedViewScreen False and Nothing as the target list, so the current
    ''' selection decides the targets.
    ''' </summary>
    Private Function doOpenURLForm() As Integer
        Dim iRet As Integer = 0
        Try
            iRet = doOpenURLForm(False, Nothing)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return iRet
    End Function

#End Region

End Class

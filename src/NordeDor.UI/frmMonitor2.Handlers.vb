Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Monitor

Partial Public Class frmMonitor2

    ''' <summary>
    ''' Each item of the thumbnails' context menu runs the ExecuteCommand case of its action, on
    ''' the selected workstations as the workstation list's menu does.
    ''' </summary>
    Friend Shared ReadOnly MenuCommands As New Dictionary(Of String, String) From {
        {"mnuAttention", "mnuAttention"},
        {"mnuBlock", "mnuAppBlocking"},
        {"mnuURLFilter", "mnuUrlWhitelist"},
        {"mnuOpenApps", "WksList_mnuOpenApplications_Click"},
        {"mnuCloseApps", "WksList_mnuCloseApplications_CLick"},
        {"mnuOpenURL", "WksList_mnuOpenURL_Click"},
        {"mnuDirectSend", "WksList_SendFiles_Click"},
        {"mnuDirectRequest", "WksList_RequestFiles_Click"},
        {"mnuDetail", "WksList_DetailSS_Click"},
        {"mnuRefresh", "mnuRefresh"},
        {"mnuShutdown", "WksList_mnuShutdown_Click"}}

    ''' <summary>
    ''' Monitoring has started (VerifyObject shows the window): the chat, the workstation pane and
    ''' its selection, the plan menus, and the "initializing" panel while the expected
    ''' workstations connect; workstations another teacher holds are asked for.
    ''' </summary>
    Private Sub frmMonitor2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
        ChatControl = New NordeDorChatWindow2(True, True)
        ChatControl.UserName = ServerCon.User.strUserID
        ChatControl.FullName = ServerCon.User.strLastName + ", " + ServerCon.User.strFirstName
        ChatControl.gNodeID = ServerCon.User.gNodeID
        main.ExpandableNordeDorControls1.WorkstationList = main.WksStatusWindow
        AddHandler main.WksStatusWindow.Selection_Changed, AddressOf MonitorList_SelectedIndexChanged
        AddHandler main.UserNamePreferenceChanged, AddressOf UserNamePreferenceChanged

        LoadGlobalAppBlockingPlans()
        LoadGlobalUrlWhitelistPlans()
        VerifyDefaultAndRecentAgainstLists()
        ReloadAppBlockingSubItems()
        ReloadURLWhitelistSubItems()
        ReloadOpenApplicationsSubItems()
        SetHeader(True)

        If _MCR2 IsNot Nothing AndAlso _MCR2.ExpectedWorkstationCount > 0 Then
            pbInitialize.Maximum = _MCR2.ExpectedWorkstationCount
            nInitCountDown = MINCOUNTDOWN_VAL
            tmrInitialize.Start()
        Else
            pnlInit.Visible = False
        End If
        GetTakenUsers()
    End Sub

    ''' <summary>
    ''' The monitor is gone: its panes leave the main window and the monitor buttons turn off.
    ''' </summary>
    Private Sub frmMonitor2_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        tmrInitialize.Stop()
        tmrAutoRefresh.Stop()
        Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
        RemoveHandler main.WksStatusWindow.Selection_Changed, AddressOf MonitorList_SelectedIndexChanged
        RemoveHandler main.UserNamePreferenceChanged, AddressOf UserNamePreferenceChanged
        If main.ExpandableNordeDorControls1.Chat Is ChatControl Then main.ExpandableNordeDorControls1.Chat = Nothing
        main.ExpandableNordeDorControls1.WorkstationList = Nothing
        DisableMonitorButtons()
    End Sub

    Private Sub frmMonitor2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ManualResize()
    End Sub

    Private Sub frmMonitor2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        SelectAllWksInMonitor()
    End Sub

    ''' <summary>
    ''' Keys go to the main window's handler, as from its other child windows.
    ''' </summary>
    Private Sub frmMonitor2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        mdiNORDEDOR.Instance.KeyPressEventHandler(Me, e)
    End Sub

    Private Sub ctxMnuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAttention.Click, mnuBlock.Click, mnuURLFilter.Click, mnuOpenApps.Click, mnuCloseApps.Click, mnuOpenURL.Click, mnuDirectSend.Click, mnuDirectRequest.Click, mnuDetail.Click, mnuRefresh.Click, mnuShutdown.Click
        ExecuteCommand(MenuCommands(DirectCast(sender, MenuItem).Name))
    End Sub

    ''' <summary>
    ''' The toggles show what the ribbon's buttons show for the selection.
    ''' </summary>
    Private Sub ctxMnuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMnuItem.Popup
        Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
        mnuAttention.Checked = main.bAttention.Checked
        mnuBlock.Checked = main.bAppBlocking.Checked
        mnuURLFilter.Checked = main.bUrlWhitelist.Checked
    End Sub

    ''' <summary>
    ''' A double-clicked thumbnail shows that workstation's screen.
    ''' </summary>
    Private Sub viewer_raise_dClick(ByVal sender As Object, ByVal e As ImageViewerEventArgs) Handles viewer.raise_dClick
        Dim nRet As Integer = HandleRealtimeScreenshotClick(getUsersDetail(New ArrayList From {DirectCast(sender, ImageViewerItem).Value}))
        If nRet <> 0 Then
            MessageBox.Show(mdiNORDEDOR.Instance, Errors.getMessage(nRet), My.Resources.Resources.ErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' No detailed screenshot came back in time: the main window stops waiting for it.
    ''' </summary>
    Private Sub detailTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles detailTimer.Tick
        detailTimer.Stop()
        DetailReturnedMDI()
    End Sub

    ''' <summary>
    ''' Once a second while the expected workstations connect: the panel goes when all are in, when
    ''' none has joined for MINCOUNTDOWN_LAST_UPDATE_VAL seconds, or after MINCOUNTDOWN_VAL seconds.
    ''' </summary>
    Private Sub tmrInitialize_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrInitialize.Tick
        Dim connected As Integer = InvokeConnectedWksCount()
        nInitCountDown -= 1
        If connected <> n_lastValue Then
            n_lastValue = connected
            n_lastUpdate = 0
        Else
            n_lastUpdate += 1
        End If
        pbInitialize.Value = Math.Min(connected, pbInitialize.Maximum)
        If _MCR2 Is Nothing OrElse connected >= _MCR2.ExpectedWorkstationCount OrElse nInitCountDown <= 0 OrElse n_lastUpdate >= MINCOUNTDOWN_LAST_UPDATE_VAL Then
            tmrInitialize.Stop()
            pnlInit.Visible = False
        End If
    End Sub

End Class

' Handles events from the status window, the workstation status window and the student margin for
' the main ribbon form, and moves server HTTP events and async call results onto the form's UI
' thread. Status-window events lead to session commands sent through SessionDoc, to chat and panel
' changes, or to a single reused alert balloon kept in _NotifyIcon. Shared-control changes rebuild
' the full list of nodes that should hold control, send it as one ParticipantControl command, and
' then mirror it into StatusWindow and any open participant control form. Monitor actions from the
' workstation list are passed to the open frmMonitor2 by command name. The server-side entry
' points wrap their work in delegates and call Invoke, so the real handlers always run on the
' thread that owns the form.
Imports NordeDor.Utilities
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Enums
Imports System.Threading
Imports NordeDor.Common
Imports NordeDor.Common.UserPreferences
Imports NordeDor.ElviLio.Utils
Imports System.Security.Permissions
Imports NordeDor.ElviLio.Commands
Imports NordeDor.Common.Rosters
Imports NordeDor.Common.Enums
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.CannedMessage
Imports NordeDor.ZalvaTro
Imports NordeDor.ElviLio.Controls
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports System.Reflection.Emit
Imports System.Printing
Imports NordeDor.ElviLio.Dialogs
Imports NordeDor.ElviLio.Server
Imports NordeDor.VideoSharing

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Events"

#End Region

    ''' <summary>
    ''' Shows a status message in one reusable alert balloon at the bottom-right of the working area
    ''' of the screen that holds this form. If there is no live balloon, a new one is built; if one
    ''' is already open, it is resized and moved to fit the new text, so a second balloon is never
    ''' opened.
    ''' </summary>
    Private Sub StatusWindow_NewNotification(ByVal msg As String) Handles StatusWindow.NewNotification
        If (_NotifyIcon Is Nothing) OrElse _NotifyIcon.IsDisposed Then
            ' While tClosedTime is still ahead of the current time, no balloon is created and the
            ' status window's notification queue is cleared, so messages that arrive in that
            ' period are dropped rather than shown later.
            If tClosedTime > Date.Now Then
                StatusWindow.ResetNotificationsQueue()
                Exit Sub
            End If

            Try
                _NotifyIcon = New Balloon()
                _NotifyIcon.Style = eBallonStyle.Alert
                _NotifyIcon.Text = msg
                _NotifyIcon.CaptionText = My.Resources.NordeDor
                ' The balloon's right and bottom edges are aligned with the working area's: for
                ' example, a working area ending at (1920, 1040) and a 250 by 100 balloon give a
                ' location of (1670, 940).
                Dim area As Rectangle = Screen.GetWorkingArea(Me)
                _NotifyIcon.Location = New Point(area.Right - _NotifyIcon.Width, area.Bottom - _NotifyIcon.Height)
                _NotifyIcon.AutoClose = True
                _NotifyIcon.AutoCloseTimeOut = 10
                _NotifyIcon.AlertAnimation = eAlertAnimation.BottomToTop
                _NotifyIcon.AlertAnimationDuration = 300
                ' Both handlers are attached to every newly created balloon, because a disposed
                ' balloon is replaced by a new instance rather than reused.
                AddHandler _NotifyIcon.FormClosing, AddressOf _notifyIcon_Formclosing

                AddHandler _NotifyIcon.CloseButtonClick, AddressOf _notifyIcon_CloseButtonClick
                _NotifyIcon.Show(False)
            Catch ex As Exception
                ' A failure while building or showing the balloon is logged and swallowed, so it
                ' never reaches the code that raised NewNotification.
                Log.WriteException(ex)
            End Try
        Else
            ' The text is measured with the balloon's font, wrapped at 180 pixels wide, and the
            ' Graphics object is disposed as soon as the size is known.
            Dim g As Graphics = CreateGraphics()
            Dim textSize As Size = g.MeasureString(msg, _NotifyIcon.Font, 180).ToSize()
            g.Dispose()
            ' The height is the measured text height, with a minimum of 60, plus 40. For example,
            ' text 30 high gives 100, and text 90 high gives 130.
            _NotifyIcon.Height = IIf(textSize.Height < 60, 60, textSize.Height) + 40
            Dim area As Rectangle = Screen.GetWorkingArea(Me)
            ' The location is worked out again after the height changes, so the balloon grows
            ' upward and its bottom edge stays on the working area's bottom.
            _NotifyIcon.Location = New Point(area.Right - _NotifyIcon.Width, area.Bottom - _NotifyIcon.Height)
            _NotifyIcon.Text = msg
            _NotifyIcon.Refresh()
            'If the balloon isn't closed manually, the process of pressing its close button ends up consuming massive amounts of processor; not sure if this is a bug in .NET or what, but the simplest solution to this is just to automatically close the balloon before it has to be closed manually
            _NotifyIcon.AutoCloseTimeOut = 10
        End If
    End Sub

    ''' <summary>
    ''' Sends a StatusUpdate of type sxhangInClass through the session document; nothing local
    ''' changes here.
    ''' </summary>
    Private Sub StatusWindow_SendClear() Handles StatusWindow.SendClear
        Dim cmd As New StatusUpdate(UpdateType.sxhangInClass)
        SessionDoc.transmitCmd(cmd)
    End Sub

    Private Sub StatusWindow_DirectChat(ByVal userID As String) Handles StatusWindow.DirectChat
        ' The chat panel is activated first when it is hidden, so the recipient is set on a chat
        ' control the user can see.
        If ExpandableNordeDorControls1.ChatVisible = False Then
            Me.ExpandableNordeDorControls1.ActivateControl(Common.NordeDorControlType.Chat)
        End If
        SessionDoc.ChatControl.SetRecipient(userID)
    End Sub

    Private Sub StatusWindow_ParticipantSynch(users As List(Of NordeDor.ElviLio.Controls.uStatus)) Handles StatusWindow.SynchParticipants
        ' SessionX fills the given list with status participants for this node and class. Any
        ' nonzero result is only logged, and the list may be left as it was.
        Dim result As Integer = SessionX.GetStatusParticipants(User.gNodeID, SessionX.ClassID, users)
        If result <> 0 Then
            Log.WriteError(Errors.getMessage(result))
        End If
    End Sub

#Region "Student Margin Interface"

    ''' <summary>
    ''' Receives the user actions requested from StudentMargin DIalog box and Client Toolbar Menu option.
    ''' </summary>
    Public Sub UserNamePrefChanged(ByVal useName As Boolean) Handles StatusWindow.UserNamePrefChanged

        ' Runs outside the Try, so an exception from the preview update is not caught by the
        ' handler below.
        UpdatePreviewAnimation()

        Try

            ' Preferences is created when it is null, so the new flag always has somewhere to be
            ' stored.
            If Preferences Is Nothing Then Preferences = New UserPreferences
            Preferences.StatusUseNames = useName
            ' The two view menu items are kept opposite to each other, so exactly one of them is
            ' checked.
            mnuViewFullName.Checked = useName
            mnuViewUserName.Checked = Not useName
            ' Other listeners get the same value so they can refresh names; the group members
            ' label is rebuilt afterwards.
            RaiseEvent UserNamePreferenceChanged(useName)

            UpdateGroupMembersLabel()
        Catch ex As Exception
            ' Only the message is logged, so the menu checks and preferences may be left partly
            ' updated.
            Log.WriteError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the preview animation whenever the active inbox owner changes.
    ''' </summary>
    Public Sub ActiveInboxOwnerChanged()
        ' Some inbox always owns the view (ResetActiveInboxOwner falls back to the notebook).
        UpdatePreviewAnimation()
    End Sub

    ''' <summary>
    ''' Hides statusBalloon once its top-left corner leaves rbStudent's bounds. For example,
    ''' rbStudent at (100, 20), 80 by 30, in a form whose client origin is at screen (200, 150) maps
    ''' to (300, 170)-(380, 200); a balloon at (310, 180) stays visible, and one at (400, 180) is
    ''' hidden. The check runs only while the balloon is visible, so it never shows the balloon
    ''' again.
    ''' </summary>
    Private Sub checkStatusPopup(sender As Object, e As EventArgs)
        If statusBalloon.Visible Then
            Dim rc As Rectangle = Me.RectangleToScreen(New Rectangle(rbStudent.Location.X, rbStudent.Location.Y, rbStudent.Width, rbStudent.Height))
            statusBalloon.Visible = rc.Contains(statusBalloon.Location.X, statusBalloon.Location.Y)
        End If
    End Sub

    ''' <summary>
    ''' Lets the same bounds check be wired to mouse events.
    ''' </summary>
    Private Sub checkStatusPopupOnMouse(sender As Object, e As MouseEventArgs)
        checkStatusPopup(sender, New EventArgs())
    End Sub

#End Region


    ''' <summary>
    ''' Puts the dockable panels back to their defaults. Dock sizes are set before DockAll, the
    ''' panels go to the right side, each existing panel is set to fill its dock, and finally no
    ''' panel is left active.
    ''' </summary>
    Public Sub RestoreDefaultControlLocations()
        ExpandableNordeDorControls1.HorizontalDockHeight = UserPreferences.DefaultNordeDorControlsSize
        ExpandableNordeDorControls1.VerticalDockWidth = UserPreferences.DefaultNordeDorControlsSize
        ExpandableNordeDorControls1.DockAll()
        SetControlsDockSide(System.Windows.Forms.DockStyle.Right)

        If ExpandableNordeDorControls1.Chat IsNot Nothing Then
            ExpandableNordeDorControls1.Chat.Dock = System.Windows.Forms.DockStyle.Fill
            ' The chat is scrolled to the bottom after re-docking so the latest message stays in
            ' view.
            ExpandableNordeDorControls1.Chat.ScrollToBottom()
        End If

        If ExpandableNordeDorControls1.ParticipantList IsNot Nothing Then
            ' When a participant list exists, StatusWindow is the control set to fill. The same
            ' pattern applies below to WksStatusWindow for the workstation list.
            StatusWindow.Dock = System.Windows.Forms.DockStyle.Fill
        End If

        If ExpandableNordeDorControls1.Filmstrip IsNot Nothing Then
            ExpandableNordeDorControls1.Filmstrip.Dock = System.Windows.Forms.DockStyle.Fill
            ' A forced redraw follows the Dock change so the content is laid out again at the new
            ' size.
            ExpandableNordeDorControls1.Filmstrip.ForceRedraw()
        End If

        If ExpandableNordeDorControls1.PreparedNotes IsNot Nothing Then
            ExpandableNordeDorControls1.PreparedNotes.Dock = System.Windows.Forms.DockStyle.Fill
            ExpandableNordeDorControls1.PreparedNotes.ForceRedraw()
        End If

        If ExpandableNordeDorControls1.WorkstationList IsNot Nothing Then
            WksStatusWindow.Dock = System.Windows.Forms.DockStyle.Fill
        End If

        ExpandableNordeDorControls1.ActivateControl(Common.NordeDorControlType.None)

    End Sub

    Private Sub StudentMargin_RichTextBox_GotFocus() Handles StudentMargin.RichTextBox_GotFocus
        ' When private notes are undocked, focus moves to the ribbon so the margin's text box does
        ' not keep it. Then, with the text tool selected, the text editing tab is checked if it is
        ' visible.
        If ExpandableNordeDorControls1.PrivateNotesIsUndocked Then
            Instance.ActiveControl = RibbonControl1
        End If


        If StudentMargin.localTool.currentTool = ElviLio.Controls.toolType.TextModeTool Then
            If Me.rtabTextEditing.Visible Then
                Instance.rtabTextEditing.Checked = True
            End If
        End If
    End Sub


#Region "Event Handlers"

#Region "Monitor"

    ''' <summary>
    ''' Each monitor handler passes the click to the open frmMonitor2 by command name, with Nothing
    ''' as the argument; the selected list is not passed on. When no monitor form is open, the click
    ''' does nothing.
    ''' </summary>
    Private Sub WksStatusWindow_AppBlock_Click(ByVal arr As ArrayList) Handles WksStatusWindow.AppBlock_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_AppBlock_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_Attention_Click(ByVal arr As ArrayList) Handles WksStatusWindow.Attention_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_Attention_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_DetailScreenshot_Click(ByVal arr As ArrayList) Handles WksStatusWindow.DetailScreenshot_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_DetailSS_Click", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Command name strings must match the names ExecuteCommand recognizes exactly; a mismatch is
    ''' not caught when the code is compiled.
    ''' </summary>
    Private Sub WksStatusWindow_Refresh_Click() Handles WksStatusWindow.Refresh_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("bRefresh", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_OpenURL_Click() Handles WksStatusWindow.OpenURL_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_mnuOpenURL_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_OpenApplications_Click() Handles WksStatusWindow.OpenApplications_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_mnuOpenApplications_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_CloseApplications_Click() Handles WksStatusWindow.CloseApplications_Click
        If frmMonitor2.Instance IsNot Nothing Then
            ' The command name is passed exactly as written, including its letter case.
            frmMonitor2.Instance.ExecuteCommand("WksList_mnuCloseApplications_CLick", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_ShutdownWks_Click() Handles WksStatusWindow.ShutDownWks_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_mnuShutdown_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_UrlFiltering_Click(ByVal arr As ArrayList) Handles WksStatusWindow.UrlFiltering_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_UrlWhiteList_Click", Nothing)
        End If
    End Sub

    Private Sub WksStatusWindow_SendFiles_Click() Handles WksStatusWindow.SendFiles_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_SendFiles_Click", Nothing)
        End If
    End Sub
    Private Sub WksStatusWindow_RequestFiles_Click() Handles WksStatusWindow.RequestFiles_Click
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand("WksList_RequestFiles_Click", Nothing)
        End If
    End Sub
#End Region

    Private Sub StatusWindow_RequestOptionsDialog() Handles StatusWindow.RequestOptionsDialog

        ' Opens the options dialog whenever the status window asks for it.
        NordeDorOptions()
    End Sub
    '             if the user being given control to then all users currently in control need to be turned off

    Private Sub StatusWindow_ControlChange2(ByVal selectedUsers As Dictionary(Of String, String), ByVal inControl As Boolean) Handles StatusWindow.ControlChange2
        ' Builds the complete set of nodes that should hold control after the change, so it
        ' replaces the current set rather than adding to it. With teacher T and students A and B,
        ' giving control to A yields {T, A}, then giving it to B yields {T, B}, and removing it
        ' from B yields {T}.
        Dim ds As DataSet = New DataSet()

        Dim dt As DataTable = New DataTable()
        Dim nodesInControl As New List(Of String)
        Dim bDenied As Boolean = False

        Dim remove As Boolean = False
        ' Only a zero result goes on to change control; any other result goes to the error branch
        ' at the end.
        Dim result As Integer = Srv.GetSessionUsers(User.gNodeID, SessionX.ClassID, ds, 16)
        If result = 0 Then


            dt = ds.Tables("DEX")
            ' If the "DEX" table is missing, nodesInControl stays empty, and an empty list is
            ' still sent and processed below.
            If dt IsNot Nothing Then
                If inControl Then
                    For i As Integer = 0 To dt.Rows.Count - 1

                        If selectedUsers.ContainsKey(CStr(dt.Rows(i)("NodeID"))) Then
                            nodesInControl.Add(CStr(dt.Rows(i)("NodeID")))

                        ElseIf dt.Rows(i)("RoleTypeID") = RoleType.Teacher Then

                            nodesInControl.Add(CStr(dt.Rows(i)("NodeID")))

                        End If

                    Next
                Else
                    ' When control is removed, only teachers who are not in the selection are
                    ' kept, and every other node loses control.
                    For i As Integer = 0 To dt.Rows.Count - 1

                        If dt.Rows(i)("RoleTypeID") = RoleType.Teacher AndAlso Not selectedUsers.ContainsKey(CStr(dt.Rows(i)("NodeID"))) Then


                            nodesInControl.Add(CStr(dt.Rows(i)("NodeID")))

                        End If

                    Next
                End If

            End If

            Dim participantCmd As ParticipantControl
            participantCmd = New ParticipantControl(nodesInControl)
            ' The whole list goes out as one ParticipantControl command, and the status window
            ' then applies the same list locally; a local failure is logged and does not stop the
            ' messages below.
            SessionDoc.transmitCmd(participantCmd)
            '             If everyone that this was sent out to was denied control then the partpanelmanagement box should be closed
            Try
                StatusWindow.ProcessControlList(nodesInControl)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            ' More than one selected user gives a count message. Otherwise each dictionary value
            ' is named in a per-user message, and an empty selection shows nothing.
            If selectedUsers.Count > 1 Then
                If inControl Then
                    ShowNotifyIcon(String.Format(My.Resources.eldemex.SharedControlGiventoN, selectedUsers.Count.ToString))
                Else
                    ShowNotifyIcon(String.Format(My.Resources.eldemex.SharedControlRemovedFromN, selectedUsers.Count.ToString))
                End If
            Else
                For Each peer As String In selectedUsers.Values
                    If inControl Then
                        ShowNotifyIcon(String.Format(My.Resources.eldemex.SharedControlGivenToUser, peer))
                    Else
                        ShowNotifyIcon(String.Format(My.Resources.eldemex.SharedControlRemovedFromUser, peer))
                    End If
                Next
            End If

            If frmParticapantControl.instance IsNot Nothing Then
                ' An open participant control form gets the same selection and direction of
                ' change.
                frmParticapantControl.instance.changeParts(selectedUsers, inControl)
            End If


            ' The count includes the teachers kept in the list, not only the selected users.
            StatusWindow.inPartControl = nodesInControl.Count


            ' Mode 1 is used only when nobody is in control and no participant control form is
            ' open; every other case uses mode 2.
            If StatusWindow.inPartControl = 0 And frmParticapantControl.instance Is Nothing Then
                StatusWindow.setPartAndGroupControl(1)
            Else
                StatusWindow.setPartAndGroupControl(2)
            End If

        Else
            ' The specific code 900000102 forces the client offline with that code; any other code
            ' is shown in a message box through Errors.getMessage with 1200.
            If result = 900000102 Then
                Instance.ForcedOffline(900000102)
            Else
                MessageBox.Show(Instance, Errors.getMessage(result, 1200), My.Resources.Resources.ErrorMsg)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reuses the single open frmBasicPartPanelManagement when there is one, otherwise creates one
    ''' owned by Instance. Either way, the panel switches to its pushed view and selects each given
    ''' user id.
    ''' </summary>
    Private Sub StatusWindow_GetPanel2(ByVal users As List(Of String)) Handles StatusWindow.GetPanel2
        If frmBasicPartPanelManagement.Instance Is Nothing Then
            Dim panel As New frmBasicPartPanelManagement()
            panel.Owner = Instance
            panel.switchToPushed()
            panel.Show()
            For Each userID As String In users
                panel.lvSubmissionSelect(userID)
            Next
        Else
            frmBasicPartPanelManagement.Instance.Activate()
            frmBasicPartPanelManagement.Instance.switchToPushed()
            For Each userID As String In users
                frmBasicPartPanelManagement.Instance.lvSubmissionSelect(userID)
            Next
        End If
    End Sub

    Private Sub StatusWindow_SelectedUsersStateChanged(ByVal GiveControl As Boolean) Handles StatusWindow.SelectedUsersStateChanged
        ' The button's checked state is always the opposite of GiveControl.
        bPartControl.Checked = Not GiveControl
    End Sub

#End Region

    Private Sub StudentMargin_SetEmbeddedPollBarVisible(toggle As Boolean, color As System.Drawing.Color, fontSize As Integer) Handles StudentMargin.SetEmbeddedPollBarVisible
        ' Forwards only when Instance has a student margin; the check uses Instance rather than
        ' Me.
        If Instance.StudentMargin IsNot Nothing Then
            Enable_EmbeddedPollbar(toggle, color, fontSize)
        End If
    End Sub

    Private Sub StudentMargin_RequestExitPreviewAnimation() Handles StudentMargin.RequestExitPreviewAnimation
        If Instance.StudentMargin IsNot Nothing Then
            Instance.UpdatePreviewAnimation()
        End If
    End Sub

#Region "HTTP Event Delegates (HTTP Events from Server that are triggered by the Control Panel)"
    ''' <summary>
    ''' Processes a new HTTP event.
    ''' </summary>
    Public Sub ProcessEvent(info As SessionDataInfo)
        ' Invoke runs pHTTPdata on the thread that owns this form and waits for it to finish.
        ' Because pHTTPdata catches its own exceptions, this Catch mainly logs failures of Invoke
        ' itself, such as a form whose handle is not available.
        Dim d As ProcessHTTPEvents = New ProcessHTTPEvents(AddressOf Me.pHTTPdata)
        Dim args As Object() = New Object() {info}
        Try
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub pHTTPdata(info As SessionDataInfo)
        Try
            ' Exceptions from class data processing are logged here, so one bad event does not
            ' stop later events.
            ProcessClassData(info)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Processes a new HTTP event
    ''' </summary>
    Public Sub ProcessErrorEvent(errorCode As Integer, msg As String)
        Try
            Dim d As ProcessHTTPErrorEvents = New ProcessHTTPErrorEvents(AddressOf Me.pHTTPError)
            ' New Object(1) has an upper bound of 1, so the array holds two items, in the same
            ' order as pHTTPError's parameters.
            Dim args As Object() = New Object(1) {}
            args(0) = errorCode
            args(1) = msg
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub pHTTPError(errorCode As Integer, msg As String)
        Try
            ' Exceptions from error processing are logged rather than passed back through Invoke.
            ProcessClassError(errorCode, msg)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region


    Public Sub ProcessAsyncReturn(info As AsyncCallObj)
        Dim d As AsyncReturnDelegate = New AsyncReturnDelegate(AddressOf Me.pAsyncReturn)
        Dim args As Object() = New Object() {info}
        ' Unlike the HTTP entry points, this one has no Try, so an Invoke failure or an exception
        ' inside the handlers reaches the caller.
        Me.Invoke(d, args)
    End Sub
    Public Sub pAsyncReturn(info As AsyncCallObj)
        ' Only transactions 14 and 45 are handled, by the image and participant synch routines;
        ' any other value is ignored.
        Dim transaction As Integer = info.Tran
        If (transaction = 14) Then
            ProcessAsyncImageReturn(info.obj_1)
        ElseIf (transaction = 45) Then
            ProcessAsyncParticipantSynch(info.obj_1)
        End If
    End Sub

    Private Sub ProcessClassData_ShowTimer(sdat As SessionDataInfo, obj As NordeDorObject)
        ' A timer command at or before the join MID, while catch-up is still running, is only
        ' stored, and each later one replaces it. For example, with MIDAtJoin 120, MID 118 is
        ' stored, and MID 121 is applied at once if the client is in session.
        If sdat.MyMID <= SessionX.MIDAtJoin And Not SessionX.bCaughtUp Then
            ShowTimerAtJoin = CType(obj, ShowTimer)
            Exit Sub
        ElseIf Not InSession Then
            Exit Sub
        End If
        Try
            Dim timerCmd As ShowTimer = CType(obj, ShowTimer)
            ' With no timer window open, one is created only when the command makes the timer
            ' visible. With one open, a hide command stops and disposes it, and any other command
            ' updates its values in place.
            If participantTimer.instance Is Nothing Then
                If timerCmd.TimerVisible Then 'the teacher is just turning on the timer
                    Dim tmr As New participantTimer
                    tmr.Start(timerCmd.TimerEnabled, timerCmd.Minutes, timerCmd.Seconds)
                End If
            Else
                If timerCmd.TimerVisible = False Then 'the teacher is just hiding the timer
                    participantTimer.instance.StopTimer()
                    participantTimer.instance.Dispose()
                Else
                    participantTimer.instance.UpdateValues(timerCmd.TimerEnabled, timerCmd.Minutes, timerCmd.Seconds)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


End Class

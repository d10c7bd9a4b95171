' Recomputes the visible and enabled state of the ribbon, menus, status bar and film strip from
' the active MDI child and the server connection, and handles a few ribbon events.
' SetMenusAndToolbarState first derives a set of Boolean flags (document or monitor active, signed
' on, Vision, moderator class, in session) and then applies them to each control, ending with a
' full ribbon relayout. MonitorOnlyHomeChange rebuilds the Home tab for the monitor-only case and
' remembers its last mode in a static flag, so it only does work when that mode changes. The
' ExpandChange handlers add shared item containers to a dropdown when it opens.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports System.Windows.Forms

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Safe to call repeatedly: every control state is assigned from the current flags rather than
    ''' toggled, so each call gives the same result for the same server and window state.
    ''' </summary>
    Public Sub SetMenusAndToolbarState()
        Dim DocOn As Boolean
        Dim MonitorOn As Boolean
        Dim TwoModMode As Boolean
        Dim ModOn As Boolean
        Dim MCRSessionOn As Boolean
        Dim VisionOn As Boolean
        Dim InSessionModerator As Boolean
        Dim InModeratorClass As Boolean
        Dim CanStartAudio As Boolean
        Dim Workgroup As String
        Dim PollQuestion As String
        Dim bInSession As Boolean
        Dim MCRUp As Boolean
        Dim BothBenable As Boolean

        ' Both bars stay suspended while dozens of properties change, so the layout is
        ' recalculated once; the Finally block resumes them even if an exception is thrown.
        RibbonControl1.SuspendLayout()
        barStatus.SuspendLayout()
        Try
            DocOn = TypeOf ActiveMdiChild Is frmDocument
            MonitorOn = TypeOf ActiveMdiChild Is frmMonitor2
            ' AndAlso keeps the DirectCast from running when the active child is not a
            ' frmDocument, where it would throw.
            TwoModMode = DocOn AndAlso DirectCast(ActiveMdiChild, frmDocument).Moderator
            InSessionModerator = False
            ' Stays False unless a document is active, so CanStartAudio is also False whenever no
            ' document window is in front.
            Dim SessInteractionsAllowed As Boolean = False
            If DocOn Then
                InSessionModerator = DirectCast(ActiveMdiChild, frmDocument).Inboxes.dScroll.InSession
                SessInteractionsAllowed = ServerCon.InSession
            End If

            VisionOn = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision
            MCRSessionOn = ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso ServerCon.User.nDUserTypeID <> 0
            ModOn = ServerCon.SignedOn AndAlso Not (ServerCon.SessionDoc Is Nothing) AndAlso ServerCon.SessionDoc.ClassUserType = 0
            ' Requires HasModClass and excludes ModOn, so a session document with ClassUserType 0
            ' never counts as a moderator class here.
            InModeratorClass = ServerCon.SignedOn AndAlso VisionOn AndAlso HasModClass AndAlso Not ModOn
            bInSession = ServerCon.InSession
            MCRUp = Not (frmMonitor2.Instance Is Nothing)

            ' The five layout cases below are derived from VisionOn, MCRSessionOn and
            ' InModeratorClass. For example, Vision on, monitor off and moderator class on gives
            ' OnlyMonitorEnable True and BothBenable False.
            BothBenable = VisionOn And MCRSessionOn And InModeratorClass
            Dim OnlyMonitorEnable As Boolean = VisionOn And Not MCRSessionOn And InModeratorClass
            Dim OnlyVmonitorEnable As Boolean = Not VisionOn And MCRSessionOn
            Dim NoAppsEnabled As Boolean = VisionOn And Not InModeratorClass
            ' The fallback case is whatever the other four miss. Signed off gives VisionOn and
            ' MCRSessionOn both False, so all four are False and OnlyVisionEnable is True.
            Dim OnlyVisionEnable As Boolean = Not (BothBenable Or OnlyMonitorEnable = True Or OnlyVmonitorEnable = True Or NoAppsEnabled = True)

            CanStartAudio = InModeratorClass AndAlso SessInteractionsAllowed AndAlso ServerCon.Srv.bAudioCapture

            ' The Home start-session button is taken out of rbInteraction during a session and put
            ' back at index 0 afterwards. The Contains checks stop it from being inserted twice or
            ' removed when absent.
            If ServerCon.InSession Then

                If rbInteraction.Items.Contains(bStartSessionHome) Then
                    rbInteraction.Items.Remove(bStartSessionHome)
                End If
            Else
                If Not rbInteraction.Items.Contains(bStartSessionHome) Then
                    rbInteraction.Items.Insert(0, bStartSessionHome)
                End If
            End If

            ' And and AndAlso share precedence and are evaluated left to right, so
            ' Srv.bMonitorPlus is read only after MCRSessionOn And SignedOn is True.
            btnPollMonitor.Visible = MCRSessionOn And ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitorPlus
            btnPollMonitorHome.Visible = MCRSessionOn And ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitorPlus
            rbInteraction.RecalcLayout()

            mnuSignOn.Visible = Not ServerCon.SignedOn
            mnuSignOff.Visible = ServerCon.SignedOn
            mnuOpenPreparedNotes.Visible = InModeratorClass
            mnuUseActiveAsPrepared.Visible = InModeratorClass


            bPurple.Visible = InModeratorClass Or OnlyVisionEnable
            mnuReturnPanels.Visible = InModeratorClass
            bMCAnswers.Visible = InModeratorClass
            bPartControl.Visible = InModeratorClass


            btnFollowMe.Visible = InModeratorClass
            cbStatus.Visible = ModOn

            btnGoToSessionHome.Visible = InModeratorClass And bInSession

            ' For a document, the film strip follows the window's Active state. For a participant
            ' document in a session, it is instead hidden while sync is locked.
            If DocOn Then
                If Not (DirectCast(ActiveMdiChild, frmDocument).MyFilmStrip Is Nothing) Then
                    DirectCast(ActiveMdiChild, frmDocument).MyFilmStrip.Visible = DirectCast(ActiveMdiChild, frmDocument).Active
                    If DirectCast(ActiveMdiChild, frmDocument).Inboxes.dScroll.InSession AndAlso Not DirectCast(ActiveMdiChild, frmDocument).Moderator Then
                        DirectCast(ActiveMdiChild, frmDocument).MyFilmStrip.Visible = (MySynchState <> SynchState.synchLocked)
                    End If
                End If
            End If

            bDemonstration.Visible = InModeratorClass
            bWorkgroup.Visible = InModeratorClass
            ' Shown in a session if the session uses media, or if the user moderates the session
            ' document and is allowed media. The broadcast-audio bar copies this visibility.
            bRelaunchMedia.Visible = (ServerCon.InSession AndAlso ServerCon.SessionX.UseMedia) Or (ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator AndAlso ServerCon.User.bAllowMedia)
            rbBroadcastAudio.Visible = bRelaunchMedia.Visible
            If (Not (ActiveMdiChild Is Nothing)) Then
                ' A document that is not the session document gets its film strip visibility reset
                ' to Active. This overrides the lock rule above, so that rule only holds for the
                ' session document.
                If DocOn AndAlso DirectCast(ActiveMdiChild, frmDocument) IsNot ServerCon.SessionDoc Then
                    If Not (DirectCast(ActiveMdiChild, frmDocument).MyFilmStrip Is Nothing) Then
                        DirectCast(ActiveMdiChild, frmDocument).MyFilmStrip.Visible = DirectCast(ActiveMdiChild, frmDocument).Active
                    End If
                End If
            End If

            btnPartBrowsing.Visible = ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator AndAlso InSessionModerator

            ' The controls panel appears only for document or monitor windows. When it was hidden,
            ' it is shown inside a suspended layout and the panel, splitter and tab strip are
            ' brought to front in that order. WinForms uses z-order for docking, so the order
            ' matters. The splitter is shown only if the panel is expanded.
            If DocOn Or MonitorOn Then
                If Not ExpandableNordeDorControls1.Visible Then
                    SuspendLayout()
                    ExpandableNordeDorControls1.Visible = True
                    splitterControls.Visible = ExpandableNordeDorControls1.Expanded
                    ExpandableNordeDorControls1.BringToFront()
                    splitterControls.BringToFront()
                    TabStrip1.BringToFront()
                    ResumeLayout()
                End If
            Else
                ExpandableNordeDorControls1.Visible = False
                splitterControls.Visible = False
            End If

            mnuViewBy.Enabled = True

            bStartSession.Enabled = Not bInSession
            mnuStartSessionUsingActive.Enabled = DocOn AndAlso InModeratorClass AndAlso Not bInSession

            If DocOn Then
                ' Appending prepared content needs two-moderator mode in a session, plus either
                ' open prepared notes or an animation on the last panel.
                DirectCast(ActiveMdiChild, frmDocument).d_VerticalScroll.AppendPreparedEnabled = TwoModMode AndAlso InSessionModerator And (nbPreparedNotes IsNot Nothing Or LastPanelHasAnimation)
            End If

            For i As Integer = 0 To SyncContainer.SubItems.Count - 1
                ' The session document's Moderator flag is read only when InSessionModerator is
                ' True. Sync items also need a non-moderator or multiple moderators, and an
                ' unlocked sync state.
                SyncContainer.SubItems(i).Enabled = InSessionModerator AndAlso (Not ServerCon.SessionDoc.Moderator Or bMultModerator) And MySynchState <> SynchState.synchLocked
            Next

            mnuReturnPanels.Enabled = DocOn And InModeratorClass
            mnuReturnPanelsActiveNotebook.Enabled = DocOn And InModeratorClass
            mnuClock.Enabled = InModeratorClass And bInSession
            btnFollowMe.Enabled = InModeratorClass And bInSession
            bFollowMeLock.Enabled = InModeratorClass And bInSession

            bAnswerManagement.Enabled = InModeratorClass And bInSession
            bPartControl.Enabled = InModeratorClass And bInSession
            bMCAnswers.Enabled = InModeratorClass And (bInSession Or DocOn)
            bDemonstration.Enabled = InModeratorClass And bInSession
            btnRequestStatus.Enabled = InModeratorClass And bInSession
            mnuForceSave.Enabled = InModeratorClass And bInSession
            ' This later assignment is the one that holds when the method ends, and it also
            ' requires InModeratorClass.
            bStartSession.Enabled = InModeratorClass And Not (bInSession)

            bStartMCR.Enabled = MCRSessionOn And Not MCRUp
            ' Enabled only for a signed-on Vision user whose session document exists and is marked
            ' Moderator.
            bEndSession.Enabled = ServerCon.SignedOn AndAlso ServerCon.Srv.bVision AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.Moderator
            mnuUseActiveAsPrepared.Enabled = InModeratorClass And bInSession And DocOn

            ' Start and mute depend on opposite values of currentlySyncingObjects, so at most one
            ' is enabled. Mute also needs a 32-bit process (pointer size 4). SessionDoc is touched
            ' only after CanStartAudio, which needs an in-session document.
            bStartAudio.Enabled = CanStartAudio AndAlso Not ServerCon.SessionDoc.Inboxes.dScroll.currentlySyncingObjects
            bMuteAudio.Enabled = CanStartAudio AndAlso ServerCon.SessionDoc.Inboxes.dScroll.currentlySyncingObjects AndAlso System.IntPtr.Size = 4

            ' Attendance is available while the monitor window exists or while moderating a
            ' session. The four save and print buttons copy this state.
            mnuAttendance.Enabled = Not (frmMonitor2.Instance Is Nothing) Or (ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator)
            bSaveAttendance.Enabled = mnuAttendance.Enabled
            bPrintAttendance.Enabled = mnuAttendance.Enabled

            bSaveAttendanceVision.Enabled = mnuAttendance.Enabled
            bPrintAttendanceVision.Enabled = mnuAttendance.Enabled

            If DocOn Then setSelectionMode(Not DirectCast(ActiveMdiChild, frmDocument).SelectionModeIsSelectionBox)
            bWorkgroup.Enabled = InModeratorClass

            mnuFindText.Enabled = ServerCon.SignedOn Or nbOpen
            btnFindHome.Enabled = ServerCon.SignedOn Or nbOpen

            ' When no child is open, TypeOf Nothing is False, so the start page stays enabled. It
            ' is disabled only while the start page itself is active.
            If Not (TypeOf ActiveMdiChild Is frmMyNordeDor) Then
                mnuStartPage.Enabled = True
            Else
                mnuStartPage.Enabled = False
            End If

            Me.btnUnDockedControls.Enabled = DocOn

            If DocOn Then
                With DirectCast(ActiveMdiChild, frmDocument)
                    ' Auto-sync and the pin need the sync state to be fully Off. Manual sync only
                    ' needs it not to be Locked.
                    .d_VerticalScroll.AutoSynchEnabled = InSessionModerator And (Not .Moderator Or bMultModerator) And MySynchState = SynchState.synchOff
                    .d_VerticalScroll.SynchEnabled = InSessionModerator And (Not .Moderator Or bMultModerator) And MySynchState <> SynchState.synchLocked
                    bPin.Enabled = InSessionModerator And (Not DirectCast(ActiveMdiChild, frmDocument).Moderator Or bMultModerator) And MySynchState = SynchState.synchOff
                    ' When the pin is usable, its checked state and icon pair follow the session's
                    ' bAutoSync. The same value is pushed into the session document's
                    ' IsAutoSynched.
                    If bPin.Enabled Then
                        If ServerCon.SessionX.bAutoSync Then
                            bPin.Checked = True
                            bPin.Image = My.Resources.pin32
                            bPin.ImageSmall = My.Resources.pin16
                            ServerCon.SessionDoc.d_VerticalScroll.IsAutoSynched = True

                        Else
                            bPin.Checked = False
                            bPin.Image = My.Resources.pinned32
                            bPin.ImageSmall = My.Resources.pinned16
                            ServerCon.SessionDoc.d_VerticalScroll.IsAutoSynched = False

                        End If
                    End If
                End With
            Else
                bPin.Enabled = False
            End If

            ' For a non-moderator in a session, the status combo widens to 180 on displays above
            ' 96 DPI.
            If InSessionModerator AndAlso Not ServerCon.SessionDoc.Moderator Then
                If Me.CurrentDPIX > 96 Then
                    Instance.cbStatus.ComboWidth = 180
                End If
            End If


            ' With no documents open, WindowsNeedClosing is raised and the save and page status
            ' panes are cleared.
            If Me.NumDocs = 0 Then
                RaiseEvent WindowsNeedClosing()
                sbpSave.Text = String.Empty
                sbpSave.Tooltip = String.Empty
                sbpPageInfo.Text = String.Empty
            End If

            ' Participant documents in a session show shared-control and follow-along status. A
            ' locked sync shows the locked variant. Otherwise, a pending PowerPoint import is
            ' shown in the save pane, and in that branch the other two panes keep their previous
            ' text.
            If DocOn AndAlso Not TwoModMode AndAlso InSessionModerator Then
                If ServerCon.InControl Then
                    sbpSharedControl.Text = My.Resources.eldemex.SharedControlOn
                Else
                    sbpSharedControl.Text = My.Resources.eldemex.SharedControlOff
                End If
                If ServerCon.SessionX.bAutoSync Then
                    If MySynchState <> SynchState.synchLocked Then
                        sbpAutoSynch.Text = My.Resources.FollowAlongOn
                    Else
                        sbpAutoSynch.Text = My.Resources.eldemex.FollowAlongOnLocked
                    End If
                Else
                    sbpAutoSynch.Text = My.Resources.FollowAlongOff
                End If
            ElseIf Loader IsNot Nothing AndAlso Loader.TmpBook IsNot Nothing AndAlso Loader.FromPowerPoint Then
                sbpSave.Text = My.Resources.welleto.PendingPPTImport
            Else
                sbpSharedControl.Text = ""
                sbpAutoSynch.Text = ""
            End If
            If DocOn Then
                DirectCast(ActiveMdiChild, frmDocument).handleGroupBar()
            End If

            ' The label flips between CreateGroups and WorkInGroups to match the session state. It
            ' changes only when it currently shows the opposite label, so any other text is left
            ' alone.
            If bWorkgroup.Text = My.Resources.rallevel.WorkInGroups AndAlso Not ServerCon.InSession Then
                bWorkgroup.Text = My.Resources.rallevel.CreateGroups
                bWorkgroup.Tooltip = My.Resources.rallevel.CreateGroups
            ElseIf bWorkgroup.Text = My.Resources.rallevel.CreateGroups AndAlso ServerCon.InSession Then
                bWorkgroup.Text = My.Resources.rallevel.WorkInGroups
                bWorkgroup.Tooltip = My.Resources.rallevel.WorkInGroups
            End If

            ' Workgroup holds the PollParticipants text. bMCAnswers swaps between it and
            ' InsertPoll by the same rule as above.
            Workgroup = My.Resources.rallevel.PollParticipants
            PollQuestion = My.Resources.rallevel.InsertPoll

            If bMCAnswers.Text = Workgroup AndAlso Not ServerCon.InSession Then
                bMCAnswers.Text = PollQuestion
                bMCAnswers.Tooltip = PollQuestion
            ElseIf bMCAnswers.Text = PollQuestion AndAlso ServerCon.InSession Then
                bMCAnswers.Text = Workgroup
                bMCAnswers.Tooltip = Workgroup
            End If

            If ExpandableNordeDorControls1 IsNot Nothing Then
                If DocOn Then
                    ExpandableNordeDorControls1.UpdateButtonsAndText()
                End If
            End If

            rbShow.Visible = InModeratorClass
            rbInteraction.Visible = InModeratorClass
            rbInteractionVision.Visible = InModeratorClass
            rbAttendance.Visible = InModeratorClass Or MCRSessionOn
            rbAudio.Visible = InModeratorClass
            rbAttendanceVision.Visible = InModeratorClass
            rbMyNordeDor.Visible = InModeratorClass
            ' Participant ribbon bars appear only in the NoAppsEnabled case, that is, Vision
            ' without a moderator class.
            rbStudent.Visible = NoAppsEnabled
            rbParticipantVision.Visible = NoAppsEnabled
            rbMonitorHome.Visible = MCRSessionOn And Not NoAppsEnabled
            rbInputBoxesHome.Visible = OnlyVisionEnable Or VisionOn
            rbShapesHome.Visible = OnlyVisionEnable

            ' Monitor-only Home layout applies when the monitor is on without Vision. The Home
            ' bars are then reordered to match.
            If OnlyVmonitorEnable = True Then
                MonitorOnlyHomeChange(True)
            Else
                MonitorOnlyHomeChange(False)
            End If
            ReorderHomeRibbonbars()

            ' Participants and moderator classes both use rtabVision2 with rtabVision1 hidden.
            ' Otherwise, both tabs are hidden through HideContextualTab, and only if either is
            ' visible.
            If VisionOn And NoAppsEnabled Then
                rtabVision2.Visible = True
                If rtabVision1.Visible Then
                    HideContextualTab(rtabVision1)
                End If
            ElseIf VisionOn And InModeratorClass Then
                rtabVision1.Visible = False
                rtabVision2.Visible = True
            ElseIf rtabVision1.Visible Or rtabVision2.Visible Then
                HideContextualTab(rtabVision1)
                HideContextualTab(rtabVision2)
            End If

            ' The monitor tab follows MCRSessionOn. It is hidden only if it is currently shown.
            If MCRSessionOn Then
                rtabMonitor.Visible = True
            ElseIf rtabMonitor.Visible Then
                HideContextualTab(rtabMonitor)
            End If

            ' After the visibility changes, each ribbon bar and then each tab is laid out again.
            ' The selected tab's panel is laid out last, before DotNetBarManager and the ribbon
            ' resume layout.
            rbInteraction.RecalcLayout()
            rbPanelTools.RecalcLayout()
            rbStudent.RecalcLayout()
            rbParticipantVision.RecalcLayout()
            rbInputBoxes.RecalcLayout()
            rbInteractionVision.RecalcLayout()
            rbShow.RecalcLayout()
            rbScreen.RecalcLayout()
            rbReview.RecalcLayout()
            rbNavigation.RecalcLayout()
            rbAudio.RecalcLayout()
            rbMonitor.RecalcLayout()
            rbMonitorHome.RecalcLayout()

            RelayoutHome()
            RelayoutSession()
            RelayoutView()
            RelayoutAuthoring()
            RelayoutMonitor()
            RelayoutInsert()
            RelayoutTextEditing()
            Me.RibbonControl1.SelectedRibbonTabItem.Panel.PerformLayout()
            DotNetBarManager1.SuspendLayout = False
            RibbonControl1.ResumeLayout(True)

            Me.RibbonControl1.RecalcLayout()

        Catch ex As Exception
            ' Exceptions are logged and swallowed. Updates after the failing line are skipped, but
            ' the Finally block still resumes both bars.
            Log.WriteException(ex)
        Finally
            RibbonControl1.ResumeLayout()
            barStatus.ResumeLayout()
        End Try

    End Sub

    Private Sub MonitorOnlyHomeChange(ByVal MonitorOnly As Boolean)
        ' Static, so the value persists between calls; it starts True. The first call with False
        ' therefore restores the clipboard, editing and colour bars and cuts the monitor bar to
        ' two items. Later calls with False do nothing.
        Static MonitorOnlyIsVisible As Boolean = True

        If MonitorOnlyIsVisible <> MonitorOnly Then
            If MonitorOnly Then

                rbClipboard.Visible = False
                rbBasicEditing.Visible = False
                rbLastColorsUsed.Visible = False

                ' The monitor bar is cleared and refilled: seven items in monitor-only mode, only
                ' the start and go-to buttons otherwise.
                rbMonitorHome.Items.Clear()
                rbMonitorHome.Items.AddRange(New BaseItem() {bStartMCRHome, btnGoToMonitorHome, bAttentionHome, bAppBlockingHome, bUrlWhitelistHome, btnPollMonitorHome, btnViewScreenHome})

                MonitorOnlyIsVisible = True
            Else

                rbClipboard.Visible = True
                rbBasicEditing.Visible = True
                rbLastColorsUsed.Visible = True

                rbMonitorHome.Items.Clear()
                rbMonitorHome.Items.AddRange(New BaseItem() {bStartMCRHome, btnGoToMonitorHome})

                MonitorOnlyIsVisible = False
            End If

            ' While a monitor window exists, the start button is dropped from the rebuilt bar.
            ' This runs only when the mode changes.
            If Not frmMonitor2.Instance Is Nothing Then
                If rbMonitorHome.Items.Contains(bStartMCRHome) Then
                    rbMonitorHome.Items.Remove(bStartMCRHome)
                End If
            End If

            rbMonitorHome.RecalcLayout()
            rbMonitorHome.PerformLayout()
        End If

    End Sub

    ''' <summary>
    ''' Each docking command refreshes the preview animation first, then changes the controls panel.
    ''' </summary>
    Private Sub mnuPrivateNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrivateNotes.Click
        UpdatePreviewAnimation()
        ExpandableNordeDorControls1.TogglePrivateNotesDocked()
    End Sub

    Private Sub mnuChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChat.Click
        UpdatePreviewAnimation()
        ExpandableNordeDorControls1.ToggleChatDocked()
    End Sub

    Private Sub mnuDockAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDockAll.Click
        UpdatePreviewAnimation()
        ExpandableNordeDorControls1.DockAll()
    End Sub

    Private Sub btnForceSave_Click(sender As System.Object, e As System.EventArgs) Handles mnuForceSave.Click
        ForceParticipantSave()
    End Sub

    ''' <summary>
    ''' Shared by the Home and Monitor app-blocking buttons. On expand, the dropdown must hold
    ''' exactly one ItemContainer, otherwise an error is logged. icAppBlockSub goes in at index 3
    ''' and icAppBlocking at the end, each only if not already present.
    ''' </summary>
    Private Sub bAppBlocking_ExpandChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAppBlockingHome.ExpandChange, bAppBlocking.ExpandChange
        Dim btnApplicationBlocking As ButtonItem = CType(sender, ButtonItem)
        If btnApplicationBlocking.Expanded Then
            Dim containerParent As ItemContainer = Nothing
            If (btnApplicationBlocking.SubItems.Count = 1 AndAlso TypeOf btnApplicationBlocking.SubItems(0) Is ItemContainer) Then
                containerParent = CType(btnApplicationBlocking.SubItems(0), ItemContainer)
            Else
                Log.WriteError(String.Format("Error when clicking on dropdown for Monitor button {0}: expected subitems were not present.", btnApplicationBlocking.Name))
            End If

            If containerParent IsNot Nothing Then
                If Not containerParent.SubItems.Contains(Me.icAppBlockSub) Then
                    containerParent.SubItems.Add(icAppBlockSub, 3)
                End If

                If Not containerParent.SubItems.Contains(Me.icAppBlocking) Then
                    containerParent.SubItems.Add(icAppBlocking)
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Same pattern for program management, inserting icOpenApplicationsSub at index 7. Unlike the
    ''' app-blocking handler, any exception here is logged and swallowed.
    ''' </summary>
    Private Sub btnManageApp_ExpandChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManageApp.ExpandChange
        Try
            Dim btnManagePrograms As ButtonItem = CType(sender, ButtonItem)
            If btnManagePrograms.Expanded Then
                Dim containerParent As ItemContainer = Nothing
                If (btnManagePrograms.SubItems.Count = 1 AndAlso TypeOf btnManagePrograms.SubItems(0) Is ItemContainer) Then
                    containerParent = CType(btnManagePrograms.SubItems(0), ItemContainer)
                Else
                    Log.WriteError(String.Format("Error when clicking on Monitor button {0}: expected subitems were not present.", btnManagePrograms.Name))
                End If


                If containerParent IsNot Nothing AndAlso Not containerParent.SubItems.Contains(Me.icOpenApplicationsSub) Then
                    containerParent.SubItems.Add(icOpenApplicationsSub, 7)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
End Class

' Keeps the main ribbon window in step with editor, workgroup, toolbar, docking and
' audio-recording state. Text formatting values arrive from outside and are mirrored onto ribbon
' buttons; the dontFireComboClick flag is raised only while combos are changed from code.
' Workgroup state lives in ServerCon (groupList, SessionX, SessionDoc) and is mirrored into
' StatusWindow and the group labels. setGroupInfo must write SessionX before
' UpdateGroupMembersLabel reads it, and ExitGroupMode resets that state before clearing groupList.
' The audio controller created when recording starts is the one later muted, and the screen DPI is
' measured once and then cached.
Imports System.Runtime.InteropServices
Imports NordeDor
Imports NordeDor.Audio
Imports NordeDor.Common
Imports System.Drawing.Printing
Imports NordeDor.UI.frmSessionBrowser
Imports DevComponents.WpfRibbon
Imports ModernUITools
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Controls
Imports System.Runtime.CompilerServices
Imports NordeDor.UI.startupScreen
Imports NordeDor.UI.frmStartupScreen
Imports NordeDor.ElviLio.NordeDorEvents
Imports NordeDor.ElviLio.Classes.Files.FileTypes
Imports NordeDor.ElviLio.Classes.Files
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.PresentationLayer.Layout
Imports Newtonsoft.Json

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "UI - Function called to update the state of text editing buttons"

    ''' <summary>
    ''' Mirrors one set of formatting values onto the text-editing ribbon buttons. Sentinel inputs
    ''' leave parts untouched or cleared: an empty color skips the color button, an empty family or
    ''' a size of -1 clears that combo, and a jStyle of -1 leaves the justify buttons as they are.
    ''' </summary>
    Public Sub UpdateTextEditingButtons(ByVal ftFamily As String, ByVal c As Color, ByVal isBold As Boolean, ByVal isItalic As Boolean, ByVal isUnderline As Boolean, ByVal ftSize As Single, ByVal jStyle As Integer, ByVal bulletStyle As Integer, ByVal lineNumbering As Integer)
        If c.IsEmpty = False Then SetColorButton(c)

        ' Brings up the text bar when the text-editing tab is hidden, so the buttons updated below
        ' are on screen.
        If Instance.rtabTextEditing.Visible = False Then Instance.Enable_Textbar(True, True)

        ' Now, update the properties of font and modify their relative buttons
        Dim listFontFamily As ArrayList = RibbonControl1.RibbonStrip.GetItems(bFontFamily.GlobalName, bFontFamily.GetType, True)
        Dim listSize As ArrayList = RibbonControl1.RibbonStrip.GetItems(bFontSize.GlobalName, bFontSize.GetType, True)

        ' First, select the item from the collection
        If ftFamily IsNot String.Empty Then
            Dim cI As Integer
            ' Every item is compared, so if several share the text the last one stays selected;
            ' when nothing matches, the previous selection is kept.
            For cI = 0 To bFontFamily.Items.Count - 1
                If CType(bFontFamily.Items(cI), DevComponents.Editors.ComboItem).Text = ftFamily Then
                    ' The flag is raised only around the programmatic index change, so code that
                    ' checks dontFireComboClick can tell this change apart from a user pick.
                    dontFireComboClick = True
                    bFontFamily.SelectedIndex = cI
                    dontFireComboClick = False
                End If
            Next
        Else
            dontFireComboClick = True
            bFontFamily.SelectedIndex = -1
            dontFireComboClick = False
        End If

        bBold.Checked = isBold
        bItalic.Checked = isItalic
        bUnderline.Checked = isUnderline

        ' 0 clears both list buttons, 1 checks the bullet button, and 2 to 5 check the
        ' numbered-list button; any other value leaves both buttons unchanged.
        Select Case bulletStyle
            Case 0
                bNumberedList.Checked = False
                bStdBullet.Checked = False
            Case 1
                bNumberedList.Checked = False
                bStdBullet.Checked = True
            Case 2, 3, 4, 5
                bNumberedList.Checked = True
                bStdBullet.Checked = False
        End Select

        If ftSize <> -1 Then
            ' Math.Round rounds halves to even, so 10.5 gives 10 and 11.5 gives 12; the list item
            ' with that text is then selected.
            Dim roundedSize As Integer = CInt(Math.Round(ftSize))
            Dim cI As Integer

            For cI = 0 To bFontSize.Items.Count - 1
                ' roundedSize is an Integer, so the item text is converted and compared as a number,
                ' e.g. "12" matches 12.
                If CType(bFontSize.Items(cI), DevComponents.Editors.ComboItem).Text = roundedSize Then
                    dontFireComboClick = True
                    bFontSize.SelectedIndex = cI
                    dontFireComboClick = False
                End If
            Next
        Else
            dontFireComboClick = True
            bFontSize.SelectedIndex = -1
            dontFireComboClick = False
        End If

        ' Mapping is 0 = left, 1 = right, 2 = center; any other value except -1, such as 3,
        ' unchecks all three buttons.
        If Not jStyle = -1 Then
            bLeftJustify.Checked = jStyle = 0
            bCenterJustify.Checked = jStyle = 2
            bRightJustify.Checked = jStyle = 1
        End If

        ' Only 0, 1 or 2 check a spacing button; any other value unchecks all three.
        bLine1.Checked = lineNumbering = 0
        bLine15.Checked = lineNumbering = 1
        bLine2.Checked = lineNumbering = 2
    End Sub

#End Region

#Region "Showing frmGroupControl to control group status"

    ''' <summary>
    ''' Rebuilds the "toggle_" entries of the Toolbars menu each time it opens, so their checked and
    ''' enabled states match the bars at that moment.
    ''' </summary>
    Private Sub DotNetBarManager1_ExpandedChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ExpandedChange
        Dim senderItem As DevComponents.DotNetBar.BaseItem = CType(sender, DevComponents.DotNetBar.BaseItem)
        Try

            Select Case senderItem.Name
                Case "mnuToolbars"
                    ' After clear all items, get hidden bar label and add them to menu item
                    Dim item As DevComponents.DotNetBar.BaseItem
                    Dim toggleItem As DevComponents.DotNetBar.ButtonItem

                    If senderItem.Expanded Then
                        ' First, clean up old menu item
                        Dim mnuArr(senderItem.SubItems.Count()) As DevComponents.DotNetBar.BaseItem
                        ' Items are removed from a copy, because removing from SubItems while
                        ' enumerating it directly would break the enumeration.
                        senderItem.SubItems.CopyTo(mnuArr, 0)

                        For Each item In mnuArr
                            If item Is Nothing Then
                                Exit For
                            Else
                                If item.Name.StartsWith("toggle_") Then
                                    senderItem.SubItems.Remove(item.Name)
                                End If
                            End If
                        Next
                        ' End cleanup

                        For Each bar As DevComponents.DotNetBar.Bar In DotNetBarManager1.Bars
                            ' Only the bars named here get a toggle entry; any other bar in the
                            ' manager gets none.
                            Select Case (bar.Name)
                                Case "AdvDrawingTools", "DrawingTools", "Navigation", "Commands", "Edit", "View", "textBar", "SpeedToolbar"
                                    toggleItem = New DevComponents.DotNetBar.ButtonItem("toggle_" & bar.Name, bar.Text)
                                    toggleItem.Checked = bar.Visible
                                    senderItem.SubItems.Add(toggleItem)
                                Case "SessionTools"

                                    toggleItem = New DevComponents.DotNetBar.ButtonItem("toggle_" & bar.Name, bar.Text)
                                    toggleItem.Checked = bar.Visible
                                    ' disable toolbar according to the state
                                    If Not ServerCon.SignedOn OrElse ServerCon.SessionX Is Nothing OrElse Not ServerCon.InSession Then
                                        toggleItem.Enabled = False
                                    End If

                                    senderItem.SubItems.Add(toggleItem)
                                Case "MonitorTools"

                                    toggleItem = New DevComponents.DotNetBar.ButtonItem("toggle_" & bar.Name, bar.Text)
                                    toggleItem.Checked = bar.Visible
                                    ' disable toolbar according to the state
                                    If Not ServerCon.SignedOn OrElse frmMonitor2.Instance Is Nothing OrElse Not frmMonitor2.Instance.IsMdiChild Then
                                        toggleItem.Enabled = False
                                    End If

                                    senderItem.SubItems.Add(toggleItem)
                            End Select
                        Next
                    End If
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first group in ServerCon.groupList that contains the user and reports its
    ''' one-based number. A user in groupList(2) is shown as group 3; a user in no group, or an
    ''' empty list, causes no update.
    ''' </summary>
    Public Sub getIndividualGroup(ByVal userId As String) Handles StatusWindow.NewUserGroupStatus

        Dim groupNum As Integer = -1
        If ServerCon.groupList.Count > 0 Then
            For i As Integer = 0 To ServerCon.groupList.Count - 1
                Dim members As List(Of String) = ServerCon.groupList.Item(i)
                If members.Contains(userId) Then
                    groupNum = i
                    Exit For
                End If
            Next
            If groupNum >= 0 Then
                StatusWindow.UpdateUserGroupNum(userId, groupNum + 1)
            End If
        End If
    End Sub

    Public Sub setGroupControl()
        Try
            ' A stored group number above the number of groups is reset to 0; for example, number
            ' 4 with 3 groups becomes 0.
            If ServerCon.SessionDoc.Inboxes.GroupNumber > ServerCon.groupList.Count Then ServerCon.SessionDoc.Inboxes.GroupNumber = 0
            Dim sendingFromChange = 0
            ' Only an active document window redraws its group bar; other child windows are left
            ' alone.
            If TypeOf Instance.ActiveMdiChild Is UI.frmDocument Then CType(Instance.ActiveMdiChild, UI.frmDocument).handleGroupBar()
            StatusWindow.updateGroupNum(ServerCon.groupList)

            ' The notification reports how many groups now exist, taken from groupList.Count.
            ShowNotifyIcon(String.Format(My.Resources.welleto.ParticipantsSplitUpInto, ServerCon.groupList.Count.ToString))
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the current group information for this client's student
    ''' </summary>
    ''' <param name="num">The new group number</param>
    ''' <param name="userids">The list of students as userids</param>
    ''' <param name="fullnames">The list of students as fullnames</param>
    ''' <param name="CanViewList">Indicates whether the student is allowed to see their groupmembers</param>
    Private Sub setGroupInfo(num As Integer, userids As List(Of String), fullnames As List(Of String), CanViewList As Boolean)
        Try
            ' Collapses the group drop-down so it does not stay open showing stale members.
            btnGroupNum.Expanded = False
            ' The number is written to the session document and to the session object
            ' independently; whichever of them is Nothing is skipped.
            If ServerCon.SessionDoc IsNot Nothing Then
                ServerCon.SessionDoc.Inboxes.GroupNumber = num
            End If
            If ServerCon.SessionX IsNot Nothing Then

                With ServerCon.SessionX
                    .Group = num
                    .GroupMembers = userids
                    .GroupMembersFull = fullnames
                    .CanViewGroupList = CanViewList
                End With
            End If

            ' Both group labels get the same formatted text, including 0 when ExitGroupMode resets
            ' the group.
            GroupNum.Text = String.Format(My.Resources.welleto.WorkGroup, num)
            btnGroupNum.Text = GroupNum.Text

            ' Must run after the SessionX fields above are set, because the label is built from
            ' them.
            UpdateGroupMembersLabel()

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub UpdateGroupMembersLabel()
        Dim session As ElviLio.Client.SessionClass = ServerCon.SessionX

        ' whether the group list may be shown
        Dim canShowList As Boolean = False

        ' holds doc
        Dim doc As frmDocument

        ' holds students
        Dim members As List(Of String)

        ' holds the label text
        Dim membersText As String

        ' Without a session the method returns before touching the label, so the previous member
        ' text stays.
        If (session Is Nothing) Then
            Return
        End If

        doc = ServerCon.SessionDoc

        ' The list is shown only to a non-moderator who is in a group above 0 and is allowed to
        ' view the list.
        canShowList = session.Group > 0 AndAlso session.CanViewGroupList AndAlso doc IsNot Nothing AndAlso Not doc.Moderator

        membersText = ""

        ' The StatusUseNames preference chooses full names over user ids for the label.
        If ServerCon.Preferences IsNot Nothing AndAlso ServerCon.Preferences.StatusUseNames Then
            members = session.GroupMembersFull
        Else
            members = session.GroupMembers
        End If

        If members IsNot Nothing AndAlso members.Count > 0 Then
            ' Sorts the session's own list in place, so the stored member order also changes.
            members.Sort()

            For Each member As String In members
                ' Each member becomes a heading followed by a break: ["Bo","Al"] yields
                ' "<h6>Al</h6><br/><h6>Bo</h6><br/>".
                membersText = membersText & "<h6>" & member & "</h6><br/>"
            Next

        Else
            ' A missing or empty member list hides the label even when viewing is allowed.
            canShowList = False
        End If

        lblGroupMembers.Text = If(canShowList, membersText, "")
    End Sub

    Public Sub ExitGroupMode(ByVal showMsg As Boolean)
        Try

            ' Group mode counts as on when either the inGroup flag is set or any groups exist.
            Dim inGroupMode As Boolean = ServerCon.inGroup Or ServerCon.groupList.Count > 0

            ' Evaluated before setGroupInfo resets the group to 0; otherwise the session check
            ' would always read 0.
            Dim wasInGroup As Boolean = inGroupMode Or (Not ServerCon.SessionX Is Nothing AndAlso ServerCon.SessionX.Group > 0)
            setGroupInfo(0, Nothing, Nothing, False)
            ' Clears the "group 0" text that setGroupInfo just wrote, leaving both labels blank.
            GroupNum.Text = ""
            btnGroupNum.Text = GroupNum.Text
            ServerCon.groupList.Clear()
            ServerCon.inGroup = False
            ' Has its own handler, so a failure while resetting the tool still lets the status
            ' window and button cleanup run.
            Try
                resetGPCircleTool()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            ' Receives the now-empty list, so the status window drops every participant's group
            ' number.
            StatusWindow.updateGroupNum(ServerCon.groupList)
            bWorkgroup.Checked = False
            ' The exit message appears only if some group state existed and the caller asked for
            ' it.
            If wasInGroup And showMsg Then
                mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.welleto.ExitedWorkGroups)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses workgroups while the participant control form is open or the status window is in
    ''' participant control, showing the matching message. Otherwise it switches the status window
    ''' menus to code 3 before returning True, so the call has a side effect.
    ''' </summary>
    Private Function toContinueWithWorkGroups() As Boolean
        If frmParticapantControl.instance IsNot Nothing Then
            MessageBox.Show(Me, My.Resources.welleto.CloseShareControlForGroups, My.Resources.welleto.WorkInGroups, MessageBoxButtons.OK)
        ElseIf inPartControl() Then
            MessageBox.Show(Me, My.Resources.welleto.ForGroupsRemoveParticipantsControl, My.Resources.welleto.WorkInGroups, MessageBoxButtons.OK)
        Else
            setStatusWindowGroupPartMenus(3)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens a single group-control window for the moderator of an active session; an open instance
    ''' is only activated.
    ''' </summary>
    Private Sub ManualGroupControl()
        UpdatePreviewAnimation()
        Try
            If toContinueWithWorkGroups() = True Then
                If frmGroupControl.instance Is Nothing Then
                    Dim grpForm As New frmGroupControl
                    ' A new form is only shown when the user is moderator and in session;
                    ' otherwise nothing appears.
                    If ServerCon.SessionDoc.Moderator And ServerCon.InSession Then
                        grpForm.Owner = Instance
                        grpForm.Show()
                    End If
                Else
                    frmGroupControl.instance.Activate()
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Sub OfflineWorkGroups()
        UpdatePreviewAnimation()
        Try
            ' Offline workgroups need sign-on and a moderator class; failures are shown to the
            ' user and logged with both values.
            If Not ServerCon.SignedOn Or Not HasModClass Then

                MessageBox.Show(My.Resources.welleto.CreateWorkGroupsPrivilageError, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                Log.WriteError(String.Format("Priveleges error in OfflineWorkGroups: signed on:{0} Has class: {1}", ServerCon.SignedOn, HasModClass))

                Return
            End If


            ' Keeps a single offline-workgroups window: it is created once and activated
            ' afterwards.
            If frmOfflineWorkGroups.Instance Is Nothing Then
                Dim offlineWork As New frmOfflineWorkGroups
                offlineWork.Owner = mdiNORDEDOR.Instance
                offlineWork.Show()
            Else
                frmOfflineWorkGroups.Instance.Activate()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any group-change request from the status window opens group control; the user id is not
    ''' used.
    ''' </summary>
    Private Sub StatusWindow_GroupChange(ByVal userID As String) Handles StatusWindow.GroupChange
        ManualGroupControl()
    End Sub

    Public Sub setStatusWindowGroupPartMenus(ByVal theCode As Integer)
        StatusWindow.setPartAndGroupControl(theCode)
    End Sub

    ' raises event whenever group numbers are changed
    Public Sub RaiseWorkGroupsChanged()
        RaiseEvent WorkGroupsChanged()
    End Sub

    ''' <summary>
    ''' Any non-zero participant-control value from the status window counts as active; an exception
    ''' is logged and counts as inactive.
    ''' </summary>
    Function inPartControl() As Boolean
        Try
            If Not StatusWindow.inPartControl = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ExitGroupMode calls this so a moderator does not keep the group circle tool after groups
    ''' end. An active circle tool becomes the pen, and a circle tool stored as the non-palette tool
    ''' becomes the selection tool.
    ''' </summary>
    Sub resetGPCircleTool()

        If ServerCon.SessionDoc.ClassUserType = cUserType.Moderator And ServerCon.SessionDoc.Inboxes.localTool.currentTool = toolType.GPCircleTool Then SelectPenTool()
        If ServerCon.SessionDoc.ClassUserType = cUserType.Moderator And ServerCon.SessionDoc.Inboxes.localTool.nonPaletteTool = toolType.GPCircleTool Then
            ServerCon.SessionDoc.Inboxes.localTool.nonPaletteTool = toolType.SelectionTool
        End If
    End Sub

#End Region

#Region "Menu or toolbar bar button clicking and its TabItem mapping"

    ''' <summary>
    ''' Toggle view monitor mode
    ''' </summary>
    ''' <param name = "sender"></param>
    ''' <param name = "e"></param>
    ''' <remarks></remarks>
    <Obsolete()> _
    Private Sub bViewMonitor_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Without a monitor window, the start button on the monitor tab or on the home tab,
        ' whichever is showing, is pulsed and clicked; an existing window is just activated.
        If frmMonitor2.Instance Is Nothing Then
            If RibbonControl1.SelectedRibbonTabItem Is rtabMonitor Then
                bStartMCR.Pulse(3)
                bStartMCR.RaiseClick()
            Else
                bStartMCRHome.Pulse(3)
                bStartMCRHome.RaiseClick()
            End If
        Else

            frmMonitor2.Instance.Activate()
        End If
        ' In both cases the monitor tab is checked and the workstation list is brought up in the
        ' side controls.
        If Not rtabMonitor.Checked Then rtabMonitor.Checked = True
        ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.WorkstationList)

    End Sub

    Private Sub NordeDorOptions()
        UpdatePreviewAnimation()
        ' Options stay closed while offline workgroups are being built.
        If frmOfflineWorkGroups.Instance IsNot Nothing Then

            MessageBox.Show(My.Resources.welleto.FinishCreatingWorkGroups, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)

            Return
        End If

        Dim frmOptions As New frmNordeDorOptions(frmNordeDorOptions.ShowPanel.Popular)

        ' The preview-panel handler is attached only while the modal dialog is open and is removed
        ' after it closes, so no handler stays attached to the dialog's menu.
        AddHandler frmOptions.mnuPreviewPanel.Click, AddressOf mnuPreviewPanel_Click
        frmOptions.ShowDialog()
        RemoveHandler frmOptions.mnuPreviewPanel.Click, AddressOf mnuPreviewPanel_Click
    End Sub

    Private Sub mnuNordeDorOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNordeDorOptions.Click, btnNordeDorOptions.Click

        NordeDorOptions()

    End Sub

    Private Sub bJoinSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If frmMyNordeDor.Instance IsNot Nothing Then frmMyNordeDor.Instance.ExecuteCommand("bJoinSession")
    End Sub

    Private Sub bGPCircle_Click1(ByVal sender As Object, ByVal e As EventArgs) Handles bGPCircle.Click, bGPCircleParticipant.Click
        SelectGPCircleTool()
    End Sub

#End Region

#Region "Dockside on left/right/bottom choice in expanded control implementation"

    ' left dock
    Private Sub btnLeft_Click(sender As Object, e As EventArgs) Handles btnLeft.Click
        ' The three dock buttons all go through SetControlsDockSide, which also keeps only the
        ' chosen button checked.
        SetControlsDockSide(DockStyle.Left)

    End Sub

    Private Sub btnBottom_Click(sender As Object, e As EventArgs) Handles btnBottom.Click
        SetControlsDockSide(DockStyle.Bottom)

    End Sub

    Private Sub btnRight_Click(sender As Object, e As EventArgs) Handles btnRight.Click
        SetControlsDockSide(DockStyle.Right)
    End Sub

    ' set the dock side
    Friend Sub SetControlsDockSide(ByVal newDock As DockStyle)
        UpdatePreviewAnimation()
        ' Layout of both the side controls and the form is suspended, so the dock change is laid
        ' out once on resume.
        Me.ExpandableNordeDorControls1.SuspendLayout()
        SuspendLayout()
        Me.btnLeft.Checked = newDock = DockStyle.Left
        Me.btnRight.Checked = newDock = DockStyle.Right
        Me.btnBottom.Checked = newDock = DockStyle.Bottom
        ' If the controls already sit on the requested side, only the button checks change.
        If Me.ExpandableNordeDorControls1.Dock = newDock Then
        Else
            Me.ExpandableNordeDorControls1.Dock = newDock
            Me.splitterControls.Dock = newDock
            ' WinForms docks controls in reverse z-order, so this sequence puts the panel at the
            ' outer edge, the splitter next to it, and TabStrip1 inside both.
            Me.ExpandableNordeDorControls1.BringToFront()
            splitterControls.BringToFront()
            TabStrip1.BringToFront()
        End If
        ResumeLayout()
        ExpandableNordeDorControls1.ResumeLayout(True)
    End Sub

#End Region

#Region "Catching and fixing bad key combination to show beyond QuickAccess Toolbar Customize Dialog toolset"

    ''' <summary>
    ''' Add the option to show more item than QuickAccess Toolbar Customize Dialog Toolset
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonControl1_BeforeQatCustomizeDialog(sender As Object, e As QatCustomizeDialogEventArgs) Handles RibbonControl1.BeforeQatCustomizeDialog
        ' Replaces the ribbon's own quick-access customize dialog with the options form opened on
        ' its Customize panel.
        e.Dialog = New frmNordeDorOptions(frmNordeDorOptions.ShowPanel.Customize)
    End Sub

#End Region

#Region "Replacing simple time Panel voting with new NordeDor 6 version"
    Private Sub btnSubmitPanel_Click(sender As Object, e As EventArgs) Handles bSubmitPanel.Click, btnSubmitPanelVision.Click
        UpdatePreviewAnimation()
        ' Keeps a single panel-submission window, owned by this form.
        If frmPanelSubmission.instance Is Nothing Then
            Dim submissionForm As New frmPanelSubmission
            submissionForm.Owner = Me
            submissionForm.Show()
        Else
            frmPanelSubmission.instance.Activate()
        End If
    End Sub
#End Region

#Region "Adding new audio/video recording ribbontab ribbonbar"

    Private Sub bStartAudio_Click(sender As Object, e As EventArgs) Handles bStartAudio.Click
        UpdatePreviewAnimation()
        Try
            ' Recording needs sign-on, a server with audio capture, an active session and a class
            ' user type above 0; other cases fall to the messages below.
            If ServerCon.SignedOn AndAlso ServerCon.Srv.bAudioCapture AndAlso ServerCon.InSession AndAlso ServerCon.SessionX.DClassUserTypeID > 0 Then
                Dim result As Integer = 0

                Try
                    ' A result of 0 means recording is supported; any other value is an error code
                    ' turned into text by Errors.getMessage.
                    result = audioManager.SupportsRecording
                Catch
                    Throw
                End Try

                If result = 0 Then
                    If ServerCon.SessionDoc.Inboxes.dScroll.Book.HasAudio Then
                        ' The default button is No, so pressing Enter keeps the existing recording
                        ' and cancels.
                        Dim continueOk As DialogResult = MessageBox.Show(Me, My.Resources.welleto.AudioFileAlreadyExists, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)


                        If continueOk = Windows.Forms.DialogResult.Yes Then
                            Dim audioID As Guid = ServerCon.SessionDoc.Inboxes.dScroll.Book.AudioID
                            ' The local audio is cleared before the server delete; if the server
                            ' reports an error, it is shown and recording setup still continues.
                            ServerCon.SessionDoc.Inboxes.dScroll.Book.ClearAudio()
                            Dim iReply As Integer = ServerCon.Srv.DeleteAudioFile(ServerCon.User.gNodeID, audioID, ServerCon.SessionX.ClassID)
                            If iReply <> 0 Then MessageBox.Show(Me, Errors.getMessage(iReply), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ElseIf continueOk = Windows.Forms.DialogResult.No Then
                            Return
                        End If
                    End If
                    ' A new controller replaces any earlier one before the input dialog, even if
                    ' the dialog is then cancelled.
                    audioController = New audioManager

                    Dim audioInputForm As New frmAudioSelectInput
                    audioInputForm.Owner = mdiNORDEDOR.Instance
                    audioInputForm.ShowDialog()

                    If audioInputForm.DialogResult = Windows.Forms.DialogResult.OK Then

                        Dim recordingDevice As String = audioInputForm.recordingDevice

                        result = audioController.StartRecording(recordingDevice)
                        If result = 0 Then

                            ' Mute is enabled only when the process runs as 32-bit (pointer size
                            ' 4); Start stays disabled while recording.
                            bMuteAudio.Enabled = System.IntPtr.Size = 4
                            bStartAudio.Enabled = False
                            ShowNotifyIcon(My.Resources.eldemex.RecordingStartedSuccessfully) ' success message


                        Else
                            MessageBox.Show(Me, Errors.getMessage(result), My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Else
                    MessageBox.Show(Me, Errors.getMessage(result), My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            ElseIf ServerCon.SignedOn AndAlso ServerCon.Srv.ServerVersionNumber > 5010000 AndAlso Not ServerCon.Srv.bAudioCapture Then
                MessageBox.Show(Me, My.Resources.welleto.LicenseKeyNotSupportAudio, My.Resources.welleto.NotLicensed, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf ServerCon.SignedOn AndAlso Not ServerCon.Srv.bAudioCapture Then
                MessageBox.Show(Me, My.Resources.welleto.Requires51OrGreater, My.Resources.welleto.ServerNotCompatible, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Relies on the controller created in bStartAudio_Click; the button's check state is toggled
    ''' here and then pushed to the controller.
    ''' </summary>
    Private Sub bMuteAudio_Click(sender As Object, e As EventArgs) Handles bMuteAudio.Click
        UpdatePreviewAnimation()
        Try
            bMuteAudio.Checked = Not bMuteAudio.Checked
            audioController.Mute = bMuteAudio.Checked


            If bMuteAudio.Checked Then
                ShowNotifyIcon(My.Resources.welleto.RecordingMuted)
            Else
                ShowNotifyIcon(My.Resources.welleto.RecordingUnmuted)
            End If
        Catch ex As Exception
            ' Errors here go to a message box with the full exception text rather than to the log.
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

#End Region

#Region "Attendance tools-bar and ribbonbar"

    ''' <summary>
    ''' Prints attendance
    ''' </summary>
    ''' <param name = "sender">ButtonItem, status bar print button; ButtonItem, ribbonbar print attendance button</param>
    ''' <param name = "e"></param>
    ''' <remarks></remarks>
    Private Sub bPrintAttendance_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bPrintAttendanceVision.Click, bPrintAttendance.Click
        PrintAttendance()
    End Sub

    ''' <summary>
    ''' Saves attendance
    ''' </summary>
    ''' <param name = "sender">ButtonItem, status bar save button; ButtonItem, ribbonbar save attendance button</param>
    ''' <param name = "e"></param>
    ''' <remarks></remarks>
    Private Sub bSaveAttendance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSaveAttendanceVision.Click, bSaveAttendance.Click
        SaveAttendance()
    End Sub

#End Region

#Region "Update Color Tab design when specific status bar pops up"

    ''' <summary>
    ''' Automatically expands drawing tools menu
    ''' </summary>
    ''' <param name="sender">Object; Button to open drawing tools menu</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bColor_ExpandChange(ByVal sender As Object, ByVal e As EventArgs) Handles bColor.ExpandChange, bColorTextEditing.ExpandChange, btnColorPoll.ExpandChange, bColorAuthoring.ExpandChange
        ' The shared color items (and, for drawing buttons, the thickness label and slider) move
        ' into whichever color button is expanding. The Contains checks stop them being added
        ' twice to the same button.
        Dim btn As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)            ' Converting sender to a buttonItem
        If btn.Expanded AndAlso Not btn.SubItems.Contains(icColorsItems) Then
            ' The text-editing and poll color buttons get no thickness controls; the others get
            ' the label at 0 and the slider at 1.
            If Not btn.Name = bColorTextEditing.Name AndAlso Not btn.Name = btnColorPoll.Name AndAlso Not btn.SubItems.Contains(lblDrawingThickness) AndAlso Not btn.SubItems.Contains(sliderThickness) Then
                btn.SubItems.Add(lblDrawingThickness, 0)
                btn.SubItems.Add(sliderThickness, 1) ' Creates the color "slider" or stamp for the drawing tools
            End If ' Purple isn't in the poll 
            bPurple.Enabled = Not btn.Name = btnColorPoll.Name
            ' Inserted at 0 after the thickness items, so the final order is colors, thickness
            ' label, slider.
            btn.SubItems.Add(icColorsItems, 0) ' Creates the color items for local drawing tools 
        End If
    End Sub

#End Region

#Region "Exit Button in Annotation Toolbar"

    ''' <summary>
    ''' Exit NordeDor Text Mode
    ''' </summary>
    ''' <param name="sender"> Annotation Toolbar Exit Button Event Handler </param>
    ''' <param name="e"> Annotation Toolbar Exit Button Event Handler </param>
    ''' <remarks></remarks>
    Private Sub btnExitTextMode_Click(sender As Object, e As EventArgs) Handles btnExitTextMode.Click
        ' Leaving text mode is done by switching to the pen tool.
        SelectPenTool()
    End Sub

#End Region

    Public ReadOnly Property CurrentDPIX As Single
        Get
            ' Zero means not measured yet; the DPI is read once from this window's handle and
            ' cached, so later DPI changes are not picked up.
            If m_currentDPIX = 0 Then
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
                m_currentDPIX = g.DpiX
                Log.WriteFormatted("DPI", m_currentDPIX.ToString())
                g.Dispose()
            End If
            Return m_currentDPIX
        End Get
    End Property

End Class

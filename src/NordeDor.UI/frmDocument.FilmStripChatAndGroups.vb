' Handles the document form's film strip, chat and work-group events, keeping the page book in
' Inboxes.dScroll, the film strip cells and the thumbnail queue in mdiNORDEDOR.Instance.imageCache
' in step. Page edits change the book first and then queue the affected pages for thumbnail
' rendering. When this form is the session document and the user is moderator, page inserts are
' also transmitted to the session. The chat handlers send messages and chat-type changes through
' ServerCon, and they share the mdiNORDEDOR.bSeenChatWarning flag so the warning about the
' monitor's chat runs only until it is accepted or fails. The group methods check the active page
' against lowerGroupLimit and upperGroupLimit to decide which group controls and tools are
' enabled.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.SessionDataInfo
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ModernUITools

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the document to the clicked page and then marks the same cell as current in the film
    ''' strip, so both views show one page.
    ''' </summary>
    Private Sub fsViewer_sClick(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_sClick
        jumpToPanel(e.filmCell.PageNum)
        MyFilmStrip.SetCurrentPanel(e.filmCell.PageNum)
    End Sub

    Private Sub fsViewer_CutPanel(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_CutPanelAt
        ' Events raised while the film strip is being built are ignored, so building it never
        ' edits the book.
        If BuildingFilmStrip() Then Return
        Try
            If CancelFromExistingAudio() Then Return 'If audio recording is canceled as requested, then just return
            ' The dirty flag is cleared only when the cut cell is the page now shown. Other pages
            ' keep their flag.
            If e.filmCell.ID.Equals(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).UniqueID) Then
                Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = False
            End If
            ' The copy is taken before deletePanel runs, because after the delete this page number
            ' refers to the next page. It goes to the clipboard under the "NordeDorPage" format
            ' that fsViewer_Paste checks for.
            Dim p As Page = Inboxes.dScroll.CopyPanelAt(e.filmCell.PageNum)
            Inboxes.sendToClipboard("NordeDorPage", p)
            fsViewer.removeImage(e.filmCell.ID)
            ' The count is read before the delete. Example: a book of one page with cell 1 cut
            ' gives pageCount 1, so the branch below runs. With three pages, pageCount is 3 and
            ' nothing is queued here.
            Dim pageCount = Inboxes.dScroll.Book.GetPages.Count
            Inboxes.dScroll.deletePanel(e.filmCell.PageNum)
            If pageCount = 1 AndAlso e.filmCell.PageNum = 1 Then 'we deleted the last page, we have added a new blank page which needs to be cached
                Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = True  'set to be dirty
                ' The replacement page is queued by its activePage index. The last argument is
                ' True only outside a session.
                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage), Inboxes.dScroll.activePage, MyFilmStrip.ID, Me.Tag, Not Inboxes.dScroll.InSession)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as fsViewer_CutPanel except that nothing is copied to the clipboard, so the
    ''' removed page cannot be pasted back.
    ''' </summary>
    Private Sub fsViewer_Delete(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_Delete
        If BuildingFilmStrip() Then Return
        Try
            If CancelFromExistingAudio() Then Return 'If audio recording is canceled as requested, then just return
            If e.filmCell.ID.Equals(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).UniqueID) Then
                Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = False
            End If
            fsViewer.removeImage(e.filmCell.ID)
            Dim pageCount = Inboxes.dScroll.Book.GetPages.Count
            Inboxes.dScroll.deletePanel(e.filmCell.PageNum)
            If pageCount = 1 AndAlso e.filmCell.PageNum = 1 Then 'we deleted the last page, we have added a new blank page which needs to be cached
                Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = True  'set to be dirty
                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage), Inboxes.dScroll.activePage, MyFilmStrip.ID, Me.Tag, Not Inboxes.dScroll.InSession)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub fsViewer_InsertPanelBefore(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_InsertPanelBefore
        If BuildingFilmStrip() Then Return

        ' Only the moderator's session document transmits the insert. Any other copy changes only
        ' its local book.
        If ServerCon.InSession AndAlso Me Is ServerCon.SessionDoc AndAlso ServerCon.SessionDoc.Moderator Then
            Dim cmd As New ElviLio.Commands.InsertNewPageBefore(e.filmCell.PageNum)
            ServerCon.SessionDoc.transmitCmd(cmd)
        End If

        ' The order matters. The book gets the blank page, the film strip gets a blank cell with a
        ' new Guid at the same position, and the view jumps there. UpdateFilmStrip then requeues
        ' every page, because all later page numbers have shifted by one.
        Inboxes.dScroll.insertNewPanelBefore(e.filmCell.PageNum)
        MyFilmStrip.addImage(Guid.NewGuid, "", e.filmCell.PageNum, True)
        Inboxes.dScroll.JumpToPanel(e.filmCell.PageNum)
        UpdateFilmStrip()
    End Sub

    Private Sub fsViewer_InsertPanelAfter(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_InsertPanelAfter
        If BuildingFilmStrip() Then Return

        If ServerCon.InSession AndAlso Me Is ServerCon.SessionDoc AndAlso ServerCon.SessionDoc.Moderator Then
            ' An insert after page n is sent as an insert before page n + 1. Example: inserting
            ' after page 3 tells receivers to insert before page 4, which gives the same layout.
            Dim cmd As New ElviLio.Commands.InsertNewPageBefore(e.filmCell.PageNum + 1)
            ServerCon.SessionDoc.transmitCmd(cmd)
        End If

        Inboxes.dScroll.insertNewPanelAfter(e.filmCell.PageNum)
        ' The new cell and the jump both use PageNum + 1, the position the new page takes after
        ' the insert.
        MyFilmStrip.addImage(Guid.NewGuid, "", e.filmCell.PageNum + 1, True)
        Inboxes.dScroll.JumpToPanel(e.filmCell.PageNum + 1)
        UpdateFilmStrip()
    End Sub

    Private Sub fsViewer_Copy(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_Copy
        Try
            ' A failed copy is logged and reported to the user, and the book is left unchanged.
            Dim p As Page = Inboxes.dScroll.CopyPanelAt(e.filmCell.PageNum)
            Inboxes.sendToClipboard("NordeDorPage", p)
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.ErrorWhileCopying, My.Resources.NordeDor, MessageBoxButtons.OK)
            Return
        End Try
    End Sub

    Private Sub fsViewer_Paste(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_Paste
        If CancelFromExistingAudio() Then Return 'If audio recording is canceled as requested, then just return
        ' Runs only when the clipboard holds a page in the format written by fsViewer_Copy or
        ' fsViewer_CutPanel. Other clipboard content is ignored silently.
        If Clipboard.GetDataObject.GetDataPresent("NordeDorPage") Then
            ' Pasting is allowed outside a session. In a session it is allowed only when
            ' ObjectUserType is not Student.
            If (Inboxes.dScroll.InSession AndAlso ObjectUserType <> ObjectUserType.Student) OrElse Not Inboxes.dScroll.InSession Then
                Inboxes.PasteAtPanel(e.filmCell.PageNum)
                ' After the paste, the student margin view takes the margin of the page now
                ' active.
                mdiNORDEDOR.Instance.StudentMargin.dScroll.Margin = Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).margin
                ' The cell gets the pasted page's UniqueID so that later cut and delete calls,
                ' which work by cell ID, match the right page.
                e.filmCell.ID = Inboxes.dScroll.Book.GetPages(e.filmCell.PageNum).UniqueID
                ' Only the pasted page is requeued for its thumbnail.
                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages((e.filmCell.PageNum)), e.filmCell.PageNum, MyFilmStrip.ID, Me.Tag, Not Inboxes.dScroll.InSession)
            End If
        End If
    End Sub

    Private Sub fsViewer_ClearPanel(ByVal sender As System.Object, ByVal e As ElviLio.Client.FilmStripViewerEventArgs2) Handles fsViewer.raise_ClearPanel
        ' The page's content is cleared first and then its thumbnail is requeued, so the film
        ' strip shows the blank page.
        If CancelFromExistingAudio() Then Return 'If audio recording is canceled as requested, then just return
        Inboxes.Clear(e.filmCell.PageNum)
        mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages((e.filmCell.PageNum)), e.filmCell.PageNum, MyFilmStrip.ID, Me.Tag, Not Inboxes.dScroll.InSession)
    End Sub

    ''' <summary>
    ''' Pages are indexed from 1 to Count inclusive. Every page is queued again, so the cost grows
    ''' with the size of the book.
    ''' </summary>
    Public Sub UpdateFilmStrip()
        Dim i As Integer
        For i = 1 To Inboxes.dScroll.Book.GetPages.Count
            mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(i), i, MyFilmStrip.ID, Me.Tag, Not Inboxes.dScroll.InSession)
        Next
    End Sub

    Public Sub SetPreparedNotebook(ByVal nb As Controls.NoteBook)
        PreparedFilmStripFill.SetPreparedNotes(nb)
    End Sub

    ''' <summary>
    ''' Builds a FilmStrip50 that fills its parent and is marked as prepared notes.
    ''' </summary>
    Public Sub CreatePreparedNotesFilmstrip()
        Try
            Dim fs As FilmStrip50 = New FilmStrip50(Me.Handle, True, True) With {
            .Dock = DockStyle.Fill,
            .IsPreparedNotes = True
        }
            ' The control's handle is created before it is handed on, so it can be used before it
            ' is ever shown. On an exception the failure is logged and PreparedNotesFilmstrip
            ' keeps its previous value.
            If Not fs.IsHandleCreated Then
                fs.CreateControl()
            End If
            PreparedNotesFilmstrip = fs
            PreparedFilmStripFill.PreparedNotesFilmstrip()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#Region "Session Sending Methods"

    Private Sub Inboxes_editLabel(ByVal sAddress As String, ByVal sAlias As String, ByVal theColor As System.Drawing.Color, ByVal bUseToolTip As Boolean, gTag As Guid)
        ' The dialog's default-colour box starts checked only when the current link colour is
        ' exactly Color.Blue.
        Using frm As New frmSelectLink(sAddress, sAlias, theColor.Equals(Color.Blue), bUseToolTip) With {
            .Owner = mdiNORDEDOR.Instance
        }
        If frm.ShowDialog() = DialogResult.OK Then
            Dim newColor As Color
            ' With the default colour chosen, the link is blue. Otherwise it takes the local
            ' tool's current drawing colour.
            If frmSelectLink.DefaultColor Then
                newColor = Color.Blue
            Else
                newColor = Inboxes.localTool.drawingColor
            End If
            Inboxes.applyLinkEdit(frmSelectLink.sLink, frmSelectLink.sAlias, newColor, frmSelectLink.UseTooltip, gTag)
        End If
        End Using
    End Sub


#End Region

#Region "Chat and Vote Methods"


    Private Sub NewChatMessage(ByVal cObject As Chat) Handles ChatControl.NewChatMessage

        'NEW SESSION METHODS FOR CHAT OBJECT
        If ServerCon.SignedOn AndAlso ServerCon.InSession Then
            ' The warning about chat also running in the monitor is shown until the user answers
            ' Yes or an error occurs. Both set the shared flag, which stops it for later messages.
            If Not (mdiNORDEDOR.bSeenChatWarning) Then
                Try

                    If Not frmMonitor2.Instance Is Nothing Then
                        If frmMonitor2.Instance.FeatureManager.Chat Then
                            Dim dr As DialogResult = MessageBox.Show(My.Resources.MonitorChatAlreadyRunning, My.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                            If (dr = Windows.Forms.DialogResult.No) Then
                                ' On No, the message just typed, which is the last entry, is taken
                                ' out of the chat list and never sent.
                                ChatControl.ChatMessages.RemoveAt(ChatControl.ChatMessages.Count - 1)
                                ChatControl.InvalidateChatWindow()
                                Return
                            Else
                                mdiNORDEDOR.bSeenChatWarning = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteFormatted("frmDocument", "Error while handling dual chat in newchatmessage.")
                    Log.WriteException(ex)
                    ' An error also sets the flag, so a failing check is not retried on every
                    ' message.
                    mdiNORDEDOR.bSeenChatWarning = True
                End Try
            End If


            ' A message to all from a user in a work group (Group not 0) is sent twice. One copy
            ' goes to the user's own group and one goes to teachers.
            If ServerCon.SessionX.Group <> 0 And cObject.SendCode = SCode.ToAll Then

                Try

                    ' The target group comes from Inboxes.GroupNumber, not from
                    ' ServerCon.SessionX.Group.
                    Dim sdiAll As New SessionDataInfo.SessionDataArgs With {
                    .dwMask = SessionDataMask.SessionToGroup,
                    .ToGroupID = Me.Inboxes.GroupNumber
                    }
                    Dim siAll As New ElviLio.SessionDataInfo(ServerCon.User.strUserID, cObject, sdiAll)

                    Dim sdiGroup As New SessionDataInfo.SessionDataArgs With {
                    .dwMask = SessionDataMask.SessionToClass,
                    .ToUserType = UserType.TEACHER
                    }
                    Dim siGroup As New ElviLio.SessionDataInfo(ServerCon.User.strUserID, cObject, sdiGroup)

                    ServerCon.SessionX.Transmit(siAll)
                    ServerCon.SessionX.Transmit(siGroup)

                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

            Else
                ' Any other message is a single transmission. A message sent to the moderator is
                ' addressed to teachers only.
                Dim sdi As New ElviLio.SessionDataInfo(ServerCon.User.strUserID, cObject)
                If cObject.SendCode = ElviLio.Commands.SCode.ToModerator Then
                    sdi.nToUserType = UserType.TEACHER
                End If
                ServerCon.SessionX.Transmit(sdi)

                'if user chat occured, add it to the class chat object
                Me.Inboxes.dScroll.Book.ChatMessages.Add(cObject)

                If Not _bChatIsModified Then
                    _bChatIsModified = True
                End If
            End If

        End If

    End Sub

    Public Sub SessionChatMessage(ByVal cObject As Chat)
        ' Incoming session messages are shown, stored in the book and announced with a toast when
        ' that UI is visible. The chat panel is also notified.
        ChatControl.AddMessage(cObject)

        'if to back up ChatMessages do so here
        Me.Inboxes.dScroll.Book.ChatMessages.Add(cObject)

        If ModernUIManager.IsWin8AndLauncherVisible() Then
            ModernUIManager.sendToast(My.Resources.NewChatMessage)
        End If
        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.chatReceived(ChatType.SESSION)

        ' The modified flag is set only while in a session.
        If Not _bChatIsModified And ServerCon.InSession Then
            _bChatIsModified = True
        End If

    End Sub

    Private Sub ChatTypeChange(ByVal ctObject As ChatTypeUpdate) Handles ChatControl.ChangeChatType

        ' Needs both the connection and this document to be in a session. Otherwise the change is
        ' neither applied nor sent.
        If ServerCon.SignedOn AndAlso ServerCon.InSession AndAlso Inboxes.dScroll.InSession Then
            If ServerCon.SessionDoc.ChatControl.NotificationStateChangeHelper(ctObject.ChatType) And ModernUIManager.IsWin8AndLauncherVisible() Then
                ModernUIManager.sendToast(My.Resources.ChatEnabled)
            End If

            ' Only the moderator's session document shows the warning about the monitor's chat.
            If Me Is ServerCon.SessionDoc AndAlso ServerCon.SessionDoc.Moderator AndAlso Not (mdiNORDEDOR.bSeenChatWarning) Then

                Try

                    If Not frmMonitor2.Instance Is Nothing Then
                        If frmMonitor2.Instance.FeatureManager.Chat Then
                            Dim dr As DialogResult = MessageBox.Show(My.Resources.MonitorChatAlreadyRunning, My.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                            If (dr = Windows.Forms.DialogResult.No) Then
                                ' The status change event is suppressed while chat is forced to
                                ' SCode.None, so the reset does not raise this handler again.
                                ChatControl.SupressStatusChangeEvent = True
                                ChatControl.UpdateChatType(New ChatTypeUpdate(SCode.None, False))
                                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatPartDisabled
                                ChatControl.SupressStatusChangeEvent = False
                                ' Needs at least two entries in ChatMessages. With fewer,
                                ' RemoveRange throws, and the Catch logs the error and marks the
                                ' warning as seen.
                                ChatControl.ChatMessages.RemoveRange(ChatControl.ChatMessages.Count - 2, 2)
                                Return
                            Else
                                mdiNORDEDOR.bSeenChatWarning = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteFormatted("frmDocument", "Error while handling dual chat in chattypechange.")
                    Log.WriteException(ex)
                    mdiNORDEDOR.bSeenChatWarning = True
                End Try

            End If

            ' Moderators get the "Part" title texts and other users the plain ones. Any type other
            ' than All or Mods counts as disabled for moderators and read-only for others.
            Select Case ctObject.ChatType
                Case SCode.All
                    If ServerCon.SessionDoc.Moderator Then
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatPartToAll
                    Else
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatToAll
                    End If
                Case SCode.Mods
                    If ServerCon.SessionDoc.Moderator Then
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatPartToModOnly
                    Else
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatModOnly
                    End If
                Case Else
                    If ServerCon.SessionDoc.Moderator Then
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatPartDisabled
                    Else
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatReadOnly
                    End If
            End Select

            ' Only the moderator applies the new type to the session chat control here. The change
            ' is transmitted in every role.
            If ServerCon.SessionDoc.Moderator Then
                ServerCon.SessionDoc.ChatControl.UpdateChatType(ctObject)
            End If
            ServerCon.SessionDoc.transmitCmd(ctObject)
        End If

    End Sub

    Private Sub ChatControl_RequestParticipantList() Handles ChatControl.RequestParticipantList

        Try
            ' Only a moderator in a session may request the participant list.
            If Not Inboxes.dScroll.InSession Or Not Me.Moderator Then Return
            Dim ds As New DataSet
            Dim dt As New DataTable
            Dim ret As Integer
            Dim listDUser As New List(Of String)
            Dim listGroup As New List(Of String)
            Dim listName As New List(Of String)

            ' A return of 0 means success, and the users are read from the "DEX" table.
            ret = ServerCon.Srv.GetSessionUsers(ServerCon.User.gNodeID, ServerCon.SessionX.ClassID, ds, 48)

            If ret = 0 Then
                dt = ds.Tables("DEX")
                If Not dt Is Nothing Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        listDUser.Add(dt.Rows(i).Item("DUserID"))
                        listGroup.Add(dt.Rows(i).Item("NodeID"))
                        ' The three lists are parallel, one entry per row. The name becomes "None,
                        ' None" when both parts are empty and "Last, First" otherwise. Example: an
                        ' empty LastName with FirstName "A" gives ", A".
                        listName.Add(IIf(String.IsNullOrEmpty(dt.Rows(i).Item("LastName")) And String.IsNullOrEmpty(dt.Rows(i).Item("FirstName")) = True, "None, None", dt.Rows(i).Item("LastName") & ", " & dt.Rows(i).Item("FirstName")))
                    Next
                    ChatControl.ProcessParticipantList(listDUser, listGroup, listName)
                End If
            ElseIf ret = Errors.ERR_NO_NODE Then
                ' A missing node forces the client offline. Communication errors are silent, and
                ' any other code is shown to the user.
                mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            ElseIf Not Errors.IsCommunicationError(ret) Then
                MessageBox.Show(Me, Errors.getMessage(ret, 1200), My.Resources.ErrorMsg)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

#End Region

    Sub handleGroupBar()
        Try
            ' pageInRange is true when there is no page limit. Otherwise ActivePage must lie in the
            ' inclusive range. With limits 3 to 5, page 5 passes and page 6 fails.
            Dim pageInRange = Not toLimit Or ((Inboxes.ActivePage >= lowerGroupLimit) And (Inboxes.ActivePage <= upperGroupLimit))
            ' A group member counts only when the document and connection are in a session, the
            ' group number is not 0 and the page passes the range check.
            Dim inGroupOnPage As Boolean = (Inboxes.dScroll.InSession And
                                                                       ServerCon.InSession And
                                                                       (Not Inboxes.GroupNumber = 0) And
                                                                       pageInRange)

            ' A moderator counts when in a session and at least one group exists, whatever the
            ' page.
            Dim moderatorWithGroups As Boolean = (Inboxes.dScroll.InSession And
                                                                       ServerCon.InSession And
                                                                       Moderator And
                                                                       ServerCon.groupList.Count > 0)

            With mdiNORDEDOR.Instance
                ' The group circle tool is enabled for moderators in a session, or for group
                ' members on a page in range.
                .bGPCircle.Enabled = (Inboxes.dScroll.InSession And
                                                                ServerCon.InSession) And
                                                                (Moderator Or
                                                                inGroupOnPage)
                If Not .bGPCircle.Enabled Then
                    ' When the tool is disabled while selected, the selection tool takes over so
                    ' the disabled tool does not stay active.
                    If Inboxes.localTool.currentTool = toolType.GPCircleTool Then
                        .SetCurrentTool(toolType.SelectionTool)
                    End If
                End If

                ' pageInRange is checked again here because moderatorWithGroups does not include it, so
                ' the page range also applies to moderators.
                If pageInRange AndAlso (inGroupOnPage Or
                  moderatorWithGroups) Then
                    ' Moderators see a generic "in work groups" label with the workgroup button
                    ' checked.
                    If Moderator Then ' set the group number 
                        .GroupNum.Text = My.Resources.InWorkGroups
                        .bWorkgroup.Checked = True
                        .GroupNum.Visible = True
                        .btnGroupNum.Visible = False

                    Else
                        ' Members see their group number. The member sub-list button replaces the
                        ' plain label only when the session allows it and both member lists are
                        ' non-empty.
                        .GroupNum.Text = String.Format(My.Resources.WorkGroup, Inboxes.GroupNumber.ToString)
                        .btnGroupNum.Text = .GroupNum.Text
                        Dim session As SessionClass = ServerCon.SessionX

                        Dim canShowSublist As Boolean = (Not (Nothing Is session) AndAlso session.CanViewGroupList AndAlso
                                        Not (Nothing Is session.GroupMembers) AndAlso session.GroupMembers.Count > 0 AndAlso
                                        Not (Nothing Is session.GroupMembersFull) AndAlso session.GroupMembersFull.Count > 0)
                        .btnGroupNum.ShowSubItems = canShowSublist
                        .btnGroupNum.Visible = canShowSublist
                        .GroupNum.Visible = Not canShowSublist

                    End If
                Else
                    ' Outside a group the label is cleared and left visible, and the workgroup
                    ' button is unchecked.
                    .GroupNum.Text = ""
                    .bWorkgroup.Checked = False
                    .btnGroupNum.Visible = False
                    .GroupNum.Visible = True
                End If

            End With

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Sub handlePageChangeInGroupModeTools()
        Try
            If ServerCon.InSession Then
                ' Unlike handleGroupBar, this check needs toLimit to be True. A document with no
                ' page limit goes to the reset branch.
                If ((Not (Inboxes.GroupNumber = 0)) And
                        toLimit And
                          ((Inboxes.ActivePage >= lowerGroupLimit) And
                          (Inboxes.ActivePage <= upperGroupLimit))) Then 'is DOC in Group

                    ' Empty group labels mean the group bar was cleared. An active text mode in
                    ' the session document is then ended by switching to the selection tool.
                    If mdiNORDEDOR.GroupNum.Text = "" OrElse mdiNORDEDOR.btnGroupNum.Text = "" Then

                        If ServerCon.SessionDoc.Inboxes.localTool.activeTextMode Then
                            mdiNORDEDOR.Instance.SelectTool(toolType.SelectionTool)
                        End If

                    End If
                Else
                    mdiNORDEDOR.Instance.resetGPCircleTool()
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub setSpeedToolbar()
        ' The three speed entries, numbers 2, 1 and 0 with colours Black, Blue and Red, are seeded
        ' only when speedNumbers is empty. speedColors is assumed to be filled together with it.
        If mdiNORDEDOR.Instance.speedNumbers.Count = 0 Then 'set the list if not set
            mdiNORDEDOR.speedNumbers.Add(2)
            mdiNORDEDOR.speedNumbers.Add(1)
            mdiNORDEDOR.speedNumbers.Add(0)
            mdiNORDEDOR.speedColors.Add("Black")
            mdiNORDEDOR.speedColors.Add("Blue")
            mdiNORDEDOR.speedColors.Add("Red")
        End If
        ' Images are rebuilt for the first three colours on every call, so speedColors must hold
        ' at least three entries.
        getColorImage(mdiNORDEDOR.speedColors.Item(0), "speed1")
        getColorImage(mdiNORDEDOR.speedColors.Item(1), "speed2")
        getColorImage(mdiNORDEDOR.speedColors.Item(2), "speed3")

    End Sub

End Class

' Carries out commands and panel navigation for a document window, coordinating three inbox
' surfaces: the document's own Inboxes, the main window's StudentMargin, and the projector-mode
' form's Inboxes. WPFInbox.ActiveInboxOwner is the shared switch that decides which surface and
' which rich text box a command acts on. Pending edits are committed through CommitInboxChanges
' before steps that read or redraw content, such as refresh, panel selection and timestamp
' insertion. Panel inserts, deletes and clears change the page book, then update the filmstrip and
' queue the affected page in the main window's imageCache. In a session, the moderator transmits
' insert and sync commands, and object data is sent through ServerCon.SessionX.
#Region "Namespaces"

Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Enums
Imports NordeDor.Common
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.DataExchange
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio
Imports System.Math
Imports System.Printing
Imports System.Windows.Markup
Imports System.Windows.Media.Animation

#End Region

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form

#Region "Controls/Members"

#End Region

#Region "Functions"

#Region "Panel Ops"

#Region "Actions"

''' <summary>
''' Commits pending edits on every open inbox that belongs to this view. It does nothing when
''' Inboxes is not created yet or is closing. Exceptions are logged and not rethrown, so callers
''' continue after a failed commit.
''' </summary>
Public Sub CommitInboxChanges()
    If Inboxes Is Nothing Then
        Return
    End If
    Try
        If Not Inboxes.isClosing Then
            Inboxes.Commit()
            ' The shared StudentMargin shows notes for the active MDI child only, so its margin is
            ' committed and copied into this document's active page only when this form is that
            ' child.
            If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then
                mdiNORDEDOR.Instance.StudentMargin.Commit()
                Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).margin = mdiNORDEDOR.Instance.StudentMargin.dScroll.Margin
            End If
            If Not frmProjectorMode.Instance Is Nothing Then
                frmProjectorMode.Instance.Inboxes.Commit()
            End If
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
End Sub

''' <summary>
''' Sets the background of a given page.
''' </summary>
''' <param name="nPage">The page number to customize.</param>
''' <param name="gType">The new background of the page.</param>
''' <remarks>Refresh scroll if this is the active page.</remarks>
Public Sub SetBackground(ByVal nPage As Integer, ByVal gType As Guid)
    Inboxes.dScroll.Book.GetPages(nPage).Background = gType
    ' Marking both the page and the book as changed matters elsewhere: for example, the refresh
    ' command queues the active page in imageCache only when its IsDirty flag is set.
    Inboxes.dScroll.Book.GetPages(nPage).IsDirty = True
    Inboxes.dScroll.Book.isModified = True
    If (Inboxes.dScroll.activePage = nPage) Then
        Inboxes.dScroll.refresh()
    End If
End Sub

''' <summary>
''' Clears the history of the current panel.
''' </summary>
Private Sub ClearPanelHistory()
    Dim frm As New frmClearPanelHistory(Me)
    ' Setting Owner before ShowDialog keeps the modal dialog tied to this document window.
    frm.Owner = Me
    frm.ShowDialog()
End Sub

''' <summary>
''' Inserts a Time Stamp into the current inbox at current cursor location
''' </summary>
Private Sub InsertTimeStamp()
    ' Works only while the scroll is in a session; outside one the call does nothing.
    If Inboxes.dScroll.InSession Then
        Dim iRet As Integer
        Dim sResults As String = ""
        iRet = 0
        iRet = ServerCon.SessionX.SessionGetDuration(sResults)
        ' A return code of 0 means success. Any other code is passed to Errors.getMessage to
        ' produce the text shown to the user.
        If iRet = 0 Then
            ' Pending edits are committed before the timestamp text is inserted into the inbox.
            CommitInboxChanges()
            Inboxes.insertTimestamp(sResults)
        Else
            MessageBox.Show(Me, Errors.getMessage(iRet), My.Resources.Resources.ErrorMsg)
        End If
    End If
End Sub

''' <summary>
''' Update UI with current line spacing.
''' </summary>
Public Sub UpdateLineSpacingUI()
    ' Animation previews on both the document and margin inboxes are turned off before the
    ' line-spacing controls are refreshed.
    If Inboxes.PreviewAnimations Then Inboxes.PreviewAnimations = False
    If Not mdiNORDEDOR.Instance.StudentMargin Is Nothing AndAlso mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations Then mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations = False
    ' Only the rich text box of the surface named by ActiveInboxOwner is refreshed; if that
    ' surface has no active text box, nothing is updated.
    If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.Document AndAlso Not Inboxes.activeRichTextBox Is Nothing Then
        Inboxes.activeRichTextBox.UpdateLineSpacingUI()
    ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes AndAlso Not mdiNORDEDOR.Instance.StudentMargin.activeRichTextBox Is Nothing Then
        mdiNORDEDOR.Instance.StudentMargin.activeRichTextBox.UpdateLineSpacingUI()
    ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode AndAlso Not frmProjectorMode.Instance.Inboxes.activeRichTextBox Is Nothing Then
        frmProjectorMode.Instance.Inboxes.activeRichTextBox.UpdateLineSpacingUI()
    End If
End Sub

''' <summary>
''' Dispatches a toolbar or menu command by its name string. The first part resolves the target
''' inbox and its active rich text box from ActiveInboxOwner, focusing the margin or document inbox
''' along the way. Formatting commands silently do nothing when no rich text box is active.
''' Exceptions from any branch, such as a font size that can't convert to Double, are logged and
''' swallowed.
''' </summary>
Public Sub ExecuteCommand(ByVal command As String)
    Try
        Dim mainForm As mdiNORDEDOR = mdiNORDEDOR.Instance
        Dim rtb As NordeDorRichTextBox = Nothing
        Dim currentPoll As ElviLio.Graphics.NordeDorEmbeddedPoll = Nothing

        Dim enabledInbox As WPFInbox = Nothing

        ' The following need the current rich textbox
        If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
            If Not mainForm.StudentMargin.IsFocused Then
                Dim res As Boolean = mainForm.StudentMargin.Focus
            End If
            enabledInbox = mainForm.StudentMargin
            If Not mainForm.StudentMargin.activeRichTextBox Is Nothing Then
                rtb = mainForm.StudentMargin.activeRichTextBox
            End If
        ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.Document Then
            If Not Inboxes.IsFocused Then Inboxes.Focus()
            enabledInbox = Inboxes
            If Not Inboxes.activeRichTextBox Is Nothing Then rtb = Inboxes.activeRichTextBox
        ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then
            Dim projectorMode As frmProjectorMode = frmProjectorMode.Instance
            enabledInbox = My.Forms.frmProjectorMode.Inboxes
            If Not projectorMode.Inboxes.activeRichTextBox Is Nothing Then rtb = projectorMode.Inboxes.activeRichTextBox
        End If

        Select Case command
            Case "bLeftJustify"
                If rtb IsNot Nothing Then
                    rtb.SelectionAlignment = Windows.HorizontalAlignment.Left
                    rtb.Focus()
                End If
            Case "bRightJustify"
                If rtb IsNot Nothing Then
                    rtb.SelectionAlignment = Windows.HorizontalAlignment.Right
                    rtb.Focus()
                End If
            Case "bCenterJustify"
                If rtb IsNot Nothing Then
                    rtb.SelectionAlignment = Windows.HorizontalAlignment.Center
                    rtb.Focus()
                End If
            Case "bBold"
                If rtb IsNot Nothing Then
                    rtb.SetBold()
                    rtb.Focus()
                End If
            Case "bItalic"
                If rtb IsNot Nothing Then
                    rtb.SetItalic()
                    rtb.Focus()
                End If
            Case "bUnderline"
                If rtb IsNot Nothing Then
                    rtb.SetUnderline()
                    rtb.Focus()
                End If
            Case "bFontSize"

                If rtb IsNot Nothing Then
                    If Not (mainForm.bFontSize.SelectedItem Is Nothing) Then
                        If mainForm.bFontSize.SelectedItem.ToString <> String.Empty Then
                            rtb.SetFontSize(CType(mainForm.bFontSize.SelectedItem.ToString, Double), True)
                        End If
                    End If
                    rtb.Focus()
                End If
            ' Case labels here are the GlobalName values of main-window controls, evaluated at run
            ' time, so poll commands are matched by the control's current name rather than a
            ' literal.
            Case mainForm.btnPollFontSize.GlobalName
                If mainForm.btnPollFontSize.SelectedItem IsNot Nothing Then
                    enabledInbox.ChangeEmbeddedPollFontSize(mainForm.GetPollSize)
                End If

            Case mainForm.btnEditEmbeddedPoll.GlobalName
                enabledInbox.editSelectedPoll()

            Case "bFontFamily"
                If rtb IsNot Nothing Then
                    If Not (mainForm.bFontFamily.SelectedItem Is Nothing) Then
                        If mainForm.bFontFamily.SelectedItem.ToString <> String.Empty Then
                            rtb.SetFontFace(mainForm.bFontFamily.SelectedItem.ToString)
                        End If
                    End If
                    rtb.Focus()
                End If
            Case "bNumberedList"
                If rtb IsNot Nothing Then
                    ' SetBullets takes 2 for a numbered list and 1 for standard bullets, as the
                    ' two case names show.
                    rtb.SetBullets(2)
                    rtb.Focus()
                End If
            Case "bStdBullet"
                If rtb IsNot Nothing Then
                    rtb.SetBullets(1)
                    rtb.Focus()
                End If
            Case "bOutdent"
                If rtb IsNot Nothing Then
                    rtb.Focus()
                    rtb.Outdent()
                End If
            Case "bIndent"
                If rtb IsNot Nothing Then
                    rtb.Indent()
                    rtb.Focus()
                End If
            Case "bLine1"
                ' The three spacing checkmarks are kept mutually exclusive even when no rich text
                ' box is active. Spacing codes 0, 1 and 2 correspond to bLine1, bLine15 and
                ' bLine2.
                mainForm.bLine1.Checked = True
                mainForm.bLine15.Checked = False
                mainForm.bLine2.Checked = False
                If rtb IsNot Nothing Then
                    rtb.SetLineSpacing(0)
                    rtb.Focus()
                End If
            Case "bLine15"
                mainForm.bLine1.Checked = False
                mainForm.bLine15.Checked = True
                mainForm.bLine2.Checked = False
                If rtb IsNot Nothing Then
                    rtb.SetLineSpacing(1)
                    rtb.Focus()
                End If
            Case "bLine2"
                mainForm.bLine1.Checked = False
                mainForm.bLine15.Checked = False
                mainForm.bLine2.Checked = True
                If rtb IsNot Nothing Then
                    rtb.SetLineSpacing(2)
                    rtb.Focus()
                End If
            Case "mnuSelectPanel"
                If Not mainForm.ContainsFocus Then
                    mainForm.Focus()
                    Inboxes.Focus()
                End If
                ' Edits are committed before the selection is cleared, then the whole surface is
                ' marked Selected.
                CommitInboxChanges()
                If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.Document Then
                    Inboxes.clearSelection()
                    Inboxes.Selected = True
                ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
                    mainForm.StudentMargin.clearSelection()
                    mainForm.StudentMargin.Selected = True
                ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then
                    Dim projectorMode As frmProjectorMode = frmProjectorMode.Instance
                    If Not projectorMode Is Nothing Then
                        projectorMode.Inboxes.clearSelection()
                        projectorMode.Inboxes.Selected = True
                    End If
                End If
            Case "mnuClearPanelHistory"
                ClearPanelHistory()
            Case "mnuClearPanel"
                ' If CancelFromExistingAudio returns True, the clear is abandoned.
                If CancelFromExistingAudio() Then
                    Exit Sub
                End If
                If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.Document Then
                    Inboxes.Focus()
                    Inboxes.Clear()
                    ' Only the document surface re-queues its active page in imageCache after
                    ' clearing. The private-notes branch clears without queuing anything.
                    mainForm.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.ActivePage), Inboxes.ActivePage, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
                ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
                    mainForm.StudentMargin.Focus()
                    mainForm.StudentMargin.Clear()
                End If
            Case "mnuDeletePanel"
                If Not BuildingFilmStrip() AndAlso Not CancelFromExistingAudio() Then
                    ' With more than one page, the active page's dirty flag is cleared and its
                    ' filmstrip image removed before deletion, so no image work is left pending
                    ' for a page that is about to go.
                    If Inboxes.dScroll.PageCount > 1 Then
                        Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = False
                        fsViewer.removeImage(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).UniqueID)
                    End If
                    Dim oldPwc As Integer = Inboxes.dScroll.Book.GetPages.Count
                    Inboxes.DeletePanel()
                    ' When the book had a single page, the page that remains at position 1 after
                    ' DeletePanel is marked dirty and queued in imageCache. The deleted page's
                    ' filmstrip image was not removed in that case.
                    If oldPwc = 1 AndAlso Inboxes.ActivePage = 1 Then
                        Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = True
                        mainForm.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage), Inboxes.dScroll.activePage, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
                    End If
                End If
            Case "mnuRefresh", "bRefresh"
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                CommitInboxChanges()
                Inboxes.dScroll.refresh()
                ' The projector view is redrawn only when this document is the session document
                ' and projector mode is on.
                If Me Is ServerCon.SessionDoc Then
                    If mdiNORDEDOR.Instance.isProjectorMode Then
                        frmProjectorMode.Instance.redraw()
                    End If
                End If
                If Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty Then
                    mainForm.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage), Inboxes.dScroll.activePage, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case mainForm.mnuStartSessionUsingActive.GlobalName, mainForm.mnuUseActiveAsPrepared.GlobalName, mainForm.mnuStartSessionUsingActiveHome.GlobalName
                MeAsPreparedNotes()
        End Select
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
End Sub

''' <summary>
''' Insert a new panel before the current one
''' </summary>
Public Sub insertNewPanelBefore()
    ' In a moderated session the insert command is transmitted before the local insert, and it
    ' carries the active page number as it was before the insertion.
    If ServerCon.InSession AndAlso Me Is ServerCon.SessionDoc AndAlso ServerCon.SessionDoc.Moderator Then
        'If we are the moderator, create and transmit sync command.
        Dim ipb As New ElviLio.Commands.InsertNewPageBefore(Inboxes.dScroll.activePage)
        ServerCon.SessionDoc.transmitCmd(ipb)
    End If
    Inboxes.dScroll.insertNewPanelBefore(Inboxes.dScroll.activePage)
    ' After insertion the code treats activePage - 1 as the new panel's index. For example, if the
    ' active page was 3, the new blank panel is expected at 3 with the old page shifted to 4, and
    ' the view then jumps to 3. Guid.NewGuid gives the filmstrip entry a fresh identifier.
    MyFilmStrip.addImage(Guid.NewGuid, "", Inboxes.dScroll.activePage - 1)
    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage - 1), Inboxes.dScroll.activePage - 1, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
    Inboxes.dScroll.JumpToPanel(Inboxes.dScroll.activePage - 1)
    UpdateFilmStrip()
End Sub

''' <summary>
''' Insert a new panel after the current one
''' </summary>
Public Sub insertNewPanelAfter()

    ' Unlike insertNewPanelBefore, this path stops animation previews and is skipped entirely
    ' while BuildingFilmStrip returns True.
    If Inboxes.PreviewAnimations Then Inboxes.PreviewAnimations = False
    If Not mdiNORDEDOR.Instance.StudentMargin Is Nothing AndAlso mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations Then mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations = False

    If Not BuildingFilmStrip() Then
        If ServerCon.InSession AndAlso Me Is ServerCon.SessionDoc AndAlso ServerCon.SessionDoc.Moderator Then
            'If we are the moderator, create and transmit sync command.
            Dim ipb As New ElviLio.Commands.InsertNewPageBefore(Inboxes.dScroll.activePage + 1)
            ServerCon.SessionDoc.transmitCmd(ipb)
        End If
        Inboxes.dScroll.insertNewPanelAfter(Inboxes.dScroll.activePage)
        MyFilmStrip.addImage(Guid.NewGuid, "", Inboxes.dScroll.activePage + 1, True)
        mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage + 1), Inboxes.dScroll.activePage + 1, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
        Inboxes.dScroll.JumpToPanel(Inboxes.dScroll.activePage + 1)
        UpdateFilmStrip()
    End If
End Sub

''' <summary>
''' Inserts a blank panel at pNum, adds a filmstrip entry and queues the page, but transmits no
''' command and never calls JumpToPanel.
''' </summary>
Public Sub insertSessionPanelAt(ByVal pNum As Integer)
    Inboxes.dScroll.insertNewPanelBefore(pNum)
    MyFilmStrip.addImage(Guid.NewGuid, "", pNum, True)
    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(pNum), pNum, MyFilmStrip.ID, Tag, Not Inboxes.dScroll.InSession)
    UpdateFilmStrip()
End Sub

''' <summary>
''' Adds page p to the scroll first, then runs insertBlankPanel.
''' </summary>
Public Sub appendBlankPanel(ByVal p As Page)
    Inboxes.dScroll.AddPage(p)
    insertBlankPanel()
End Sub

Public Sub undoLastObj()
    Inboxes.Undo()
End Sub

Public Sub NavigateHome()
    ' Panel numbers start at 1, so home is panel 1 and NavigateEnd uses PageCount as the last
    ' panel. The wait cursor is shown only for the duration of the synchronous jump.
    Cursor.Current = Cursors.WaitCursor
    Inboxes.dScroll.JumpToPanel(1)
    Cursor.Current = Cursors.Default
End Sub

Public Sub NavigateEnd()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    Inboxes.dScroll.JumpToPanel(Inboxes.dScroll.PageCount)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
End Sub

Public Sub NavigateNext()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    Inboxes.dScroll.NextPanel()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
End Sub

Public Sub NavigatePrevious()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    Inboxes.dScroll.PreviousPanel()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
End Sub

Public Sub jumpToPanel(ByVal pNum As Integer)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    Inboxes.dScroll.JumpToPanel(pNum)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
End Sub

''' <summary>
''' Sends the current board position as an MBSync message. Nothing is sent without a SessionX or
''' while bSynchronizing is set.
''' </summary>
Public Sub TransmitSynchCmd(Optional ByVal ChangingPinned As Boolean = False)
    If Not (ServerCon.SessionX Is Nothing) AndAlso Not bSynchronizing Then
        ' The first argument is True only when the board's SynchOffset is 0 and ChangingPinned is
        ' False. The last argument is True when auto-sync is off.
        Dim smsg As New MBSync(((ServerCon.SessionX.MyBoard.SynchOffset = 0) And (ChangingPinned = False)), ServerCon.SessionX.MyBoard.BoardIndex, Inboxes.dScroll.activePage, (ServerCon.SessionX.bAutoSync = False))
        ' The message is applied to the local scroll with setSyncOffset before it is transmitted.
        Inboxes.dScroll.setSyncOffset(smsg)
        transmitCmd(smsg)
        ' Only the moderator in a session also stores the same message in BoardConfig.
        If Inboxes.dScroll.InSession AndAlso Moderator Then
            ServerCon.SessionX.BoardConfig.update(smsg)
        End If
    End If
End Sub

''' <summary>
''' Add an object on the whiteboard at the indicated page number.
''' Handles transmitting to server and adding the drawables.
''' </summary>
''' <param name="obj"></param>
''' <param name="pNum"></param>
Public Sub DoRealWorkObj(ByVal obj As NordeDorObject, ByVal pNum As Integer)
    ' For non-moderators with toLimit set, objects on pages outside the lowerGroupLimit to
    ' upperGroupLimit range are dropped. With limits 3 to 5, an object on page 6 returns here
    ' unsent. SM_LEFT_DOC objects are always exempt.
    If (Moderator = False And obj.MyType <> NordeDorType.SM_LEFT_DOC) AndAlso toLimit = True Then
        If pNum < lowerGroupLimit Or pNum > upperGroupLimit Then
            Return
        End If
    End If
    Dim sdinfo As New SessionDataInfo.SessionDataArgs

    ' Every message carries its page number. A group target is added only when the inbox belongs
    ' to a nonzero group, and never for SM_LEFT_DOC objects.
    sdinfo.dwMask = SessionDataInfo.USE_PNUMBER
    sdinfo.PageNumber = pNum

    Try
        If Inboxes.GroupNumber <> 0 AndAlso obj.MyType <> NordeDorType.SM_LEFT_DOC Then
            sdinfo.dwMask = sdinfo.dwMask Or SessionDataInfo.USE_GROUPTYPE
            sdinfo.ToGroupID = Inboxes.GroupNumber
        End If

        ' Sent when in session and the user is an instructor, the object type is Student, or a
        ' group is set. Otherwise, a Teacher object is sent only if it is SM_LEFT_DOC; all
        ' remaining cases transmit nothing.
        If Inboxes.dScroll.InSession AndAlso ((ClassUserType = CUserType.INSTRUCTOR) Or (ObjectUserType = ObjectUserType.Student) Or Inboxes.GroupNumber <> 0) Then
            Dim sdi As New SessionDataInfo(ServerCon.User.strUserID, obj, sdinfo)
            ServerCon.SessionX.Transmit(sdi)
        ElseIf Inboxes.dScroll.InSession AndAlso ObjectUserType = ObjectUserType.Teacher And obj.MyType = NordeDorType.SM_LEFT_DOC Then
            Dim sdiSM As New SessionDataInfo(ServerCon.User.strUserID, obj, sdinfo)
            ServerCon.SessionX.Transmit(sdiSM)
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try

End Sub

Public Sub transmitObj(ByVal obj As NordeDorObject, ByVal pNum As Integer)
    ' Starts ASynchDelegateObj asynchronously with obj and pNum and no callback or state, so this
    ' returns without waiting for the delegate to finish.
    ASynchDelegateObj.BeginInvoke(obj, pNum, Nothing, Nothing)
End Sub

#End Region

#End Region

#End Region

End Class

' Routes the main window's edit and view commands (undo, delete, cut, copy, paste, find, replay,
' display toggles, status and zoom) to whichever surface currently owns them. Each edit command
' first calls UpdatePreviewAnimation and then checks targets in a fixed priority: the
' private-notes margin, the chat control, the projector-mode inboxes when they hold a selection,
' and finally the active frmDocument's inboxes. Delete, Cut and Paste also keep the film strip and
' image cache in step with the page book. They remove a page's thumbnail before a selection goes
' away and queue a page for re-rendering afterwards. SetZoom pushes the combo choice into the
' active child, and UpdateZoom writes a zoom value back into each ribbon combo that shares
' cbZoom's global name.
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.Common
Imports NordeDor.Communication
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Enums
Imports System.Threading
Imports System.Windows.Automation.Peers
Imports NordeDor.ModernUITools
Imports System.Windows.Forms
Imports System.Security

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Checks to see if the user is signed on to the server and then launches a window asking for the Lab, Class, and Session in which the teacher is going to monitor.
    ''' </summary>
    ''' <param name="DClassID">The class ID being monitored. If emtpy, the first class in the list is selected</param>
    Public Sub StartMCR(ByVal DClassID As System.Guid)
        ' Without a signed-on server connection the call returns at once, with no dialog or
        ' message.
        If Not ServerCon.SignedOn Then
            Exit Sub
        End If
        ' Monitoring must be enabled on the server (Srv.bMonitor) and the user must not be a
        ' student; otherwise the method ends silently.
        If ServerCon.Srv.bMonitor AndAlso Not ServerCon.User.nDUserTypeID = UserType.Student Then
            Dim frmStartMCRNew As New frmStartMCR2(DClassID)
            Dim result As System.Windows.Forms.DialogResult
            Dim index As Integer = 0
            ' The dialog is modal to this form, and only an OK result leads on. The lab and class
            ' IDs and names passed to the monitor come from the dialog, so DClassID only seeds it.
            result = frmStartMCRNew.ShowDialog(Me)
            If result = DialogResult.OK Then 'create new mcr 
                ' Only one monitor window may exist at a time; while frmMonitor2.Instance is set
                ' the user is asked to close it and nothing new is created.
                If frmMonitor2.Instance Is Nothing Then
                    Dim monitor As New frmMonitor2(frmStartMCRNew.dLabID, frmStartMCRNew.dLabName, frmStartMCRNew.dClassID, frmStartMCRNew.dClassName)
                    ' A monitor that fails VerifyObject is disposed. The error text for its
                    ' retCode is shown only when IsCleanStart is False.
                    If Not monitor.VerifyObject Then
                        If Not monitor.IsCleanStart Then
                            MessageBox.Show(Me, Common.Errors.getMessage(monitor.retCode), My.Resources.NordeDor)
                        End If
                        monitor.Dispose()
                    Else
                        ' The chat type starts from the user's MonitorChatDefault preference.
                        Dim chatUpdate As New ChatTypeUpdate(ServerCon.Preferences.MonitorChatDefault, False)
                        ' A toast is sent only when the helper reports a notification state change
                        ' for this chat type and ModernUIManager reports Windows 8 with the
                        ' launcher visible; UpdateChatType is applied in either case.
                        If monitor.ChatControl.NotificationStateChangeHelper(chatUpdate.ChatType) AndAlso ModernUIManager.IsWin8AndLauncherVisible() Then
                            ModernUIManager.sendToast(My.Resources.ChatEnabled)
                        End If
                        monitor.ChatControl.UpdateChatType(chatUpdate)
                        chatUpdate = Nothing
                    End If
                Else
                    MessageBox.Show(Me, My.Resources.welleto.PleaseCloseMCR, My.Resources.NordeDor)
                    Return
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Private notes take precedence. Otherwise only a frmDocument child is undone, and an open
    ''' projector window is redrawn so it shows the undone state; no projector selection is checked
    ''' here.
    ''' </summary>
    Public Sub Undo()
        UpdatePreviewAnimation()
        If ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            StudentMargin.Undo()
            Return
        End If

        If (Not Me.ActiveMdiChild Is Nothing) AndAlso (TypeOf ActiveMdiChild Is frmDocument) Then
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.Undo()
            If Not frmProjectorMode.Instance Is Nothing Then
                frmProjectorMode.Instance.redraw()
            End If
        End If
    End Sub
#Region "Undo stuff"

#End Region

    ''' <summary>
    ''' Deletes the selected objects in an inbox.
    ''' </summary>
    Public Sub Delete()
        UpdatePreviewAnimation()
        If ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            StudentMargin.Delete()
            Return
        End If

        ' Projector mode claims Delete only when its inboxes have a selection; otherwise control
        ' falls through to the active document.
        If isProjectorMode AndAlso frmProjectorMode.Instance.Inboxes.hasSelection Then
            frmProjectorMode.Instance.Inboxes.Delete()
            Return
        End If

        If (Not Me.ActiveMdiChild Is Nothing) AndAlso TypeOf ActiveMdiChild Is frmDocument Then
            Dim aChild As frmDocument = Me.ActiveMdiChild

            ' And binds tighter than Or, so this reads "not building the film strip, or building
            ' it with nothing selected"; a delete with a selection during a film strip build does
            ' nothing.
            If (Not aChild.BuildingFilmStrip Or aChild.BuildingFilmStrip And Not aChild.Inboxes.Selected) Then
                ' With a selection outside a session, the active page's thumbnail is removed from
                ' the film strip before the inbox deletes anything.
                If aChild.Inboxes.Selected And Not aChild.Inboxes.dScroll.InSession Then
                    ' When CancelFromExistingAudio returns True, that routine takes over the
                    ' deletion, so none of the steps below may run.
                    If (aChild.CancelFromExistingAudio()) Then
                        'Nothing beyond this, returning from here. 
                        Exit Sub
                        'audio will be canceled so going back. The function will take care of deleting and canceling audio.
                    End If
                    Dim pgID As Guid = aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).UniqueID
                    aChild.MyFilmStrip.removeImage(pgID)
                    pgID = Nothing
                End If

                ' The page is marked clean and the page count is captured before deleting, so the
                ' single-page case can still be detected after the delete has changed the book.
                aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).IsDirty = False
                Dim cnt As Integer = aChild.Inboxes.dScroll.Book.GetPages().Count

                aChild.Inboxes.Delete()

                ' For a one-page book whose active film strip panel is page 1, the page is marked
                ' dirty again and queued so its thumbnail is rebuilt; a 5-page book queues
                ' nothing. The last argument is True only outside a session.
                If cnt = 1 AndAlso aChild.MyFilmStrip.ActivePanel.PageNum = 1 Then
                    aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).IsDirty = True
                    imageCache.AddPageToQueue(aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage), _
                                              aChild.Inboxes.dScroll.activePage, aChild.MyFilmStrip.ID, _
                                              CType(aChild.Tag, Guid), Not aChild.Inboxes.dScroll.InSession)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cuts the selected objects in an inbox.
    ''' </summary>
    Public Sub Cut()
        UpdatePreviewAnimation()
        If ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            StudentMargin.Cut()
            Return
        ElseIf ExpandableNordeDorControls1.ChatHasFocus Then
            If TypeOf ActiveMdiChild Is frmDocument Then CType(ActiveMdiChild, frmDocument).ChatControl.Cut()
            Return
        End If

        If isProjectorMode AndAlso frmProjectorMode.Instance.Inboxes.hasSelection Then
            frmProjectorMode.Instance.Inboxes.Cut()
            Return
        End If

        If (Not Me.ActiveMdiChild Is Nothing) AndAlso TypeOf ActiveMdiChild Is frmDocument Then
            Dim aChild As frmDocument = Me.ActiveMdiChild
            ' The active page first takes StudentMargin's current margin, so the page holds it
            ' when Cut runs.
            aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).margin = StudentMargin.dScroll.Margin
            ' Same precedence as in Delete: a selection during a film strip build blocks the cut.
            If Not aChild.BuildingFilmStrip Or aChild.BuildingFilmStrip And Not aChild.Inboxes.Selected Then
                If aChild.Inboxes.Selected And Not aChild.Inboxes.dScroll.InSession Then
                    If (aChild.CancelFromExistingAudio()) Then
                        Exit Sub
                        'Nothing beyond this, audio will be canceled so going back.
                    End If
                    aChild.MyFilmStrip.removeImage(aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).UniqueID)
                End If
                aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).IsDirty = False
                ' Counted before Cut so the one-page, page-1 case can be re-queued afterwards
                ' exactly as in Delete.
                Dim cnt = aChild.Inboxes.dScroll.Book.GetPages().Count
                aChild.Inboxes.Cut()
                If cnt = 1 AndAlso aChild.MyFilmStrip.ActivePanel.PageNum = 1 Then
                    aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).IsDirty = True
                    imageCache.AddPageToQueue(aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage), _
                                              CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.activePage, _
                                              aChild.MyFilmStrip.ID, CType(aChild.Tag, Guid), Not aChild.Inboxes.dScroll.InSession)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected objects in an inbox to the clipboard.
    ''' </summary>
    Public Sub Copy()
        ' A single If/ElseIf chain sends Copy to exactly one target, and the film strip and cache
        ' are left alone because nothing is removed.
        UpdatePreviewAnimation()
        If ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            StudentMargin.Copy()
        ElseIf ExpandableNordeDorControls1.ChatHasFocus Then
            If TypeOf ActiveMdiChild Is frmDocument Then CType(ActiveMdiChild, frmDocument).ChatControl.Copy()
        ElseIf isProjectorMode AndAlso frmProjectorMode.Instance.Inboxes.hasSelection Then
            frmProjectorMode.Instance.Inboxes.Copy()
        ElseIf (Not Me.ActiveMdiChild Is Nothing) AndAlso TypeOf ActiveMdiChild Is frmDocument Then
            ' As in Cut, the page stores StudentMargin's margin before its contents are copied.
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.Book.GetPages(CType(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.activePage).margin = StudentMargin.dScroll.Margin
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.Copy()
        End If

    End Sub

    ''' <summary>
    ''' Pastes the objects from the clipboard into the active inbox.
    ''' </summary>
    Public Sub Paste()
        UpdatePreviewAnimation()
        If ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            StudentMargin.Paste()
        ElseIf ExpandableNordeDorControls1.ChatHasFocus Then
            If TypeOf ActiveMdiChild Is frmDocument Then CType(ActiveMdiChild, frmDocument).ChatControl.Paste()
        ElseIf isProjectorMode AndAlso frmProjectorMode.Instance.Inboxes.hasSelection Then
            frmProjectorMode.Instance.Inboxes.Paste()
        ElseIf Not frmEmbedPage.instance Is Nothing Then
            If Not frmEmbedPage.instance.ActiveControl Is Nothing AndAlso TypeOf frmEmbedPage.instance.ActiveControl Is TextBox Then
                ' Paste failures in these helper windows are only logged; the user sees nothing.
                Try
                    CType(frmEmbedPage.instance.ActiveControl, TextBox).Paste()
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            ElseIf Not frmFindURL.instance Is Nothing AndAlso Not frmFindURL.instance.ActiveControl Is Nothing Then
                If TypeOf frmFindURL.instance.ActiveControl Is TextBox Then
                    Try
                        CType(frmFindURL.instance.ActiveControl, TextBox).Paste()
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try

                ElseIf TypeOf frmFindURL.instance.ActiveControl Is WebBrowser Then
                    Try
                        ' A WebBrowser is pasted into through its HTML document's "Paste" command,
                        ' with no UI shown.
                        CType(frmFindURL.instance.ActiveControl, WebBrowser).Document.ExecCommand("Paste", False, Nothing)
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                End If
            End If
        ElseIf (Not Me.ActiveMdiChild Is Nothing) AndAlso TypeOf ActiveMdiChild Is frmDocument Then
            Dim aChild As frmDocument = Me.ActiveMdiChild

            ' Data without the "NordeDorPage" format always pastes. A page is refused only when
            ' the inbox is in a session and the document's ObjectUserType is teacher, so a teacher
            ' outside a session or a student in a session may paste pages.
            If Not Clipboard.GetDataObject().GetDataPresent("NordeDorPage") Or
                (Clipboard.GetDataObject().GetDataPresent("NordeDorPage") AndAlso Not (aChild.Inboxes.dScroll.InSession And aChild.ObjectUserType = ObjectUserType.teacher)) Then
                aChild.Inboxes.Paste()
                ' After a page paste, StudentMargin takes the new page's margin when it has one.
                ' The film strip's active panel is given the page's UniqueID, and the page is
                ' queued for rendering.
                If Clipboard.GetDataObject().GetDataPresent("NordeDorPage") Then
                    ' IIf evaluates both branches before choosing, so both margins are read even
                    ' when the page margin is Nothing.
                    StudentMargin.dScroll.Margin = IIf(aChild.Inboxes.dScroll.CurrentPage.margin Is Nothing, StudentMargin.dScroll.Margin, aChild.Inboxes.dScroll.CurrentPage.margin)
                    aChild.MyFilmStrip.ActivePanel.ID = aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.dScroll.activePage).UniqueID
                    imageCache.AddPageToQueue(aChild.Inboxes.dScroll.Book.GetPages(aChild.Inboxes.ActivePage), aChild.Inboxes.ActivePage, aChild.MyFilmStrip.ID, CType(aChild.Tag, Guid), Not aChild.Inboxes.dScroll.InSession)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Launches the find box.
    ''' </summary>
    Private Sub Find()
        ' Pending inbox changes are committed and the document refreshed before the find window
        ' opens.
        UpdatePreviewAnimation()
        If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
            CType(Me.ActiveMdiChild, frmDocument).CommitInboxChanges()
            CType(Me.ActiveMdiChild, frmDocument).Refresh()
        End If
        'show find dialog
        If Not frmFind3.Instance Is Nothing Then
            frmFind3.Instance.Activate()
        Else
            ' Only one find window is kept: an existing one is activated, otherwise a new one
            ' owned by this form is created with MySynchState.
            Dim frm As New frmFind3
            frm.Owner = Me
            frm.Synch = MySynchState
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' The start page is single-instance. A new one becomes an MDI child of Instance, and
    ''' DisableActiveChildItems runs before it is shown.
    ''' </summary>
    Public Sub StartPage()
        UpdatePreviewAnimation()
        If frmMyNordeDor.Instance Is Nothing Then
            Dim frm As New frmMyNordeDor
            frm.MdiParent = Instance
            DisableActiveChildItems(frm)
            frm.Show()
        Else
            frmMyNordeDor.Instance.Activate()
        End If
    End Sub

    Private Sub RefreshDoc()
        ' Callers must ensure the active child is a frmDocument, since CType fails on any other
        ' child or on none. The wait cursor covers only the refresh.
        Cursor.Current = Cursors.WaitCursor
        CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.refresh()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Starts the replay of the active document
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub ReplayPanel()
        ' Replay is offered only for a frmDocument child; other children are ignored.
        UpdatePreviewAnimation()
        If (TypeOf Me.ActiveMdiChild Is frmDocument) Then
            startReplay()
        End If
    End Sub
    Private Sub startReplay()

        ' Any exception during setup is logged, and no replay window appears.
        Try
            ' Tell the user he can't use replay while recording.
            Dim frmReplay As frmReplay2
            Dim nb As ElviLio.Controls.NoteBook = CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.Book
            Dim AID As String = nb.AID
            Dim lretcode As Integer = 0
            ' audioRetriven tells the replay window whether audio is available. It becomes True
            ' only when the file is found in the temp folder or RetrieveAudio returns 0.
            Dim audioRetriven As Boolean = False
            Dim activeForm As frmDocument = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
            activeForm.CommitInboxChanges()
            ' Audio is considered only for a notebook with audio that is not in a session;
            ' otherwise replay starts without it.
            If nb.HasAudio And Not activeForm.Inboxes.dScroll.InSession Then
                ' While recording, Cancel aborts the replay and OK continues without audio,
                ' keeping the existing controller.
                If mdiNORDEDOR.Instance.audioController IsNot Nothing AndAlso mdiNORDEDOR.Instance.audioController.isRecording Then
                    If MessageBox.Show(My.Resources.welleto.CannotUseReplayWhileRecording, My.Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    Else
                        audioRetriven = False
                    End If
                Else
                    ' A new audioManager for the notebook's AudioID replaces the controller, and a
                    ' copy in the temp folder is checked first.
                    mdiNORDEDOR.Instance.audioController = New audioManager(nb.AudioID)
                    audioRetriven = mdiNORDEDOR.Instance.audioController.audioFileInTempFldr()
                    ' If no local copy exists and the user is signed on, the user may download the
                    ' audio. A nonzero return code is logged and replay goes on silently without
                    ' audio. When signed off, the user is told the audio cannot be downloaded.
                    If audioRetriven = False And ServerCon.SignedOn Then
                        Dim msgSaveLocal As Windows.Forms.DialogResult = MessageBox.Show(Me, My.Resources.welleto.AudioReplayCapability, My.Resources.welleto.AudioSupported, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        If msgSaveLocal = System.Windows.Forms.DialogResult.Yes Then
                            lretcode = audioController.RetrieveAudio(nb.AudioID)
                            If lretcode = 0 Then
                                audioRetriven = True
                            Else
                                Log.WriteError(lretcode, "Audio file not downloaded, starting replay without audio.")
                            End If
                        End If
                    ElseIf ServerCon.SignedOn = False And audioRetriven = False Then
                        MessageBox.Show(Me, My.Resources.welleto.DownloadAudioError, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' Replay starts from the page at the inbox's activePage.
            Dim currentPage As Page = nb.GetPages(activeForm.Inboxes.dScroll.activePage)
            frmReplay = New frmReplay2
            frmReplay.setBook(nb)
            frmReplay.init(activeForm.Inboxes, currentPage, audioRetriven)
            ' Placement follows the dock side of ExpandableNordeDorControls1, and client points go
            ' through PointToScreen. For a bottom dock with Bottom 600 and a replay height of 200,
            ' the window's top is client y 400.
            Select Case ExpandableNordeDorControls1.Dock
                Case DockStyle.Right
                    'Place replay at left edge of dock
                    frmReplay.Location = PointToScreen(New Point(ExpandableNordeDorControls1.Left, Me.Top + 16))
                Case DockStyle.Bottom
                    'Place replay against bottom of Top dock to get as much visible as possible
                    frmReplay.Location = PointToScreen(New Point(ExpandableNordeDorControls1.Left, ExpandableNordeDorControls1.Bottom - frmReplay.Height))
                Case Else
                    'Place replay at top left corner of screen
                    frmReplay.Location = PointToScreen(New Point(Me.Left + 8, Me.Top + 16))
            End Select
            'allow the user to scroll over the replay panel without activating it, and having the control lines overlapping with the replay panel be displayed when it is not activated.
            frmReplay.Show(IIf(Of Form)(isProjectorMode, frmProjectorMode.Instance, Me))
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Flips the menu check and copies it into the active document's DispMod flag before
    ''' refreshing; this assumes a frmDocument is active, as do the two toggles below.
    ''' </summary>
    Private Sub ViewModObjs()
        UpdatePreviewAnimation()
        mnuViewModObjs.Checked = Not mnuViewModObjs.Checked

        CType(ActiveMdiChild, frmDocument).Inboxes.DispMod = mnuViewModObjs.Checked
        CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.refresh()
    End Sub

    ''' <summary>
    ''' Same toggle pattern as ViewModObjs, applied to DispPart.
    ''' </summary>
    Private Sub ViewPartObjs()
        UpdatePreviewAnimation()
        mnuViewPartObjs.Checked = Not mnuViewPartObjs.Checked
        CType(ActiveMdiChild, frmDocument).Inboxes.DispPart = mnuViewPartObjs.Checked
        CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.refresh()
    End Sub

    ''' <summary>
    ''' Same toggle pattern, applied to DispBack.
    ''' </summary>
    Private Sub ViewBackObjs()
        UpdatePreviewAnimation()
        mnuViewBackObjs.Checked = Not mnuViewBackObjs.Checked
        CType(ActiveMdiChild, frmDocument).Inboxes.DispBack = mnuViewBackObjs.Checked
        CType(ActiveMdiChild, frmDocument).Inboxes.dScroll.refresh()
    End Sub
#Region "Settings Ribbon"
    Private Sub StatusChanged()
        UpdatePreviewAnimation()
        If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
            ' SelectedIndex -1 means nothing is chosen, so no status is transmitted.
            If cbStatus.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' The status is matched by name against statusArray. With no match, a newly
            ' constructed StatusObject is sent unchanged.
            Dim selectedStatus As New StatusObject
            Dim i As Integer = 0
            For i = 0 To statusArray.Count - 1
                If statusArray.Item(i).StatusName = cbStatus.SelectedItem.ToString() Then
                    selectedStatus = statusArray.Item(i)
                    Exit For
                End If
            Next i
            ' An empty last or first name is sent as "None".
            Dim statusUpdate As New StatusUpdate(
                ServerCon.User.strUserID, ServerCon.User.gNodeID, selectedStatus,
                IIf(ServerCon.User.strLastName.Equals(String.Empty), "None", ServerCon.User.strLastName),
                IIf(ServerCon.User.strFirstName.Equals(String.Empty), "None", ServerCon.User.strFirstName))
            ' The update goes out through SessionDoc, and the status balloon is closed afterwards.
            ServerCon.SessionDoc.transmitCmd(statusUpdate)
            statusBalloon.Close()
        End If
    End Sub
    Private Sub SetZoom()
        UpdatePreviewAnimation()
        Try
            ' A trailing percent sign is stripped, so "150%" becomes "150"; the ToFit text is
            ' compared as it stands.
            Dim val As String = cbZoom.SelectedItem.ToString.TrimEnd("%"c)
            If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
                Dim f As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
                If val = My.Resources.eldemex.ToFit Then
                    ' The untrimmed selection is checked as well, so ToFit applies only when the
                    ' item text matches exactly.
                    If cbZoom.SelectedItem.ToString = My.Resources.eldemex.ToFit Then
                        f.bZoomToFit = True
                        ' Fit zoom is measured against a 1024x768 base, using width when
                        ' width*0.75 < height. For 800x700, 600 < 700 gives -1 + 800/1024*100 =
                        ' 77.125. For 1280x720, 960 is not below 720, so height gives 92.75.
                        If f.Width * 0.75 < f.Height Then
                            f.Inboxes.Zoom = (-1 + f.Width / 1024 * 100)
                        Else
                            f.Inboxes.Zoom = (-1 + f.Height / 768 * 100)
                        End If
                    End If
                Else
                    f.bZoomToFit = False
                    ' CInt on non-numeric text throws, and the Catch below logs it, leaving zoom
                    ' unchanged.
                    f.Inboxes.Zoom = CInt(val)
                End If
                ' Layout is recomputed after every zoom change, fit or fixed.
                f.ResizeAndRepositionInboxes()
            ElseIf TypeOf (Me.ActiveMdiChild) Is frmDMReceiver Then
                Dim f As frmDMReceiver = CType(Me.ActiveMdiChild, frmDMReceiver)
                If val = My.Resources.eldemex.ToFit Then
                    If cbZoom.SelectedItem.ToString = My.Resources.eldemex.ToFit Then
                        f.bZoomToFit = True
                        ' The receiver measures its pnlMsoftAutoScrollBug panel, not the form, and
                        ' CInt rounds the result; 77.125 becomes 77.
                        If f.pnlMsoftAutoScrollBug.Width * 0.75 < f.pnlMsoftAutoScrollBug.Height Then
                            f.Zoom = CInt(-1 + f.pnlMsoftAutoScrollBug.Width / 1024 * 100)
                        Else
                            f.Zoom = CInt(-1 + f.pnlMsoftAutoScrollBug.Height / 768 * 100)
                        End If
                    End If
                Else
                    f.bZoomToFit = False
                    f.Zoom = CInt(val)
                End If
                f.ResizeAndReposition()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' A val of -1 selects the ToFit item; any other value looks for the item text "&lt;val&gt;%",
    ''' so 75 matches "75%". With no match, SelectedIndex keeps its old value.
    ''' </summary>
    Public Sub UpdateZoom(ByVal val As Integer)
        ' With True the search includes subitems, so every ribbon item sharing cbZoom's GlobalName
        ' is updated.
        Dim zoomCombos As ArrayList = RibbonControl1.RibbonStrip.GetItems(cbZoom.GlobalName, cbZoom.GetType, True)
        For Each zoomCombo As ComboBoxItem In zoomCombos
            ' cbZoom_Click is detached while the index is set and reattached afterwards, so this
            ' programmatic change is not handled as a user click.
            RemoveHandler zoomCombo.Click, AddressOf cbZoom_Click
            If val = -1 Then 'ToFit
                For j As Integer = 0 To zoomCombo.Items.Count - 1
                    If CType(zoomCombo.Items(j), DevComponents.Editors.ComboItem).Text = My.Resources.eldemex.ToFit Then
                        zoomCombo.SelectedIndex = j
                        Exit For
                    End If
                Next
            Else
                For j As Integer = 0 To zoomCombo.Items.Count - 1
                    If CType(zoomCombo.Items(j), DevComponents.Editors.ComboItem).Text = CStr(val) & "%" Then
                        zoomCombo.SelectedIndex = j
                        Exit For
                    End If
                Next
            End If
            AddHandler zoomCombo.Click, AddressOf cbZoom_Click
        Next
    End Sub

#End Region


End Class

' Signs the user off and manages the Quick Access Toolbar (QAT) and the status combo box for the
' main MDI form. promptSignOff decides which confirmation to show, based on whether a session is
' active and a monitor window is open, and then calls Session_SignOff. Session_SignOff waits for
' image syncing if the user agrees, resets documents, closes monitors and ends the session. It
' then captures UI settings through UpdatePreferences before handing ServerCon.Preferences to the
' server's SignOff. The QAT handlers redirect duplicate ribbon buttons to a single dominant button
' and trim that button's sub-items before it is added.
Imports System.Runtime.Remoting.Messaging
Imports System.Threading
Imports System.Windows.Forms
Imports NordeDor
Imports NordeDor.Common
Imports NordeDor.Common.Serializer
Imports DevComponents.DotNetBar
Imports NordeDor.Common.UISerialization
Imports NordeDor.Common.Extensions
Imports NordeDor.ElviLio.Common.WPFTypes
Imports System.Collections.Generic
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.Demonstration
Imports NordeDor.UI.BetterScreenTips
Imports NordeDor.UI.BetterScreenTips.Interfaces
Imports NordeDor.UI.Managers
Imports Microsoft.Shell

Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm
    ''' <summary>
    ''' Copies the current UI state into ServerCon.Preferences, creating the object first if it is
    ''' missing. Session_SignOff calls this just before Srv.SignOff sends the preferences, so any
    ''' setting not copied here is not sent. An exception part-way leaves the preferences partly
    ''' updated, because it is only logged.
    ''' </summary>
    Private Sub UpdatePreferences()
        Try
            If ServerCon.Preferences Is Nothing Then
                ServerCon.Preferences = New UserPreferences()
            End If

            If ServerCon.Preferences IsNot Nothing Then
                ServerCon.Preferences.QATLayout = RibbonControl1.QatLayout
                ServerCon.Preferences.PreviewPanel = PreviewPanelVisible
                ServerCon.Preferences.ControlsDockSide = ExpandableNordeDorControls1.Dock
                ServerCon.Preferences.ControlsBottomDockHeight = ExpandableNordeDorControls1.HorizontalDockHeight
                ServerCon.Preferences.ControlsLeftRightDockWidth = ExpandableNordeDorControls1.VerticalDockWidth

                ' The eight Status preference fields are handed to NordeDorClassStatus2.getOptions
                ' together, so keep their order in step with that method's parameters.
                NordeDorClassStatus2.getOptions(ServerCon.Preferences.StatusUseLetters, ServerCon.Preferences.StatusUseNames, _
                            ServerCon.Preferences.StatusShowStatus, ServerCon.Preferences.StatusShowID, _
                           ServerCon.Preferences.StatusShowPanels, ServerCon.Preferences.StatusShowControl, _
                           ServerCon.Preferences.StatusAlertUser, ServerCon.Preferences.StatusCountLimit)

                ' The stored flag is the inverse of WPFInbox.IgnorePressure.
                ServerCon.Preferences.UsePressureSensitiveInk = Not ElviLio.Controls.WPFInbox.IgnorePressure
                ServerCon.Preferences.UseSmoothInk = ElviLio.Controls.WPFInbox.RealTimeSmoothing
                ServerCon.Preferences.CheckSpelling = ElviLio.Controls.WPFInbox.CheckSpelling
            End If

            ' The speed lists are replaced only when speedColors has entries, so an empty
            ' speedColors leaves the saved colors and numbers untouched. SpeedNumbers is replaced
            ' under the same test, which keeps the two lists copied together.
            If speedColors.Count > 0 Then
                ServerCon.Preferences.SpeedColors.Clear()
                ServerCon.Preferences.SpeedColors.AddRange(speedColors)
                ServerCon.Preferences.SpeedNumbers.Clear()
                ServerCon.Preferences.SpeedNumbers.AddRange(speedNumbers)
            End If

            ' attempt to set the latest status of the floating connection window

            If WksStatusWindow IsNot Nothing Then
                ServerCon.Preferences.ConnectionHistoryVisible = WksStatusWindow.ConnectionVisible
            End If

        Catch ex As Exception
            ' The exception is swallowed so that Session_SignOff carries on to the server SignOff
            ' even if saving a preference fails.
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without asking when this user moderates the session and the loader is killing
    ''' the session quietly. Otherwise it shows a Yes/No box, and only Yes returns True.
    ''' RibbonForm.isNordeDorMessageboxOpen is raised for the duration of the modal box and cleared
    ''' on either answer.
    ''' </summary>
    Public Function promptUserToEndSession() As Boolean
        If ServerCon.SessionDoc IsNot Nothing Then
            If ServerCon.SessionDoc.Moderator AndAlso Instance.Loader.KillingSessionQuietly Then
                Return True
            End If
        End If

        Dim nbsRes As New DialogResult
        nbsRes = DialogResult.Yes
        RibbonForm.isNordeDorMessageboxOpen = True
        nbsRes = MessageBox.Show(Me, My.Resources.Resources.NBInSessionContent, My.Resources.Resources.Session, MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Question)
        If nbsRes = DialogResult.Yes Then
            RibbonForm.isNordeDorMessageboxOpen = False
            Return True
        Else
            RibbonForm.isNordeDorMessageboxOpen = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' promptSignOff calls this only when ServerCon.InSession is true and a monitor window exists.
    ''' The quiet-kill shortcut returns True without touching bCloseAllActiveSessions. A Yes answer
    ''' sets that flag, and it stays set, so later promptSignOff calls fall through to its last
    ''' branch and sign off without prompting.
    ''' </summary>
    Public Function promptUserToEndSessAndMon() As Boolean
        If ServerCon.SessionDoc.Moderator AndAlso Instance.Loader.KillingSessionQuietly Then
            Return True
        End If

        Dim nbsmRes As New DialogResult
        nbsmRes = DialogResult.Yes

        nbsmRes = MessageBox.Show(Me, My.Resources.eldemex.SessionMonitorEndBoth, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If nbsmRes = DialogResult.Yes Then
            bCloseAllActiveSessions = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses one of four paths from InSession, whether frmMonitor2.Instance exists and
    ''' bCloseAllActiveSessions; every path that is not abandoned ends in Session_SignOff.
    ''' </summary>
    Public Sub promptSignOff()
        UpdatePreviewAnimation()
        ' In session with a monitor open: ask once about ending both, then close the monitor
        ' windows and reset each document's class info before signing off.
        If ServerCon.InSession AndAlso frmMonitor2.Instance IsNot Nothing AndAlso Not bCloseAllActiveSessions Then
            If Not promptUserToEndSessAndMon() Then
                Return
            End If
            For Each form As Form In Me.MdiChildren
                If TypeOf form Is frmMonitor2 Then
                    form.Close()
                    ' Closing a monitor can be refused, and ServerCon.NordeDorClosingCanceled then
                    ' abandons the whole sign-off, leaving the session running.
                    If ServerCon.NordeDorClosingCanceled Then
                        Return
                    End If
                ElseIf TypeOf form Is frmDocument Then
                    CType(form, frmDocument).ResetClassInfo()
                End If
            Next
            Session_SignOff()

        ElseIf ServerCon.InSession AndAlso frmMonitor2.Instance Is Nothing AndAlso Not bCloseAllActiveSessions Then
            ' In session with no monitor: a No answer leaves the session and sign-on untouched.
            If Not promptUserToEndSession() Then
                Return
            End If

            Session_SignOff()

        ElseIf Not ServerCon.InSession AndAlso frmMonitor2.Instance IsNot Nothing AndAlso Not bCloseAllActiveSessions Then
            ' Monitor open but no session: the monitor windows are closed without a prompt, and a
            ' refused close still stops the sign-off.
            For Each form As Form In Me.MdiChildren
                If TypeOf form Is frmMonitor2 Then
                    form.Close()
                    If ServerCon.NordeDorClosingCanceled Then
                        Return
                    End If
                End If
            Next
            Session_SignOff()
        Else
            ' Reached when there is neither a session nor a monitor, or when
            ' bCloseAllActiveSessions was already set, so no prompt is shown.
            Session_SignOff()
        End If
    End Sub

    ''' <summary>
    ''' Closes the active notebook first and then the others, stopping at the first one that is
    ''' still open after Close (IsClosed False), for example when its own close is refused. The
    ''' remaining notebooks then stay open. The list is built before closing so the loops do not
    ''' enumerate MdiChildren while forms leave it.
    ''' </summary>
    Public Sub CloseAllNotebooks()
        UpdatePreviewAnimation()
        Cursor.Current = Cursors.WaitCursor
        Dim usr_inbox As frmDocument
        Dim notebooksList As New List(Of frmDocument)
        For Each form As Form In Me.MdiChildren
            If TypeOf form Is frmDocument Then
                notebooksList.Add(CType(form, frmDocument))
            End If
        Next
        If TypeOf Me.ActiveMdiChild Is frmDocument AndAlso notebooksList.Contains(CType(ActiveMdiChild, frmDocument)) Then
            usr_inbox = CType(ActiveMdiChild, frmDocument)
            usr_inbox.Close()
            If usr_inbox.IsClosed = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            ' Removed so the second loop does not close the active notebook again.
            notebooksList.Remove(usr_inbox)
        End If
        For Each usr_inbox In notebooksList
            usr_inbox.Close()
            If usr_inbox.IsClosed = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Next
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' The steps run in a fixed order. Image syncing is resolved first, then documents are reset
    ''' and monitors closed, the session is ended and the connection dropped. Preferences are
    ''' captured next, then sent with SignOff, and the UI is switched to offline last.
    ''' </summary>
    Public Sub Session_SignOff()
        Dim res As New DialogResult
        res = DialogResult.None
        'can't get MyBooks while images are syncing to server properly because of GettingImages flag
        For Each form As Form In Me.MdiChildren
            If TypeOf form Is frmDocument Then
                Dim f_inbox As frmDocument = CType(form, frmDocument)
                If f_inbox.Inboxes.dScroll.Book.GettingImages Then
                    ' The user is asked only once, and that answer applies to every document whose
                    ' book is still getting images. Yes blocks on each image thread in turn, while
                    ' showing the syncing text in sbpSave. No continues without waiting. Cancel
                    ' leaves before anything has been reset or disconnected.
                    If res = DialogResult.None Then
                        res = MessageBox.Show(Me, My.Resources.welleto.WaitForImageSync,
                            My.Resources.Resources.NordeDor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                        If res = DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                    If res = DialogResult.Yes Then
                        Me.sbpSave.Text = My.Resources.welleto.SyncingImages
                        f_inbox.Inboxes.dScroll.Book.JoinImageThread()
                        Me.sbpSave.Text = ""
                    End If
                End If
            End If
        Next

        For Each form As Form In Me.MdiChildren
            If TypeOf form Is frmDocument Then
                Dim f_inbox As frmDocument = CType(form, frmDocument)
                f_inbox.ResetClassInfo()
            End If
            If TypeOf form Is frmMonitor2 Then
                form.Close()
            End If
        Next

        ' A quiet kill skips Session_End, matching the prompts that return True without asking in
        ' that case.
        If Not Loader.KillingSessionQuietly Then
            SessionHandlers.Session_End(Guid.Empty, False)
        End If

        Call ServerConnection.Disconnected()
        ' Runs after the disconnect and before Srv.SignOff below, so the preferences sent to the
        ' server reflect the final UI state.
        UpdatePreferences()

        ' there is certain state that we want to NOT maintain as it
        ' will be passed in from the server side, either in the session
        ' note: this is not a tab problem - it's more a visibility concern.  And this only affects the two tabs with contextual components

        For Each bar As DevComponents.DotNetBar.Bar In DotNetBarManager1.Bars
            ' Only String tags are cleared; tags of any other type are kept.
            If bar IsNot Nothing AndAlso TypeOf bar.Tag Is String Then
                bar.Tag = Nothing
            End If
        Next
        StatusWindow.ClearControl()
        OnTaskWindow.ClearControl()
        frmBasicPartPanelManagement.ResetVariables()
        ' The server receives this user's node ID together with the preferences just captured.
        ServerCon.Srv.SignOff(ServerCon.User.gNodeID, ServerCon.Preferences, True)
        ServerCon.SignedOn = False
        Me.sbpConnection.Text = My.Resources.Resources.Offline

        ' Runs after SignedOn is set False, so menus, toolbars and the active-document state are
        ' rebuilt for the offline case.
        SetMenusAndToolbarState()
        ActiveDocChanged()
        If frmMyNordeDor.Instance IsNot Nothing Then
            frmMyNordeDor.Instance.SignOff()
        End If
    End Sub
    ''' <summary>
    ''' Works on the shared Instance form's children rather than Me, and does nothing when Instance
    ''' has not been set.
    ''' </summary>
    Sub ResetContextMenus()
        If Instance IsNot Nothing Then
            For Each F As Form In Instance.MdiChildren
                If TypeOf F Is frmDocument Then
                    If F IsNot Nothing Then
                        CType(F, frmDocument).Inboxes.ResetContextMenu()
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Prepares cbStatus for a participant. The guard requires an active session whose document is
    ''' the active MDI child, no replay, and a non-moderator user, and it logs and returns
    ''' otherwise. Because OrElse stops at the first true test, SessionDoc.Moderator is only read
    ''' once a session is known to be active.
    ''' </summary>
    Private Sub FixStatusBox()
        Try

            'Removed from the startup of the application to prevent unecessary warning from
            'showing up because ActiveMDIChild is equal to Nothing. 
            If Not ServerCon.InSession OrElse Me.ActiveMdiChild IsNot ServerCon.SessionDoc OrElse _
                                            InReplay OrElse ServerCon.SessionDoc.Moderator Then
                Log.WriteError("Erroneously called FixStatusBox")
                Exit Sub
            End If

            If Not cbStatus.Enabled Then cbStatus.Enabled = True

            ' The statuses are loaded only when the box is empty, so repeated calls keep the
            ' existing list and any selection.
            If cbStatus.Items.Count = 0 Then
                LoadStatusesToComboBoxes((New NordeDor.ElviLio.Commands.AvailableStatuses(True)).Statuses())
            End If

            If String.IsNullOrEmpty(cbStatus.WatermarkText) Then
                cbStatus.WatermarkText = My.Resources.welleto.SelectYourStatus
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds cbStatus and statusArray together, so item i of the combo box corresponds to
    ''' statusArray(i). The Click handler is detached while the selection is cleared and the items
    ''' rebuilt, and attached again only after the loop.
    ''' </summary>
    Private Sub LoadStatusesToComboBoxes(ByVal StatusList As List(Of ElviLio.Commands.StatusObject))
        RemoveHandler cbStatus.Click, AddressOf Me.cbStatus_Click
        cbStatus.SelectedIndex = -1
        cbStatus.Items.Clear()
        statusArray.Clear()
        For Each stat As ElviLio.Commands.StatusObject In StatusList
            statusArray.Add(stat)
            Dim newItem As New DevComponents.Editors.ComboItem()

            newItem.Text = stat.StatusName
            ' Each color maps to one image index: Blue 0, Lime 1, Yellow 2, Red 3. Any other color
            ' leaves the item without an image.
            Select Case stat.StatusColor
                Case "Blue"
                    newItem.Image = statusImages.Images(0)
                Case "Lime"
                    newItem.Image = statusImages.Images(1)
                Case "Yellow"
                    newItem.Image = statusImages.Images(2)
                Case "Red"
                    newItem.Image = statusImages.Images(3)
            End Select

            cbStatus.Items.Add(newItem)
            newItem.Dispose()
        Next
        AddHandler cbStatus.Click, AddressOf Me.cbStatus_Click
        cbStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Adjusts the copy of a ribbon button that is about to go onto the QAT. Save and Open lose
    ''' their drop-downs. Color keeps only its last two sub-items. App blocking and URL whitelist
    ''' keep their single container, minus any nested containers.
    ''' </summary>
    Private Sub QAT_HandleSubItemsOnSpecifiedButtons(ByVal item As ButtonItem)
        Select Case item.GlobalName
            Case bSave.GlobalName
                item.ShowSubItems = False
            Case bOpen.GlobalName
                item.ShowSubItems = False
            Case bColor.GlobalName
                ' Removing index 0 repeatedly keeps the tail; for example, five sub-items lose the
                ' first three.
                While item.SubItems.Count > 2
                    item.SubItems.Remove(0)
                End While
            Case bAppBlocking.GlobalName, bUrlWhitelist.GlobalName
                If item.SubItems.Count = 1 AndAlso TypeOf item.SubItems.Item(0) Is ItemContainer Then
                    Dim monBar As ItemContainer = DirectCast(item.SubItems.Item(0), ItemContainer)
                    ' The nested containers are gathered first and removed in one call, so the For
                    ' Each does not run over a collection that is changing.
                    Dim buttonList As New List(Of BaseItem)
                    For Each monButton As BaseItem In monBar.SubItems
                        If TypeOf monButton Is ItemContainer Then
                            buttonList.Add(monButton)
                        End If
                    Next
                    monBar.SubItems.RemoveRange(buttonList.ToArray)
                    buttonList.Clear()
                Else
                    Log.WriteError(String.Format("Error when adding Monitor button {0} to QAT: expected subitems were not present.", item.Name))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps a duplicate ribbon button to the button that should represent it on the QAT, for
    ''' example bColorAuthoring or bColorTextEditing to bColor. Any name not listed returns the item
    ''' itself, which QAT_FilterBeforeAdd treats as allowed to be added as-is.
    ''' </summary>
    Private Function Ribbon_DominantItem(ByVal item As BaseItem) As BaseItem
        Select Case item.Name 'cases will always be the Starter buttons since filter tabs out all else
            Case bSave2.Name
                Return bSave
            Case bOpen2.Name
                Return bOpen
                ''Home normal buttons
            Case bPenAuthoring.Name
                Return bPen
            Case bEraserAuthoring.Name
                Return bEraser
            Case bColorAuthoring.Name, bColorTextEditing.Name
                Return bColor
            Case bHighlighterAuthoring.Name
                Return bHighlighter
            Case bTextModeAuthoring.Name
                Return bTextMode
            Case bSelectionAuthoring.Name
                Return bSelection
            Case btnPaste.Name
                Return bPaste
            Case btnCopy.Name
                Return bCopy
            Case btnCut.Name
                Return bCut
            Case btnDelete.Name
                Return bDelete
            Case bStartSessionHome.Name, bStartSessionHomeSub.Name, bStartSessionSub.Name
                Return bStartSession
                ''Interactions
            Case bMCAnswersInteraction.Name
                Return bMCAnswers
            Case bAnswerManagementVision.Name
                Return bAnswerManagement
            Case bPartControlHome.Name
                Return bPartControl
            Case bStartMCRHome.Name
                Return bStartMCR
            Case bAttentionHome.Name
                Return bAttention
            Case bAppBlockingHome.Name
                Return bAppBlocking
            Case bUrlWhitelistHome.Name
                Return bUrlWhitelist
            Case btnSubmitPanelVision.Name
                Return bSubmitPanel
            Case btnReplayHome.Name
                Return mnuReplay
            Case btnFindHome.Name
                Return mnuFindText
            Case btnViewScreenHome.Name
                Return bRS
                ' term tab changes
            Case mnuAttendanceVision.Name
                Return mnuAttendance
            Case bSaveAttendanceVision.Name
                Return bSaveAttendance
            Case bPrintAttendance.Name
                Return bPrintAttendance
            Case btnRelaunchMediaParticipant.Name
                Return bRelaunchMedia
            Case speed1Authoring.Name
                Return speed1
            Case speed2Authoring.Name
                Return speed2
            Case speed3Authoring.Name
                Return speed3
            Case bAnswerBoxHome.Name, bAnswerBoxAuthoring.Name
                Return bAnswerBox
            Case bRichTextHome.Name, bRichTextAuthoring.Name
                Return bRichText
            Case bLineHome.Name
                Return bLine
            Case bRectangleHome.Name
                Return bRectangle
            Case bStraightLineHome.Name
                Return bStraightLine
            Case bTableHome.Name
                Return bTable
            Case bArrowHome.Name
                Return bArrow
            Case bCircleHome.Name
                Return bCircle
            Case btnRequestStatusHome.Name
                Return btnRequestStatus
            Case mnuReturnPanelsActiveNotebook.Name
                Return mnuReturnPanels
            Case btnPollMonitorHome.Name
                Return btnPollMonitor
            Case Else
                Return item
        End Select
    End Function

    ''' <summary>
    ''' Used as a helper function to handle manually inserting the styled bUndo button, as a BeforeAdd issue will
    '''     overwrite its styling
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Private Sub QAT_ManuallyInsertItem(ByRef e As RibbonCustomizeEventArgs, ByRef item As BaseItem)
        ' Adding the item directly and setting e.Cancel stops the ribbon from also adding its own
        ' copy of the item.
        RibbonControl1.QuickToolbarItems.Add(item)
        RibbonControl1.RecalcLayout()
        RibbonControl1.QatLayoutChanged = True
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' If the item is its own dominant item, the add proceeds. Otherwise it is cancelled and the
    ''' dominant button is added instead, unless a QAT item with that name is already present. For
    ''' example, adding bPenAuthoring puts bPen on the QAT, and adding it a second time adds
    ''' nothing.
    ''' </summary>
    Private Sub QAT_FilterBeforeAdd(ByRef e As RibbonCustomizeEventArgs)
        Dim baseItem As BaseItem = DirectCast(e.ContextObject, BaseItem)
        Dim domItem As BaseItem = Ribbon_DominantItem(baseItem)
        If baseItem.Name = domItem.Name Then
            e.Cancel = False
        Else
            e.Cancel = True
            If Not RibbonControl1.QuickToolbarItems.Contains(domItem.Name) Then
                RibbonControl1.AddItemToQuickAccessToolbar(domItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before each QAT add. bUndo is inserted manually and returns early, while every other
    ''' BaseItem goes through the dominant-item filter. Sub-item trimming happens only when the add
    ''' was not cancelled. Any exception is logged and cancels the add.
    ''' </summary>
    Private Sub RibbonControl1_BeforeAddItemToQuickAccessToolbar(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.RibbonCustomizeEventArgs) Handles RibbonControl1.BeforeAddItemToQuickAccessToolbar
        Try
            If TypeOf e.ContextObject Is BaseItem Then

                If TypeOf e.ContextObject Is ButtonItem AndAlso DirectCast(e.ContextObject, ButtonItem).GlobalName = "bUndo" Then
                    QAT_ManuallyInsertItem(e, CType(bUndo, BaseItem))
                    Return
                End If
                QAT_FilterBeforeAdd(e)
                If Not e.Cancel AndAlso TypeOf e.ContextObject Is ButtonItem Then
                    QAT_HandleSubItemsOnSpecifiedButtons(DirectCast(e.ContextObject, ButtonItem))
                End If
                ' The key tip is set even when the filter cancelled the add, using the QAT item
                ' count minus two.
                SetQATKeytip(DirectCast(e.ContextObject, BaseItem), RibbonControl1.QuickToolbarItems.Count - 2)

            End If

        Catch ex As Exception
            Log.WriteException(ex)
            e.Cancel = True
        End Try
    End Sub
End Class

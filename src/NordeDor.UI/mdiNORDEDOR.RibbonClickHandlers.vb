' Routes clicks from the main ribbon form's buttons and menus to the form's own actions. It also
' handles class errors, reacts to an image that finished loading in the background, and runs the
' start-session flow. Many handlers serve several buttons at once, such as the Home, Authoring and
' Text Editing copies of one tool, through a single Handles list. Most handlers call
' UpdatePreviewAnimation before acting. They share state through ServerCon (sign-on, InSession,
' SessionDoc, Srv flags), the active MDI child taken as a frmDocument, and the Instance singletons
' of frmMonitor2, frmProjectorMode, frmMOD and frmOfflineWorkGroups, which are treated as open
' when not Nothing.
Imports NordeDor.ElviLio.Converters
Imports System.Drawing
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.BrowserFilters
Imports System.ComponentModel
Imports NordeDor.Interop
Imports NordeDor.ElviLio
Imports NordeDor.ZalvaTro
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.Communication
Imports NordeDor.Demonstration
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel.Composition
Imports PowerPointImport
Imports System.Security.AccessControl
Imports System.Windows.Forms
Imports NordeDor.ElviLio.Controls.Import
Imports System.Xml.Serialization
Imports NordeDor.PreparedNotes
Imports NordeDor.ElviLio.Lti
Imports Microsoft.Win32
Imports DevComponents.DotNetBar

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Chooses a reaction from the error code alone. Code 900000102 goes to ForcedOffline and code
    ''' 900020002 shows an OK-only box titled AudioBroadcastErr. Every other code offers Retry or
    ''' Cancel, with the text taken from Errors.getMessage.
    ''' </summary>
    Sub ProcessClassError(ByVal ErrorCode As Integer, ByVal msg As String)
        Select Case ErrorCode
            Case 900000102
                ForcedOffline(ErrorCode)
            Case 900020002
                MessageBox.Show(Me, Errors.getMessage(ErrorCode), My.Resources.meltenex.AudioBroadcastErr)
            Case Else
                ' Retry and a No on the follow-up quit prompt both call SessionX.ReTry, so the
                ' session ends only when the user picks Cancel and then Yes.
                Dim response As DialogResult
                response = MessageBox.Show(Errors.getMessage(ErrorCode), My.Resources.meltenex.CommunicationError, MessageBoxButtons.RetryCancel)
                If response = DialogResult.Cancel Then
                    Dim res As DialogResult = MessageBox.Show(My.Resources.eldemex.WillTerminateSessionDoYouWantToQuit, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNo)
                    If res = DialogResult.Yes Then
                        ' Tears the session down in a fixed order. It closes any demonstration,
                        ' quits SessionX, strips the session marker from the document title and
                        ' clears the tab colour. Only after that does it set InSession to False
                        ' and refresh the menus and the controls panel, so those refreshes run
                        ' with the session already marked as ended.
                        clsDemonstrationMode.CloseDemonstration()
                        ServerCon.SessionX.Quit()
                        ' Replace removes every occurrence of the SessionWithParens text from the
                        ' session document's caption; if that text is not there, the caption stays
                        ' the same.
                        ServerCon.SessionDoc.Text = ServerCon.SessionDoc.Text.Replace(My.Resources.Resources.SessionWithParens, "")
                        SetTabColor(Nothing, False)
                        ServerCon.InSession = False
                        SetMenusAndToolbarState()
                        ExpandableNordeDorControls1.UpdateButtonsAndText()
                    Else
                        ' Answering No to the quit prompt keeps the session and retries, the same
                        ' as choosing Retry in the first box.
                        ServerCon.SessionX.ReTry()
                    End If
                ElseIf response = DialogResult.Retry Then
                    ServerCon.SessionX.ReTry()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Processes an asynchronous return of the loading of an image and updates the associated notepanel
    ''' to display the newly loaded image.
    ''' </summary>
    ''' <param name="imgObject">The GraphicsObject whose image dataObject was loaded.</param>
    Public Sub ProcessAsyncImageReturn(imgObject As Object)
        Dim d As frmDocument = Nothing
        ' CType throws InvalidCastException if the object passed in is not a GraphicsObject, so
        ' callers must pass the loaded GraphicsObject itself.
        Dim loadedObject As GraphicsObject = CType(imgObject, GraphicsObject)
        ' Nothing is redrawn unless the active MDI child is a frmDocument; if another child is
        ' active, this call does no work.
        If TypeOf ActiveMdiChild Is frmDocument Then
            d = CType(ActiveMdiChild, frmDocument)

            ' While the document's local tool is replaying, the loaded image causes no refresh at
            ' all.
            If Not d.Inboxes.localTool.activeReplay Then
                ' IndexOf returns -1 when the loaded object is not in the current page's item
                ' list. That case is handled by the ElseIf branch, which marks the session
                ' document's pages instead.
                Dim index As Integer = d.CurrentPage.iList.IndexOf(loadedObject)
                If index <> -1 Then
                    ' The current page of the scroll view is flagged dirty before refresh() is
                    ' called, so the flag is already set when the view is refreshed. A missing
                    ' current page is skipped, but the refresh still runs.
                    Dim currentPage As Page = d.Inboxes.dScroll.CurrentPage
                    If Not currentPage Is Nothing Then
                        currentPage.IsDirty = True
                    End If
                    d.Inboxes.dScroll.refresh()

                    ' The projector copy is redrawn only when the active document is the session
                    ' document and projector mode is on; otherwise only the local view changes.
                    If d Is ServerCon.SessionDoc AndAlso isProjectorMode Then
                        frmProjectorMode.Instance.redraw()
                    End If
                ElseIf ServerCon.SessionDoc IsNot Nothing Then
                    ' When the object is not on the active page, every page of the session
                    ' document is flagged dirty rather than searching for the page that holds the
                    ' image.
                    For Each sessionPage As Page In ServerCon.SessionDoc.Inboxes.dScroll.Book.GetPages()
                        ' Pages that are already dirty are left as they are; the end state is the
                        ' same either way.
                        If Not sessionPage.IsDirty Then
                            sessionPage.IsDirty = True
                        End If
                    Next
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ColorButtons as the same 20 ink colour buttons that bInkColor_Click handles, in a
    ''' fixed order. Clearing the list first keeps repeated calls from adding duplicate entries.
    ''' </summary>
    Sub LoadColorButtons()
        If Me.ColorButtons.Count > 0 Then
            Me.ColorButtons.Clear()
        End If
        Me.ColorButtons.AddRange(New ButtonItem() {Me.bPurple, Me.bBlack, Me.bBlue, Me.bRed, Me.bGreen, Me.bFuchsia, Me.bAqua, Me.bLime, Me.bYellow, Me.bNavy, Me.bTeal, Me.bOlive, Me.bMaroon, Me.bGray, Me.bSilver, Me.bWhite, Me.bSeaGreen, Me.bSaddleBrown, Me.bOrange, Me.bGold})
    End Sub


    ''' <summary>
    ''' Opens the current-notebook menu's popup straight away on click, after refreshing the preview
    ''' animation.
    ''' </summary>
    Private Sub mnuCurrentNotebookMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCurrentNotebookMenu.Click
        UpdatePreviewAnimation()
        mnuCurrentNotebookMenu.Expanded = True
    End Sub

    ''' <summary>
    ''' Shared by three menu buttons. The sender is used late-bound as Object, so Expanded and
    ''' PopupLocation are resolved at run time. When a popup opens, it is placed at icRecentDocs and
    ''' its first sub-item is sized to at least icRecentDocs, so the popup lines up with that panel.
    ''' The first sub-item must be an ItemContainer, or DirectCast throws.
    ''' </summary>
    Private Sub MenuButton_ExpandChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSave.ExpandChange, bOpen.ExpandChange, mnuCurrentNotebookMenu.ExpandChange
        If sender.Expanded Then
            sender.PopupLocation = icRecentDocs.DisplayRectangle.Location
            DirectCast(DirectCast(sender, ButtonItem).SubItems(0), ItemContainer).MinimumSize = icRecentDocs.Size
        End If
    End Sub

    Private Sub bNewNotebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bNewNotebook.Click
        NewNotebook()
    End Sub

    Private Sub bOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOpen.Click, bOpen2.Click
        OpenNotebook()
    End Sub

    ''' <summary>
    ''' After saving, collapses the Office start menu if it is still open, so it does not stay open
    ''' over the document.
    ''' </summary>
    Private Sub bSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSave.Click, bSave2.Click
        SaveNotebook()
        If Office2007StartButton1.Expanded Then
            Office2007StartButton1.Expanded = False
        End If
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        SaveNotebookAs()
    End Sub

    Private Sub mnuSaveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAll.Click
        SaveAll()
    End Sub

    Private Sub mnuCloseNotebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCloseNotebook.Click
        CloseNotebook()
    End Sub

    Private Sub mnuCloseAllNotebooks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCloseAllNotebooks.Click
        CloseAllNotebooks()
    End Sub

    Private Sub mnuAppendNotebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAppendNotebook.Click
        AppendNotebook()
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        PrintNotebook()
    End Sub

    Private Sub mnuSignOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSignOn.Click
        SignOn()
    End Sub

    Private Sub mnuSignOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSignOff.Click
        promptSignOff()
    End Sub

    ''' <summary>
    ''' Me.Close starts the form's normal closing sequence rather than ending the process directly.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        UpdatePreviewAnimation()
        Me.Close()
    End Sub

    Private Sub bUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUndo.Click
        Undo()
    End Sub

    Private Sub bCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCut.Click, btnCut.Click
        Cut()
    End Sub

    Private Sub bCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCopy.Click, btnCopy.Click
        Copy()
    End Sub

    Private Sub bPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPaste.Click, btnPaste.Click
        Paste()
    End Sub

    Private Sub bDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bDelete.Click, btnDelete.Click
        Delete()
    End Sub

    Private Sub mnuAttendance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAttendanceVision.Click, mnuAttendance.Click
        showAttendance()
    End Sub

    Private Sub mnuFindText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFindText.Click, btnFindHome.Click
        Find()
    End Sub

    ''' <summary>
    ''' Keeps every copy of the zoom combo in the ribbon strip on the same selection. For example,
    ''' picking index 3 in one copy sets index 3 in all copies with the same GlobalName, and then
    ''' SetZoom applies the zoom once.
    ''' </summary>
    Private Sub cbZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbZoom.Click
        Dim combo As ComboBoxItem = DirectCast(sender, ComboBoxItem)
        Dim index As Integer = combo.SelectedIndex
        Dim zoomCombos As ArrayList = RibbonControl1.RibbonStrip.GetItems(cbZoom.GlobalName, cbZoom.GetType(), True)
        For Each t As Object In zoomCombos
            Dim zoomCombo As ComboBoxItem = DirectCast(t, ComboBoxItem)
            ' The handler is detached while SelectedIndex is assigned and then attached again, so
            ' setting the index cannot call this handler again for that copy.
            RemoveHandler zoomCombo.Click, AddressOf cbZoom_Click
            zoomCombo.SelectedIndex = index
            AddHandler zoomCombo.Click, AddressOf cbZoom_Click
        Next
        SetZoom()
    End Sub

    Private Sub cbStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbStatus.Click
        Dim cb As ComboBoxItem = DirectCast(sender, ComboBoxItem)
        ' SelectedIndex is -1 when nothing is selected, and in that case StatusChanged is not
        ' called.
        If cb.SelectedIndex <> -1 Then
            StatusChanged()
        End If
    End Sub

    Private Sub mnuContents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContents.Click
        Contents()
    End Sub

    Private Sub mnuJumpToPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuJumpToPanel.Click
        JumpToPanel()
    End Sub

    Private Sub mnuReplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplay.Click, btnReplayHome.Click
        ReplayPanel()
    End Sub

    ''' <summary>
    ''' False selects display by user name; the full-name handler below passes True. The View menu
    ''' and the Monitor menu items share these two handlers.
    ''' </summary>
    Private Sub mnuViewUserName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewUserName.Click, mnuUserIdMonitor.Click
        UserNamePrefChanged(False)
    End Sub

    Private Sub mnuViewFullName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFullName.Click, mnuFullMonitor.Click
        UserNamePrefChanged(True)
    End Sub

    Private Sub mnuInsertNewPanelBefore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertNewPanelBefore.Click
        InsertNewPanelBefore()
    End Sub

    Private Sub mnuInsertNewPanelAfter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertNewPanelAfter.Click
        InsertNewPanelAfter()
    End Sub

    Private Sub mnuInsertLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertLink.Click
        InsertLink()
    End Sub

    Private Sub mnuInsertImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertImage.Click
        InsertImage()
    End Sub

    Private Sub bPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPalette.Click
        InsertPalette()
    End Sub

    Private Sub mnuInsertBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertBackground.Click
        InsertBackground()
    End Sub

    Private Sub mnuInsertScreenGrab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertScreenGrab.Click
        InsertScreenGrab()
    End Sub

    ''' <summary>
    ''' The embedded poll button runs the same MCAnswers action as the bMCAnswers buttons further
    ''' down.
    ''' </summary>
    Private Sub mnuInsertEmbeddedPoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertEmbeddedPoll.Click
        MCAnswers()
    End Sub

    Private Sub bGrouping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGrouping.Click
        ToggleGrouping()
    End Sub

    Private Sub bCaptureWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCaptureWebPage.Click
        CaptureEmbed()
    End Sub

    Private Sub bNewWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNewWebPage.Click
        EmbedNew()
    End Sub

    Private Sub bCommitWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCommitWebPage.Click
        CommitEmbed()
    End Sub

    Private Sub bPartBrowsing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPartBrowsing.Click
        TogglePartBrowsing()
    End Sub

    Private Sub bBackWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBackWebPage.Click
        BrowseBackEmbed()
    End Sub

    Private Sub bColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bColor.Click, bColorTextEditing.Click, bColorAuthoring.Click
        DrawingColor()
    End Sub

    ''' <summary>
    ''' All six highlighter size items, normal and Authoring, pass themselves to setHighlightThick,
    ''' which receives the clicked item.
    ''' </summary>
    Private Sub mnuHighlighterSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSmallHighlighter.Click, mnuMediumHighlighter.Click, mnuLargeHighlighter.Click, mnuSmallHighlighterAuthoring.Click, mnuMediumHighlighterAuthoring.Click, mnuLargeHighlighterAuthoring.Click
        setHighlightThick(DirectCast(sender, ButtonItem))
    End Sub

    ''' <summary>
    ''' The clicked item is passed on so SwitchUsertypes receives which moderator or participant
    ''' item, in which ribbon tab, was chosen.
    ''' </summary>
    Private Sub mnuUsertype_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModerator.Click, mnuParticipant.Click, mnuModeratorTextEditing.Click, mnuParticipantTextEditing.Click, mnuModeratorAuthoring.Click, mnuParticipantAuthoring.Click
        SwitchUsertypes(DirectCast(sender, ButtonItem))
    End Sub

    Private Sub bSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSelection.Click, bSelectionAuthoring.Click
        SelectSelectionTool()
    End Sub

    Private Sub bSelectionLasso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSelectionLassoAuthoring.Click, bSelectionLasso.Click
        SelectSelectionLassoTool()
    End Sub

    Private Sub bSelectionBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSelectionBoxAuthoring.Click, bSelectionBox.Click
        SelectSelectionBoxTool()
    End Sub

    Private Sub bPen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPenAuthoring.Click, bPen.Click
        SelectPenTool()
    End Sub

    Private Sub bTextMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bTextMode.Click, bTextModeAuthoring.Click
        SelectTextModeTool()
    End Sub

    <Obsolete()>
    Private Sub bRichText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectRichTextTool()
    End Sub

    Private Sub HighlighterColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bYellowHighlight.Click, bAquaHighlight.Click, bLimeHighlight.Click, bFuchsiaHighlight.Click, bYellowHighlightAuthoring.Click, bAquaHighlightAuthoring.Click, bLimeHighlightAuthoring.Click, bFuchsiaHighlightAuthoring.Click
        ' Each highlighter colour button keeps its colour name in Description, and Color.FromName
        ' turns that name into the colour for the highlighter tool.
        SelectHighlighterTool(Color.FromName(DirectCast(sender, BaseItem).Description))
    End Sub

    Private Sub bHighlighter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bHighlighter.Click, bHighlighterAuthoring.Click
        Try
            If Not ActiveMdiChild Is Nothing Then
                ' Reuses the active document's last highlighter colour instead of a fixed one. Any
                ' exception, such as a failed cast when the active child is not a frmDocument, is
                ' written to the log and not shown to the user.
                SelectHighlighterTool(DirectCast(ActiveMdiChild, frmDocument).Inboxes.localTool.HighlightColor)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub bEraser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEraser.Click, bEraserAuthoring.Click
        SelectEraserTool()
    End Sub

    Private Sub bSetEraser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bModeratorEraser.Click, bParticipantEraser.Click, bModeratorEraserAuthoring.Click, bParticipantEraserAuthoring.Click
        ' The eraser tool is selected first, then the moderator or participant eraser type is set
        ' from the clicked item's GlobalName.
        SelectEraserTool()
        SelectEraserType(DirectCast(sender, BaseItem).GlobalName)
    End Sub

    Private Sub bLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bLine.Click, bLineHome.Click
        SelectLineTool()
    End Sub

    Private Sub bRectangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRectangle.Click, bRectangleHome.Click
        SelectRectangleTool()
    End Sub

    Private Sub bArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bArrow.Click, bArrowHome.Click
        SelectArrowTool()
    End Sub

    Private Sub bStraightLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStraightLine.Click, bStraightLineHome.Click
        SelectStraightLineTool()
    End Sub

    Private Sub bStraightLineSpecify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSolid.Click, bDashed.Click, bSolidHome.Click, bDashedHome.Click
        ' Same pattern as the eraser buttons: select the straight-line tool, then set solid or
        ' dashed from the item's GlobalName.
        SelectStraightLineTool()
        SelectStraightLineType(DirectCast(sender, BaseItem).GlobalName)
    End Sub

    Private Sub bCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCircle.Click, bCircleHome.Click
        SelectCircleTool()
    End Sub

    Private Sub bAnswerBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnswerBox.Click, bAnswerBoxHome.Click, bAnswerBoxAuthoring.Click
        SelectAnswerBoxTool()
    End Sub

    Private Sub bMCAnswers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bMCAnswers.Click, bMCAnswersInteraction.Click
        MCAnswers()
    End Sub

    Private Sub bAnswerManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnswerManagement.Click, bAnswerManagementVision.Click
        PanelManagement()
    End Sub

    Private Sub mnuClock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClock.Click
        ShowClock()
    End Sub

    Private Sub bPartControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPartControl.Click, bPartControlHome.Click
        UpdatePreviewAnimation()
        ' Shared control is refused while StatusWindow reports groups in use, and the user is told
        ' to close groups first.
        If StatusWindow.inGroups Then
            MessageBox.Show(Me, My.Resources.welleto.ShareControlCloseGroups, My.Resources.welleto.ShareControl, MessageBoxButtons.OK)
        Else
            PartControl()
        End If
    End Sub

    Private Sub mnuReturnPanels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReturnPanels.Click, mnuReturnPanelsActiveNotebook.Click
        ReturnAnswers()
    End Sub

    ''' <summary>
    ''' Updates the justify buttons only when a frmDocument is active.
    ''' </summary>
    Private Sub SetJustify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bLeftJustify.Click, bCenterJustify.Click, bRightJustify.Click
        UpdatePreviewAnimation()
        If TypeOf ActiveMdiChild Is frmDocument Then
            Dim item As BaseItem = CType(sender, BaseItem)

            ' Exactly one of the three justify buttons ends up checked, chosen by comparing the
            ' clicked item's Name; for example, clicking bCenterJustify unchecks the left and
            ' right buttons.
            bLeftJustify.Checked = (item.Name = "bLeftJustify")
            bCenterJustify.Checked = (item.Name = "bCenterJustify")
            bRightJustify.Checked = item.Name = "bRightJustify"

            ' The button's Name is the command string. It goes to the active document and, if
            ' projector mode is open, to the projector form as well, so both apply the same
            ' justification.
            CType(ActiveMdiChild, frmDocument).ExecuteCommand(item.Name)

            If Not frmProjectorMode.Instance Is Nothing Then
                frmProjectorMode.Instance.ExecuteCommand(item.Name)
            End If
        End If
    End Sub

    Private Sub bSynchronize_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Synchronize(DirectCast(sender, ButtonItem))
    End Sub

    Private Sub bPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPin.Click
        ToggleSynchronization()
    End Sub

    ''' <summary>
    ''' Starts the monitor feature after four checks: the user is signed on, the server enables the
    ''' monitor, the user's nDUserTypeID is not 0, and no frmMonitor2 is open yet. If any check
    ''' fails, the click does nothing.
    ''' </summary>
    Private Sub bStartMCR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStartMCR.Click, bStartMCRHome.Click
        UpdatePreviewAnimation()
        If ServerCon.SignedOn Then
            If ServerCon.Srv.bMonitor Then
                If ServerCon.User.nDUserTypeID <> 0 Then
                    If frmMonitor2.Instance Is Nothing Then
                        StartMCR()
                        ' After starting, switches to the monitor tab and activates the
                        ' ScreenCapture control in the expandable controls panel.
                        If Not rtabMonitor.Checked Then rtabMonitor.Checked = True
                        ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.ScreenCapture)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub bFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFullScreen.Click
        FullScreenToggleView()
    End Sub

    Private Sub bDemonstration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDemonstration.Click
        UpdatePreviewAnimation()
        ' A demonstration is refused while the monitor is screen broadcasting, receiving files or
        ' sending files. The checks run in that order and only the first match shows a message.
        If Not frmMonitor2.Instance Is Nothing AndAlso frmMonitor2.Instance.InScreenBroadcast Then
            MessageBox.Show(Me, My.Resources.welleto.CurrentlyBroadcastingInMonitorScreenBroadcast, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
        ElseIf Not frmMonitor2.Instance Is Nothing AndAlso frmMonitor2.Instance.FeatureManager.ReceiveFiles Then
            MessageBox.Show(Me, My.Resources.welleto.CurrentlyRequestFilesInMonitor, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
        ElseIf Not frmMonitor2.Instance Is Nothing AndAlso frmMonitor2.Instance.FeatureManager.TransferFiles Then
            MessageBox.Show(Me, My.Resources.welleto.CurrentlySendingFilesInMonitor, My.Resources.welleto.ScreenBroadcaster, MessageBoxButtons.OK)
        Else
            StartDemonstration()
        End If
    End Sub

    Private Sub mnuPreviewPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub mnuStartPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartPage.Click
        StartPage()
    End Sub

    ''' <summary>
    ''' Sends the clicked monitor button to the open monitor form as a command named by the button's
    ''' GlobalName, together with the button itself. If no monitor form is open, the click is
    ''' ignored.
    ''' </summary>
    Private Sub MonitorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bStopMCR.Click, bAttention.Click, bAttentionHome.Click, bAppBlocking.Click, bAppBlockingHome.Click, btnAppBlockDefault.Click, btnAppBlockDefaultHome.Click, btnCloseAllApps.Click, btnManageApp.Click, btnManageCloseApp.Click, btnManageCloseAppList.Click, btnManageOpenCloseAppList.Click, btnOpenAppDefault.Click, btnOpenURL.Click, bTransferFile.Click, btnReceiveFiles.Click, btnBroadcastMonitor.Click, btnRC.Click, btnRSCapture.Click, btnRSStop.Click, btnShutDownWks.Click, bRS.Click, btnViewScreenHome.Click, bUrlWhitelist.Click, btnURLWhitelistDefaultHome.Click, bUrlWhitelistHome.Click, btnURLWhitelistDefault.Click
        UpdatePreviewAnimation()
        If Not frmMonitor2.Instance Is Nothing Then
            Dim item As ButtonItem = DirectCast(sender, ButtonItem)
            frmMonitor2.Instance.ExecuteCommand(item.GlobalName, item)
        End If
    End Sub

    Private Sub bEndSession_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEndSession.Click
        UpdatePreviewAnimation()
        ' Groups are cleared whenever the user confirms ending, even if there is no session
        ' document. Session_End runs only when a session document exists and is passed Guid.Empty
        ' and False.
        If promptUserToEndSession() Then
            If ServerCon.SessionDoc IsNot Nothing Then
                sbpAM.Text = ""
                SessionHandlers.Session_End(Guid.Empty, False)
                ' The status bar is resized and laid out again only when the recover button is
                ' visible.
                If btnRecoverSub.Visible Then
                    barStatus.RecalcSize()
                    barStatus.RecalcLayout()
                End If
            End If
            ServerCon.groupList.Clear()
        End If
    End Sub

    Private Sub mnuProjectorMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjectorMode.Click
        UpdatePreviewAnimation()
        startProjector()
    End Sub

    ''' <summary>
    ''' Runs three guards in order before any dialog appears: a Vision licence, no offline workgroup
    ''' form in progress (which is brought to the front instead), and no session already running. It
    ''' then shows the monitor start dialog or the advanced session dialog, depending on
    ''' Srv.bMonitor.
    ''' </summary>
    Private Sub StartSession(nb As NoteBook, name As String)
        UpdatePreviewAnimation()
        If Not ServerCon.Srv.bVision Then
            MessageBox.Show(My.Resources.rallevel.InvalidVisionLicense, My.Resources.rallevel.InvalidSession, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If frmOfflineWorkGroups.Instance IsNot Nothing Then
            MessageBox.Show(My.Resources.welleto.CurrentlyCreatingWorkGroups, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
            frmOfflineWorkGroups.Instance.Activate()
            Exit Sub
        End If

        ' The wait cursor is set here and reset in Finally, so the Exit Sub paths inside the Try
        ' also restore the default cursor.
        Cursor.Current = Cursors.WaitCursor
        Try
            If ServerCon.InSession Then
                MessageBox.Show(Instance.ActiveMdiChild, My.Resources.welleto.SessionOneClassAtATime, My.Resources.Resources.Session, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If ServerCon.Srv.bMonitor Then
                    Dim classStart As frmVisionMonitorStart2 = Nothing
                    Try
                        If nb IsNot Nothing Then
                            Try
                                ' When a notebook is given, the dialog is built for it. A failure
                                ' while building is logged, reported and ends the start.
                                classStart = New frmVisionMonitorStart2(nb, name, "Session Start", False)
                            Catch ex As Exception
                                Log.WriteException(ex)
                                MessageBox.Show(My.Resources.welleto.ErrorStartSessionDialog, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End Try
                        Else
                            classStart = New frmVisionMonitorStart2()
                        End If

                        ' RetCode is read right after construction and before the dialog is shown.
                        ' A value of 0 means the dialog opens, 900000102 goes to ForcedOffline and
                        ' any other value shows its error message instead.
                        If classStart.RetCode = 0 Then
                            Try
                                If Not frmMOD.Instance Is Nothing Then
                                    Dim mainCenter As Integer
                                    Dim modCenter As Integer
                                    ' Moves frmMOD to the main form's left edge when its centre
                                    ' falls in the window that starts at the main form's centre
                                    ' and is as wide as frmMOD. For example, a main form from 0 to
                                    ' 1000 has a centre of 500, and a frmMOD from 600 to 900 has a
                                    ' centre of 750 and a width of 300. Because 750 lies in [500,
                                    ' 800), frmMOD.Left becomes 0.
                                    mainCenter = CInt((Me.Left + Me.Right) / 2)
                                    modCenter = CInt((frmMOD.Instance.Left + frmMOD.Instance.Right) / 2)
                                    If modCenter >= mainCenter AndAlso modCenter < (mainCenter + frmMOD.Instance.Width) Then
                                        frmMOD.Instance.Left = Me.Left
                                    End If
                                End If
                            Catch ex As Exception
                                Log.WriteException(ex)
                            End Try
                            Dim res As DialogResult = Windows.Forms.DialogResult.None
                            res = classStart.ShowDialog(Me)
                            ' Cancelling the dialog clears a pending PowerPoint import notice from
                            ' the save status panel; any other status text is kept.
                            If (res = Windows.Forms.DialogResult.Cancel AndAlso sbpSave.Text = "Pending PPt Import...") Then
                                sbpSave.Text = String.Empty
                            End If
                        ElseIf classStart.RetCode = 900000102 Then
                            ForcedOffline(900000102)
                        Else
                            MessageBox.Show(Me, Errors.getMessage(classStart.RetCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Catch ex As Exception
                        Log.WriteException(ex)
                    Finally
                        ' The monitor dialog is disposed in Finally, so it is released even when
                        ' showing it throws.
                        If classStart IsNot Nothing Then classStart.Dispose()
                    End Try
                Else
                    ' Used when the server does not enable the monitor. It follows the same
                    ' RetCode, frmMOD repositioning and cancel steps as the monitor branch, with
                    ' the advanced session dialog.
                    Dim classStart As frmSessionAdvanced2
                    If nb IsNot Nothing Then
                        classStart = New frmSessionAdvanced2(nb, name, My.Resources.Resources.StartSession, False)
                    Else
                        classStart = New frmSessionAdvanced2
                    End If
                    If classStart.RetCode = 0 Then
                        Try
                            If Not frmMOD.Instance Is Nothing Then
                                Dim mainCenter As Integer
                                Dim modCenter As Integer
                                mainCenter = CInt((Me.Left + Me.Right) / 2)
                                modCenter = CInt((frmMOD.Instance.Left + frmMOD.Instance.Right) / 2)
                                If modCenter >= mainCenter AndAlso modCenter < (mainCenter + frmMOD.Instance.Width) Then
                                    frmMOD.Instance.Left = Me.Left
                                End If
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try
                        Dim res As DialogResult = Windows.Forms.DialogResult.None
                        res = classStart.ShowDialog(Me)
                        If (res = Windows.Forms.DialogResult.Cancel AndAlso sbpSave.Text = "Pending PPt Import...") Then
                            sbpSave.Text = String.Empty
                        End If
                    ElseIf classStart.RetCode = 900000102 Then
                        ForcedOffline(900000102)
                    Else
                        MessageBox.Show(Me, Errors.getMessage(classStart.RetCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    classStart.Dispose()
                End If
            End If
            ' If the steps above produced a session document, it becomes the active control, so
            ' keyboard input goes to it.
            If ServerCon.SessionDoc IsNot Nothing Then
                Me.ActiveControl = ServerCon.SessionDoc
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts a session without a preselected notebook; the dialogs are then built with their
    ''' parameterless constructors.
    ''' </summary>
    Private Sub StartSession()
        StartSession(Nothing, String.Empty)
    End Sub

    Private Sub bStartSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStartSession.Click, bStartSessionHome.Click, bStartSessionSub.Click, bStartSessionHomeSub.Click
        StartSession()
    End Sub

    Private Sub mnuOpenPreparedNotes_Click(sender As Object, e As EventArgs) Handles mnuOpenPreparedNotes.Click
        OpenPreparedNotes()
    End Sub

    Private Sub bRelaunchMedia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bRelaunchMedia.Click
        RelaunchMedia()
    End Sub

    ''' <summary>
    ''' Applies the colour named in the clicked button's Description. Nothing happens if no
    ''' frmDocument is active or the Description is empty.
    ''' </summary>
    Private Sub bInkColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPurple.Click, bBlack.Click, bBlue.Click, bRed.Click, bGreen.Click, bFuchsia.Click, bAqua.Click, bLime.Click, bYellow.Click, bNavy.Click, bTeal.Click, bOlive.Click, bMaroon.Click, bGray.Click, bSilver.Click, bWhite.Click, bSeaGreen.Click, bSaddleBrown.Click, bOrange.Click, bGold.Click
        UpdatePreviewAnimation()
        Dim item As BaseItem = CType(sender, BaseItem)
        If TypeOf ActiveMdiChild Is frmDocument Then
            If item.Description <> String.Empty Then
                setColor(Color.FromName(item.Description))
            End If
        End If
    End Sub

    Private Sub bWorkgroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bWorkgroup.Click
        UpdatePreviewAnimation()
        ' During a session, the workgroup button opens manual group control; outside a session it
        ' opens the offline workgroup form.
        If ServerCon.InSession Then
            ManualGroupControl()
        Else
            OfflineWorkGroups()
        End If
    End Sub

    Private Sub speed1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles speed1.Click, speed1Authoring.Click
        ' Each speed button sets the ink colour from its entry in speedColors (indexes 0, 1 and 2)
        ' before recording the same index as the speed number.
        setColor(Color.FromName(speedColors(0)))
        setSpeedNumber(0)
    End Sub

    Private Sub speed2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles speed2.Click, speed2Authoring.Click
        setColor(Color.FromName(speedColors(1)))
        setSpeedNumber(1)
    End Sub

    Private Sub speed3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles speed3.Click, speed3Authoring.Click
        setColor(Color.FromName(speedColors(2)))
        setSpeedNumber(2)
    End Sub

    ''' <summary>
    ''' Expects the active MDI child to be a frmDocument. Tools not in the list always return True.
    ''' For pen and shape tools, it returns True only when a rich text box is active in the
    ''' document, in the student margin or in an open projector form, or when a poll is selected.
    ''' For example, the pen tool with no active text box and no poll selected gives False.
    ''' </summary>
    Private Function CurrentToolUsesColor() As Boolean
        Dim d As frmDocument = CType(ActiveMdiChild, frmDocument)
        Select Case d.Inboxes.localTool.currentTool
            Case toolType.PenTool, toolType.LineTool, toolType.CircleTool, toolType.RectangleTool, toolType.ArrowTool, toolType.StraightLineTool
                If d.Inboxes.activeRichTextBox IsNot Nothing OrElse StudentMargin.activeRichTextBox IsNot Nothing OrElse (Not frmProjectorMode.Instance Is Nothing AndAlso frmProjectorMode.Inboxes.activeRichTextBox IsNot Nothing) Then
                    Return True
                End If
                If d.Inboxes.PollSelected Then
                    Return True
                End If
                Return False
            Case Else
                Return True
        End Select
    End Function

    <Obsolete()>
    Sub mnuPrivateNotesBackgrounds_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes the clicked item's Text as the background name.
        SelectPrivateNotesBG(DirectCast(sender, BaseItem).Text)
    End Sub

End Class

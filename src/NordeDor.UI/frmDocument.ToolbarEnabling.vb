' Sets the enabled, checked and visible state of the main window's ribbon, menu and status-bar
' items to match the current document. EnableDocumentItems derives each item from session,
' moderator, insert, replay, sync and zoom state when a notebook is shown. DisableDocumentItems
' turns most items off and resets preview, margin and font state. Both suspend layout on the
' status bar and ribbon before changing anything and balance every suspend on both the normal and
' the exception path. The SliderThicknessHandled flag makes Enable attach the slider handler once
' and lets Disable detach it, and SetZoomToFitForSync sets the bZoomToFit flag that Enable reads
' when choosing the zoom.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports NordeDor.Common
Imports NordeDor.Common.Enums
Imports NordeDor.ElviLio.Enums
Imports NordeDor.Communication
Imports NordeDor.Communication.Common
Imports NordeDor.Communication.Common.Enums
Imports NordeDor.Common.Network
Imports NordeDor.Common.Constants
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Util
Imports NordeDor.ElviLio.Serializer
Imports NordeDor.ZalvaTro
Imports NordeDor.Demonstration
Imports NordeDor.Interop

#End Region

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form


#Region "Toolbar Enabled Flags"

    ''' <summary>
    ''' Everything runs inside With mdiNORDEDOR.Instance, so dotted names refer to the main window.
    ''' RibbonControl1 is suspended twice and resumed twice on every path, which keeps its suspend
    ''' count balanced.
    ''' </summary>
    Public Sub EnableDocumentItems()
        ' Records whether the second suspension (the DotNetBarManager flag and the second ribbon
        ' suspend) was reached, so the Catch undoes only what was actually done.
        Dim bLayoutSuspended As Boolean = False
        Try
            Dim bCanInsert As Boolean
            Dim bCanToolToolbar As Boolean
            With mdiNORDEDOR.Instance


                .barStatus.SuspendLayout()
                .RibbonControl1.SuspendLayout()

                Dim bCreator As Boolean = False
                If ServerCon.SignedOn Then
                    bCreator = Moderator And mdiNORDEDOR.HasModClass
                End If
                .DotNetBarManager1.SuspendLayout = True
                .RibbonControl1.SuspendLayout()
                bLayoutSuspended = True

                .bSave.Enabled = True
                .bSave2.Enabled = True
                .mnuSaveAs.Enabled = True
                .mnuSaveAll.Enabled = True
                .mnuCloseNotebook.Enabled = True
                .mnuCloseAllNotebooks.Enabled = True
                .mnuAppendNotebook.Enabled = Not Inboxes.dScroll.InSession ' disable if we are conducting and session

                ' Separate All save menu items from Class specific menu items
                .mnuCurrentNotebookMenu.Enabled = True


                .mnuPrint.Enabled = (Active)

                'Edit Menu Items
                .bUndo.Enabled = Not Inboxes.dScroll.InSession

                .mnuHighlighterSize.Enabled = True
                ' Exactly one size is checked when the thickness is 15, 30 or 45; any other
                ' thickness, such as 20, leaves all three unchecked.
                .mnuSmallHighlighter.Checked = Inboxes.localTool.PixelHighLighterThickness = 15
                .mnuMediumHighlighter.Checked = Inboxes.localTool.PixelHighLighterThickness = 30
                .mnuLargeHighlighter.Checked = Inboxes.localTool.PixelHighLighterThickness = 45

                ' type menu on the right end of tool bar
                .mnuUsertype.Enabled = True
                .mnuModerator.Enabled = (ClassID.Equals(Guid.Empty)) ' Disable while in a class with moderator clicked
                .mnuParticipant.Enabled = (ClassID.Equals(Guid.Empty)) ' Disable while in a class with Participant clicked
                ' Each check mirrors ObjectUserType; a type that is neither Moderator nor
                ' Participant leaves both unchecked.
                .mnuModerator.Checked = (Me.ObjectUserType = ElviLio.Enums.ObjectUserType.Moderator)
                .mnuParticipant.Checked = (Me.ObjectUserType = ElviLio.Enums.ObjectUserType.Participant)

                .bCopy.Enabled = True
                .bPaste.Enabled = True
                .bDelete.Enabled = Not (Inboxes.dScroll.InSession And Inboxes.Selected) ' disable delete (and cut) session and objects selected
                .bCut.Enabled = Not (Inboxes.dScroll.InSession And Inboxes.Selected) ' disable cut (and delete) in a session and with objects selected

                .bPen.Enabled = True
                .bColor.Enabled = True
                .bHighlighter.Enabled = True
                .bEraser.Enabled = True
                ' The eraser sub-buttons show which user type's objects the eraser targets;
                ' neither is checked for any other eraserUserType.
                .bParticipantEraser.Checked = (Inboxes.eraserUserType = ElviLio.Enums.ObjectUserType.Participant)
                .bModeratorEraser.Checked = (Inboxes.eraserUserType = ElviLio.Enums.ObjectUserType.Moderator)

                ' Every ribbon item sharing bEraser's GlobalName gets its submenu shown only for
                ' moderators. If the lookup throws, the code logs it and falls back to setting
                ' just bEraser.
                Dim Eraser As Collections.ArrayList = Nothing
                Try
                    Eraser = .RibbonControl1.RibbonStrip.GetItems(.bEraser.GlobalName)

                    For Each btn As DevComponents.DotNetBar.ButtonItem In Eraser
                        btn.ShowSubItems = Moderator
                    Next
                Catch ex As Exception
                    Log.WriteException(ex)
                    .bEraser.ShowSubItems = Moderator
                Finally
                    Eraser = Nothing
                End Try

                ' The authoring eraser's submenu follows the same moderator-only rule.
                .bEraserAuthoring.ShowSubItems = Moderator

                .bSelection.Enabled = True
                .bTextMode.Enabled = True

                'VideoControls
                .cbStatus.Enabled = Inboxes.dScroll.InSession

                ' Students only
                .bSubmitPanel.Enabled = ServerCon.InSession AndAlso Not ServerCon.SessionDoc.Moderator

                .sliderThickness.Enabled = True
                ' The slider shows the current pen thickness, and its text repeats the value.
                .sliderThickness.Value = Inboxes.localTool.PixelThickness
                .sliderThickness.Text = .sliderThickness.Value.ToString

                ' Without this flag, each call would add another ValueChanged handler, and the
                ' event would then run the handler once per call. DisableDocumentItems removes the
                ' handler and clears the flag, so the next call attaches exactly one.
                If (Not SliderThicknessHandled) Then
                    SliderThicknessHandled = True
                    AddHandler .sliderThickness.ValueChanged, AddressOf sliderThickness_valueChanged
                End If

                .bPalette.Enabled = Inboxes.canInsert

                .mnuClearPanel.Enabled = Not Inboxes.dScroll.InSession
                .mnuSelectPanel.Enabled = True
                .mnuDeletePanel.Enabled = Not Inboxes.dScroll.InSession
                ' Inserting panels is blocked only for a non-moderator in a session. A moderator
                ' in a session, or anyone outside one, can insert.
                .mnuInsertNewPanelBefore.Enabled = Not (Inboxes.dScroll.InSession And Not Moderator)
                .mnuInsertNewPanelAfter.Enabled = Not (Inboxes.dScroll.InSession And Not Moderator)
                .mnuEmbeddedWebPage.Enabled = Moderator


                ' The moderator-only web page item is turned off again for a server session whose
                ' SessionDoc is not the moderator, unless participant browsing is on. The AndAlso
                ' chain reads SessionDoc only when InSession is True.
                If (.mnuEmbeddedWebPage.Enabled AndAlso ServerCon.InSession AndAlso Not ServerCon.SessionDoc.Moderator AndAlso Not ServerCon.ParticipantBrowsing) Then
                    .mnuEmbeddedWebPage.Enabled = False
                End If

                CheckGrouping()

                bCanInsert = Inboxes.canInsert
                ' Stricter than bCanInsert. For example, with canInsert True, in a session and not
                ' a moderator, this is False, so background insert is off while links, images and
                ' screen grabs stay on.
                bCanToolToolbar = bCanInsert AndAlso (Not Inboxes.dScroll.InSession Or Moderator)

                .mnuInsertLink.Enabled = bCanInsert
                .mnuInsertImage.Enabled = bCanInsert
                .mnuInsertScreenGrab.Enabled = bCanInsert
                .mnuInsertBackground.Enabled = Not .InReplay AndAlso bCanToolToolbar
                ' Polls also require no session and no replay, regardless of moderator status.
                .btnInsertEmbeddedPoll.Enabled = Not .InReplay AndAlso bCanInsert AndAlso Not Inboxes.dScroll.InSession

                .bRichText.Enabled = True
                .bLine.Enabled = True
                .bRectangle.Enabled = True
                .bCircle.Enabled = True
                .bTable.Enabled = True
                .bArrow.Enabled = True
                .bStraightLine.Enabled = True
                ' The dashed and solid checks follow straightLineType, so at most one is checked.
                .bDashed.Checked = (Inboxes.straightLineType = ElviLio.Controls.BaseBox.LineType.Dashed)
                .bSolid.Checked = (Inboxes.straightLineType = ElviLio.Controls.BaseBox.LineType.Solid)
                .bAnswerBox.Enabled = Moderator

                ' Participant control depends on the server session, while the pointer circle
                ' depends on the document scroll's session.
                .bPartControl.Enabled = Moderator AndAlso ServerCon.InSession
                .bGPCircle.Enabled = Moderator AndAlso Inboxes.dScroll.InSession

                .bAnswerManagement.Enabled = ServerCon.InSession
                ' Relaunching media is offered only in a session where media is not already
                ' active.
                .bRelaunchMedia.Enabled = ServerCon.InSession AndAlso Not ServerCon.SessionX.MediaActive

                handleGroupBar()

                .mnuClearPanelHistory.Enabled = Not Inboxes.dScroll.InSession

                .mnuDisplayMode.Enabled = True
                .mnuReplay.Enabled = NordeDorUser.HasMachineSignedOn()
                .btnViewControls.Enabled = Not mdiNORDEDOR.bIsFullScreen

                ' Outside a server session the item is always enabled. Inside one it needs a
                ' moderator or projector mode already on.
                .mnuProjectorMode.Enabled = If(ServerCon.InSession, Moderator Or .isProjectorMode, True)
                .bRefresh.Enabled = True
                .cbZoom.Enabled = True
                ' When bZoomToFit is set, -1 is passed instead of the current zoom; otherwise the
                ' zoom is converted with CInt, which rounds halves to even (112.5 becomes 112).
                If bZoomToFit Then
                    .UpdateZoom(-1)
                Else
                    .UpdateZoom(CInt(Inboxes.Zoom))
                End If


                ' Jumping between panels is blocked while sync is locked.
                .mnuJumpToPanel.Enabled = mdiNORDEDOR.MySynchState <> SynchState.synchLocked

                .btnShowTimeline.Enabled = Not Inboxes.dScroll.InSession OrElse Moderator

                .btnAnimationClearAll.Enabled = Not Inboxes.dScroll.InSession
                ' Preview needs no session and at least one animation on the current page; the
                ' Next preview button always starts disabled here.
                .btnAnimationPreviewStart.Enabled = Not Inboxes.dScroll.InSession AndAlso Inboxes.dScroll.CurrentPage.AnimationCount > 0
                .btnAnimationPreviewNext.Enabled = False


                ' The text bar is enabled only while a text box is open.
                .Enable_Textbar(Inboxes.isTextBoxOpen, False)
                .Enabled_WebBrowser(True)


                ' Needs a session, a moderator, and either prepared notes not yet exhausted or a
                ' last panel with animation. For example, with 5 prepared notes, an index of 5
                ' qualifies, and an index of 6 qualifies only through the animation test. The
                ' Nothing check guards the Count read.
                d_VerticalScroll.AppendPreparedEnabled = Inboxes.dScroll.InSession AndAlso Moderator AndAlso ((mdiNORDEDOR.nbPreparedNotes IsNot Nothing AndAlso mdiNORDEDOR.PreparedNotesIndex <= mdiNORDEDOR.nbPreparedNotes.Count) OrElse mdiNORDEDOR.Instance.LastPanelHasAnimation)
                d_VerticalScroll.AppendBlankEnabled = Not Inboxes.dScroll.InSession OrElse Moderator

                ' Navigation buttons are set from the active page and the total page count of the
                ' book.
                SetNavButtonEnabledState(Inboxes.ActivePage(), Inboxes.dScroll.Book.GetPages().Count)

                d_VerticalScroll.NextAnimationEnabled = Inboxes.dScroll.InSession AndAlso
                                                        mdiNORDEDOR.PanelHasAnimation(Inboxes.dScroll.CurrentPage)
                Dim button As DevComponents.DotNetBar.ButtonItem
                ' Each sync button needs a session and no sync lock, and is off for a moderator
                ' unless multiple moderators are allowed. For example, Moderator True with
                ' bMultModerator False disables every button.
                For Each button In .SyncContainer.SubItems
                    button.Enabled = Inboxes.dScroll.InSession AndAlso Not (Moderator And Not mdiNORDEDOR.bMultModerator) And Not (mdiNORDEDOR.MySynchState = SynchState.synchLocked)
                Next
                ' In a session, chat is enabled and its title is chosen from MyChatType; any chat
                ' type not listed leaves the title unchanged. For None, the title depends on
                ' whether SessionDoc is the moderator.
                If Inboxes.dScroll.InSession Then
                    ChatControl.InSession(True)
                    ChatControl.ChatEnabled = True
                    Select Case ChatControl.MyChatType
                        Case ElviLio.Commands.SCode.Coordinators
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatReadOnly
                        Case ElviLio.Commands.SCode.Mods
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatToModerator
                        Case ElviLio.Commands.SCode.None
                            If ServerCon.SessionDoc.Moderator Then
                                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartDisabled
                            Else
                                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatReadOnly
                            End If
                    End Select

                    ' Only moderators request the participant list.
                    If Moderator Then
                        ChatControl_RequestParticipantList()
                    End If
                Else
                    ' Outside a session, chat is disabled, its moderator flag is cleared and the
                    ' title returns to read-only.
                    ChatControl.InSession(False)
                    ChatControl.ChatEnabled = False
                    ChatControl.Moderator = False
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatReadOnly
                End If

                'Speed
                .speed1.Enabled = True
                .speed2.Enabled = True
                .speed3.Enabled = True

                ' ResumeLayout(False) undoes the second suspend without laying out; the
                ' parameterless call in Finally then performs the layout.
                .RibbonControl1.ResumeLayout(False)

                .DotNetBarManager1.SuspendLayout = False

            End With

        Catch ex As Exception
            ' Exit Sub still runs Finally, which resumes the status bar and balances the first
            ' ribbon suspend.
            Log.WriteException(ex)
            If bLayoutSuspended Then
                mdiNORDEDOR.Instance.RibbonControl1.ResumeLayout(False)
                mdiNORDEDOR.Instance.DotNetBarManager1.SuspendLayout = False
            End If
            Exit Sub
        Finally
            mdiNORDEDOR.Instance.barStatus.ResumeLayout()
            mdiNORDEDOR.Instance.RibbonControl1.ResumeLayout()
        End Try

    End Sub


    ''' <summary>
    ''' Diable nessaserly elements of the toolbar when no notebook is opened.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisableDocumentItems()
        ' Same role as in EnableDocumentItems: it tells the Catch whether the DotNetBarManager
        ' flag and the second ribbon suspend need undoing.
        Dim bLayoutSuspended As Boolean = False
        Try
            ' These suspensions are inside the Try, so Finally balances them even if a later step
            ' throws.
            mdiNORDEDOR.Instance.barStatus.SuspendLayout()
            mdiNORDEDOR.Instance.RibbonControl1.SuspendLayout()
            With mdiNORDEDOR.Instance

                ' Animation preview is stopped on the inbox and on StudentMargin before changes
                ' are committed; each is checked for Nothing first.
                If Inboxes IsNot Nothing AndAlso Inboxes.PreviewAnimations Then
                    Inboxes.PreviewAnimations = False
                End If

                If Not mdiNORDEDOR.Instance.StudentMargin Is Nothing AndAlso mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations Then
                    mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations = False
                End If
                CommitInboxChanges()
                If .StudentMargin IsNot Nothing Then
                    .StudentMargin.ExitTextMode()
                    .StudentMargin.IsEnabled = False
                    ' The margin is replaced with a new Margin built from StudentMargin's own
                    ' private-notes background.
                    mdiNORDEDOR.Instance.StudentMargin.dScroll.Margin = New ElviLio.Controls.Margin(mdiNORDEDOR.Instance.StudentMargin.dScroll.PrivateNotesBG)
                End If

                .DotNetBarManager1.SuspendLayout = True
                .RibbonControl1.SuspendLayout()
                bLayoutSuspended = True

                .mnuSaveAs.Enabled = False
                ' Save All and Close All stay available while nbOpen reports a notebook open.
                .mnuSaveAll.Enabled = mdiNORDEDOR.nbOpen
                .mnuCloseNotebook.Enabled = False
                .mnuCloseAllNotebooks.Enabled = mdiNORDEDOR.nbOpen
                .mnuAppendNotebook.Enabled = False
                .mnuPrint.Enabled = False
                .mnuCurrentNotebookMenu.Enabled = False

                .mnuClearPanel.Enabled = False
                .mnuSelectPanel.Enabled = False
                .mnuClearPanelHistory.Enabled = False
                .mnuDeletePanel.Enabled = False

                .mnuDisplayMode.Enabled = False
                .mnuReplay.Enabled = False

                ' And binds tighter than Or, so this is (InSession And Moderator) Or
                ' isProjectorMode. For example, projector mode already on with no session still
                ' leaves the item enabled.
                .mnuProjectorMode.Enabled = ServerCon.InSession And Moderator Or .isProjectorMode

                .cbStatus.Enabled = False

                .bSubmitPanel.Enabled = False

                .mnuInsertNewPanelBefore.Enabled = False
                .mnuInsertNewPanelAfter.Enabled = False
                .mnuEmbeddedWebPage.Enabled = False
                .mnuInsertLink.Enabled = False
                .mnuInsertImage.Enabled = False
                .mnuInsertBackground.Enabled = False ' if available
                .mnuInsertScreenGrab.Enabled = False
                .btnInsertEmbeddedPoll.Enabled = False

                .mnuHighlighterSize.Enabled = False
                .mnuUsertype.Enabled = False

                'text bar
                .sliderThickness.Enabled = False
                ' Detaching here and clearing the flag lets the next EnableDocumentItems call
                ' reattach exactly one handler.
                RemoveHandler .sliderThickness.ValueChanged, AddressOf sliderThickness_valueChanged
                SliderThicknessHandled = False

                .bSave.Enabled = False
                .bSave2.Enabled = False
                .bUndo.Enabled = False

                .bCopy.Enabled = False
                .bPaste.Enabled = False
                .bDelete.Enabled = False
                .bCut.Enabled = False
                .bGrouping.Enabled = False
                .bTextMode.Enabled = False
                .bPalette.Enabled = False
                .bPen.Enabled = False
                .bColor.Enabled = False
                .bHighlighter.Enabled = False
                .bEraser.Enabled = False

                .bRichText.Enabled = False
                .bLine.Enabled = False
                .bRectangle.Enabled = False
                .bCircle.Enabled = False
                .bTable.Enabled = False
                .bArrow.Enabled = False

                .bStraightLine.Enabled = False
                .bAnswerBox.Enabled = False

                .bSelection.Enabled = False


                ' Unlike EnableDocumentItems, this path tolerates a missing d_VerticalScroll.
                If d_VerticalScroll IsNot Nothing Then
                    d_VerticalScroll.AppendBlankEnabled = False
                    d_VerticalScroll.AppendPreparedEnabled = False
                    d_VerticalScroll.FirstEnabled = False
                    d_VerticalScroll.PrevEnabled = False
                    d_VerticalScroll.NextEnabled = False
                    d_VerticalScroll.LastEnabled = False
                    d_VerticalScroll.NextAnimationEnabled = False
                End If

                Dim button As DevComponents.DotNetBar.ButtonItem
                ' Every sync button is turned off, regardless of role.
                For Each button In .SyncContainer.SubItems
                    button.Enabled = False
                Next
                'Graphical Pointer
                .bGPCircle.Enabled = False
                .bPartControl.Enabled = False
                .bAnswerManagement.Enabled = False

                .bRefresh.Enabled = False
                .cbZoom.Enabled = False
                .btnViewControls.Enabled = False


                ' Moderator toolbar
                .mnuJumpToPanel.Enabled = False

                .btnAnimationNone.Enabled = False
                .btnAnimationAppearByParagraph.Enabled = False
                .btnAnimationAppearByObject.Enabled = False
                .btnShowTimeline.Enabled = False
                .btnAnimationClearAll.Enabled = False
                .btnAnimationPreviewStart.Enabled = False
                .btnAnimationPreviewNext.Enabled = False

                .Enable_Textbar(False, False)
                .Enable_EmbeddedPollbar(False, Color.Black, 20)
                ' Need to disable the Fonts, they keep their selected values if disabled.
                .bFontFamily.NordeDorClickIgnore = (.bFontFamily.SelectedIndex <> -1)
                .bFontFamily.SelectedIndex = -1
                .bFontSize.NordeDorClickIgnore = (.bFontSize.SelectedIndex <> -1)
                .bFontSize.SelectedIndex = -1
                .Enabled_WebBrowser(False)

                .DotNetBarManager1.SuspendLayout = False
                'clean to GP y grouping toolbar
                .bGPCircle.Enabled = False

                ' The group number is cleared and its button hidden until grouping state is set
                ' again.
                .GroupNum.Text = ""
                .btnGroupNum.Text = ""
                .btnGroupNum.Visible = False
                'Speed
                .speed1.Enabled = False
                .speed2.Enabled = False
                .speed3.Enabled = False

                .RibbonControl1.ResumeLayout(False)


            End With
        Catch ex As Exception
            ' Exit Sub still runs Finally, so the first suspensions are always resumed.
            Log.WriteException(ex)
            If bLayoutSuspended Then
                mdiNORDEDOR.Instance.RibbonControl1.ResumeLayout(False)
                mdiNORDEDOR.Instance.DotNetBarManager1.SuspendLayout = False
            End If
            Exit Sub
        Finally
            mdiNORDEDOR.Instance.barStatus.ResumeLayout()
            mdiNORDEDOR.Instance.RibbonControl1.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Turns on zoom-to-fit only for a non-moderator (neither the local flag nor SessionDoc) in a
    ''' sync-locked session, after which EnableDocumentItems passes -1 to UpdateZoom. It never
    ''' clears bZoomToFit.
    ''' </summary>
    Private Sub SetZoomToFitForSync()
        If Inboxes.dScroll.InSession AndAlso Not Moderator AndAlso Not ServerCon.SessionDoc.Moderator AndAlso mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
            bZoomToFit = True
        End If
    End Sub

#End Region

End Class

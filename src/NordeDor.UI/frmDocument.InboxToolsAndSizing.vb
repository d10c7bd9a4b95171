' Relays events from the document's inbox control to the main MDI window, keeping its ribbon tool
' and animation buttons, insert menus, status bar, margin tool and projector view in step with
' this document. Most handlers act only when this form is the active MDI child. The sizing part
' fits a 1024x768 page into the client area at a zoom, centres it with a 4-pixel shadow, and sets
' the scroll bars. The vertical bar uses 1000 units per page. ResizeAndRepositionInboxes runs
' findInboxSize, then setScrollBarVisibility, then findInboxSize again, then setScrollBarValues;
' Inboxes_PageAdded also calls setScrollBarValues.
Imports System.Runtime.InteropServices
Imports System.Math

Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Common.Log
Imports NordeDor.Common
Imports NordeDor.Common.FilterKey
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Client
Imports NordeDor.Common.Persistence
Imports NordeDor.ElviLio.Controls.Media.Displays


Imports NordeDor.Common.FileManagement
Imports NordeDor.Common.Language
Imports NordeDor.Common.FIPSSecurity.Encryption
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Enums
Imports NordeDor.UI.ApplicationControllers
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class frmDocument

    Inherits System.Windows.Forms.Form

#Region "Variables"
    'onepanel == on vertical scroll 1 page
    'keeps track of if the actual page should be resized

#End Region


    ''' <summary>
    ''' Updates the "current/total" page label, for example "3/7", and the navigation buttons only
    ''' for the active document. It then queues the newly added page, found at index TotalPages, for
    ''' image caching.
    ''' </summary>
    Private Sub Inboxes_PageAdded(ByVal CurrentPage As Integer, ByVal TotalPages As Integer)
        If (mdiNORDEDOR.Instance.ActiveMdiChild Is Me) Then
            strPage = CStr(CurrentPage) & "/" & CStr(TotalPages)
            Me.SetNavButtonEnabledState(CurrentPage, TotalPages)
            mdiNORDEDOR.Instance.pageChangedHandler(Me, strPage)
            If mdiNORDEDOR.Instance.isProjectorMode Then
                frmProjectorMode.Instance.redraw()
            End If
        End If
        ' Caching is skipped only when a non-moderator is signed on, this document is the session
        ' document, and the session has not yet caught up.
        If Me.Moderator Or Not (ServerCon.SignedOn AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.Name = Me.Name AndAlso Not ServerCon.SessionX.bCaughtUp) Then
            ' IgnoreImageCaching works as a one-shot skip: the flag is cleared here, so a later
            ' call for the same page queues it.
            If Not Me.Inboxes.dScroll.Book.GetPages(TotalPages).IgnoreImageCaching Then
                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(TotalPages), TotalPages, Me.MyFilmStrip.ID, Me.Tag, Not Me.Inboxes.dScroll.inSession)
            Else
                Me.Inboxes.dScroll.Book.GetPages(TotalPages).IgnoreImageCaching = False
            End If

        End If
        Dim newWidth As Integer
        Dim newHeight As Integer

        ' Base page size scaled by zoom, for example zoom 50 gives 512x384. Unlike findInboxSize,
        ' no 4-pixel shadow margin is added here.
        newWidth = 1024 * Inboxes.Zoom / 100
        newHeight = 768 * Inboxes.Zoom / 100

        setScrollBarValues(newWidth, newHeight)
    End Sub

    ''' <summary>
    ''' The text bar is toggled only on behalf of the active document, so a background document
    ''' cannot change it.
    ''' </summary>
    Private Sub Inboxes_SetTextBarVisible(ByVal toggle As Boolean, ByVal showTab As Boolean)
        If mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing AndAlso mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then
            mdiNORDEDOR.Instance.Enable_Textbar(toggle, showTab)
        End If
    End Sub

    Private Sub Inboxes_SetEmbeddedPollVisible(ByVal toggle As Boolean, ByVal color As System.Drawing.Color, ByVal fontSize As Integer)
        If mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing AndAlso mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then
            mdiNORDEDOR.Instance.Enable_EmbeddedPollbar(toggle, color, fontSize)
        End If
    End Sub

    ''' <summary>
    ''' Enables the web browser and then sets the insert menus from the inbox's canInsert. The
    ''' argument values are not used to decide anything here.
    ''' </summary>
    Private Sub Inboxes_WebPanelVisibleChanged(ByVal isVisible As Boolean, ByVal isTag As Boolean, ByVal ptLocation As System.Windows.Point)
        If Active Then
            Dim MyMDINordedor As mdiNORDEDOR = DirectCast(Me.ParentForm, mdiNORDEDOR)
            MyMDINordedor.Enabled_WebBrowser(True)
            Dim canInsert As Boolean = Inboxes.canInsert
            ' Background insertion during a session is limited to the moderator; outside a
            ' session, canInsert alone decides.
            Dim enableBackgroundMenu As Boolean = (canInsert AndAlso (Not Inboxes.dScroll.inSession Or Me.Moderator))


            If MyMDINordedor.ActiveMdiChild Is Me Then

                MyMDINordedor.mnuInsertLink.Enabled = canInsert
                MyMDINordedor.mnuInsertImage.Enabled = canInsert
                MyMDINordedor.bPalette.Enabled = Inboxes.canInsert
                MyMDINordedor.mnuInsertScreenGrab.Enabled = canInsert
                ' Background insertion and embedded polls are also disabled during replay, and
                ' embedded polls are never offered while in a session.
                MyMDINordedor.mnuInsertBackground.Enabled = (Not MyMDINordedor.InReplay AndAlso enableBackgroundMenu)
                MyMDINordedor.btnInsertEmbeddedPoll.Enabled = (Not MyMDINordedor.InReplay AndAlso canInsert AndAlso Not Inboxes.dScroll.inSession)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the localized "modified" text and tooltip in the save pane of the status bar.
    ''' </summary>
    Private Sub Inboxes_Modified()
        If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then
            mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.Resources.Modified
            mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.welleto.NotebookModifiedTooltip
        End If
    End Sub

    ''' <summary>
    ''' Runs the full tool switch only when everything is being selected or the caller asks for
    ''' values to be set. Otherwise only the colour button is refreshed.
    ''' </summary>
    Private Sub Inboxes_ToolChanged(ByVal newTool As toolType, ByVal setValues As Boolean)

        If Inboxes.selectingAll Or setValues Then

            Dim MyMDINordedor As mdiNORDEDOR = DirectCast(Me.ParentForm, mdiNORDEDOR)
            NordeDor.Common.Log.WriteFormatted("Changing to tool from inversion", newTool.ToString)
            ' When leaving the pointer tool, sends a Pointer command with a default DPoint on the
            ' last pointered panel and marks the local pointer inactive.
            If Inboxes.localTool.currentTool = toolType.PointerTool Then
                Dim ptr = New Pointer(New DPoint, Inboxes.localTool.LastPanelPointered, 1, Inboxes.ActualWidth, Inboxes.ActualHeight)
                transmitCmd(ptr)
                Inboxes.localTool.activePointer = False
            End If

            If (mdiNORDEDOR.Instance.ActiveMdiChild Is Me) Then

                MyMDINordedor.SetColorButton(Inboxes.localTool.drawingColor)

                ' Mirrors the new tool and the stored pen-inversion state into the shared student
                ' margin.
                mdiNORDEDOR.Instance.StudentMargin.localTool.currentTool = newTool
                mdiNORDEDOR.Instance.StudentMargin.SetWasInverted = PenWasInverted

                'set current selected tool
                MyMDINordedor.ResetSelectedToolsInRibbon()
                ' The group pointer circle and the pointer both check bGPCircle, the straight line checks
                ' bStraightLine, and the palette checks bPalette.
                Select Case newTool
                    Case toolType.AnswerBoxTool : MyMDINordedor.bAnswerBox.Checked = True
                    Case toolType.ArrowTool : MyMDINordedor.bArrow.Checked = True
                    Case toolType.CircleTool : MyMDINordedor.bCircle.Checked = True
                    Case toolType.EraserTool : MyMDINordedor.bEraser.Checked = True
                    Case toolType.HighlighterTool : MyMDINordedor.bHighlighter.Checked = True
                    Case toolType.LineTool : MyMDINordedor.bLine.Checked = True
                    Case toolType.PaletteTool : MyMDINordedor.bPalette.Checked = True
                    Case toolType.PenTool : MyMDINordedor.bPen.Checked = True
                    Case toolType.GPCircleTool : MyMDINordedor.bGPCircle.Checked = True
                    Case toolType.RectangleTool : MyMDINordedor.bRectangle.Checked = True
                    Case toolType.RichTextTool : MyMDINordedor.bRichText.Checked = True
                    Case toolType.StraightLineTool : MyMDINordedor.bStraightLine.Checked = True
                    Case toolType.TableTool : MyMDINordedor.bTable.Checked = True
                    Case toolType.SelectionTool : MyMDINordedor.setSelectionMode(True) : MyMDINordedor.bSelection.Checked = True
                    Case toolType.SelectionBox : MyMDINordedor.setSelectionMode(False) : MyMDINordedor.bSelection.Checked = True
                    Case toolType.PointerTool : MyMDINordedor.bGPCircle.Checked = True
                    Case toolType.TextModeTool : MyMDINordedor.bTextMode.Checked = True
                End Select

                ' Keeps the projector copy of the inbox on the same tool.
                If mdiNORDEDOR.Instance.isProjectorMode Then
                    frmProjectorMode.Instance.Inboxes.localTool.currentTool = newTool
                End If

            End If
        ElseIf Not setValues Then
            mdiNORDEDOR.Instance.SetColorButton(Inboxes.localTool.drawingColor)
        End If
    End Sub

    ''' <summary>
    ''' Only in a session are Delete and Cut switched off while something is selected. Outside a
    ''' session the buttons are left as they are.
    ''' </summary>
    Private Sub Inboxes_SelectedChanged(ByVal selected As Boolean)
        'set the delete and cut buttons
        If (mdiNORDEDOR.Instance.ActiveMdiChild Is Me) AndAlso Inboxes.dScroll.inSession Then
            mdiNORDEDOR.Instance.bDelete.Enabled = Not selected
            mdiNORDEDOR.Instance.bCut.Enabled = Not selected
        End If
    End Sub


    ''' <summary>
    ''' Losing the node forces the whole application offline with ERR_NO_NODE.
    ''' </summary>
    Private Sub Inboxes_LostNode()
        mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
    End Sub

    Private Sub Inboxes_RichTextBox_GotFocus()
        If Inboxes.localTool.currentTool = toolType.SelectionTool Then
            mdiNORDEDOR.Instance.rtabTextEditing.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The flag is stored for every sender. The margin's OldTool is copied from the active
    ''' document's inbox only when the document box was inverted.
    ''' </summary>
    Private Sub Inboxes_PenInversionChanged(ByVal sender As BaseBox.BoxType, ByVal wasInverted As Boolean)
        bPenWasInverted = wasInverted
        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument AndAlso sender = BaseBox.BoxType.Document Then
            If wasInverted Then
                mdiNORDEDOR.Instance.StudentMargin.OldTool = DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.OldTool
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Next and Start preview buttons follow the flag but stay off during a session.
    ''' </summary>
    Private Sub Inboxes_NextAnimationEnabledChanged(ByVal enabled As Boolean)
        d_VerticalScroll.NextAnimationEnabled = enabled
        With mdiNORDEDOR.Instance
            .btnAnimationPreviewNext.Enabled = Not Inboxes.dScroll.inSession AndAlso enabled
            .btnAnimationPreviewStart.Checked = (Not Inboxes.dScroll.inSession AndAlso enabled)
        End With
    End Sub

    Private Sub Inboxes_PreviewAnimationEnabledChanged(ByVal enabled As Boolean)
        mdiNORDEDOR.Instance.btnAnimationPreviewStart.Enabled = Not Inboxes.dScroll.inSession AndAlso enabled
        mdiNORDEDOR.Instance.btnAnimationPreviewStart.Checked = False
    End Sub

    ''' <summary>
    ''' Outside a session, each animation button is enabled only if the selection supports that
    ''' type. The timeline highlights the animation at index only for a single selection, and -1
    ''' clears it.
    ''' </summary>
    Private Sub Inboxes_SelectionContainsAnimatableChanged(ByVal enabled As Boolean, ByVal multiselected As Boolean, ByVal index As Integer)
        If Not Inboxes.dScroll.inSession Then
            With mdiNORDEDOR.Instance
                .btnAnimationNone.Enabled = enabled
                .btnAnimationAppearByParagraph.Enabled = enabled AndAlso Inboxes.SelectedObjectsSupportAnimationType(AnimationType.ByParagraph)
                .btnAnimationAppearByObject.Enabled = enabled AndAlso Inboxes.SelectedObjectsSupportAnimationType(AnimationType.AllAtOnce)
                If enabled AndAlso Not multiselected Then
                    AnimationTimeline.SelectedIndex = index
                Else
                    AnimationTimeline.SelectedIndex = -1
                End If

                Dim curPage = Inboxes.dScroll.CurrentPage
                ' The index is bounds-checked against AnimationCount before AnimationList is read,
                ' so a stale index selects no type instead of throwing.
                If enabled AndAlso Not multiselected AndAlso index >= 0 AndAlso curPage.AnimationCount > index Then
                    SetAnimationButtons(Inboxes.dScroll.CurrentPage.AnimationList(index).AnimationType)
                Else
                    SetAnimationButtons(Nothing)
                End If

            End With
        Else
            ' In a session, all three buttons are disabled, and passing True leaves none of them
            ' checked.
            With mdiNORDEDOR.Instance
                .btnAnimationNone.Enabled = False
                .btnAnimationAppearByParagraph.Enabled = False
                .btnAnimationAppearByObject.Enabled = False
                SetAnimationButtons(Nothing, True)
            End With
        End If
    End Sub

    Private Sub Inboxes_RequestExitPreviewAnimation()
        mdiNORDEDOR.Instance.UpdatePreviewAnimation()
    End Sub

    Public Sub SetAnimationButtons(ByVal ani As ElviLio.Enums.AnimationType?)
        SetAnimationButtons(ani, False)
    End Sub

    ''' <summary>
    ''' Unchecks all three buttons, then checks at most one. A button is checked only when
    ''' DontSelectButton is False and the button is enabled. Types other than AllAtOnce and
    ''' ByParagraph map to the by-object button. A null type, or being in a session, selects the
    ''' None button.
    ''' </summary>
    Private Sub SetAnimationButtons(ByVal ani As ElviLio.Enums.AnimationType?, ByVal DontSelectButton As Boolean)
        With mdiNORDEDOR.Instance
            .btnAnimationNone.Checked = False
            .btnAnimationAppearByParagraph.Checked = False
            .btnAnimationAppearByObject.Checked = False
            If ani.HasValue AndAlso Not Inboxes.dScroll.inSession Then
                Select Case CType((ani.Value), Integer)
                    Case AnimationType.AllAtOnce : .btnAnimationAppearByObject.Checked = (Not DontSelectButton AndAlso .btnAnimationAppearByObject.Enabled)
                    Case AnimationType.ByParagraph : .btnAnimationAppearByParagraph.Checked = (Not DontSelectButton AndAlso .btnAnimationAppearByParagraph.Enabled)
                    Case Else : .btnAnimationAppearByObject.Checked = (Not DontSelectButton AndAlso .btnAnimationAppearByObject.Enabled)
                End Select
            Else
                .btnAnimationNone.Checked = (Not DontSelectButton AndAlso .btnAnimationNone.Enabled)
            End If
        End With
    End Sub

    Private Sub Inboxes_BackgroundChanged()
        If mdiNORDEDOR.Instance.isProjectorMode Then
            frmProjectorMode.Instance.redraw()
        End If
    End Sub

#Region "Panels"

    Private Sub Inboxes_RequestDeletePanel()
        ExecuteCommand("mnuDeletePanel")
    End Sub

    ''' <summary>
    ''' Only one polling window may exist: if one is open, the user is warned and it is restored
    ''' instead of starting a new poll.
    ''' </summary>
    Private Sub InboxEmbeddedPoll_Launch(ByVal poll As ElviLio.DPoll)
        If frmPolling.Instance IsNot Nothing Then
            MessageBox.Show(My.Resources.welleto.PollParticipantsWarning, My.Resources.welleto.PollParticipants, MessageBoxButtons.OK, MessageBoxIcon.Error)
            'Restore Chart Form
            If frmPolling.Instance.WindowState = FormWindowState.Minimized Then
                frmPolling.Instance.WindowState = FormWindowState.Normal
            End If
        Else
            ' Only the session moderator launches the poll, in a new frmPolling owned by this form
            ' with Start Over hidden. Any exception, including a missing session document, is
            ' logged and swallowed.
            Try
                If ServerCon.SessionDoc.Moderator Then

                    If frmPolling.Instance Is Nothing Then
                        Dim startPoll As New frmPolling
                        startPoll.btnStartOver.Visible = False
                        startPoll.Owner = Me
                        startPoll.SendPoll(poll)
                    Else
                        'Restore Chart Form
                        If frmPolling.Instance.WindowState = FormWindowState.Minimized Then
                            frmPolling.Instance.WindowState = FormWindowState.Normal
                        End If
                        'Bring to front
                        frmPolling.Instance.Activate()
                        frmPolling.Instance.SendPoll(poll)
                    End If

                End If
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Both arguments are ByRef. The dialog is preloaded with d, and cancelled is only ever set to
    ''' True, so the caller's initial value stands when the dialog is accepted.
    ''' </summary>
    Private Sub InboxEmbeddedPoll_Edit(ByRef d As DPoll, ByRef cancelled As Boolean)
        Dim f As New frmInsertPoll
        f.EmbeddedPoll_Edit(d)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            cancelled = True
        Else
            ' d is replaced with the dialog's Poll unless the dialog was cancelled.
            d = f.Poll
        End If
        f.Dispose()
    End Sub

#End Region

#Region "Sizing"

    ''' <summary>
    ''' Layout is suspended so the container and scroll bars are repositioned in one pass.
    ''' </summary>
    Private Sub frmDocument_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.SuspendLayout()
        Me.ResizeAndRepositionInboxes()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' The WPF host fills the container minus 4 pixels. The shadow panel has the same size but is
    ''' offset by (4,4), so it shows as a right and bottom edge.
    ''' </summary>
    Private Sub pnlInboxContainer_SizeChanged(sender As Object, e As EventArgs) Handles pnlInboxContainer.SizeChanged
        Me.wpfHost.Location = New Point(0, 0)
        Me.wpfHost.Size = New Size(Me.pnlInboxContainer.Width - 4, Me.pnlInboxContainer.Height - 4)
        InboxShadow.Location = New Point(4, 4)
        InboxShadow.Size = wpfHost.Size
    End Sub


    ''' <summary>
    ''' In zoom-to-fit mode, width is the limiting side when the available width times 0.75 (the
    ''' 768/1024 aspect) is less than the client height. The -1 keeps the page just inside the
    ''' space, and zoom never drops below 25. Example: a 1300x900 client with a 20-pixel vertical
    ''' bar gives 1280*0.75=960, which is not below 900. It therefore sizes to height: zoom =
    ''' -1+900/768*100, about 116. The rect becomes 1192x895. Only Width and Height of newRect are
    ''' changed.
    ''' </summary>
    Private Sub findInboxSize(ByRef newRect As Rectangle, ByRef zoom As Integer)
        'select whether to size the inbox to width or height
        If Me.bZoomToFit Then
            If (ClientSize.Width - d_VerticalScroll.Width) * 0.75 < ClientSize.Height Then
                'Size to width
                'Make rect be the zoom level the new width can support
                zoom = -1 + (ClientSize.Width - d_VerticalScroll.Width) / 1024 * 100
                If zoom < 25 Then
                    zoom = 25
                End If

            Else
                'Size to height
                'Make rect be the zoom level the new height can support
                zoom = -1 + (ClientSize.Height) / 768 * 100
                If zoom < 25 Then
                    zoom = 25
                End If
            End If
        Else
            zoom = CInt(Inboxes.Zoom)

        End If

        'add 4 to account for the shadow
        newRect.Width = 1024 * zoom / 100 + 4
        newRect.Height = 768 * zoom / 100 + 4
    End Sub

    ' function called when loading a page
    Public Sub ResizeAndRepositionInboxes()
        ' Skips layout with no inbox, while Locked is set, or when the form is smaller than 10
        ' pixels on a side.
        If Inboxes Is Nothing Or Locked Or Width < 10 Or Height < 10 Then
            Return
        End If
        ' The shadow matches the form background while bounds change, and turns black only after
        ' the container has its final bounds.
        InboxShadow.BackColor = Me.BackColor
        ' Figure out which size the new rect should be
        Dim newRect As Rectangle = New Rectangle(4, 4, 1024, 768)
        Dim newZoom As Integer = 0
        findInboxSize(newRect, newZoom)
        setScrollBarVisibility(newRect.Width, newRect.Height)
        ' Recomputes rect and zoom after scroll-bar visibility is settled, overwriting any height
        ' that setScrollBarVisibility adjusted.
        findInboxSize(newRect, newZoom)
        Inboxes.Zoom = newZoom

        'Center the inbox in the client space
        'Amount of virtual inbox that is not visible due to display size
        If ClientSize.Width - d_VerticalScroll.Width > newRect.Width Then
            newRect.X = (ClientSize.Width - d_VerticalScroll.Width - newRect.Width) / 2
        End If

        If ClientSize.Height > newRect.Height Then
            newRect.Y = (ClientSize.Height - newRect.Height) / 2
        End If
        pnlInboxContainer.Bounds = newRect
        InboxShadow.BackColor = System.Drawing.Color.Black

        ' Make the pointer follow the new position
        If (Inboxes.ActivePointerCMD IsNot Nothing) AndAlso (Not (Inboxes.ActivePointerCMD.Panel = 0) And Inboxes.dScroll.activePage = Inboxes.ActivePointerCMD.Panel) Then
            Inboxes.movePointer(Inboxes.ActivePointerCMD)
        End If

        setScrollBarValues(newRect.Width, newRect.Height)
        updateCanvasVisibleArea()



        If System.Environment.OSVersion.Version.Major > 6 OrElse (System.Environment.OSVersion.Version.Major = 6 AndAlso System.Environment.OSVersion.Version.Minor >= 1) Then
            'check if it is windows 7 or newer because vista seems to mess up
            'Update the privatenotepad
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.RefreshPrivateNotes()
        End If
    End Sub

    ''' <summary>
    ''' The horizontal bar appears when the page width plus the vertical bar exceeds the form width.
    ''' The vertical bar is enabled for a page taller than the form. With several pages it is also
    ''' enabled, unless in a session while synchronisation is locked. This is because AndAlso binds
    ''' tighter than Or.
    ''' </summary>
    Private Function setScrollBarVisibility(ByRef newWidth As Integer, ByRef newHeight As Integer) As Boolean

        If Inboxes.dScroll.PageCount < 1 Or Height = 0 Then
            Return False
        End If
        Dim hScrollVisible As Boolean = d_HorizontalScroll.Visible
        Dim bVScrollVisible As Boolean = d_VerticalScroll.ScrollbarEnabled


        d_HorizontalScroll.Visible = (newWidth + d_VerticalScroll.Width > Width)



        If Inboxes.dScroll.inSession Then
            d_VerticalScroll.ScrollbarEnabled = (newHeight > Height Or Inboxes.dScroll.PageCount > 1 AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked)
        Else
            d_VerticalScroll.ScrollbarEnabled = (newHeight > Height Or Inboxes.dScroll.PageCount > 1)
        End If
        ' Only when the horizontal bar has just appeared is newHeight reduced to the form height
        ' minus the bar.
        If hScrollVisible <> d_HorizontalScroll.Visible AndAlso d_HorizontalScroll.Visible Then
            newHeight = Height - d_HorizontalScroll.Height
        End If
    End Function

    ''' <summary>
    ''' Horizontal range is the page width plus 32, with LargeChange equal to the visible width,
    ''' never negative. Vertical range is 1000 units per page.
    ''' </summary>
    Private Sub setScrollBarValues(ByRef newWidth As Integer, ByRef newHeight As Integer)

        d_HorizontalScroll.Maximum = newWidth + 32
        Dim largeHorizontalChange As Integer = ClientSize.Width - d_VerticalScroll.Width
        d_HorizontalScroll.LargeChange = IIf(largeHorizontalChange >= 0, largeHorizontalChange, 0)

        d_HorizontalScroll.SmallChange = 10
        If Inboxes.dScroll.inSession Then
            d_VerticalScroll.ScrollbarEnabled = (newHeight > ClientSize.Height Or Inboxes.dScroll.PageCount > 1 AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked)
        Else
            d_VerticalScroll.ScrollbarEnabled = (newHeight > ClientSize.Height Or Inboxes.dScroll.PageCount > 1)
        End If
        d_VerticalScroll.Maximum = 1000 * Inboxes.dScroll.PageCount

        Dim scrollValue As Integer


        ' A ratio below 1 means the page is taller than the client area and must scroll within
        ' itself.
        Dim ratio As Single = CSng(ClientSize.Height / newHeight)

        If ratio < 1 Then
            'Page is larger than the current height of Inbox
            Dim largeVerticalChange As Integer = 1000 * (ClientSize.Height / (newHeight + 32))
            d_VerticalScroll.LargeChange = IIf(largeVerticalChange >= 0, largeVerticalChange, 0)
            inboxIsVisible = False
            onePanel = (CDbl(d_VerticalScroll.Maximum + 1 - d_VerticalScroll.LargeChange) / CDbl(Inboxes.dScroll.PageCount))
            d_VerticalScroll.SmallChange = (CDbl(onePanel) / 10)
            ' The position within a page comes from how far the inbox margin is offset over the
            ' overflow (page height minus client height plus 16). With Margin.Top -108 the ratio
            ' is 108/216=0.5, so on page 2 the value is 0.5*760+760=1140.
            Dim theRatio As Single = Abs(Inboxes.Margin.Top / (-(CDbl(newHeight) - CDbl(ClientSize.Height) + 16)))
            scrollValue = CSng(theRatio * onePanel + ((Inboxes.ActivePage - 1) * onePanel))
            If d_VerticalScroll.ScrollbarEnabled And Inboxes.dScroll.PageCount <= 1 Then
                ' A single scrollable page is pinned 16 pixels down, matching the 16 in the
                ' overflow above.
                pnlInboxContainer.Location = New Point(pnlInboxContainer.Location.X, 16)
            End If
        Else
            'All of the page fits into the current box so move it to the
            'beginning of the box
            d_VerticalScroll.LargeChange = 1000
            inboxIsVisible = True
            d_VerticalScroll.SmallChange = 1000
            onePanel = (CDbl(d_VerticalScroll.Maximum + 1 - d_VerticalScroll.LargeChange) / CDbl(Inboxes.dScroll.PageCount))
            scrollValue = (Inboxes.ActivePage - 1) * d_VerticalScroll.LargeChange
        End If


        ' Values past the maximum are pinned to Maximum.
        If scrollValue > d_VerticalScroll.Maximum Then
            d_VerticalScroll.Value = d_VerticalScroll.Maximum
        ElseIf scrollValue < d_VerticalScroll.Minimum Then
            scrollValue = d_VerticalScroll.Minimum
        Else
            d_VerticalScroll.Value = scrollValue
        End If
    End Sub

#End Region

End Class

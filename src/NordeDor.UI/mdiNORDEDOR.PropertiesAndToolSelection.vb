' Keeps the MDI ribbon form's shared and per-instance state, switches the whole UI in and out of
' replay, and routes tool changes to the active document. The InReplay setter is the hub of
' replay. It commits pending inbox edits, locks or unlocks the other child windows and ribbon
' items through UpdateRibbonForReplay, and saves or restores the drawing tool around the replay.
' Input to the document (and the projector window, when one exists) is switched off and back on,
' and on exit an auto-synced session is resynchronized. Shared properties reach the single form
' through Instance. SelectTool dispatches a tool type to its Select method, while SetCurrentTool
' commits pending edits and pushes the tool to the document, StudentMargin and projector inboxes.
Option Strict On
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Graphics
Imports DevComponents.DotNetBar

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm
#Region " Class Variables "

#Region "Documents Panels Related"

    Public Property ViewUserIDOnPanel() As Boolean
        Get
            Return Me._bViewUserIDOnPanel
        End Get
        Set(ByVal value As Boolean)
            Me._bViewUserIDOnPanel = value
        End Set
    End Property

#End Region

#Region "In Replay"

    ''' <summary>
    ''' The setter needs a frmDocument as the active MDI child; without one it logs an error, forces
    ''' the flag to False and returns, so asking for True with no document in front leaves replay
    ''' off.
    ''' </summary>
    Friend Property InReplay() As Boolean
        Get
            Return Me._bInReplay
        End Get
        Set(ByVal value As Boolean)
            ' Logged before the document check, so rejected attempts also appear in the replay
            ' log.
            Log.WriteFormatted("Replay", String.Format("In replay is now {0}", value.ToString))
            'A Document must be in front
            If Not TypeOf Me.ActiveMdiChild Is frmDocument Then
                Log.WriteError("Cannot set InReplay when not on frmDocument")
                _bInReplay = False
                Return
            End If
            _bInReplay = value


            If _bInReplay Then
                ' Hide Text Editing tab item if in replay
                HideContextualTab(rtabTextEditing)
            End If

            ' bEnable is the inverse of the requested state. Pending inbox edits are committed
            ' before any window is disabled, so nothing is left half-edited while the user cannot
            ' reach it.
            Dim bEnable As Boolean = Not value
            CommitInboxChangesAndCloseOldTools()
            Me.TabStrip1.Enabled = bEnable

            Dim doc As frmDocument = DirectCast(Me.ActiveMdiChild, frmDocument)
            ' Every MDI child except the replayed document is disabled on entry and re-enabled on
            ' exit, leaving only the replayed document interactive.
            For Each ChildForm As Form In Me.MdiChildren
                If ChildForm IsNot doc Then
                    ChildForm.Enabled = bEnable
                End If
            Next

            ' Runs in both directions. Entering disables the document items, while leaving relies
            ' on EnableDocumentItems further down to restore them.
            UpdateRibbonForReplay(_bInReplay)

            If _bInReplay Then

                ' DYKN-4123: Close notes not in session when entering replay
                RaiseEvent WindowsNeedClosing()

                If frmFind3.Instance IsNot Nothing Then
                    frmFind3.Instance.Close()
                End If
                ' During replay the scroll control cannot append blank or prepared pages,
                ' synchronize, auto-synchronize or advance animations, and the expandable panel
                ' redraws its buttons to match.
                doc.d_VerticalScroll.AppendBlankEnabled = False
                doc.d_VerticalScroll.AppendPreparedEnabled = False
                doc.d_VerticalScroll.SynchEnabled = False
                doc.d_VerticalScroll.AutoSynchEnabled = False
                doc.d_VerticalScroll.NextAnimationEnabled = False
                ExpandableNordeDorControls1.UpdateButtonsAndText()


                'Saves the current tool that was being used before entering replay
                Me._lastUsedTool = doc.Inboxes.localTool.currentTool
                ' The previous tool has just been saved in _lastUsedTool. Replay then runs with
                ' the pen tool, and the saved tool is put back when replay ends.
                doc.Inboxes.localTool.currentTool = toolType.PenTool

                ' activeReplay together with EnableInput False blocks drawing on the document
                ' during replay. The projector inboxes get the same two settings so they cannot
                ' take input either.
                doc.Inboxes.localTool.activeReplay = True
                doc.Inboxes.EnableInput = False

                If isProjectorMode Then
                    frmProjectorMode.Instance.Inboxes.localTool.activeReplay = True
                    frmProjectorMode.Instance.Inboxes.EnableInput = False
                End If
            Else
                ' Leaving replay reverses the input lock, refreshes the scroll view and gives the
                ' inboxes focus before the saved tool is restored.
                doc.Inboxes.localTool.activeReplay = False
                doc.Inboxes.EnableInput = True
                doc.Inboxes.dScroll.refresh()
                doc.Inboxes.Focus()

                'Restores the tool that was being used before entering replay
                doc.Inboxes.localTool.currentTool = Me._lastUsedTool
                ' After the restore the saved slot falls back to the pen tool, so the next entry
                ' into replay starts from a known value.
                Me._lastUsedTool = toolType.PenTool

                ' Any restored tool other than none brings back the Text Editing tab that was
                ' hidden on entry, and selects it.
                If doc.Inboxes.localTool.currentTool <> toolType.none Then
                    rtabTextEditing.Visible = True
                    rtabTextEditing.Select()
                End If

                If isProjectorMode Then
                    frmProjectorMode.Instance.Inboxes.localTool.activeReplay = False
                    frmProjectorMode.Instance.Inboxes.EnableInput = True
                    frmProjectorMode.Instance.redraw()
                End If

                ' Resynchronizes only when the document is in a session with auto sync on.
                If doc.Inboxes.dScroll.InSession AndAlso ServerCon.SessionX.bAutoSync Then
                    Try
                        ' An offset of -1 is treated as an error. The thrown exception is caught
                        ' and logged below, so the sync is skipped but EnableDocumentItems and the
                        ' menu refresh still run.
                        Dim offset As Integer = ServerCon.SessionX.BoardConfig.ReturnOffsetZero()
                        If offset = -1 Then
                            Throw New Exception(NordeDor.Common.Errors.getMessage(900090000))
                        End If
                        'teacher?
                        If CType(Me.ActiveMdiChild, frmDocument).Moderator() Then
                            ' A moderator adds its own board's SynchOffset to the zero offset; for
                            ' example, a zero offset of 10 with SynchOffset 3 synchronizes to 13.
                            ' A non-moderator synchronizes to the zero offset itself.
                            Synchronize(ServerCon.SessionX.BoardConfig.ReturnOffsetZero() + ServerCon.SessionX.MyBoard.SynchOffset)
                        Else ' student
                            Synchronize(ServerCon.SessionX.BoardConfig.ReturnOffsetZero())
                        End If
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                End If

                doc.EnableDocumentItems()

                Me.SetMenusAndToolbarState()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Does nothing unless a frmDocument is active. The drawing tools, colour, thickness and speed
    ''' controls are enabled in both states, while file, options, find, start page, view-by,
    ''' sign-on/off and close-all follow the inverse of inReplay.
    ''' </summary>
    Private Sub UpdateRibbonForReplay(ByVal inReplay As Boolean)

        Dim doc As frmDocument = Nothing
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            doc = CType(Me.ActiveMdiChild, frmDocument)
        End If

        If doc IsNot Nothing Then
            If inReplay Then
                ' Items are only disabled here; the InReplay setter re-enables them when replay
                ' ends.
                doc.DisableDocumentItems()
            End If

            StudentMargin.IsEnabled = True
            Me.bPen.Enabled = True
            Me.bRichText.Enabled = True
            Me.bHighlighter.Enabled = True
            Me.bTextMode.Enabled = True
            Me.bEraser.Enabled = True
            Me.bColor.Enabled = True
            Me.bSelection.Enabled = True
            Me.sliderThickness.Enabled = True
            Me.speed1.Enabled = True
            Me.speed2.Enabled = True
            Me.speed3.Enabled = True
            Me.bNewNotebook.Enabled = Not inReplay
            Me.bOpen.Enabled = Not inReplay
            Me.bOpen2.Enabled = Not inReplay
            Me.btnNordeDorOptions.Enabled = Not inReplay
            Me.mnuNordeDorOptions.Enabled = Not inReplay
            '' DYKN-2322: When in replay, disable find, student start page, view by, 
            '' sign off, sign on, and close all notebooks
            Me.btnFindHome.Enabled = Not inReplay
            Me.btnUnDockedControls.Enabled = Not inReplay
            Me.mnuFindText.Enabled = Not inReplay
            Me.mnuStartPage.Enabled = Not inReplay
            Me.mnuViewBy.Enabled = Not inReplay
            Me.mnuSignOff.Enabled = Not inReplay
            Me.mnuSignOn.Enabled = Not inReplay
            Me.mnuCloseAllNotebooks.Enabled = Not inReplay
            ' DYKN-4044: Get the margin for current page
            StudentMargin.dScroll.Margin = doc.Inboxes.dScroll.Book.GetPages(doc.Inboxes.dScroll.activePage).margin
        End If

    End Sub
#End Region

    Public Shared ReadOnly Property BalloonIconCount() As Integer
        Get
            Return mBalloonIconCount
        End Get
    End Property

    Public Shared Property MySynchState() As SynchState
        Get
            Return currentSynchState
        End Get
        Set(ByVal value As SynchState)
            currentSynchState = value
        End Set
    End Property

    Public ReadOnly Property isProjectorMode() As Boolean
        Get
            ' Projector mode is inferred purely from whether a projector window instance exists.
            Return Not (frmProjectorMode.Instance Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Each read increments the shared counter before returning it, so successive reads starting
    ''' from 0 yield 1, 2, 3. Reading it only to inspect it still consumes an index.
    ''' </summary>
    Friend Shared ReadOnly Property DocIndex() As Integer
        Get
            mDocIndex += 1
            Return mDocIndex
        End Get
    End Property

    Friend Shared ReadOnly Property Instance() As mdiNORDEDOR
        Get
            Return mInstance
        End Get
    End Property

    ''' <summary>
    ''' True exactly when NumDocs is above zero.
    ''' </summary>
    Friend Shared ReadOnly Property nbOpen() As Boolean
        Get
            If NumDocs = 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Counts the frmDocument children not marked IsClosed. It reads through Instance, so the
    ''' shared instance must already be set.
    ''' </summary>
    Friend Shared ReadOnly Property NumDocs() As Integer
        Get
            Dim count As Integer = 0
            For Each ChildForm As Form In Instance.MdiChildren
                If TypeOf ChildForm Is frmDocument AndAlso Not CType(ChildForm, frmDocument).IsClosed Then
                    count += 1
                End If
            Next
            Return count
        End Get
    End Property

    Friend Property PreparedNotesIndex() As Integer
        Get
            Return mIntPreparedNotesIndex
        End Get
        Set(ByVal value As Integer)
            ' Only assigns when the value differs.
            If mIntPreparedNotesIndex <> value Then
                mIntPreparedNotesIndex = value
            End If
        End Set
    End Property

#Region "Toolbar Related"


    ''' <summary>
    ''' Puts the prepared-notes index back to 1 on the shared form instance.
    ''' </summary>
    Friend Shared Sub ResetPreparedNotesIndex()
        Instance.PreparedNotesIndex = 1
    End Sub
#End Region

#Region "Multi-Moderator"

    ''' <summary>
    ''' Returns False for a missing page or an AnimationCount of zero or less. With no
    ''' AdvanceAnimation items in iList it returns True, and with some it returns True only when the
    ''' last one's AnimationGuid differs from the UID of the last AnimationList entry. Any
    ''' exception, including indexing an empty AnimationList, is logged and yields False.
    ''' </summary>
    Public Shared Function PanelHasAnimation(ByVal pg As Page) As Boolean
        Try
            If pg Is Nothing OrElse pg.AnimationCount <= 0 Then Return False
            Dim animations As List(Of AdvanceAnimation) = pg.iList.OfType(Of AdvanceAnimation)().ToList()
            If animations.Count > 0 Then
                Dim lastps As AdvanceAnimation = animations(animations.Count - 1)
                Dim lastresult = pg.AnimationList(pg.AnimationList.Count - 1)
                Return Not (lastps Is Nothing OrElse lastresult Is Nothing OrElse lastps.AnimationGuid = lastresult.UID)
            End If
            Return True
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
        Return False
    End Function

    Public ReadOnly Property LastPanelHasAnimation() As Boolean
        Get
            ' False when no panel has been imported yet; otherwise the animation check runs on
            ' that page.
            Return If(m_LastPanelImported IsNot Nothing, PanelHasAnimation(m_LastPanelImported), False)
        End Get
    End Property

    Public Property LastPanelImported() As Page
        Get
            Return m_LastPanelImported
        End Get
        Set(ByVal value As Page)
            ' Assigning the same page does nothing. For a new page, the session document's scroll
            ' flags are recomputed: advancing an animation needs an animation plus moderator
            ' rights, and appending prepared notes needs moderator rights plus prepared notes or
            ' an animation.
            If value IsNot m_LastPanelImported Then
                m_LastPanelImported = value
                Dim doc = ServerCon.SessionDoc
                If doc IsNot Nothing Then
                    Dim haveanimation = LastPanelHasAnimation
                    doc.d_VerticalScroll.NextAnimationEnabled = haveanimation And doc.Moderator
                    doc.d_VerticalScroll.AppendPreparedEnabled = doc.Moderator AndAlso (boolPreparedNotes Or haveanimation)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the first frmDocument child whose window Text equals the filename exactly, or
    ''' Nothing when none matches.
    ''' </summary>
    Friend Shared ReadOnly Property Document(ByVal filename As String) As frmDocument
        Get
            For Each ChildForm As Form In Instance.MdiChildren
                If TypeOf ChildForm Is frmDocument AndAlso CType(ChildForm, frmDocument).Text = filename Then
                    Return CType(ChildForm, frmDocument)
                End If
            Next
            Return Nothing
        End Get
    End Property

    Friend Shared ReadOnly Property Document(ByVal guid As System.Guid) As frmDocument
        Get
            For Each ChildForm As Form In Instance.MdiChildren
                If TypeOf ChildForm Is frmDocument Then
                    ' Expects every frmDocument child to carry a Guid in its Tag; a Tag holding
                    ' another type makes the conversion throw.
                    If CType(CType(ChildForm, frmDocument).Tag, System.Guid) = guid Then
                        Return CType(ChildForm, frmDocument)
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Only the change from False to True has any effect. That change enables the active document's
    ''' items and refreshes menus, while assigning False is ignored, so the flag stays on once set.
    ''' </summary>
    Friend Shared Property MultModerator() As Boolean
        Get
            Return bMultModerator
        End Get
        Set(ByVal value As Boolean)
            If value And Not bMultModerator Then
                bMultModerator = value
                If Instance.ActiveMdiChild IsNot Nothing AndAlso TypeOf Instance.ActiveMdiChild Is frmDocument Then
                    CType(Instance.ActiveMdiChild, frmDocument).EnableDocumentItems()
                End If
                Instance.SetMenusAndToolbarState()
            End If
        End Set
    End Property

    Friend Shared Property PreviewPanelVisible() As Boolean
        Get
            Return Instance.bPanelPreview
        End Get
        Set(ByVal value As Boolean)
            Instance.bPanelPreview = value
        End Set
    End Property

    ''' <summary>
    ''' Menus and toolbars are refreshed only when the flag actually changes.
    ''' </summary>
    Friend Shared Property HasModClass() As Boolean
        Get
            Return bHasModClass
        End Get
        Set(ByVal value As Boolean)
            If bHasModClass <> value Then
                bHasModClass = value
                Instance.SetMenusAndToolbarState()
            End If
        End Set
    End Property

#End Region


#End Region

    Friend Shared Property RecentTabColor() As Integer
        Get
            Return mTabColorIndex
        End Get
        Set(ByVal value As Integer)
            mTabColorIndex = value
        End Set
    End Property

    Public Property NotesVisible() As Boolean
        Get
            Return ExpandableNordeDorControls1.NotesVisible
        End Get
        Set(ByVal value As Boolean)
            Try
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End Set
    End Property

    Public Property FilmStripVisible() As Boolean
        Get
            ' True only when the expandable panel is expanded and its active control is the film
            ' strip.
            Return ExpandableNordeDorControls1.Expanded And ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.FilmStrip
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property ChatWindowVisible() As Boolean
        Get
            Return ExpandableNordeDorControls1.ChatVisible
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property UserStatusVisible() As Boolean
        Get
            Return ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.ParticipantList
        End Get
        Set(ByVal value As Boolean)
            Try
                ' Any assignment refreshes the status window's chart data, and failures are logged
                ' rather than raised.
                StatusWindow.RefreshChartData()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End Set
    End Property

    Private Sub TabStrip1_TabItemOpen(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabStrip1.TabItemOpen
        ' An opened tab is recoloured through SetTabColor with True.
        SetTabColor(CType(sender, DevComponents.DotNetBar.TabItem), True)
    End Sub

    Private Sub dotNetBarManager1_BarClosing(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.BarClosingEventArgs) Handles DotNetBarManager1.BarClosing
        Dim bar As Bar = CType(sender, Bar)
        ' Closing the status bar hides it and tags it "UserHidden" to record that the user closed
        ' it; other bars are left to close normally.
        Select Case bar.Name
            Case "barStatus"
                bar.Visible = False
                bar.Tag = "UserHidden"
            Case Else

        End Select
    End Sub

#Region "Tool Selection"

    ''' <summary>
    ''' Unchecks every tool button in the ribbon. SetCurrentTool calls this as its last step, so
    ''' after a tool change this code leaves no tool button checked.
    ''' </summary>
    Public Sub ResetSelectedToolsInRibbon()
        bLine.Checked = False
        bArrow.Checked = False
        bStraightLine.Checked = False
        bRectangle.Checked = False
        bCircle.Checked = False
        bTable.Checked = False
        bAnswerBox.Checked = False
        bPalette.Checked = False
        bSelection.Checked = False
        bColor.Checked = False
        bPen.Checked = False
        bTextMode.Checked = False
        bHighlighter.Checked = False
        bEraser.Checked = False
        bRichText.Checked = False
        bGPCircle.Checked = False
    End Sub

    Public Sub SetCurrentTool(ByVal theTool As toolType)
        Try
            ' Runs before the document check, so the preview animation updates even when no
            ' document is active.
            UpdatePreviewAnimation()

            If Not TypeOf Me.ActiveMdiChild Is frmDocument Then
                Return
            End If

            Dim doc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)

            ' Pending edits are committed under the old tool before the tool changes.
            CommitInboxChangesAndCloseOldTools()


            ' The tool in use before the palette is remembered for both the document and the
            ' margin. This happens only when switching into the palette from another tool, so
            ' choosing the palette twice does not overwrite it with the palette itself.
            If theTool = toolType.PaletteTool And doc.Inboxes.localTool.currentTool <> toolType.PaletteTool Then
                doc.Inboxes.localTool.nonPaletteTool = doc.Inboxes.localTool.currentTool
                StudentMargin.localTool.nonPaletteTool = StudentMargin.localTool.currentTool
            End If

            If doc.Inboxes.localTool.currentTool = toolType.GPCircleTool Then
                'DYKN-9985: When in GPCircle mode, you have to delete the pointer
                Dim pointer As New Pointer(New DPoint(), doc.Inboxes.localTool.LastPanelPointered, 1, 1024, 768)
                doc.transmitCmd(pointer)
                doc.Inboxes.localTool.activePointer = False
                If isProjectorMode Then
                    frmProjectorMode.Instance.Inboxes.hidePointer()
                End If
            End If

            ' Read before the tool changes, so the focus rules below act on whichever box owned
            ' input when the tool was picked.
            Dim lastFocusBoxType As NordeDor.ElviLio.Controls.BaseBox.BoxType = NordeDor.ElviLio.Controls.WPFInbox.ActiveInboxOwner()


            ' The same tool is applied to the document inboxes, the private-notes margin and, in
            ' projector mode, the projector inboxes, keeping all three in step.
            doc.Inboxes.localTool.currentTool = theTool
            StudentMargin.localTool.currentTool = theTool


            If isProjectorMode Then
                frmProjectorMode.Instance.Inboxes.localTool.currentTool = theTool
            End If

            'DYKN-5133, DYKN-4608
            'Setting focus rules
            If theTool = toolType.TextModeTool Then
                ' Text mode sends focus back to the box that last owned input: the document host,
                ' the private notes panel or the projector window. Other owners get no focus
                ' change.
                Select Case lastFocusBoxType
                    Case BaseBox.BoxType.Document
                        doc.ActiveControl = doc.wpfHost
                        doc.Inboxes.Focus()
                        doc.Inboxes.setTextModeFocus()

                    Case BaseBox.BoxType.PrivateNotes
                        'User wants focus on private notes
                        ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.PrivateNotes)
                        StudentMargin.Focus()

                    Case BaseBox.BoxType.ProjectorMode
                        If frmProjectorMode.Instance IsNot Nothing Then
                            frmProjectorMode.Instance.ActiveControl = frmProjectorMode.Instance.wpfHost
                            frmProjectorMode.Instance.Inboxes.Focus()
                        End If
                    Case Else

                End Select
            Else
                ' For other tools, focus moves only when private notes owned input and that panel
                ' is undocked.
                If lastFocusBoxType = BaseBox.BoxType.PrivateNotes AndAlso ExpandableNordeDorControls1.PrivateNotesIsUndocked Then
                    'User wants focus on private notes
                    ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.PrivateNotes)
                    StudentMargin.Focus()
                End If
            End If 'End DYKN-5133, DYKN-4608

            ResetSelectedToolsInRibbon()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub SelectTool(ByVal theTool As toolType)
        ' DirectCast throws if the active child is some other form type. The document is used only
        ' to read the highlighter colour, and tool types with no matching case do nothing.
        Dim doc As frmDocument = DirectCast(Me.ActiveMdiChild, frmDocument)
        Log.WriteFormatted("Changing to tool", theTool.ToString())

        Select Case theTool
            Case toolType.AnswerBoxTool
                SelectAnswerBoxTool()
            Case toolType.ArrowTool
                SelectArrowTool()
            Case toolType.CircleTool
                SelectCircleTool()
            Case toolType.EraserTool
                SelectEraserTool()
            Case toolType.LineTool
                SelectLineTool()
            Case toolType.PenTool
                SelectPenTool()
            Case toolType.HighlighterTool
                SelectHighlighterTool(doc.Inboxes.localTool.HighlightColor)
            Case toolType.RectangleTool
                SelectRectangleTool()
            Case toolType.StraightLineTool
                SelectStraightLineTool()
            Case toolType.TableTool
                SelectTableTool()
            Case toolType.textTool
                SelectRichTextTool()
            Case toolType.PaletteTool
                InsertPalette()
            Case toolType.GPCircleTool
                SelectGPCircleTool()
            Case toolType.SelectionTool
                SelectSelectionTool()
            Case toolType.TextModeTool
                SelectTextModeTool()
        End Select
    End Sub

#End Region

End Class

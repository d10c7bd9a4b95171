' Handles ribbon commands on the main MDI form: choosing drawing tools and their options,
' switching between moderator and participant ink, opening attendance and clock windows, and
' feeding prepared-notes pages into a live session. Most tool selectors call SetCurrentTool, check
' the matching ribbon button, and write the tool's name into the sbpTool status panel. Option
' setters push one value to up to three places: the active document's Inboxes, the StudentMargin,
' and the projector form. AdvanceAndImport drives the prepared-notes flow. It either steps the
' animation on the last imported page or passes the page at PreparedNotesIndex to
' AppendPageToSession, which records LastPanelImported for the next call. Several methods cast
' ActiveMdiChild to frmDocument without a check, so they expect a document window to be active.
Imports System.Xml
Imports Microsoft.Win32
Imports CPA
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Interop
Imports NordeDor.ElviLio.Commands
Imports NordeDor.Communication
Imports System.Windows.Forms.Integration
Imports System.Windows.Input
Imports System.Timers
Imports System.Drawing.Printing
Imports System.Printing
Imports System.Runtime.InteropServices
Imports System.Linq
Imports DevComponents.DotNetBar
Imports DevComponents.Editors

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Maps the clicked menu item to a highlighter width. "mnuSmallHighlighter" gives 15 pixels,
    ''' "mnuMediumHighlighter" gives 30, and any other name falls through to 45. The width goes to
    ''' the active document and the student margin, and to the projector view only while
    ''' isProjectorMode is True.
    ''' </summary>
    Private Sub setHighlightThick(ByVal sender As DevComponents.DotNetBar.ButtonItem)
        UpdatePreviewAnimation()

        If sender.GlobalName = "mnuSmallHighlighter" Then
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.PixelHighLighterThickness = 15
            StudentMargin.localTool.PixelHighLighterThickness = 15
            If isProjectorMode Then
                frmProjectorMode.Instance.Inboxes.localTool.PixelHighLighterThickness = 15
            End If
        ElseIf sender.GlobalName = "mnuMediumHighlighter" Then
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.PixelHighLighterThickness = 30
            StudentMargin.localTool.PixelHighLighterThickness = 30
            If isProjectorMode Then
                frmProjectorMode.Instance.Inboxes.localTool.PixelHighLighterThickness = 30
            End If
        Else
            CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.PixelHighLighterThickness = 45
            StudentMargin.localTool.PixelHighLighterThickness = 45
            If isProjectorMode Then
                frmProjectorMode.Instance.Inboxes.localTool.PixelHighLighterThickness = 45
            End If
        End If

        ' Each Checked flag is a plain name comparison, so exactly one of the three items is
        ' checked when the sender is one of them. A sender with any other name leaves all three
        ' unchecked even though 45 was applied above.
        mnuSmallHighlighter.Checked = sender.GlobalName = "mnuSmallHighlighter"
        mnuMediumHighlighter.Checked = sender.GlobalName = "mnuMediumHighlighter"
        mnuLargeHighlighter.Checked = sender.GlobalName = "mnuLargeHighlighter"

    End Sub

    ''' <summary>
    ''' Mirrors a thickness value onto the slider, setting both its position and its displayed text
    ''' so the two show the same number.
    ''' </summary>
    Private Sub thicknessChanged(ByVal theThick As Integer)
        sliderThickness.Value = theThick
        sliderThickness.Text = theThick.ToString()
    End Sub

    ''' <summary>
    ''' Opens the options dialog on its communication settings panel. The dialog's preview-panel
    ''' click is routed to this form's handler only while the modal dialog is open, and
    ''' RemoveHandler runs once ShowDialog returns.
    ''' </summary>
    Sub CommunicationSettings()
        Dim optionsForm = New frmNordeDorOptions(frmNordeDorOptions.ShowPanel.ComSettings)
        AddHandler optionsForm.mnuPreviewPanel.Click, AddressOf mnuPreviewPanel_Click
        optionsForm.ShowDialog()
        RemoveHandler optionsForm.mnuPreviewPanel.Click, AddressOf mnuPreviewPanel_Click
    End Sub

    ''' <summary>
    ''' Switches the active document between moderator and participant ink. The warning appears only
    ''' while bSeenUserTypeWarn is still False, and any sender other than mnuModerator is treated as
    ''' participant. The margin's user type is copied from the document after the document is set,
    ''' so both agree. EnableDocumentItems runs last, so the document's items reflect the new type.
    ''' </summary>
    Private Sub SwitchUsertypes(ByVal sender As ButtonItem)
        UpdatePreviewAnimation()
        If (bSeenUserTypeWarn = False) Then
            MessageBox.Show(Me, My.Resources.welleto.SwitchingInkWarning, My.Resources.Resources.Warning, MessageBoxButtons.OK)
            bSeenUserTypeWarn = True
        End If
        mnuModerator.Checked = (sender.GlobalName = mnuModerator.GlobalName)
        mnuParticipant.Checked = (sender.GlobalName = mnuParticipant.GlobalName)
        If sender.GlobalName = mnuModerator.GlobalName Then
            CType(Me.ActiveMdiChild, frmDocument).ObjectUserType = Enums.ObjectUserType.Moderator
        Else
            CType(Me.ActiveMdiChild, frmDocument).ObjectUserType = Enums.ObjectUserType.Participant
        End If
        StudentMargin.userType = CType(Me.ActiveMdiChild, frmDocument).ObjectUserType
        CType(Me.ActiveMdiChild, frmDocument).EnableDocumentItems()
    End Sub

    ''' <summary>
    ''' Maps a localized background name to a fixed GUID. Select Case compares against resource
    ''' strings, so matching follows the current resource language. The blank choice and any
    ''' unrecognized text both yield Guid.Empty, so unknown names end up the same as Blank.
    ''' </summary>
    Function GetPrivateNotesBGGuid(ByVal t As String) As System.Guid
        Select Case (t)
            Case My.Resources.welleto.Blank
                Return Guid.Empty
            Case My.Resources.welleto.LinedPaper
                Return New Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7")
            Case My.Resources.welleto.GraphPaper
                Return New Guid("5C9A4156-3F7F-417B-B37D-46E03E7EE188")
            Case Else
                Return Guid.Empty
        End Select
    End Function

    ''' <summary>
    ''' Any exception while setting the margin background is logged and not rethrown, so the menu
    ''' action never surfaces an error.
    ''' </summary>
    Sub SelectPrivateNotesBG(ByVal t As String)
        Try
            Instance.StudentMargin.dScroll.PrivateNotesBG = GetPrivateNotesBGGuid(t)
        Catch ex As System.Exception
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the change-password dialog modally with this form as its owner. The reference is
    ''' dropped once the dialog closes.
    ''' </summary>
    Sub ChangePassword()
        Dim f = New frmChangePassword(frmChangePasswordTypes.Normal)
        f.Owner = Me
        f.ShowDialog()
        f = Nothing
    End Sub

    ''' <summary>
    ''' Tool selectors share one shape. SetCurrentTool switches the active tool, the ribbon button
    ''' is checked, and the status bar text is built from the CurrentTool format string with the
    ''' tool's localized name.
    ''' </summary>
    Private Sub SelectPenTool()
        SetCurrentTool(toolType.PenTool)
        bPen.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Pen)
    End Sub

    ''' <summary>
    ''' Unlike the other selectors, this one applies the highlighter colour before SetCurrentTool.
    ''' The tool is therefore already carrying the chosen colour when it becomes current.
    ''' </summary>
    Private Sub SelectHighlighterTool(ByVal c As Color)
        UpdatePreviewAnimation()
        setHighlightColor(c)
        SetCurrentTool(toolType.HighlighterTool)
        bHighlighter.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Highlighter)
    End Sub

    Private Sub SelectCircleTool()
        SetCurrentTool(toolType.CircleTool)
        bCircle.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Circle)
    End Sub

    Private Sub SelectLineTool()
        SetCurrentTool(toolType.LineTool)
        bLine.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Line)
    End Sub

    Private Sub SelectStraightLineTool()
        SetCurrentTool(toolType.StraightLineTool)
        bStraightLine.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.StraightLine)
    End Sub

    ''' <summary>
    ''' Sets solid or dashed lines for the straight-line tool by comparing the item name with the
    ''' GlobalName of bSolid and bDashed. Any other name changes nothing. The early return also
    ''' covers having no active child, because TypeOf on Nothing is False.
    ''' </summary>
    Private Sub SelectStraightLineType(ByVal item As String)
        If Not TypeOf Me.ActiveMdiChild Is frmDocument Then
            Exit Sub
        End If

        Try
            Dim frmDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
            
            ' Set the current document's toolInstance and update checked states
            Select Case item
                Case bSolid.GlobalName
                    frmDoc.Inboxes.straightLineType = BaseBox.LineType.Solid
                    StudentMargin.straightLineType = BaseBox.LineType.Solid
                    ' Here the projector form is updated whenever its Instance exists, not only
                    ' when isProjectorMode is True as in the highlighter and eraser setters.
                    If frmProjectorMode.Instance IsNot Nothing Then
                        frmProjectorMode.Instance.Inboxes.straightLineType = BaseBox.LineType.Solid
                    End If
                    bSolid.Checked = True
                    bDashed.Checked = False

                    Exit Select
                Case bDashed.GlobalName
                    frmDoc.Inboxes.straightLineType = BaseBox.LineType.Dashed
                    StudentMargin.straightLineType = BaseBox.LineType.Dashed
                    If frmProjectorMode.Instance IsNot Nothing Then
                        frmProjectorMode.Instance.Inboxes.straightLineType = BaseBox.LineType.Dashed
                    End If
                    bSolid.Checked = False
                    bDashed.Checked = True
                    Exit Select
            End Select

        Catch x As Exception
            Log.WriteException(x)
        End Try
    End Sub

    Private Sub SelectRectangleTool()
        SetCurrentTool(toolType.RectangleTool)
        bRectangle.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Rectangle)
    End Sub

    Private Sub SelectArrowTool()
        SetCurrentTool(toolType.ArrowTool)
        bArrow.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Arrow)
    End Sub

    Private Sub SelectAnswerBoxTool()
        SetCurrentTool(toolType.AnswerBoxTool)
        bAnswerBox.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.AnswerBox)
    End Sub

    Private Sub SelectTableTool()
        SetCurrentTool(toolType.TableTool)
        bTable.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Table)
    End Sub

    Private Sub SelectEraserTool()
        SetCurrentTool(toolType.EraserTool)
        bEraser.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.Eraser)
    End Sub

    ''' <summary>
    ''' During a session, a SharedControl command is transmitted before switching to text mode. A
    ''' moderator sends one built from the user ID alone. A participant in a non-zero group sends
    ''' one that also carries the group number. A participant in group 0 sends nothing. Failures are
    ''' logged, so the tool switch below still happens.
    ''' </summary>
    Private Sub SelectTextModeTool()
        ' Turn off shared control if we are a participant setting this to text
        '  or turn off drawing items if we are a teacher setting this to text
        Try
            If ServerCon.InSession() Then
                If ServerCon.SessionDoc.ObjectUserType = Enums.ObjectUserType.Moderator Then
                    Dim sc As New SharedControl(ServerCon.User.strUserID)
                    ServerCon.SessionDoc.transmitCmd(sc)
                ElseIf Not ServerCon.SessionX.Group = 0 Then
                    ' The inner Try logs a failure on the group send. The outer one catches errors
                    ' from reading the session state itself.
                    Try
                        'Send group receivers to the command
                        Dim clnt = New SharedControl(ServerCon.User.strUserID, ServerCon.SessionX.Group)
                        ServerCon.SessionDoc.transmitCmd(clnt)
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        SetCurrentTool(toolType.TextModeTool)
        bTextMode.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.FullPanelText)
    End Sub

    ''' <summary>
    ''' Sets the eraser user type by button name, and names other than the two listed change
    ''' nothing. The active document is cast without a check, while StudentMargin is null-checked.
    ''' isProjectorMode decides whether the projector form also gets the value.
    ''' </summary>
    Private Sub SelectEraserType(ByVal item As String)
        Select Case item
            Case "bParticipantEraser"
                CType(Me.ActiveMdiChild, frmDocument).Inboxes.eraserUserType = Enums.ObjectUserType.Participant

                bParticipantEraser.Checked = True
                bModeratorEraser.Checked = False
                If isProjectorMode Then frmProjectorMode.Instance.Inboxes.eraserUserType = Enums.ObjectUserType.Participant
                If Not StudentMargin Is Nothing Then StudentMargin.eraserUserType = Enums.ObjectUserType.Participant

            Case "bModeratorEraser"
                CType(Me.ActiveMdiChild, frmDocument).Inboxes.eraserUserType = Enums.ObjectUserType.Moderator

                bParticipantEraser.Checked = False
                bModeratorEraser.Checked = True
                If isProjectorMode Then frmProjectorMode.Instance.Inboxes.eraserUserType = Enums.ObjectUserType.Moderator
                If Not StudentMargin Is Nothing Then StudentMargin.eraserUserType = Enums.ObjectUserType.Moderator
        End Select
    End Sub

    ''' <summary>
    ''' Follows the selector pattern but has no access modifier, so it is public. It reports itself
    ''' in the status bar as the text box tool.
    ''' </summary>
    Sub SelectRichTextTool()
        SetCurrentTool(toolType.RichTextTool)
        bRichText.Checked = True

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.TextBox)

    End Sub

    ''' <summary>
    ''' Picks lasso or box from the current state of bSelectionBox: unchecked means lasso, checked
    ''' means box. The last chosen selection shape is therefore carried by the button state.
    ''' </summary>
    Private Sub SelectSelectionTool()
        If bSelectionBox.Checked = False Then
            SelectSelectionLassoTool()
        Else
            SelectSelectionBoxTool()
        End If
    End Sub

    ''' <summary>
    ''' Sets the default selection shape on both the regular and authoring ribbons. True checks the
    ''' box buttons and unchecks the lasso buttons, and False does the reverse. Only check states
    ''' change here; the active tool is not switched.
    ''' </summary>
    Private Sub SelectDefaultSelectionTool(ByVal value As Boolean)
        bSelectionBox.Checked = value
        bSelectionBoxAuthoring.Checked = value
        bSelectionLasso.Checked = Not (value)
        bSelectionLassoAuthoring.Checked = Not (value)
    End Sub

    ''' <summary>
    ''' Lasso and box selectors keep both ribbons in step. setSelectionMode gets True for lasso and
    ''' False for box, followed by the matching tool type, and the parent bSelection buttons are
    ''' checked in either case.
    ''' </summary>
    Private Sub SelectSelectionLassoTool()
        UpdatePreviewAnimation()
        setSelectionMode(True)
        SetCurrentTool(toolType.SelectionTool)
        bSelection.Checked = True
        bSelectionAuthoring.Checked = True
        bSelectionLasso.Checked = True
        bSelectionLassoAuthoring.Checked = True
        bSelectionBox.Checked = False
        bSelectionBoxAuthoring.Checked = False

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.SelectionLasso)
    End Sub

    Private Sub SelectSelectionBoxTool()
        UpdatePreviewAnimation()
        setSelectionMode(False)
        SetCurrentTool(toolType.SelectionBox)
        bSelectionBox.Checked = True
        bSelectionBoxAuthoring.Checked = True
        bSelection.Checked = True
        bSelectionAuthoring.Checked = True
        bSelectionLasso.Checked = False
        bSelectionLassoAuthoring.Checked = False

        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.SelectionBox)
    End Sub

    ''' <summary>
    ''' Unlike the other selectors, errors here are logged instead of propagating. If building the
    ''' status text fails, the tool and its button have already been set. The label comes from a
    ''' different resource set than the rest.
    ''' </summary>
    Private Sub SelectGPCircleTool()
        Try
            SetCurrentTool(toolType.GPCircleTool)
            bGPCircle.Checked = True

            sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.eldemex.Pointer)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a server version number of at least 4020000; below that, an upgrade message is
    ''' shown. The window opens only for a session moderator or while a frmMonitor2 instance exists,
    ''' and otherwise nothing happens. An open attendance window is activated rather than
    ''' duplicated. New ones are docked as MDI children after DisableActiveChildItems is applied.
    ''' </summary>
    Private Sub showAttendance()
        UpdatePreviewAnimation()
        If ServerCon.Srv.ServerVersionNumber >= 4020000 Then
            If ((ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator) Or (Not frmMonitor2.Instance Is Nothing)) Then
                If (frmAttendanceSimple2.instance Is Nothing) Then
                    Dim f = New frmAttendanceSimple2()
                    f.Owner = Me
                    f.MdiParent = Me.Instance
                    f.Dock = DockStyle.Fill
                    DisableActiveChildItems(f)
                    f.Show()
                Else
                    frmAttendanceSimple2.instance.Activate()
                End If
            End If
        Else
            System.Windows.Forms.MessageBox.Show(My.Resources.welleto.FunctionalityNotSupportedUpgrade, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same permission test as showAttendance but has no server version check. A new
    ''' attendance form is created just to print and is closed unshown if QuickPrint returns True.
    ''' Otherwise the permission is tested again and, if it still holds, the form is shown. An
    ''' existing window prints directly, and its result is ignored.
    ''' </summary>
    Private Sub PrintAttendance()
        UpdatePreviewAnimation()
        If ((ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator) Or (Not frmMonitor2.Instance Is Nothing)) Then
            If (frmAttendanceSimple2.instance Is Nothing) Then
                Dim f = New frmAttendanceSimple2()
                f.Owner = Me
                f.MdiParent = Me.Instance
                f.Dock = DockStyle.Fill
                DisableActiveChildItems(f)
                If f.QuickPrint() Then
                    f.Close()
                Else
                    If ((ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator) Or (Not frmMonitor2.Instance Is Nothing)) Then
                        f.Show()
                    End If
                End If
            Else
                frmAttendanceSimple2.instance.QuickPrint()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors PrintAttendance, with QuickSave in place of QuickPrint and the same close-or-show
    ''' handling of its result.
    ''' </summary>
    Private Sub SaveAttendance()
        UpdatePreviewAnimation()
        If ((ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator) Or (Not frmMonitor2.Instance Is Nothing)) Then
            If (frmAttendanceSimple2.instance Is Nothing) Then
                Dim f = New frmAttendanceSimple2()
                f.Owner = Me
                f.MdiParent = Me.Instance
                f.Dock = DockStyle.Fill
                DisableActiveChildItems(f)
                If f.QuickSave() Then
                    f.Close()
                Else
                    If ((ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator) Or (Not frmMonitor2.Instance Is Nothing)) Then
                        f.Show()
                    End If
                End If
            Else
                frmAttendanceSimple2.instance.QuickSave()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a single clock window, shown non-modally with Me.Instance as owner. Later calls only
    ''' activate the open one.
    ''' </summary>
    Private Sub ShowClock()
        UpdatePreviewAnimation()
        If (frmClock.instance Is Nothing) Then
            Dim f = New frmClock()
            f.Show(Me.Instance)
        Else
            frmClock.instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh clock on every call and shows it modally without an owner. It does not use
    ''' the instance check from ShowClock.
    ''' </summary>
    Private Sub ShowTimerDialog()
        Dim f = New frmClock()
        f.ShowDialog()
    End Sub


    ''' <summary>
    ''' Adds a page to the session notebook and sends it to participants. This runs only when a
    ''' session document exists, this user is its moderator, and the page is not Nothing; otherwise
    ''' the first failing condition is logged. Any pending animation on the previously imported page
    ''' is completed first. The session document is activated if another window is in front.
    ''' </summary>
    Friend Sub AppendPageToSession(ByVal pg As Page)
        Dim doc = ServerCon.SessionDoc
        Try
            ' Guard for BUG-04204
            If (doc IsNot Nothing) AndAlso (doc.Moderator = True) AndAlso (pg IsNot Nothing) Then
                'Need to finish the animation on last page
                If Not LastPanelImported Is Nothing Then
                    doc.AdvanceAllAnimations(LastPanelImported)
                End If

                If Not Me.ActiveMdiChild Is doc Then
                    ActivateSessionDoc()
                End If

                ' One copy is transmitted, the other is added to the doc
                Dim origPg As Page = pg.Copy
                Dim newPg As Page = pg.Copy
                ' Both copies get the same new UID, so the transmitted page and the local page can
                ' be matched. Only the local copy is marked dirty. The caller's pg is only read,
                ' later for its margin.
                origPg.UID = System.Guid.NewGuid().ToString
                newPg.UID = origPg.UID
                newPg.IsDirty = True

                ' Both copies are filtered the same way, and the preference decides whether
                ' private ink survives the import.
                RemoveUnwantedObjectsFromPage(origPg, ServerCon.Preferences.AllowPrivateInkImport)
                RemoveUnwantedObjectsFromPage(newPg, ServerCon.Preferences.AllowPrivateInkImport)

                ' dont want to send foot notes with first panel
                origPg.FootNotes = Nothing

                ' dont want to send margin things with first panel
                origPg.margin = Nothing

                ' A notebook that is untouched, or holds only the audio-start item, is filled at
                ' position 1 instead of appended. In the audio-start case, the first item of page
                ' 1 is inserted at index 0 in both copies, so the new page 1 still carries it. The
                ' page is transmitted with position 1 and queued for imaging as page 1.
                If doc.Inboxes.dScroll.isVirginNotebook Or doc.Inboxes.dScroll.onlyContainsAudioStart Then
                    If doc.Inboxes.dScroll.onlyContainsAudioStart Then
                        origPg.iList.Insert(0, doc.Inboxes.dScroll.Book.GetPages(1).iList(0))
                        newPg.iList.Insert(0, doc.Inboxes.dScroll.Book.GetPages(1).iList(0))
                    End If
                    ' dont have any initial pages
                    doc.transmitObj(origPg, 1)
                    doc.Inboxes.dScroll.PastePage(newPg, 1, True)
                    doc.Inboxes.dScroll.refresh()
                    ImageCache.AddPageToQueue(doc.Inboxes.dScroll.Book.GetPages(1), 1, doc.MyFilmStrip.ID, doc.Tag, Not doc.Inboxes.dScroll.InSession)

                    If isProjectorMode Then
                        frmProjectorMode.Instance.redraw()
                    End If

                Else
                    ' Otherwise the page is sent with position 0 and appended at the end. The
                    ' filmstrip entry uses the new page count, auto-synchronizing stops, and the
                    ' view jumps to the last page. For example, a 5-page notebook gains page 6 and
                    ' shows page 6.
                    doc.transmitObj(origPg, 0)

                    doc.Inboxes.dScroll.AddPage(newPg)
                    doc.MyFilmStrip.addImage(newPg.UniqueID, "", doc.Inboxes.dScroll.PageCount, True)
                    AutoSynchTimer.Stop()
                    doc.bSynchronizing = False
                    doc.Inboxes.dScroll.JumpToPanel(doc.Inboxes.dScroll.PageCount)
                End If

                ' need to record for next time we try to advance
                LastPanelImported = doc.Inboxes.dScroll.CurrentPage

                ' The margin comes from the caller's page, not from origPg, whose margin was
                ' cleared before transmitting. A copy of it is given to the student margin.
                If Not pg.margin Is Nothing Then
                    StudentMargin.dScroll.Margin = pg.margin.Copy
                End If
            Else
                If doc Is Nothing Then
                    Log.WriteError("Request to AppendPageToSession failed: No Session Notebook exists.")
                ElseIf Not doc.Moderator Then
                    Log.WriteError("Insufficient permissions to AppendPageToSession: only a Session Moderator can append to the Session notebook.")
                ElseIf pg Is Nothing Then
                    Log.WriteError("Request to AppendPageToSession failed: Page cannot be nothing")
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

  ''' <summary>
  ''' Each call either steps the animation on the last imported page or imports the next prepared
  ''' page. While LastPanelHasAnimation is True, the view first returns to that page if the user
  ''' moved away, and the animation then advances. Once the animation ends, the prepared-notes
  ''' filmstrip moves on; without that filmstrip, the vertical scroll's buttons are updated instead.
  ''' The wait cursor is restored in Finally on every path.
  ''' </summary>
  Public Sub AdvanceAndImport()
    Try
      Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
      Dim doc = ServerCon.SessionDoc

      If Not doc Is Nothing Then
        If LastPanelHasAnimation Then
          ' advance the current animated page
          '   This is nice because it not only acts like an animation step but
          '   it shows the kid how animation works
          If doc.Inboxes.dScroll.CurrentPage.UniqueID <> LastPanelImported.UniqueID Then
            'Determine current page index, and jump to the next one.
            'This logic resolves a bug in which pages in the teacher scroll are reset 
            'to the original page after adding a prepared page.
            Dim index = doc.Inboxes.dScroll.Book.NBData.IndexOf(LastPanelImported)
            ' IndexOf is zero-based, while JumpToPanel is called with PageCount elsewhere, so
            ' panels count from 1. A page at list position 3 is therefore panel 4.
            doc.Inboxes.dScroll.JumpToPanel(index + 1)
          End If
          doc.AdvanceAnimation()
          If Not LastPanelHasAnimation Then
            If doc.PreparedNotesFilmstrip IsNot Nothing Then
              doc.PreparedNotesFilmstrip.MoveNext()
            Else
              doc.d_VerticalScroll.NextAnimationEnabled = False
              doc.d_VerticalScroll.AppendPreparedEnabled = boolPreparedNotes
            End If
          End If
        Else
          If boolPreparedNotes Then
            ' Grab the next panel off the prepared notes and add it to the doc
            If PreparedNotesIndex <= nbPreparedNotes.Count Then
              ' PreparedNotesIndex counts from 1 and is compared with Count using <=. With 10
              ' prepared pages, calls import pages 1 through 10, and the next call shows the
              ' no-more-panels message.
              AppendPageToSession(nbPreparedNotes.GetPages(PreparedNotesIndex))
              ' LastPanelHasAnimation now describes the page just appended. An animated page is
              ' added to the filmstrip without moving, because later calls step it first. A static
              ' page moves the filmstrip on at once.
              If LastPanelHasAnimation AndAlso doc.PreparedNotesFilmstrip IsNot Nothing Then
                doc.PreparedNotesFilmstrip.AddWithoutMoving()
              ElseIf doc.PreparedNotesFilmstrip IsNot Nothing Then
                doc.PreparedNotesFilmstrip.MoveNext()
              End If

              PreparedNotesIndex += 1
            Else
              MessageBox.Show(Me, My.Resources.welleto.NoMorePreparedPanels, My.Resources.Resources.Warning)
              SetMenusAndToolbarState()
            End If
          Else
            MessageBox.Show(Me, My.Resources.welleto.NoPreparedNotebookSelected, My.Resources.Resources.Warning)
            Log.WriteError("Advance and import attempted when no prepared notebook was selected")
          End If
        End If
      Else
        ' Reached when there is no session document. No import happens, and the attempt is logged.
        MessageBox.Show(Me, My.Resources.welleto.CannotAddPreparedPanels, My.Resources.Resources.Warning)
        Log.WriteError("Advance and Import attempted when not in Session")
      End If
    Catch ex As Exception
      Log.WriteException(ex)
    Finally
      Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Try
  End Sub

End Class

' Handles the main MDI window's autosave and recovery of notebooks, and keeps ribbon tabs and
' buttons in step with the active document and the StudentMargin control. DoAutoSave writes a copy
' of each modified, open frmDocument notebook into the folder named by GetAutoSaveLocation(name,
' guid). RecoverAutoSaves reads ".dyz" files back from the folder named by GetAutoSaveLocation
' with empty arguments, opens each one as a new unsaved document and deletes the file. The
' InAutoSave flag, LastPanelImported and PreparedNotesIndex, and the ServerCon session state are
' shared with the rest of the class. StudentMargin events recompute which insert, text, poll and
' browser items are enabled from canInsert, InReplay and the session and moderator state.
#Region "Common Namespace Imports"

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.IO.File
Imports System.IO
Imports System.Reflection

Imports NordeDor.Common
Imports NordeDor.Common.DataObjects
Imports NordeDor.Audio
Imports NordeDor.Audio.AudioControl

Imports System.Windows
Imports NordeDor.ElviLio.Overrides
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Commands

#End Region

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Autosave"

    ''' <summary>
    ''' Each readable ".dyz" file becomes a new frmDocument and is deleted. With isSubmissionOnly,
    ''' only paths containing "Retrieved" are taken. A missing folder is created and nothing is
    ''' recovered. An exception ends the whole scan and is logged.
    ''' </summary>
    Private Sub RecoverAutoSaves(Optional isSubmissionOnly As Boolean = False)
        Try
            Dim path = GetAutoSaveLocation(String.Empty, Guid.Empty)


            If Directory.Exists(path) Then
                For Each file In Directory.GetFiles(path)
                    If file.EndsWith(".dyz") Then
                        If isSubmissionOnly AndAlso Not file.Contains("Retrieved") Then
                            Continue For
                        End If
                        NordeDor.Common.Log.WriteFormatted("AutoRecovery", file)
                        Dim nb = New NoteBook(True, False, file, System.Windows.Forms.Application.ProductVersion, Guid.Empty, False)
                        If nb IsNot Nothing AndAlso nb.RetCode = 0 Then
                            ' Cuts the last 40 characters, the 4-character ".dyz" plus 36 before
                            ' it, then adds ".dyz" back. For example, "C:\a\Notes" followed by 36
                            ' characters and ".dyz" becomes "C:\a\Notes.dyz" before TrimFileName.
                            ' A path shorter than 40 characters makes Substring throw, which stops
                            ' the scan through the outer handler.
                            Dim newName = NoteBook.TrimFileName(file.Substring(0, file.Length - 40) & ".dyz")
                            ' Drops the session marker so the recovered window title does not
                            ' present it as a session.
                            If newName.Contains(My.Resources.SessionWithParens) Then
                                newName = newName.Replace(My.Resources.SessionWithParens, "")
                            End If
                            ' The recovered notebook is flagged as changed and has no file path,
                            ' so it is treated as a new, unsaved book.
                            nb.isModified = True
                            nb.fileName = Nothing
                            Dim recoveredDoc As New frmDocument(newName, Nothing, String.Empty, CUserType.utTeacher, nb)
                            nb.hasBeenSaved = False
                            ' The autosave file is removed only after the document window has been
                            ' built from it.
                            System.IO.File.Delete(file)

                            ' fileName is cleared again after the document is built, so any path
                            ' it holds at this point is dropped.
                            nb.fileName = Nothing

                        ElseIf nb IsNot Nothing Then
                            ' A notebook that failed to load (RetCode not 0) is disposed and its
                            ' file is left in place, so the next recovery tries it again.
                            nb.Dispose()
                        End If
                    End If

                Next

            Else
                System.IO.Directory.CreateDirectory(path)

            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only notebooks with isModified set and whose window is not closing are written. Each is
    ''' saved through the object returned by Copy(), not the live Book, and the Using block disposes
    ''' that object.
    ''' </summary>
    Public Sub DoAutoSave(state As Object)
        Try
            ' InAutoSave stops a second run from starting while one is in progress. It is set back
            ' to False at the end of this block, or in the handler below if the block throws.
            If Not InAutoSave Then
                InAutoSave = True
                NordeDor.Common.Log.WriteFormatted("Beginning Auto Save", String.Empty)
                Dim path = GetAutoSaveLocation(String.Empty, Guid.Empty)

                If Not System.IO.Directory.Exists(path) Then
                    System.IO.Directory.CreateDirectory(path)
                End If
                ' Each document has its own Try, so one failing save (for example a Tag that is
                ' not a Guid, which makes the CType below throw) is logged and the loop goes on to
                ' the next window.
                For Each child In Instance.MdiChildren().OfType(Of frmDocument)()
                    Try
                        If child.Inboxes.dScroll.Book.isModified AndAlso Not child.IsClosing Then
                            Using nb As NoteBook = child.Inboxes.dScroll.Book.Copy()
                                Dim oldname = child.Text
                                ' The session marker is stripped from the title only while the
                                ' document is in a session, so the autosave name matches the plain
                                ' notebook name.
                                If child.Inboxes.dScroll.InSession Then
                                    oldname = oldname.Replace(My.Resources.SessionWithParens, "")
                                End If
                                Dim oldLoc = child.Inboxes.dScroll.Book.fileName
                                Dim hasBeenSaved = child.Inboxes.dScroll.Book.hasBeenSaved
                                NordeDor.Common.Log.WriteFormatted("Auto Save", String.Format("Saving... Name:{0} Guid:{1} oldLoc:{2} hasBeenSaved:{3}", oldname, CType(child.Tag, Guid), oldLoc, hasBeenSaved))

                                ' The target path comes from the window title and the Guid stored
                                ' in the child's Tag.
                                nb.Save(GetAutoSaveLocation(oldname, CType(child.Tag, Guid)))

                            End Using
                        End If
                    Catch ex As Exception
                        NordeDor.Common.Log.WriteException(ex)
                    End Try
                Next
                NordeDor.Common.Log.WriteFormatted("Ending Auto Save", String.Empty)
                InAutoSave = False
            End If
        Catch ex As Exception
            InAutoSave = False
            Log.WriteException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Public entry point that forwards to FilmStrip_ChangedDock.
    ''' </summary>
    Public Sub UpdateFilmstripDock(ByRef doc As frmDocument)
        FilmStrip_ChangedDock(doc)
    End Sub

    ''' <summary>
    ''' Works on the active MDI child when it is a frmDocument. The prepared-notes filmstrip is
    ''' switched to track the current panel only while a session document exists. Errors are logged
    ''' and also shown to the user.
    ''' </summary>
    Private Sub FilmStrip_ChangedDock(ByRef doc As frmDocument)
        Try
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                With CType(Me.ActiveMdiChild, frmDocument)
                    If ((.MyFilmStrip IsNot Nothing)) Then
                        .MyFilmStrip.ForceRedraw()
                    End If
                    If ((.PreparedNotesFilmstrip IsNot Nothing) AndAlso ServerCon.SessionDoc IsNot Nothing) Then
                        .PreparedNotesFilmstrip.scrolling = FilmStrip50.ScrollDirection.sdTrackCurrent
                        .PreparedNotesFilmstrip.ForceRedraw()
                    End If
                End With
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, My.Resources.ErrorMsg)
        End Try

    End Sub

    ''' <summary>
    ''' If the last imported panel had animations, every animation in the session is advanced past
    ''' it before the import moves on. The last panel is then forgotten, the index is set to pg and
    ''' AdvanceAndImport imports from there.
    ''' </summary>
    Public Sub InsertFromPreparedFilmstrip(pg As Integer)
        If LastPanelHasAnimation Then
            Dim currentSession = ServerCon.SessionDoc
            If currentSession IsNot Nothing Then
                currentSession.AdvanceAllAnimations(LastPanelImported)
            Else
                Log.WriteError("InsertFromPreparedFilmstrip called when there was no session")
            End If
        End If
        m_LastPanelImported = Nothing
        PreparedNotesIndex = pg
        AdvanceAndImport()
    End Sub

    ''' <summary>
    ''' Does the same animation finishing and index change as InsertFromPreparedFilmstrip, but
    ''' imports nothing.
    ''' </summary>
    Public Sub SetPreparedNotesIndex(pg As Integer)
        'We are now overriding prepared notes and lets the teacher or moderator go freely all over the place
        If LastPanelHasAnimation Then
            Dim currentSession = ServerCon.SessionDoc
            If currentSession IsNot Nothing Then
                currentSession.AdvanceAllAnimations(LastPanelImported)
            Else
                Log.WriteError("InsertFromPreparedFilmstrip called when there was no session")
            End If
        End If
        LastPanelImported = Nothing
        PreparedNotesIndex = pg
    End Sub

    ''' <summary>
    ''' Walks the MDI children and handles only the first one that matches. It is either the session
    ''' document whose prepared-notes filmstrip has ID fsGUID, or a document whose own filmstrip has
    ''' that ID. pID must parse as a Guid, or New Guid throws and the exception is logged.
    ''' </summary>
    Public Sub AddOrUpdateFilmstripImage(imagePath As String, fsGUID As Guid, pID As String, pNum As Integer)
        Try
            Dim i As Integer = 0

            For i = 0 To Me.MdiChildren.Length - 1
                If TypeOf (Me.MdiChildren(i)) Is frmDocument Then
                    Dim child As frmDocument = Me.MdiChildren(i)
                    If ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc Is child AndAlso child.PreparedNotesFilmstrip IsNot Nothing AndAlso child.PreparedNotesFilmstrip.ID = fsGUID Then
                        child.PreparedNotesFilmstrip.addImage(New Guid(pID), imagePath, pNum, False)
                        ' Prepared-note images are dequeued under a key made of the empty Guid's
                        ' text plus pID. Own-filmstrip images use the document Tag's text instead.
                        imageCache.ClearPageFromImageQueue(Guid.Empty.ToString + pID)
                        ' Reaching the last cell marks the filmstrip complete. For example, with
                        ' 12 cells, pNum 12 sets the status text.
                        If pNum = child.PreparedNotesFilmstrip.MyFilmCells.Count() Then
                            Instance.sbpSave.Text = My.Resources.welleto.FilmstripComplete
                        End If
                        Exit Sub
                    ElseIf child.MyFilmStrip.ID = fsGUID Then
                        For Each pg In child.Inboxes.dScroll.Book.GetPages()
                            If pg.UID = pID Then
                                ' Passes False when pNum is within the existing cells and True
                                ' past them. For example, with 5 cells, pNum 6 passes True.
                                If pNum <= child.MyFilmStrip.MyFilmCells.Count() Then
                                    child.MyFilmStrip.addImage(New Guid(pID), imagePath, pNum, False)
                                Else
                                    child.MyFilmStrip.addImage(New Guid(pID), imagePath, pNum, True)
                                End If

                                ' When the filmstrip holds a single control after the add, panel 1
                                ' is made current.
                                If child.MyFilmStrip.Controls.Count = 1 Then
                                    child.MyFilmStrip.SetCurrentPanel(1)
                                End If
                                imageCache.ClearPageFromImageQueue(child.Tag.ToString + pID)
                                Exit Sub
                            End If
                        Next
                        Exit Sub

                    End If
                End If

            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passing False disables every browser button and hides the tab. With True, enabling needs an
    ''' active frmDocument.
    ''' </summary>
    Public Sub Enabled_WebBrowser(Optional ByVal forcedValue As Boolean = True)
        Dim enabledValue = False
        Dim addressValue = False
        If forcedValue And TypeOf Me.ActiveMdiChild Is frmDocument Then 'cant be set true if no mdi is active.
            With CType(Me.ActiveMdiChild, frmDocument)
                Dim browserOpen = StudentMargin.isBrowserShown Or .Inboxes.isBrowserShown
                ' Enabled needs three things: a browser shown in the margin or the inbox, a
                ' moderator document, and not being in a session where the session document is not
                ' the moderator's and participant browsing is off. "And" binds tighter than
                ' "AndAlso", so the first two are combined before the session test.
                enabledValue = browserOpen And .Moderator _
                AndAlso Not (ServerCon.InSession AndAlso (Not ServerCon.SessionDoc.Moderator And Not ServerCon.ParticipantBrowsing))
                addressValue = String.IsNullOrEmpty(.Inboxes.BrowseContent)
            End With
        Else
            'forcedValue must be false.
            enabledValue = False
        End If
        bNewWebPage.Enabled = enabledValue
        bCaptureWebPage.Enabled = enabledValue
        'Must Have both to enable.
        bCommitWebPage.Enabled = enabledValue And addressValue
        bBackWebPage.Enabled = enabledValue And addressValue

        If (enabledValue) Then
            rtabBrowser.Visible = True
            ' Only a session moderator's toggle mirrors ParticipantBrowsing.
            If ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator Then
                btnPartBrowsing.Checked = ServerCon.ParticipantBrowsing
            End If
        Else
            Me.HideContextualTab(rtabBrowser)
        End If


        ' Layout is recalculated after a contextual tab is shown or hidden.
        RibbonControl1.RecalcLayout()
    End Sub

#Region "EmbeddedPolls"

    Private Sub mnuEditEmbeddedPoll_Click(sender As Object, e As EventArgs) Handles btnEditEmbeddedPoll.Click

        ' In projector mode the poll is edited through the projector form's inboxes. Otherwise the
        ' button's global command name goes through the general command dispatcher.
        If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then
            frmProjectorMode.Inboxes.editSelectedPoll()
        Else

            doExecuteCommand(btnEditEmbeddedPoll.GlobalName)
        End If
    End Sub

    ''' <summary>
    ''' cancelled is only ever set to True here, so on OK it keeps the value the caller passed in.
    ''' </summary>
    Private Sub StudentMarginEmbeddedPoll_Edit(ByRef d As NordeDor.ElviLio.DPoll, ByRef cancelled As Boolean)
        Dim frmPoll = New frmInsertPoll
        frmPoll.EmbeddedPoll_Edit(d)
        If frmPoll.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            cancelled = True
        Else
            ' The edited poll is handed back through the ByRef d unless the dialog was cancelled.
            d = frmPoll.Poll
        End If
        frmPoll.Dispose()
    End Sub

    ''' <summary>
    ''' The margin's EditPollRequested handler is added when the bar is shown, and removed when it
    ''' is hidden, and only while private notes own the inbox. The color button is set in both
    ''' cases.
    ''' </summary>
    Public Sub Enable_EmbeddedPollbar(showBar As Boolean, color As Color, fontSize As Integer)
        btnPollFontSize.Enabled = showBar

        If showBar Then
            If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
                AddHandler StudentMargin.EditPollRequested, AddressOf StudentMarginEmbeddedPoll_Edit
            End If
            rtabEmbeddedPollEditing.Visible = True

            For Each comboItem As DevComponents.Editors.ComboItem In btnPollFontSize.Items
                If fontSize.ToString() = comboItem.ToString() Then
                    ' NordeDorClickIgnore is True only while SelectedItem is set from code. A
                    ' fontSize with no matching item text leaves the selection as it was. For
                    ' example, 14 matches the item "14".
                    btnPollFontSize.NordeDorClickIgnore = True
                    btnPollFontSize.SelectedItem = comboItem
                    btnPollFontSize.NordeDorClickIgnore = False
                End If
            Next

        Else
            Me.HideContextualTab(rtabEmbeddedPollEditing)

            If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
                RemoveHandler StudentMargin.EditPollRequested, AddressOf StudentMarginEmbeddedPoll_Edit
            End If

        End If
        SetColorButton(color)
        ' The tab is selected only after it is visible and its color and font state are set.
        If showBar Then
            rtabEmbeddedPollEditing.Checked = True
        End If
        Me.RibbonControl1.RecalcLayout()
    End Sub

#End Region

    Public Sub Enable_Textbar(ByVal showItem As Boolean, ByVal showTab As Boolean)
        'Show item is if the bar shows at all (ribbon bars are context sensitive)
        'Show Tab is if we expand to your MSN setting.

        bLeftJustify.Enabled = showItem
        bCenterJustify.Enabled = showItem
        bRightJustify.Enabled = showItem

        bBold.Enabled = showItem
        bItalic.Enabled = showItem
        bUnderline.Enabled = showItem

        bFontFamily.Enabled = showItem
        bFontSize.Enabled = showItem

        bStdBullet.Enabled = showItem
        bNumberedList.Enabled = showItem

        bLineSpacing.Enabled = showItem

        bIndent.Enabled = showItem
        bOutdent.Enabled = showItem

        btnExitTextMode.Enabled = showItem

        ' Hiding the text tab also clears the bullet and numbered-list toggles.
        If showItem Then
            rtabTextEditing.Visible = True
        Else
            Me.HideContextualTab(rtabTextEditing)

            'Make sure both of these turn off once gone.
            bNumberedList.Checked = False
            bStdBullet.Checked = False

        End If

        ' showTab only ever selects the tab. False leaves the current selection as it is.
        If showTab Then
            rtabTextEditing.Checked = True
        End If

        RibbonControl1.RecalcLayout()
    End Sub

#Region "Studentmargin Events"

    Private Sub StudentMargin_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles StudentMargin.GotFocus
        Try

            ' While the margin has focus, the insert items follow its canInsert. Insert-background
            ' stays off, and polls can be inserted only when private notes own the inbox.
            If StudentMargin IsNot Nothing Then
                mnuInsertLink.Enabled = StudentMargin.canInsert
                mnuInsertImage.Enabled = StudentMargin.canInsert
                mnuInsertBackground.Enabled = False
                bPalette.Enabled = StudentMargin.canInsert
                mnuInsertScreenGrab.Enabled = StudentMargin.canInsert

                btnInsertEmbeddedPoll.Enabled = (WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes)

            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Focus returning to the document restores the items from its inbox. For example, a
    ''' non-moderator in a session who can insert gets link and image enabled, but background and
    ''' poll disabled. In replay, both background and poll are off.
    ''' </summary>
    Private Sub StudentMargin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles StudentMargin.LostFocus
        If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
            Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
            If activeDoc IsNot Nothing Then
                Dim canInsert = activeDoc.Inboxes.canInsert
                Dim insertBackground = canInsert AndAlso (Not activeDoc.Inboxes.dScroll.InSession Or activeDoc.Moderator)

                mnuInsertLink.Enabled = canInsert
                mnuInsertImage.Enabled = canInsert
                bPalette.Enabled = canInsert
                mnuInsertScreenGrab.Enabled = canInsert

                mnuInsertBackground.Enabled = Not InReplay And insertBackground
                btnInsertEmbeddedPoll.Enabled = (Not InReplay) AndAlso canInsert AndAlso Not activeDoc.Inboxes.dScroll.InSession

            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the margin's current text formatting to the ribbon buttons. Errors are logged.
    ''' </summary>
    Private Sub StudentMargin_RichTextFontChanged(ByVal ftFamily As String, ByVal c As System.Drawing.Color, ByVal isBold As Boolean, ByVal isItalic As Boolean, ByVal isUnderline As Boolean, ByVal ftSize As Single, ByVal jStyle As Integer, ByVal bulletStyle As Integer, ByVal lineNumbering As Integer) Handles StudentMargin.RichTextFontChanged
        Try
            UpdateTextEditingButtons(ftFamily, c, isBold, isItalic, isUnderline, ftSize, jStyle, bulletStyle, lineNumbering)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub StudentMargin_SetTextBarVisible(ByVal toggle As Boolean, ByVal showTab As Boolean) Handles StudentMargin.SetTextBarVisible
        ' The request is ignored unless the margin is visible, the form is not being disposed and
        ' a document window is active.
        If StudentMargin.Visibility = System.Windows.Visibility.Visible And Not Me.Disposing And TypeOf (Me.ActiveMdiChild) Is frmDocument Then
            Enable_Textbar(toggle, showTab)
        End If
    End Sub

    Private Sub StudentMargin_LostNode() Handles StudentMargin.LostNode
        ' Losing the node forces the client offline with this code.
        ForcedOffline(900000102)
    End Sub

    ''' <summary>
    ''' Update the button state on the ribbon bar when the tool changes. This will usually only be used when we are
    ''' either undoing something where the previous canvas item was a selected tool, or if we are selecting everything on the board CTRL-A
    ''' </summary>
    ''' <param name="newTool">The value of the new tool.</param>
    ''' <remarks></remarks>
    ''' 

    Private Sub StudentMargin_ToolChanged(newTool As ElviLio.Controls.toolType, setValues As Boolean) Handles StudentMargin.ToolChanged
        ' The ribbon is updated only for undo, select-all, or when setValues is True. Ordinary
        ' tool changes leave it as it is.
        If StudentMargin.undoing Or StudentMargin.selectingAll Or setValues Then

            Log.WriteFormatted("Changing to tool from inversion", newTool.ToString())
            ' When the margin's current tool is the pointer, its activePointer flag is cleared
            ' before the ribbon is updated.
            If StudentMargin.localTool.currentTool = ElviLio.Controls.toolType.PointerTool Then
                Dim p = New ElviLio.Commands.Pointer(New ElviLio.DPoint(), _
                                           StudentMargin.localTool.LastPanelPointered, 1, _
                                           CInt(StudentMargin.Width), _
                                           CInt(StudentMargin.Height))
                StudentMargin.localTool.activePointer = False
            End If
            ' All tool buttons are cleared first so that at most one stays checked. A tool not
            ' listed below leaves none checked.
            ResetSelectedToolsInRibbon()

            Select Case newTool
                Case ElviLio.Controls.toolType.AnswerBoxTool
                    bAnswerBox.Checked = True
                Case ElviLio.Controls.toolType.ArrowTool
                    bArrow.Checked = True
                Case ElviLio.Controls.toolType.CircleTool
                    bCircle.Checked = True
                Case ElviLio.Controls.toolType.EraserTool
                    bEraser.Checked = True
                Case ElviLio.Controls.toolType.HighlighterTool
                    bHighlighter.Checked = True
                Case ElviLio.Controls.toolType.LineTool
                    bLine.Checked = True
                Case ElviLio.Controls.toolType.PaletteTool
                    bPalette.Checked = True
                Case ElviLio.Controls.toolType.PenTool
                    bPen.Checked = True
                Case ElviLio.Controls.toolType.RectangleTool
                    bRectangle.Checked = True
                Case ElviLio.Controls.toolType.RichTextTool
                    bRichText.Checked = True
                Case ElviLio.Controls.toolType.StraightLineTool
                    bStraightLine.Checked = True
                Case ElviLio.Controls.toolType.TableTool
                    bTable.Checked = True
                Case ElviLio.Controls.toolType.SelectionTool
                    bSelection.Checked = True
                Case ElviLio.Controls.toolType.TextModeTool
                    bTextMode.Checked = True
            End Select
        End If
    End Sub
    Private Sub StudentMargin_RequestDefaultPrivateNotesBackgroundPreferenceChange(ByVal bgString As String) Handles StudentMargin.RequestDefaultPrivateNotesBackgroundPreferenceChange
        'Note that we don't update the teacher margin background preference!
        'MdiNordedor doesn't know about the teacher margin background,
        'which is considered a classroom default, not something a teacher can
        'specify, so it should only be set via classroom properties.
        If ServerCon.Preferences Is Nothing Then
            ' A missing preference object is created so the background can be stored on it.
            ServerCon.Preferences = New UserPreferences()
        End If
        ServerCon.Preferences.PrivateNotesBackground = bgString
    End Sub
    Private Sub StudentMargin_Modified() Handles StudentMargin.Modified
        If Me.ActiveMdiChild IsNot Nothing Then
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                ' Setting isModified is what makes DoAutoSave include this notebook in its next
                ' pass.
                CType(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.Book.isModified = True
                Instance.sbpSave.Text = My.Resources.Modified
                Instance.sbpSave.Tooltip = My.Resources.ModifiedTooltip
            End If
        End If
    End Sub
    Private Sub StudentMargin_editLabel(ByVal sAddress As String, ByVal sAlias As String, ByVal theColor As System.Drawing.Color, ByVal bUseToolTip As Boolean, gTagID As Guid) Handles StudentMargin.editLabel
        ' The link counts as using the default color when the current color equals Color.Blue.
        Dim frmHyperLink As New frmSelectLink(sAddress, sAlias, If(theColor.Equals(Color.Blue), True, False), bUseToolTip)
        frmHyperLink.Owner = Instance
        If frmHyperLink.ShowDialog() = DialogResult.OK Then
            ' After OK, the color is Blue when the default color is chosen, or else the margin's
            ' current drawing color. The edit is applied to the tag identified by gTagID.
            Dim sColor As Color = If(frmSelectLink.DefaultColor, Color.Blue, StudentMargin.localTool.drawingColor)
            Dim sLink As String = frmSelectLink.sLink
            Dim sMyAlias As String = frmSelectLink.sAlias
            Dim bToolTip As Boolean = frmSelectLink.UseTooltip
            StudentMargin.applyLinkEdit(sLink, sMyAlias, sColor, bToolTip, gTagID)
        End If
        frmHyperLink.Dispose()
    End Sub
    Private Sub StudentMargin_WebPanelVisibleChanged(ByVal isVisible As Boolean, ByVal isTag As Boolean, ByVal ptLocation As System.Windows.Point) Handles StudentMargin.WebPanelVisibleChanged
        ' Acts only while the margin is active. It refreshes the browser buttons and recomputes
        ' the insert items for the active document.
        If StudentMargin.Active() Then
            'Mdm can be active if a tag in the classroom is instructor browsing.
            With Instance
                .Enabled_WebBrowser()
                If TypeOf (.ActiveMdiChild) Is frmDocument Then
                    Dim activeDoc As frmDocument = TryCast(Me.ActiveMdiChild, frmDocument)
                    .mnuInsertLink.Enabled = StudentMargin.canInsert
                    .mnuInsertImage.Enabled = StudentMargin.canInsert
                    .mnuInsertBackground.Enabled = Not InReplay() And (StudentMargin.canInsert)
                    .bPalette.Enabled = StudentMargin.canInsert
                    .mnuInsertScreenGrab.Enabled = StudentMargin.canInsert
                    btnInsertEmbeddedPoll.Enabled = (Not InReplay()) AndAlso activeDoc.Inboxes.canInsert AndAlso Not activeDoc.Inboxes.dScroll.InSession
                End If
            End With

        End If
    End Sub

#End Region
#Region "Status Updates"
    Private Sub ProcessAsyncParticipantSynch(ByVal updatesIn As Object)
        Try

            ' updatesIn must be a List(Of StatusUpdate). Any other type throws on the cast, and
            ' the exception is logged.
            For Each update As StatusUpdate In CType(updatesIn, List(Of StatusUpdate))
                StatusWindow.ProcessNewUpdate(update)
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' When the notification form closes, the notification queue is reset and both handlers are
    ''' removed, so neither fires again for that form.
    ''' </summary>
    Private Sub _notifyIcon_Formclosing(sender As Object, e As FormClosingEventArgs)
        Try
            StatusWindow.ResetNotificationsQueue()
            RemoveHandler _NotifyIcon.FormClosing, AddressOf _notifyIcon_Formclosing
            RemoveHandler _NotifyIcon.CloseButtonClick, AddressOf _notifyIcon_CloseButtonClick
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub _notifyIcon_CloseButtonClick(sender As Object, e As EventArgs)
        Try
            RemoveHandler _NotifyIcon.FormClosing, AddressOf _notifyIcon_Formclosing
            RemoveHandler _NotifyIcon.CloseButtonClick, AddressOf _notifyIcon_CloseButtonClick
            ' The close button detaches the same two handlers but keeps the queue. It records a
            ' time 30 seconds from now in tClosedTime.
            tClosedTime = DateTime.Now.AddSeconds(30)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

#End Region

End Class

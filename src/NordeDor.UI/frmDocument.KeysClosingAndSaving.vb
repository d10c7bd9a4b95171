' Handles keyboard input, closing and saving for a notebook document window that lives inside the
' mdiNORDEDOR host. Page navigation keys, Delete and Escape drive the Inboxes page view, and
' Ctrl+Z can trigger the host's Undo. Closing runs in this order: FormClosing may ask the user to
' end a live session, then calls CloseNotebook, which asks about pending images or unsaved
' changes, and only then tears down the filmstrip and timer. Save chooses among SaveFile for a
' local path, SaveNBtoDB for the server, and the SaveAs dialog. Each of these clears the auto-save
' copy when it succeeds. The Boolean from CloseNotebook means "canceled", while the save methods
' return True for "saved".
Imports System.IO
Imports System.IO.Packaging
Imports System.Runtime.InteropServices
Imports System.IO.Compression
Imports NordeDor.ElviLio
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Communication
Imports System.Runtime.InteropServices.ComTypes
Imports NordeDor.Audio

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler does nothing unless this window is the host's active MDI child, so a key routed
    ''' to a background document never moves its pages. Each of the four keys needs the same four
    ''' conditions: the inbox allows navigation, no text box is open (the key then belongs to the
    ''' text), no replay is running, and the host's synch state is not synchLocked.
    ''' </summary>
    Private Sub inboxes_NavigationKeyPressed(ByVal keyPressed As System.Windows.Forms.Keys)
        If mdiNORDEDOR.ActiveMdiChild IsNot Me Then
            Return
        End If
        Select Case keyPressed
            Case Keys.PageDown
                If Inboxes.UserCanNavigate AndAlso Not Inboxes.isTextBoxOpen AndAlso Not _bActiveReplay AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    NavigateNext()
                End If
            Case Keys.PageUp
                If Inboxes.UserCanNavigate AndAlso Not Inboxes.isTextBoxOpen AndAlso Not _bActiveReplay AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    NavigatePrevious()
                End If
            Case Keys.Home
                If Inboxes.UserCanNavigate AndAlso Not Inboxes.isTextBoxOpen AndAlso Not _bActiveReplay AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    NavigateHome()
                End If
            Case Keys.End
                If Inboxes.UserCanNavigate AndAlso Not Inboxes.isTextBoxOpen AndAlso Not _bActiveReplay AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    NavigateEnd()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' PageUp, PageDown, Home and End are passed on to inboxes_NavigationKeyPressed. Delete removes
    ''' the active page. Escape cancels the inbox's current operation, but only when no text box is
    ''' open, so Escape while typing is not taken over here.
    ''' </summary>
    Private Sub frmDocument_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.PageDown, Keys.PageUp, Keys.End, Keys.Home
                inboxes_NavigationKeyPressed(e.KeyCode)
            Case Keys.Delete
                ' The condition reduces to Not (BuildingFilmStrip And Selected). Delete is ignored
                ' only while a filmstrip is being built and something is selected. Because Or and
                ' And do not short-circuit, BuildingFilmStrip may be called twice.
                If Not BuildingFilmStrip() Or (BuildingFilmStrip() And Not Inboxes.Selected) Then
                    ' Outside a session with a selection, CancelFromExistingAudio returning True
                    ' ends the key press without deleting anything. AndAlso means the audio check
                    ' runs only when the first two conditions hold.
                    If Not Inboxes.dScroll.InSession AndAlso Inboxes.Selected AndAlso CancelFromExistingAudio() Then
                        Return
                    End If

                    ' The filmstrip image is removed by the UniqueID of the page still at
                    ' activePage, so it has to be read before Inboxes.Delete runs.
                    If Inboxes.Selected And Not Inboxes.dScroll.InSession Then
                        MyFilmStrip.removeImage(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).UniqueID)
                    End If
                    ' The page about to be deleted is marked not dirty before the delete.
                    Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = False

                    'get total page count before delete
                    Dim cc As Integer = Inboxes.dScroll.Book.GetPages.Count

                    'delete the page
                    Inboxes.Delete()
                    'BUG9711 - Notebook image disappears indefinitely after deleting a page from a Notebook.
                    If cc = 1 AndAlso MyFilmStrip.ActivePanel.PageNum = 1 Then
                        ' This runs only when the notebook held one page and the filmstrip's
                        ' active panel is page 1. Example: cc = 1 and PageNum = 1, so the page now
                        ' at activePage is flagged dirty and queued in the image cache under this
                        ' filmstrip's ID and the form's Tag. The last argument is True only
                        ' outside a session.
                        Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty = True
                        mdiNORDEDOR.Instance.imageCache.AddPageToQueue(
                            Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage),
                            Inboxes.dScroll.activePage,
                            MyFilmStrip.ID,
                            Me.Tag,
                            Not Inboxes.dScroll.InSession)
                    End If
                End If
            Case Keys.Escape
                If Not Inboxes.isTextBoxOpen Then
                    Inboxes.Cancel()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Only message 256 whose keyData is exactly Control+Z is examined. Holding any other modifier
    ''' with it changes keyData, so the branch is skipped.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Try overriding the "Undo" command
        Try
            If msg.Msg = 256 AndAlso keyData = (Keys.Control Or Keys.Z) Then

                ' add becomes True when the ribbon's quick toolbar already holds an item whose
                ' GlobalName matches the Undo button. The host's Undo is called here only when no
                ' such item exists, and only outside a session.
                Dim add As Boolean = False
                For i As Integer = 0 To mdiNORDEDOR.Instance.RibbonControl1.QuickToolbarItems.Count - 1
                    If mdiNORDEDOR.Instance.RibbonControl1.QuickToolbarItems(i).GlobalName = mdiNORDEDOR.Instance.bUndo.GlobalName Then
                        add = True
                        Exit For
                    End If
                Next

                If Not add Then
                    If Not Inboxes.dScroll.InSession Then mdiNORDEDOR.Instance.Undo()
                End If

            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        ' The base class always gets the keystroke, whether or not Undo ran or an exception was
        ' logged, so this override never consumes Ctrl+Z by itself.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' The first check only happens when this close is not part of a close-all
    ''' (bCloseAllActiveSessions is False). In that case the window is activated and, if it is in a
    ''' server session that is still open, the user must agree to end that session. Refusing sets
    ''' bCanceled, which skips CloseNotebook and all teardown, and e.Cancel then keeps the form
    ''' open.
    ''' </summary>
    Private Sub frmDocument_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bCanceled As Boolean = False

        'only check if user wants to close if they actually initiated a close.
        If mdiNORDEDOR.bCloseAllActiveSessions = False Then
            Activate()
            If Inboxes.dScroll.InSession Then
                If ServerCon.InSession AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso Not ServerCon.SessionDoc.IsClosed Then
                    If Not mdiNORDEDOR.promptUserToEndSession() Then
                        bCanceled = True
                        mdiNORDEDOR.bCloseAllActiveSessions = False
                    End If
                End If
            End If
        End If

        Try
            ' CloseNotebook returns True when the user canceled at one of its prompts. That blocks
            ' the filmstrip and timer teardown below.
            If Not bCanceled Then bCanceled = CloseNotebook()

            If ServerCon.SignedOn AndAlso Not bCanceled Then
                'If the bCanceled flag is NOT set and the server is signed on then remove the film strip.

                'BUG4306 moved the setting to nothing before any event handler are removed.
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes = Nothing

                Try
                    If mdiNORDEDOR.Instance IsNot Nothing Then
                        ' Both filmstrip IDs are told to the image cache as ignored, so queued
                        ' page images stop being produced for strips that are about to be
                        ' disposed.
                        If PreparedNotesFilmstrip IsNot Nothing Then
                            mdiNORDEDOR.Instance.imageCache.IgnoreFilmstrip(PreparedNotesFilmstrip.ID)
                        End If
                        If MyFilmStrip IsNot Nothing Then
                            mdiNORDEDOR.Instance.imageCache.IgnoreFilmstrip(MyFilmStrip.ID)
                        End If
                    End If
                    ' The host's shared Filmstrip slot is cleared only when it still points at
                    ' this form's strip, so a strip shown for another document is left in place.
                    If mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip Is MyFilmStrip Then
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip = Nothing
                    End If
                    ' A failure while disposing the filmstrip shows FilmstripError and is logged,
                    ' but it does not cancel the close because bCanceled is not changed.
                    MyFilmStrip.Dispose()
                Catch eStripClose As Exception
                    MessageBox.Show(My.Resources.welleto.FilmstripErrorText, My.Resources.welleto.FilmstripError, MessageBoxButtons.OK)
                    Log.WriteException(eStripClose)
                End Try
            End If
            If Not bCanceled Then
                ' The participantTimer instance is stopped before it is disposed, and the inbox is
                ' cleared with cls, only on a close that was not canceled.
                If participantTimer.instance IsNot Nothing Then
                    participantTimer.instance.StopTimer()
                    participantTimer.instance.Dispose()
                End If

                Inboxes.cls()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        'signal to bCanceled
        ServerCon.NordeDorClosingCanceled = bCanceled

        ' Only cancel if FormClosing to prevent 
        ' getting FormClosing again on Dispose
        e.Cancel = bCanceled

        ' On cancel, both bCloseAllActiveSessions and IsClosing are reset so a later close attempt
        ' starts clean. Otherwise IsClosing is set again (CloseNotebook already set it) and the
        ' close is logged with the window title.
        If bCanceled Then
            mdiNORDEDOR.bCloseAllActiveSessions = False
            IsClosing = False
        Else
            Try
                'closing the form
                IsClosing = True

                Log.WriteFormatted("Closing notebook", Me.Text)

            Catch exception As Exception
                Log.WriteException(exception)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' mIsClosed is set only after the form has actually closed. IsClosing, by contrast, is already
    ''' True during FormClosing.
    ''' </summary>
    Private Sub frmDocument_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mIsClosed = True
    End Sub

    ''' <summary>
    ''' Returns True when the user canceled and False when closing may go ahead, which is the
    ''' opposite sense to Save. Pending text box edits are committed first, so they are in the book
    ''' before it is checked for changes or saved. Every prompt is skipped while the Loader is
    ''' killing the session quietly.
    ''' </summary>
    Friend Function CloseNotebook() As Boolean
        Cursor.Current = Cursors.WaitCursor
        ' -1 is not a defined DialogResult member, so dlgRslt matches none of the tested buttons
        ' until a message box has been shown.
        Dim dlgRslt As DialogResult = CType(-1, DialogResult)
        Dim bCanceled = False
        Activate()

        CommitInboxChanges()

        'check to see if we are saving already, if so, join with this
        If Inboxes.dScroll.Book.GettingImages And Not mdiNORDEDOR.Instance.Loader.KillingSessionQuietly Then
            'prompt the user show them that we have to wait for the images to finish before closing
            If Not bCanceled Then
                ' This branch runs while the book is still getting images, and it takes precedence
                ' over the unsaved-changes prompt. A modified book that is also fetching images
                ' only sees this question. Yes waits on JoinImageThread while the status bar shows
                ' SyncingImages, No closes without waiting, and Cancel keeps the window open.
                dlgRslt = MessageBox.Show(Me, My.Resources.welleto.BusySynchingImagesPrompt, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If dlgRslt = Windows.Forms.DialogResult.Yes Then
                    mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.welleto.SyncingImages
                    Inboxes.dScroll.Book.JoinImageThread()
                    mdiNORDEDOR.Instance.sbpSave.Text = ""
                ElseIf dlgRslt = Windows.Forms.DialogResult.Cancel Then
                    bCanceled = True
                End If
            End If
        ElseIf (Inboxes.dScroll.Book.isModified Or _bChatIsModified) And Not mdiNORDEDOR.Instance.Loader.KillingSessionQuietly Then
            'prompt to see if the document has been modified
            If Not bCanceled Then
                ' The prompt appears when either the book or the chat is modified (Or evaluates
                ' both). Yes runs Save, and any False result, such as an error, a declined
                ' conversion or a canceled dialog, becomes a cancel so unsaved work stays open. No
                ' closes and discards the changes.
                dlgRslt = MessageBox.Show(Me, String.Format(My.Resources.DoYouWantToSaveChanges, Text), My.Resources.NordeDor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If dlgRslt = Windows.Forms.DialogResult.Cancel Then
                    bCanceled = True
                ElseIf dlgRslt = DialogResult.Yes Then
                    ' This can be synchronous as we are going to bail on canceled
                    ' Doesn't matter if Save is asynchronous
                    ' Only need to bCanceled if it didn't happen and then continue
                    bCanceled = Not Save()
                End If
            End If
        End If

        Cursor.Current = Cursors.Default
        ' The cursor is reset before the early return, so a canceled close does not leave the wait
        ' cursor showing.
        If bCanceled Then
            Return bCanceled
        End If

        ' From here the close is committed. Deleting the auto-save copy is correct because the
        ' user has either saved or chosen to discard.
        IsClosing = True

        CleanUpAutoSave()

        Cursor.Current = Cursors.WaitCursor
        Activate()

        ' For a session that is not being killed quietly: the AM status text is cleared and any
        ' pending forced save runs first. A moderator then turns synchronization off, while a
        ' participant only drops synchLocked down to synchOff. Finally the session is ended.
        If Inboxes.dScroll.InSession AndAlso Not mdiNORDEDOR.Instance.Loader.KillingSessionQuietly Then
            mdiNORDEDOR.Instance.sbpAM.Text = ""

            If mdiNORDEDOR.Instance.forceSavePending Then mdiNORDEDOR.Instance.ForceSaveAction()

            If ServerCon.SessionDoc.Moderator Then
                mdiNORDEDOR.Instance.SetSynchronization(False)
            Else
                If mdiNORDEDOR.MySynchState = SynchState.synchLocked Then mdiNORDEDOR.MySynchState = SynchState.synchOff
            End If

            SessionHandlers.Session_End(Guid.Empty, True)
        End If

        Cursor.Current = Cursors.Default
        ' False means "not canceled", so FormClosing lets the window close.
        Return False
    End Function

    ''' <summary>
    ''' A book never saved before gets a server name taken from the window title with the session
    ''' marker removed. "(n)" is appended until DoesNotebookExist reports the name as free. Example:
    ''' "Biology" and "Biology(1)" both exist, so the counter reaches 2 and fileName becomes
    ''' "Biology(2)", with no space before the parenthesis.
    ''' </summary>
    Public Function ForceSave() As Boolean
        'BUG:4503 saves the session chat to a notebook
        If Not Inboxes.dScroll.Book.hasBeenSaved Then
            'using the window text to get the class string
            Dim cls As String = String.Copy(Text).Replace(My.Resources.Resources.SessionWithParens, "")

            Dim exists As Boolean
            Dim counter As Integer = 0
            Dim newFileName As String = String.Copy(cls)
            'check the database to see if the name is being used
            Dim ret As Integer = ServerCon.Srv.DoesNotebookExist(ServerCon.User.gNodeID, Inboxes.dScroll.Book.ClassID, newFileName, exists)
            While exists
                counter += 1
                newFileName = cls & "(" & counter.ToString() & ")"
                ret = ServerCon.Srv.DoesNotebookExist(ServerCon.User.gNodeID, Inboxes.dScroll.Book.ClassID, newFileName, exists)
            End While
            'get a filename 
            Inboxes.dScroll.Book.fileName = newFileName
            ' For a shared book, PreparedNotesFileName gets a space and the SharedNotebook suffix.
            ' The suffix is added only when the trimmed name does not already end with it (case
            ' ignored), so it is never doubled.
            If Inboxes.dScroll.Book.IsShared Then
                If newFileName.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
                    Inboxes.dScroll.Book.PreparedNotesFileName = newFileName
                Else
                    Inboxes.dScroll.Book.PreparedNotesFileName = newFileName & " " & My.Resources.rallevel.SharedNotebook
                End If
            Else
                Inboxes.dScroll.Book.PreparedNotesFileName = newFileName
            End If

            ' A new book goes straight to the server here and bypasses Save, which would have
            ' opened the SaveAs dialog for a book that has never been saved.
            Return SaveNBtoDB()

        Else
            ' An already-saved book is saved only when modified. An unmodified book returns False,
            ' which here means that no save happened.
            If Inboxes.dScroll.Book.isModified Then
                Return Save()
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' The order of checks decides the target. A never-saved book opens the dialog. An existing
    ''' local FilePath gets SaveFile, unless the book needs converting, in which case the user must
    ''' accept SaveAs; No returns False and leaves the file alone. Otherwise the book goes to the
    ''' server when signed on with a fileName and a ClassID, else to SaveAs. Example: after
    ''' SaveNBtoDB has cleared FilePath, a signed-on Save lands in SaveNBtoDB again.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            'Commit any changes in textboxes
            CommitInboxChanges()

            If Not Inboxes.dScroll.Book.hasBeenSaved Then
                Return SaveAs()
            Else
                If FilePath <> String.Empty AndAlso IO.File.Exists(FilePath) Then
                    If Inboxes.dScroll.Book.NeedsConverted Then
                        'display message about save
                        Dim dlgResult = MessageBox.Show(My.Resources.welleto.NeedsConvertedPrompt, My.Resources.welleto.NeedsConvertedTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        If dlgResult = DialogResult.Yes Then
                            Return SaveAs()
                        Else
                            Return False
                        End If
                    Else
                        Return SaveFile(FilePath)
                    End If
                Else
                    ' Don't try to save to database if filename is missing
                    If ServerCon.SignedOn AndAlso Inboxes.dScroll.Book.fileName <> String.Empty Then
                        ' An empty ClassID, such as after ResetClassInfo, skips the server save
                        ' and falls through to SaveAs.
                        If Not Inboxes.dScroll.Book.ClassID.Equals(Guid.Empty) Then
                            Return SaveNBtoDB()
                        End If
                    End If
                    Return SaveAs()
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.welleto.ErrorWhileSaving, My.Resources.ErrorMsg, MessageBoxButtons.OK)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    Public Function SaveAs() As Boolean
        Dim fs As Windows.Forms.DialogResult
        Try
            Cursor.Current = Cursors.WaitCursor

            'Commit any changes in textboxes
            CommitInboxChanges()

            'save the file
            Dim save As New frmSave(Me)
            ' The dialog is owned by the host window, and success is judged only by its result.
            ' Only OK counts as saved and triggers the auto-save cleanup.
            save.Owner = mdiNORDEDOR.Instance
            fs = save.ShowDialog()

            If (fs = System.Windows.Forms.DialogResult.OK) Then
                CleanUpAutoSave()
            End If

            Return (fs = System.Windows.Forms.DialogResult.OK)

        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.welleto.ErrorSaveDialog, My.Resources.ErrorMsg, MessageBoxButtons.OK)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' A nonzero code from Book.Save is shown through Errors.getMessage, and FilePath is cleared.
    ''' The next Save then skips the local-file branch and goes to the server or SaveAs instead of
    ''' retrying the same path.
    ''' </summary>
    Public Function SaveFile(ByVal path As String) As Boolean
        Cursor.Current = Cursors.WaitCursor
        mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.eldemex.Saving
        mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.welleto.FileBeingSaved
        Try
            NordeDor.Common.Log.WriteFormatted("Saving Notebook:", Me.Text & " to " & path)

            Dim ret As Integer = Inboxes.dScroll.Book.Save(path)
            If ret <> 0 Then
                'if an error occured give it to the user
                MessageBox.Show(Me, Common.Errors.getMessage(ret), My.Resources.ErrorMsg, MessageBoxButtons.OK)
                FilePath = String.Empty
                Return False
            Else
                'look for any auto saves from this file name and delete them
                ' now uses shared mdiNORDEDOR.GetAutoSaveLocation(text, classid) function since frmSaveDialog bypasses this function
                CleanUpAutoSave()
                ' CleanUpAutoSave runs while Me.Text still holds the old title, because the
                ' auto-save location is derived from the title. Renaming the window first would
                ' point it at a different auto-save file.
                mdiNORDEDOR.Instance.VersionControl(Me)

                mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.welleto.FileSaved
                mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.welleto.FileSaveSuccess
                Inboxes.dScroll.Book.NeedsConverted = False

                _bChatIsModified = False

                ' The title becomes the book's fileName, in the session format when in a session.
                ' Also clearing NeedsConverted stops Save from raising the conversion prompt for
                ' this book again.
                Me.Text = Inboxes.dScroll.Book.fileName
                If Inboxes.dScroll.InSession Then
                    Me.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, Inboxes.dScroll.Book.fileName)
                End If

                'set the new file path
                FilePath = path

                Cursor.Current = Cursors.Default

                Return True
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.welleto.ErrorWhileSaving & vbCr & vbCr & ex.Message, My.Resources.ErrorMsg)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the notebook to the server under its file name and class (NoteBook.Save), the server
    ''' twin of SaveFile. A server notebook has no local path, so FilePath is cleared.
    ''' </summary>
    Public Function SaveNBtoDB() As Boolean
        ' Unlike SaveFile, this commits inbox text itself, because ForceSave calls it directly
        ' without going through Save. Book.Save with no path is the server save. Auto-save cleanup
        ' again runs before the title changes.
        Cursor.Current = Cursors.WaitCursor
        mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.eldemex.Saving
        mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.welleto.FileBeingSaved
        Try
            NordeDor.Common.Log.WriteFormatted("Saving Notebook:", Me.Text & " to the server as " & Inboxes.dScroll.Book.fileName)
            CommitInboxChanges()
            Dim ret As Integer = Inboxes.dScroll.Book.Save()
            If ret <> 0 Then
                MessageBox.Show(Me, Common.Errors.getMessage(ret), My.Resources.ErrorMsg, MessageBoxButtons.OK)
                Return False
            End If
            CleanUpAutoSave()
            mdiNORDEDOR.Instance.VersionControl(Me)
            mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.welleto.FileSaved
            mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.welleto.FileSaveSuccess
            _bChatIsModified = False
            Me.Text = Inboxes.dScroll.Book.fileName
            If Inboxes.dScroll.InSession Then
                Me.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, Inboxes.dScroll.Book.fileName)
            End If
            FilePath = String.Empty
            Return True
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.welleto.ErrorWhileSaving & vbCr & vbCr & ex.Message, My.Resources.ErrorMsg)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Puts a captured screen on the current page at its upper left corner (frmRSCapture), on the
    ''' window's own thread.
    ''' </summary>
    Public Sub InvokePastScreenshot(ByVal img As System.Drawing.Image)
        ' Calls from another thread are re-run synchronously on the window's own thread through
        ' Invoke, and the original call then returns without doing anything more.
        If InvokeRequired Then
            Invoke(New Action(Of System.Drawing.Image)(AddressOf InvokePastScreenshot), img)
            Return
        End If
        Dim imageString As String = ""
        ElviLio.Graphics.Image.PasteImage(img, imageString)
        ' Pending inbox input is committed and the graphic tool is made active before the pasted
        ' image box is inserted at (0, 0).
        Inboxes.Commit()
        Inboxes.localTool.activeGraphic = True
        Inboxes.insertImageBox(imageString, New System.Windows.Point(0, 0))
    End Sub

    ''' <summary>
    ''' The auto-save file is located from the window title, with the session marker stripped when
    ''' in a session, and the form's Tag. The file is deleted if it exists, and both outcomes are
    ''' logged. Errors are only logged, so a failed cleanup never blocks a save or a close. Callers
    ''' must run it while the title still names the notebook.
    ''' </summary>
    Private Sub CleanUpAutoSave()
        Dim path As String
        Try
            Dim fileNameWithExtension As String = Text
            If Inboxes.dScroll.InSession Then fileNameWithExtension = fileNameWithExtension.Replace(My.Resources.Resources.SessionWithParens, "")
            path = mdiNORDEDOR.GetAutoSaveLocation(fileNameWithExtension, Tag)
            If IO.File.Exists(path) Then
                IO.File.Delete(path)
                Log.WriteFormatted("AutoSave Cleanup", path)
            Else
                Log.WriteFormatted("AutoSave Cleanup DNE", path)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The blank panel is appended after the last cell with a fresh Guid. Example: 4 cells means
    ''' the new panel takes position 5.
    ''' </summary>
    Private Sub insertBlankPanel()
        MyFilmStrip.addImage(System.Guid.NewGuid, "", MyFilmStrip.MyFilmCells.Count + 1, True)
    End Sub

    Public Sub ResetClassInfo()
        'Reset the ClassID of the BaseBox. This is sent to the server upon a Note-boxx creation
        'The new NB is related to this class, not the class that it was initially related to.
        Inboxes.dScroll.Book.ClassID = System.Guid.Empty
        ' ClassName is cleared together with ClassID. With ClassID empty, Save no longer chooses
        ' the server branch.
        ClassName = String.Empty
    End Sub

    ''' <summary>
    ''' The ribbon's grouping toggle mirrors the active page's grouping state, and in either state
    ''' the toggle is disabled during a session.
    ''' </summary>
    Public Sub CheckGrouping()
        With mdiNORDEDOR.Instance
            If GroupingOn() Then
                .bGrouping.Tooltip = My.Resources.welleto.GroupContentOn
                .bGrouping.Checked = True
                .bGrouping.Enabled = Not Inboxes.dScroll.InSession
            Else
                .bGrouping.Tooltip = My.Resources.welleto.GroupContentOff
                .bGrouping.Checked = False
                .bGrouping.Enabled = Not Inboxes.dScroll.InSession
            End If
        End With
    End Sub

    ''' <summary>
    ''' The page count check comes first, so an empty book returns False without indexing GetPages
    ''' at activePage.
    ''' </summary>
    Public Function GroupingOn() As Boolean
        If Inboxes.dScroll.Book.GetPages.Count > 0 AndAlso Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).GroupingOn() Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The inbox is committed when the active page number appears in pList. A duplicate entry
    ''' commits again, and an empty list does nothing.
    ''' </summary>
    Public Sub CheckTextForAM(ByVal pList As List(Of Integer))
        For i As Integer = 0 To pList.Count - 1
            If Inboxes.dScroll.activePage = pList(i) Then
                CommitInboxChanges()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nothing is done without SessionX, or unless the book asks for a database image check. pList
    ''' holds 1-based page numbers, and Nothing means every page. Example: pList {2} visits only
    ''' Pages(1). Separate Try blocks per image and per page mean one failed SaveImage is logged
    ''' with its 1-based page number without stopping the rest.
    ''' </summary>
    Public Sub CheckImagesForSynch(ByVal pList As List(Of Integer))
        Try
            If ServerCon.SessionX Is Nothing Then
                Log.WriteError("Error in frmDocument.CheckImagesForSynch: SessionX is null")
                Return
            End If

            If Inboxes.dScroll.Book.CheckDataBaseForImages Then
                Dim Pages As List(Of Page) = Inboxes.dScroll.Book.GetPages()

                For i As Integer = 1 To Pages.Count
                    If pList Is Nothing OrElse pList.Contains(i) Then
                        Try
                            'Check all of the images on the page, including imageboxes, to make sure that they are in the database. Call SaveImage() for every disabled 
                            'image. SaveImage() will check to make sure that the image has not already been stored before saving he image. So it is safe to call 
                            'SaveImage on any disabled image on the page.
                            For Each ID As Guid In Pages(i - 1).GetImageGuids()
                                Try
                                    ServerCon.SessionX.SaveImage(ServerConnection.NodeID, ID)
                                Catch ex As Exception
                                    Log.WriteException(ex)
                                End Try
                            Next
                        Catch ex As Exception
                            Log.WriteError(String.Format("Error on page {0}", i))
                            Log.WriteException(ex)
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Text mode is suspended on this document's inbox, on the student margin only when this window
    ''' is the active child, and on the projector mode inbox if one is open. ResumeTextModes
    ''' reverses the same three.
    ''' </summary>
    Public Sub SuspendTextModes()
        If Inboxes Is Nothing Then Return
        Try
            Inboxes.SuspendTextMode()
            If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then mdiNORDEDOR.Instance.StudentMargin.SuspendTextMode()
            If frmProjectorMode.Instance IsNot Nothing Then frmProjectorMode.Instance.Inboxes.SuspendTextMode()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub ResumeTextModes()
        If Inboxes Is Nothing Then Return
        Try
            Inboxes.ResumeTextMode()
            If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then mdiNORDEDOR.Instance.StudentMargin.ResumeTextMode()
            If frmProjectorMode.Instance IsNot Nothing Then frmProjectorMode.Instance.Inboxes.ResumeTextMode()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' WPFInbox.ActiveInboxOwner picks which of the three inboxes gets focus. It goes to that
    ''' inbox's active rich text box if there is one, otherwise to the inbox itself. Any other owner
    ''' value changes nothing.
    ''' </summary>
    Public Sub RefocusInboxes()

        If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.Document Then
            If Inboxes.activeRichTextBox IsNot Nothing Then
                Inboxes.activeRichTextBox.Focus()
            Else
                Inboxes.Focus()
            End If
        ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
            With mdiNORDEDOR.Instance.StudentMargin
                If .activeRichTextBox IsNot Nothing Then
                    .activeRichTextBox.Focus()
                Else
                    .Focus()
                End If
            End With
        ElseIf WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then
            If frmProjectorMode.Instance IsNot Nothing AndAlso frmProjectorMode.Instance.Inboxes IsNot Nothing Then
                With frmProjectorMode.Instance.Inboxes
                    If .activeRichTextBox IsNot Nothing Then
                        .activeRichTextBox.Focus()
                    Else
                        .Focus()
                    End If
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike RefocusInboxes, this ignores the active owner. It unfocuses the active rich text box
    ''' of every inbox that has one: this document, the student margin and the projector mode inbox.
    ''' </summary>
    Public Sub UnfocusInboxes()

        If Inboxes.activeRichTextBox IsNot Nothing Then
            Inboxes.UnfocusActiveRichtTextBox()
        End If

        Dim studentMargin As WPFInbox = mdiNORDEDOR.Instance.StudentMargin
        If studentMargin IsNot Nothing AndAlso studentMargin.activeRichTextBox IsNot Nothing Then
            studentMargin.UnfocusActiveRichtTextBox()
        End If

        If frmProjectorMode.Instance IsNot Nothing AndAlso frmProjectorMode.Instance.Inboxes IsNot Nothing AndAlso frmProjectorMode.Instance.Inboxes.activeRichTextBox IsNot Nothing Then
            frmProjectorMode.Instance.Inboxes.UnfocusActiveRichtTextBox()
        End If

    End Sub
End Class

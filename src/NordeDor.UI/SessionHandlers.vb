' Handles the client side of starting, joining and ending a class session. The public StartSession
' and JoinSession methods check preconditions first: the server's bVision flag, one session at a
' time, and a blocked or already-ended class. They then either offer to join a running session,
' show a start or join dialog chosen by the server's monitor flag, or, for a guest, join directly
' through Session_Join. Session_Start and Session_Join create a SessionClass for the user's node
' and class and pass it to OpenSession. OpenSession routes the session's callbacks to the main
' window, stores the session in ServerCon.SessionX, builds the session notebook and then starts or
' joins. Nonzero server return codes go through ErrorHandling, which takes the client offline on
' communication errors.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports PowerPointImport
Imports NordeDor.Demonstration
Imports System.IO.Path
Imports System.IO.File
Imports NordeDor.Communication
Imports System.Threading
Imports System.Net.Sockets
Imports NordeDor.Audio
Imports NordeDor.ElviLio.Enums
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports NordeDor.Interop
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports mdiNORDEDOR.PopupControls
Imports NordeDor.UI.SessionHandlers




Partial Public Class SessionHandlers

    Private Delegate Sub VoidMethodDelegate()

    ''' <summary>
    ''' A shared delegate so that BringMediaToFrontAsync can be run through BeginInvoke on a
    ''' thread-pool thread.
    ''' </summary>
    Private Shared asyncBringImageToFront As VoidMethodDelegate = AddressOf BringMediaToFrontAsync

    ''' <summary>
    ''' Returns True only when a dialog was confirmed or a join succeeded. Return Nothing in this
    ''' Boolean function yields False.
    ''' </summary>
    Public Shared Function StartSession(ByVal mClassID As Guid, ByVal mClassName As String, ByVal mModerator As CUserType, ByVal mInSession As Boolean, ByVal mUsingMedia As Boolean) As Boolean
#Region "Code Body"
        Dim retValue As Boolean = False
        If ServerCon.Srv.bVision = False Then
            MessageBox.Show(My.Resources.MustHaveValidNordeDorVision, My.Resources.InvalidSession, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If

        Cursor.Current = Cursors.WaitCursor
        ' Only one session is allowed at a time, so retValue stays False here.
        If ServerCon.InSession Then
            MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.YouMayOnlyBeInOneSessionAtATime, My.Resources.Session, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Cursor.Current = Cursors.WaitCursor
        ElseIf mInSession Then
            Dim rValue As DialogResult = MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.SessionExistsJoin, My.Resources.Session, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Cursor.Current = Cursors.WaitCursor
            If rValue = DialogResult.Yes Then
                retValue = JoinSession(mClassID, mClassName, mModerator, mInSession, False, mUsingMedia)
            Else
                retValue = False
            End If
        Else
            ' The monitor flag decides which dialog is shown. A nonzero RetCode from the form's
            ' construction means the dialog is never shown and ErrorHandling reports the code.
            If ServerCon.Srv.bMonitor = True Then
                Dim frmSt As New frmVisionMonitorStart2(mClassID, My.Resources.StartSession, False)
                If frmSt.RetCode = 0 Then
                    If frmSt.ShowDialog() = DialogResult.OK Then
                        Cursor.Current = Cursors.Default
                        retValue = True
                    Else
                        Cursor.Current = Cursors.Default
                        retValue = False
                    End If
                Else
                    ErrorHandling(frmSt.RetCode)
                End If
                frmSt.Dispose()
            Else
                Dim frmS As New frmSessionAdvanced2(mClassID, My.Resources.StartSession, False)
                If frmS.RetCode = 0 Then
                    If frmS.ShowDialog() = DialogResult.OK Then
                        Cursor.Current = Cursors.Default
                        retValue = True
                    Else
                        Cursor.Current = Cursors.Default
                        retValue = False
                    End If
                Else
                    ErrorHandling(frmS.RetCode)
                End If
                frmS.Dispose()
            End If
        End If

        Cursor.Current = Cursors.Default
        ' The media window is raised 1.5 seconds later on a background thread, so this call
        ' returns without waiting.
        If retValue AndAlso ServerCon.InSession AndAlso ServerCon.SessionX.MediaActive Then
            asyncBringImageToFront.BeginInvoke(Nothing, Nothing)
        End If
        Return retValue
#End Region

    End Function

    ''' <summary>
    ''' Follows the same flow but passes a notebook to the start dialogs. Unlike the other overload
    ''' it does not check ServerCon.InSession, and a join goes straight to Session_Join, without
    ''' JoinSession's blocked and still-running checks.
    ''' </summary>
    Public Shared Function StartSession(ByVal mClassID As Guid, ByVal mClassName As String, ByVal mModerator As CUserType, ByVal inSession As Boolean, ByVal nBook As NoteBook) As Boolean
#Region "Code Body"
        Dim retValue As Boolean = False
        If ServerCon.Srv.bVision = False Then
            MessageBox.Show(My.Resources.MustHaveValidNordeDorVision, My.Resources.InvalidSession, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If

        Cursor.Current = Cursors.WaitCursor

        If inSession Then
            Dim rValue As DialogResult = MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.SessionExistsJoin, My.Resources.Session, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rValue = DialogResult.Yes Then
                retValue = Session_Join(mClassID, mClassName, mModerator)
            Else
                retValue = False
            End If
        ElseIf ServerCon.Srv.bMonitor = True Then
            Dim frmSt As New frmVisionMonitorStart2(mClassID, nBook, My.Resources.StartSession, False)
            If frmSt.RetCode = 0 Then
                If frmSt.ShowDialog() = DialogResult.OK Then
                    retValue = True
                Else
                    retValue = False
                End If
            Else
                ErrorHandling(frmSt.RetCode)
            End If
            frmSt.Dispose()
        Else
            Dim frmS As New frmSessionAdvanced2(mClassID, nBook, My.Resources.StartSession, False)
            If frmS.RetCode = 0 Then
                If frmS.ShowDialog() = DialogResult.OK Then
                    retValue = True
                Else
                    retValue = False
                End If
            Else
                ErrorHandling(frmS.RetCode)
            End If
            frmS.Dispose()
        End If

        Cursor.Current = Cursors.Default
        ' Here the media window is raised synchronously, with no delay.
        If retValue AndAlso ServerCon.InSession AndAlso ServerCon.SessionX.MediaActive Then
            'attempt to bring the window to the front -- may not work but ensures that it is opened in front by default
            ServerCon.SessionX.oSessionMedia.BringToFront()
        End If

        Return retValue
#End Region

    End Function

    ''' <summary>
    ''' Exit Try jumps past End Try, so the early refusals still reset the cursor and return False.
    ''' </summary>
    Public Shared Function JoinSession(ByVal mClassID As Guid, ByVal mClassName As String, ByVal mModerator As CUserType, ByVal mInSession As Boolean, ByVal isBlocked As Boolean, ByVal isUsingMedia As Boolean) As Boolean
        Dim retValue As Boolean = False
        Try
            If isBlocked Then
                MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.AccessToClassBlocked, My.Resources.Resources.Warning)
                Cursor.Current = Cursors.WaitCursor
                retValue = False
                Exit Try
            End If

            If ServerCon.InSession Then
                MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.YouMayOnlyBeInOneSessionAtATime, My.Resources.Session, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Cursor.Current = Cursors.WaitCursor
                retValue = False
                Exit Try
            End If

            Dim av As ActiveView
            Dim lRet As Integer = 0
            Dim confirmedSession As Boolean = False
            ' ActiveView reports its construction result through lRet. A nonzero value is handled
            ' and the method returns at once, skipping the cursor reset and the media handling
            ' below.
            av = New ActiveView(lRet)
            If lRet = 0 Then
                confirmedSession = av.GetClassSession(mClassID)
                ' The caller's isUsingMedia is replaced by the server's current value before it
                ' reaches the dialogs.
                isUsingMedia = av.GetClassUsingMedia(mClassID)
                If confirmedSession = False Then
                    MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.SorryClassNoLonger, My.Resources.Resources.Warning, MessageBoxButtons.OK)
                    retValue = False
                ' Do we have a moderator?
                ElseIf Not (mModerator = CUserType.GUEST) Then
                    If (ServerCon.Srv.bMonitor = True) Then
                        Dim frmSt As New frmVisionMonitorStart2(mClassID, My.Resources.Resources.JoinSession, isUsingMedia)
                        If frmSt.RetCode = 0 Then
                            If frmSt.ShowDialog() = DialogResult.OK Then
                                Cursor.Current = Cursors.Default
                                retValue = True
                            Else
                                Cursor.Current = Cursors.Default
                                retValue = False
                            End If
                        Else
                            ErrorHandling(frmSt.RetCode)
                            retValue = False
                        End If
                        frmSt.Dispose()
                    Else
                        Dim frmS As New frmSessionAdvanced2(mClassID, My.Resources.JoinSession, isUsingMedia)
                        If frmS.RetCode = 0 Then
                            If frmS.ShowDialog() = DialogResult.OK Then
                                Cursor.Current = Cursors.Default
                                retValue = True
                            Else
                                Cursor.Current = Cursors.Default
                                retValue = False
                            End If
                        Else
                            ErrorHandling(frmS.RetCode)
                            retValue = False
                        End If
                        frmS.Dispose()
                    End If
                Else
                    ' A guest starts the OnTask listener before joining; Session_End stops it
                    ' again.
                    OnTaskListener.StartListening()
                    retValue = Session_Join(mClassID, mClassName, mModerator)
                End If
            Else
                ErrorHandling(lRet)
                Return False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.ErrorOccuredJoingSession & ex.Message, My.Resources.JoinSession)
            retValue = False
        End Try

        Cursor.Current = Cursors.Default
        ' The post-join UI changes apply only if a notebook is actually in session after the join.
        If retValue AndAlso ServerCon.InSession Then
            If Not mModerator = CUserType.GUEST Then
                mdiNORDEDOR.Instance.bAnswerManagement.ImageIndex = 3
            End If
            If ServerCon.SessionX.MediaActive Then
                ServerCon.SessionX.oSessionMedia.BringToFront()
            End If


        End If
        Return retValue
    End Function

    ''' <summary>
    ''' The window title is the class's default name for a session and a numbered notebook name
    ''' otherwise. Prepared notes are loaded only into a moderator's session notebook. If that
    ''' fails, the error is logged and shown, but the notebook is still created.
    ''' </summary>
    Public Shared Sub BuildDocument(ClassName As String, mClassID As Guid, ClassUserType As CUserType, isSession As Boolean)
        Cursor.Current = Cursors.WaitCursor

        Dim d As New frmDocument(If(isSession, Client.GlobalHelpers.DefaultClassName(ClassName), String.Format(My.Resources.NotebookWithFormat, mdiNORDEDOR.DocIndex)), mClassID, ClassName, ClassUserType, isSession)
        d.MyFilmStrip.SetContextMenuSessionState(isSession, Not (ClassUserType = CUserType.GUEST))
        Try
            If isSession And ClassUserType = CUserType.MODERATOR And (Not (mdiNORDEDOR.nbPreparedNotes Is Nothing)) Then d.SetPreparedNotebook(mdiNORDEDOR.nbPreparedNotes)
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.ErrorCreatingPrepareNotesFilm, My.Resources.ErrorMsg, MessageBoxButtons.OK)
        End Try
        mdiNORDEDOR.Instance.Activate()
        Cursor.Current = Cursors.Default
        ' ServerCon.SessionX must already be set. OpenSession assigns it before calling this
        ' method.
        ServerCon.SessionX.bSesDocCreated = True
    End Sub


    ''' <summary>
    ''' Codes that mean the server link is lost take the main window offline. Any other code is
    ''' logged, and its text is shown in a message box.
    ''' </summary>
    Private Shared Sub ErrorHandling(ByVal RetCode As Integer)
#Region "Item Condition Code"
        ' This specific code takes the offline path directly, before the general
        ' communication-error test.
        If RetCode = 900000102 Then
            mdiNORDEDOR.Instance.ForcedOffline(RetCode)
        ElseIf Errors.IsCommunicationError(RetCode) Then
            mdiNORDEDOR.Instance.ForcedOffline(RetCode)
        Else
            Log.WriteError(Errors.getMessage(RetCode))
            MessageBox.Show(Errors.getMessage(RetCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread through asyncBringImageToFront: it waits 1500 ms, then raises
    ''' the session media window.
    ''' </summary>
    Private Shared Sub BringMediaToFrontAsync()
        Threading.Thread.Sleep(1500)
        ServerCon.SessionX.oSessionMedia.BringToFront()
    End Sub

    ''' <summary>
    ''' Starts the class session on the server as moderator: the session notebook is built first
    ''' (ProcessClassData needs it for the first items), then the session loop starts. On failure
    ''' the notebook is closed, the error shown and False returned.
    ''' </summary>
    Public Shared Function Session_Start(ByVal mClassID As Guid, ByVal mClassName As String, ByVal mUserType As CUserType, ByVal isSession As Boolean, ByVal useMedia As Boolean) As Boolean
        ' The media choice is set on the session object before it is started.
        Dim session As SessionClass = NewSession(mClassID)
        session.UseMedia = useMedia
        Return OpenSession(session, mClassName, mClassID, mUserType, isSession, False)
    End Function

    ''' <summary>
    ''' Joins the running session of the class; as Session_Start, with the server's join.
    ''' </summary>
    Public Shared Function Session_Join(ByVal mClassID As Guid, ByVal mClassName As String, ByVal mUserType As CUserType) As Boolean
        ' A join always marks the notebook as a session notebook, whatever the caller's flags.
        Return OpenSession(NewSession(mClassID), mClassName, mClassID, mUserType, True, True)
    End Function

    ''' <summary>
    ''' Ends this client's session: the moderator stops it for everyone (after switching follow-me
    ''' off), a participant leaves it. Recording, the demonstration and OnTask reporting stop, the
    ''' session windows close and the notebook keeps its pages without the session mark. With no
    ''' session of its own and a class given, the class's session is stopped on the server. Either
    ''' way the open class pages are shown again without the session.
    ''' closingDocument: the session notebook is closing, so its title is left alone.
    ''' </summary>
    Public Shared Sub Session_End(ByVal mClassID As Guid, ByVal closingDocument As Boolean)
        Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
        Try
            If ServerCon.InSession AndAlso ServerCon.SessionX IsNot Nothing Then
                ' The session notebook is captured first, because SessionDoc stops finding it once
                ' InSession is set False further down.
                Dim doc As frmDocument = ServerCon.SessionDoc
                clsDemonstrationMode.CloseDemonstration()
                If main.audioController IsNot Nothing AndAlso main.audioController.isRecording Then main.audioController.StopRecording()
                OnTaskListener.StopListening()
                Dim ret As Integer
                ' The moderator ends session sync and stops the session on the server. A
                ' participant turns synchronisation off, detaches and loses shared control while
                ' InSession is still True, so the InControl setter still updates the pane and sets
                ' the notebook to Private.
                If doc.Moderator Then
                    main.EndSessionSync()
                    ret = ServerCon.SessionX.Stop()
                Else
                    main.SetSynchronization(False)
                    ret = ServerCon.SessionX.Detach()
                    ServerCon.InControl = False
                End If
                ' A nonzero result is only logged; the cleanup continues regardless.
                If ret <> 0 Then Log.WriteError(ret, "Ending the session")
                mdiNORDEDOR.MySynchState = SynchState.synchOff
                If Not closingDocument Then doc.Text = doc.Text.Replace(My.Resources.Resources.SessionWithParens, "")
                main.SetTabColor()
                ' InSession False runs the ServerCon teardown while SessionX still exists, so the
                ' participant's browsing and notebook flags are written to the old session.
                ' SessionX is cleared only afterwards.
                ServerCon.InSession = False
                ServerCon.SessionX = Nothing
                main.SetMenusAndToolbarState()
                main.ExpandableNordeDorControls1.UpdateButtonsAndText()
                If frmMyNordeDor.Instance IsNot Nothing Then frmMyNordeDor.Instance.EndSessionUpdate(doc.ClassID, doc.Moderator)
            ElseIf Not mClassID.Equals(Guid.Empty) Then
                Dim ret As Integer = NewSession(mClassID).Stop()
                If ret <> 0 Then ErrorHandling(ret)
                If frmMyNordeDor.Instance IsNot Nothing Then frmMyNordeDor.Instance.EndSessionUpdate(mClassID, True)
            End If
        Catch ex As Exception
            ' Any exception is only logged; the caller gets no result either way.
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a session object over the shared message channel for the signed-on user's node and
    ''' the given class, so Srv and User must already be set.
    ''' </summary>
    Private Shared Function NewSession(ByVal mClassID As Guid) As SessionClass
        Return New SessionClass(ServerCon.Srv, ServerCon.User.gNodeID, mClassID)
    End Function

    ''' <summary>
    ''' Hands the session's items, errors and answers to the main window, builds the session
    ''' notebook and starts (or joins) the session loop. A moderator's participant list and OnTask
    ''' panes join the main window; they leave it when the session ends (ServerCon.InSession).
    ''' </summary>
    Private Shared Function OpenSession(ByVal session As SessionClass, ByVal mClassName As String, ByVal mClassID As Guid, ByVal mUserType As CUserType, ByVal isSession As Boolean, ByVal join As Boolean) As Boolean
        Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
        Try
            session.Advise(AddressOf main.ProcessEvent)
            session.AdviseErrorEvent(AddressOf main.ProcessErrorEvent)
            session.AdviseAsyncReturn(AddressOf main.ProcessAsyncReturn)
            ' SessionX is assigned before BuildDocument, which writes SessionX.bSesDocCreated and
            ' would fail on Nothing.
            ServerCon.SessionX = session
            BuildDocument(mClassName, mClassID, mUserType, isSession)
            ' The join flag selects Join, otherwise Start; a result of zero means success.
            Dim ret As Integer = If(join, session.Join(), session.Start())
            If ret = 0 Then
                If mUserType = CUserType.MODERATOR Then
                    main.ExpandableNordeDorControls1.ParticipantList = main.StatusWindow
                    main.ExpandableNordeDorControls1.OnTask = main.OnTaskWindow
                End If
                main.SetMenusAndToolbarState()
                main.ExpandableNordeDorControls1.UpdateButtonsAndText()
                Return True
            End If
            ' On failure, the notebook built above is taken out of session before SessionX is
            ' cleared and the window is closed, so InSession reads False while it closes. The
            ' return code is then reported through ErrorHandling.
            Dim doc As frmDocument = ServerCon.SessionDoc
            If doc IsNot Nothing Then doc.Inboxes.dScroll.InSession = False
            ServerCon.SessionX = Nothing
            If doc IsNot Nothing Then doc.Close()
            ErrorHandling(ret)
        Catch ex As Exception
            Log.WriteException(ex)
            ' An exception clears SessionX and shows its message, and the method returns False.
            ServerCon.SessionX = Nothing
            MessageBox.Show(main, My.Resources.ErrorOccuredJoingSession & ex.Message, My.Resources.Session)
        End Try
        Return False
    End Function

End Class

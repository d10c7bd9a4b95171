' Routes the main MDI window's events and the command lines it receives to the rest of the
' application. Activating a child resets the status panes, refreshes tools, menus and the
' projector view, and hands the monitor's chat control to the side panel; closing or WM_CLOSE
' signs the session off. Key handling turns Space and a few shortcuts into advancing prepared
' notes, previewing animations, swapping monitors or editing private notes.
' ProcessWndProcCommandLine parses a command line into a LoadClass and first lets
' ProcessForServerNotebook claim server-hosted notebooks; a claimed request is refused, opened, or
' stored in Loader until sign-in finishes. Otherwise the local or PowerPoint notebook is opened
' directly. ApplyPreferences copies serverCon.Preferences, building defaults when none exist, into
' the ribbon, docking, fonts, status controls and ink settings.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.Odbc
Imports NordeDor.Communication
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.WPFInbox
Imports NordeDor.ElviLio.Controls.WPFSpellCheck
Imports wfi = System.Windows.Forms.Integration
Imports NordeDor.Common
Imports NordeDor.Interop
Imports Intwinoflib = NordeDor.Interop
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.PowerPoint
Imports NordeDor.ElviLio.Enums
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio.Controls.BaseBox
Imports NordeDor.ElviLio.Controls.MathTypeEquationEditor
Imports NordeDor.Demonstration
Imports NordeDor.Audio

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Layout stays suspended for the whole refresh and is resumed in Finally, so an exception,
    ''' which is only logged, cannot leave the form's layout suspended.
    ''' </summary>
    Private Sub mdiNORDEDOR_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Me.SuspendLayout()
        Try
            sbpAutoSynch.Text = String.Empty
            sbpPageInfo.Text = String.Empty
            sbpTool.Text = String.Empty
            ' Runs before any of the per-child refresh below, so it acts while the newly active
            ' child has not yet been loaded into the menus or side panel.
            CommitInboxChangesAndCloseOldTools()
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                ActiveDocChanged()
            ElseIf TypeOf Me.ActiveMdiChild Is frmMonitor2 AndAlso frmMonitor2.Instance IsNot Nothing Then
                If frmMonitor2.Instance.ChatControl IsNot Nothing Then
                    ExpandableNordeDorControls1.Chat = frmMonitor2.Instance.ChatControl
                    frmMonitor2.Instance.ChatControl.Invalidate()
                    ExpandableNordeDorControls1.UpdateButtonsAndText()
                End If
            End If

            ' Called after the per-child branches, so menu and toolbar state reflect whichever
            ' child has just been activated.
            SetMenusAndToolbarState()
            statusBalloon.Close()

            'update projector view, if its open
            If isProjectorMode Then
                ' In projector mode with nbOpen False the projector window is closed. With nbOpen
                ' True it is redrawn only when a document is active; any other child leaves it as
                ' it was.
                If nbOpen Then
                    If TypeOf Me.ActiveMdiChild Is frmDocument Then
                        frmProjectorMode.Instance.theActiveDocument = CType(Me.ActiveMdiChild, frmDocument).Text
                        frmProjectorMode.Instance.redraw()
                    End If
                Else
                    frmProjectorMode.Instance.CloseMe()
                End If
            End If

            '8983 make sure to redraw update progress indicators
            If TypeOf Me.ActiveMdiChild Is frmMonitor2 Then
                CType(Me.ActiveMdiChild, frmMonitor2).ManualResize()
            End If

            ' if the new document is in main window mode, grab focus for the inboxes
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                CType(Me.ActiveMdiChild, frmDocument).Inboxes.Focus()
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        Finally
            Me.ResumeLayout()
            ' Kept in its own Try inside Finally, so a failure here is logged without hiding the
            ' outcome of the main block. AllowExtraSetWindow is cleared after one setWindow call,
            ' so the extra call happens on a single activation until the flag is set again.
            Try
                If TypeOf Me.ActiveMdiChild Is frmMonitor2 AndAlso frmMonitor2.Instance IsNot Nothing AndAlso frmMonitor2.Instance.AllowExtraSetWindow AndAlso ExpandableNordeDorControls1.Chat IsNot Nothing Then
                    ExpandableNordeDorControls1.Chat.setWindow()
                    frmMonitor2.Instance.AllowExtraSetWindow = False
                End If
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try

        End Try
    End Sub

    Private Sub mdiNORDEDOR_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' NordeDorClosingCanceled is consumed once. When set, this close skips sign-off and cache
        ' shutdown and clears the flag, so the next close behaves normally.
        If Not serverCon.NordeDorClosingCanceled Then
            If serverCon.SignedOn Then
                Session_SignOff()
            End If
            ' The image cache is closed on every close that was not cancelled, whether or not a
            ' sign-off was needed.
            imageCache.Close()
        Else
            serverCon.NordeDorClosingCanceled = False
        End If

    End Sub

    ' detect when the screen is rotated; if so, update the ribbon.
    Private Sub DetectScreenRotation(ByVal sender As Object, ByVal e As EventArgs)
        ' only change if the screen boundries have changed
        Dim screenBounds As Rectangle = Screen.GetBounds(Screen.PrimaryScreen.Bounds)
        ' _OldScreenBounds holds the last bounds handled, so repeated display-change events with
        ' the same bounds do nothing; it is updated only after the ribbon and inboxes have been
        ' refreshed.
        If Not screenBounds.Equals(_OldScreenBounds) Then
            Dim theActiveDocument As frmDocument = Nothing
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                theActiveDocument = CType(Me.ActiveMdiChild, frmDocument)
            End If

            ' The demonstration singletons are told about the new bounds before the ribbon is
            ' rebuilt, and only when they exist.
            If clsDemonstrationMode.Instance IsNot Nothing Then
                clsDemonstrationMode.Instance.DisplaySettingsChanged(screenBounds)
            End If

            If clsDemonstrationModeMonitor.Instance IsNot Nothing Then
                clsDemonstrationModeMonitor.Instance.DisplaySettingsChanged(screenBounds)
            End If

            ' Portrait means height greater than width, e.g. 1080 by 1920. Both orientations run
            ' the same sequence: lock the document, refresh the ribbon with layout suspended,
            ' unlock, then reposition the inboxes for the new ribbon size.
            If screenBounds.Height > screenBounds.Width Then
                If theActiveDocument IsNot Nothing Then theActiveDocument.Locked = True
                Me.SuspendLayout()
                SetMenusAndToolbarState()
                Me.ResumeLayout()
                If theActiveDocument IsNot Nothing Then theActiveDocument.Locked = False
                If theActiveDocument IsNot Nothing Then theActiveDocument.ResizeAndRepositionInboxes()
            Else
                If theActiveDocument IsNot Nothing Then theActiveDocument.Locked = True
                Me.SuspendLayout()
                SetMenusAndToolbarState()
                Me.ResumeLayout()
                If theActiveDocument IsNot Nothing Then theActiveDocument.Locked = False
                If theActiveDocument IsNot Nothing Then theActiveDocument.ResizeAndRepositionInboxes()
            End If
            _OldScreenBounds = screenBounds
        End If
    End Sub

    Friend Sub KeyPressEventHandler(sender As Object, args As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Ctrl+Shift+G swaps the projector monitors whenever a projector form instance exists.
            If args.KeyCode = Keys.G AndAlso args.Shift AndAlso args.Control And Not frmProjectorMode.Instance Is Nothing Then
                frmConfigProjector.monitorSwap()
                args.Handled = True
            End If

            ' Only applies while private notes have focus. Escape cancels the margin only when no
            ' text box is open, leaving Escape to an open text box. Delete is marked handled only
            ' when StudentMargin.Delete reports that it removed something.
            If StudentMargin IsNot Nothing AndAlso ExpandableNordeDorControls1.PrivateNotesHasFocus Then
                Select Case args.KeyCode
                    Case Keys.Escape
                        If Not StudentMargin.isTextBoxOpen Then
                            StudentMargin.Cancel()
                            args.Handled = True
                        End If
                    Case Keys.Delete
                        If StudentMargin.Delete Then args.Handled = True
                End Select
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' ProcessCmdKey sees keys before the focused control does. &amp;H100 is WM_KEYDOWN, and
    ''' keyData must equal Keys.Space exactly, so Space with any modifier is passed through.
    ''' Returning True consumes the key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        If msg.Msg = &H100 AndAlso keyData = Keys.Space AndAlso TypeOf Me.ActiveMdiChild Is frmDocument Then
            Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
            ' Space advances prepared notes only in a session with appending enabled, with no rich
            ' text box active and the chat unfocused, so typed spaces are not taken. Advancing
            ' wins over animation preview when both apply.
            If ServerCon.InSession AndAlso activeDoc.d_VerticalScroll.AppendPreparedEnabled AndAlso activeDoc.Inboxes.activeRichTextBox Is Nothing AndAlso Not ExpandableNordeDorControls1.ChatHasFocus Then
                AdvanceAndImport()
                Return True
            End If
            If activeDoc.Inboxes.PreviewAnimations Then
                PreviewNextAnimationStep()
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            Select Case m.Msg
                Case &H112 'WM_SYSCOMMAND
                    ' &HF120 is SC_RESTORE. In full screen it leaves full screen through
                    ' FullScreenToggleView and returns without calling the base handler, so the
                    ' default restore does not also run.
                    If m.WParam = New IntPtr(&HF120) And bIsFullScreen Then 'user has tried to leave fullscreen from keyboard
                        FullScreenToggleView()
                        Return
                    End If
                Case &H31E 'WM_DWMCOMPOSITIONCHANGED
                    'Desktop Window Manager has been disabled/enabled  '8689
                    Dim isEnabled As Boolean = False
                    ' The composition change is only logged; no window state is changed here.
                    Win32.DwmIsCompositionEnabled(isEnabled)
                    Log.WriteFormatted("WM_DWMCOMPOSITIONCHANGED Event", "Composition Enabled = " + isEnabled.ToString)
                Case &H10 'WM_CLOSE  '8768
                    'if Moderator and monitoring - prompt about returning monitors.
                    If ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.Moderator AndAlso frmMonitor2.Instance IsNot Nothing Then
                        If Not promptUserToEndSessAndMon() Then
                            bCloseAllActiveSessions = False
                            Return
                        Else
                            bCloseAllActiveSessions = True
                            Session_SignOff()
                        End If
                    End If
            End Select
            ' Every other message, and a close that was not blocked, reaches the base handler. An
            ' exception thrown before this line is logged, and the message never reaches it.
            MyBase.WndProc(m)
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when it has dealt with the request: opened the notebook, abandoned it, or
    ''' stored it in Loader until sign-in. Returns False only for requests without a file or without
    ''' a login requirement, so the caller continues with a local open.
    ''' </summary>
    Public Function ProcessForServerNotebook(ByVal winProcLoader As NordeDor.ElviLio.Client.LoadClass) As Boolean
        If winProcLoader.hasFile AndAlso winProcLoader.RequiresLogin Then 'server hosted notebook
            Dim newMessage As String = My.Resources.mwoodsmall.SignInToOpen
            ' A different connection string means the notebook lives on another server. The
            ' question defaults to Cancel (Button3), and only Yes goes on to switch servers.
            If winProcLoader.strConnectionString <> CommunicationStringManager.GetCommunicationString Then
                Dim reconnectMessage As String
                If ServerCon.SignedOn Then
                    reconnectMessage = My.Resources.mwoodsmall.ChangeServerMessageSignedIn
                Else
                    reconnectMessage = My.Resources.mwoodsmall.ChangeServerMessageSignedOut
                End If
                Select Case MessageBox.Show(Me, reconnectMessage, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    Case System.Windows.Forms.DialogResult.Yes
                        If ServerCon.SignedOn Then
                            promptSignOff()
                            ' promptSignOff can leave the user signed on if they back out; that
                            ' case is reported and the loader reset, and nothing is opened.
                            If ServerCon.SignedOn Then
                                Log.WriteError("User reconsidered signing off and signing in to the remote server.  Notebook was not opened")
                                MessageBox.Show(Me, Errors.getMessage(900000107), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                                winProcLoader.ResetNotebookValues()
                                Return True
                            End If
                        End If


                        ' The communication settings are switched before the deferred sign-on
                        ' below, so SignOn targets the notebook's server, and the tray message
                        ' names it.
                        CommunicationStringManager.SetCommunicationSettings(winProcLoader.strConnectionString)
                        newMessage = String.Format(My.Resources.mwoodsmall.NowConnectedSignInToOpen, winProcLoader.strConnectionString)

                    Case Else
                        Log.WriteError("User did not want to sign off and sign in to the remote server.  Notebook was not opened.")
                        winProcLoader.ResetNotebookValues()
                        Return True
                End Select
            ElseIf ServerCon.SignedOn Then
                Dim username As String
                If ServerCon.User IsNot Nothing Then
                    username = ServerCon.User.strUserID
                Else
                    username = String.Empty
                End If

                If username = winProcLoader.strNotebookOwner Then
                    NotebookManager.OpenServerNotebook(winProcLoader.strFileOpen, winProcLoader.gClassID, winProcLoader.strClassName, winProcLoader.isShared)
                    ' The pending text is cleared only when it is the pending-open message, so
                    ' other save-pane text is kept.
                    If sbpSave.Text = My.Resources.mwoodsmall.PendingOpenNotebook Then
                        sbpSave.Text = String.Empty
                    End If
                    winProcLoader.ResetNotebookValues()
                    Return True
                Else
                    Log.WriteError(String.Format("Tried to open notebook as user {0} when notebook needs {1}", username, winProcLoader.strNotebookOwner))
                    Select Case MessageBox.Show(Me, My.Resources.mwoodsmall.NotebookDoesNotExistForAccount, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case System.Windows.Forms.DialogResult.Yes
                            ' After Yes and a completed sign-off, control falls through to the
                            ' deferred sign-on below, so the user can sign on as the owner.
                            promptSignOff()
                            If ServerCon.SignedOn Then
                                Log.WriteError("User reconsidered signing off and signing as other user.  Notebook was not opened")
                                MessageBox.Show(Me, Errors.getMessage(900000107), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                                winProcLoader.ResetNotebookValues()
                                Return True
                            End If
                        Case Else
                            Log.WriteError("User did not want to sign in as another user.  Notebook was not opened")
                            MessageBox.Show(Me, Errors.getMessage(900000107), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                            winProcLoader.ResetNotebookValues()
                            Return True
                    End Select
                End If
            End If

            ' Reached when the user is not signed on, or has just signed off or switched servers.
            ' The loader is kept in Loader so the notebook can be opened after sign-in, and the
            ' save pane shows it as pending.
            Loader = winProcLoader
            SignOn()
            ShowNotifyIcon(newMessage)
            sbpSave.Text = My.Resources.mwoodsmall.PendingOpenNotebook
            Log.WriteFormatted("Command Line", "Delaying handling till after sign in")
            Return True
        End If
        Return False
    End Function

    'This is a wrapper to handle commands passed into the mdidyknow.
    Friend Sub ProcessWndProcCommandLine(ByVal comLine As String)
        Dim winProcLoader As NordeDor.ElviLio.Client.LoadClass = New LoadClass(comLine)
        ' A parse error is only logged; the loader is still processed with whatever values it
        ' holds.
        If winProcLoader.isError Then NordeDor.Common.Log.WriteError("Error is:" & winProcLoader.errorMsg)

        If ProcessForServerNotebook(winProcLoader) Then
            Return
        End If

        If winProcLoader.hasFile Then
            Dim tmpBook As NordeDor.ElviLio.Controls.NoteBook = New NordeDor.ElviLio.Controls.NoteBook(True, False, winProcLoader.strFileOpen, Application.ProductVersion, winProcLoader.gClassID, False)
            If tmpBook Is Nothing Then
                SignOn()
            Else
                ' RetCode 0 takes the open path. 800000008 shows its own message under a warning
                ' caption, and any other code shows an error message; both then fall back to
                ' SignOn.
                If tmpBook.RetCode = 0 Then
                    Me.Activate()
                    ' PowerPoint notebooks are not opened as documents here. The book is held in
                    ' Loader.TmpBook and the save pane shows a pending import.
                    If winProcLoader.FromPowerPoint Then 'this notebook is coming from PowerPoint
                        Loader = winProcLoader
                        Loader.TmpBook = tmpBook
                        Loader.TmpName = tmpBook.fileName
                        If Loader IsNot Nothing AndAlso Loader.TmpBook IsNot Nothing AndAlso Loader.FromPowerPoint Then
                            sbpSave.Text = My.Resources.mwoodsmall.PendingPPTImport
                        End If
                        If winProcLoader.PowerPointStartSession Then 'starting a session with this notebook
                            Try
                                ' Not signed on: sign-on is started and the book stays pending in
                                ' Loader. Signed on without a session: HasModClass decides between
                                ' starting a session and just opening the notebook.
                                If serverCon.SignedOn = False Then
                                    SignOn()
                                    If frmMyNordeDor.Instance IsNot Nothing Then frmMyNordeDor.Instance.PowerPointImportMessage() 'insert message for PowerPoint import
                                ElseIf serverCon.InSession = False Then
                                    If HasModClass Then
                                        StartPPtSession()
                                    Else
                                        OpenPPtNotebook()
                                    End If
                                Else
                                    ' A moderator already in a session gets the book as prepared
                                    ' notes. If prepared notes are already in use, Cancel discards
                                    ' the import and leaves the current notes alone.
                                    If serverCon.SessionDoc.Moderator Then 'if no session or mod probably want to start new notebook
                                        If boolPreparedNotes Then
                                            Dim response As System.Windows.Forms.DialogResult
                                            response = MessageBox.Show(My.Resources.mwoodsmall.AlreadyUsingPreparedNotesWarning, My.Resources.Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                                            If response = System.Windows.Forms.DialogResult.Cancel Then
                                                CleanUpPPtInLoader()
                                                Exit Sub
                                            End If
                                        End If

                                        If serverCon.SessionDoc IsNot Nothing Then
                                            PreparedFilmStripFill.SetPreparedNotes(Loader.TmpBook)
                                            Loader.TmpBook = Nothing
                                            CleanUpPPtInLoader()
                                        End If
                                    Else
                                        OpenPPtNotebook()
                                    End If
                                End If
                            Catch ex As Exception
                                NordeDor.Common.Log.WriteException(ex)
                                ' Any failure in the session branch is logged, shown to the user,
                                ' and the pending PowerPoint data is cleaned up.
                                MessageBox.Show(My.Resources.mwoodsmall.ErrorProcessingPPTRequest, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                CleanUpPPtInLoader()
                            End Try
                        Else 'just opening notebook for something else to notebook.
                            OpenPPtNotebook()
                        End If
                    Else

                        ' Participant mode is used only inside a session where this user is not
                        ' the moderator; with no session the notebook opens as a moderator
                        ' document.
                        If serverCon.InSession AndAlso serverCon.SessionDoc.Moderator = False Then
                            Dim participantDoc As New frmDocument(NordeDor.ElviLio.Controls.NoteBook.TrimFileName(winProcLoader.strFileOpen), winProcLoader.gClassID, String.Empty, CUserType.Participant, tmpBook)
                            participantDoc.FilePath = winProcLoader.strFileOpen
                        Else
                            Dim moderatorDoc As New frmDocument(NordeDor.ElviLio.Controls.NoteBook.TrimFileName(winProcLoader.strFileOpen), winProcLoader.gClassID, String.Empty, CUserType.Moderator, tmpBook)
                            moderatorDoc.FilePath = winProcLoader.strFileOpen
                        End If

                        'add file to the recent files list
                        RecentlyUsedManager.Instance.RegisterNewFile(winProcLoader.strFileOpen)
                    End If

                ElseIf tmpBook.RetCode = 800000008 Then
                    MessageBox.Show(Me, Errors.getMessage(tmpBook.RetCode), My.Resources.Resources.Warning)
                    SignOn()
                Else
                    MessageBox.Show(Me, Errors.getMessage(tmpBook.RetCode, 1600), My.Resources.Resources.ErrorMsg)
                    SignOn()
                End If
            End If
            winProcLoader = Nothing
        End If
        comLine = Nothing
    End Sub
#Region "Contect tab and hyperlink handling"
    ''' <summary>
    ''' If the hidden tab was the selected one, the first visible tab is selected so the ribbon is
    ''' not left on a hidden tab.
    ''' </summary>
    Public Sub HideContextualTab(ByRef theTab As RibbonTabItem)
        theTab.Visible = False
        If theTab.Checked Then
            RibbonControl1.SelectFirstVisibleRibbonTab()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless a document is the active child. Then it shows and immediately closes a
    ''' 1x1 form placed off-screen at -1000,-1000 with manual positioning, no control box and no
    ''' taskbar entry.
    ''' </summary>
    Public Sub childDestroyed()
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            Dim dumForm As Form = New Form
            dumForm.StartPosition = FormStartPosition.Manual
            dumForm.ControlBox = False
            dumForm.Location = New Point(-1000, -1000)
            dumForm.ShowInTaskbar = False
            dumForm.Size = New System.Drawing.Size(1, 1)
            dumForm.Show()
            dumForm.Close()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' One-shot: the timer stops after hiding the icon, so it must be started again for the next
    ''' notice.
    ''' </summary>
    Private Sub hideStatusNotice_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideStatusNotice.Tick
        statusInfoIcon.Visible = False
        hideStatusNotice.Stop()
    End Sub
#Region "Forced Save Processing"
    ''' <summary>
    ''' True only while a forced save is requested and its timer is still running; after the tick
    ''' stops the timer this returns False.
    ''' </summary>
    Public ReadOnly Property forceSavePending() As Boolean
        Get
            If Not doForcedSave OrElse Not timForceSave.Enabled Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The timer stops after one tick either way, so clearing doForcedSave before the tick cancels
    ''' the save for good.
    ''' </summary>
    Private Sub timForceSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timForceSave.Tick
        If doForcedSave Then
            ForceSaveAction()
        End If
        timForceSave.Stop()
    End Sub
#End Region

    Private Sub epControls_ExpandedChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles ExpandableNordeDorControls1.ExpandedChanged
        ' The splitter is shown only while the panel is expanded.
        splitterControls.Visible = ExpandableNordeDorControls1.Expanded
        SetParticipantControlChecked()
    End Sub

    ''' <summary>
    ''' Runs before the panel expands or collapses and returns focus to the active document's
    ''' inboxes or the monitor viewer.
    ''' </summary>
    Private Sub ExpandableNordeDorControls1_ExpandedChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles ExpandableNordeDorControls1.ExpandedChanging
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
            If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.PrivateNotes Then
                ' rejecting pending changes; hide pending changes and restore active inbox owner to the notebook.
                If Not ExpandableNordeDorControls1.PrivateNotesIsUndocked OrElse ExpandableNordeDorControls1.PrivateNotesIsMinimized Then
                    WPFInbox.ResetActiveInboxOwner()
                End If
            End If
            activeDoc.RefocusInboxes()
        ElseIf TypeOf Me.ActiveMdiChild Is frmMonitor2 Then
            frmMonitor2.Instance.viewer.Focus()
        End If
    End Sub

#Region "Global Settings"

    ''' <summary>
    ''' With no saved preferences and ignoreNullPrefs True, only minimal defaults are created and
    ''' the method returns without applying anything to the UI. With ignoreNullPrefs False, full
    ''' defaults are built and then applied like saved preferences.
    ''' </summary>
    Public Sub ApplyPreferences(ByVal ignoreNullPrefs As Boolean, ByVal callerIsFullScreen As Boolean)
        If serverCon.Preferences Is Nothing Then
            If ignoreNullPrefs Then
                serverCon.Preferences = New UserPreferences
                serverCon.Preferences.Handed = Hand.Left
                Return
            Else
                serverCon.Preferences = New UserPreferences
                serverCon.Preferences.IsNewPref = True
                serverCon.Preferences.Handed = Hand.Left

                Dim initialSizeCheck As System.Drawing.Rectangle
                initialSizeCheck = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
                ' The controls dock right on a landscape working area and at the bottom otherwise,
                ' e.g. 1920 by 1040 gives Right and 768 by 1004 gives Bottom.
                If initialSizeCheck.Width > Screen.PrimaryScreen.WorkingArea.Height Then
                    serverCon.Preferences.ControlsDockSide = DockStyle.Right
                Else
                    serverCon.Preferences.ControlsDockSide = DockStyle.Bottom
                End If

                serverCon.Preferences.QATLayout = UserPreferences.DefaultQAT
                serverCon.Preferences.StatusVisible = Not callerIsFullScreen
                serverCon.Preferences.NotesVisible = Not callerIsFullScreen And Not ServerCon.SessionDoc Is Nothing AndAlso Not ServerCon.SessionDoc.Moderator
            End If
        End If


        With serverCon.Preferences

            'Migrate old policies
            If .RecentUrlWhitelistPlans53 IsNot Nothing AndAlso .RecentUrlWhitelistPlans53.Count > 0 Then
                .RecentUrlWhitelistPlans = New List(Of String)
                For Each policy As UrlWhitelistPolicy In .RecentUrlWhitelistPlans53
                    .RecentUrlWhitelistPlans.Add(policy.NAME)
                Next
                .RecentUrlWhitelistPlans53 = Nothing
            End If

            If .RecentAppBlockPlans53 IsNot Nothing AndAlso .RecentAppBlockPlans53.Count > 0 Then
                .RecentAppBlockPlans = New List(Of String)
                For Each policy As ProgramBlockPolicy In .RecentAppBlockPlans53
                    .RecentAppBlockPlans.Add(policy.NAME)
                Next
                .RecentAppBlockPlans53 = Nothing
            End If

            ' A default plan is carried over only when it has a non-empty NAME; otherwise the
            ' source field is kept.
            If .DefaultAppBlockPlan53 IsNot Nothing AndAlso Not String.IsNullOrEmpty(.DefaultAppBlockPlan53.NAME) Then
                .DefaultAppBlockPlan = .DefaultAppBlockPlan53.NAME
                .DefaultAppBlockPlan53 = Nothing
            End If

            If .DefaultURLWhitelistPlan53 IsNot Nothing AndAlso Not String.IsNullOrEmpty(.DefaultURLWhitelistPlan53.NAME) Then
                .DefaultURLWhitelistPlan = .DefaultURLWhitelistPlan53.NAME
                .DefaultURLWhitelistPlan53 = Nothing
            End If

            SetControlsDockSide(CType(serverCon.Preferences.ControlsDockSide, DockStyle))

            ExpandableNordeDorControls1.VerticalDockWidth = serverCon.Preferences.ControlsLeftRightDockWidth
            ExpandableNordeDorControls1.HorizontalDockHeight = serverCon.Preferences.ControlsBottomDockHeight
            ' fix 4802 (Doesn't like empty string)
            If serverCon.Preferences.QATLayout <> "" Then
                Try
                    RibbonControl1.QatLayout = serverCon.Preferences.QATLayout
                Catch ex As Exception
                    RibbonControl1.QatLayout = UserPreferences.DefaultQAT
                End Try
            End If

            ' Table size overrides apply only to dimensions flagged as saved; the button text is
            ' refreshed either way.
            If serverCon.Preferences.hasTableRows Then NordeDor.ElviLio.Controls.clsDrawingTool.TableRows = serverCon.Preferences.TableRows
            If serverCon.Preferences.hasTableCols Then NordeDor.ElviLio.Controls.clsDrawingTool.TableCols = serverCon.Preferences.TableCols
            SetTableDimensionsButtonText()

            ' The font starts from the shared locFont, and each flagged part replaces one piece in
            ' turn: size, then family, then style. For example, a saved size of 14 and a saved
            ' family give the new family at 14 with the old style.
            Dim locFont As System.Drawing.Font = NordeDor.ElviLio.Controls.NordeDorRichTextBox.locFont
            If serverCon.Preferences.hasFontSize Then
                locFont = New System.Drawing.Font(locFont.FontFamily, CSng(serverCon.Preferences.FontSize), locFont.Style, locFont.Unit)
            End If
            If serverCon.Preferences.hasFontFamily Then
                locFont = New System.Drawing.Font(serverCon.Preferences.FontFamily, locFont.Size, locFont.Style, locFont.Unit)
            End If
            If serverCon.Preferences.hasFontStyle Then
                locFont = New System.Drawing.Font(locFont.FontFamily, locFont.Size, CType(serverCon.Preferences.FontStyle, System.Drawing.FontStyle), locFont.Unit)
            End If
            NordeDor.ElviLio.Controls.NordeDorRichTextBox.locFont = locFont
            If serverCon.Preferences.hasPreviewPanel Then PreviewPanelVisible = True

            Try
                ' An empty or malformed GUID string makes the constructor throw, and the fixed
                ' GUID below is used instead.
                Instance.StudentMargin.dScroll.PrivateNotesBG = New Guid(serverCon.Preferences.PrivateNotesBackground)
            Catch ex As Exception
                Instance.StudentMargin.dScroll.PrivateNotesBG = New Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7")
            End Try

            NordeDorClassStatus2.setOptions(serverCon.Preferences.StatusUseLetters, serverCon.Preferences.StatusUseNames, serverCon.Preferences.StatusShowStatus, serverCon.Preferences.StatusShowID, serverCon.Preferences.StatusShowPanels, serverCon.Preferences.StatusShowControl, serverCon.Preferences.StatusAlertUser, serverCon.Preferences.StatusCountLimit)
            NordeDorOnTaskStatus.setOptions(serverCon.Preferences.StatusUseNames)

            ' String tags on the DotNetBar bars are cleared only on the full path, not when
            ' preferences were just created with ignoreNullPrefs.
            If Not ignoreNullPrefs Then
                For Each dnBar As Bar In DotNetBarManager1.Bars
                    If dnBar IsNot Nothing Then
                        If TypeOf dnBar.Tag Is String Then
                            dnBar.Tag = Nothing
                        End If
                    End If
                Next
            End If
            Enabled_WebBrowser(False)

            ' Both speed lists are replaced wholesale, then images are built from the first three
            ' colors, so a non-empty SpeedColors needs at least three entries.
            If .SpeedColors.Count > 0 Then
                speedNumbers.Clear()
                speedColors.Clear()
                speedNumbers.AddRange(.SpeedNumbers)
                speedColors.AddRange(.SpeedColors)
                getColorImage(speedColors(0), "speed1")
                getColorImage(speedColors(1), "speed2")
                getColorImage(speedColors(2), "speed3")
            End If
            WPFInbox.RealTimeSmoothing = .UseSmoothInk
            ' The preference is stored positively, so it is inverted for IgnorePressure.
            WPFInbox.IgnorePressure = Not .UsePressureSensitiveInk
            WPFInbox.CheckSpelling = .CheckSpelling

            ' The connection visibility is applied only when the status window exists.
            If WksStatusWindow IsNot Nothing Then WksStatusWindow.ConnectionVisible = .ConnectionHistoryVisible
        End With
    End Sub

#End Region

End Class

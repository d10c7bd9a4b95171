' Runs the dialog a moderator uses to start or join a class session, and optionally to open a
' workstation monitor window for a class, a lab or both. Each constructor gets an ActiveView, then
' fills the class and lab combo boxes from the server. A failure is reported through RetCode, and
' the form is published in the shared Instance only when construction succeeds. The Load handler
' restores board, exit, audio and media settings, lays out the optional groups and selects the
' default class. The OK handler opens the monitor if asked, copies settings to the loader, and
' then joins a running session or starts a new one, recording the outcome in DialogResult.
Imports System.IO
Imports System.ComponentModel
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio
Imports System.Collections.Generic

Public Class frmVisionMonitorStart2

    ''' <summary>
    ''' Assigned as the last step of a successful constructor and cleared by the Closed handler, so
    ''' it stays Nothing when construction stopped early.
    ''' </summary>
    Public Shared Instance As frmVisionMonitorStart2
    ''' <summary>
    ''' Zero on success. A constructor leaves a nonzero server code here and exits early when
    ''' ActiveView creation or FillClasses fails.
    ''' </summary>
    Public RetCode As Integer = 0

    ''' <summary>
    ''' Set True only by the constructor that receives a notebook together with a display name.
    ''' </summary>
    Private _openNB As Boolean = False
    ''' <summary>
    ''' One entry type serves both combo boxes: class entries carry a Guid and leave LabID at 0,
    ''' while lab entries carry a LabID and leave ClassID as Guid.Empty.
    ''' </summary>
    Private Class ListItem
        Private _gClassID As Guid
        Private _iLabID As Integer
        Public Text As String

        Sub New(ByVal description As String, ByVal pClassID As Guid)
            _gClassID = pClassID
            Text = description
        End Sub

        Sub New(ByVal description As String, ByVal pLabID As Integer)
            _iLabID = pLabID
            Text = description
        End Sub
        ''' <summary>
        ''' The combo boxes show this text, and the OK handler passes it on as the class or lab
        ''' name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public ReadOnly Property ClassID() As Guid
            Get
                Return _gClassID
            End Get
        End Property

        Public ReadOnly Property LabID() As Integer
            Get
                Return _iLabID
            End Get
        End Property

        Public ReadOnly Property Display() As String
            Get
                Return Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Placeholder at index 0 of the class list. Its empty ClassID is how the handlers tell that no
    ''' real class is chosen, and the OK handler also compares against this exact instance.
    ''' </summary>
    Private liSelectClass As ListItem = New ListItem(My.Resources.Resources.SelectClass, Guid.Empty)
    ''' <summary>
    ''' Placeholder at index 0 of the lab list. Its LabID of 0 means no lab is monitored, so
    ''' selecting index 0 counts as "no lab" everywhere.
    ''' </summary>
    Private liSelectLab As ListItem = New ListItem(My.Resources.Resources.DoNotMonitorLabWks, 0)

    ''' <summary>
    ''' The notebook whose prepared notes are handed to the main window when a session starts. It is
    ''' set by a constructor or by the Browse button.
    ''' </summary>
    Private preparedNB As NoteBook
    ''' <summary>
    ''' Passed to the class lookup. While it is False, monitoring of user workstations for a class
    ''' cannot be chosen.
    ''' </summary>
    Private bAllowDClass As Boolean = True
    Private bHasClasses As Boolean = False
    Private bHasLabs As Boolean = False
    Private bUsingMedia As Boolean = False
    'default class ID for the session being joined
    Private DefaultClassID As Guid = Guid.Empty
    ''' <summary>
    ''' Created once per form and reused to ask whether a class already has a running session.
    ''' </summary>
    Private CurrentActiveView As ActiveView
    ''' <summary>
    ''' Device name passed to StartRecording. Load and the audio button may replace it before OK is
    ''' pressed.
    ''' </summary>
    Private recordingDevice As String = My.Resources.Resources.DefaultAudioDevice

    ''' <summary>
    ''' Parameterless form: DefaultClassID stays Guid.Empty, so the class chosen by FillClasses is
    ''' kept.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mdiNORDEDOR.Instance.LastPanelImported = Nothing
        ' ActiveView reports through the RetCode argument. A nonzero value ends construction
        ' before the combo boxes are filled.
        CurrentActiveView = New ActiveView(RetCode)
        If RetCode <> 0 Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If
        ' Filling this up automatically sets the first class id. If no default class was passed then this is correct.
        If Not FillClasses() Then
            Exit Sub
        End If
        If Not FillLabs() Then
            Exit Sub
        End If
        ' Reached only when every step above succeeded.
        Instance = Me
    End Sub

    ''' <summary>
    ''' Like the parameterless constructor, but it also records a class to preselect and whether the
    ''' session already uses media.
    ''' </summary>
    Public Sub New(ByVal mDClassID As Guid, ByVal title As String, ByVal usingMedia As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mdiNORDEDOR.Instance.LastPanelImported = Nothing
        Me.Text = title
        CurrentActiveView = New ActiveView(RetCode)
        If RetCode <> 0 Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If
        If Not FillClasses() Then
            Exit Sub
        End If
        If Not FillLabs() Then
            Exit Sub
        End If

        ' Stored after FillClasses and applied only later, by SetClassName in the Load handler.
        DefaultClassID = mDClassID
        ' When True, Load hides the "use media" check box.
        bUsingMedia = usingMedia

        Instance = Me

    End Sub

    ''' <summary>
    ''' Receives a prepared notebook plus the name to display. It sets _openNB and records the
    ''' notebook but no default class.
    ''' </summary>
    Public Sub New(ByVal myNB As NoteBook, ByVal myNBName As String, ByVal title As String, ByVal usingMedia As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mdiNORDEDOR.Instance.LastPanelImported = Nothing
        Me.Text = title
        CurrentActiveView = New ActiveView(RetCode)
        If RetCode <> 0 Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If
        If Not FillClasses() Then
            Exit Sub
        End If
        If Not FillLabs() Then
            Exit Sub
        End If

        ' Load overwrites this with the notebook's PreparedNotesFileName, so the passed name shows
        ' only until the form loads.
        Me.txtPrepared.Text = myNBName
        _openNB = True
        preparedNB = myNB
        bUsingMedia = usingMedia

        Instance = Me

    End Sub

    ''' <summary>
    ''' Receives both a default class and a prepared notebook. The notebook's file name is shown
    ''' until Load replaces it.
    ''' </summary>
    Public Sub New(ByVal mDClassID As Guid, ByVal mBook As NoteBook, ByVal title As String, ByVal usingMedia As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mdiNORDEDOR.Instance.LastPanelImported = Nothing
        Me.Text = title
        CurrentActiveView = New ActiveView(RetCode)
        If RetCode <> 0 Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If
        If Not FillClasses() Then
            Exit Sub
        End If
        If Not FillLabs() Then
            Exit Sub
        End If

        Me.txtPrepared.Text = mBook.fileName
        preparedNB = mBook
        DefaultClassID = mDClassID
        bUsingMedia = usingMedia
        Instance = Me
    End Sub

    ''' <summary>
    ''' Builds the visible state from the loader, the preferences and the server's capabilities. If
    ''' the user is not signed on, the form closes at once.
    ''' </summary>
    Private Sub frmVisionMonitorStart2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If ServerCon.SignedOn Then
            Me.Owner = mdiNORDEDOR.Instance
            Me.nudBoardO.Value = mdiNORDEDOR.Instance.Loader.BoardIndex
            Me.nudSyncOff.Value = mdiNORDEDOR.Instance.Loader.SynchOffset
            cbQuietExit.Checked = mdiNORDEDOR.Instance.Loader.KillQuietlyOnSessEnd
            cbTerminateOnSessEnd.Checked = mdiNORDEDOR.Instance.Loader.TerminateSessionOnClose

            ' Maps stored board settings to a radio button. Board 0 with offset 0 selects
            ' walk-about, and any pair other than board 1 with offset 0 selects custom. Board 1
            ' with offset 0 leaves the checked button as it is, which matches the pair that
            ' rbPrimary writes back in the OK handler.
            If Me.nudBoardO.Value = 0 And Me.nudSyncOff.Value = 0 Then
                rbWalkAbout.Checked = True
            ElseIf Not (Me.nudBoardO.Value = 1) Or Not (Me.nudSyncOff.Value = 0) Then
                rbCustom.Checked = True
            End If

            ' A notebook tied to a class selects that class. SetClassName below finds no match and
            ' keeps this selection, because the selection handler has already removed the
            ' placeholder.
            If Me.preparedNB IsNot Nothing Then
                txtPrepared.Text = preparedNB.PreparedNotesFileName
                If Not preparedNB.ClassID.Equals(Guid.Empty) Then
                    SetClassBasedOnNotebook()
                End If
            End If
            ' If the selected class already has a running session, no new session name applies, so
            ' the name box is locked and shows a status text instead.
            If CurrentActiveView.GetClassSession(CType(cboClasses.SelectedItem, ListItem).ClassID) Then
                txtSaveName.Enabled = False
                txtSaveName.Text = My.Resources.Resources.SessionAlreadyStarted
            End If

            ' Media can be offered only to users allowed a media type, and only when the session
            ' is not already using media.
            cbUseMedia.Visible = ServerCon.User.bAllowMedia AndAlso (ServerCon.User.nMediaType <> CMediaUserType.MEDIAUSER_NONE) AndAlso (Not Me.bUsingMedia)
            If (cbUseMedia.Visible = True) Then cbUseMedia.Checked = ServerCon.Preferences.UseMediaInSession
            ' Audio capture is offered only when the server allows it and the dialog is not titled
            ' as a join.
            cbAudioCapture.Visible = ServerCon.Srv.bAudioCapture = True AndAlso (Not Me.Text = My.Resources.Resources.JoinSession)
            btnAudioCapture.Visible = cbAudioCapture.Visible
            lblDevice.Visible = cbAudioCapture.Visible
            If (cbAudioCapture.Visible = True) Then
                '
                ' Check to see if audio is supported
                '
                recordingDevice = ServerCon.Preferences.DefaultInputDevice
                Dim iValue As Integer = 0
                ' Zero means recording is supported. Any other value disables the audio controls
                ' and is logged.
                iValue = audioManager.SupportsRecording()
                If iValue = 0 Then
                    Dim devices As List(Of String) = Audio.AudioCapture.RecordingDevices()
                    ' Falls back when the saved device is missing. If other devices exist, the
                    ' default device name is used; if none exist, the "no microphone" text is
                    ' used. A saved device that is still present is kept.
                    If Not devices.Contains(recordingDevice) And devices.Count > 0 Then
                        recordingDevice = My.Resources.Resources.DefaultAudioDevice
                    ElseIf devices.Count = 0 Then
                        recordingDevice = My.Resources.Resources.NoMicrophoneDetected
                    End If
                    lblDevice.Text = String.Format(My.Resources.Resources.UsingDevice, recordingDevice)
                    cbAudioCapture.Checked = ServerCon.Preferences.UseAudioCaptureInSession
                Else
                    cbAudioCapture.Checked = False
                    cbAudioCapture.Enabled = False
                    btnAudioCapture.Enabled = False
                    Log.WriteError(iValue, "Disabling start audio due to supported test failure")
                End If
            End If
            ' Sizes the audio group as a base of 28 plus the rows shown. For example, with audio
            ' rows of 20 and 15 pixels and media hidden, the height becomes 63. When neither row
            ' is visible it stays at 28 and the group is hidden.
            gbAudio.Height = 28
            gbAudio.Height += IIf(cbAudioCapture.Visible = True, cbAudioCapture.Height + lblDevice.Height, 0) + IIf(cbUseMedia.Visible = True, cbUseMedia.Height, 0)
            gbAudio.Visible = gbAudio.Height <> 28

            ' Monitoring needs either labs or class workstation monitoring, and only one monitor
            ' window is allowed, so an existing frmMonitor2 instance disables the option.
            cbMonitor.Enabled = ((bHasLabs Or bAllowDClass) AndAlso frmMonitor2.Instance Is Nothing)
            cboLab.Enabled = bHasLabs
            ' The monitor check box sits 10 pixels under the audio group, or takes the group's
            ' place when the group is hidden.
            cbMonitor.Top = CInt(IIf(gbAudio.Visible = True, gbAudio.Bottom + 10, gbAudio.Top))

            ' The monitor group is placed directly under its check box. The Advanced check box
            ' starts at the same spot, because cbMonitor_CheckedChanged pushes it down when the
            ' group is shown.
            groupMonitor.Top = cbMonitor.Bottom + 10

            cbAdvanced.Top = cbMonitor.Bottom + 10
            grpModConfig.Top = cbAdvanced.Bottom + 10
            ' Sizes the form for the collapsed layout: the Advanced check box, then the OK and
            ' Cancel buttons, each followed by a 10-pixel gap. The two CheckedChanged handlers add
            ' to this height.
            Me.Height = cbAdvanced.Bottom + 10 + btnOk.Height + 10 + btnCancel.Height + 10

            ' An empty default class matches no entry once the placeholder is removed, so the
            ' current selection stays.
            SetClassName(DefaultClassID)
            If Me.txtSaveName.Enabled Then
                txtSaveName.Text = GlobalHelpers.DefaultClassName(DirectCast(cboClasses.SelectedItem, ListItem).ToString)
                ' Limits the suggested name to 150 characters. A 160-character name keeps its
                ' first 150.
                If txtSaveName.Text.Length > 150 Then
                    txtSaveName.Text = txtSaveName.Text.Substring(0, 150)
                End If
            End If

            'P04298
            If (Not bHasLabs AndAlso Not bHasClasses) Then
                ' With no labs and no classes there is nothing to start, so every control placed
                ' directly on the form except Cancel is disabled.
                For Each xControl As Windows.Forms.Control In Me.Controls
                    xControl.Enabled = xControl Is btnCancel
                Next
            End If
            'P04298 : End Mod

            If cbMonitor.Enabled = True Then cbMonitor.Checked = ServerCon.Preferences.VisionSessionMonitorWks
        Else
            ' Reached when not signed on.
            Me.Close()
        End If
    End Sub

    Private Sub frmVisionMonitorStart2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles MyBase.Closing
        ' Clears the owner so the main window does not keep a reference to this dialog while it
        ' closes.
        Me.Owner = Nothing
    End Sub

    Private Sub frmVisionMonitorStart2_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        ' Lets a new dialog be created and published after this one closes.
        Instance = Nothing
    End Sub

    ''' <summary>
    ''' Skipped while the box is disabled, so status texts such as "session already started" are not
    ''' filtered.
    ''' </summary>
    Private Sub txtSaveName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSaveName.TextChanged
        If txtSaveName.Enabled = False Then Exit Sub
        Dim xText As String = txtSaveName.Text
        'check for invalid characters and replace them
        xText = GlobalHelpers.StripInvalidPathChars(xText)
        xText = GlobalHelpers.StripNonExtendedAsciiChars(xText)
        ' Reassigning raises TextChanged again. The second pass finds nothing to strip, so the
        ' handler stops there.
        If xText <> txtSaveName.Text Then txtSaveName.Text = xText
    End Sub

    'P04587
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Cursor = Cursors.WaitCursor

        'Show the file dialog to the user so they can select the prepared note
        Dim xDialog As frmSave
        ' Only an index above 0 passes the selected class to the open dialog. Otherwise the dialog
        ' gets an empty class and name.
        If cboClasses.SelectedIndex > 0 Then
            xDialog = New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE, DirectCast(cboClasses.SelectedItem, ListItem).ClassID,
                                  DirectCast(cboClasses.SelectedItem, ListItem).Text)
        Else
            xDialog = New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE, Guid.Empty, "")
        End If
        xDialog.Owner = Me
        Dim retVal As DialogResult = xDialog.ShowDialog
        ' On OK the chosen notebook replaces any earlier one and its prepared-notes file name
        ' becomes the text and tooltip. Cancel keeps the previous notebook.
        If retVal = DialogResult.OK Then
            txtPrepared.Text = xDialog.OpenedNotebook.PreparedNotesFileName
            Me.ttPreparedNB.SetToolTip(Me.txtPrepared, xDialog.OpenedNotebook.PreparedNotesFileName)
            preparedNB = xDialog.OpenedNotebook
        End If
        xDialog.Dispose()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' DialogResult is assigned in several places below and only the last assignment counts, so the
    ''' session outcome overrides the monitor outcome. An exception is logged and leaves whatever
    ''' value was set last.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim bResetModFlags As Boolean = False

        Dim xDateFormat As System.Globalization.DateTimeFormatInfo
        xDateFormat = DirectCast(System.Globalization.DateTimeFormatInfo.CurrentInfo.Clone,
                                 System.Globalization.DateTimeFormatInfo)
        xDateFormat.MonthDayPattern = "MMM d"
        ' Rebuilds the same month-and-day plus class-name text that
        ' cboClasses_SelectedIndexChanged suggests. A name equal to it is treated as unchanged and
        ' is not sent to the session.
        Dim xDefaultName As String = Now.ToString("m", xDateFormat) & " " & DirectCast(cboClasses.SelectedItem, ListItem).ToString

        mdiNORDEDOR.mnuForceSave.Enabled = True
        Try
            If cbMonitor.Checked = True Then
                ' Class workstations are monitored only when classes exist, a real class is
                ' chosen, class monitoring is allowed and its check box is ticked.
                Dim monitorID As Boolean = (bHasClasses AndAlso cboClasses.SelectedItem IsNot liSelectClass AndAlso
                                            bAllowDClass AndAlso cbMonitorUserWks.Checked)
                ' A lab is monitored when labs exist and any entry other than the placeholder is
                ' chosen.
                Dim monitorLab As Boolean = (bHasLabs AndAlso cboLab.SelectedItem IsNot liSelectLab)

                If monitorID Or monitorLab Then
                    ServerCon.Preferences.ShowWorkstationName = cbShowWorkstationName.Checked
                    Dim xMonitor As frmMonitor2
                    ' With class monitoring, the lab name is passed only for a real lab (LabID not
                    ' 0), and the class is added. Otherwise only the lab is passed, with an empty
                    ' class.
                    If bAllowDClass AndAlso cbMonitorUserWks.Checked Then
                        xMonitor = New frmMonitor2(DirectCast(cboLab.SelectedItem, ListItem).LabID,
                                                     CStr(IIf(DirectCast(cboLab.SelectedItem, ListItem).LabID <> 0,
                                                              DirectCast(cboLab.SelectedItem, ListItem).Text,
                                                              String.Empty)),
                                                     DirectCast(cboClasses.SelectedItem, ListItem).ClassID,
                                                     DirectCast(cboClasses.SelectedItem, ListItem).Text)
                    Else
                        xMonitor = New frmMonitor2(DirectCast(cboLab.SelectedItem, ListItem).LabID,
                                                     DirectCast(cboLab.SelectedItem, ListItem).Text,
                                                     Guid.Empty, String.Empty)
                    End If

                    ' On success the monitor's chat type is brought in line with the saved
                    ' default, but only when the two differ.
                    If xMonitor.VerifyObject() Then
                        If (ServerCon.Preferences.MonitorChatDefault <> xMonitor.ChatControl.MyChatType) Then
                            Dim monitorChat As New ChatTypeUpdate(ServerCon.Preferences.MonitorChatDefault, False)
                            xMonitor.ChatControl.UpdateChatType(monitorChat)
                            monitorChat = Nothing
                        End If
                        Me.DialogResult = DialogResult.OK
                    Else
                        ' The error box is skipped for a clean start, yet the monitor is still
                        ' disposed and the result becomes Cancel.
                        If Not xMonitor.IsCleanStart Then
                            MessageBox.Show(mdiNORDEDOR.Instance,
                                String.Format(My.Resources.velravex.ErrorStartingMCRWithCodeAndMessage,
                                              xMonitor.retCode.ToString, Errors.getMessage(xMonitor.retCode)))
                        End If

                        xMonitor.Dispose()
                        Me.DialogResult = DialogResult.Cancel
                    End If
                    mdiNORDEDOR.Instance.Update()
                End If
            End If

            ' Everything from here on needs a real class, so with only the placeholder chosen only
            ' the monitor part above runs.
            If cboClasses.SelectedItem IsNot liSelectClass Then

                ' Primary writes offset 0 and board 1, walk-about writes 0 and 0, and custom
                ' copies the two numeric boxes. Load reads these values back to choose the radio
                ' button.
                If rbPrimary.Checked Then
                    mdiNORDEDOR.Instance.Loader.SynchOffset = 0
                    mdiNORDEDOR.Instance.Loader.BoardIndex = 1
                ElseIf rbWalkAbout.Checked Then
                    mdiNORDEDOR.Instance.Loader.SynchOffset = 0
                    mdiNORDEDOR.Instance.Loader.BoardIndex = 0
                Else
                    mdiNORDEDOR.Instance.Loader.SynchOffset = CInt(nudSyncOff.Value)
                    mdiNORDEDOR.Instance.Loader.BoardIndex = CInt(nudBoardO.Value)
                End If

                mdiNORDEDOR.Instance.Loader.KillingSessionQuietly = cbQuietExit.Checked
                mdiNORDEDOR.Instance.Loader.TerminateSessionOnClose = cbTerminateOnSessEnd.Checked

                'P03839:20081210:Prepared notes are being imported when a prepared note is not selected.
                mdiNORDEDOR.nbPreparedNotes = preparedNB
                'P03974 : mdiNORDEDOR.ResetPreparedNotesIndex is called
                'when a prepared note is selected.
                If preparedNB IsNot Nothing Then
                    mdiNORDEDOR.ResetPreparedNotesIndex()
                    mdiNORDEDOR.boolPreparedNotes = True
                Else
                    mdiNORDEDOR.boolPreparedNotes = False
                End If

                ' A fresh ActiveView is used for the moderator and media checks. If it fails, the
                ' dialog cancels and no session is started, even when a monitor was opened above.
                Dim xActiveView As New ActiveView(RetCode)
                If RetCode = 0 Then
                    bResetModFlags = xActiveView.ModeratorPrivelages(DirectCast(cboClasses.SelectedItem, ListItem).ClassID)
                    ' The class's media state is asked for only when the user may use media, and
                    ' it later decides whether media is relaunched after a join.
                    If ServerCon.User.bAllowMedia Then
                        bUsingMedia = xActiveView.GetClassUsingMedia(DirectCast(cboClasses.SelectedItem, ListItem).ClassID)
                    Else
                        bUsingMedia = False
                    End If
                Else
                    Me.DialogResult = DialogResult.Cancel
                    Exit Sub
                End If
                ' A running session is joined; otherwise a new one is started below.
                If xActiveView.GetClassSession(DirectCast(cboClasses.SelectedItem, ListItem).ClassID) Then
                    Dim bResult As DialogResult
                    ' Only a dialog titled as a join asks before joining. Any other title joins
                    ' without asking.
                    If Me.Text = My.Resources.Resources.JoinSession Then
                        bResult = MessageBox.Show(Me, My.Resources.Resources.SessionAlreadyRunning,
                            My.Resources.Resources.Session, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else
                        bResult = DialogResult.Yes
                    End If
                    Cursor.Current = Cursors.WaitCursor
                    ' Joins as moderator. On success, media is relaunched when the user asked for
                    ' it, the class did not already use media, and the session's media is
                    ' inactive.
                    If bResult = DialogResult.Yes AndAlso SessionHandlers.Session_Join(DirectCast(cboClasses.SelectedItem, ListItem).ClassID,
                        DirectCast(cboClasses.SelectedItem, ListItem).ToString, CUserType.USER_MODERATOR) Then
                        Me.DialogResult = DialogResult.OK
                        If cbUseMedia.Enabled AndAlso cbUseMedia.Checked AndAlso Not bUsingMedia Then
                            If (ServerCon.SessionX IsNot Nothing) Then
                                If (ServerCon.SessionX.MediaActive = False) Then
                                    mdiNORDEDOR.Instance.RelaunchMedia()
                                End If
                            End If
                        End If
                    ElseIf bResult = DialogResult.Yes Then
                        Me.DialogResult = DialogResult.Cancel
                    End If
                Else
                    ' The media choice is passed to the start call. The three preferences are
                    ' saved only when the start succeeds.
                    If SessionHandlers.Session_Start(DirectCast(cboClasses.SelectedItem, ListItem).ClassID, DirectCast(cboClasses.SelectedItem, ListItem).ToString,
                         CUserType.USER_MODERATOR, True, cbUseMedia.Checked) Then
                        ServerCon.Preferences.UseMediaInSession = cbUseMedia.Checked
                        ServerCon.Preferences.VisionSessionMonitorWks = cbMonitor.Checked
                        ServerCon.Preferences.UseAudioCaptureInSession = cbAudioCapture.Checked
                        Me.DialogResult = DialogResult.OK
                        If (cbAudioCapture.Checked = True) Then
                            ' The audio controller is created on first use and reused after that.
                            If (mdiNORDEDOR.Instance.audioController Is Nothing) Then
                                mdiNORDEDOR.Instance.audioController = New audioManager()
                            End If
                            ServerCon.Preferences.DefaultInputDevice = recordingDevice
                            Dim rCode As Integer = mdiNORDEDOR.Instance.audioController.StartRecording(recordingDevice)
                            If rCode = 0 Then
                                ' Mute stays available only in a 32-bit process, where IntPtr.Size
                                ' is 4. Start is disabled because recording is already running.
                                mdiNORDEDOR.Instance.bMuteAudio.Enabled = IntPtr.Size = 4
                                mdiNORDEDOR.Instance.bStartAudio.Enabled = False
                                mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.Resources.RecordingStartedSuccessfully)
                            Else
                                MessageBox.Show(Me, Errors.getMessage(rCode),
                                                My.Resources.Resources.ErrorTitle,
                                                MessageBoxButtons.OK)
                            End If
                        End If

                        Dim sessionName As New NordeDor.ElviLio.Commands.DefaultNotebookName
                        ' The name is sent only when the user changed the suggested name and did
                        ' not clear it. It is also shown as the session document's text.
                        If txtSaveName.Text <> xDefaultName And txtSaveName.Text <> String.Empty Then
                            sessionName.DefaultName = txtSaveName.Text
                            ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, sessionName))
                            ServerCon.SessionDoc.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, sessionName.DefaultName)
                        End If

                        ' Any stored chat default other than 2 is applied to the new session's
                        ' chat control.
                        If (ServerCon.Preferences.VisionChatDefault <> 2) Then
                            Dim visionChat As New ChatTypeUpdate(ServerCon.Preferences.VisionChatDefault, False)
                            ServerCon.SessionDoc.ChatControl.UpdateChatType(visionChat)
                            visionChat = Nothing
                        End If
                    Else
                        Me.DialogResult = DialogResult.Cancel
                    End If
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every CheckedChanged event flips the four controls. They therefore follow rbCustom only if
    ''' they start enabled exactly when it is checked.
    ''' </summary>
    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        lblIndex.Enabled = Not lblIndex.Enabled
        lblOffset.Enabled = Not lblOffset.Enabled
        nudSyncOff.Enabled = Not nudSyncOff.Enabled
        nudBoardO.Enabled = Not nudBoardO.Enabled
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Shows or hides the monitor group and shifts the Advanced parts and the form height by the
    ''' group's height plus 10, so showing and then hiding it restores the layout. Load sets
    ''' cbMonitor.Checked last, so this handler shifts the layout that Load has just built.
    ''' </summary>
    Private Sub cbMonitor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMonitor.CheckedChanged

        Try
            groupMonitor.Visible = cbMonitor.Checked

            If groupMonitor.Visible Then
                grpModConfig.Top += groupMonitor.Height + 10
                cbAdvanced.Top += groupMonitor.Height + 10
                Me.Height += groupMonitor.Height + 10
                ' If the taller form would extend below the working area of its screen, it is
                ' moved to the top of that area.
                Dim DesktopRect As Rectangle = Screen.GetWorkingArea(Me.Location)
                If Me.Bottom > DesktopRect.Bottom Then
                    Me.Top = DesktopRect.Top
                End If
            Else
                grpModConfig.Top -= groupMonitor.Height + 10
                cbAdvanced.Top -= groupMonitor.Height + 10
                Me.Height -= groupMonitor.Height + 10
            End If
            ' Unticking monitoring resets the lab to the placeholder, which in turn updates the OK
            ' button through cboLab_SelectedIndexChanged.
            If cbMonitor.Checked = False Then Me.cboLab.SelectedIndex = 0
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds or removes exactly the advanced group's height, keeping the gap that Load and
    ''' cbMonitor_CheckedChanged left above it.
    ''' </summary>
    Private Sub cbAdvanced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAdvanced.CheckedChanged
        If cbAdvanced.Checked Then
            Me.Height += grpModConfig.Height
            Dim DesktopRect As Rectangle = Screen.GetWorkingArea(Me.Location)
            If Me.Bottom > DesktopRect.Bottom Then
                Me.Top = DesktopRect.Top
            End If
        Else
            Me.Height -= grpModConfig.Height
        End If
        grpModConfig.Visible = cbAdvanced.Checked
    End Sub

    Private Sub cbMonitorUserWks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMonitorUserWks.CheckedChanged
        ' The workstation-name option applies only to lab monitoring, so it is enabled only when
        ' class workstation monitoring is off and a real lab is chosen.
        cbShowWorkstationName.Enabled = Not cbMonitorUserWks.Checked AndAlso Not (Me.cboLab.SelectedIndex = 0)
        If cbMonitorUserWks.Checked = True Then
            btnOk.Enabled = True
        Else
            ' Unticking disables OK only when no real class and no real lab are chosen. In any
            ' other case the button keeps its state.
            If Not cboClasses.SelectedItem Is Nothing AndAlso DirectCast(cboClasses.SelectedItem, ListItem).ClassID.Equals(Guid.Empty) And Me.cboLab.SelectedIndex = 0 Then
                btnOk.Enabled = False
            End If
        End If
    End Sub

    Private Sub cboClasses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboClasses.SelectedIndexChanged
        ' Once a real class is picked the placeholder is removed, so it cannot be chosen again.
        If cboClasses.SelectedIndex > 0 Then cboClasses.Items.Remove(liSelectClass)
        Dim mlist As ListItem = CType(cboClasses.Items(cboClasses.SelectedIndex), ListItem)
        Dim classID As Guid = mlist.ClassID
        If Not classID.Equals(Guid.Empty) Then
            Dim mname As String = String.Empty
            mname = mlist.ToString
            'P04598
            If Not CurrentActiveView.GetClassSession(classID) Then
                Dim xDateFormat As Globalization.DateTimeFormatInfo
                xDateFormat = DirectCast(System.Globalization.DateTimeFormatInfo.CurrentInfo.Clone,
                                         System.Globalization.DateTimeFormatInfo)
                xDateFormat.MonthDayPattern = "MMM d"
                txtSaveName.Enabled = True
                txtSaveName.Text = Now.ToString("m", xDateFormat) & " " & mlist.ToString
                ' Same 150-character limit as in Load.
                If txtSaveName.Text.Length > 150 Then
                    txtSaveName.Text = txtSaveName.Text.Substring(0, 150)
                End If
            Else
                txtSaveName.Enabled = False
                txtSaveName.Text = My.Resources.Resources.SessionAlreadyStarted
            End If
            btnOk.Enabled = True
        Else
            ' With no class chosen, OK stays enabled only while class workstation monitoring is
            ' ticked.
            txtSaveName.Text = ""
            txtSaveName.Enabled = False
            If cbMonitorUserWks.Checked = False Then
                btnOk.Enabled = False
            End If
        End If
        ' Class workstation monitoring needs a real class and permission. Disabling the option
        ' also unticks it.
        cbMonitorUserWks.Enabled = (cboClasses.SelectedItem IsNot liSelectClass AndAlso bAllowDClass)
        If cbMonitorUserWks.Enabled = False Then cbMonitorUserWks.Checked = False
    End Sub

    Private Sub cboLab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLab.SelectedIndexChanged
        cbShowWorkstationName.Enabled = Not cbMonitorUserWks.Checked AndAlso Not (Me.cboLab.SelectedIndex = 0)
        ' OK is enabled when a real lab or a real class is chosen, and disabled when both are
        ' placeholders.
        If Me.cboLab.SelectedIndex <> 0 Then
            btnOk.Enabled = True
        Else
            If cboClasses.SelectedItem IsNot Nothing AndAlso Not DirectCast(cboClasses.SelectedItem, ListItem).ClassID.Equals(Guid.Empty) Then
                btnOk.Enabled = True
            Else
                btnOk.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the first entry whose class Guid, compared as text, equals the notebook's class. If
    ''' none matches, the selection is left unchanged.
    ''' </summary>
    Private Sub SetClassBasedOnNotebook()
        For index As Integer = 0 To cboClasses.Items.Count - 1
            Dim iGuid As System.Guid = DirectCast(cboClasses.Items(index), ListItem).ClassID
            If iGuid.ToString = preparedNB.ClassID.ToString Then
                cboClasses.SelectedIndex = index
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the selected item in the ComboBox to the selected class ID.
    ''' </summary>
    Private Sub SetClassName(ByVal pDClassID As Guid)
        ' Picks the first entry with the given class ID and then updates the class-monitoring
        ' option the same way the selection handler does.
        For x As Integer = 0 To cboClasses.Items.Count - 1
            If DirectCast(cboClasses.Items(x), ListItem).ClassID.ToString = pDClassID.ToString Then
                cboClasses.SelectedIndex = x
                Exit For
            End If
        Next
        cbMonitorUserWks.Enabled = (cboClasses.SelectedItem IsNot liSelectClass AndAlso bAllowDClass)
        If cbMonitorUserWks.Enabled = False Then cbMonitorUserWks.Checked = False
    End Sub

    ''' <summary>
    ''' Fills the class list with the placeholder first and then one entry per returned row. A
    ''' nonzero server code returns False, and the calling constructor stops.
    ''' </summary>
    Private Function FillClasses() As Boolean

        Dim myDS As New DataSet
        'Fill the combo boxes with the classes this moderator is a moderator of.
        Try
            RetCode = ServerCon.Srv.MCRGetModCombinedClasses(ServerCon.User.gNodeID, myDS, bAllowDClass)
            If RetCode <> 0 Then Return False

            cboClasses.Items.Add(liSelectClass)

            If myDS.Tables.Count > 0 Then
                If myDS.Tables(0).Rows.Count > 0 Then
                    For Each myDR As DataRow In myDS.Tables(0).Rows
                        cboClasses.Items.Add(New ListItem(CStr(myDR("name")), New Guid(myDR("dclassid").ToString)))
                        bHasClasses = True
                    Next
                End If
            End If
            ' A count of 2 means exactly one real class, so it is preselected. Otherwise the
            ' placeholder is selected.
            If cboClasses.Items.Count = 2 Then
                cboClasses.SelectedIndex = 1
            Else
                cboClasses.SelectedIndex = 0
            End If
            ' Class workstation monitoring starts ticked whenever it is allowed.
            cbMonitorUserWks.Enabled = bAllowDClass
            cbMonitorUserWks.Checked = bAllowDClass
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Fills the lab list with the placeholder first and selects it. The method always returns
    ''' True, so lab problems never stop the constructor.
    ''' </summary>
    Private Function FillLabs() As Boolean

        Dim myDS As New DataSet
        Dim mTemp As Integer = 0
        RetCode = ServerCon.Srv.MCRGetNordeDorLabs(ServerCon.User.gNodeID, myDS, mTemp)

        cboLab.Items.Add(liSelectLab)
        cboLab.SelectedIndex = 0

        If RetCode = 0 Then
            If myDS.Tables.Count <> 0 AndAlso myDS.Tables(0).Rows.Count <> 0 Then
                For Each myDR As DataRow In myDS.Tables(0).Rows
                    cboLab.Items.Add(New ListItem(myDR("DESCRIPTION").ToString, System.Convert.ToInt32(myDR("LABID"))))
                    bHasLabs = True
                Next

                ' Preselects the lab whose LabID equals mTemp as it stands after the server call.
                ' A value of 0 matches the placeholder.
                For index As Integer = 0 To cboLab.Items.Count - 1
                    If System.Convert.ToInt32(CType(cboLab.Items(index), ListItem).LabID) = mTemp Then
                        cboLab.SelectedIndex = index
                        Exit For
                    End If
                Next
            Else
                'no labs
                cboLab.Enabled = False

            End If
        Else
            ' A failed lab lookup only disables the lab list. RetCode is reset to 0 so the
            ' constructor does not report failure.
            cboLab.Enabled = False
            RetCode = 0
        End If

        Return True
    End Function

    ''' <summary>
    ''' Records the notebook and its tooltip. Unlike the Browse handler, it does not change the text
    ''' box.
    ''' </summary>
    Private Sub SetPreparedNotes(ByVal myNB As NoteBook)
        Me.ttPreparedNB.SetToolTip(Me.txtPrepared, myNB.PreparedNotesFileName)
        preparedNB = myNB
    End Sub

    ''' <summary>
    ''' Clicking the label toggles its check box.
    ''' </summary>
    Private Sub lblUseMedia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUseMedia.Click
        cbUseMedia.Checked = Not cbUseMedia.Checked
    End Sub

    Private Sub lblAudioCapture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAudioCapture.Click
        cbAudioCapture.Checked = Not cbAudioCapture.Checked
    End Sub

    ''' <summary>
    ''' Mirrors the check box's enabled state onto its label and grays the label when it is
    ''' disabled.
    ''' </summary>
    Private Sub cbAudioCapture_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAudioCapture.EnabledChanged
        lblAudioCapture.Enabled = cbAudioCapture.Enabled
        lblAudioCapture.ForeColor = CType(IIf(lblAudioCapture.Enabled, Drawing.Color.Black, Drawing.Color.Gray), System.Drawing.Color)
    End Sub

    Private Sub cbUseMedia_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUseMedia.EnabledChanged
        lblUseMedia.Enabled = cbUseMedia.Enabled
        lblUseMedia.ForeColor = CType(IIf(lblUseMedia.Enabled, Drawing.Color.Black, Drawing.Color.Gray), System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' Keeps the label shown or hidden together with its check box, since Load only sets the check
    ''' box's visibility.
    ''' </summary>
    Private Sub cbUseMedia_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUseMedia.VisibleChanged
        lblUseMedia.Visible = cbUseMedia.Visible
    End Sub

    Private Sub cbAudioCapture_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAudioCapture.VisibleChanged
        lblAudioCapture.Visible = cbAudioCapture.Visible
    End Sub

    ''' <summary>
    ''' The recording support check runs again before the device picker opens. Cancelling the picker
    ''' keeps the current device, and the label is refreshed either way.
    ''' </summary>
    Private Sub btnAudioCapture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAudioCapture.Click
        '
        ' Check to see if audio is supported
        '
        Dim iValue As Integer
        iValue = audioManager.SupportsRecording()
        If iValue = 0 Then
            Dim audioSelectInput As New frmAudioSelectInput()
            Dim devSelection As DialogResult = audioSelectInput.ShowDialog()
            If devSelection = DialogResult.OK Then
                recordingDevice = audioSelectInput.recordingDevice
            End If
            audioSelectInput.Dispose()
            lblDevice.Text = String.Format(My.Resources.Resources.UsingDevice, recordingDevice)
        Else
            MessageBox.Show(Errors.getMessage(iValue), My.Resources.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' When enabled, the option shows the saved preference; when disabled, it is unticked. The OK
    ''' handler saves the check box back to the preference only when a monitor is opened.
    ''' </summary>
    Private Sub cbShowWorkstationName_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShowWorkstationName.EnabledChanged
        If cbShowWorkstationName.Enabled Then
            cbShowWorkstationName.Checked = ServerCon.Preferences.ShowWorkstationName
        Else
            cbShowWorkstationName.Checked = False
        End If
    End Sub
End Class

Imports System.ComponentModel
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Client.GlobalHelpers
Imports NordeDor.ElviLio.Controls
Public Class frmSessionAdvanced2

    ''' <summary>
    ''' Set at the end of a constructor only when the server calls succeed, and cleared in the
    ''' Closed handler. While it is set, other code can read this dialog's choices before the chat
    ''' form activates.
    ''' </summary>
    Public Shared Instance As frmSessionAdvanced2
    Private _openNB As Boolean = False
    ''' <summary>
    ''' Public so the caller can check it after construction. Any non-zero value means a constructor
    ''' exited early, before the class list or Instance was set.
    ''' </summary>
    Public RetCode As Int32 = 0 ' 0 = successful sign on
    Private UserType As Enums.CUserType ' type of user - student or moderator
    Private preparedNB As NoteBook
    ''' <summary>
    ''' Combo box entry that pairs a class name with its ID. The combo box shows the ToString
    ''' result.
    ''' </summary>
    Private Class ListItem
        Public _gClassID As Guid
        Public Text As String
        Public Sub New(ByVal description As String, ByVal val As Guid)
            _gClassID = val
            Text = description
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public ReadOnly Property ClassID() As Guid
            Get
                Return _gClassID
            End Get
        End Property
        Public ReadOnly Property Display() As String
            Get
                Return Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Placeholder entry kept at index 0. Its Guid.Empty ID is how the other handlers recognise it.
    ''' </summary>
    Private sSelectClass As New ListItem(My.Resources.SelectClass, Guid.Empty)

    Private bUsingMedia As Boolean = False

    ' Constructor with no parameters
    Public Sub New()

        InitializeComponent()

        mdiNORDEDOR.Instance.LastPanelImported = Nothing

        ' Create instance of ActiveView  for given logged in user
        CurrentActiveView = New ActiveView(RetCode)
        If (RetCode <> 0) Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If

        ' Get the classes that the moderator can start from server
        If Not FillClasses() Then
            ' could not access server via services
            ' no classes available, so why even bother?
            Exit Sub
        End If
        ' The advanced group starts hidden, and the height worked out in Load leaves it out.
        ' cbAdvanced_CheckedChanged adds its height back when it is shown.
        grpModConfig.Visible = False

        '-- 050608 --
        ' a way to access this Form after construction 
        ' to retrieve information from the session start
        ' process before the inherited ChatForm has been activated - - avoids timing
        ' issues with PublishPresent/Audio/Video on web server startup -- these
        ' regions of the ChatForm are bypassed if the variables related here are set.
        Instance = Me

    End Sub
    ' Constructor with class ID
    Public Sub New(ByVal mDClassID As Guid, ByVal title As String, ByVal mUsingMedia As Boolean)

        InitializeComponent()

        mdiNORDEDOR.Instance.LastPanelImported = Nothing

        grpModConfig.Visible = False
        Text = title

        ' Create instance of ActiveView  for given logged in user
        CurrentActiveView = New ActiveView(RetCode)
        If (RetCode <> 0) Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If

        ' Get the classes that the moderator can start from server
        If Not FillClasses() Then
            ' could not access server via services
            ' no classes available, so why even bother?
            Exit Sub
        End If

        ' Runs after FillClasses because it searches the filled items. If no ID matches, the
        ' selection FillClasses made stays.
        SetClassName(mDClassID)
        bUsingMedia = mUsingMedia

        Instance = Me

    End Sub
    ' Constructor with Notebook parameters
    Public Sub New(ByVal myNB As NoteBook, ByVal myNBName As String, ByVal title As String, mUsingMedia As Boolean)

        InitializeComponent()

        mdiNORDEDOR.Instance.LastPanelImported = Nothing

        grpModConfig.Visible = False
        Text = title

        ' Create instance of ActiveView  for given logged in user
        CurrentActiveView = New ActiveView(RetCode)
        If (RetCode <> 0) Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If

        ' Get the classes that the moderator can start from server
        If Not FillClasses() Then
            ' could not access server via services
            ' no classes available, so why even bother?
            Exit Sub
        End If


        txtPrepared.Text = myNBName
        _openNB = True
        preparedNB = myNB
        bUsingMedia = mUsingMedia

        ''-- 050608 --
        '' a way to access this Form after construction 
        '' to retrieve information from the session start
        '' process before the inherited ChatForm has been activated - - avoids timing
        '' issues with PublishPresent/Audio/Video on web server startup -- these
        '' regions of the ChatForm are bypassed if the variables related here are set.
        Instance = Me
    End Sub
    ' Constructor with class ID and Notebook
    Public Sub New(ByVal mDClassID As Guid, ByVal mBook As NoteBook, ByVal title As String, ByVal mUsingMedia As Boolean)

        InitializeComponent()

        mdiNORDEDOR.Instance.LastPanelImported = Nothing

        grpModConfig.Visible = False
        Text = title

        ' Create instance of ActiveView  for given logged in user
        CurrentActiveView = New ActiveView(RetCode)
        If (RetCode <> 0) Then
            Log.WriteError(RetCode, "frmVisionMonitorStart2 could not get instance of ActiveView from server")
            Exit Sub
        End If

        ' Get the classes that the moderator can start from server
        If Not FillClasses() Then
            ' could not access server via services
            ' no classes available, so why even bother?
            Exit Sub
        End If

        ' mBook must not be Nothing here.
        txtPrepared.Text = mBook.PreparedNotesFileName
        preparedNB = mBook
        SetClassName(mDClassID)
        bUsingMedia = mUsingMedia

        '-- 050608 --
        ' a way to access this Form after construction 
        ' to retrieve information from the session start
        ' process before the inherited ChatForm has been activated - - avoids timing
        ' issues with PublishPresent/Audio/Video on web server startup -- these
        ' regions of the ChatForm are bypassed if the variables related here are set.
        Instance = Me

    End Sub

    Private CurrentActiveView As ActiveView
    Private Sub frmSessionAdvanced2_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' If the user is not signed on, the dialog closes before any layout or server query.
        If ServerCon.SignedOn Then
            ' board index will problably remain the same for multiple
            ' sessions but this shouldn't hurt.
            nudBoardO.Value = mdiNORDEDOR.Instance.Loader.BoardIndex
            ' offset is assumed always to be zero, but again this won't hurt
            nudSyncOff.Value = mdiNORDEDOR.Instance.Loader.SynchOffset
            ' 0-51403 Start
            ' If user checks to exit quietly, note it as selected
            cbQuietExit.Checked = mdiNORDEDOR.Instance.Loader.KillQuietlyOnSessEnd

            ' Always allow termination of session if group leader
            cbTerminateOnSessEnd.Checked = mdiNORDEDOR.Instance.Loader.TerminateSessionOnClose

            ' 0-51403 End

            If ((nudBoardO.Value = 0) And (nudSyncOff.Value = 0)) Then
                ' Board 0 with offset 0 maps to walkabout. Any pair other than (1, 0) maps to
                ' custom, for example board 2 with offset 0. (1, 0) keeps the designer default
                ' rbPrimary. btnOk_Click applies the reverse mapping.
                rbWalkAbout.Checked = True ' walkabout presentation
            ElseIf ((nudBoardO.Value <> 1) Or (nudSyncOff.Value <> 0)) Then
                rbCustom.Checked = True ' custom settings
            Else
                ' standard primary board
            End If

            ' A notebook's own file name and class replace what the constructor set.
            If (preparedNB IsNot Nothing) Then
                txtPrepared.Text = preparedNB.PreparedNotesFileName
                If (Not preparedNB.ClassID.Equals(Guid.Empty)) Then
                    SetClassBasedOnNotebook()
                End If
            End If

            ' Shown only if the user may use media with a non-zero media type and the caller says
            ' media is not already in use.
            cbUseMedia.Visible = (ServerCon.User.bAllowMedia AndAlso ServerCon.User.nMediaType <> CMediaUserType.MEDIAUSER_NONE AndAlso Not bUsingMedia)
            If cbUseMedia.Visible Then
                cbUseMedia.Checked = ServerCon.Preferences.UseMediaInSession
            End If

            ' Hidden when the title passed to the constructor equals the JoinSession text.
            cbAudioCapture.Visible = If((ServerCon.Srv.bAudioCapture AndAlso (Text <> My.Resources.JoinSession)), True, False)
            btnAudioCapture.Visible = cbAudioCapture.Visible
            lblDevice.Visible = cbAudioCapture.Visible
            If cbAudioCapture.Visible Then
                recordingDevice = ServerCon.Preferences.DefaultInputDevice
                Dim iError As Integer = ErrorTypes.Success
                iError = audioManager.SupportsRecording
                If iError = ErrorTypes.Success Then
                    Dim lrecordingDevices As List(Of String) = Audio.AudioCapture.RecordingDevices()
                    ' A saved device that is missing while others exist falls back to the default
                    ' device name. When no devices exist, the "no microphone" text is shown and
                    ' the box stays unchecked.
                    If Not lrecordingDevices.Contains(recordingDevice) And lrecordingDevices.Count > 0 Then
                        recordingDevice = My.Resources.DefaultAudioDevice
                    Else
                        ' If no microphone available, just display No Microphone
                        If lrecordingDevices.Count = 0 Then
                            recordingDevice = My.Resources.NoMicrophoneDetected
                        End If
                    End If
                    lblDevice.Text = String.Format(My.Resources.UsingDevice, recordingDevice)
                    cbAudioCapture.Checked = ServerCon.Preferences.UseAudioCaptureInSession And lrecordingDevices.Count <> 0
                Else
                    cbAudioCapture.Checked = False
                    cbAudioCapture.Enabled = False
                    btnAudioCapture.Enabled = False
                    Log.WriteError(iError, "Disabling start audio due to supported test failure")
                End If
            End If

            ' 28 is the height of the empty group. Each visible option adds its own height, so the
            ' group is shown only if something was added. For example, a 17-pixel checkbox plus a
            ' 13-pixel label gives 58.
            gbAudio.Height = 28
            gbAudio.Height += If(cbAudioCapture.Visible, cbAudioCapture.Height + lblDevice.Height, 0) + If(cbUseMedia.Visible, cbUseMedia.Height, 0)
            gbAudio.Visible = gbAudio.Height <> 28

            ' When the audio group is hidden, cbAdvanced moves up into its place. This must run
            ' after gbAudio's visibility is settled.
            cbAdvanced.Top = If(gbAudio.Visible, gbAudio.Bottom + 10, gbAudio.Top)
            grpModConfig.Top = cbAdvanced.Bottom + 10
            ' The height covers only the collapsed state. Showing the advanced group adds
            ' grpModConfig.Height.
            Me.Height = cbAdvanced.Bottom + 10 + btnOk.Height + 10 + btnCancel.Height + 10

            Dim dclassid As Guid = CType(cboClasses.SelectedItem, ListItem).ClassID
            ' A running session locks the save name, because the file already exists for that
            ' session.
            If (CurrentActiveView.GetClassSession(dclassid)) Then
                txtSaveName.Enabled = False
                txtSaveName.Text = My.Resources.SessionAlreadyStarted
            End If


            If txtSaveName.Enabled Then
                txtSaveName.Text = GlobalHelpers.DefaultClassName(cboClasses.SelectedItem.ToString())
                ' Save names are capped at 150 characters, the same as in
                ' cboClasses_SelectedIndexChanged.
                If txtSaveName.Text.Length > 150 Then
                    txtSaveName.Text = txtSaveName.Text.Substring(0, 150)
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub frmSessionAdvanced2_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Owner = Nothing
    End Sub

    Private Sub frmSessionAdvanced2_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Cleared so code that checks Instance does not act on a closed dialog.
        Instance = Nothing
    End Sub

    Private Sub txtSaveName_TextChanged(sender As Object, e As EventArgs) Handles txtSaveName.TextChanged
        ' A disabled box holds a status message, not a file name, so it is not filtered.
        If (Not txtSaveName.Enabled) Then Return
        Dim sName As String = txtSaveName.Text
        sName = StripInvalidPathChars(sName)
        sName = StripNonExtendedAsciiChars(sName)
        ' Assigning raises TextChanged again. The second pass finds nothing to strip and stops, so
        ' assigning only on a difference prevents recursion.
        If sName <> txtSaveName.Text Then
            txtSaveName.Text = sName
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Set the Cursor icon to the WaitCursor
        Cursor = Cursors.WaitCursor

        ' Uses the current selection. With the placeholder selected, Guid.Empty is passed.
        Dim frmOpen As frmSave = New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE, CType(cboClasses.SelectedItem, ListItem).ClassID, cboClasses.SelectedItem.ToString())
        frmOpen.Owner = Me
        Dim dr As DialogResult = frmOpen.ShowDialog()
        If (dr = Windows.Forms.DialogResult.OK) Then

            txtPrepared.Text = frmOpen.OpenedNotebook.PreparedNotesFileName
            ttPreparedNB.SetToolTip(txtPrepared, frmOpen.OpenedNotebook.PreparedNotesFileName)
            preparedNB = frmOpen.OpenedNotebook
        End If
        frmOpen.Dispose()

        ' Set the Cursor icon to the default icon
        Cursor = Cursors.Default

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim defaultName As String = GlobalHelpers.DefaultClassName(cboClasses.SelectedItem.ToString())

        ' Reference comparison against the placeholder instance. Once a real class is picked, the
        ' placeholder is removed and this cannot match.
        If (cboClasses.SelectedItem Is sSelectClass) Then
            MessageBox.Show(Me, My.Resources.SelectClassToStartSessionWarning, My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        ' change relative enabled PresentToStudentsx settings in the session document
        If (rbPrimary.Checked = True) Then
            mdiNORDEDOR.Instance.Loader.SynchOffset = 0
            mdiNORDEDOR.Instance.Loader.BoardIndex = 1
        ElseIf (rbWalkAbout.Checked = True) Then
            mdiNORDEDOR.Instance.Loader.SynchOffset = 0
            mdiNORDEDOR.Instance.Loader.BoardIndex = 0
        Else
            ' use spin control settings
            mdiNORDEDOR.Instance.Loader.SynchOffset = nudSyncOff.Value
            ' Decimal spin values are converted implicitly to the loader's types.
            mdiNORDEDOR.Instance.Loader.BoardIndex = nudBoardO.Value
        End If
        ' Published even when Nothing, so a notebook from an earlier session does not carry over.
        ' The index is reset only when a notebook is attached.
        mdiNORDEDOR.nbPreparedNotes = preparedNB
        If (preparedNB IsNot Nothing) Then
            mdiNORDEDOR.ResetPreparedNotesIndex()
            mdiNORDEDOR.boolPreparedNotes = True
        Else
            mdiNORDEDOR.boolPreparedNotes = False
        End If
        mdiNORDEDOR.Instance.Loader.KillingSessionQuietly = cbQuietExit.Checked ' 0-51403
        mdiNORDEDOR.Instance.Loader.TerminateSessionOnClose = cbTerminateOnSessEnd.Checked


        Dim _gClassName As String = String.Empty
        Dim _gClassID As Guid

        Dim currentView As ActiveView
        Dim eUserType As Enums.CUserType = Enums.CUserType.Student
        Dim bClassManager As Boolean = False

        _gClassID = CType(cboClasses.SelectedItem, ListItem).ClassID
        _gClassName = CType(cboClasses.SelectedItem, ListItem).ToString()

        ' A fresh view is fetched for the privilege check. If it fails, the dialog is cancelled
        ' without a message.
        currentView = New ActiveView(RetCode)
        If (RetCode = 0) Then
            ' Joining uses moderator rights only if the user holds them for this class. Starting
            ' always passes Moderator.
            If (currentView.ModeratorPrivelages(_gClassID) = True) Then
                eUserType = Enums.CUserType.Moderator
            Else
                eUserType = Enums.CUserType.Student
            End If
        Else
            DialogResult = DialogResult.Cancel
            Exit Sub
        End If

        ' 0-42535 -- first we need to check to see if a session is already running for this
        ' class.  If not,
        ' start a new session.  If a session is already running, then ask the user if
        ' they want to join.
        If (currentView.GetClassSession(_gClassID) = True) Then
            Dim retJoin As DialogResult = MessageBox.Show(Me, My.Resources.SessionAlreadyRunning, My.Resources.SessionExists, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Cursor.Current = Cursors.WaitCursor
            ' Answering No leaves DialogResult unset, so the dialog stays open and nothing is
            ' started.
            If (retJoin = vbYes) Then
                If (SessionHandlers.Session_Join(_gClassID, _gClassName, eUserType) = True) Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    ' Media is relaunched only if the user asked for it and the running session
                    ' does not have it active.
                    If cbUseMedia.Enabled And cbUseMedia.Checked And Not bUsingMedia Then
                        If ServerCon.SessionX IsNot Nothing AndAlso Not ServerCon.SessionX.MediaActive Then
                            mdiNORDEDOR.Instance.RelaunchMedia()
                        End If
                    End If
                Else
                    ' session start/join failure
                    ' warning dialog raised by called function
                    DialogResult = DialogResult.Cancel
                End If
                Exit Sub
            End If
        Else
            ' Start session!
            If (SessionHandlers.Session_Start(CType(cboClasses.SelectedItem, ListItem).ClassID, CType(cboClasses.SelectedItem, ListItem).ToString(), Enums.CUserType.Moderator, True, cbUseMedia.Checked) = True) Then ' 0-26214-refactor
                ' The media preference is saved only after a successful start.
                ServerCon.Preferences.UseMediaInSession = cbUseMedia.Checked
                Me.DialogResult = Windows.Forms.DialogResult.OK
                If cbAudioCapture.Checked Then
                    ' The controller is created once and then reused by later sessions.
                    If mdiNORDEDOR.Instance.audioController Is Nothing Then
                        mdiNORDEDOR.Instance.audioController = New audioManager
                    End If
                    ' Saved before recording starts, so the choice is kept even if StartRecording
                    ' fails.
                    ServerCon.Preferences.DefaultInputDevice = recordingDevice
                    Dim iError As Integer = mdiNORDEDOR.Instance.audioController.StartRecording(recordingDevice)
                    If iError = ErrorTypes.Success Then
                        mdiNORDEDOR.Instance.bMuteAudio.Visible = False
                        ' Mute is enabled only in a 32-bit process.
                        mdiNORDEDOR.Instance.bMuteAudio.Enabled = (IntPtr.Size = 4)
                        mdiNORDEDOR.Instance.bStartAudio.Enabled = False
                        mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.RecordingStartedSuccessfully)
                    Else
                        MessageBox.Show(Me, Errors.getMessage(iError), My.Resources.ErrorTitle, MessageBoxButtons.OK)
                    End If
                End If
                Dim sdi As New ElviLio.Commands.DefaultNotebookName
                ' Transmitted only if the user changed the name and did not clear it. An empty box
                ' or the untouched default sends nothing.
                If txtSaveName.Text <> defaultName And txtSaveName.Text <> String.Empty Then

                    sdi.DefaultName = txtSaveName.Text
                    ServerCon.SessionX.Transmit(New SessionDataInfo(ServerCon.User.strUserID, sdi))

                    ServerCon.SessionDoc.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, sdi.DefaultName)
                End If
                ' The chat type is pushed only when a default other than none is set.
                If (ServerCon.Preferences.VisionChatDefault <> ElviLio.Commands.SCode.None) Then
                    Dim CT As New ElviLio.Commands.ChatTypeUpdate(ServerCon.Preferences.VisionChatDefault, False)
                    ServerCon.SessionDoc.ChatControl.UpdateChatType(CT)
                    CT = Nothing
                End If

            Else
                ' session start/join failure
                ' warning dialog raised by called function
                DialogResult = DialogResult.Cancel
                Exit Sub
            End If
        End If
    End Sub

    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        lblIndex.Enabled = Not lblIndex.Enabled
        lblOffset.Enabled = Not lblOffset.Enabled
        nudSyncOff.Enabled = Not nudSyncOff.Enabled
        nudBoardO.Enabled = Not nudBoardO.Enabled
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cbAdvanced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAdvanced.CheckedChanged
        ' show advanced configuration grouping if checked
        grpModConfig.Visible = cbAdvanced.Checked
        If (grpModConfig.Visible) Then
            ' show advanced stuff
            Me.Height += grpModConfig.Height

            Dim activeScreen As Rectangle = Screen.GetWorkingArea(Location)
            ' If growing pushes the form below the working area, it is moved to the top of the
            ' area instead of being resized.
            If (Me.Bottom > activeScreen.Bottom) Then
                Me.Top = activeScreen.Top
            End If

        Else
            ' hide advanced stuff
            Me.Height -= grpModConfig.Height
        End If

    End Sub

    Private Sub cboClasses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboClasses.SelectedIndexChanged
        ' Once a real class is chosen, the placeholder is removed so it cannot be picked again.
        If (cboClasses.SelectedIndex > 0) Then
            cboClasses.Items.Remove(sSelectClass)
        End If
        Dim _gClassID As Guid
        Dim item As ListItem = CType(cboClasses.SelectedItem, ListItem)
        _gClassID = item.ClassID

        ' Only the placeholder carries Guid.Empty.
        If (Not _gClassID.Equals(Guid.Empty)) Then
            Dim _gClassName As String = String.Empty
            _gClassName = item.ToString()

            If (CurrentActiveView.GetClassSession(_gClassID) = False) Then
                txtSaveName.Enabled = True
                txtSaveName.Text = DefaultClassName(item.ToString())
                If txtSaveName.Text.Length > 150 Then
                    txtSaveName.Text = txtSaveName.Text.Substring(0, 150)
                End If
            Else
                txtSaveName.Enabled = False
                txtSaveName.Text = My.Resources.SessionAlreadyStarted
            End If
        Else
            txtSaveName.Text = ""
            txtSaveName.Enabled = False
        End If
    End Sub

    Private Sub SetClassBasedOnNotebook()
        ' traverse the cboClasses searching for the class ID that matches
        Dim curclassid As Guid
        For i As Integer = 0 To cboClasses.Items.Count - 1
            curclassid = CType(cboClasses.Items.Item(i), ListItem).ClassID
            ' Comparing the string forms gives the same result as comparing the Guids.
            If (curclassid.ToString() = preparedNB.ClassID.ToString()) Then
                ' set this as selected within combo box
                cboClasses.SelectedIndex = i
                Exit For ' end the loop because we found it
            Else
                ' continute searching
            End If
        Next
    End Sub

    Private Sub SetClassName(ByVal pDClassID As Guid)
        ' traverse the cboClasses searching for the class ID that matches
        For i As Integer = 0 To cboClasses.Items.Count - 1
            If (CType(cboClasses.Items.Item(i), ListItem).ClassID.ToString() = pDClassID.ToString()) Then
                ' set this as selected within combo box
                cboClasses.SelectedIndex = i
                Exit For ' end the loop because we found it
            Else
                ' continute searching
            End If
        Next
    End Sub


    Private Function FillClasses() As Boolean
        ' Fill drop down list from the active classes

        Dim ds As New DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim li As ListItem
        Dim strName As String
        Dim dClassID As Guid

        Try

            ' Get all Classes
            RetCode = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, ds)
            If (RetCode <> 0) Then
                ' Could not access the server
                Return False
            End If

            ' 0-25924 Start
            cboClasses.Items.Add(sSelectClass)

            ' 0-25924 end
            ' Get all classes where the current user is teacher
            If (ds.Tables.Count > 0) Then
                If (ds.Tables(0).Rows.Count > 0) Then
                    dt = ds.Tables(0)

                    For Each dr In dt.Rows
                        ' Only rows with dclassusertypeid 1 are listed.
                        If (dr("dclassusertypeid") = 1) Then
                            strName = dr("name")
                            ' A dclassid that is not in Guid format throws. The exception is
                            ' logged below, the items added so far stay, and the function still
                            ' returns True.
                            dClassID = New Guid(dr("dclassid").ToString())

                            li = New ListItem(strName, dClassID)

                            cboClasses.Items.Add(li)
                        End If
                    Next
                End If
            End If
            ' A count of 2 means the placeholder plus exactly one class, so that class is
            ' preselected. Otherwise the placeholder stays selected.
            If (cboClasses.Items.Count = 2) Then
                cboClasses.SelectedIndex = 1
            Else
                cboClasses.SelectedIndex = 0
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return True
    End Function


    Private Sub SetPreparedNotes(ByVal myNB As NoteBook)
        ttPreparedNB.SetToolTip(txtPrepared, myNB.PreparedNotesFileName)
        Me.preparedNB = myNB
    End Sub


    ''' <summary>
    ''' The LabelX is not linked to the checkbox, so clicking the label toggles it directly.
    ''' </summary>
    Private Sub lblUseMedia_Click(sender As Object, e As EventArgs) Handles lblUseMedia.Click
        cbUseMedia.Checked = Not cbUseMedia.Checked
    End Sub

    Private Sub lblAudioCapture_Click(sender As Object, e As EventArgs) Handles lblAudioCapture.Click
        cbAudioCapture.Checked = Not cbAudioCapture.Checked
    End Sub


    Private Sub cbAudioCapture_EnabledChanged(sender As Object, e As EventArgs) Handles cbAudioCapture.EnabledChanged
        lblAudioCapture.Enabled = cbAudioCapture.Enabled
        lblAudioCapture.ForeColor = IIf(lblAudioCapture.Enabled, Color.Black, Color.Gray)
    End Sub

    Private Sub cbUseMedia_EnabledChanged(sender As Object, e As EventArgs) Handles cbUseMedia.EnabledChanged
        lblUseMedia.Enabled = cbUseMedia.Enabled
        lblUseMedia.ForeColor = IIf(lblUseMedia.Enabled, Color.Black, Color.Gray)
    End Sub

    Private Sub cbUseMedia_VisibleChanged(sender As Object, e As EventArgs) Handles cbUseMedia.VisibleChanged
        lblUseMedia.Visible = cbUseMedia.Visible
    End Sub

    Private Sub cbAudioCapture_VisibleChanged(sender As Object, e As EventArgs) Handles cbAudioCapture.VisibleChanged
        lblAudioCapture.Visible = cbAudioCapture.Visible
    End Sub

    ''' <summary>
    ''' The initial value is replaced in Load by the saved preference when audio capture is shown.
    ''' </summary>
    Dim recordingDevice As String = My.Resources.DefaultAudioDevice
    Private Sub btnAudioCapture_Click(sender As Object, e As EventArgs) Handles btnAudioCapture.Click
        Dim iError As Integer = audioManager.SupportsRecording
        If iError = ErrorTypes.Success Then
            Dim frmStartAudioSelect As New frmAudioSelectInput
            Dim drStartAudio As DialogResult = frmStartAudioSelect.ShowDialog()
            If (drStartAudio = Windows.Forms.DialogResult.OK) Then
                recordingDevice = frmStartAudioSelect.recordingDevice
            End If
            frmStartAudioSelect.Dispose()
            ' Refreshed even on Cancel, so the label always shows the device that will be used.
            lblDevice.Text = String.Format(My.Resources.UsingDevice, recordingDevice)

        Else
            MessageBox.Show(Errors.getMessage(iError), My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
End Class

' Shows a dialog that starts, switches or ends a screen broadcast in the current session.
' LoadBroadcasters fetches the session's participants from the server and fills a list with
' everyone except the current user, then enables the bandwidth and broadcaster options based on
' the row count. Start and Switch build a DemoMode command (the moderator or a chosen participant
' as broadcaster) and transmit it. When the user is moderator, the same command is also applied
' locally through clsDemonstrationMode. Load sets the shared instance and adds the main-window
' handlers, and Closing undoes both.
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.Ribbon
Imports NordeDor.ElviLio.Controls.Ribbon.Tabs
Imports NordeDor.ElviLio.Controls.Ribbon.Galleries


Public Class frmDMBasicInit
    ''' <summary>
    ''' Participant table from the last LoadBroadcasters call, set to Nothing when it has no rows;
    ''' SelectedBroadcasterID walks it, so it must match what the list shows. The local of the same
    ''' name in ParticipantsConnected shadows it.
    ''' </summary>
    Private dtParticipants As DataTable
    ''' <summary>
    ''' Set on Load and cleared on Closing, so Instance returns Nothing whenever no dialog is
    ''' loaded.
    ''' </summary>
    Private Shared m_Instance As frmDMBasicInit = Nothing
    ''' <summary>
    ''' Set to True after this dialog sends a start command; nothing in this class sets it back.
    ''' </summary>
    Public Shared bIStartedDemo As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Friend Shared ReadOnly Property Instance() As frmDMBasicInit
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Queries the server afresh rather than using the cached table, and returns True on the first
    ''' row whose DClassUsertypeID is 0. Before returning False it checks rbMod, so a start with no
    ''' such participant falls back to the moderator broadcasting.
    ''' </summary>
    Private Function ParticipantsConnected() As Boolean
        Dim ds As New DataSet
        Dim status As Integer = Srv.GetSessionUsers(User.gNodeID, SessionX.ClassID, ds, NordeDor.Common.UserType.Participant)
        Dim dtParticipants As DataTable
        dtParticipants = ds.Tables("DEX")
        If Not dtParticipants Is Nothing Then
            For Each dr As DataRow In dtParticipants.Rows
                If dr("DClassUsertypeID") = 0 Then
                    Return True
                End If
            Next
        End If
        rbMod.Checked = True
        Return False
    End Function


    ''' <summary>
    ''' The button's text chooses the action: if it reads StartBroadcast a broadcast is started,
    ''' otherwise (Load sets it to EndBroadcastScreen while a demonstration runs) the running one is
    ''' closed.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If Not SignedOn Then
            MsgBox(My.Resources.velravex.MustBeSignedOnToBroadcastScreen)
            Exit Sub
        End If
        If btnStart.Text = My.Resources.Resources.StartBroadcast Then
            If Not ParticipantsConnected() Then
                ' The user can still go ahead with no participants by answering Yes;
                ' ParticipantsConnected has already switched to moderator mode by then.
                Dim dr As DialogResult = MessageBox.Show(String.Format(My.Resources.Resources.NoParticipantsInSessionMessage, Environment.NewLine), _
                  My.Resources.Resources.NoParticipantsConnected, _
                  MessageBoxButtons.YesNo, _
                  MessageBoxIcon.Question)
                If dr = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            ' CInt(True) is -1 in VB, so Abs gives 1 for low bandwidth and 0 for high.
            Dim iMiniScreenState As Integer = Math.Abs(CInt(rbLowBandwidth.Checked))
            Dim height As Integer = Screen.PrimaryScreen.Bounds.Height
            Dim width As Integer = Screen.PrimaryScreen.Bounds.Width
            ' Low bandwidth caps the capture size whatever the screen is: a 1920x1080 screen is
            ' sent as 800x600.
            If iMiniScreenState = 1 Then
                height = 600
                width = 800
            End If
            Dim dm As New DemoMode
            If rbMod.Checked Then
                ' The moderator broadcasts itself, so its own ID fills both user arguments, and
                ' only this branch marks the demonstration as running.
                dm = New DemoMode(CmdType.CI_START_DEMO_MODE, 500, 1000, width, height, User.strUserID, User.strUserID, iMiniScreenState)
                SessionX.bDemonstrationRunning = True
            Else
                ' Here the broadcaster ID comes from the list selection, mapped back to a table
                ' row by SelectedBroadcasterID.
                dm = New DemoMode(CmdType.CI_START_RECEIVING_NODE, 500, 1000, width, height, SelectedBroadcasterID(), User.strUserID, iMiniScreenState)
            End If

            ' The command goes to the session first; only a moderator then also applies it
            ' locally.
            SessionDoc.transmitCmd(dm)
            If SessionDoc.Moderator Then

                ' Both branches pick the bandwidth mode from the radio buttons and copy its
                ' Interval into BroadcasterTimeDelay before passing the command on. They differ
                ' only in whether a new controller is created and stored in
                ' mdiNORDEDOR.DemoControl first.
                If clsDemonstrationMode.Instance Is Nothing Then
                    mdiNORDEDOR.DemoControl = New clsDemonstrationMode
                    If rbHighBandwidth.Checked Then
                        mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("High")
                    Else
                        mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("Low")
                    End If
                    dm.BroadcasterTimeDelay = mdiNORDEDOR.DemoControl.theBandwidthMode.Interval
                    clsDemonstrationMode.Instance.HandleDemoCommand(dm)

                Else
                    If rbHighBandwidth.Checked Then
                        mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("High")
                    Else
                        mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("Low")
                    End If
                    dm.BroadcasterTimeDelay = mdiNORDEDOR.DemoControl.theBandwidthMode.Interval
                    clsDemonstrationMode.Instance.HandleDemoCommand(dm)
                End If
            End If
            bIStartedDemo = True
            ' A visible projector window is hidden for the broadcast, and the user is told why
            ' through the notify icon.
            If Not frmProjectorMode.Instance Is Nothing AndAlso frmProjectorMode.Instance.Visible Then
                frmProjectorMode.Instance.Visible = False
                mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.velravex.ProjectorHiddenWhileBroadcasting)
            End If
            Me.Close()
        Else
            clsDemonstrationMode.CloseDemonstration()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the broadcaster list from a fresh server query and resets the option controls to
    ''' match.
    ''' </summary>
    Private Sub LoadBroadcasters()
        lbBroadcaster.Items.Clear()
        Dim ds As New DataSet
        Dim status As Integer = Srv.GetSessionUsers(User.gNodeID, SessionX.ClassID, ds, NordeDor.Common.UserType.Participant)
        dtParticipants = ds.Tables("DEX")

        If Not dtParticipants Is Nothing Then
            ' A row count above SessionX.DemoModeLimit forces low bandwidth and disables high.
            ' With a limit of 10, 12 rows lock the choice to low, while 10 rows leave both
            ' available. The count includes the current user's row if it is present.
            If dtParticipants.Rows.Count > SessionX.DemoModeLimit Then
                rbLowBandwidth.Checked = True
                rbHighBandwidth.Enabled = False
            Else
                rbLowBandwidth.Enabled = True
                rbHighBandwidth.Enabled = True
            End If
            rbPart.Enabled = True
            btnStart.Enabled = True
            Dim i As Integer = 0
            lbBroadcaster.BeginUpdate()
            For i = 0 To dtParticipants.Rows.Count - 1
                ' The current user is skipped here and in SelectedBroadcasterID alike, so list
                ' index n is the n-th row that is not the user.
                If Not dtParticipants.Rows(i)("DUserID").Equals(User.strUserID) Then
                    If Preferences.StatusUseNames Then
                        lbBroadcaster.Items.Add(dtParticipants.Rows(i)("LastName") & ", " & dtParticipants.Rows(i)("FirstName"))
                    Else
                        lbBroadcaster.Items.Add(dtParticipants.Rows(i)("DUserID"))
                    End If
                End If
            Next
            lbBroadcaster.EndUpdate()

            If dtParticipants.Rows.Count = 0 Then
                dtParticipants = Nothing
            End If
            ' If nobody but the current user is listed, the only possible broadcaster is the
            ' moderator, so participant mode is turned off.
            If lbBroadcaster.Items.Count = 0 Then
                rbMod.Checked = True
                rbPart.Enabled = False
            End If
        Else
            ' With no DEX table returned, both bandwidth options are disabled and a placeholder
            ' text item takes the list's place.
            rbLowBandwidth.Enabled = False
            rbHighBandwidth.Enabled = False
            lbBroadcaster.Items.Add(My.Resources.Resources.NoParticipantsInSession)
            rbMod.Checked = True
            rbPart.Enabled = False
        End If
        
    End Sub

    ''' <summary>
    ''' Counts the selected index down over rows that are not the current user. With rows A, self, B
    ''' and selection 1, A takes the index to 0, self is skipped, and B is returned. A selection of
    ''' -1 never reaches zero, so Nothing is returned.
    ''' </summary>
    Private Function SelectedBroadcasterID() As String
        Dim iIndex As Integer = lbBroadcaster.SelectedIndex
        For Each dr As DataRow In dtParticipants.Rows
            If Not dr("DUserID").Equals(User.strUserID) Then
                If iIndex = 0 Then Return dr("DUserID").ToString
                iIndex -= 1
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reloads the list so entries switch between "Last, First" and user IDs when the name
    ''' preference changes.
    ''' </summary>
    Private Sub UserNamePreferenceChangedHandler(ByVal value As Boolean)
        LoadBroadcasters()
    End Sub


    Private Sub frmDMBasicInit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_Instance = Me
        ' These let the main window refresh or close this dialog; Closing removes the same
        ' handlers so the closed form is not called again.
        AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf Me.UserNamePreferenceChangedHandler
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf Me.closeWindow
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf Me.closeWindow
        LoadBroadcasters()
        ' While a demonstration runs, the start button becomes an end button and Switch is
        ' offered.
        If SessionX.bDemonstrationRunning Then
            btnSwitch.Visible = True
            btnStart.Text = My.Resources.velravex.EndBroadcastScreen
        End If
    End Sub


    Private Sub closeWindow()
        Me.Close()
    End Sub

    Private Sub frmDMBasicInit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf Me.UserNamePreferenceChangedHandler
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf Me.closeWindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf Me.closeWindow
        Me.Owner = Nothing

        m_Instance = Nothing
    End Sub

    ''' <summary>
    ''' Flips the list's enabled state on each change of rbPart; when enabled, the first entry is
    ''' selected so SelectedBroadcasterID has an index to map.
    ''' </summary>
    Private Sub rbPart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPart.CheckedChanged
        lbBroadcaster.Enabled = Not lbBroadcaster.Enabled
        If lbBroadcaster.Enabled Then
            lbBroadcaster.SelectedIndex = 0
        Else
            lbBroadcaster.SelectedItem = ""
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Me.Cursor = Cursors.WaitCursor
        LoadBroadcasters()
        ' The reload clears the list, so the first entry is selected again when participant mode
        ' is active.
        If lbBroadcaster.Enabled Then lbBroadcaster.SelectedIndex = 0
        Me.Cursor = Cursors.Default
    End Sub

   
    ''' <summary>
    ''' Ends the current demonstration and immediately starts a new one with the current choices,
    ''' provided projector mode is off and the user is signed on.
    ''' </summary>
    Private Sub btnSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwitch.Click
        If mdiNORDEDOR.Instance.isProjectorMode Then
            MessageBox.Show(Me, My.Resources.velravex.ExitProjectorModeToBroadcastScreen, My.Resources.velravex.DemonstrationMode, MessageBoxButtons.OK)
            Exit Sub
        End If
        If Not SignedOn Then
            MsgBox(My.Resources.velravex.MustBeSignedOnToBroadcastScreen)
            Exit Sub
        End If
        ' The end command is sent and applied locally before the new start command, creating the
        ' controller first if none exists.
        Dim dm As New DemoMode(CmdType.CI_END_DEMO_MODE)
        SessionDoc.transmitCmd(dm)
        If SessionDoc.Moderator Then
            If clsDemonstrationMode.Instance Is Nothing Then
                mdiNORDEDOR.DemoControl = New clsDemonstrationMode
                clsDemonstrationMode.Instance.HandleDemoCommand(dm)
            Else
                clsDemonstrationMode.Instance.HandleDemoCommand(dm)
            End If
        End If
        dm = New DemoMode
        Dim iMiniScreenState As Integer = Math.Abs(CInt(rbLowBandwidth.Checked))
        Dim height As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim width As Integer = Screen.PrimaryScreen.Bounds.Width
        ' Screen size here follows rbHighBandwidth rather than iMiniScreenState, with low
        ' bandwidth again using 800x600.
        If rbHighBandwidth.Checked Then
            mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("High")
        Else
            mdiNORDEDOR.DemoControl.theBandwidthMode = New clsDemonstrationMode.BandwidthMode("Low")
            height = 600
            width = 800
        End If


        If rbMod.Checked Then
            dm = New DemoMode(CmdType.CI_START_DEMO_MODE, 400, 1000, width, height, User.strUserID, User.strUserID, iMiniScreenState)
            SessionX.bDemonstrationRunning = True
        Else
            dm = New DemoMode(CmdType.CI_START_RECEIVING_NODE, 400, 1000, width, height, SelectedBroadcasterID(), User.strUserID, iMiniScreenState)

        End If

        SessionDoc.transmitCmd(dm)
        If SessionDoc.Moderator Then
            ' The Interval of the bandwidth mode chosen above is copied into the command before
            ' the moderator applies it locally.
            dm.BroadcasterTimeDelay = mdiNORDEDOR.DemoControl.theBandwidthMode.Interval
            clsDemonstrationMode.Instance.HandleDemoCommand(dm)

        End If
        Me.Close()
    End Sub
End Class

Imports NordeDor.Common
Imports System.Linq
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Interop

''' <summary>
''' Teacher-side demonstration controller that only works as the broadcaster. Receiver-only paths
''' just log an error. The shared Instance is whichever object was constructed last.
''' </summary>
Public Class clsDemonstrationModeMonitor


    Public demoType As dType
    Public recDelay As Integer
    Public broadDelay As Integer
    Public theBandwidthMode As BandwidthMode

    Public IsRunning As Boolean

    Private frameQ As Queue(Of ElviLio.Graphics.Frame)

    Private WithEvents hideNotify As New Timer
    Private demoInfoIcon As NotifyIcon

    Private WithEvents timerReceiver As New Timer
    Private WithEvents timerBroadcaster As New Timer

    Private Demonstration As NordeDor.Demonstration.NordeDorDemonstration

    Public Shared WithEvents DMBroadcaster As frmDMBroadcaster

    ''' <summary>
    ''' Does nothing unless an instance exists and is running. The stop command goes out to other
    ''' participants first and is then applied locally, which resets IsRunning and demoType.
    ''' </summary>
    Public Shared Sub CloseDemonstration()
        Try
            If Instance IsNot Nothing Then
                If Instance.IsRunning Then
                    Dim theCmd As MonitorDemoMode = New MonitorDemoMode(CmdType.StopDemo)
                    If Instance.demoType = clsDemonstrationModeMonitor.dType.Broadcaster OrElse frmMonitor2.Instance IsNot Nothing Then

                        mdiNORDEDOR.Instance.btnBroadcastMonitor.Checked = False

                        If frmMonitor2.Instance IsNot Nothing Then
                            frmMonitor2.Instance.SendDemoCommand(theCmd)
                            Threading.Thread.Sleep(250)
                        End If
                    End If

                    Instance.HandleDemoCommand(theCmd)

                    If frmMonitor2.Instance IsNot Nothing Then
                        mdiNORDEDOR.Instance.SetMenusAndToolbarState()
                    End If
                End If
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Private Shared m_Instance As clsDemonstrationModeMonitor = Nothing
    Friend Shared ReadOnly Property Instance As clsDemonstrationModeMonitor
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub New()
        ' Each construction replaces the shared instance.
        m_Instance = Me
        timerReceiver.Enabled = False
        timerBroadcaster.Enabled = False

        Demonstration = New NordeDor.Demonstration.NordeDorDemonstration(NordeDor.Demonstration.DemoParent.Monitor, New NordeDor.Demonstration.DemonstrationBaseFactory(), mdiNORDEDOR.Instance.Handle)

        frameQ = New Queue(Of ElviLio.Graphics.Frame)

        demoType = dType.NotParticipating
    End Sub

    Public Event ChangeSendSpeedForDemo(ByVal high As Boolean)
    Public DemoPaused As Boolean = False
    ''' <summary>
    ''' Command types not listed here are ignored.
    ''' </summary>
    Public Sub HandleDemoCommand(ByVal cmd As MonitorDemoMode)
        Select Case cmd.MyCmd
            Case CmdType.RequestToStartDemo
                RequestedToStartDemonstration(cmd)
            Case CmdType.SetDisplaySize
                ResizeDemonstration(cmd)
            Case CmdType.StartDemo
                StartDemonstration(cmd)
            Case CmdType.StopDemo
                StopDemonstration(cmd)
        End Select
    End Sub

    ''' <summary>
    ''' This machine broadcasts only when the command names the signed-on user ID. Any other
    ''' broadcaster makes it a receiver, which only logs, although IsRunning is already set true.
    ''' </summary>
    Private Sub StartDemonstration(ByVal cmd As MonitorDemoMode)
        Me.IsRunning = True

        Me.broadDelay = cmd.BroadcasterTimeDelay
        Me.recDelay = cmd.ReceiverTimeDelay
        If cmd.Broadcaster = ServerCon.User.strUserID Then
            demoType = dType.Broadcaster
            theBandwidthMode = New BandwidthMode(cmd.Bandwidth)
            Demonstration.initBroadcasting()
        Else
            demoType = dType.Receiver
        End If

        If demoType = dType.Receiver Then
            Log.WriteError("Erroneous call to StartDemonstration as receiver.")
        ElseIf demoType = dType.Broadcaster Then
            If frmMonitor2.Instance IsNot Nothing Then
                Dim theBroadcast As frmDMBroadcasterMonitor = frmDMBroadcasterMonitor.Instance
                If theBroadcast Is Nothing Then
                    theBroadcast = New frmDMBroadcasterMonitor()
                    theBroadcast.Show()
                Else
                    theBroadcast.Activate()
                End If

                theBroadcast.SetBandwidthMode(theBandwidthMode.Type)
                RaiseEvent ChangeSendSpeedForDemo(theBandwidthMode.Type = BandwidthMode.BandwidthType.High)
            End If
            ' Sends the first frame at once instead of waiting one timer interval.
            createFrame()
            ' A Windows Forms timer rejects an interval below 1 ms, so broadDelay must be
            ' positive.
            timerBroadcaster.Interval = broadDelay
            timerBroadcaster.Enabled = True
            timerBroadcaster.Start()
        End If
    End Sub

    ''' <summary>
    ''' Whatever the role, this always clears IsRunning, resets demoType and signals the slow send
    ''' speed.
    ''' </summary>
    Private Sub StopDemonstration(ByVal cmd As MonitorDemoMode)
        Me.IsRunning = False
        If frmDMBroadcaster.Instance IsNot Nothing Then
            frmDMBroadcaster.Instance.Close()
        End If

        If demoType = dType.Receiver Then
            Log.WriteError("Erroneous call to StopDemonstration with demotype of receiver")
        ElseIf demoType = dType.Broadcaster Then
            timerBroadcaster.Stop()
            timerBroadcaster.Enabled = False

            Me.Demonstration.stopBroadcasting()
            If frmDMBroadcasterMonitor.Instance IsNot Nothing Then
                frmDMBroadcasterMonitor.Instance.Close()
            End If
        End If

        RaiseEvent ChangeSendSpeedForDemo(False)
        demoType = dType.NotParticipating
    End Sub

    Private Sub RequestedToStartDemonstration(ByVal cmd As MonitorDemoMode)
        If cmd.Broadcaster = ServerCon.User.strUserID Then
            Log.WriteError("Errorneous call to RequestedToStartDemonstration for Monitor")
        End If
    End Sub

    Private Sub ResizeDemonstration(ByVal cmd As MonitorDemoMode)
        Log.WriteError("Errorneous call to ResizeDemonstration for Monitor")
    End Sub

    Public Sub HandleFrame(ByVal frame As ElviLio.Graphics.Frame)
        Log.WriteError("Errorneous call to HandleFrame for Monitor")
    End Sub


    Private Sub timerBroadcaster_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timerBroadcaster.Tick
        createFrame()
    End Sub

    ''' <summary>
    ''' Throttles on frames still queued for sending. High bandwidth sends while fewer than 3 are
    ''' outstanding, so up to 3 can be queued; low sends only when none is. Nothing is sent while
    ''' paused. Exceptions are logged and not rethrown, so the timer keeps ticking.
    ''' </summary>
    Public Sub createFrame()
        Try
            ' A lost sign-on or a closed monitor window ends the demonstration from within the
            ' tick.
            If Not ServerCon.SignedOn OrElse frmMonitor2.Instance Is Nothing Then
                CloseDemonstration()
            Else
                Dim count As Integer = 3
                Dim outcount As Integer = frmMonitor2.Instance.OutCount
                If theBandwidthMode.Type = BandwidthMode.BandwidthType.Low Then
                    count = 1
                End If
                If outcount < count AndAlso Not DemoPaused Then
                    ' The enum value is passed as a number: High is 0 and Low is 1.
                    Dim frame As ElviLio.Graphics.Frame = Demonstration.createFrame(CInt(theBandwidthMode.Type))
                    ' Every frame gets a fresh ID, even when the screen has not changed.
                    frame.UniqueID = Guid.NewGuid()

                    frmMonitor2.Instance.SendDemoFrame(frame)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub timerReceiver_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timerReceiver.Tick
        If Not ServerCon.SignedOn Then
            CloseDemonstration()
        Else
            Log.WriteError("Errorneous call to timerReceiver_Tick for Monitor")
        End If
    End Sub

    ''' <summary>
    ''' The new size is sent only when the demonstration reports that the display change affected
    ''' it.
    ''' </summary>
    Public Sub DisplaySettingsChanged(newBounds As System.Drawing.Rectangle)
        If Me.IsRunning AndAlso demoType = dType.Broadcaster Then
            If Demonstration.DisplaySettingsChanged(newBounds) Then
                Dim theCmd As New MonitorDemoMode(newBounds.Width, newBounds.Height)
                frmMonitor2.Instance.SendDemoCommand(theCmd)
            End If
        End If
    End Sub

    Public Sub ChangeDemoBandwidth(type As BandwidthMode.BandwidthType)
        ' Switching to the current type is a no-op.
        If Me.IsRunning AndAlso demoType = dType.Broadcaster AndAlso theBandwidthMode.Type <> type Then
            Log.WriteFormatted("Changing Demo Bandwidth", type.ToString())

            ' The timer stays off while broadcasting is reinitialised, so no tick builds a frame
            ' in the middle of the switch.
            timerBroadcaster.Enabled = False

            theBandwidthMode = New BandwidthMode(type)
            Demonstration.initBroadcasting()
            Dim theCmd As MonitorDemoMode = GetDemoCommand(type)
            frmMonitor2.Instance.SendDemoCommand(theCmd)

            ' These delays come from GetDemoCommand. For example, Low gives a 5000 ms broadcaster
            ' interval.
            broadDelay = theCmd.BroadcasterTimeDelay
            recDelay = theCmd.ReceiverTimeDelay
            timerBroadcaster.Interval = broadDelay
            timerBroadcaster.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Low bandwidth fixes the capture size at 800x600. High uses the full primary screen bounds.
    ''' The user ID fills both user fields of the command.
    ''' </summary>
    Public Function GetDemoCommand(ByVal high As BandwidthMode.BandwidthType) As MonitorDemoMode
        Dim theDemoMode As Integer = high
        Dim theCmd As MonitorDemoMode

        Dim bmheight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim bmwidth As Integer = Screen.PrimaryScreen.Bounds.Width

        If high = BandwidthMode.BandwidthType.Low Then
            bmheight = 600
            bmwidth = 800
        End If

        theCmd = New MonitorDemoMode(CmdType.StartDemo, 500, 1000, bmwidth, bmheight, ServerCon.User.strUserID, ServerCon.User.strUserID, theDemoMode)
        Dim theBandwidth As BandwidthMode = New BandwidthMode(theCmd.Bandwidth)
        ' The fixed delay passed to the constructor is replaced by the bandwidth interval: 1000 ms
        ' for High, 5000 ms for Low.
        theCmd.BroadcasterTimeDelay = theBandwidth.Interval

        Return theCmd
    End Function

    ''' <summary>
    ''' Picks the active notebook, else the first open notebook, else a new one.
    ''' </summary>
    Public Sub CaptureCurrent()
        Dim bmap As Image
        If Me.demoType = clsDemonstrationModeMonitor.dType.Broadcaster Then
            bmap = Me.Demonstration.CaptureCurrentPrimaryScreen()
        Else
            bmap = Nothing
            Log.WriteError("Errorneous call to CaptureCurrent for Monitor")
            Return
        End If

        Dim doc As frmDocument = Nothing
        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
            doc = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
        Else
            For Each newDoc In mdiNORDEDOR.Instance.MdiChildren.OfType(Of frmDocument)()
                doc = newDoc
                Exit For
            Next

            If doc Is Nothing Then
                doc = mdiNORDEDOR.Instance.NewNotebook()
            End If
        End If

        mdiNORDEDOR.Instance.Activate()
        ' An untouched notebook takes the shot on its current page. Otherwise a new page is
        ' appended, listed in the film strip, sent to the session if one is active, shown, and
        ' then pasted into.
        If doc.Inboxes.dScroll.isVirginNotebook Then
            doc.Activate()
            doc.Inboxes.pasteDemoShot(bmap)
            mdiNORDEDOR.Instance.imageCache.AddPageToQueue(doc.Inboxes.dScroll.Book.GetPages(doc.Inboxes.dScroll.activePage), doc.Inboxes.dScroll.activePage, doc.MyFilmStrip.ID, doc.Tag, Not doc.Inboxes.dScroll.InSession)
        Else
            Dim thePage As ElviLio.Controls.Page = New ElviLio.Controls.Page()

            doc.Activate()
            doc.Inboxes.dScroll.AddPage(thePage)
            doc.MyFilmStrip.addImage(thePage.UniqueID, "", doc.Inboxes.dScroll.PageCount, True)
            If doc.Inboxes.dScroll.InSession Then
                doc.transmitObj(thePage, 0)
            End If

            doc.Inboxes.dScroll.JumpToPanel(doc.Inboxes.dScroll.PageCount)
            doc.Inboxes.pasteDemoShot(bmap)
            mdiNORDEDOR.Instance.imageCache.AddPageToQueue(doc.Inboxes.dScroll.Book.GetPages(doc.Inboxes.dScroll.PageCount), doc.Inboxes.dScroll.PageCount, doc.MyFilmStrip.ID, doc.Tag, Not doc.Inboxes.dScroll.InSession)
        End If
    End Sub

    ''' <summary>
    ''' One-shot: hides the icon and stops, so it fires once per start.
    ''' </summary>
    Private Sub hideNotify_Tick(sender As Object, e As EventArgs) Handles hideNotify.Tick
        demoInfoIcon.Visible = False
        hideNotify.Stop()
    End Sub

    ''' <summary>
    ''' Any value other than Low, including an out-of-range integer, maps to High. High uses size 0
    ''' and 1000 ms; Low uses size 1 and 5000 ms.
    ''' </summary>
    Public Class BandwidthMode
        Enum BandwidthType As Integer
            High
            Low
        End Enum

        Private _interval, _size As Integer
        Private _type As BandwidthType

        Public Sub New(ByVal type As Integer)
            Me.New(CType(type, BandwidthType))
        End Sub

        Public Sub New(ByVal type As BandwidthType)
            If type = BandwidthType.Low Then
                _type = BandwidthType.Low
                _size = 1
                _interval = 5000
            Else
                _type = BandwidthType.High
                _size = 0
                _interval = 1000
            End If
        End Sub
        ReadOnly Property Interval() As Integer
            Get
                Return _interval
            End Get
        End Property
        ReadOnly Property Size() As Integer
            Get
                Return _size
            End Get
        End Property
        ReadOnly Property Type() As BandwidthType
            Get
                Return _type
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Receiver is 0, so a default-valued field reads as Receiver, not NotParticipating.
    ''' </summary>
    Enum dType As Short
        Broadcaster = 1
        Receiver = 0
        NotParticipating = -1
    End Enum

End Class

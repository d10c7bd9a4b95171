Imports System.Windows.Forms
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.Demonstration
Imports NordeDor.ElviLio
Imports NordeDor.Common
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Printing
Imports System.Drawing.Printing
Imports NordeDor.ElviLio.Controls

Public Class clsDemonstrationMode

    Public demoType As dType
    Public recDelay As Integer
    Public broadDelay As Integer
    Public theBandwidthMode As BandwidthMode
    Public IsRunning As Boolean
    Private frameQ As Queue(Of Frame)
    Private WithEvents hideNotify As New Timer
    Private demoInfoIcon As NotifyIcon
    Private WithEvents timerReceiver As New Timer
    Private WithEvents timerBroadcaster As New Timer
    Private Demonstration As NordeDorDemonstration

    Public Shared WithEvents DMReceiver As frmDMReceiver
    Public Shared WithEvents DMBroadcaster As frmDMBroadcaster
    Public Shared Sub CloseDemonstration()
        Try
            If Not Instance Is Nothing AndAlso Instance.IsRunning Then
                Dim cmd As New DemoMode(CmdType.EndDemoMode)
                ' Only the broadcaster, or a moderator in session, sends EndDemoMode to the
                ' others. Everyone else just stops locally below.
                If Instance.demoType = dType.Broadcaster Or (InSession AndAlso SessionDoc.Moderator) Then
                    If Not SessionDoc Is Nothing Then
                        SessionX.bDemonstrationRunning = False
                        ' The demonstration button is re-enabled only for a moderator in session
                        ' whose board has SynchOffset 0.
                        mdiNORDEDOR.Instance.bDemonstration.Enabled = (InSession AndAlso SessionDoc.Moderator AndAlso SessionX.MyBoard.SynchOffset = 0)

                        SessionDoc.transmitCmd(cmd)
                        ' Blocks the UI thread for 250 ms between sending the end command and the
                        ' local teardown.
                        System.Threading.Thread.Sleep(250)
                    End If
                End If

                ' The end command is applied locally on every path, so the receiver windows,
                ' timers and queue are always torn down here too.
                Instance.HandleDemoCommand(cmd)

                If Not SessionDoc Is Nothing AndAlso SessionDoc.Moderator Then
                    mdiNORDEDOR.Instance.SetMenusAndToolbarState()
                End If

                If Not frmProjectorMode.Instance Is Nothing Then
                    If frmProjectorMode.Instance.Visible = False Then
                        frmProjectorMode.Instance.Visible = True
                    End If
                End If
            End If
        Catch e As Exception
            Log.WriteException(e)
        End Try
    End Sub

    Private Shared m_Instance As clsDemonstrationMode = Nothing
    '************************************************************************
    ' Purpose...: Get an instance of the singleton clsDemonstrationMode object
    '************************************************************************
    Friend Shared ReadOnly Property Instance() As clsDemonstrationMode
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' Each new instance replaces the shared one, so CloseDemonstration acts on the most recently
    ''' created object.
    ''' </summary>
    Public Sub New()
        ' Set our singleton instance
        m_Instance = Me

        timerReceiver.Enabled = False
        timerBroadcaster.Enabled = False

        Demonstration = New NordeDorDemonstration(DemoParent.NordeDor, New DemonstrationBaseFactory(), CInt(mdiNORDEDOR.Instance.Handle) <> 0)
        frameQ = New Queue(Of Frame)
    End Sub

    Public Sub HandleDemoCommand(cmd As DemoMode)
        Select Case cmd.MyCmd
            Case CmdType.Request2StartDemoMode : RequestedToStartDemonstration(cmd)
            Case CmdType.ResizeDemoMode : ResizeDemonstration(cmd)
            Case CmdType.DemoMode : StartDemonstration(cmd)
            Case CmdType.EndDemoMode : StopDemonstration(cmd)
        End Select
    End Sub

    Private Sub StartDemonstration(cmd As DemoMode)
        IsRunning = True
        broadDelay = cmd.BroadcasterTimeDelay
        recDelay = cmd.ReceiverTimeDelay
        If cmd.Broadcaster = ServerCon.User.strUserID Then
            demoType = dType.Broadcaster
            Demonstration.initBroadcasting()
        Else
            demoType = dType.Receiver
        End If

        If demoType = dType.Receiver Then
            If frmDMReceiver.Instance Is Nothing Then
                Dim frmDMReceiver As New frmDMReceiver

                ' Non-moderators get a topmost window owned by the main form that cannot be
                ' minimized. Moderators get an MDI child with the other children's items disabled.
                If Not SessionDoc.Moderator Then
                    frmDMReceiver.MinimizeBox = False
                    frmDMReceiver.TopMost = True

                    frmDMReceiver.Owner = mdiNORDEDOR.Instance
                Else
                    mdiNORDEDOR.Instance.DisableActiveChildItems(frmDMReceiver)
                    frmDMReceiver.MdiParent = mdiNORDEDOR.Instance

                End If

                frmDMReceiver.Show()
            Else
                frmDMReceiver.Instance.Activate()
            End If

            ' Runs for both new and reused windows, so a repeated start also resizes the view.
            frmDMReceiver.Instance.InitScreen(cmd.ScreenWidth, cmd.ScreenHeight)

            If SessionDoc.Moderator Then
                If frmDMBroadcaster.Instance Is Nothing Then
                    Dim frmDMBroadcaster As New frmDMBroadcaster
                    frmDMBroadcaster.Show()
                Else
                    frmDMBroadcaster.Instance.Activate()
                End If
            End If

            ' Only the interval is set here. HandleFrame starts the timer when the first frame
            ' arrives.
            timerReceiver.Interval = recDelay

            If ModernUITools.ModernUIManager.IsWin8AndLauncherVisible Then
                ModernUITools.ModernUIManager.sendToast(My.Resources.DemonstrationStarted)
            End If

        ElseIf demoType = dType.Broadcaster Then
            If SessionDoc.Moderator Then
                If frmDMBroadcaster.Instance Is Nothing Then
                    Dim frmDMBroadcaster As New frmDMBroadcaster
                    frmDMBroadcaster.Show()
                Else
                    frmDMBroadcaster.Instance.Activate()
                End If
            End If

            ' The first frame goes out at once instead of waiting a full broadDelay for the first
            ' tick.
            createFrame()

            timerBroadcaster.Enabled = True
            timerBroadcaster.Interval = broadDelay
            timerBroadcaster.Start()

            If ModernUITools.ModernUIManager.IsWin8AndLauncherVisible Then
                ModernUITools.ModernUIManager.sendToast(My.Resources.Demonstrating)
            End If

        End If
    End Sub

    Private Sub StopDemonstration(cmd As DemoMode)
        IsRunning = False

        If Not frmDMBroadcaster.Instance Is Nothing Then
            frmDMBroadcaster.Instance.Close()
        End If

        If demoType = dType.Receiver Then
            timerReceiver.Stop()
            timerReceiver.Enabled = False

            If Not frmDMReceiver.Instance Is Nothing Then
                frmDMReceiver.Instance.CloseDemonstrationReceiver()
            End If

            frameQ.Clear()

            mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized

        ElseIf demoType = dType.Broadcaster Then
            timerBroadcaster.Stop()
            timerBroadcaster.Enabled = False

            Demonstration.stopBroadcasting()
            If Not frmDMBroadcaster.Instance Is Nothing Then
                frmDMBroadcaster.Instance.Close()
            End If
        End If

        ' Resetting the role makes HandleFrame ignore frames that arrive after the stop.
        demoType = dType.NotParticipating
    End Sub

    Private Sub RequestedToStartDemonstration(cmd As DemoMode)
        If cmd.Broadcaster = ServerCon.User.strUserID Then
            ' The reply carries this machine's primary screen size so receivers can size their
            ' view. The delays and bandwidth are passed through from the request.
            Dim demoCmd As New DemoMode(0, cmd.ReceiverTimeDelay, cmd.BroadcasterTimeDelay, _
                                        Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, _
                                        ServerCon.User.strUserID, cmd.ModThatStarted, cmd.Bandwidth)
            SessionDoc.transmitCmd(demoCmd)

            ' The bandwidth mode must be set before HandleDemoCommand below, because
            ' StartDemonstration calls createFrame at once and createFrame reads theBandwidthMode.
            ' Bandwidth 1 means Low and any other value means High.
            If cmd.Bandwidth = BandwidthMode.BandwidthType.Low Then
                theBandwidthMode = New BandwidthMode("Low")
            Else
                theBandwidthMode = New BandwidthMode("High")
            End If

            ' The same command is handled locally, so the broadcaster starts by the same path as
            ' receivers and StartDemonstration picks the Broadcaster role by comparing user IDs.
            HandleDemoCommand(demoCmd)
            demoInfoIcon = New NotifyIcon
            demoInfoIcon.BalloonTipText = My.Resources.rallevel.BroadcastingScreen
            demoInfoIcon.BalloonTipTitle = My.Resources.rallevel.ScreenBroadcastStarted
            demoInfoIcon.BalloonTipIcon = ToolTipIcon.Info
            demoInfoIcon.Icon = SystemIcons.Information
            demoInfoIcon.Visible = True
            ' The tray icon is hidden after 5 s, the same time given to the balloon tip.
            hideNotify.Interval = 5000
            hideNotify.Start()
            demoInfoIcon.ShowBalloonTip(5000)
        End If
    End Sub

    Private Sub ResizeDemonstration(cmd As DemoMode)
        If Not frmDMReceiver.Instance Is Nothing Then
            frmDMReceiver.Instance.InitScreen(cmd.ScreenWidth, cmd.ScreenHeight)
        End If
    End Sub

    Public Sub HandleFrame(frame As Frame)
        If demoType = dType.Receiver Then
            ' Frames are kept only while this client is a receiver. The receiver timer starts on
            ' the first frame and then shows one queued frame per tick. If frames arrive faster
            ' than recDelay, the queue grows.
            frameQ.Enqueue(frame)
            If Not timerReceiver.Enabled Then
                timerReceiver.Enabled = True
                timerReceiver.Start()
            End If
        End If
    End Sub

    Private Sub timerBroadcaster_Tick(sender As System.Object, e As System.EventArgs) Handles timerBroadcaster.Tick
        createFrame()
    End Sub

    Public Sub createFrame()
        Try
            ' Losing the server connection ends the demonstration from either timer.
            If Not ServerCon.SignedOn Then
                CloseDemonstration()
                Return
            End If

            ' Flow control: a frame is built only while fewer than 3 outgoing items are pending,
            ' or fewer than 1 in Low mode. With High and OutCount = 3 this tick sends nothing, and
            ' the skipped frame is never sent later.
            Dim sizeMax As Integer = 3
            Dim currentCount As Integer = SessionX.OutCount
            If theBandwidthMode.Type = BandwidthMode.BandwidthType.Low Then
                sizeMax = 1
            End If
            If currentCount < sizeMax Then
                Dim frame As Frame = Demonstration.createFrame(theBandwidthMode.Type)
                frame.UniqueID = Guid.NewGuid
                SessionDoc.transmitObj(frame, 1)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub timerReceiver_Tick(sender As System.Object, e As System.EventArgs) Handles timerReceiver.Tick
        If Not ServerCon.SignedOn Then
            CloseDemonstration()
            Return
        End If

        If frameQ.Count > 0 Then
            Try
                Dim frame As New Frame
                frame = frameQ.Dequeue

                Dim oldImage As System.Drawing.Image = Nothing
                Dim shownImage As System.Drawing.Image = frmDMReceiver.Instance.theOnePic.Image

                If Not frmDMReceiver.Instance.theOnePic.Image Is Nothing Then
                    ' handleFrame gets a copy of the picture now on screen, so it can build on it
                    ' without touching the image the PictureBox holds.
                    oldImage = frmDMReceiver.Instance.theOnePic.Image.Clone
                End If

                frmDMReceiver.Instance.theOnePic.Image = Demonstration.handleFrame(frame, oldImage)
                If shownImage IsNot Nothing Then shownImage.Dispose()
                frmDMReceiver.Instance.MoveCursor(Demonstration.GetCursorFromShort(frame.mouseIcon), frame.mouseX, frame.mouseY)

            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

    Public Sub DisplaySettingsChanged(newBounds As System.Drawing.Rectangle)
        If IsRunning AndAlso demoType = dType.Broadcaster Then
            If Demonstration.DisplaySettingsChanged(newBounds) Then
                ' This two-argument DemoMode is the resize command. It is sent only when the
                ' library reports that the bounds really changed.
                Dim cmd As New DemoMode(newBounds.Width, newBounds.Height)
                SessionDoc.transmitCmd(cmd)
            End If
        End If
    End Sub

    Public Sub CaptureCurrent()
        Dim img As System.Drawing.Image
        If Instance.demoType = clsDemonstrationMode.dType.Broadcaster Then
            img = Demonstration.CaptureCurrentPrimaryScreen
        Else
            img = frmDMReceiver.Instance.theOnePic.Image
        End If
        If SessionDoc IsNot Nothing Then
            mdiNORDEDOR.Instance.Activate()

            ' A virgin notebook takes the shot on its active page. Otherwise a new last page is
            ' added, registered in the film strip, sent when in session, and made current before
            ' the paste, so the shot lands on that page.
            If SessionDoc.Inboxes.dScroll.isVirginNotebook Then
                SessionDoc.Activate()

                SessionDoc.Inboxes.pasteDemoShot(img)

                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(SessionDoc.Inboxes.dScroll.Book.GetPages(SessionDoc.Inboxes.dScroll.activePage),
                                            SessionDoc.Inboxes.dScroll.activePage,
                                            SessionDoc.MyFilmStrip.ID,
                                            If(SessionDoc.Tag, Guid.Empty),
                                            Not SessionDoc.Inboxes.dScroll.InSession)
            Else
                Dim newPage As New Page

                SessionDoc.Activate()

                SessionDoc.Inboxes.dScroll.AddPage(newPage)

                SessionDoc.MyFilmStrip.addImage(newPage.UniqueID, "", SessionDoc.Inboxes.dScroll.PageCount, True)

                If SessionDoc.Inboxes.dScroll.InSession Then SessionDoc.transmitObj(newPage, 0)

                SessionDoc.Inboxes.dScroll.JumpToPanel(SessionDoc.Inboxes.dScroll.PageCount)

                SessionDoc.Inboxes.pasteDemoShot(img)

                mdiNORDEDOR.Instance.imageCache.AddPageToQueue(SessionDoc.Inboxes.dScroll.Book.GetPages(SessionDoc.Inboxes.dScroll.PageCount),
                                            SessionDoc.Inboxes.dScroll.PageCount,
                                            SessionDoc.MyFilmStrip.ID,
                                            If(SessionDoc.Tag, Guid.Empty),
                                            Not SessionDoc.Inboxes.dScroll.InSession)
            End If
        End If
    End Sub

    Private Sub hideNotify_Tick(sender As System.Object, e As System.EventArgs) Handles hideNotify.Tick
        demoInfoIcon.Visible = False
        hideNotify.Stop()
    End Sub

    Public Class BandwidthMode

        Public Enum BandwidthType
            High = 0
            Low = 1
        End Enum

        ''' <summary>
        ''' Type is Low only for "Low" and High for any other string. Size and Interval get the High
        ''' values (0 and 1000) only for exactly "High", and 1 and 5000 otherwise.
        ''' </summary>
        Public Sub New(type As String)
            If type = "Low" Then
                _type = BandwidthType.Low
            Else
                _type = BandwidthType.High
            End If

            If type = "High" Then
                _size = 0
                _interval = 1000
            Else
                _size = 1
                _interval = 5000
            End If
        End Sub

        Private _interval As Integer
        Public ReadOnly Property Interval As Integer
            Get
                Return _interval
            End Get
        End Property

        Private _size As Integer
        Public ReadOnly Property Size As Integer
            Get
                Return _size
            End Get
        End Property

        Private _type As BandwidthType
        Public ReadOnly Property Type As BandwidthType
            Get
                Return _type
            End Get
        End Property
    End Class

    ''' <summary>
    ''' NotParticipating (-1) is the role after a stop.
    ''' </summary>
    Public Enum dType As Short
        Broadcaster = 1
        Receiver = 0
        NotParticipating = -1
    End Enum

End Class

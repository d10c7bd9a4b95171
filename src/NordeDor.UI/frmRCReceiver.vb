' Shows a remote workstation's screen as a stream of frames and, while remote control is on, turns
' local mouse and keyboard activity over the picture into input records that go back through
' frmMonitor2. Frames can arrive on any thread through HandleFrame and are queued under a lock.
' Each tick of _inTimer on the UI thread takes one frame, passes it with a copy of the current
' image to the demonstration object, and shows the image it returns, rescaled to the remote screen
' size. WaitRestart, PrepResetImage and StartAgain stop, clear and restart that pipeline around a
' reset, and EnableRSButtons restores the toolbar once frames flow again. Remote control input
' gathers in an RcEventCollector whose send check runs on _rcTimer, and each toolbar command gets
' the viewed workstation ID from frmMonitor2 before handing the work to it. The shared Instance is
' set in Load and cleared when a close goes ahead.
Imports NordeDor.ElviLio.Monitor

Public Class frmRCReceiver
    ''' <summary>
    ''' Set in Load and cleared by the Closing handler once a close is allowed, so Instance is
    ''' Nothing before the form loads and after it closes.
    ''' </summary>
    Private Shared m_Instance As frmRCReceiver = Nothing
    ''' <summary>
    ''' Set only by CloseDemonstrationReceiver; while True, the Closing handler skips asking
    ''' frmMonitor2 whether the close may go ahead.
    ''' </summary>
    Private m_IsClosing As Boolean = False
    ''' <summary>
    ''' When True, ResizeAndReposition works out Zoom again on every layout so the whole remote
    ''' screen fits the panel; when False the current Zoom is kept.
    ''' </summary>
    Public bZoomToFit As Boolean = True
    ''' <summary>
    ''' Remote screen size in pixels, replaced by InitScreen when a frame reports other bounds;
    ''' _Zoom is the percentage used by ResizeAndReposition and theOnePic_Paint.
    ''' </summary>
    Dim _nDemoHeight As Integer = 768, _nDemoWidth As Integer = 1024, _Zoom As Integer = 1
    ''' <summary>
    ''' Remote cursor position in remote-screen pixels, with the cursor to draw there; both are set
    ''' by MoveCursor and read by theOnePic_Paint.
    ''' </summary>
    Dim cursorLoc As Point
    Dim theCur As Cursor

    Private _demo As Demonstration.NordeDorDemonstration
    ''' <summary>
    ''' Frames handed in by HandleFrame and drained one per _inTimer tick. Every access locks on the
    ''' queue itself, because HandleFrame runs off the UI thread, as its use of Invoke shows.
    ''' </summary>
    Private _inQueue As Queue(Of MonitorEventRCFrame)
    ''' <summary>
    ''' Serialises the Invoke calls made by HandleFrame, WaitRestart and StartAgain together with
    ''' the _isClosed check each of them makes first.
    ''' </summary>
    Private _uiLock As Object = New Object
    ''' <summary>
    ''' Set by the Closing handler when a close is allowed. After that, frames are still queued but
    ''' no Invoke is attempted against the closed form.
    ''' </summary>
    Private _isClosed As Boolean = False
    Private WithEvents _inTimer As Timer
    ''' <summary>
    ''' Milliseconds between frame draws; ReceiveInterval replaces zero or negative values with this
    ''' default of 600.
    ''' </summary>
    Private _inTimerInterval As Integer = 600
    Private WithEvents _rcTimer As Timer
    ''' <summary>
    ''' Milliseconds between send checks on the remote control collector, set to 300 in the
    ''' constructor.
    ''' </summary>
    Private _rcTimerInterval As Integer

    ''' <summary>
    ''' True between StartRemoteControl and StopRemoteControl; every input handler and both
    ''' key-routing overrides test it first.
    ''' </summary>
    Private _RcActive As Boolean = False
    ''' <summary>
    ''' Created by StartRemoteControl and dropped by StopRemoteControl, so it is Nothing whenever
    ''' remote control has been stopped.
    ''' </summary>
    Private _RcEvents As RcEventCollector = Nothing
    ''' <summary>
    ''' Keys whose key-down was forwarded but whose key-up has not been sent yet. Each key appears
    ''' once, even when auto-repeat sends several key-downs.
    ''' </summary>
    Private _RcKeysDown As New List(Of Keys)

    Public Sub New()
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Created here rather than in Load because the ReceiveInterval setter writes this
            ' timer's Interval, and the overloaded constructor calls that setter right after this
            ' constructor finishes.
            _inTimer = New Timer()
            ' do not start this timer until the form starts 
            _inTimer.Enabled = False

            _rcTimer = New Timer()
            _rcTimer.Enabled = False
            _rcTimerInterval = 300

            _inQueue = New Queue(Of MonitorEventRCFrame)
            ' KeyPreview lets the form-level KeyDown and KeyUp handlers below see keys before the
            ' focused child control, so typing over the picture reaches remote control forwarding.
            Me.KeyPreview = True
            ' The mouse wheel is taken at form level, while button and move events come from
            ' theOnePic through Handles clauses.
            AddHandler Me.MouseWheel, AddressOf Me.MouseWheelHandler
            AddHandler Me.KeyDown, AddressOf Me.KeyDownHandler
            AddHandler Me.KeyUp, AddressOf Me.KeyUpHandler

            ' Add event handlers to monitor frmMonitor2 open applications events to 
            ' perform the on demand submenu building as it can take several seconds.
            ' Use an event to notify that the user lists have changed so we can
            ' perform the work as needed.
            If (frmMonitor2.Instance IsNot Nothing) Then
                AddHandler frmMonitor2.Instance.OpenApplicationsSubItemsChanged, AddressOf OpenApplicationsSubItemsChangedHandler
                AddHandler frmMonitor2.Instance.AttentionAppliedToViewScreenedWorkstation, AddressOf AttentionAppliedToViewScreenWorkstationHandler
                ' The MDI handler is attached only under the same frmMonitor2 check, and CleanUp
                ' detaches all three handlers under that check again.
                AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
            End If
        Catch ex As Exception
            ' A failure here is logged and construction still completes, possibly without the
            ' frmMonitor2 handlers attached.
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Public Sub New(ByVal inTimerInterval As Integer)
        ' The parameterless constructor runs first so that _inTimer exists when the
        ' ReceiveInterval setter assigns its Interval.
        Me.New()
        Me.ReceiveInterval = inTimerInterval
    End Sub

    Friend Shared ReadOnly Property Instance() As frmRCReceiver
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' Interval for drawing queued frames. For example, setting 0 or -50 stores 600, and the value
    ''' is pushed to _inTimer at once, even while the timer is stopped.
    ''' </summary>
    Public Property ReceiveInterval As Integer
        Get
            Return _inTimerInterval
        End Get
        Set(value As Integer)
            If value > 0 Then
                _inTimerInterval = value
            Else
                _inTimerInterval = 600
            End If
            _inTimer.Interval = _inTimerInterval
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores -1, and ignores any value while the form size is 0x0. A fit calculation
    ''' against a zero-width panel gives -1 + 0 = -1, so it leaves the previous zoom in place.
    ''' </summary>
    Property Zoom() As Integer ' From demonstration object as a percent
        Get
            Return _Zoom
        End Get
        Set(ByVal value As Integer)
            Try
                If Not Me.Size.Equals(New Size(0, 0)) And value <> -1 Then
                    _Zoom = value
                End If
            Catch ex As Exception
                Common.Log.WriteException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Marks the close as coming from code before calling Close, so the Closing handler does not
    ''' consult frmMonitor2 and the close cannot be cancelled through it.
    ''' </summary>
    Public Sub CloseDemonstrationReceiver()
        Try
            m_IsClosing = True
            Me.Close()
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records the remote screen size and sizes the picture box to it. Any existing image is
    ''' redrawn, stretched onto a new bitmap of that size, before the view is laid out again.
    ''' </summary>
    Public Sub InitScreen(wdth As Integer, ht As Integer)
        Try
            _nDemoWidth = wdth
            _nDemoHeight = ht

            Me.theOnePic.Width = wdth

            Me.theOnePic.Height = ht

            ' Skipped when there is no image, which is how the 0x0 call from PrepResetImage avoids
            ' building a zero-size Bitmap; the Bitmap constructor rejects a zero width or height.
            If (theOnePic.Image IsNot Nothing) Then
                Dim oldImg As Image = theOnePic.Image
                Dim bmp As New Bitmap(wdth, ht)
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(oldImg, 0, 0, wdth, ht)
                g.Dispose()
                theOnePic.Image = bmp
                ' The old image is disposed only after the picture box holds the new bitmap, so
                ' the control never shows a disposed image.
                oldImg.Dispose()
            End If

            ResizeAndReposition()

            Exit Sub
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the zoom and sizes theOnePic to the demo size times Zoom percent, centring it in the
    ''' panel when it is smaller. It also centres the two notice panels within the form height less
    ''' the ribbon control's height.
    ''' </summary>
    Public Sub ResizeAndReposition()

        Try
            If bZoomToFit Then
                ' Fits whichever side is limiting. With a 1000x900 panel and a 1024x768 screen,
                ' 1000 * 0.75 = 750 < 900, so width governs and Zoom = -1 + 97.66, stored as 97.
                ' The leading -1 keeps the scaled image one percent under the panel size.
                If pnlMsoftAutoScrollBug.Width * (_nDemoHeight / _nDemoWidth) < pnlMsoftAutoScrollBug.Height Then
                    Zoom = (-1 + (pnlMsoftAutoScrollBug.Width / _nDemoWidth) * 100)  ' "FIT TO WIDTH
                Else
                    Zoom = (-1 + (pnlMsoftAutoScrollBug.Height / _nDemoHeight) * 100)  ' "FIT TO HEIGHT
                End If
            End If
            ' Continuing the example, the picture becomes 1024 * 0.97 = 993 by 768 * 0.97 = 745
            ' pixels, because assigning a Double to Width rounds it.
            theOnePic.Width = _nDemoWidth * (Zoom / 100)
            theOnePic.Height = _nDemoHeight * (Zoom / 100)

            ' A picture larger than the panel is pinned at 0, so no part of it sits at a negative
            ' offset. A smaller one is centred: (1000 - 993) / 2 = 3.5, which rounds to 4.
            If theOnePic.Width > pnlMsoftAutoScrollBug.Width Then
                theOnePic.Left = 0
            Else
                theOnePic.Left = (pnlMsoftAutoScrollBug.Width - theOnePic.Width) / 2
            End If

            If theOnePic.Height > pnlMsoftAutoScrollBug.Height Then
                theOnePic.Top = 0
            Else
                theOnePic.Top = (pnlMsoftAutoScrollBug.Height - theOnePic.Height) / 2
            End If

            ' For a 1200x900 form, a 150-pixel ribbon and a 400x100 panel, the notice lands at
            ' ((1200 - 400) / 2, ((900 - 150) - 100) / 2) = (400, 325).
            pnlRSTimeout.Location = New System.Drawing.Point((Me.Size.Width - pnlRSTimeout.Size.Width) / 2, ((Me.Size.Height - rcpViewScreen.Size.Height) - pnlRSTimeout.Size.Height) / 2)

            pnlRSInitialize.Location = New System.Drawing.Point((Me.Size.Width - pnlRSInitialize.Size.Width) / 2, ((Me.Size.Height - rcpViewScreen.Size.Height) - pnlRSInitialize.Size.Height) / 2)

            'Don't forget the RibbonPanel.
            rpMonitor.Size = New Size(rcpViewScreen.Size.Width - 6, rpMonitor.Size.Height)

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

#Region "Frame Handling"
    ''' <summary>
    ''' Producer side of the frame pipeline. It queues the frame, then runs InvokeStartAgain on the
    ''' UI thread so the draw timer is running; the frame itself is drawn later by _inTimer_Tick,
    ''' not here.
    ''' </summary>
    Public Sub HandleFrame(ByVal frameDat As MonitorEventRCFrame)
        Try
            ' The queue lock is released before the blocking Invoke. _inTimer_Tick takes the same
            ' lock on the UI thread, so holding it across Invoke could leave each thread waiting
            ' on the other.
            SyncLock (_inQueue)
                _inQueue.Enqueue(frameDat)
            End SyncLock

            SyncLock (_uiLock)
                Dim method As New VoidMethodDelegate(AddressOf InvokeStartAgain) ' Start Up'

                If (Not _isClosed) Then
                    If (Me Is Nothing) Then
                        Return
                    End If
                    Me.Invoke(method)
                End If
            End SyncLock
        Catch ex As Exception
            Common.Log.WriteError("An exception occurred during frmRCReceiver.HandleFrame")
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pauses drawing on the UI thread by stopping _inTimer and discarding queued frames;
    ''' HandleFrame or StartAgain starts drawing again.
    ''' </summary>
    Public Sub WaitRestart()
        Try

            SyncLock (_uiLock)
                Dim method As New PrepRestartDelegate(AddressOf InvokeRestartPrep) ' Momentary stop '
                If (Not _isClosed) Then
                    Me.Invoke(method)
                End If
            End SyncLock
        Catch ex As Exception
            Common.Log.WriteError("An exception occurred during frmRCReceiver.WaitRestart()")
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a copy of the displayed frame, or Nothing before the first frame or on failure. The
    ''' copy stays usable after the timer disposes the image it came from.
    ''' </summary>
    Public Overloads Function GetImage() As Image
        Dim rVal As Image = Nothing
        Try
            If (Me.theOnePic.Image IsNot Nothing) Then
                rVal = Me.theOnePic.Image.Clone
            Else
                rVal = Nothing
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
        Return rVal
    End Function

    ''' <summary>
    ''' Runs InvokeStartAgain on the UI thread without queuing a frame. Any exception, including one
    ''' from a form being torn down, is ignored rather than logged.
    ''' </summary>
    Public Sub StartAgain()
        Try

            Dim method As PrepRestartDelegate
            SyncLock (_uiLock)
                method = New PrepRestartDelegate(AddressOf InvokeStartAgain) ' Start Up'
                If (Not _isClosed) Then
                    Me.Invoke(method)
                End If
            End SyncLock
        Catch
            ' Ignore 
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the timeout notice from any thread, marshalling to the UI thread only when
    ''' called from another one.
    ''' </summary>
    Public Sub InvokeTimeoutMessage(show As Boolean)
        If (Me.InvokeRequired) Then
            Dim method As VoidMethodDelegate = Nothing
            If (show) Then
                method = New VoidMethodDelegate(AddressOf performTimeoutMessageDisplay)
            Else
                method = New VoidMethodDelegate(AddressOf performTimeoutMessageHide)
            End If
            Me.Invoke(method)
        Else
            If (show) Then
                Me.performTimeoutMessageDisplay()
            Else
                Me.performTimeoutMessageHide()
            End If
        End If
    End Sub

    Public Sub performTimeoutMessageDisplay()
        pnlRSTimeout.Visible = True
        ' DoEvents lets pending messages, including the panel's repaint, run before control
        ' returns to the caller; the three methods below do the same.
        Application.DoEvents()
    End Sub


    Public Sub performTimeoutMessageHide()
        pnlRSTimeout.Visible = False
        Application.DoEvents()
    End Sub

    Public Sub performShowRSInitializeNotice()
        pnlRSInitialize.Visible = True
        Application.DoEvents()
    End Sub

    Public Sub performClearRSInitializeNotice()
        pnlRSInitialize.Visible = False
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Stops the draw timer and empties the queue, leaving the displayed image in place;
    ''' PrepResetImage clears that separately.
    ''' </summary>
    Private Sub InvokeRestartPrep()
        _inTimer.Stop()
        SyncLock (_inQueue)
            _inQueue.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Acts only when the timer is stopped, so of all the calls made per arriving frame, just the
    ''' first one after a stop hides the timeout notice and starts drawing. It goes through the
    ''' shared Instance, so Load must have run.
    ''' </summary>
    Private Sub InvokeStartAgain()
        If (Not _inTimer.Enabled) Then
            Instance.InvokeTimeoutMessage(False)
            _inTimer.Start()
        End If
    End Sub

#End Region

    Private Sub frmRCReceiver_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' CleanUp runs only when no earlier handler has cancelled the close.
        If Not e.Cancel Then CleanUp()
    End Sub

    Public Sub RestoreWindowPosition()
        Try
            ' Passes the form's window handle and show command 9 to the ShowWindow wrapper; any
            ' failure is logged.
            NordeDor.Interop.Win32.ShowWindow(Handle, 9)
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub 'RestoreWindowPosition

    ''' <summary>
    ''' Publishes the shared Instance and shows a wait cursor until EnableRSButtons restores the
    ''' arrow. It also creates the demonstration object used to build each frame's image, and starts
    ''' drawing queued frames.
    ''' </summary>
    Private Sub frmRCReceiver_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            m_Instance = Me
            pnlMsoftAutoScrollBug.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The window handle already exists during Load, so the last argument evaluates to True
            ' here.
            _demo = New Demonstration.NordeDorDemonstration(Demonstration.DemoParent.Receiver, New Demonstration.DemonstrationBaseFactory(), CInt(Me.Handle) <> 0)
            If Not _inTimer.Enabled Then
                _inTimer.Enabled = True
                _inTimer.Interval = Me.ReceiveInterval
                _inTimer.Start()
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether the close goes ahead. A user close asks frmMonitor2, whose return value
    ''' becomes e.Cancel, while a CloseDemonstrationReceiver close skips the question. An allowed
    ''' close stops drawing, empties the queue and marks the form closed for the Invoke guards.
    ''' </summary>
    Private Sub frmRCReceiver_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If Not m_IsClosing Then
                If Not frmMonitor2.Instance Is Nothing Then
                    e.Cancel = frmMonitor2.Instance.frmRSClosingHandler()
                Else
                    e.Cancel = False
                End If
            End If

            If Not e.Cancel Then
                'It is ok to close the window.
                _inTimer.Stop()
                SyncLock (_inQueue)
                    _inQueue.Clear()
                End SyncLock
                'do not remove, required for cleaning up monitor window. 
                m_Instance = Nothing

                _isClosed = True
            Else
                'Makes the form the active focused window after the user selects cancel in the closing message box.
                Me.Activate()
            End If

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmRCReceiver_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            ' ResizeAndReposition already logs its own exceptions, so this catch only sees
            ' failures outside it.
            ResizeAndReposition()
        Catch ex As Exception
            'Swallow up the error.  Just the form being resized.
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmRCReceiver_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Try

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub


    Private Sub frmRCReceiver_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
            'If the remote screen is in focus, disable the demonstration view refresh button and zoom.
            If (Me.IsMdiChild) Then
                mdiNORDEDOR.Instance.bRefresh.Enabled = False
                mdiNORDEDOR.Instance.cbZoom.Enabled = False
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the remote cursor at its screen position on the frame; Paint draws it.
    ''' </summary>
    Private Sub MoveCursor(ByVal cur As Cursor, ByVal x As Integer, ByVal y As Integer)
        theCur = cur
        cursorLoc = New Point(x, y)
        theOnePic.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the remote cursor over the frame, scaled by Zoom and shifted by its hot spot so the
    ''' hot spot lands on the reported position. For example, a 32x32 cursor with hot spot (0,0) at
    ''' (200,100) and Zoom 50 is drawn in (100, 50, 16, 16).
    ''' </summary>
    Private Sub theOnePic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles theOnePic.Paint
        Try
            If (Not theCur Is Nothing) Then
                theCur.Draw(e.Graphics, New Rectangle(CInt((cursorLoc.X - theCur.HotSpot.X) * (Zoom / 100)), CInt((cursorLoc.Y - theCur.HotSpot.Y) * (Zoom / 100)), CInt(theCur.Size.Width * (Zoom / 100)), CInt(theCur.Size.Height * (Zoom / 100))))
            End If

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

#Region "Timer Tick Events"
    ''' <summary>
    ''' Draws at most one queued frame per tick. At the default 600 ms interval that is under two
    ''' frames a second, and frames arriving faster wait in the queue.
    ''' </summary>
    Private Sub _inTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _inTimer.Tick
        SyncLock (_inQueue)
            If _inQueue.Count > 0 Then
                Try
                    Dim fully As MonitorEventRCFrame = _inQueue.Dequeue()
                    Dim _NextScreen As Image = Nothing
                    ' The demonstration object receives a copy of the current image. The displayed
                    ' image is disposed after the swap only when a different object came back, so
                    ' the picture box never holds a disposed image.
                    Dim prevScreen As Image = theOnePic.Image

                    If (theOnePic.Image IsNot Nothing) Then
                        _NextScreen = theOnePic.Image.Clone
                    End If

                    _NextScreen = _demo.handleFrame(fully.rcFrame, _NextScreen)
                    theOnePic.Image = _NextScreen
                    If (prevScreen IsNot Nothing AndAlso prevScreen IsNot _NextScreen) Then prevScreen.Dispose()

                    ' A change of remote screen size rescales the image just assigned and lays the
                    ' view out again. This includes the first frame after PrepResetImage set the
                    ' size to 0x0.
                    If _nDemoWidth <> fully.scrnBounds.Width Or _nDemoHeight <> fully.scrnBounds.Height Then
                        InitScreen(fully.scrnBounds.Width, fully.scrnBounds.Height)
                    End If

                    ' The frame's cursor icon code is mapped to a Cursor by the demonstration
                    ' object, and MoveCursor then triggers a repaint with it.
                    MoveCursor(_demo.GetCursorFromShort(fully.rcFrame.mouseIcon), fully.rcFrame.mouseX, fully.rcFrame.mouseY)
                Catch ex As Exception
                    Common.Log.WriteException(ex)
                    ' Swallow up the error message. It is just a draw issue caused by the form's
                    ' lack of update for a short time in an instant in time. 
                End Try
            End If
        End SyncLock
    End Sub
#End Region

 
    'Looking for a way to recover the view screen taskbar.
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' On window message &H82 the MDI parent is told through childDestroyed; the message then
        ' always goes on to the default handling.
        If m.Msg = &H82 Then
            If Not mdiNORDEDOR.Instance Is Nothing Then mdiNORDEDOR.Instance.childDestroyed()
        End If
        MyBase.WndProc(m)
    End Sub


    ''' <summary>
    ''' While remote control is active no key counts as a dialog key. Keys such as Tab or Enter are
    ''' then not used up by focus moves or default buttons, and they reach KeyDownHandler instead.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If (_RcActive) Then
            Return False
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function


    ''' <summary>
    ''' Companion to ProcessDialogKey: while remote control is active, every key, arrows included,
    ''' is reported as an input key so that KeyDown is raised for it.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean

        If (_RcActive) Then
            Return True
        Else
            Return MyBase.IsInputKey(keyData)
        End If

    End Function

#Region "Event Listeners"


    ''' <summary>
    ''' Queues a button-down record for the collector. The flag value identifies the button, and the
    ''' matching button-up values are in MouseUpHandler.
    ''' </summary>
    Protected Sub MouseDownHandler(ByVal o As Object, ByVal e As MouseEventArgs) Handles theOnePic.MouseDown

        Try
            If (_RcActive) Then
                Dim rciIn As Interop.RCINPUT
                Dim miIn As Interop.MOUSEINPUT

                miIn = New Interop.MOUSEINPUT
                miIn.dwExtraInfo = IntPtr.Zero
                miIn.time = 0
                miIn.mouseData = 0
                miIn.dx = 0
                miIn.dy = 0
                miIn.dwFlags = 0
                Select Case (e.Button)
                    Case MouseButtons.Left : miIn.dwFlags = &H2
                    Case MouseButtons.Middle : miIn.dwFlags = &H20
                    Case MouseButtons.Right : miIn.dwFlags = &H8
                    ' Both extra buttons share one flag; mouseData 1 or 2 tells which one was
                    ' pressed.
                    Case MouseButtons.XButton1 : miIn.dwFlags = &H80 : miIn.mouseData = 1
                    Case MouseButtons.XButton2 : miIn.dwFlags = &H80 : miIn.mouseData = 2
                End Select

                ' Coordinates are scaled from picture-box pixels to the range 0 to 65535, so they
                ' are relative to the shown picture at any zoom. At a width of 800, X = 400 gives
                ' 400 * 81.91875 = 32767.5, which CInt rounds to the even 32768. A zero-size
                ' picture box gives a non-finite value, CInt throws, and the exception is logged
                ' with nothing queued.
                miIn.dx = CInt(e.Location.X * (65535 / Me.theOnePic.Width))
                miIn.dy = CInt(e.Location.Y * (65535 / Me.theOnePic.Height))

                rciIn = New Interop.RCINPUT()
                rciIn.m = miIn
                rciIn.type = Interop.InputType.mouse

                _RcEvents.AddInput(rciIn)
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors MouseDownHandler with the button-up flag values, using the same coordinate scaling
    ''' so down and up positions match.
    ''' </summary>
    Protected Sub MouseUpHandler(ByVal o As Object, ByVal e As MouseEventArgs) Handles theOnePic.MouseUp
        Dim rciIn As Interop.RCINPUT
        Dim miIn As Interop.MOUSEINPUT

        Try
            If (_RcActive) Then
                miIn = New Interop.MOUSEINPUT
                miIn.dwExtraInfo = IntPtr.Zero
                miIn.time = 0
                miIn.mouseData = 0
                miIn.dx = 0
                miIn.dy = 0
                miIn.dwFlags = 0
                Select Case (e.Button)
                    Case MouseButtons.Left : miIn.dwFlags = &H4
                    Case MouseButtons.Middle : miIn.dwFlags = &H40
                    Case MouseButtons.Right : miIn.dwFlags = &H10
                    Case MouseButtons.XButton1 : miIn.dwFlags = &H100 : miIn.mouseData = 1
                    Case MouseButtons.XButton2 : miIn.dwFlags = &H100 : miIn.mouseData = 2
                End Select

                miIn.dx = CInt(e.Location.X * (65535 / Me.theOnePic.Width))
                miIn.dy = CInt(e.Location.Y * (65535 / Me.theOnePic.Height))

                rciIn = New Interop.RCINPUT()
                rciIn.m = miIn
                rciIn.type = Interop.InputType.mouse

                _RcEvents.AddInput(rciIn)
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Wheel records carry only the wheel flag and the signed Delta in mouseData; dx and dy stay 0,
    ''' so no position is sent.
    ''' </summary>
    Protected Sub MouseWheelHandler(ByVal o As Object, ByVal e As MouseEventArgs)
        Try
            If (_RcActive) Then
                Dim rciIn As Interop.RCINPUT
                Dim miIn As Interop.MOUSEINPUT

                miIn = New Interop.MOUSEINPUT
                miIn.dwExtraInfo = IntPtr.Zero
                miIn.time = 0
                miIn.mouseData = 0
                miIn.dx = 0
                miIn.dy = 0
                miIn.dwFlags = 0

                miIn.dwFlags = &H800
                miIn.mouseData = e.Delta

                rciIn = New Interop.RCINPUT()
                rciIn.m = miIn
                rciIn.type = Interop.InputType.mouse

                _RcEvents.AddInput(rciIn)
            End If

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every move over the picture queues a record with the scaled position, so a fast drag queues
    ''' many records between send checks.
    ''' </summary>
    Protected Sub MouseMoveHandler(ByVal o As Object, ByVal e As MouseEventArgs) Handles theOnePic.MouseMove
        Dim rciIn As Interop.RCINPUT
        Dim miIn As Interop.MOUSEINPUT
        Try
            If (_RcActive) Then
                miIn = New Interop.MOUSEINPUT
                miIn.dwExtraInfo = IntPtr.Zero
                miIn.time = 0
                miIn.mouseData = 0
                miIn.dx = 0
                miIn.dy = 0
                miIn.dwFlags = 0

                miIn.dwFlags = &H8001
                miIn.dx = CInt(e.Location.X * (65535 / Me.theOnePic.Width))
                miIn.dy = CInt(e.Location.Y * (65535 / Me.theOnePic.Height))

                rciIn = New Interop.RCINPUT()
                rciIn.m = miIn
                rciIn.type = Interop.InputType.mouse

                _RcEvents.AddInput(rciIn)
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards a key-down as a virtual-key record and marks it handled, so the local form does not
    ''' act on it. Windows keys, Keys.Alt and any press with Alt held are dropped before that and
    ''' left unhandled, so they keep their local behaviour.
    ''' </summary>
    Protected Sub KeyDownHandler(ByVal o As Object, ByVal e As KeyEventArgs)
        Dim rciIn As Interop.RCINPUT
        Dim kiIn As Interop.KEYBDINPUT
        Try
            If (_RcActive) Then
                If (ExcludedKeys(e.KeyCode)) Then
                    Exit Sub
                End If

                If (e.Alt) Then
                    Exit Sub
                End If

                kiIn = New Interop.KEYBDINPUT
                kiIn.dwExtraInfo = IntPtr.Zero
                kiIn.dwFlags = 0
                kiIn.time = 0
                kiIn.wScan = 0
                kiIn.wVk = CShort(e.KeyCode)

                rciIn = New Interop.RCINPUT
                rciIn.type = Interop.InputType.keyboard
                rciIn.k = kiIn

                _RcEvents.AddInput(rciIn)
                ' The key is recorded so that KeyUpHandler will send its release. Auto-repeat
                ' key-downs are all forwarded, but the key is listed only once.
                If Not _RcKeysDown.Contains(e.KeyCode) Then _RcKeysDown.Add(e.KeyCode)
                e.Handled = True
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub


    ' the key-up event is triggered every time after the key down event (so
    ' no need for a KeyPress event for this simple case.
    Protected Sub KeyUpHandler(ByVal o As Object, ByVal e As KeyEventArgs)
        Dim rciIn As Interop.RCINPUT
        Dim kiIn As Interop.KEYBDINPUT
        Try
            ' Only keys whose key-down was forwarded get a key-up. This keeps key-up events from
            ' going out for key-downs that were never sent.
            If (_RcActive AndAlso _RcKeysDown.Remove(e.KeyCode)) Then
                kiIn = New Interop.KEYBDINPUT
                kiIn.dwExtraInfo = IntPtr.Zero
                kiIn.dwFlags = 0
                kiIn.time = 0
                kiIn.wScan = 0
                kiIn.wVk = CShort(e.KeyCode)
                ' dwFlags is set again after the zeroing above, this time to the key-up value;
                ' key-down records keep 0.
                kiIn.dwFlags = &H2

                rciIn = New Interop.RCINPUT
                rciIn.type = Interop.InputType.keyboard
                rciIn.k = kiIn

                _RcEvents.AddInput(rciIn)
                e.Handled = True
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub


#End Region

#Region "Remote Control Handling"
    ''' <summary>
    ''' Each start uses a cleared collector and an empty pressed-key list, so keys held before the
    ''' start never produce a key-up. _RcActive is set last, so the input handlers begin queuing
    ''' only once the collector is ready.
    ''' </summary>
    Public Sub StartRemoteControl()
        If _RcEvents Is Nothing Then
            _RcEvents = New RcEventCollector
        End If
        ' RCDataReady is attached on every call. StopRemoteControl discards the collector, so each
        ' stop-start cycle attaches it to a new collector.
        AddHandler _RcEvents.RCListReady, AddressOf RCDataReady
        _rcTimer.Interval = _rcTimerInterval
        _rcTimer.Start()
        _RcEvents.ClearLists()
        _RcKeysDown.Clear()
        _RcActive = True
    End Sub

    Private Sub _rcTimer_Tick(sender As Object, e As EventArgs) Handles _rcTimer.Tick
        ' This timer is stopped in StopRemoteControl before the collector is set to Nothing, so
        ' ticks only arrive while a collector exists.
        _RcEvents.SendCheck()
    End Sub

    ''' <summary>
    ''' Handler for the collector's RCListReady event. It takes the next batch of records and hands
    ''' it to frmMonitor2 for asynchronous sending, and ignores the event once remote control is
    ''' off.
    ''' </summary>
    Private Sub RCDataReady()
        Try
            If (_RcActive) Then
                Dim inPackets As List(Of Interop.RCINPUT) = _RcEvents.GetNextSendList
                frmMonitor2.Instance.SendRCPacketAsync(inPackets)
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Public Sub StopRemoteControl()
        ' _RcActive is cleared before the collector is dropped, so the input handlers stop calling
        ' AddInput before _RcEvents becomes Nothing.
        _RcActive = False
        _rcTimer.Stop()
        If Not _RcEvents Is Nothing Then
            _RcEvents.ClearLists()
        End If
        _RcEvents = Nothing
    End Sub


    ''' <summary>
    ''' Keys that are never forwarded to the remote side; KeyDownHandler also drops any key pressed
    ''' with Alt held.
    ''' </summary>
    Private Function ExcludedKeys(ByVal checkKey As System.Windows.Forms.Keys) As Boolean
        Select Case checkKey
            Case Keys.RWin, Keys.LWin, Keys.Alt : Return True
        End Select
        Return False
    End Function

#End Region
    'Prepares things to reset the view screen.
    Public Sub PrepResetImage()
        ' Returns the view to its waiting state before a reset. Remote control ends, drawing stops
        ' with the queue emptied, and the workstation commands stay disabled until EnableRSButtons
        ' runs. The image is cleared before InitScreen(0, 0) so its rescale branch is skipped, and
        ' the 0x0 size makes the next frame's bounds differ, so _inTimer_Tick calls InitScreen
        ' with the real size.
        Try

            If _RcActive Then
                StopRemoteControl()
                ' Unchecking keeps the button in step with the stopped session, since
                ' btnRemoteControl_Click reads Checked to choose between start and stop.
                Me.btnRemoteControl.Checked = False
            End If

            Me.InvokeRestartPrep()

            Me.btnCaptureSS.Enabled = False
            Me.btnRemoteControl.Enabled = False
            Me.btnOpenApplicationsOneClick.Enabled = False
            Me.btnCloseApplicationsOneClick.Enabled = False
            Me.btnTransferFile.Enabled = False
            Me.btnShutDownWks.Enabled = False
            Me.btnOpenURL.Enabled = False
            Me.btnAttention.Enabled = False

            Me.theOnePic.Image = Nothing
            Me.InitScreen(0, 0)

            Me.pnlMsoftAutoScrollBug.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes PrepResetImage once the view is live again. It enables the same eight commands,
    ''' matches the attention button to frmMonitor2's state for the viewed workstation, restores the
    ''' arrow cursor and rebuilds the open-applications submenu.
    ''' </summary>
    Public Sub EnableRSButtons()
        Me.btnCaptureSS.Enabled = True
        Me.btnRemoteControl.Enabled = True
        Me.btnOpenApplicationsOneClick.Enabled = True
        Me.btnCloseApplicationsOneClick.Enabled = True
        Me.btnTransferFile.Enabled = True
        Me.btnShutDownWks.Enabled = True
        Me.btnOpenURL.Enabled = True
        Me.btnAttention.Enabled = True

        If frmMonitor2.Instance IsNot Nothing Then
            Me.btnAttention.Checked = frmMonitor2.Instance.getAttentionStateVS(frmMonitor2.Instance.ViewScreenWorkstationID)
        End If

        Me.pnlMsoftAutoScrollBug.Cursor = System.Windows.Forms.Cursors.Arrow

        ReloadOpenApplicationsSubItems()
    End Sub


#Region "Quick Access Toolbar Handlers"

    ''' <summary>
    ''' Opens the capture dialog with a copy of the current frame, reusing a registered capture form
    ''' if there is one. With no frame yet, an error message is shown and nothing opens.
    ''' </summary>
    Private Sub btnCaptureSS_Click(sender As Object, e As EventArgs) Handles btnCaptureSS.Click
        Try
            Dim frm As frmRSCapture

            Dim Img As Image = frmRCReceiver.Instance.GetImage()

            If Img Is Nothing Then
                MessageBox.Show(My.Resources.Resources.ScreenCaptureNotInitialized, My.Resources.Resources.ScreenCaptureError, MessageBoxButtons.OK)
                NordeDor.Common.Log.WriteError("View Screen not initialized: img is null.  The capture form will not be opened.")
                Exit Sub
            End If

            If ((frmRSCapture.Instance) Is Nothing) Then
                frm = New frmRSCapture()
            Else
                frm = frmRSCapture.Instance
            End If
            Dim rsModeWksName As String = frmMonitor2.Instance.GetRSModeWksName()

            frm.Text = My.Resources.Resources.ScreenCapture

            ' Check for the workstation not found in the GetRSModeWKSName.
            If rsModeWksName <> String.Empty Then
                ' With a name, the workstation name is appended to the title through the resource
                ' format string; an empty name leaves the plain title.
                frm.Text = String.Format(My.Resources.velravex.SplitWithHypan, frm.Text, rsModeWksName)
            End If

            frm.Owner = mdiNORDEDOR.Instance
            frm.imgCapture = Img

            frm.ShowDialog()

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

    Private Sub btnRemoteControl_Click(sender As Object, e As EventArgs) Handles btnRemoteControl.Click
        Try
            ' HandleBtnRC is called on every click, for stopping as well as starting, but its
            ' result is checked only when starting. A result of 0 starts remote control and checks
            ' the button; anything else is logged and leaves the button unchecked.
            Dim nResult As Integer = frmMonitor2.Instance.HandleBtnRC()
            If btnRemoteControl.Checked Then
                StopRemoteControl()
                btnRemoteControl.Checked = False
            Else
                If (nResult = 0) Then
                    StartRemoteControl()
                    btnRemoteControl.Checked = True
                Else
                    Common.Log.WriteError(nResult, "Error occurred while trying to start remote control.")
                End If
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnStopViewScreen_Click(sender As Object, e As EventArgs) Handles btnStopViewScreen.Click
        ' frmMonitor2 is told first; the form then closes through CloseDemonstrationReceiver, so
        ' no confirmation is asked.
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.HandleBtnRSStop()
        End If

        CloseDemonstrationReceiver()
    End Sub

    Private Sub btnManageOpenCloseAppList_Click(sender As Object, e As EventArgs) Handles btnManageOpenCloseAppList.Click
        Try
            frmMonitor2.Instance.doManageOpenCloseAppsListForm()
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub


    Private Sub btnManageCloseAppList_Click(sender As Object, e As EventArgs) Handles btnManageCloseAppList.Click
        Try
            frmMonitor2.Instance.doManageOpenCloseAppsListForm()
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Serves the More button, the default-app button and every recent-app button added in
    ''' ReloadOpenApplicationsSubItems. The More button, matched by GlobalName, opens the chooser
    ''' form; any other sender launches the ApplicationInfo stored in its Tag on the viewed
    ''' workstation.
    ''' </summary>
    Private Sub btnMoreOpenApp_Click(sender As Object, e As EventArgs) Handles btnMoreOpenApp.Click, btnOpenAppDefault.Click
        Try
            Dim btn As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            ' For a Guid, Nothing equals Guid.Empty, so both tests accept only a non-empty
            ' workstation ID.
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                If btn.GlobalName = btnMoreOpenApp.GlobalName Then
                    If frmMonitor2.Instance IsNot Nothing Then
                        frmMonitor2.Instance.doOpenApplicationForm(Me, True, workstations)
                    End If
                Else
                    If frmMonitor2.Instance IsNot Nothing Then
                        Dim app As Common.ApplicationInfo = CType(btn.Tag, Common.ApplicationInfo)

                        Dim appPkg As New MonitorEventAppPackage
                        appPkg.Apps.Add(app)
                        frmMonitor2.Instance.ExecuteOpenApplication(appPkg, True, workstations)
                    End If
                End If
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_OPEN_APP, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Open Application feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_OPEN_APP, "An exception occurred while initiating Open Application for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Serves both the More close button and the one-click close button; each opens the
    ''' close-application form for the viewed workstation.
    ''' </summary>
    Private Sub btnMoreCloseApp_Click(sender As Object, e As EventArgs) Handles btnMoreCloseApp.Click, btnCloseApplicationsOneClick.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                frmMonitor2.Instance.doCloseApplicationForm(Me, True, workstations)
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_CLOSE_APP, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Close Application feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_CLOSE_APP, "An exception occurred while initiating Close Application for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other close handlers, this calls doCloseApplication directly, with Nothing for
    ''' the application, instead of opening a form.
    ''' </summary>
    Private Sub btnCloseAllApps_Click(sender As Object, e As EventArgs) Handles btnCloseAllApps.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                frmMonitor2.Instance.doCloseApplication(Nothing, True, True, workstations)
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_CLOSEALL_APPS, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Close Open Application feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_CLOSEALL_APPS, "An exception ocurred while initiating Close Open Applications for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the preferences hold a default application it is launched at once. Without one, the
    ''' button's drop-down is expanded so that a recent application or the chooser can be picked.
    ''' </summary>
    Private Sub btnOpenApplicationsOneClick_Click_1(sender As Object, e As EventArgs) Handles btnOpenApplicationsOneClick.Click
        Dim appPkg As NordeDor.ElviLio.Monitor.MonitorEventAppPackage
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                If ServerCon.Preferences.DefaultOpenApplication IsNot Nothing AndAlso Not String.IsNullOrEmpty(ServerCon.Preferences.DefaultOpenApplication.ToString) Then
                    appPkg = New NordeDor.ElviLio.Monitor.MonitorEventAppPackage
                    Dim workstations As New ArrayList
                    workstations.Add(id)
                    appPkg.Apps.Add(ServerCon.Preferences.DefaultOpenApplication)

                    frmMonitor2.Instance.ExecuteOpenApplication(appPkg, True, workstations)
                Else
                    btnOpenApplicationsOneClick.Expanded = True
                End If
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_OPEN_APP, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Open Application OneClick feature.")
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any nonzero flag from frmMonitor2 checks the attention button; zero unchecks it.
    ''' </summary>
    Private Sub AttentionAppliedToViewScreenWorkstationHandler(nFlag As Integer)
        btnAttention.Checked = nFlag <> 0
    End Sub

    Private Sub OpenApplicationsSubItemsChangedHandler()
        ReloadOpenApplicationsSubItems()
    End Sub

    ''' <summary>
    ''' Rebuilds the recent-applications submenu. Old buttons lose their click handler before the
    ''' list is cleared, and the default-app button is shown only when a default is set. Each recent
    ''' application gets a button whose Tag carries the ApplicationInfo for btnMoreOpenApp_Click.
    ''' The two Try blocks keep a failure while detaching from stopping the rebuild.
    ''' </summary>
    Private Sub ReloadOpenApplicationsSubItems()
        Try
            For Each btn As DevComponents.DotNetBar.ButtonItem In icOpenApplicationsSub.SubItems

                RemoveHandler btn.Click, AddressOf btnMoreOpenApp_Click

            Next
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
        Try
            icOpenApplicationsSub.SubItems.Clear()

            If ServerCon.Preferences.DefaultOpenApplication IsNot Nothing AndAlso Not String.IsNullOrEmpty(ServerCon.Preferences.DefaultOpenApplication.ToString) Then
                btnOpenAppDefault.Visible = True
                lblManageAppDefault.Visible = True
                btnOpenAppDefault.Text = String.Format(My.Resources.Resources.LaunchApp, ServerCon.Preferences.DefaultOpenApplication.ToString)
                btnOpenAppDefault.Tag = ServerCon.Preferences.DefaultOpenApplication
            Else
                btnOpenAppDefault.Visible = False
                lblManageAppDefault.Visible = False
            End If
            Dim count As Integer = 0
            If ServerCon.Preferences.RecentOpenApplications IsNot Nothing Then
                For Each app As Common.ApplicationInfo In ServerCon.Preferences.RecentOpenApplications
                    Dim btn As New DevComponents.DotNetBar.ButtonItem
                    ' The running count numbers each button's Name and KeyTips, so the third
                    ' recent application gets index 2 and key tip 2.
                    btn.Name = String.Format(My.Resources.Resources.AppNameRCReceiver, count.ToString)

                    btn.Text = String.Format(My.Resources.Resources.LaunchApp, app.ToString)
                    ' GlobalName holds the application's text; btnMoreOpenApp_Click compares it
                    ' with the More button's GlobalName to tell the two kinds of button apart.
                    btn.GlobalName = app.ToString
                    btn.GlobalItem = True
                    btn.Tag = app
                    btn.KeyTips = count.ToString
                    btn.CanCustomize = False
                    AddHandler btn.Click, AddressOf btnMoreOpenApp_Click
                    icOpenApplicationsSub.SubItems.Add(btn)
                    count = count + 1
                Next
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes a one-item list holding the viewed workstation to frmMonitor2's file transfer; an
    ''' empty ID is only logged, under the file transfer error code.
    ''' </summary>
    Private Sub btnTransferFile_Click(sender As Object, e As EventArgs) Handles btnTransferFile.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                frmMonitor2.Instance.doFileTransfer(Me, True, workstations)
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_FILE_TRANSFER, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Send Files feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_FILE_TRANSFER, "An exception occurred while initiating File Transfer for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for shutdown: a non-empty ID is wrapped in a one-item list for frmMonitor2, and
    ''' an empty one is only logged.
    ''' </summary>
    Private Sub btnShutDownWks_Click(sender As Object, e As EventArgs) Handles btnShutDownWks.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                frmMonitor2.Instance.doShutDownWksForm(True, workstations)
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_SHUTDOWN_WKS, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Shutdown Wks feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_SHUTDOWN_WKS, "An exception occurred while initiating Shutdown Wks for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The attention button and its apply entry share one plain toggle; the free-workstation entry
    ''' toggles with ClearPlan set.
    ''' </summary>
    Private Sub btnAttention_Click(sender As Object, e As EventArgs) Handles btnAttention.Click
        ToggleAttention()
    End Sub

    Private Sub btnAttentionApply_Click(sender As Object, e As EventArgs) Handles btnAttentionApply.Click
        ToggleAttention()
    End Sub

    Private Sub btnAttentionFreeWks_Click(sender As Object, e As EventArgs) Handles btnAttentionFreeWks.Click
        ToggleAttention(True)
    End Sub

    ''' <summary>
    ''' Opens attention plan setup in frmMonitor2 for the viewed workstation, with this form passed
    ''' along.
    ''' </summary>
    Private Sub btnAttentionMorePlans_Click(sender As Object, e As EventArgs) Handles btnAttentionMorePlans.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            frmMonitor2.Instance.handleVSAttentionSetupPlans(Me, id)
        Catch ex As Exception
            NordeDor.Common.Log.WriteFormatted("Monitor View Screen", "An exception occurred while applying Attention to the current from View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks frmMonitor2 to toggle attention on the viewed workstation; failures are logged together
    ''' with the ClearPlan value.
    ''' </summary>
    Private Sub ToggleAttention(Optional ClearPlan As Boolean = False)
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            frmMonitor2.Instance.HandleVSAttentionToggle(id, ClearPlan)
        Catch ex As Exception
            NordeDor.Common.Log.WriteFormatted("Monitor View Screen", String.Format("An exception occurred while Applying Attention (ClearPlan = {0}) to the current from View Screen Workstation", ClearPlan.ToString))
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for opening a URL: a non-empty ID goes to frmMonitor2 in a one-item list, and
    ''' an empty one is only logged under the Open URL error code.
    ''' </summary>
    Private Sub btnOpenURL_Click(sender As Object, e As EventArgs) Handles btnOpenURL.Click
        Try
            Dim id As Guid = frmMonitor2.Instance.ViewScreenWorkstationID
            If id <> Nothing AndAlso id <> Guid.Empty Then
                Dim workstations As New ArrayList
                workstations.Add(id)
                frmMonitor2.Instance.doOpenURLForm(True, workstations)
            Else
                NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_OPEN_URL, "Monitor View Screen - Unable to determine the current View Screen Workstation for the Open URL feature.")
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteError(NordeDor.Common.Errors.ERR_MCR_RC_OPEN_URL, "An exception occurred while initiating Open URL for the View Screen Workstation.")
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the three handlers the constructor attached, under the same frmMonitor2 check, so
    ''' the monitor and MDI windows stop calling into this closed form.
    ''' </summary>
    Private Sub CleanUp()

        Try
            ' Remove any event handlers added for the monitor window. 
            If (frmMonitor2.Instance IsNot Nothing) Then
                RemoveHandler frmMonitor2.Instance.OpenApplicationsSubItemsChanged, AddressOf OpenApplicationsSubItemsChangedHandler
                RemoveHandler frmMonitor2.Instance.AttentionAppliedToViewScreenedWorkstation, AddressOf AttentionAppliedToViewScreenWorkstationHandler
                RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub
#End Region

    Private Sub UserNamePreferenceChangedHandler(useName As Boolean)
        ' The title is rebuilt from the current workstation's text whenever the user-name
        ' preference changes.
        If (frmMonitor2.Instance IsNot Nothing) Then
            Me.Text = String.Format(My.Resources.Resources.MonitorViewScreen, frmMonitor2.Instance.RSCurrentWks.ToString)
        End If
    End Sub

End Class

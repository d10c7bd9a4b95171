' Provides a small floating control window for a running screen-broadcast demonstration, reachable
' through a shared instance that is set on load and cleared on closing. Its buttons capture the
' current screen or stop the demonstration, and the two bandwidth check boxes pass the chosen mode
' to the demonstration monitor. Other code can drive the check boxes through SetBandwidthMode and
' OverDemoLimit; being over the limit forces low bandwidth and disables high. When a monitor
' window exists, its closing event is wired to ForceCloseWindow on load and unwired on closing.
Imports NordeDor.ElviLio

Public Class frmDMBroadcasterMonitor
    'We need to have a singleton instance to access it from the i/o broadcller or the VM.
    Private Shared m_Instance As frmDMBroadcasterMonitor = Nothing
    ''' <summary>
    ''' Holds the last value applied through OverDemoLimit, so setting the same value again leaves
    ''' the check boxes alone.
    ''' </summary>
    Private b_OverDemoLimit As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Callers must check for Nothing, since the instance exists only between Load and FormClosing.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As frmDMBroadcasterMonitor
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub frmDMBroadcasterMonitor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        Me.WindowState = FormWindowState.Normal 'This fixes a bug in dnb.
        ' Only receiver-type demonstrations keep this window above other windows.
        If clsDemonstrationModeMonitor.Instance.demoType = clsDemonstrationModeMonitor.dType.Receiver Then
            Me.TopMost = True
        End If
        Me.Location = New Point(100, 100)
        ' Capturing relies on the monitor window, so the button is disabled when that window has
        ' no instance.
        Me.bCapture.Enabled = (Not frmMonitor2.Instance Is Nothing)

        If Not frmMonitor2.Instance Is Nothing Then
            ' Lets the monitor window close this form; the same handler is removed on closing, so
            ' the subscription lasts only while this form is open.
            AddHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf ForceCloseWindow
        End If
    End Sub

    Private Sub frmDMBroadcasterMonitor_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing
        'clean up the instance.
        mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
        Me.Owner = Nothing
        m_Instance = Nothing
        ' Closing the window by any route, not only through Stop, ends a running demonstration.
        If clsDemonstrationModeMonitor.Instance.IsRunning Then
            clsDemonstrationModeMonitor.CloseDemonstration()
        End If

        If Not frmMonitor2.Instance Is Nothing Then
            RemoveHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf ForceCloseWindow
        End If
    End Sub

    Private Sub bCapture_Click(sender As System.Object, e As System.EventArgs) Handles bCapture.Click
        ' Hiding this window, then refreshing the main window and pausing briefly, keeps this
        ' window out of the captured image; it is shown again once capture is done.
        Me.Hide()
        mdiNORDEDOR.Instance.Refresh()
        Threading.Thread.Sleep(100) 'wait a sec
        clsDemonstrationModeMonitor.Instance.CaptureCurrent()
        Me.Show()
        balloonInfo.SetBalloonCaption(Me, My.Resources.ScreenBroadcast)
        balloonInfo.SetBalloonText(Me, My.Resources.NewPanelAddedWithCapturedImage)
        balloonInfo.ShowBalloon(Me)
    End Sub

    Private Sub bStop_Click(sender As System.Object, e As System.EventArgs) Handles bStop.Click
        clsDemonstrationModeMonitor.CloseDemonstration()
        Me.Close()
    End Sub

    Private Sub cbHigh_CheckStateChanged(sender As Object, e As EventArgs) Handles cbHigh.CheckedChanged
        ' Only the box being checked acts; the event raised when a box is unchecked does nothing.
        If cbHigh.Checked Then ChangeBandwidthMode(clsDemonstrationModeMonitor.BandwidthMode.BandwidthType.High)
    End Sub

    Private Sub cbLow_CheckStateChanged(sender As Object, e As EventArgs) Handles cbLow.CheckedChanged
        If cbLow.Checked Then ChangeBandwidthMode(clsDemonstrationModeMonitor.BandwidthMode.BandwidthType.Low)
    End Sub

    Private Sub ChangeBandwidthMode(type As clsDemonstrationModeMonitor.BandwidthMode.BandwidthType)
        clsDemonstrationModeMonitor.Instance.ChangeDemoBandwidth(type)
    End Sub

    ''' <summary>
    ''' Any value other than High checks Low. Checking a box raises its CheckedChanged handler,
    ''' which sends the mode to the demonstration monitor.
    ''' </summary>
    Public Sub SetBandwidthMode(type As clsDemonstrationModeMonitor.BandwidthMode.BandwidthType)
        If type = clsDemonstrationModeMonitor.BandwidthMode.BandwidthType.High Then
            cbHigh.Checked = True
        Else
            cbLow.Checked = True
        End If
    End Sub

    Public Property OverDemoLimit() As Boolean
        Get
            Return b_OverDemoLimit
        End Get
        Set(ByVal value As Boolean)
            ' Acts only on a change: setting True twice checks Low and disables High once.
            If b_OverDemoLimit <> value Then
                b_OverDemoLimit = value
                If b_OverDemoLimit Then
                    ' Checking Low runs cbLow's handler, switching the demonstration to low
                    ' bandwidth before High is disabled.
                    Me.cbLow.Checked = True
                    Me.cbHigh.Enabled = False
                Else
                    ' Clearing the limit re-enables High but leaves Low checked until the user
                    ' picks High again.
                    Me.cbHigh.Enabled = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs when the monitor window raises MonitorWindowNeedsClosing; any exception is logged here,
    ''' not passed back to the code that raised the event.
    ''' </summary>
    Private Sub ForceCloseWindow()

        Try
            Common.Log.WriteFormatted("frmDMBroadcastMonitor", "ForceCloseWindow() - You have been called!")

            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

End Class

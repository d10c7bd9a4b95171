' Runs a countdown window, 5:00 by default, and mirrors it to session clients as ShowTimer
' commands. A one-second timer drives Tim1_Tick, which decrements the fields, copies them into the
' numeric controls and, with the checkbox on, broadcasts every ten seconds; user edits, Start,
' Stop and the checkbox also broadcast. The shared instance is set on Load and cleared on Closing,
' and the form closes itself on the main window's close events.
Imports System
Imports NordeDor.ElviLio.Commands


Friend Class frmClock

    Friend Shared ReadOnly Property instance() As frmClock
        Get
            Return m_Instance
        End Get
    End Property

    Private Delegate Sub CloseTimerDelegate()
    Private Delegate Sub ActivateTimerDelegate()
    Private Shared m_Instance As frmClock = Nothing

    ''' <summary>
    ''' Remaining time; these fields and the adjMin/adjSec values stay equal, since each
    ''' ValueChanged handler copies its control back into them.
    ''' </summary>
    Dim minutesleft As Short
    Dim secondsLeft As Short
    ''' <summary>
    ''' Set after any broadcast; it gates the Stop, checkbox and closing messages and is reset only
    ''' on closing.
    ''' </summary>
    Dim timerWasSent As Boolean = False

    ' Automatic timer
    Dim tim1 As System.Timers.Timer
    ''' <summary>
    ''' True only while a tick assigns the numeric controls, so their ValueChanged handlers skip
    ''' broadcasting and the ten-second rule in Tim1_Tick alone decides when to send.
    ''' </summary>
    Dim valueChangedAutomatically As Boolean = False

    Private Sub adjMin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles adjMin.ValueChanged
        ' Update the minutes value to the value of the numeric control
        minutesleft = adjMin.Value

        ' tim1 is Nothing when Load sets the controls before creating the timer, so this check
        ' avoids a null access.
        Dim timerIsRunning = Not tim1 Is Nothing AndAlso tim1.Enabled

        ' A manual edit during a running, shown countdown is sent at once; status is filled by
        ' SessionGetDuration and passed along with the time.
        If timerIsRunning And chkShowToPart.Checked And Not valueChangedAutomatically Then
            ' Update the timer on the clients
            Dim status As String = String.Empty
            Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
            Dim cmd As New ShowTimer(True, True, minutesleft, secondsLeft, status)
            ServerCon.SessionDoc.transmitCmd(cmd)
            timerWasSent = True
        End If

        UpdateDisplay()
    End Sub

    Private Sub adjSec_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles adjSec.ValueChanged
        ' Update the seconds value to the value of the numeric control
        secondsLeft = adjSec.Value

        Dim timerIsRunning = Not tim1 Is Nothing AndAlso tim1.Enabled

        If timerIsRunning And chkShowToPart.Checked And Not valueChangedAutomatically Then
            ' Update the timer on the clients
            Dim status As String = String.Empty
            Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
            Dim cmd As New ShowTimer(True, True, minutesleft, secondsLeft, status)
            ServerCon.SessionDoc.transmitCmd(cmd)
            timerWasSent = True
        End If

        UpdateDisplay()
    End Sub

    Private Sub frmClock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New System.Drawing.Point(NordeDor.UI.mdiNORDEDOR.Instance.Location.X + 10, NordeDor.UI.mdiNORDEDOR.Instance.Location.Y + 10)

        m_Instance = Me

        minutesleft = 5
        secondsLeft = 0

        adjMin.Value = 5
        adjSec.Value = 0

        UpdateDisplay()

        tim1 = New System.Timers.Timer(1000)
        AddHandler tim1.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf Tim1_Tick)
        ' SynchronizingObject makes Elapsed run on the form's thread, where the tick handler can
        ' set the controls.
        tim1.SynchronizingObject = Me

        Dim mdi As mdiNORDEDOR = mdiNORDEDOR.Instance
        AddHandler mdi.WindowsNeedClosing, New mdiNORDEDOR.WindowsNeedClosingEventHandler(AddressOf CloseWindow)
        AddHandler mdi.CloseSessionWindows, New mdiNORDEDOR.CloseSessionWindowsEventHandler(AddressOf CloseWindow)
    End Sub

    ''' <summary>
    ''' Invoke runs Close on the form's thread whichever thread raises the main window's event.
    ''' </summary>
    Public Sub CloseWindow()
        Dim del As New CloseTimerDelegate(AddressOf Me.Close)
        Me.Invoke(del)
    End Sub

    ''' <summary>
    ''' Each call makes the form visible and resets the countdown to 5:00 without stopping the
    ''' timer.
    ''' </summary>
    Public Overloads Sub Show()
        Visible = True
        minutesleft = 5
        secondsLeft = 0

        adjMin.Value = 5
        adjSec.Value = 0

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Same countdown step as Tim1_Tick, but it never broadcasts.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If minutesleft = 0 And secondsLeft = 0 Then
            Timer1.Enabled = False
        Else
            If secondsLeft = 0 Then
                secondsLeft = 59
                minutesleft = minutesleft - 1
                valueChangedAutomatically = True
                adjMin.Value = minutesleft
                adjSec.Value = secondsLeft
                valueChangedAutomatically = False
            Else
                secondsLeft = secondsLeft - 1
                valueChangedAutomatically = True
                adjSec.Value = secondsLeft
                valueChangedAutomatically = False
            End If
        End If
        UpdateDisplay()
    End Sub

    Private Sub Tim1_Tick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        If minutesleft = 0 And secondsLeft = 0 Then
            tim1.Enabled = False
        Else
            ' Borrows a minute when the seconds run out, so 5:00 becomes 4:59.
            If secondsLeft = 0 Then
                secondsLeft = 59
                minutesleft = minutesleft - 1
                valueChangedAutomatically = True
                adjMin.Value = minutesleft
                adjSec.Value = secondsLeft
                valueChangedAutomatically = False
            Else
                secondsLeft = secondsLeft - 1
                valueChangedAutomatically = True
                adjSec.Value = secondsLeft
                valueChangedAutomatically = False
            End If
        End If

        ' Update the timer on the clients every 10 seconds
        If secondsLeft Mod 10 = 0 Then

            ' Only send the timer when Show to participants is checked
            If (chkShowToPart.Checked = True) Then
                ' Sends land on :50, :40 and so on down to :00; 1:00 ticks to 0:59 and the next
                ' send is at 0:50, and the tick that stops the timer at 0:00 also sends, since
                ' zero passes the Mod test.
                Dim status As String = String.Empty
                Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
                Dim cmd As New ShowTimer(True, True, minutesleft, secondsLeft, status)
                ServerCon.SessionDoc.transmitCmd(cmd)
                timerWasSent = True
            End If

        End If

        UpdateDisplay()
    End Sub

    Private Sub UpdateDisplay()
        ' Str puts a leading space before non-negative numbers, hence the trims; seconds are
        ' padded to two digits, so 4 and 7 give "4" and "07".
        Dim mins As String = LTrim(RTrim(Str(minutesleft)))
        Dim secs As String

        If secondsLeft < 10 Then
            secs = "0" + LTrim(RTrim(Str(secondsLeft)))
        Else
            secs = LTrim(RTrim(Str(secondsLeft)))
        End If

        Label1.Text = String.Format(My.Resources.velravex.TimeRemaining, mins, secs)
    End Sub

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.Click
        ' Closes frmClock
        Me.Close()
    End Sub

    Private Sub btStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btStart.Click
        ' Starting at 0:00 leaves the timer off, but the broadcast below still runs when the
        ' checkbox is on.
        If minutesleft <> 0 Or secondsLeft <> 0 Then tim1.Enabled = True

        If chkShowToPart.Checked Then
            ' Update the timer on the clients
            Dim status As String = String.Empty
            Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
            Dim cmd As New ShowTimer(True, True, adjMin.Value, adjSec.Value, status)
            ServerCon.SessionDoc.transmitCmd(cmd)
            timerWasSent = True
        End If

    End Sub

    Private Sub frmClock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stops ticks, unhooks the main window's events using delegates equal to those added in
        ' Load, then clears the shared instance so instance returns Nothing.
        tim1.Enabled = False

        Dim mdi As mdiNORDEDOR = mdiNORDEDOR.Instance
        RemoveHandler mdi.WindowsNeedClosing, New mdiNORDEDOR.WindowsNeedClosingEventHandler(AddressOf CloseWindow)
        RemoveHandler mdi.CloseSessionWindows, New mdiNORDEDOR.CloseSessionWindowsEventHandler(AddressOf CloseWindow)
        Me.Owner = Nothing
        m_Instance = Nothing

        ' Clients hear of the close only if a ShowTimer was sent earlier, and get a zeroed command
        ' with both flags false.
        If timerWasSent Then
            timerWasSent = False
            Dim cmd As New ShowTimer(False, False, 0, 0, "00:00:00")
            ServerCon.SessionDoc.transmitCmd(cmd)
        End If
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Pausing keeps the remaining time, so Start resumes from it; the update sent has its
        ' second flag false and its first following the checkbox.
        tim1.Stop()
        If timerWasSent Then
            Dim status As String = String.Empty
            Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
            Dim cmd As New ShowTimer(chkShowToPart.Checked, False, minutesleft, secondsLeft, status)
            ServerCon.SessionDoc.transmitCmd(cmd)
        End If
    End Sub

    Public Overloads Sub Activate()
        ' Activate is routed through Invoke so callers on other threads reach the form's thread.
        Dim del As New ActivateTimerDelegate(AddressOf MyBase.Activate)
        Me.Invoke(del)
    End Sub

    Private Sub chkShowToPart_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowToPart.CheckedChanged
        ' Toggling after a send pushes the checkbox state and whether tim1 is running, with the
        ' current time.
        If timerWasSent Then
            Dim status As String = String.Empty
            Dim rtn As Integer = ServerCon.SessionX.SessionGetDuration(status)
            Dim cmd As New ShowTimer(chkShowToPart.Checked, tim1.Enabled, minutesleft, secondsLeft, status)
            ServerCon.SessionDoc.transmitCmd(cmd)
        End If
    End Sub

End Class

' Counts down minutes and seconds and shows the remaining time in the main window's status bar.
' The constructor records the object as the shared instance and builds a one-second
' System.Timers.Timer whose Elapsed handler runs on mdiNORDEDOR's thread through
' SynchronizingObject. Start shows the timer panel and loads the values; UpdateValues reloads them
' without touching visibility. Each tick takes away one second and redraws, and StopTimer hides
' the panel. Dispose stops a running timer, clears the shared instance and disposes the timer.
Imports NordeDor.Common

Public Class participantTimer
    Implements IDisposable
    '-------------------------------------------------------------------------
    Friend Shared ReadOnly Property instance() As participantTimer
        Get
            Return m_Instance
        End Get
    End Property
    '--------------------------------------------------------------------
    Shared m_Instance As participantTimer = Nothing
    '-------------------------------------------------------------------------
    Private minutesleft, secondsLeft As Short, tim1 As Timers.Timer
    '-------------------------------------------------------------------------
    Public Sub New()
        m_Instance = Me
        If tim1 Is Nothing Then
            tim1 = New Timers.Timer(1000)
            AddHandler tim1.Elapsed, AddressOf Tim1_Tick
            ' Elapsed is marshalled to the main window's thread so UpdateDisplay can touch its
            ' controls; mdiNORDEDOR.Instance must already exist when this object is constructed.
            tim1.SynchronizingObject = NordeDor.UI.mdiNORDEDOR.Instance

        End If
    End Sub

    '------------------------------------------------------------------------
    Public Sub UpdateValues(ByVal enabled As Boolean, ByVal minutes As Integer, ByVal seconds As Integer)
        minutesleft = minutes
        secondsLeft = seconds
        ' Unlike Start, this leaves the panel's visibility as it is.
        tim1.Enabled = enabled
        UpdateDisplay()
    End Sub
    '-------------------------------------------------------------------------
    Private Sub Tim1_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Trace: 1:00 becomes 0:59, 0:01 becomes 0:00, and the next tick at 0:00 stops the timer
        ' and shows 0:00 again.
        If minutesleft = 0 And secondsLeft = 0 Then
            tim1.Stop()
        ElseIf secondsLeft = 0 Then
            secondsLeft = 59
            minutesleft -= 1
        Else : secondsLeft -= 1
        End If
        UpdateDisplay()
    End Sub

    Private Sub UpdateDisplay()
        ' Str adds a leading space for numbers that are not negative, so it is trimmed: Str(5)
        ' gives " 5" and then "5".
        Dim m As String = LTrim(RTrim(Str(minutesleft)))
        Dim s As String
        ' Seconds under 10 are padded, so 3 minutes 7 seconds is formatted from "3" and "07".
        If secondsLeft < 10 Then
            s = "0" & LTrim(RTrim(Str(secondsLeft)))
        Else
            s = LTrim(RTrim(Str(secondsLeft)))
        End If
        mdiNORDEDOR.Instance.spbTimer.Text = String.Format(My.Resources.eldemex.ClockRemaining, m, s)
        ' The status bar is resized, laid out again and repainted because the text width can
        ' change every second.
        mdiNORDEDOR.Instance.barStatus.RecalcSize()
        mdiNORDEDOR.Instance.barStatus.RecalcLayout()
        mdiNORDEDOR.Instance.barStatus.Invalidate()
    End Sub
    '-------------------------------------------------------------------------
    Public Sub Start(ByVal enabled As Boolean, ByVal min As Integer, ByVal sec As Integer)
        mdiNORDEDOR.Instance.spbTimer.Visible = True
        minutesleft = min
        secondsLeft = sec
        UpdateDisplay()
        ' The display shows the starting value before the timer is enabled; the first tick comes a
        ' second later.
        tim1.Enabled = enabled
    End Sub
    '-------------------------------------------------------------------------
    Private Delegate Sub CloseTimerDelegate()

    Public Sub StopTimer()
        Try
            ' Errors here, for example from the main window's controls, are logged and not thrown.
            mdiNORDEDOR.Instance.spbTimer.Visible = False
            mdiNORDEDOR.Instance.barStatus.RecalcSize()
            mdiNORDEDOR.Instance.barStatus.RecalcLayout()
            mdiNORDEDOR.Instance.barStatus.Invalidate()
            tim1.Stop()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' StopTimer, which also hides the panel, is called only when the timer is still
                ' running.
                If tim1.Enabled = True Then StopTimer()
                m_Instance = Nothing
                tim1.Dispose()
            End If
        End If
        ' Marks the object disposed so later calls skip the cleanup.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

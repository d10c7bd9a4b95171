' Runs a poll through the shared monitor window instead of holding its own poll state: the poll,
' poll count, answer tallies and save path are all read from and written to frmMonitor2.Instance.
' Init records this form as the shared instance, registers for the monitor's async returns, and
' subscribes to the monitor's close request and the main window's user-name preference change.
' Cleanup reverses those registrations and clears the shared instance. SendToServer wraps each
' poll in a MonitorPoll and runs it through the monitor reference captured at construction.
Option Explicit On

Public Class frmPollingMonitor
    Inherits frmPollingBase

    ''' <summary>
    ''' Set by Init and cleared by Cleanup or a failed Init, so Instance is Nothing whenever no form
    ''' is registered.
    ''' </summary>
    Private Shared m_instance As frmPollingMonitor
    Private monFrm As frmMonitor2
    Public Shared ReadOnly Property Instance As frmPollingMonitor
        Get
            Return m_instance
        End Get
    End Property

    Public Sub New()
        ' Captured once here and used only by SendToServer; every other member reads
        ' frmMonitor2.Instance again on each access.
        monFrm = Global.NordeDor.UI.frmMonitor2.Instance
    End Sub

    Protected Overrides ReadOnly Property CanContinue As Boolean
        Get
            ' Polling may go on only while a monitor window instance exists.
            Return (Global.NordeDor.UI.frmMonitor2.Instance IsNot Nothing)
        End Get
    End Property

    Protected Overrides Sub Cleanup()
        ' The monitor may already be gone, so its handlers and async registration are removed only
        ' when an instance is present.
        If (Global.NordeDor.UI.frmMonitor2.Instance IsNot Nothing) Then
            RemoveHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf closewindow
            Global.NordeDor.UI.frmMonitor2.Instance.UnadviseAsyncReturn(New Global.NordeDor.ElviLio.Client.AsyncReturnDelegate(AddressOf ProcessAsyncReturnData))
        End If
        m_instance = Nothing

        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
    End Sub

    Protected Overrides ReadOnly Property DefaultFileName As String
        Get
            ' A new DateTimeFormatInfo uses invariant month names, and the "m" format applies
            ' MonthDayPattern, so the result is an abbreviated month followed by the day number.
            Dim dfi As New Globalization.DateTimeFormatInfo()
            dfi.MonthDayPattern = "MMM d"
            Return Now.ToString("m", dfi)
        End Get
    End Property

    Public Overrides ReadOnly Property HasSavedPolls As Boolean
        Get
            Dim retVal As Boolean = False
            ' True only when a save location is set and a file exists at that path.
            If String.IsNullOrEmpty(Global.NordeDor.UI.frmMonitor2.Instance.SavePollLocation) Then
                retVal = False
            Else
                Dim path As New System.IO.FileInfo(Global.NordeDor.UI.frmMonitor2.Instance.SavePollLocation)
                If path.Exists Then
                    retVal = True
                Else
                    retVal = False
                End If
                path = Nothing
            End If

            Return retVal
        End Get
    End Property

    Public Overrides ReadOnly Property PollSaveLocation As String
        Get
            ' The first request builds the path from the document folder, DefaultFileName and an
            ' invariant yyyyMMdd_HHmmss stamp, then stores it on the monitor, so later calls
            ' return that same path.
            If Global.NordeDor.UI.frmMonitor2.Instance.SavePollLocation = String.Empty Then Global.NordeDor.UI.frmMonitor2.Instance.SavePollLocation = String.Format("{0}\Saved Polls\{1}_monitorpoll_{2}.csv", sNordeDorDocDir, DefaultFileName, Date.Now.ToString("yyyyMMdd_HHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            Return Global.NordeDor.UI.frmMonitor2.Instance.SavePollLocation
        End Get
    End Property
    Protected Overrides Sub HandleNonFrmDocument()
        mdiNORDEDOR.Instance.NewNotebook()
    End Sub

    Protected Overrides Sub Init()
        m_instance = Me
        Try
            frmMonitor2.Instance.AdviseAsyncReturn(New Global.NordeDor.ElviLio.Client.AsyncReturnDelegate(AddressOf ProcessAsyncReturnData))

            AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
            AddHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf closewindow
        Catch ex As Exception
            If frmMonitor2.Instance IsNot Nothing Then
                RemoveHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf closewindow
            End If
            RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
            MyBase.Owner = Nothing
            m_instance = Nothing
            If frmMonitor2.Instance IsNot Nothing Then
                frmMonitor2.Instance.ExecuteMonitorPoll(New Global.NordeDor.ElviLio.Monitor.MonitorPoll())
                frmMonitor2.Instance.UnadviseAsyncReturn(New Global.NordeDor.ElviLio.Client.AsyncReturnDelegate(AddressOf ProcessAsyncReturnData))
            End If
            Global.NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    Protected Overrides Property mcPoll() As NordeDor.ElviLio.DPoll
        Get
            Return Global.NordeDor.UI.frmMonitor2.Instance.mcPoll
        End Get
        Set(value As Global.NordeDor.ElviLio.DPoll)
            Global.NordeDor.UI.frmMonitor2.Instance.mcPoll = value
        End Set
    End Property

    Protected Overrides Property pollCount() As Integer
        Get
            Return Global.NordeDor.UI.frmMonitor2.Instance.pollCount
        End Get
        Set(value As Integer)
            Global.NordeDor.UI.frmMonitor2.Instance.pollCount = value
        End Set
    End Property

    Private Const FULLNAME As String = "FullName"
    Private Const WKSNAME As String = "WksName"
    Private Const WKSDESC As String = "WksDesc"

    Protected Overrides ReadOnly Property TRANS_GET_50 As Integer
        Get
            Return 5632
        End Get
    End Property

    Protected Overrides ReadOnly Property TRANS_GET_51 As Integer
        Get
            Return 5633
        End Get
    End Property

    Protected Overrides ReadOnly Property IsVisionPoll As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Answer counts come from the monitor, which holds the poll data.
    ''' </summary>
    Protected Overrides Function GetPollAnswers50() As Integer
        Return Global.NordeDor.UI.frmMonitor2.Instance.GetPollAnswers50()
    End Function
    Protected Overrides Function GetPollAnswersIndividual() As Integer
        Return Global.NordeDor.UI.frmMonitor2.Instance.GetPollAnswers()
    End Function

    ''' <summary>
    ''' Each send gets a fresh GUID. A nonzero result from the monitor is logged, shown to the user,
    ''' and moves the form back to the name page.
    ''' </summary>
    Protected Overrides Function SendToServer(ByVal poll As NordeDor.ElviLio.DPoll) As Integer
        Dim ret As Integer = 0

        Dim mp As New Global.NordeDor.ElviLio.Monitor.MonitorPoll()
        mp.UniqueID = Guid.NewGuid()
        mp.Poll = poll

        ret = monFrm.ExecuteMonitorPoll(mp)
        If ret <> 0 Then
            Global.NordeDor.Common.Log.WriteError(ret, "Failed to send poll.")
            MessageBox.Show(Global.NordeDor.Common.Errors.getMessage(ret), My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            pageNumber = PollPage.NAME
        End If

    End Function

    ''' <summary>
    ''' The column follows ShowWorkstationDescription. NAMESORT makes the same choice, so sorting
    ''' matches the displayed names.
    ''' </summary>
    Protected Overrides Function GetFullNameFromDataRow(ByVal dr As System.Data.DataRow) As String
        Return dr(CStr(IIf(Global.NordeDor.UI.frmMonitor2.Instance.ShowWorkstationDescription, WKSDESC, FULLNAME))).ToString()
    End Function

    Protected Overrides ReadOnly Property NAMESORT As String
        Get
            Return If(Global.NordeDor.UI.frmMonitor2.Instance.ShowWorkstationDescription, WKSDESC, FULLNAME)
        End Get
    End Property

End Class

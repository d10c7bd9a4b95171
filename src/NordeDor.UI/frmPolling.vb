' Supplies the session-specific parts of the multiple choice polling window that frmPollingBase
' drives: where poll state lives, how answers are fetched, and how a poll is sent. The poll, the
' poll count and the saved poll path are kept on ServerCon rather than on the form, so their
' values are shared beyond the form's lifetime. Init registers the instance, the async return
' callback and the main window events, and Cleanup removes each of these, so Init must run before
' Cleanup. SendToServer transmits the poll options and, when options are present, clears the
' server's answers and then transmits a ShowMC command.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Encoder
Imports NordeDor.ZalvaTro.UI
Imports ModernUIToolsWrapper
Imports System.Data
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports NordeDor.ZalvaTro
Imports NordeDor.ElviLio.Logging
Imports System.Windows
Imports System.Globalization
Imports System.IO

Public Class frmPolling
    Inherits frmPollingBase
#Region "Variables"


#Region " DB Constants "

    Private Const FIRSTNAME As String = "FirstName"
    Private Const LASTNAME As String = "LastName"

#End Region

#Region "Instance"
    ''' <summary>
    ''' Set in Init and cleared in Cleanup, so Instance is Nothing while no polling form is active.
    ''' </summary>
    Private Shared m_Instance As frmPolling = Nothing
    Public Shared ReadOnly Property Instance As frmPolling
        Get
            Return m_Instance
        End Get
    End Property
#End Region

#End Region

    ''' <summary>
    ''' The base form continues only while a session document is open.
    ''' </summary>
    Protected Overrides ReadOnly Property CanContinue As Boolean
        Get
            Return ServerCon.SessionDoc IsNot Nothing
        End Get
    End Property


    ''' <summary>
    ''' Reverses every registration made in Init, including the async return callback on SessionX.
    ''' </summary>
    Protected Overrides Sub Cleanup()
        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        ServerCon.SessionX.UnAdviseAsyncReturn(AddressOf ProcessAsyncReturnData)
        m_Instance = Nothing
    End Sub

    ''' <summary>
    ''' Builds the name from today's month and day, the open book's file name or else the class
    ''' name, the poll count and the active panel, so on a fifth of March with poll count 3 and
    ''' panel 2 it reads "Mar 5 &lt;name&gt; poll-3 panel-2".
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultFileName As String
        Get
            Dim tmp As String
            If ServerCon.SessionDoc.Inboxes.dScroll.Book.fileName IsNot Nothing Then
                tmp = ServerCon.SessionDoc.Inboxes.dScroll.Book.fileName.Trim()
            Else
                tmp = ServerCon.SessionDoc.ClassName.Trim()
            End If

            ' A new DateTimeFormatInfo uses invariant month names, and overriding MonthDayPattern
            ' makes the "m" format give the abbreviated month and an unpadded day.
            Dim tmpDtfi As DateTimeFormatInfo = New DateTimeFormatInfo
            tmpDtfi.MonthDayPattern = "MMM d"
            Dim day As String = Now.ToString("m", tmpDtfi)
            Return day & " " & tmp & " poll-" & ServerCon.SessionDoc.pollCount.ToString & " panel-" & ServerCon.SessionDoc.Inboxes.ActivePage
        End Get
    End Property

    ''' <summary>
    ''' True only when a save path has been set and a file exists at that path.
    ''' </summary>
    Public Overrides ReadOnly Property HasSavedPolls As Boolean
        Get
            Dim hasSaves = False
            If String.IsNullOrEmpty(ServerCon.SessionX.pollFileLocation) Then
                hasSaves = False
            Else
                Dim f As FileInfo = New FileInfo(ServerCon.SessionX.pollFileLocation)
                If (f.Exists) Then
                    hasSaves = True
                Else
                    hasSaves = False
                End If
                f = Nothing
            End If
            Return hasSaves
        End Get
    End Property

    ''' <summary>
    ''' When no path is stored yet, one is built and stored on SessionX, so later calls return the
    ''' same file.
    ''' </summary>
    Public Overrides ReadOnly Property PollSaveLocation As String
        Get
            Dim path As String = String.Empty
            If ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionX.pollFileLocation IsNot Nothing Then
                path = ServerCon.SessionX.pollFileLocation
            Else
                ' File location for saved polls
                Dim session As String = ServerCon.SessionDoc.Text.Substring(0, ServerCon.SessionDoc.Text.IndexOf(My.Resources.SessionWithParens, StringComparison.OrdinalIgnoreCase)).Trim()
                path = sNordeDorDocDir & "\Saved Polls\" & session & "_poll_" & DateTime.Now.ToString("yyyyMMdd_HHmmss", DateTimeFormatInfo.InvariantInfo) & ".csv"
                ServerCon.SessionX.pollFileLocation = path
            End If

            Return ServerCon.SessionX.pollFileLocation
        End Get
    End Property

    Protected Overrides Function GetPollAnswers50() As Integer
        Return ServerCon.SessionX.MCTally()
    End Function

    Protected Overrides Function GetPollAnswersIndividual() As Integer
        Return ServerCon.SessionX.MCIndividual()
    End Function

    ''' <summary>
    ''' Brings the session document forward only when one exists.
    ''' </summary>
    Protected Overrides Sub HandleNonFrmDocument()
        If ServerCon.SessionDoc IsNot Nothing Then
            mdiNORDEDOR.Instance.ActivateSessionDoc()
        End If
    End Sub

    Protected Overrides Sub Init()
        m_Instance = Me
        ServerCon.SessionX.AdviseAsyncReturn(AddressOf ProcessAsyncReturnData)
        AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
    End Sub

    ''' <summary>
    ''' Stored on ServerCon, so the current poll is shared beyond this form's lifetime.
    ''' </summary>
    Protected Overrides Property mcPoll As DPoll
        Get
            Return ServerCon.mcPoll
        End Get
        Set(value As DPoll)
            ServerCon.mcPoll = value
        End Set
    End Property

    Protected Overrides ReadOnly Property NAMESORT As String
        Get
            Return LASTNAME
        End Get
    End Property

    Protected Overrides ReadOnly Property IsVisionPoll As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Kept on the session document and also used by DefaultFileName to number saved files.
    ''' </summary>
    Protected Overrides Property pollCount As Integer
        Get
            Return ServerCon.SessionDoc.pollCount
        End Get
        Set(value As Integer)
            ServerCon.SessionDoc.pollCount = value
        End Set
    End Property

    Protected Overrides Function SendToServer(poll As DPoll) As Integer
        Dim tResult As Integer = 0


        Dim smc As SetMCOptions = New SetMCOptions()
        smc.Poll = poll
        ServerCon.SessionDoc.transmitCmd(smc)
        ' An empty Options string after the SetMCOptions command is sent ends here with 0, and
        ' nothing more is transmitted.
        If String.IsNullOrEmpty(smc.Options) Then
            Return tResult
        Else
            'Reset Answers.  This sets poll in server.
            doReset()

            'Show Answers
            Dim s As ShowMC = New ShowMC()
            ServerCon.SessionDoc.transmitCmd(s)
        End If
    End Function

    ''' <summary>
    ''' Clears the stored answers on the server. A result of 0 refreshes the shown answers, a
    ''' missing node forces offline and closes, and any other code is reported and stops the refresh
    ''' timer.
    ''' </summary>
    Private Sub doReset()
        Dim tResult As Integer
        tResult = ServerCon.SessionX.MCClear()
        If (tResult = 0) Then
            RefreshAnswers()
        ElseIf (tResult = Errors.ERR_NO_NODE) Then
            mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            Me.Close()
            Exit Sub
        Else
            System.Windows.Forms.MessageBox.Show(String.Format(My.Resources.velravex.ErrorOccuredResettingMultipleChoiceAnswers, tResult))
            timRefresh.Stop()
        End If
    End Sub

    Protected Overrides ReadOnly Property TRANS_GET_50 As Integer
        Get
            Return Enums.TranslationTypes.MC_STUDENTLIST
        End Get
    End Property

    Protected Overrides ReadOnly Property TRANS_GET_51 As Integer
        Get
            Return Enums.TranslationTypes.MC_STUDENTLIST_INDIVIDUAL
        End Get
    End Property

    ''' <summary>
    ''' Each empty part becomes "None" separately, so a row with only a last name yields that name
    ''' followed by ", None".
    ''' </summary>
    Protected Overrides Function GetFullNameFromDataRow(dr As DataRow) As String
        Dim firstNameValue As String = IIf(dr(FIRSTNAME).ToString() = "", "None", dr(FIRSTNAME)).ToString
        Dim lastNameValue As String = IIf(dr(LASTNAME).ToString() = "", "None", dr(LASTNAME)).ToString

        Return lastNameValue & ", " & firstNameValue
    End Function

End Class

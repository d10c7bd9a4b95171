Public Class frmErrorReport
    Private ex As Exception
    Private SendLogs As Boolean = False
    ''' <summary>
    ''' Shared, so the value outlives the dialog. It follows cbClose, which starts unchecked.
    ''' </summary>
    Shared Public closeNordeDor As Boolean = False

    Sub New(ByVal theException As Exception)
        MyBase.New()
        Me.InitializeComponent()
        ex = theException

    End Sub

    Private Sub LogUploadComplete() Handles LogSenderControl.LogUploadComplete
        Me.Close()
    End Sub

    ''' <summary>
    ''' ControlBox is off, so the dialog closes only from code. A failed upload turns btnClose back
    ''' on.
    ''' </summary>
    Private Sub LogSenderControl_LogUploadFailed() Handles LogSenderControl.LogUploadFailed
        btnClose.Enabled = True
    End Sub

    Private Sub frmErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds 100 to label1's height when the main window's ScaleFactor is not 1, so a height of
        ' 40 becomes 140. With scale 1 or no main window, the height is unchanged.
        label1.Height = label1.Height + IIf(mdiNORDEDOR.Instance IsNot Nothing AndAlso mdiNORDEDOR.Instance.ScaleFactor <> 1, 100, 0)
        ' First detail that part of the exception into the log file
        Dim errMesg As String
        If ex Is Nothing Then
            errMesg = String.Format("Non-CLS-Complaint exception: Type={0}, String={1}", "Nothing", "Nothing")
        Else
            errMesg = Me.ex.Message + vbCr + vbCr + "Stack Trace:" + vbCr + Me.ex.StackTrace
        End If
        Common.Log.WriteFormatted("ERROR pt 1", errMesg)

        ' Now put the raw Exception into log as one big block (strings above probably won't be in-
        ' terprepted correctly by log analysis tool
        Common.Log.WriteFormatted("ERROR pt 2", "Raw exception follows")
        If ex IsNot Nothing Then Common.Log.WriteException(ex)
        ' First see if there's an issue with touching the LogSenderControl enough to get it
        '  to load and bind itself.
        Try
            Dim junk As IntPtr = LogSenderControl.Handle ' <- Forces binding of the control
        Catch exc As Exception
            ' A failure to create the control's handle is only logged, so the report still shows.
            Common.Log.WriteException(exc)
        End Try


    End Sub

    Private Sub btnDontSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDontSend.Click
        Close()
    End Sub

    Private Sub cbClose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbClose.CheckedChanged
        closeNordeDor = cbClose.Checked
    End Sub

    Private Sub cbSendLogs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSendLogs.CheckedChanged
        SendLogs = cbSendLogs.Checked
    End Sub

End Class

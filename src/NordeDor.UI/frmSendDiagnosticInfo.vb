' A dialog collects contact details and a date range, then uploads diagnostic logs through
' LogSenderControl on a background thread. Load bounds both date pickers by the log retention
' setting and prefills fields from the signed-on connection. Send passes the values with setValues
' before starting the thread, and the control's LogUploadComplete event closes the form. Closing
' during an active upload asks for confirmation and sets CloseDialog first.
Imports NordeDor.Common
Public Class frmSendDiagnosticInfo

    Private SendThread As Threading.Thread
    Private bClose As Boolean = False

    Public Sub New()
        InitializeComponent()
        AddHandler btnSend.Click, AddressOf btnSend_Click
    End Sub

    ''' <summary>
    ''' Hands the contact details and the date range to the log sender and uploads the logs on a
    ''' background thread; the sender reports progress and closes the window when done.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Repeated clicks are ignored while an upload thread is still running, so only one send
        ' runs at a time.
        If SendThread IsNot Nothing AndAlso SendThread.IsAlive Then Return
        ' A cancelled earlier attempt in btnClose_Click may have left this True, so it is reset
        ' before each send.
        LogSenderControl.CloseDialog = False
        LogSenderControl.setValues(txtName.Text, txtUsername.Text, txtInstitution.Text, txtEmail.Text, txtNotes.Text,
                                   String.Format("Diagnostic information from {0} ({1})", txtName.Text, txtInstitution.Text),
                                   dtpStartDate.Value.Date, dtpEndDate.Value.Date)
        btnSend.Enabled = False
        SendThread = New Threading.Thread(AddressOf LogSenderControl.SendLogData)
        ' A background thread does not keep the process alive once the application exits.
        SendThread.IsBackground = True
        SendThread.Start()
    End Sub

    Private Sub UploadComplete() Handles LogSenderControl.LogUploadComplete
        Me.Close()
    End Sub

    Private Sub frmSendDiagnosticInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dkSettings As NordeDorSettings = NordeDorSettings.Load()

        dtpStartDate.MaxDate = DateTime.Now.Date
        dtpEndDate.MaxDate = DateTime.Now.Date
        ' With LogRetentionDays = 30, the earliest selectable date is 30 days before today.
        dtpEndDate.MinDate = DateTime.Now.Date.Subtract(New TimeSpan(dkSettings.LogRetentionDays, 0, 0, 0))
        dtpStartDate.MinDate = DateTime.Now.Date.Subtract(New TimeSpan(dkSettings.LogRetentionDays, 0, 0, 0))

        If ServerCon.Settings.ShortName <> String.Empty Then txtInstitution.Text = ServerCon.Settings.ShortName

        If ServerCon.SignedOn Then
            If ServerCon.Settings.ShortName <> String.Empty Then txtInstitution.Text = ServerCon.Settings.ShortName
            txtUsername.Text = ServerCon.User.strUserID

            ' The first name gets a trailing space and the last name is appended, so "Ann" and
            ' "Lee" give "Ann Lee".
            If ServerCon.User.strFirstName <> String.Empty Then txtName.Text = ServerCon.User.strFirstName & " "
            If ServerCon.User.strLastName <> String.Empty Then txtName.Text &= ServerCon.User.strLastName
        End If
        Try
            ' Reading Handle makes the control's window handle exist now. Any failure is logged
            ' and does not stop the form loading.
            Dim h As IntPtr = Me.LogSenderControl.Handle
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub dtpEndDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEndDate.ValueChanged
        Try
            ' This keeps the start date from going past the end date. Any exception from the
            ' picker is only logged.
            dtpStartDate.MaxDate = dtpEndDate.Value
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If (SendThread IsNot Nothing AndAlso SendThread.IsAlive) AndAlso Not (LogSenderControl Is Nothing) Then
            Dim result = MessageBox.Show(Me, My.Resources.velravex.AreYouSureYouWantToCancelLogUpload, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If result = Windows.Forms.DialogResult.No Then Return
            LogSenderControl.CloseDialog = True
        End If
        Me.Close()
    End Sub
End Class

' Runs a single audio file upload or download in a dialog and shows its progress. The constructor
' stores the AudioFile and subscribes to its AudioEvent, and Load starts the transfer.
' audioEventCallback parses progress, completion, failure and warning events, then posts label,
' progress bar and completion updates to the form's thread with BeginInvoke. retCode and
' DialogResult tell the caller how the transfer ended, and FormClosed unsubscribes from the event.
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio
Public Class frmAudioTransfer
    ''' <summary>
    ''' Stays 0 on success; holds the FAILED event code, a nonzero GetFile result, or
    ''' ERR_AUDIO_ACTION_CANCELED, so the caller can read it after the dialog closes.
    ''' </summary>
    Public retCode As Integer = 0
    Private isUploading As Boolean
    ''' <summary>
    ''' Set only when GET_AUDIO_FILE_COMPLETE arrives; transferComplete uses it to skip the "saved"
    ''' message box on downloads.
    ''' </summary>
    Private isDownloaded As Boolean = False
    Private currentAudioFile As AudioFile
    ''' <summary>
    ''' Set by lblSpeed when a status text contains "Failed:"; the Close button then returns Abort
    ''' instead of OK.
    ''' </summary>
    Private failed As Boolean = False
    Private Delegate Sub TransferCompletedDelegate()
    Private Delegate Sub lblSpeedDelegate(ByVal lbl As Object, ByVal value As String)
    Private Delegate Sub pbStepDelegate(ByVal pb As ProgressBar, ByVal Max As Integer, ByVal stepVal As Integer)
    ''' <summary>
    ''' Selects the cancel path: AudioFile.Cancel when True, the main window's audioController
    ''' otherwise.
    ''' </summary>
    Private fromMyNordeDor As Boolean = False
    ''' <summary>
    ''' Posted through BeginInvoke, so it runs on the form's thread. Both branches return OK, and
    ''' only an upload shows a confirmation before closing.
    ''' </summary>
    Private Sub transferComplete()
        btnCancel.Enabled = False
        btnCancel.Text = My.Resources.Close
        Me.lblTransferSpeedData.Text = My.Resources.TransferComplete
        If isDownloaded = True Then

            Me.DialogResult = DialogResult.OK

            Me.Close()
        Else

            Me.DialogResult = DialogResult.OK
            MessageBox.Show(
                My.Resources.RecordedAudioSaved,
                My.Resources.NordeDor,
                MessageBoxButtons.OK,
                 MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Maximum is set before stepping. PerformStep adds Step to Value and stops at Maximum.
    ''' </summary>
    Private Sub pbStep(ByVal pb As ProgressBar, ByVal Max As Integer, ByVal stepVal As Integer)
        pb.Maximum = Max
        pb.Step = stepVal
        pb.PerformStep()
    End Sub
    ''' <summary>
    ''' lbl is late bound, so any control with a Text property works. "Reconnecting due to error:"
    ''' does not contain "Failed:", so a communication error leaves failed and the button unchanged.
    ''' </summary>
    Private Sub lblSpeed(ByVal lbl As Object, ByVal value As String)
        lbl.Text = value
        If value.Contains("Failed:") Then
            btnCancel.Text = My.Resources.Close
            failed = True
        End If
    End Sub

    Private Sub audioEventCallback(ByVal o As NordeDor.ElviLio.Controls.AudioEventData)
        Select Case o.EventType
            Case AudioEventCode.UPLOAD_AUDIO_FILE_PROGRESS
                Dim audioMsg As String = String.Empty
                Try
                    audioMsg = o.data
                    ' Expects "KBRead:elapsedMs". A missing or non-numeric field throws and falls
                    ' to the unknown-rate text.
                    Dim msg As String() = audioMsg.Split(":")
                    Dim KBRead As Integer = Convert.ToInt32(msg(0))
                    Dim elapsed As Integer = Convert.ToInt32(msg(1))
                    ' The bar's maximum becomes KBRead and it advances by 1 per event.
                    Me.pgTransfer.BeginInvoke(New pbStepDelegate(AddressOf pbStep), Me.pgTransfer, KBRead, 1)
                    ' The rate does not use KBRead: elapsed 500 gives 100 / 0.5 = 200. An elapsed
                    ' of 0 divides by a Double zero and gives an infinite value, not an exception.
                    Dim rate As Single = 100 / (elapsed / 1000)
                    rate = Math.Round(rate, 2)
                    audioMsg = String.Format(My.Resources.velravex.UploadingAudioAtKBSec, rate.ToString())

                Catch ex As System.Exception
                    audioMsg = My.Resources.velravex.UploadingAudioAtUnknownKBSec
                End Try
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblTransferSpeedData, audioMsg)


            Case AudioEventCode.UPLOAD_AUDIO_FILE_COMPLETE
                Dim audioMsg As String = String.Empty
                Try
                    ' The implicit conversion of o.data throws on non-numeric data, which selects
                    ' the fallback text.
                    Dim msTime As Integer = o.data
                    Dim ts As New TimeSpan(0, 0, 0, 0, msTime)
                    ' Example: msTime 400 gives 0.4 s, then 1.4 s after the added second, so 1
                    ' second is shown instead of 0. msTime 1500 is left as is and shows 1 second.
                    If ts.Milliseconds > 0 And ts.TotalSeconds < 1 Then
                        'Increment 1 second so remaider of 1 second to be greater
                        Dim incSecond As New TimeSpan(0, 0, 1)
                        ts = ts.Add(incSecond)
                    End If
                    audioMsg = String.Format(My.Resources.RecordedAudioSavedSuccessfully, ts.Minutes, Math.Ceiling(ts.Seconds))
                Catch ex As System.Exception
                    audioMsg = My.Resources.velravex.AudioSuccessfullySavedServer
                End Try
                ' BeginInvoke calls run in posting order, so the status text is set before
                ' transferComplete closes the form.
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblStatusUpdate, audioMsg)
                Me.BeginInvoke(New TransferCompletedDelegate(AddressOf transferComplete))

            Case AudioEventCode.GET_AUDIO_FILE_PROGRESS
                Dim audioMsg As String = String.Empty
                Try
                    audioMsg = o.data
                    ' Expects "KBTotal:KBRead:elapsedMs". Each event adds KBRead to the bar's
                    ' Value, capped at KBTotal.
                    Dim msg As String() = audioMsg.Split(":")
                    Dim KBTotal As Integer = Convert.ToInt32(msg(0))
                    Dim KBRead As Integer = Convert.ToInt32(msg(1))
                    Dim elapsed As Integer = Convert.ToInt32(msg(2))
                    Me.pgTransfer.BeginInvoke(New pbStepDelegate(AddressOf pbStep), Me.pgTransfer, KBTotal, KBRead)
                    ' Example: KBRead 50 and elapsed 2000 give 5000 / 2 = 2500.
                    Dim rate As Single = (100 * KBRead) / (elapsed / 1000)
                    rate = Math.Round(rate, 2)
                    audioMsg = String.Format(My.Resources.velravex.DownloadAudioAtKBSec, rate.ToString())
                Catch ex As System.Exception
                    audioMsg = My.Resources.velravex.DownloadAudioAtUnknownKBSec
                End Try
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblTransferSpeedData, audioMsg)
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblTransferSpeedData, audioMsg)
            Case AudioEventCode.GET_AUDIO_FILE_COMPLETE
                Dim audioMsg As String = String.Empty
                Try
                    Dim msTime As Integer = o.data
                    Dim ts As New TimeSpan(0, 0, 0, 0, msTime)
                    ' No rounding is applied: 61500 ms gives 1 minute 1 second, and any hours are
                    ' dropped from Minutes.
                    audioMsg = String.Format(My.Resources.velravex.AudioSuccessfullyRetrievedServerElapsedTime, ts.Minutes.ToString(), ts.Seconds.ToString())
                Catch ex As System.Exception
                    audioMsg = My.Resources.velravex.AudioSuccessfullyRetrievedServer
                End Try
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblStatusUpdate, audioMsg)
                ' Set before transferComplete is posted, so that call takes the branch that closes
                ' without a message box.
                isDownloaded = True
                Me.BeginInvoke(New TransferCompletedDelegate(AddressOf transferComplete))
            Case AudioEventCode.FAILED
                ' The message box is shown directly from the callback, not posted. Only a
                ' communication error gets the "Reconnecting" status, which does not mark the
                ' transfer failed.
                retCode = CInt(o.data)
                Dim err As String = ""
                If retCode = Common.Errors.ERR_NORDEDOR_AUDIOFILE_DOES_NOT_EXIST Then
                    MessageBox.Show(Common.Errors.getMessage(retCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    err = "Failed: " & retCode.ToString()
                ElseIf Common.Errors.IsCommunicationError(retCode) Then
                    MessageBox.Show(Common.Errors.getMessage(retCode), My.Resources.velravex.CommunicationError, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    err = "Reconnecting due to error: " & retCode.ToString()
                Else
                    MessageBox.Show(Common.Errors.getMessage(retCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    err = "Failed: " & retCode.ToString()
                End If
                Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblStatusUpdate, err)
            Case AudioEventCode.WARNING
                ' Expects "code:text". Only the text up to the next colon is logged, and the
                ' status "Failed: code" sets failed.
                Dim message As String = CStr(o.data)
                Dim strArr As String() = message.Split(":")
                Dim code As Integer = Convert.ToInt32(strArr(0))
                Dim text As String = strArr(1)
                Dim err As String = "Failed: " & code.ToString()
                Common.Log.WriteError(code, text)
                ' BeginInvoke throws if the form has no window handle; that exception is logged
                ' rather than raised.
                Try
                    Me.BeginInvoke(New lblSpeedDelegate(AddressOf lblSpeed), Me.lblStatusUpdate, err)
                Catch ex As Exception
                    Common.Log.WriteException(ex)
                End Try

        End Select

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' After a failure or completion the button shows the Close resource, so only a running
        ' transfer reaches the confirmation.
        If btnCancel.Text = "Cancel" Then
            ' This local shadows the form's DialogResult property, so the form's result below is
            ' written with Me and the enum with its full namespace.
            Dim DialogResult As New DialogResult
            DialogResult = DialogResult.None
            DialogResult = MessageBox.Show(
            Me,
             My.Resources.velravex.ThisWillCancelAudioTranfer,
             My.Resources.NordeDor,
             MessageBoxButtons.YesNo,
             MessageBoxIcon.Warning,
             MessageBoxDefaultButton.Button2)

            If DialogResult = System.Windows.Forms.DialogResult.Yes Then
                ' Unsubscribing first stops further events from posting updates to a form that is
                ' closing.
                RemoveHandler Me.currentAudioFile.AudioEvent, AddressOf Me.audioEventCallback
                If Not Me.fromMyNordeDor Then
                    mdiNORDEDOR.Instance.audioController.CancelTransfer()
                Else
                    currentAudioFile.Cancel()
                End If
                retCode = Common.Errors.ERR_AUDIO_ACTION_CANCELED
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                ' A Cancel result would close the modal dialog, so it is reset to None when the
                ' user declines.
                If (Me.DialogResult = System.Windows.Forms.DialogResult.Cancel) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                End If
            End If
        Else
            If failed = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The fields are set before InitializeComponent, and the subscription comes after it, so the
    ''' controls exist before any event can arrive.
    ''' </summary>
    Sub New(ByRef af As AudioFile, ByVal isUpload As Boolean, Optional ByVal isFromMyNordeDor As Boolean = False)
        currentAudioFile = af
        isUploading = isUpload
        fromMyNordeDor = isFromMyNordeDor
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler af.AudioEvent, AddressOf audioEventCallback

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmAudioTransfer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If isUploading Then
            Me.Text = My.Resources.SavingRecordedAudioToServer
            ' The upload's return value is not checked; its outcome arrives only through
            ' AudioEvent.
            currentAudioFile.UploadFile()

        Else
            Me.Text = My.Resources.velravex.RetrievingRecordedAudioFromNordeDorServer
            lblStatusUpdate.Text = My.Resources.velravex.AudioDownloadStarted
            Dim result As Integer = currentAudioFile.GetFile()
            ' A nonzero result from GetFile means the download did not start. The dialog closes
            ' with Abort, and that code stays in retCode.
            If result <> 0 Then
                'failed
                retCode = result
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                MessageBox.Show(Common.Errors.getMessage(retCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If

        End If
    End Sub

    Private Sub frmAudioTransfer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' This also runs after a cancel that already removed the handler.
        RemoveHandler Me.currentAudioFile.AudioEvent, AddressOf Me.audioEventCallback
    End Sub
End Class

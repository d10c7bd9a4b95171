' Provides a form for uploading and downloading audio files by GUID and for recording from a
' capture device. The upload and download handlers each build a new AudioFile in the shared af
' field and subscribe audioEventCallback to its AudioEvent. That callback decodes each event's
' payload and updates the progress bar and status label through Invoke and the two delegates.
' Recording goes through audioController, which only exists after the Load handler runs, so the
' Start, Pause, Stop and Cancel buttons depend on Load having happened first.
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls
Public Class frmAudio
    ''' <summary>
    ''' Matches pbStep's signature so that Invoke can run it on the thread that owns the progress
    ''' bar.
    ''' </summary>
    Private Delegate Sub pbStepDelegate(ByVal pb As ProgressBar, Max As Integer, stepVal As Integer)
    ''' <summary>
    ''' Matches lblSpeed's signature so that the status label text can be set through Invoke.
    ''' </summary>
    Private Delegate Sub lblSpeedDelegate(ByVal lbl As ToolStripLabel, value As String)
    ''' <summary>
    ''' Each upload or download replaces this with a new AudioFile and attaches the callback to the
    ''' new instance.
    ''' </summary>
    Dim af As AudioFile
    Public Sub New(filename As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private WithEvents audioController As audioManager

    ''' <summary>
    ''' Sets Maximum before stepping so that PerformStep, which never moves past Maximum, uses the
    ''' bound from the same event.
    ''' </summary>
    Private Sub pbStep(ByVal pb As ProgressBar, Max As Integer, stepVal As Integer)
        pb.Maximum = Max
        pb.Step = stepVal
        pb.PerformStep()
    End Sub

    Private Sub lblSpeed(ByVal lbl As ToolStripLabel, value As String)
        lbl.Text = value
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim filedialog As New OpenFileDialog()
        filedialog.Filter = My.Resources.velravex.WindowsMediaAudioType
        filedialog.ShowDialog()
        TextBox1.Text = filedialog.FileName

    End Sub

    ''' <summary>
    ''' The new GUID names the uploaded file and is shown in txtGuid so the same value can be given
    ''' to Download later.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btnUpload.Click
        Dim guid As Guid = Guid.NewGuid()
        af = New AudioFile(TextBox1.Text, 100, "Windows Media Audio 9.2", 20, 16, ServerCon.SessionX.ClassID, guid)
        txtGuid.Text = guid.ToString
        pgTransfer.Value = 0

        ' The upload only starts when the AudioFile reports that the file exists.
        If af.DoesExist Then
            af.UploadFile()

        End If
        AddHandler af.AudioEvent, AddressOf Me.audioEventCallback

    End Sub

    Private Sub btnDownload_Click(sender As System.Object, e As System.EventArgs) Handles btnDownload.Click
        ' Text that is not a valid GUID names no audio file, so it gets that error.
        Dim guid As Guid
        If Not Guid.TryParse(txtGuid.Text, guid) Then
            MessageBox.Show(Me, Errors.getMessage(Errors.ERR_NORDEDOR_AUDIOFILE_DOES_NOT_EXIST), My.Resources.velravex.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' The download path identifies the file by GUID alone, unlike the upload path, which also
        ' passes the path, format and session values.
        af = New AudioFile(guid)
        af.numNuggetsRequested = NumericUpDown1.Value
        AddHandler af.AudioEvent, AddressOf Me.audioEventCallback

        ' A transfer is requested only when the file does not already exist, and a nonzero return
        ' code is reported as an error.
        If Not af.DoesExist Then
            pgTransfer.Value = 0
            Dim code As Integer = 0
            code = af.GetFile
            If code <> 0 Then
                MessageBox.Show(Me, Errors.getMessage(code), My.Resources.velravex.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub


    Private Sub audioEventCallback(o As AudioEventData)
        Dim msg As String
        Dim speed As Single
        Dim splitFull() As String
        Dim transferSpeed() As String
        Dim current As Integer
        Dim toUpdate As Integer
        Dim value As Integer
        Dim errCode As Integer
        Dim errMsg As String
        Dim saveErrorMsg As String
        ' Progress payloads are colon-separated integer strings, and completion payloads are
        ' elapsed milliseconds.
        Select Case o.EventType
            Case AudioEventCode.UploadFileProgress
                msg = CType(o.data, String)
                Dim myStringSeparators As Char() = {":"c}
                splitFull = msg.Split(myStringSeparators)
                ' The first field becomes the bar's Maximum and each event steps it by 1, so the
                ' bar advances one unit per event.
                current = Convert.ToInt32(splitFull(0))
                value = Convert.ToInt32(splitFull(1))

                pgTransfer.Invoke(New pbStepDelegate(AddressOf pbStep), pgTransfer, current, 1)
                ' Each step counts as 100 units in value milliseconds. For example, a value of 500
                ' gives 100 / 0.5 = 200.
                speed = 100 / (value / 1000)
                speed = Math.Round(speed, 2)
                msg = String.Format(My.Resources.velravex.UploadingAudioAtKBSec, speed.ToString)
                Me.Invoke(New lblSpeedDelegate(AddressOf lblSpeed), lblStatusUpdate, msg)


            Case AudioEventCode.UploadFileComplete
                value = CType(o.data, Int32)
                Dim elapsed As TimeSpan
                ' Milliseconds times 10000 gives ticks, multiplied as Long so long transfers do not
                ' overflow; e.g. 90000 ms is 1 min 30 s. Whole minutes include the hours, so
                ' 3723000 ms shows 62 min 3 s.
                elapsed = New TimeSpan(value * 10000L)
                msg = String.Format(My.Resources.velravex.UploadAudioCompleteElapsedTime, Math.Floor(elapsed.TotalMinutes).ToString, elapsed.Seconds.ToString)

                Me.Invoke(New lblSpeedDelegate(AddressOf lblSpeed), lblStatusUpdate, msg)

            Case AudioEventCode.DownloadFileProgress

                msg = CType(o.data, String)
                Dim myStringSeparators As Char() = {":"c}
                transferSpeed = msg.Split(myStringSeparators)
                ' The fields are the bar Maximum, the step size and the elapsed milliseconds.
                toUpdate = Convert.ToInt32(transferSpeed(0))
                current = Convert.ToInt32(transferSpeed(1))
                value = Convert.ToInt32(transferSpeed(2))
                pgTransfer.Invoke(New pbStepDelegate(AddressOf pbStep), pgTransfer, toUpdate, current)
                ' For example, current 3 and value 1500 give 300 / 1.5 = 200.
                speed = 100 * current / (value / 1000)
                speed = Math.Round(speed, 2)
                msg = String.Format(My.Resources.velravex.DownloadAudioAtKBSec, speed.ToString)
                Me.Invoke(New lblSpeedDelegate(AddressOf lblSpeed), lblStatusUpdate, msg)

            Case AudioEventCode.DownloadFileComplete

                value = CType(o.data, Int32)
                Dim elapsed As TimeSpan
                ' Uses the same Long tick conversion and minute formatting as the upload-complete
                ' case.
                elapsed = New TimeSpan(value * 10000L)
                msg = String.Format(My.Resources.velravex.DownloadAudioCompleteElapsedTime, Math.Floor(elapsed.TotalMinutes).ToString, elapsed.Seconds.ToString)
                Me.Invoke(New lblSpeedDelegate(AddressOf lblSpeed), lblStatusUpdate, msg)
            Case AudioEventCode.FileTransferError
                errCode = CType(o.data, Int32)
                ' Chooses the dialog caption by error kind, using a separate caption for
                ' communication errors. The status label then shows the numeric code.
                If errCode = Errors.ERR_NORDEDOR_AUDIOFILE_DOES_NOT_EXIST Then
                    MessageBox.Show(NordeDor.Common.Errors.getMessage(errCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)

                ElseIf NordeDor.Common.Errors.IsCommunicationError(errCode) Then
                    MessageBox.Show(NordeDor.Common.Errors.getMessage(errCode), My.Resources.velravex.CommunicationError, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(NordeDor.Common.Errors.getMessage(errCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                msg = String.Format("{0}: {1}", My.Resources.ErrorMsg, errCode.ToString)
                Me.Invoke(New lblSpeedDelegate(AddressOf lblSpeed), lblStatusUpdate, msg)
            Case AudioEventCode.SaveError
                msg = CType(o.data, String)
                Dim myStringSeparators As Char() = {":"c}
                ' The payload is code:message. Only the text before any second colon ends up in
                ' errMsg, because later pieces are ignored.
                Dim transferCode() As String = msg.Split(myStringSeparators)
                Dim code As Integer = Convert.ToInt32(transferCode(0))
                errMsg = transferCode(1)
                saveErrorMsg = String.Format("{0}: {1}", My.Resources.ErrorMsg, code.ToString)
                Log.WriteError(code, errMsg)
        End Select

    End Sub

    Private Sub frmAudio_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Any exception from CancelTransfer is shown as text, and the form closes either way.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            audioController.CancelTransfer()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        Me.Close()
    End Sub

    Private Sub frmAudio_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Creating the controller here, rather than in the constructor, means the recording
        ' buttons need Load to have run.
        audioController = New audioManager
        Dim sources As List(Of String) = NordeDor.Audio.AudioCapture.RecordingDevices
        For Each source In sources
            ListBox1.Items.Add(source)
        Next
    End Sub

    Private Sub btnStart_Click(sender As System.Object, e As System.EventArgs) Handles btnStart.Click
        audioController.StartRecording(CStr(ListBox1.SelectedItem))
    End Sub

    Private Sub btnPause_Click(sender As System.Object, e As System.EventArgs) Handles btnPause.Click
        ' Each click flips the Mute flag, so the same button both pauses and resumes.
        audioController.Mute = Not audioController.Mute
    End Sub

    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        ' Resets the bar before committing so that later progress starts from zero.
        pgTransfer.Value = 0
        audioController.CommitRecording()
    End Sub


    End Class

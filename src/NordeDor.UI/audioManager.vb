' Handles audio recording and playback for a session. For recording, the parameterless constructor
' creates an AudioCapture, and StartRecording starts it under a fresh ID, shows the VU meter in
' 32-bit processes, sends a StartAudio(True) command and shifts audioStartTime back by the encoder
' warm-up. CommitRecording then stops the encoder, builds an AudioFile, sends StartAudio(False),
' ends object syncing and shows the upload dialog. For playback, the Guid constructor,
' RetrieveAudio or PlayAudio set up a WindowsMediaPlayer on the file, and Pause, Stop, Seek and
' Resume act on it. Most methods log exceptions and do not rethrow.
Imports System.IO
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Audio
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.Common

Public Class audioManager
  ''' <summary>
  ''' Used only for recording; it is created by the parameterless constructor, or later by
  ''' StartRecording if that constructor failed.
  ''' </summary>
  Dim encoder As AudioCapture
  ''' <summary>
  ''' Replaced by each RetrieveAudio, PlayAudio and CommitRecording call; ResumeAudio and
  ''' CancelTransfer act on whichever file was set last.
  ''' </summary>
  Dim WithEvents audioFile As AudioFile
  Dim wmpPlayer As WMPLib.WindowsMediaPlayer
  Dim audioID As Guid
  ''' <summary>
  ''' Time from just before encoder.Start to just after the VU meter starts; StartRecording
  ''' subtracts it from audioStartTime.
  ''' </summary>
  Dim encoderWrmUpTime As TimeSpan
  Dim m_isRecording As Boolean = False
  ''' <summary>
  ''' Remembered so the Mute setter can restart the VU meter on the same device.
  ''' </summary>
  Dim currentRecordingDevice As String = "Default_Audio_Device"
  Dim m_FirstSeekErrorHandled As Boolean = False
  Dim lastSeekAudioError As Integer = 0
  ''' <summary>
  ''' Once False, SeekAudio does nothing for the rest of this instance's life, because the only
  ''' reset to True sits inside the canPlay check.
  ''' </summary>
  Dim canPlay As Boolean = True
  Public Event NoAudioDevice()
  Public Shared sharedException As System.Exception

  Public ReadOnly Property isRecording As Boolean
    Get
      Return m_isRecording
    End Get
  End Property

  ''' <summary>
  ''' This is a shared function that attempts to create a audio file to determine if the current platform
  ''' supports the audio recording files.
  ''' </summary>
  ''' <returns>0 if recording is supported, otherwise the DLM code of the reason it is not supported.</returns>
  ''' <remarks></remarks>
  Public Shared Function SupportsRecording() As Integer
    Dim result As Integer = 0

    Try
      Dim testEncodeFile As EncodeFile

      ' The probe builds a throwaway EncodeFile; a failure is reported through Success and ex
      ' rather than as an exception.
      testEncodeFile = New EncodeFile(Guid.NewGuid())

      If testEncodeFile.Success = False Then
        If testEncodeFile.ex.Message.Contains("80040154") Then
          result = 900000316    'NO Media Encoder MP3 Codec
        Else
          result = 900000317    'Encountered an unexpected problem encoding
        End If
      End If
      testEncodeFile.Stop()

      Dim devices As List(Of String)

      devices = AudioCapture.RecordingDevices()

      ' This check runs after the codec check and overwrites its code, so a missing codec and no
      ' devices together return 900000318.
      If devices.Count = 0 Then
        result = 900000318    'No recording device found
      End If

    Catch ex As Exception
      Log.WriteException(ex)
      result = 900000317      'Encountered an unexpected problem encoding

    End Try

    Return result
  End Function

  Public Sub New()
    Try
      audioID = Guid.NewGuid()
      ' If this throws, encoder stays Nothing and StartRecording creates it later.
      encoder = New AudioCapture(audioID)
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Sub New(ByVal aid As Guid)
    Try
      audioID = aid
      audioFile = New AudioFile(audioID)
      ' The player is created only when the file is already on disk. It is stopped and rewound, so
      ' it is loaded but silent; otherwise wmpPlayer stays Nothing until RetrieveAudio or
      ' PlayAudio.
      If audioFile.DoesExist Then
        wmpPlayer = New WMPLib.WindowsMediaPlayerClass()
        wmpPlayer.URL = audioFile.FileName
        wmpPlayer.controls.stop()
        wmpPlayer.controls.currentPosition = 0.0
      End If
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Function trackPosition() As Double
    Try
      Dim current As Double = wmpPlayer.controls.currentPosition
      ' A position past the reported length reads as 0.0.
      If current > trackLength() Then
        current = 0.0
      End If

      Return current
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Function

  Public Function trackLength() As Double
    Try
      Dim duration As Double = wmpPlayer.controls.currentItem.duration

      ' The length is at least 1.0; for example, a duration of 0 before the media has loaded reads
      ' as 1.0.
      If duration < 1 Then
        duration = 1.0
      End If

      Return duration
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Function

  Public Function audioFileInTempFldr() As Boolean
    Try
      Return audioFile.DoesExist
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Reuses the existing encoder under its current ID and sends nothing to the session; the
  ''' encoder's own code is returned, and 0 marks a start.
  ''' </summary>
  Public Function startTestRecording(ByVal recordingDevice As String) As Integer
    Dim retVal As Integer = 0
    currentRecordingDevice = recordingDevice
    Try
      retVal = encoder.Start(recordingDevice)
      If retVal = 0 Then
        m_isRecording = True
      End If
    Catch ex As Exception
      Log.WriteException(ex)

    End Try
    Return retVal
  End Function

  Public Function StartRecording(Optional ByVal recordingDevice As String = "Default_Audio_Device") As Integer
    Dim retVal As Integer = 0
    currentRecordingDevice = recordingDevice

    Try
      ' Each recording gets a new ID, even when the encoder is reused; StopRecording returns this
      ' ID.
      audioID = Guid.NewGuid()

      If encoder Is Nothing Then
        encoder = New AudioCapture(audioID)
      Else
        encoder.AudioID = audioID
      End If
    Catch ex As Exception
      Log.WriteException(ex)
    End Try

    Try
      If Not encoder Is Nothing Then
        Dim beforeRecordStartTime As DateTime
        Dim finishedRecordStartTime As DateTime

        beforeRecordStartTime = DateTime.Now
        retVal = encoder.Start(recordingDevice)

        If retVal = 0 Then


          If IntPtr.Size <> 8 Then
            'only show the magic little vu meter if this is 32 bit
            mdiNORDEDOR.Instance.vuMeterContainer.Visible = True
            mdiNORDEDOR.Instance.statusvuMeter.Start(recordingDevice)
          End If
          m_isRecording = True

          finishedRecordStartTime = DateTime.Now

          Dim myAudioEvent As New StartAudio(True, audioID)
          Dim dur As String = ""

          ' dur is read after SessionGetDuration and sent as the event's intoSessionString.
          ServerCon.SessionX.SessionGetDuration(dur)

          ' Syncing is keyed by this event's UniqueID; StopSyncingObjects in CommitRecording ends
          ' it.
          ServerCon.SessionDoc.Inboxes.StartSyncingObjects(myAudioEvent.UniqueID)
          ServerCon.SessionDoc.Inboxes.dScroll.useTheModeratorTime = False
          myAudioEvent.intoSessionString = dur
          ServerCon.SessionDoc.transmitCmd(myAudioEvent)

          encoderWrmUpTime = finishedRecordStartTime.Subtract(beforeRecordStartTime)

          ' Moves the start time earlier by the warm-up; for example, if Start and the meter took
          ' 0.4 s, audioStartTime moves back 0.4 s.
          ServerCon.SessionDoc.Inboxes.dScroll.audioStartTime = ServerCon.SessionDoc.Inboxes.dScroll.audioStartTime.Subtract(encoderWrmUpTime)

          ' A PageNav to page 1 is added to the active page as each recording starts, and again
          ' when it is committed.
          Dim aNav As New PageNav(Guid.NewGuid, ServerCon.SessionDoc.Inboxes.dScroll.Book.GetPages(1).UniqueID, 1)
          ServerCon.SessionDoc.Inboxes.dScroll.addObject(aNav, ServerCon.SessionDoc.Inboxes.dScroll.activePage)
        End If
      End If

    Catch ex As Exception
      ' Any exception in this block returns this code, even after encoder.Start succeeded and the
      ' session was notified.
      retVal = 900000317
      Log.WriteException(ex)
    End Try

    Return retVal
  End Function

  Public Property Mute As Boolean
    Get
      Return encoder.Mute
    End Get
    Set(ByVal value As Boolean)
      ' The setter acts only when the pointer size is 4, so in a 64-bit process setting Mute
      ' changes nothing.
      If IntPtr.Size <> 4 Then
        Exit Property
      End If
      If encoder.Mute <> value Then
        encoder.Mute = value
        If value = True Then
          mdiNORDEDOR.Instance.statusvuMeter.Stop()
        Else
          mdiNORDEDOR.Instance.statusvuMeter.Start(currentRecordingDevice)
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Stops the capture without building an AudioFile or telling the session; the caller gets the
  ''' recording's ID.
  ''' </summary>
  Public Function StopRecording() As System.Guid
    Try
      m_isRecording = False
      encoder.Stop()

      If IntPtr.Size <> 8 Then
        mdiNORDEDOR.Instance.vuMeterContainer.Visible = False
        mdiNORDEDOR.Instance.statusvuMeter.Stop()
      End If

    Catch ex As Exception
      Log.WriteException(ex)
    End Try
    Return audioID
  End Function

  Public Function CommitRecording() As System.Windows.Forms.DialogResult

    Dim result As System.Windows.Forms.DialogResult

    Try
      If IntPtr.Size <> 8 Then
        mdiNORDEDOR.Instance.vuMeterContainer.Visible = False
        mdiNORDEDOR.Instance.statusvuMeter.Stop()
      End If

      m_isRecording = False
      ' The encoder is stopped before AudioFile is built from encoder.FileName.
      encoder.Stop()
      audioFile = New AudioFile(encoder.FileName, 100, "Windows Media Audio 9.2", 20, 16, ServerCon.SessionX.ClassID, audioID)

      If audioFile.DoesExist Then
        Dim aNav As New PageNav(Guid.NewGuid, ServerCon.SessionDoc.Inboxes.dScroll.Book.GetPages(1).UniqueID, 1)
        ServerCon.SessionDoc.Inboxes.dScroll.addObject(aNav, ServerCon.SessionDoc.Inboxes.dScroll.activePage)

        Dim myAudioEvent As New StartAudio(False, audioID)
        ' The elapsed time is measured from audioStartTime, which StartRecording already moved
        ' back by the warm-up.
        myAudioEvent.intoSessionString = DateTime.Now.Subtract(ServerCon.SessionDoc.Inboxes.dScroll.audioStartTime).ToString

        ServerCon.SessionDoc.transmitCmd(myAudioEvent)
        ServerCon.SessionDoc.Inboxes.StopSyncingObjects()

        Dim uploadForm As New frmAudioTransfer(audioFile, True, False)
        result = uploadForm.ShowDialog
        ' The mute button is unchecked whatever the upload dialog returned.
        mdiNORDEDOR.Instance.bMuteAudio.Checked = False

      Else
        MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.rallevel.UploadFileDoesNotExist, My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK)
      End If


    Catch ex As Exception
      Log.WriteException(ex)
    End Try

    ' If an exception occurs before the dialog, result keeps its default value of 0, which is
    ' DialogResult.None.
    Return result
  End Function

  Public Function RetrieveAudio(ByVal aid As Guid) As Integer
    Dim retVal As Integer = 0
    Dim result = DialogResult.Cancel
    Try
      audioFile = New AudioFile(aid)

      ' A download dialog runs only when the file is missing; if the file already exists, no
      ' player is created here and 0 is returned.
      If audioFile.DoesExist = False Then
        Dim downloadForm As New frmAudioTransfer(audioFile, False, False)
        downloadForm.Owner = mdiNORDEDOR.Instance
        result = downloadForm.ShowDialog
        If result <> DialogResult.OK Then
          ' A non-OK dialog returns the form's retCode, and no player is created.
          retVal = downloadForm.retCode
        Else
          wmpPlayer = New WMPLib.WindowsMediaPlayerClass()
          wmpPlayer.URL = audioFile.FileName
          wmpPlayer.controls.stop()
        End If
      End If


    Catch ex As Exception
      Log.WriteException(ex)
    End Try
    Return retVal
  End Function

  Public Sub PlayAudio(ByVal aid As Guid)
    Dim retVal As Integer = 0
    Try
      audioFile = New AudioFile(aid)
      If audioFile.DoesExist = False Then
        ' GetFile fetches the file directly without a dialog; a non-zero code skips playback.
        retVal = audioFile.GetFile()
      End If

      If retVal = 0 Then
        ' Resetting the last error lets the same seek error show its message again for this new
        ' file.
        lastSeekAudioError = 0
        ' The old player is stopped before it is replaced, so two players never sound at once.
        If wmpPlayer IsNot Nothing Then wmpPlayer.controls.stop()
        wmpPlayer = New WMPLib.WindowsMediaPlayerClass()
        wmpPlayer.URL = audioFile.FileName
        wmpPlayer.controls.play()
      End If

    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Sub PauseAudio()
    Try
      wmpPlayer.controls.pause()

    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Sub StopAudio()
    Try
      wmpPlayer.controls.stop()

    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Sub SeekAudio(ByVal skTime As Double)
    Try
      If canPlay = True Then
        wmpPlayer.controls.currentPosition = skTime
        ' The player's error queue is checked after each seek. The first occurrence of the one
        ' listed code is ignored once; any other error sets the flag as well, so from then on even
        ' that code is reported.
        If wmpPlayer.Error.errorCount > 0 Then
          If m_FirstSeekErrorHandled = False And wmpPlayer.Error(0).errorCode = -1072885353 Then
            'This error happens the first time triggering audio movement. We are skipping this sporadic error
            Log.WriteError("Silently ignoring wmpPlayer message in SeekAudio.  Error number:" + wmpPlayer.Error(0).errorCode.ToString("X") + ":" + wmpPlayer.Error(0).errorDescription)
            wmpPlayer.Error.clearErrorQueue()
            m_FirstSeekErrorHandled = True
          Else
            m_FirstSeekErrorHandled = True
            Log.WriteError("Error in SeekAudio:" + wmpPlayer.Error(0).errorCode.ToString("X") + ":" + wmpPlayer.Error(0).errorDescription)
            ' An error code equal to the previous one is only logged, so repeated seeks do not
            ' show the same message box again.
            If wmpPlayer.Error(0).errorCode <> lastSeekAudioError Then
              lastSeekAudioError = wmpPlayer.Error(0).errorCode
              ' This code disables further seeks by setting canPlay to False, raises NoAudioDevice
              ' and adds the device-setup hint to the message.
              If wmpPlayer.Error(0).errorCode = -1072885318 Then
                canPlay = False
                RaiseEvent NoAudioDevice()
                System.Windows.Forms.MessageBox.Show(wmpPlayer.Error(0).errorDescription & System.Environment.NewLine & System.Environment.NewLine & My.Resources.rallevel.SoundDeviceSetup, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
              Else
                System.Windows.Forms.MessageBox.Show(wmpPlayer.Error(0).errorDescription, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
              End If
            Else
              Log.WriteError("Silently ignoring wmpPlayer message in SeekAudio.  Error number:" + wmpPlayer.Error(0).errorCode.ToString("X") + ":" + wmpPlayer.Error(0).errorDescription)
            End If
            ' The queue is cleared so the next seek sees only new errors.
            wmpPlayer.Error.clearErrorQueue()
          End If
        Else
          ' A clean seek clears lastSeekAudioError, so a later repeat of an old error is shown
          ' again.
          canPlay = True
          lastSeekAudioError = 0
        End If
      End If
    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Sub ResumeAudio()
    Try
      ' If no player exists yet, for example after RetrieveAudio found the file already on disk,
      ' one is built from audioFile.
      If wmpPlayer Is Nothing Then
        wmpPlayer = New WMPLib.WindowsMediaPlayerClass()
        wmpPlayer.URL = audioFile.FileName
        wmpPlayer.controls.play()
      Else
        wmpPlayer.controls.play()
      End If

    Catch ex As Exception
      Log.WriteException(ex)
    End Try
  End Sub

  Public Function playerStatus() As String
    Try
      If Not wmpPlayer Is Nothing Then
        ' Only four states are mapped; any other, such as buffering, returns an empty string.
        Select Case wmpPlayer.playState
          Case WMPLib.WMPPlayState.wmppsPaused
            Return "Paused"
          Case WMPLib.WMPPlayState.wmppsPlaying
            Return "Playing"
          Case WMPLib.WMPPlayState.wmppsStopped
            Return "Stopped"
          Case WMPLib.WMPPlayState.wmppsReady
            Return "Ready"
          Case Else
            Return ""
        End Select
      Else
        Return ""
      End If
    Catch ex As Exception
      Log.WriteException(ex)
      Return ""
    End Try
  End Function

  Public Function CancelTransfer() As Integer
    ' No value is assigned, so the function returns 0.
    audioFile.Cancel()
  End Function

End Class

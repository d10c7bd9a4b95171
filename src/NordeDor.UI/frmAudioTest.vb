' Walks the user through a stepped audio test: choose a device, record a clip while the VU meter
' runs, then play it back. currentStep and the panel brought to the front track which step is
' showing; Next moves forward and Start Over returns to step zero. All recording and playback go
' through the shared audioController on mdiNORDEDOR.Instance, which Load creates if it is missing.
' Closing the form or starting over replaces that controller with a new audioManager. The device
' chosen on step one stays in the public device field for the calling form to read.
Imports System.Windows.Forms
Imports NordeDor.Audio

Public Class frmAudioTest
    ''' <summary>
    ''' Runs from 0 to 3, one value per step panel.
    ''' </summary>
    Dim currentStep As Integer = 0
    Public device As String = My.Resources.DefaultAudioDevice
    ''' <summary>
    ''' Set from StopRecording on step two and later handed to PlayAudio.
    ''' </summary>
    Dim audioID As Guid

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' Step 0 saves the chosen device and keeps Next disabled until a recording starts, step 1
        ' stops the recording and keeps its id, and step 2 shows the last panel; at step 3 no case
        ' matches, so Next does nothing.
        Select Case currentStep
            Case 0
                device = cbDevices.SelectedItem
                pnlStep2.BringToFront()
                currentStep += 1
                GroupBox1.Text = My.Resources.welleto.StepTwo
                btnNext.Enabled = False
            Case 1
                btnStart.Enabled = True
                VuMeter1.Stop()
                audioID = mdiNORDEDOR.Instance.audioController.StopRecording()
                mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.welleto.RecordingStopped)
                pnlStep3.BringToFront()
                currentStep += 1
                GroupBox1.Text = My.Resources.welleto.StepThree
            Case 2
                pnlStep4.BringToFront()
                currentStep += 1
                GroupBox1.Text = My.Resources.welleto.StepFour
                btnNext.Enabled = False
        End Select
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' A nonzero result is an error code that is turned into a message; on success Next becomes
        ' the way to stop recording.
        Dim retVal As Integer = mdiNORDEDOR.Instance.audioController.startTestRecording(device)
        If retVal <> 0 Then
            MessageBox.Show(NordeDor.Common.Errors.getMessage(retVal))
            btnStart.Enabled = True
            btnNext.Enabled = False
        Else
            mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.welleto.RecordingStarted)
            VuMeter1.Start(device)
            btnStart.Enabled = False
            btnNext.Enabled = True
        End If

    End Sub

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Beep()
    End Sub

    Private Sub frmAudioTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        VuMeter1.Stop()
        ' A recording is still running if the form closes during step two, so it is stopped before
        ' playback is halted and the controller replaced.
        If mdiNORDEDOR.Instance.audioController.isRecording Then
            mdiNORDEDOR.Instance.audioController.StopRecording()
        End If
        mdiNORDEDOR.Instance.audioController.StopAudio()
        mdiNORDEDOR.Instance.audioController = New audioManager
    End Sub

    Private Sub frmAudioTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If mdiNORDEDOR.Instance.audioController Is Nothing Then
            mdiNORDEDOR.Instance.audioController = New audioManager
        End If
        Dim retVal As Integer = audioManager.SupportsRecording()
        ' If recording is unsupported, the form reports why and closes before any device is
        ' listed.
        If retVal <> ErrorTypes.Success Then
            MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(retVal), My.Resources.NordeDor, MessageBoxButtons.OK)
            Close()
            Exit Sub
        End If
        Dim l As List(Of String) = AudioCapture.RecordingDevices
        For Each device As String In l
            cbDevices.Items.Add(device)
            ' Preselects the device passed in by the caller; if that name is not listed, nothing
            ' is selected.
            If device = Me.device Then
                cbDevices.SelectedItem = device
            End If
        Next
        ' If it is 64 bit - disable the VU meter
        If IntPtr.Size = 8 Then
            VuMeter1.Visible = False
        End If

        pnlStep1.BringToFront()
    End Sub

    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        mdiNORDEDOR.Instance.audioController.PlayAudio(audioID)
    End Sub

    Private Sub btnConfigure_Click(sender As Object, e As EventArgs) Handles btnConfigure.Click
        ' Opens the Windows Sound control panel so the user can adjust devices outside the
        ' application.
        Process.Start("mmsys.cpl")
    End Sub

    Private Sub btnStartOver_Click(sender As Object, e As EventArgs) Handles btnStartOver.Click
        GroupBox1.Text = My.Resources.welleto.StepOne
        pnlStep1.BringToFront()
        currentStep = 0
        btnNext.Enabled = True
        ' Discards the current controller along with its playback state, so the next recording
        ' starts from a fresh audioManager.
        mdiNORDEDOR.Instance.audioController.StopAudio()
        mdiNORDEDOR.Instance.audioController = New audioManager
    End Sub
End Class

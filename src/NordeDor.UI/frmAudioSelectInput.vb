' Lets the user pick an audio input device and hands the choice back to the caller through the
' public recordingDevice field when Start is pressed. Loading makes sure the shared audio
' controller on mdiNORDEDOR.Instance exists before the recording devices are listed. The test
' button opens frmAudioTest, seeded with the current pick, and afterwards reselects whatever
' device that form ended on.
Imports System.Windows.Forms
Imports NordeDor.Audio

Public Class frmAudioSelectInput

    Public recordingDevice As String = My.Resources.DefaultAudioDevice

    Private Sub frmAudioSelectInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If mdiNORDEDOR.Instance.audioController Is Nothing Then
            mdiNORDEDOR.Instance.audioController = New audioManager
        End If
        Dim l As List(Of String) = AudioCapture.RecordingDevices()
        For Each device As String In l
            cbItems.Items.Add(device)
        Next
        ' With exactly two entries where the first is the default-device entry, the second is the
        ' only specific device, so it is preselected; in every other case the first entry is
        ' chosen.
        If cbItems.Items.Count = 2 AndAlso cbItems.Items(0) = My.Resources.DefaultAudioDevice Then
            cbItems.SelectedIndex = 1
        Else
            cbItems.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

        ' Picking the none-as-default entry only shows a warning, and DialogResult stays unset, so
        ' the dialog remains open.
        If cbItems.SelectedItem <> My.Resources.velravex.NoneAsDefault Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            recordingDevice = cbItems.SelectedItem
        Else
            MessageBox.Show(Me, My.Resources.velravex.YouMustSelectAnInputDeviceToRecordAudio, My.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnConfigure_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Dim afrm As New frmAudioTest
        afrm.device = cbItems.SelectedItem.ToString()
        afrm.ShowDialog()
        ' The test form may change its device field on step one, so the match is made by string; a
        ' name not in the list leaves the current selection unchanged.
        For Each item As String In cbItems.Items
            If item = afrm.device Then
                cbItems.SelectedItem = item
                Exit For
            End If
        Next

    End Sub
End Class

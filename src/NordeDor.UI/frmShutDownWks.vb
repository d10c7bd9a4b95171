' A dialog where the user picks shutdown, restart or log off for monitored workstations. On
' confirmation it builds a MonitorEventShutDown, which the caller reads from ShutDownCmd. The
' combo box choice is copied into strSelected, and that one string drives both the warning text in
' lblStatus and which flag is set when the form closes. The warning compares the number of
' selected users with the number of connected workstations from the NordeDorMonitorWksStatus
' singleton, to choose between the "some machines" and "all machines" wording.
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Common

Public Class frmShutDownWks

    'This form is for shutting down and logging out of monitored workstations

    '1.) I need a form that gives the user multiple options (3 comboBox options: shutdown, restart, or sign out)

    '2.) I need a form that gives the user a warning when going to shutdown, restart or sign out

    '3.) I need the strSelected string to record which option was selected

    '4.) need to return NordeDor.ElviLio.Monitor.MonitorEventShutDown

    Private strSelected As String = ""
    ''' <summary>
    ''' These counts are refreshed on every setStatusLabel call and are read only there.
    ''' </summary>
    Private nSelected As Integer = 0
    Private nConnected As Integer = 0
    ''' <summary>
    ''' Stays Nothing unless the form closed with OK and strSelected matched one of the three
    ''' resource strings, so callers must check for Nothing.
    ''' </summary>
    Public ShutDownCmd As ElviLio.Monitor.MonitorEventShutDown = Nothing

    ''' <summary>
    ''' Runs after the dialog has closed, so the command reflects only the final selection. Matching
    ''' is by exact resource text, so the combo items must be those same strings.
    ''' </summary>
    Private Sub frmShutDownWks_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ShutDownCmd = New MonitorEventShutDown()
            Select Case strSelected
                Case My.Resources.Resources.ShutDownMachines
                    ShutDownCmd.DoShutDown = True
                Case My.Resources.Resources.RestartMachines
                    ShutDownCmd.DoRestart = True
                Case My.Resources.Resources.LogOffMachines
                    ShutDownCmd.DoLogOff = True
                Case Else
                    ShutDownCmd = Nothing
            End Select
        End If
    End Sub

    Private Sub frmShutDownWks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the index actually changes, SelectedIndexChanged fires and sets strSelected and the
        ' label. IndexOf returns -1 when the resource text is not among the items, which leaves
        ' nothing selected.
        cbSelection.SelectedIndex = cbSelection.Items.IndexOf(My.Resources.Resources.ShutDownMachines)
        ' Called again in case the event did not fire. If strSelected is still empty, no case
        ' matches and the label keeps its designer text.
        setStatusLabel()
    End Sub

    Private Sub setStatusLabel()
        Try
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                nSelected = NordeDorMonitorWksStatus.Instance.getSelectedUsers().Count
                nConnected = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations().Count
                ' Example: 3 selected out of 10 connected gives the "some" text formatted with 3
                ' and 10. Zero selected, or 10 of 10, falls through to the "all" text.
                If (nSelected > 0 AndAlso nSelected <> nConnected) Then
                    Select Case strSelected
                        Case My.Resources.Resources.ShutDownMachines
                            lblStatus.Text = String.Format(My.Resources.velravex.ShutdownSomeMachines, nSelected, nConnected)
                        Case My.Resources.Resources.RestartMachines
                            lblStatus.Text = String.Format(My.Resources.velravex.RestartSomeMachines, nSelected, nConnected)
                        Case My.Resources.Resources.LogOffMachines
                            lblStatus.Text = String.Format(My.Resources.velravex.LogOffSomeMachines, nSelected, nConnected)
                        Case Else
                            'Do Nothing
                    End Select
                Else
                    Select Case strSelected
                        Case My.Resources.Resources.ShutDownMachines
                            lblStatus.Text = My.Resources.velravex.ShutdownAllMachine
                        Case My.Resources.Resources.RestartMachines
                            lblStatus.Text = My.Resources.velravex.RestartAllMachines
                        Case My.Resources.Resources.LogOffMachines
                            lblStatus.Text = My.Resources.velravex.LogOffAllMachines
                        Case Else
                            'Do Nothing
                    End Select
                End If
            Else
                ' Without the status singleton there are no counts, so the "all" wording is used.
                Select Case strSelected
                    Case My.Resources.Resources.ShutDownMachines
                        lblStatus.Text = My.Resources.velravex.ShutdownAllMachine
                    Case My.Resources.Resources.RestartMachines
                        lblStatus.Text = My.Resources.velravex.RestartAllMachines
                    Case My.Resources.Resources.LogOffMachines
                        lblStatus.Text = My.Resources.velravex.LogOffAllMachines
                    Case Else
                        'Do Nothing	
                End Select
            End If
        Catch ex As Exception
            ' Any failure while counting is logged and the label falls back to the "all" wording
            ' rather than being left stale.
            Log.WriteException(ex)
            Select Case strSelected
                Case My.Resources.Resources.ShutDownMachines
                    lblStatus.Text = My.Resources.velravex.ShutdownAllMachine
                Case My.Resources.Resources.RestartMachines
                    lblStatus.Text = My.Resources.velravex.RestartAllMachines
                Case My.Resources.Resources.LogOffMachines
                    lblStatus.Text = My.Resources.velravex.LogOffAllMachines
                Case Else
                    'Do Nothing	
            End Select
        End Try
    End Sub

    Private Sub cbSelection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSelection.SelectedIndexChanged
        ' Only string items are accepted, so strSelected always holds text comparable to the
        ' resource strings.
        If (Me.cbSelection IsNot Nothing AndAlso Me.cbSelection.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cbSelection.SelectedItem) Is String) Then
            Me.strSelected = CStr(cbSelection.SelectedItem)
            setStatusLabel()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult on a form shown with ShowDialog closes it, which runs FormClosed
        ' and builds ShutDownCmd.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class

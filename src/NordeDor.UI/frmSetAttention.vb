' A dialog for editing an attention message and choosing lock options, which are stored as bit
' flags: 1 blanks screens, and 2 and 4 lock input devices. The constructor turns earlier flags
' into checkbox states, the blank-screen handler keeps the two boxes consistent, and OK turns the
' boxes back into LockFlags for the caller to read.
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls

Public Class frmSetAttention
    Public LockFlags As Integer = 0

    Private strBlockAll As String = My.Resources.ApplyAttentionToAllWorkstations
    Private strBlockDir As String = My.Resources.ApplyAttentionToSomeWks

    Public Sub New(ByVal attentionMsg As String, ByVal lastflags As Integer)
        InitializeComponent()
        txtAttentionMSG.Text = attentionMsg
        cbBlankScreens.Checked = ((lastflags And 1) <> 0)
        ' This is set after the blank-screen box, whose change handler also sets this box, so the
        ' stored bits win. Either bit 2 or bit 4 checks it; lastflags 5 checks both boxes.
        cbLockKBM.Checked = ((lastflags And 4) <> 0) OrElse ((lastflags And 2) <> 0)
        setStatusLabel()
    End Sub

    Public ReadOnly Property AttentionMSG() As String
        Get
            Return txtAttentionMSG.Text
        End Get
    End Property

    Private Sub cbBlankScreens_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbBlankScreens.CheckedChanged
        txtAttentionMSG.Enabled = cbBlankScreens.Checked
        ' Blanking screens forces the input lock on and disables its box. Unchecking blanking
        ' clears the lock as well.
        cbLockKBM.Enabled = Not cbBlankScreens.Checked
        cbLockKBM.Checked = cbBlankScreens.Checked
    End Sub

    Public Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        If (cbBlankScreens.Checked) Then
            LockFlags = LockFlags Or 1
        End If

        '//keyboards+mice+tablets
        If (cbLockKBM.Checked) Then
            ' The value 6 sets bits 2 and 4 together, so with both boxes checked LockFlags becomes
            ' 7.
            LockFlags = LockFlags Or 6
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.txtAttentionMSG.Enabled = False
        Me.cbBlankScreens.Checked = False
        Me.cbLockKBM.Checked = False
    End Sub

    Private Sub txtAttentionMSG_TextChanged(sender As Object, e As EventArgs) Handles txtAttentionMSG.TextChanged
        Try
            ' Past 128 characters the count label keeps its last value, so it never shows a
            ' negative count.
            If txtAttentionMSG.Text.Length > 128 Then
                Exit Sub
            End If
            lblCount.Text = String.Format(My.Resources.CharactersRemaining, 128 - txtAttentionMSG.Text.Length)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub setStatusLabel()
        Try
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                Dim selectedUserCount As Integer = NordeDorMonitorWksStatus.Instance.getSelectedUsers.Count
                Dim connectedUserCount As Integer = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations.Count
                ' For example, 3 selected of 10 connected formats the partial message with 3 and
                ' 10. When none or all are selected, the all-workstations text is shown.
                If selectedUserCount > 0 AndAlso selectedUserCount <> connectedUserCount Then
                    lblStatus.Text = String.Format(strBlockDir, selectedUserCount, connectedUserCount)
                Else
                    lblStatus.Text = strBlockAll
                End If
            Else
                lblStatus.Text = strBlockAll
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            lblStatus.Text = strBlockAll

        End Try
    End Sub
End Class

''' <summary>
''' Modal dialog that changes the logged-on user's server password. btnOk has no DialogResult of its
''' own, so the form stays open until a handler sets one.
''' </summary>
Public Class frmChangePassword
    Private openType As frmChangePasswordTypes
    Public Sub New(ByVal showType As frmChangePasswordTypes)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        openType = showType
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If validateData() Then
            ' The new password is sent trimmed, while the old password is sent exactly as typed.
            Dim nErr As Integer = ServerCon.Srv.ChangePassword(ServerCon.User.gNodeID, txtOldPassword.Text, Trim(txtNewPassword.Text))

            ' Setting DialogResult closes the modal form. Only success and the final catch-all
            ' branch end the dialog, and the two codes in between leave it open for another try.
            If (nErr = 0) Then

                MessageBox.Show(Me, My.Resources.meltenex.PasswordUpdateSuccess, My.Resources.Resources.NordeDor)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            ElseIf (nErr = Common.Errors.ERR_NO_DUSER) Then

                MessageBox.Show(Me, My.Resources.meltenex.NoDUSERRecordZfieldBlank, My.Resources.Resources.NordeDor)
            ElseIf (nErr = Common.Errors.ERR_INVALID_OLD_ZFIELD) Then
                MessageBox.Show(Me, My.Resources.meltenex.PasswordIncorrect, My.Resources.Resources.NordeDor)
                txtOldPassword.Focus()
                txtOldPassword.SelectAll()
            Else
                MessageBox.Show(Me, Common.Errors.getMessage(nErr), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, which is shown and gets focus. The
    ''' blank tests trim, so a field holding only spaces counts as empty, but the match test
    ''' compares the untrimmed text.
    ''' </summary>
    Private Function validateData() As Boolean
        'check to see if the old password field left blank
        If (Trim(txtOldPassword.Text) = String.Empty) Then
            MessageBox.Show(Me, My.Resources.meltenex.PleaseEnterOldPass, My.Resources.Resources.NordeDor)
            txtOldPassword.Focus()
            Return False
            'check to see if the new password field left blank
        ElseIf (Trim(txtNewPassword.Text) = String.Empty) Then
            MessageBox.Show(Me, My.Resources.meltenex.PleaseEnterNewPass, My.Resources.Resources.NordeDor)
            txtNewPassword.Focus()
            Return False
            'check to see if the new confirm password field is left blank
        ElseIf (Trim(txtNewPassword2.Text) = String.Empty) Then
            MessageBox.Show(Me, My.Resources.meltenex.PleaseConfirmNewPass, My.Resources.Resources.NordeDor)
            txtNewPassword2.Focus()
            txtNewPassword2.SelectAll()
            Return False
            'check to see if the new passwords match
        ElseIf (txtNewPassword.Text <> txtNewPassword2.Text) Then
            MessageBox.Show(Me, My.Resources.meltenex.PasswordsEnteredNotMatch, My.Resources.Resources.NordeDor)
            txtNewPassword.Focus()
            txtNewPassword.SelectAll()
            Return False
        ElseIf Common.Validate.containsSpace(txtNewPassword.Text) Then
            MessageBox.Show(Me, My.Resources.meltenex.PasswordsCantContailWhiteSpace, My.Resources.Resources.NordeDor)
            txtNewPassword.Focus()
            txtNewPassword.SelectAll()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub frmChangePassword_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Remove the owner, so frmLogon can close the form when loging off (in the middle of event loop)
        'otherwise it will exit the entire application. Setting owner=nothing stops frmChangePassword
        'from managing frmQuery and frmLogson.
        Me.Owner = Nothing
    End Sub
End Class

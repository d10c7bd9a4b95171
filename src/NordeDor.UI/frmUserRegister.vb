' Collects a new user's details, checks them on the form, and sends them to the server through
' ServerCon.Srv.SignUpUser. The DataTable passed to the constructor names which of the optional
' fields are mandatory. On load, setRequiredFields hides every required-marker label and then
' shows only the ones named in that table. infoValidate later reads those labels' Visible state to
' decide which empty fields to reject. The shared Instance property points at the open form from
' Load until Closing.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Public Class frmUserRegister

    ''' <summary>
    ''' Rows are read by their "FieldName" column; the table may be Nothing, and then no optional
    ''' field becomes required.
    ''' </summary>
    Dim dtReqFields As DataTable
    ''' <summary>
    ''' Set in the Load handler and cleared in the Closing handler, so Instance is Nothing before
    ''' the form has loaded and once it starts closing.
    ''' </summary>
    Private Shared m_Instance As frmUserRegister = Nothing
    Friend Shared ReadOnly Property Instance() As frmUserRegister
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' The table is only stored here and is not read until Load, so it must already hold its rows
    ''' when the form is shown.
    ''' </summary>
    Public Sub New(ByVal ReqFields As DataTable)
        InitializeComponent()

        'Initialize required fields
        dtReqFields = ReqFields

    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If Not infoValidate() Then Exit Sub
        ' The password sent is txtPassword, which validation has already confirmed equals
        ' txtPassword2. A status of 0 means success; any other value is turned into text by
        ' Errors.getMessage together with 1300.
        Dim status As Integer = ServerCon.Srv.SignUpUser(ServerCon.Settings.ShortName, txtUserID.Text, txtLName.Text, txtFName.Text, txtMInitial.Text, txtPassword.Text, txtEMail.Text, txtStudentID.Text, 0)
        If status = 0 Then
            'Successful Registration
            MessageBox.Show(Me, My.Resources.mwoodsmall.RegistrationComplete, My.Resources.Resources.NordeDor)
            ' Closing runs the Closing handler, which clears Instance. On a failed status the form
            ' stays open so the user can correct the entries and submit again.
            Me.Close()
        Else
            'An error occurred
            MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(status, 1300), My.Resources.Resources.ErrorMsg)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    'Validate required fields
    Private Function infoValidate() As Boolean
        ' Checks run in a fixed order and stop at the first failure, which shows one message,
        ' focuses and selects that field, and returns False, so the user sees one problem at a
        ' time. Names, e-mail and student ID count as empty when they hold only spaces, and they
        ' are only required when their marker label is visible. Username and passwords are tested
        ' for emptiness without Trim.
        If Trim(txtFName.Text) = String.Empty And lblReqFname.Visible = True Then
            'First name missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterFirstName, My.Resources.Resources.NordeDor)
            txtFName.Focus()
            txtFName.SelectAll()
            Return False

        ElseIf Trim(txtMInitial.Text) = String.Empty And lblReqMid.Visible = True Then
            'Middle initial missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterMiddleInitial, My.Resources.Resources.NordeDor)
            txtMInitial.Focus()
            txtMInitial.SelectAll()
            Return False

        ElseIf Trim(txtLName.Text) = String.Empty And lblReqLast.Visible = True Then
            'Last name missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterLastName, My.Resources.Resources.NordeDor)
            txtLName.Focus()
            txtLName.SelectAll()
            Return False

        ElseIf Trim(txtEMail.Text) = String.Empty And lblReqEmail.Visible = True Then
            ' Email missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterEmailAddress, My.Resources.Resources.NordeDor)
            txtEMail.Focus()
            txtEMail.SelectAll()
            Return False

        ElseIf Trim(txtStudentID.Text) = String.Empty And lblReqStudID.Visible = True Then
            'Student ID missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterStudentIDNumber, My.Resources.Resources.NordeDor)
            txtStudentID.Focus()
            txtStudentID.SelectAll()
            Return False

        ElseIf txtUserID.Text = String.Empty Then
            'Username missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterUsername, My.Resources.Resources.NordeDor)
            txtUserID.Focus()
            txtUserID.SelectAll()
            Return False

        ElseIf txtPassword.Text = String.Empty Then
            'Password missing
            MessageBox.Show(Me, My.Resources.mwoodsmall.EnterPassword, My.Resources.Resources.NordeDor)
            txtPassword.Focus()
            txtPassword.SelectAll()
            Return False

        ElseIf txtPassword2.Text = String.Empty Then
            'No password confirmation
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordConfirmation, My.Resources.Resources.NordeDor)
            txtPassword2.Focus()
            txtPassword2.SelectAll()
            Return False

        ElseIf txtPassword.Text <> txtPassword2.Text Then
            'Password didn't match with confirm password
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordsDidNotMatch, My.Resources.Resources.NordeDor)
            ' On a mismatch the focus goes to the first password box, so the user retypes from the
            ' start.
            txtPassword.Focus()
            txtPassword.SelectAll()
            Return False
            ' Check for forbidden characters
        ElseIf NordeDor.Common.Validate.containsSpace(txtPassword.Text) Then
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordsNoWhitespace, My.Resources.Resources.NordeDor)
            txtPassword.Focus()
            txtPassword.SelectAll()
            Return False
        ElseIf NordeDor.Common.Validate.containsSpace(txtPassword2.Text) Then
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordsNoWhitespace, My.Resources.Resources.NordeDor)
            txtPassword2.Focus()
            txtPassword2.SelectAll()
            Return False
            ' Check for forbidden characters
        ElseIf ContainsTag(txtPassword.Text) Then
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordsNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtPassword.Focus()
            txtPassword.SelectAll()
            Return False
        ElseIf ContainsTag(txtPassword2.Text) Then
            MessageBox.Show(Me, My.Resources.mwoodsmall.PasswordsNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtPassword2.Focus()
            txtPassword2.SelectAll()
            Return False
        ElseIf NordeDor.Common.Validate.containsSpace(txtUserID.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.UsernameNoWhitespace, My.Resources.Resources.NordeDor)
            ' The username is only checked for spaces and tags after every password check has
            ' passed.
            txtUserID.Focus()
            txtUserID.SelectAll()
            Return False
        ElseIf ContainsTag(txtUserID.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.UsernameNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtUserID.Focus()
            txtUserID.SelectAll()
            Return False
        ElseIf ContainsTag(txtFName.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.FirstNameNoAngleBrackets, My.Resources.Resources.NordeDor)
            ' Tag checks on the names, e-mail and student ID apply whether or not the field is
            ' required, so an optional field that is filled in must still be free of tags.
            txtFName.Focus()
            txtFName.SelectAll()
            Return False
        ElseIf ContainsTag(txtLName.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.LastNameNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtLName.Focus()
            txtLName.SelectAll()
            Return False
        ElseIf ContainsTag(txtMInitial.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.MiddleInitialNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtMInitial.Focus()
            txtMInitial.SelectAll()
            Return False
        ElseIf ContainsTag(txtEMail.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.EmailNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtEMail.Focus()
            txtEMail.SelectAll()
            Return False
        ElseIf ContainsTag(txtStudentID.Text) Then
            ' Check for forbidden characters
            MessageBox.Show(Me, My.Resources.mwoodsmall.StudentIDNoAngleBrackets, My.Resources.Resources.NordeDor)
            txtStudentID.Focus()
            txtStudentID.SelectAll()
            Return False

        End If
        ' Reached only when no branch above rejected the input.
        Return True
    End Function

    Private Sub frmUserRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_Instance = Me

        ' Resize the window according to the screen's resolution
        If Screen.PrimaryScreen IsNot Nothing AndAlso Screen.PrimaryScreen.Bounds.Height < 481 Then
            Me.Height = 400
            Me.Width = 315
        End If
        ' Runs after the controls exist, so the marker labels can be shown or hidden before the
        ' user types.
        setRequiredFields()
    End Sub

    ''' <summary>
    ''' Field names are compared after ToLowerInvariant, so "LastName", "LASTNAME" and "lastname"
    ''' all show lblReqLast. Names that match none of the five are ignored, and a repeated name just
    ''' sets the same label again.
    ''' </summary>
    Private Sub setRequiredFields()

        'change all validator to visible false
        ChangeAllReqTo(False)

        Dim row As DataRow
        ' With no table, every marker stays hidden, which leaves only the username and the two
        ' password boxes mandatory.
        If dtReqFields IsNot Nothing Then

            For Each row In dtReqFields.Rows()
                If CStr(row("FieldName")).ToLowerInvariant() = "lastname" Then
                    lblReqLast.Visible = True
                ElseIf CStr(row("FieldName")).ToLowerInvariant() = "firstname" Then
                    lblReqFname.Visible = True
                ElseIf CStr(row("FieldName")).ToLowerInvariant() = "middle" Then
                    lblReqMid.Visible = True
                ElseIf CStr(row("FieldName")).ToLowerInvariant() = "email" Then
                    lblReqEmail.Visible = True
                ElseIf CStr(row("FieldName")).ToLowerInvariant() = "studentid" Then
                    lblReqStudID.Visible = True

                End If
            Next row
        End If
    End Sub

    'Changes all validator to the boolean argument given
    Private Sub ChangeAllReqTo(ByVal bool As Boolean)
        ' These labels serve as the on-screen markers and also as the switches that infoValidate
        ' checks, so hiding one here makes its field optional.
        lblReqEmail.Visible = bool
        lblReqFname.Visible = bool
        lblReqLast.Visible = bool
        lblReqMid.Visible = bool
        lblReqStudID.Visible = bool
    End Sub

    Private Sub frmUserRegister_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Detaches the form from its owner and drops the shared reference, so Instance no longer
        ' returns a form that is closing.
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    ''' <summary>
    ''' True when the text holds a '&lt;' followed by at least one character, newlines included, and
    ''' then a '&gt;'. The match is lazy, so it stops at the nearest '&gt;'. For example,
    ''' "a&lt;b&gt;c" matches, while "a&lt;&gt;b" and "a&lt;b" do not, so a lone bracket passes.
    ''' </summary>
    Private Function ContainsTag(ByVal textIn As String) As Boolean
        ' A new Regex is built on every call, and infoValidate may call this up to eight times per
        ' submit.
        Dim re As New Regex("<(.|\n)+?>")
        If re.IsMatch(textIn) Then Return True
        Return False
    End Function

    Private Sub lblPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPass.Click

    End Sub
End Class

' Collects a hyperlink target, either a web address or a local file path, plus an optional alias,
' and hands the results back through shared fields. A caller can open the dialog blank or seeded
' with an existing address, and the seeded constructor picks web or local mode from the address
' prefix. OK checks the alias and the chosen path, adds a scheme to web addresses, writes sLink,
' sAlias, DefaultColor and UseTooltip, then closes with an OK result. Instance refers to the form
' from Load until Closing.
Imports System.ComponentModel
Imports NordeDor.Common

'*******************************************************************************
'* DESCRIPTION: This is a dialog window for creating a hyperlink to either a file, local or internet.
'*******************************************************************************

Public Class frmSelectLink
    Private Shared m_Instance As frmSelectLink
    ''' <summary>
    ''' Output values read by the caller after an OK result; they keep their last values between
    ''' openings.
    ''' </summary>
    Public Shared sAlias As String
    Public Shared sLink As String
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Seeds the checkboxes from the shared flags, so a blank dialog repeats the choices saved
        ' by the last OK.
        cbDefaultColor.Checked = DefaultColor
        cbToolTip.Checked = UseTooltip
    End Sub
    Public Shared DefaultColor As Boolean = True
    Public Shared UseTooltip As Boolean = True
    Public Sub New(ByVal sAddress As String, ByVal sAlias As String, bDefaultColor As Boolean, bUseToolTip As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If sAddress.StartsWith("http") Or sAddress.StartsWith("www") Then
            rbLocalFile.Checked = False
            rbWebLink.Checked = True
            txtWebPath.Text = sAddress
        Else
            rbLocalFile.Checked = True
            rbWebLink.Checked = False
            txtLocalPath.Text = sAddress
        End If

        ' An alias equal to the address is left blank, so only a real alias is shown.
        If sAddress <> sAlias Then txtAlias.Text = sAlias

        cbDefaultColor.Checked = bDefaultColor
        cbToolTip.Checked = bUseToolTip

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' IllegalCharPosition returns -1 when the text is clean; otherwise its index is used to
        ' highlight the offending character.
        If (mdiNORDEDOR.IllegalCharPosition(txtAlias.Text) <> -1) Then
            Try
                txtAlias.Focus()
                txtAlias.SelectionStart = mdiNORDEDOR.IllegalCharPosition(txtAlias.Text)
                txtAlias.SelectionLength = 1
            Catch ex As Exception
                Log.WriteException(ex)
                txtAlias.SelectionLength = 0
            End Try
            MessageBox.Show(Me, String.Format(My.Resources.velravex.IllegalCharactersInLinksLabel), My.Resources.velravex.IllegalCharactersLink)
            Exit Sub
        End If
        ' sAlias is written before the path checks, so it changes even when a later check keeps
        ' the dialog open.
        sAlias = txtAlias.Text
        If rbWebLink.Checked = True Then
            If txtWebPath.Text = String.Empty Then
                MessageBox.Show(Me, My.Resources.velravex.ErrorNotALink, My.Resources.NordeDor)
                txtWebPath.Focus()
                Exit Sub
            End If

            If (mdiNORDEDOR.IllegalCharPosition(txtWebPath.Text) <> -1) Then
                Try
                    txtWebPath.Focus()
                    txtWebPath.SelectionStart = mdiNORDEDOR.IllegalCharPosition(txtWebPath.Text)
                    txtWebPath.SelectionLength = 1
                Catch ex As Exception
                    Log.WriteException(ex)
                    txtWebPath.SelectionLength = 0
                End Try
                MessageBox.Show(Me, String.Format(My.Resources.velravex.IllegalCharactersInLinksLabel), My.Resources.velravex.IllegalCharactersLink)
                Exit Sub
            End If

            If Not (txtWebPath.Text.StartsWith("http://") Or txtWebPath.Text.StartsWith("https://")) Then txtWebPath.Text = "http://" & txtWebPath.Text
            sLink = Trim(txtWebPath.Text)
        Else
            If txtLocalPath.Text = String.Empty Then
                MessageBox.Show(Me, My.Resources.velravex.ErrorNotALink, My.Resources.NordeDor)
                txtLocalPath.Focus()
                Exit Sub
            End If
            If (mdiNORDEDOR.IllegalCharPosition(txtLocalPath.Text) <> -1) Then
                Try
                    txtLocalPath.Focus()
                    txtLocalPath.SelectionStart = mdiNORDEDOR.IllegalCharPosition(txtLocalPath.Text)
                    txtLocalPath.SelectionLength = 1
                Catch ex As Exception
                    Log.WriteException(ex)
                    txtLocalPath.SelectionLength = 0
                End Try
                MessageBox.Show(Me, String.Format(My.Resources.velravex.IllegalCharactersInLinksLabel), My.Resources.velravex.IllegalCharactersLink)
                Exit Sub
            End If
            sLink = Trim(txtLocalPath.Text)
        End If


        DefaultColor = cbDefaultColor.Checked
        UseTooltip = cbToolTip.Checked
        ' Setting DialogResult closes the modal dialog; every failed check above exits first, so
        ' the dialog stays open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim slider As New OpenFileDialog()
        If slider.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txtLocalPath.Text = slider.FileName
        End If
    End Sub

    Private Sub rbLocalFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbLocalFile.CheckedChanged
        ' Both radio buttons are read here, so one handler shows and enables exactly one panel.
        pnlLocal.Visible = rbLocalFile.Checked
        pnlLocal.Enabled = rbLocalFile.Checked
        pnlWeb.Visible = rbWebLink.Checked
        pnlWeb.Enabled = rbWebLink.Checked
    End Sub

    Private Sub frmSelectLink_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Published so that Instance can reach the open form.
        m_Instance = Me
        ' The checkboxes keep whatever the constructor set: the shared values saved by the last OK,
        ' or the arguments passed in.
        txtWebPath.Select()
    End Sub
    Friend Shared ReadOnly Property Instance() As frmSelectLink
        Get
            ' Nothing before the first Load and after Closing.
            Return m_Instance
        End Get
    End Property

    Private Sub frmSelectLink_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Clearing Owner and the instance stops Instance from pointing at a closed form.
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub txtWebPath_TextChanged(sender As Object, e As EventArgs) Handles txtWebPath.TextChanged
        ' Text starting with "<object" is refused here. Clearing the box raises TextChanged again,
        ' but empty text does not match, so the handler does not loop.
        If txtWebPath.Text.StartsWith("<object") Then
            MessageBox.Show(My.Resources.velravex.UseWebPageToolToUseEmbedObjectTag)
            txtWebPath.Text = String.Empty
        End If
    End Sub

    Private Sub txtLocalPath_TextChanged(sender As Object, e As EventArgs) Handles txtLocalPath.TextChanged
        If txtLocalPath.Text.StartsWith("<object") Then
            MessageBox.Show(My.Resources.velravex.UseWebPageToolToUseEmbedObjectTag)
            txtLocalPath.Text = String.Empty
        End If
    End Sub
End Class

''' <summary>
''' Asks whether a local notebook that already exists is overwritten while several notebooks are
''' saved in a row. Yes overwrites, No skips this file, Cancel stops the batch; Yes to all
''' (offered only in a batch) overwrites this and every later file.
''' </summary>
Public Class frmFileExists

    ''' <summary>
    ''' Set by Yes to all: later files of the batch are overwritten without asking.
    ''' </summary>
    Public Shared bYesToAll As Boolean = False

    Public Sub New(ByVal fileName As String, ByVal showYesToAll As Boolean)
        InitializeComponent()
        lblMessage.Text = String.Format("The file ""{0}"" already exists. Do you want to replace it?", fileName)
        btnYesToAll.Visible = showYesToAll
    End Sub

    Private Sub btnYesToAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYesToAll.Click
        bYesToAll = True
        DialogResult = DialogResult.Yes
    End Sub

End Class

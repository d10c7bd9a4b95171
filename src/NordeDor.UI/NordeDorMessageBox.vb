''' <summary>
''' Shows a modal message dialog with a caption, a message and one OK button. DShow builds the form,
''' shows it owned by mdiNORDEDOR.Instance and disposes it afterwards. On Load the form sizes itself
''' around the label and button, centres both horizontally, then centres itself over its owner or
''' the primary screen. Clicking the button sets DialogResult to OK, which closes the modal dialog.
''' </summary>
Public Class NordeDorMessageBox

    Public Sub New(ByVal message As String, ByVal caption As String)
        MyBase.New()
        InitializeComponent()

        Me.Text = caption
        Me.Label1.Text = message
        Me.Button3.Text = My.Resources.OK
        Me.AcceptButton = Button3

    End Sub

    ''' <summary>
    ''' The result is returned before Using disposes the form.
    ''' </summary>
    Public Shared Function DShow(<System.ComponentModel.Localizable(True)> ByVal message As String, <System.ComponentModel.Localizable(True)> ByVal caption As String) As DialogResult
        Using msgbox As New NordeDorMessageBox(message, caption)
            Return msgbox.ShowDialog(mdiNORDEDOR.Instance)
        End Using
    End Function

    Private Sub NordeDorMessageBox_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Refresh()

        'Size the client region
        Dim Height As Integer = Me.Label1.Height + Me.Button3.Height + 60
        Dim Width As Integer = 0

        ' The width is the wider control plus 50; for example, a 200-wide label and a 75-wide
        ' button give 250.
        If Me.Label1.Width > Me.Button3.Width Then
            Width = Me.Label1.Width + 50
        Else
            Width = Me.Button3.Width + 50
        End If

        SetClientSizeCore(Width, Height)
        'Set the location of the button and message
        Me.Label1.Top = 25
        ' The label starts at 25, so this leaves a 25-pixel gap below the label.
        Me.Button3.Top = Me.Label1.Height + 50

        ' Me.Width is the outer form width, which includes the borders, not the client width set
        ' above.
        Me.Label1.Left = (Me.Width - Me.Label1.Width) \ 2
        Me.Button3.Left = (Me.Width - Me.Button3.Width) \ 2

        If Not Me.Owner Is Nothing Then
            Me.Top = Owner.Top + ((Owner.Height - Me.Height) \ 2)
            Me.Left = Owner.Left + ((Owner.Width - Me.Width) \ 2)
        Else
            Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) \ 2
            Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) \ 2
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class

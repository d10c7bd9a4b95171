''' <summary>
''' Yes/No choice dialog: Button1 closes it returning Yes and Button2 returning No, for the
''' ShowDialog caller to read.
''' </summary>
Public Class frmRSSwitch

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub
End Class

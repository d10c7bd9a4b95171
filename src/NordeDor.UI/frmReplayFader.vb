''' <summary>
''' Lowers the form's opacity by 0.1 on each timer tick and closes the form once opacity reaches
''' zero.
''' </summary>
Public Class frmReplayFader

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.Opacity > 0 Then
            Me.Opacity = Me.Opacity - 0.1
        Else
            Me.Close()
        End If

    End Sub
End Class

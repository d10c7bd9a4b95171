' Small floating form that offers a way out of full-screen mode: it places itself near the
' top-right of the main window, and its button calls the main window's full-screen toggle and then
' closes the form. The shared Instance is set on load and cleared on closing.
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Public Class frmExitFullScreen
    Inherits System.Windows.Forms.Form

#Region "Instance"

    Private Shared m_instance As frmExitFullScreen = Nothing
    Friend Shared ReadOnly Property Instance() As frmExitFullScreen
        Get
            Return m_instance
        End Get
    End Property

#End Region

#Region "Event Handlers"
    Private Sub btnExitFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitFullScreen.Click
        Try

            mdiNORDEDOR.Instance.FullScreenToggleView()
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            ' Closing in Finally removes the form even if the toggle throws.
            Me.Close()
        End Try
    End Sub

    Private Sub frmExitFullScreen_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        m_instance = Me
        ' Places the form 20 pixels in from the main window's right edge and 20 down; e.g. a
        ' 1000-wide main window and a 150-wide form give X = 830.
        Location = New Point(mdiNORDEDOR.Instance.Width - Me.Width - 20, 20)
        ' Hands focus back to the main window so that showing this form does not keep it.
        mdiNORDEDOR.Instance.Activate()
    End Sub
    Private Sub frmExitFullScreen_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            m_instance = Nothing
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region
End Class

' Provides a small control window during a screen broadcast, with buttons to capture the current
' screen and to stop. Load registers the form as the shared instance, places it at 100,100 and
' keeps it on top for receivers; Closing clears the instance and maximizes the main window again.
Imports NordeDor.ElviLio.Controls.Ribbon
Imports NordeDor.ElviLio.Controls.Ribbon.Tabs
Imports NordeDor.ElviLio.Controls.Ribbon.Galleries


Public Class frmDMBroadcaster
    Private Shared m_Instance As frmDMBroadcaster = Nothing
    Friend Shared ReadOnly Property Instance() As frmDMBroadcaster
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmDMBroadcaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_Instance = Me
        Me.WindowState = FormWindowState.Normal
        If clsDemonstrationMode.Instance.demoType = clsDemonstrationMode.dType.Receiver Then
            Me.TopMost = True
        End If


        Me.Location = New Point(100, 100)
        ' Only the moderator can capture.
        bCapture.Enabled = SessionDoc.Moderator

    End Sub

    Private Sub frmDMBroadcaster_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
        Me.Owner = Nothing

        m_Instance = Nothing
    End Sub

    ''' <summary>
    ''' The window hides itself, refreshes the main window and waits 100 ms so the capture does not
    ''' include it, then reappears with a balloon confirming the new panel.
    ''' </summary>
    Private Sub bCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCapture.Click
        Me.Hide()
        mdiNORDEDOR.Instance.Refresh()
        Threading.Thread.Sleep(100)
        clsDemonstrationMode.Instance.CaptureCurrent()
        Me.Show()
        balloonInfo.SetBalloonCaption(Me, My.Resources.Resources.ScreenBroadcast)
        balloonInfo.SetBalloonText(Me, My.Resources.velravex.NewPanelAddedWithCapturedImage)
        balloonInfo.ShowBalloon(Me)
    End Sub


    Private Sub bStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStop.Click
        clsDemonstrationMode.CloseDemonstration()

        Me.Close()

    End Sub
End Class

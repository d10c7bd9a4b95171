' Centres a splash form on its screen's working area when it loads, and records the loaded form in
' a shared field so other code can reach it.
Imports System.Windows.Forms

Public Class SplashScreen

    Private Shared m_Instance As SplashScreen = Nothing

    ''' <summary>
    ''' Returns Nothing until the form's Load event has run.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As SplashScreen
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub ShowMessageBox(text As String)
        ' Hides the splash before the warning appears, so the box is not shown alongside it.
        Me.Hide()
        MessageBox.Show(text, My.Resources.Warning)
    End Sub

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Instance = Me

        With Screen.GetWorkingArea(Me.Bounds)
            ' Working height 1040 and form height 300 give Top 370 below the working area's top.
            Me.Top = .Top + (.Height - Me.Bounds.Height) / 2
            ' The "/" yields a Double that VB rounds into Left; working width 1920 and form width
            ' 500 give Left 710.
            Me.Left = .Left + (.Width - Me.Bounds.Width) / 2
        End With

    End Sub

    Delegate Sub NoArgsDelegate()
    Delegate Sub msgBoxDelegate(ByVal text As String)

End Class

Namespace My

    ''' <summary>
    ''' The client as a Windows Forms application: one instance (a second start hands its command
    ''' line to the first, see ApplicationEvents.vb), the splash screen while it starts, and the
    ''' default instance of mdiNORDEDOR as the main window, so My.Forms.mdiNORDEDOR is that window.
    ''' </summary>
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.NordeDor.UI.mdiNORDEDOR
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.NordeDor.UI.SplashScreen
        End Sub

    End Class

End Namespace

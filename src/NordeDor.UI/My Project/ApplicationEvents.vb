Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    ''' <summary>
    ''' Start-up of the client: the crash handlers of exceptionHandling and the settings before the
    ''' main window exists; a second start's command line goes to the running main window.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
            AddHandler Me.UnhandledException, AddressOf exceptionHandling.MyApplication_UnhandledException
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf exceptionHandling.OnUnhandledException
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf exceptionHandling.OnThreadException
            AddHandler System.Windows.Threading.Dispatcher.CurrentDispatcher.UnhandledException, AddressOf exceptionHandling.OnDispatcherException
            ServerCon.Settings = Global.NordeDor.Common.NordeDorSettings.Load()
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            mdiNORDEDOR.Instance.ProcessWndProcCommandLine(CommandLineText(e.CommandLine))
        End Sub

        ''' <summary>
        ''' The arguments as the one line LoadClass parses: a notebook path, then "/"-flags
        ''' ("notebook.dyz /p /s" from the PowerPoint add-in).
        ''' </summary>
        Friend Shared Function CommandLineText(ByVal args As IEnumerable(Of String)) As String
            Return String.Join(" ", args)
        End Function

    End Class

End Namespace

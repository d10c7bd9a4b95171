Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Windows.Threading
Imports Microsoft.VisualBasic.ApplicationServices
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.UI

''' <summary>
''' The client's start (NordeDor.exe's My.MyApplication) up to its main window, which does not
''' load under Mono (its private notes are a WPF control).
''' </summary>
Public Class StartupTests

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>
    ''' The names of the methods an event's backing field (Mono's field names) calls.
    ''' </summary>
    Private Shared Function Handlers(ByVal owner As Type, ByVal target As Object, ByVal field As String) As String()
        Dim d As [Delegate] = DirectCast(owner.GetField(field, Hidden).GetValue(target), [Delegate])
        If d Is Nothing Then Return New String() {}
        Return d.GetInvocationList().Select(Function(h) h.Method.DeclaringType.Name & "." & h.Method.Name).ToArray()
    End Function

    <Fact>
    Public Sub Start_LoadsTheSettingsHooksTheCrashHandlersAndHandsOnTheCommandLine()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "nd-start-" & Guid.NewGuid().ToString("N"))
        Dim otherSettings As String = NordeDorSettings.FileName
        Dim otherDirectory As String = Environment.CurrentDirectory
        Directory.CreateDirectory(folder)
        Try
            NordeDorSettings.FileName = Path.Combine(folder, "dexter.dat")
            Assert.True(New NordeDorSettings With {.Server = "127.0.0.1", .Port = 18080, .ShortName = "demo"}.Save())
            ' The PowerPoint add-in starts the client with a quoted notebook path and "/p". LoadClass
            ' finds the path with the blank the joined line leaves after it, which Windows drops;
            ' here the notebook carries that blank.
            Environment.CurrentDirectory = folder
            File.WriteAllText(Path.Combine(folder, "lesson.dyz "), "")
            Dim args As New ReadOnlyCollection(Of String)(New String() {"lesson.dyz", "/p"})

            Dim appType As Type = GetType(ServerCon).Assembly.GetType("NordeDor.UI.My.MyApplication")
            Dim app As Object = Activator.CreateInstance(appType, True)
            Assert.True(CBool(appType.GetMethod("OnStartup", Hidden).Invoke(app, New Object() {New StartupEventArgs(args)})))

            Dim settings = DirectCast(GetType(ServerCon).GetProperty("Settings", Hidden).GetValue(Nothing), NordeDorSettings)
            Assert.Equal("127.0.0.1", settings.Server)
            Assert.Equal(18080, settings.Port)
            Assert.Contains("exceptionHandling.OnUnhandledException", Handlers(GetType(AppDomain), AppDomain.CurrentDomain, "UnhandledException"))
            Assert.Contains("exceptionHandling.OnThreadException", Handlers(GetType(Application), Nothing, "ThreadException"))
            Assert.Contains("exceptionHandling.OnDispatcherException", Handlers(GetType(Dispatcher), Dispatcher.CurrentDispatcher, "UnhandledException"))
            Assert.Contains("exceptionHandling.MyApplication_UnhandledException", Handlers(GetType(WindowsFormsApplicationBase), app, "onUnhandled"))

            Dim commandLine As String = CStr(appType.GetMethod("CommandLineText", Hidden).Invoke(Nothing, New Object() {args}))
            Dim loader As New LoadClass(commandLine)
            Assert.False(loader.isError, loader.errorMsg)
            Assert.True(loader.hasFile)
            Assert.Equal("lesson.dyz", loader.strFileOpen)
            Assert.True(loader.FromPowerPoint)
            Assert.False(loader.PowerPointStartSession)
        Finally
            RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf exceptionHandling.OnUnhandledException
            RemoveHandler Application.ThreadException, AddressOf exceptionHandling.OnThreadException
            RemoveHandler Dispatcher.CurrentDispatcher.UnhandledException, AddressOf exceptionHandling.OnDispatcherException
            Environment.CurrentDirectory = otherDirectory
            NordeDorSettings.FileName = otherSettings
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class

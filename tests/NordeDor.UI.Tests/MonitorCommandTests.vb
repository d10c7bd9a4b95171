Imports System.Data
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports NordeDor.Common
Imports NordeDor.Communication
Imports NordeDor.ElviLio.Monitor

''' <summary>
''' frmMonitor2's context menu runs ExecuteCommand, which needs the main window (not loadable
''' under Mono); the shut-down item ends in MCRClass.MCRSendShutDownWks with the workstations
''' selected in the workstation list. That last step runs here against the server stand-in
''' (NordeDorServerStandIn.exe from the build's bin folder) on a free port of 127.0.0.1.
''' </summary>
Public Class MonitorCommandTests

    Private Shared Function Built(ByVal name As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            Dim p As String = Path.Combine(d.FullName, "bin", name)
            If File.Exists(p) Then Return p
            d = d.Parent
        End While
        Throw New FileNotFoundException("not built", name)
    End Function

    Private Shared Function Workstation(ByVal srv As MessageClass, ByVal user As String, ByVal mcr As Guid, ByVal inst As Integer) As Guid
        Dim wid As Guid = Guid.Empty, offered As Guid = Guid.Empty
        Dim n As String = user.Substring(user.Length - 1)
        Assert.Equal(0, srv.GetFreeWksID(user, "00-11-22-33-44-5" & n, "10.0.0." & n, "pc-" & n, inst, wid))
        Dim command, reason, mid, attn, interval As Integer
        Dim pending As String = "", name As String = "", full As String = "", desc As String = "", apps As String = "", urls As String = "", ports As String = ""
        Assert.Equal(0, srv.MCRControl(wid, Guid.Empty, user, "10.0.0." & n, 3, 1, inst, offered, command, pending, name, full, reason))
        Assert.Equal(mcr, offered)
        Assert.Equal(0, srv.MCRAttach(wid, mcr, user, 3, 1, inst, mid, name, desc, attn, apps, urls, interval, full, ports))
        Return wid
    End Function

    ''' <summary>
    ''' What the server holds for a workstation, waiting up to a few seconds for MCRClass's send loop.
    ''' </summary>
    Private Shared Function Received(ByVal srv As MessageClass, ByVal wid As Guid, ByVal mcr As Guid, ByVal inst As Integer, ByVal waitFor As Boolean) As List(Of String)
        Dim got As New List(Of String)
        Dim mid As Integer = 0, inMcr As Boolean
        For i As Integer = 1 To 40
            Dim q As New Queue()
            Assert.Equal(0, srv.MCRDataSend(wid, Guid.Empty, 3, mcr, mid, inMcr, 0, "", q, inst))
            got.AddRange(q.Cast(Of Object).Select(Function(o) CStr(o)))
            If got.Count > 0 OrElse Not waitFor Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return got
    End Function

    <Fact>
    Public Sub ShutDown_ReachesTheSelectedWorkstationsOnly()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim dataDir As String = Path.Combine(Path.GetTempPath(), "nd-mon-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dataDir)
        Dim otherSettings As String = NordeDorSettings.FileName
        NordeDorSettings.FileName = Path.Combine(dataDir, "dexter.dat")
        Assert.True(New NordeDorSettings With {.Server = "127.0.0.1", .Port = port, .ShortName = "demo"}.Save())
        Dim server As Process = Process.Start(New ProcessStartInfo("mono", """" & Built("NordeDorServerStandIn.exe") & """ " & port & " """ & dataDir & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.BeginOutputReadLine()
        Dim mcr As MCRClass = Nothing
        Try
            For i As Integer = 1 To 100
                Try
                    Using New TcpClient("127.0.0.1", port)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Dim teacher As New MessageClass(NordeDorSettings.Load())
            Dim t As New UserInfo(), prefs As UserPreferences = Nothing, motd As String = ""
            Assert.Equal(0, teacher.SignOn("demo", "teacher", "teacher1", t, True, prefs, motd))
            Dim ds As New DataSet()
            Assert.Equal(0, teacher.GetCVActiveClasses(t.gNodeID, ds))
            Dim biology As New Guid(CStr(ds.Tables("DEX").Select("NAME = 'Biology'").Single()("DCLASSID")))

            ' As frmMonitor2 starts monitoring a class.
            mcr = New MCRClass(Guid.Empty, t.gNodeID, t.gAuthToken, 1, teacher)
            Dim labOwner As String = "", classOwner As String = "", labOwnerName As String = "", classOwnerName As String = ""
            Assert.Equal(0, mcr.StartMCR(biology, 0, False, labOwner, classOwner, labOwnerName, classOwnerName))
            Dim students As New MessageClass(NordeDorSettings.Load())
            Const inst As Integer = 1 ' the institution of the stand-in's data file
            Dim selected As Guid = Workstation(students, "student1", mcr.MCRID, inst)
            Dim other As Guid = Workstation(students, "student2", mcr.MCRID, inst)

            Assert.Equal(0, mcr.MCRSendShutDownWks(New MonitorEventShutDown With {.DoRestart = True}, New ArrayList From {selected}))

            Dim toSelected As String = Assert.Single(Received(students, selected, mcr.MCRID, inst, True))
            Assert.Contains("SHUTDOWN", toSelected)
            Assert.Contains("DoRestart=""true""", toSelected)
            Assert.Empty(Received(students, other, mcr.MCRID, inst, False))
        Finally
            If mcr IsNot Nothing AndAlso mcr.ACTIVE Then mcr.StopMCR()
            server.Kill()
            server.WaitForExit()
            NordeDorSettings.FileName = otherSettings
            Directory.Delete(dataDir, True)
        End Try
    End Sub

End Class

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NordeDor.Common

''' <summary>
''' The diagnostics sender (NordeDorDiagnostics): the chosen days' log files go to the SOAP log service whose
''' address the settings give (the server stand-in's here), in 100 KB chunks, and the form reports
''' how it went.
''' </summary>
Public Class SendDiagnosticInfoTests
    Implements IDisposable

    ''' <summary>What the form showed: the message boxes (caption, text) and its last status.</summary>
    Private Class Outcome
        Public ReadOnly Boxes As New List(Of String())
        Public Status As String
        Public Closed As Boolean
        Public Worker As Thread
    End Class

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "nordedor-ui-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly serverData As String = Path.Combine(folder, "server")
    Private service As Process
    Private ReadOnly made As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(folder)
        NordeDorSettings.FileName = Path.Combine(folder, "dexter.dat")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If service IsNot Nothing Then
            service.Kill()
            service.WaitForExit()
        End If
        For Each f As String In made
            File.Delete(f)
        Next
    End Sub

    ''' <summary>
    ''' Points the settings at the log service of the server stand-in on a free port of this machine,
    ''' and starts the stand-in (NordeDorServerStandIn.exe from the build's bin folder) only when
    ''' running is set.
    ''' </summary>
    Private Sub UseLogService(running As Boolean)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim settings As New NordeDorSettings With {.Server = "127.0.0.1", .Port = port, .ShortName = "demo"}
        settings.LogServiceUrl = "http://127.0.0.1:" & port & "/dylogservice/NordeDorLogger.asmx"
        Assert.True(settings.Save(), settings.Message)
        If Not running Then Return

        Dim exe As String = Nothing
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While exe Is Nothing AndAlso d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, "bin", "NordeDorServerStandIn.exe")) Then exe = Path.Combine(d.FullName, "bin", "NordeDorServerStandIn.exe")
            d = d.Parent
        End While
        Assert.NotNull(exe)
        Dim args As String = port & " """ & serverData & """"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        service = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & args, args)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        service.BeginOutputReadLine()
        For i As Integer = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("the server stand-in did not start")
    End Sub

    ''' <summary>The uploads the stand-in keeps, one folder each (logs/sDirectory).</summary>
    Private Function Uploads() As DirectoryInfo()
        Dim logs As New DirectoryInfo(Path.Combine(serverData, "logs"))
        Return If(logs.Exists, logs.GetDirectories(), New DirectoryInfo() {})
    End Function

    ''' <summary>Writes text through Log and returns the log file it went to.</summary>
    Private Shared Function WriteLog(text As String) As String
        Assert.True(Log.WriteFormatted("SendDiagnosticInfoTests", text), Log.Message)
        For Each name As String In Log.getFilesByDate(Date.Today, Date.Today)
            If ReadLog(name).Contains(text) Then Return name
        Next
        Throw New InvalidOperationException("not logged")
    End Function

    Private Shared Function ReadLog(name As String) As String
        Dim plain As String = If(name.EndsWith(".dat"), LogEncryption.DecryptLogFile(name), name)
        Try
            Using reader As New StreamReader(New FileStream(plain, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Return reader.ReadToEnd()
            End Using
        Finally
            If plain <> name Then File.Delete(plain)
        End Try
    End Function

    ''' <summary>
    ''' Opens the form, picks the days, presses Send (and closes the form right after it when
    ''' closeAtOnce is set, as the close box does) and waits until the form is done.
    ''' </summary>
    Private Shared Function Send(firstDay As Date, lastDay As Date, Optional closeAtOnce As Boolean = False) As Outcome
        Dim result As New Outcome
        Dim ui As New Thread(
            Sub()
                Dim form As New NordeDor.frmSendDiagnosticInfo()
                Dim status As Label = CType(form.Controls.Find("lblStatus", True)(0), Label)
                Dim watcher As New System.Windows.Forms.Timer With {.Interval = 100}
                ' Message boxes are read (Mono keeps the text in msgbox_text) and dismissed; a run
                ' that ends in "Error" leaves the form open, so it is closed here.
                AddHandler watcher.Tick,
                    Sub()
                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                            Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                            result.Boxes.Add({box.Text, If(text Is Nothing, "", CStr(text.GetValue(box)))})
                            box.Close()
                        Next
                        result.Status = status.Text
                        If status.Text = "Error" Then form.Close()
                    End Sub
                AddHandler form.Shown,
                    Sub()
                        CType(form.Controls.Find("dtpEndDate", True)(0), DateTimePicker).Value = lastDay
                        CType(form.Controls.Find("dtpStartDate", True)(0), DateTimePicker).Value = firstDay
                        CType(form.Controls.Find("btnSend", True)(0), Button).PerformClick()
                        If closeAtOnce Then form.Close()
                    End Sub
                AddHandler form.FormClosed, Sub() result.Closed = True
                watcher.Start()
                Application.Run(form)
                result.Status = status.Text
                result.Worker = form.GetType().GetField("SendThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
                watcher.Stop()
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True ' a form left open by a failed run must not keep the test process alive
        ui.Start()
        Assert.True(ui.Join(300000), "the form did not finish")
        Return result
    End Function

    <Fact>
    Public Sub TwoDaysOfLogsAreUploadedInOrderAndReportedDone()
        UseLogService(True)
        Dim yesterday As String = "yesterday-" & Guid.NewGuid().ToString("N")
        Dim today As String = "today-" & Guid.NewGuid().ToString("N")
        ' Enough random text that the compressed file goes in more than one 100 KB chunk.
        Dim noise(110 * 1024) As Byte
        Dim random As New Random()
        random.NextBytes(noise)
        Dim logFile As String = WriteLog(yesterday & Convert.ToBase64String(noise))
        ' Yesterday's log is a copy of today's file so far, under yesterday's name and date.
        Dim oldFile As String = Path.Combine(Path.GetDirectoryName(logFile), Path.GetFileName(logFile).Substring(0, 2) & Date.Today.AddDays(-1).ToString("yyyyMMdd") & "_120000" & Path.GetExtension(logFile))
        File.Copy(logFile, oldFile, True)
        File.SetLastWriteTime(oldFile, Date.Today.AddDays(-1).AddHours(12))
        made.Add(oldFile)
        WriteLog(today)

        Dim outcome As Outcome = Send(Date.Today.AddDays(-1), Date.Today)

        Assert.True(outcome.Closed)
        Assert.Equal("Complete", outcome.Status)
        Assert.Equal("Upload Successful", Assert.Single(outcome.Boxes)(0))
        ' One upload, marked complete, with the report on its first chunk.
        Dim upload As DirectoryInfo = Assert.Single(Uploads())
        Assert.StartsWith("127.0.0.1__demo__", upload.Name)
        Assert.True(File.Exists(Path.Combine(upload.FullName, "complete")))
        Assert.Contains("Institution:" & vbTab & "demo", File.ReadAllText(Path.Combine(upload.FullName, "report.txt")))
        ' Each file the stand-in put together from its chunks, in the order they came, is the
        ' compressed, encrypted log again: both days are there, yesterday's in several chunks.
        Dim found As New List(Of String)
        For Each sent As FileInfo In upload.GetFiles("*.lyz")
            Dim text As String = File.ReadAllText(New NordeDorCompression().DecompressEncryptFile(sent.FullName))
            If text.Contains(yesterday) AndAlso sent.Length > 100 * 1024 Then found.Add("yesterday")
            If text.Contains(today) Then found.Add("today")
        Next
        Assert.Contains("yesterday", found)
        Assert.Contains("today", found)
    End Sub

    <Fact>
    Public Sub WithTheServiceDownItReportsTheConnectionError()
        UseLogService(False)
        WriteLog("service-down-" & Guid.NewGuid().ToString("N"))

        Dim outcome As Outcome = Send(Date.Today, Date.Today)

        Assert.Equal("Error", outcome.Status)
        Dim box As String() = Assert.Single(outcome.Boxes)
        Assert.Equal("Error", box(0))
        Assert.Equal(Errors.getMessage(Errors.ERR_WEB_CONNECTION_FAILURE), box(1))
    End Sub

    <Fact>
    Public Sub WithNoLogFileInTheChosenDaysNothingIsSentAndItReportsDone()
        UseLogService(True)
        ' Logs exist, only none from that day.
        WriteLog("other-day-" & Guid.NewGuid().ToString("N"))
        Dim day As Date = Date.Today.AddDays(-20)
        Assert.Empty(Log.getFilesByDate(day, day))

        Dim outcome As Outcome = Send(day, day)

        Assert.Equal("Complete", outcome.Status)
        Assert.Equal("Upload Successful", Assert.Single(outcome.Boxes)(0))
        Assert.Empty(Uploads())
    End Sub

    <Fact>
    Public Sub ClosingTheFormDuringTheUploadStopsItQuietly()
        UseLogService(False)
        WriteLog("closed-" & Guid.NewGuid().ToString("N"))

        Dim outcome As Outcome = Send(Date.Today, Date.Today, closeAtOnce:=True)

        ' The upload thread ends on its own, without calling into the closed form (such a call
        ' threw on that thread and ended the whole process).
        Assert.True(outcome.Worker.Join(120000), "the upload did not stop")
        Assert.Empty(outcome.Boxes)
    End Sub
End Class

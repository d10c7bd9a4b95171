Imports System.Reflection
Imports System.Runtime.Serialization
Imports NordeDor.ElviLio.Controls
Imports NordeDor.UI

''' <summary>
''' The file request window's double-click and the audio transfer window's completion time.
''' </summary>
Public Class TransferWindowTests

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    <Fact>
    Public Sub FileRequest_ReceivedProgramsAndScriptsAreNotLaunched()
        ' The check reads no state of the window, whose constructor needs the main window.
        Dim form As Object = FormatterServices.GetUninitializedObject(GetType(frmFileReceive))
        GC.SuppressFinalize(form)
        Dim check As MethodInfo = GetType(frmFileReceive).GetMethod("FileIsExecutableType", Hidden)
        For Each name As String In {"C:\Class\s1_run.cmd", "C:\Class\s1_tool.PS1", "C:\Class\s1_link.lnk", "C:\Class\s1_setup.exe."}
            Assert.True(CBool(check.Invoke(form, New Object() {name})), name)
        Next
        Assert.False(CBool(check.Invoke(form, New Object() {"C:\Class\s1_essay.docx"})))
    End Sub

    <Fact>
    Public Sub Audio_CompletionTimeCountsWholeMinutesPastAnHour()
        Using form As New frmAudio("")
            Dim handle As IntPtr = form.Handle
            Dim callback As MethodInfo = GetType(frmAudio).GetMethod("audioEventCallback", Hidden)
            Dim status As ToolStripItem = DirectCast(form.Controls.Find("dlgStatusStrip", True).Single(), StatusStrip).Items("lblStatusUpdate")
            ' The transfer reports its elapsed milliseconds: 1 h 2 min 3 s.
            callback.Invoke(form, New Object() {New AudioEventData With {.EventType = AudioEventCode.UploadFileComplete, .data = 3723000.0}})
            Assert.EndsWith(": 62, 3", status.Text)
            callback.Invoke(form, New Object() {New AudioEventData With {.EventType = AudioEventCode.DownloadFileComplete, .data = 3723000.0}})
            Assert.EndsWith(": 62, 3", status.Text)
        End Using
    End Sub
End Class

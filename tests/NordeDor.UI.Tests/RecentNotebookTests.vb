Imports System.Reflection
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.UI

''' <summary>
''' The recent notebooks list (RecentlyUsedManager) and the link it keeps for a server notebook,
''' which carries the connection (CommunicationStringManager) the notebook is opened again with.
''' </summary>
Public Class RecentNotebookTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "nd-recent-" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly SettingsProperty As PropertyInfo = GetType(ServerCon).GetProperty("Settings", BindingFlags.NonPublic Or BindingFlags.Static)

    Private Function NewFile(ByVal name As String) As String
        Directory.CreateDirectory(folder)
        Dim p As String = Path.Combine(folder, name & ".dyz")
        File.WriteAllText(p, "")
        Return p
    End Function

    <Fact>
    Public Sub List_KeepsNewestFirstOnceEachAndOnlyFilesThatExist()
        Dim recent As New RecentlyUsedManager(Path.Combine(folder, "Recent"))
        Dim a As String = NewFile("a"), b As String = NewFile("b")
        recent.RegisterNewFile(a)
        recent.RegisterNewFile(b)
        recent.RegisterNewFile(a)
        Assert.Equal(New String() {a, b}, recent.GetRecentlyUsed())
        For i As Integer = 1 To RecentlyUsedManager.MaxEntries
            recent.RegisterNewFile(NewFile("n" & i))
        Next
        Assert.Equal(RecentlyUsedManager.MaxEntries, recent.GetRecentlyUsed().Count)
        Assert.DoesNotContain(b, recent.GetRecentlyUsed())
        File.Delete(Path.Combine(folder, "n10.dyz"))
        Assert.Equal(Path.Combine(folder, "n9.dyz"), recent.GetRecentlyUsed().First())
    End Sub

    <Fact>
    Public Sub ServerNotebook_LinkCarriesTheConnectionItOpensWith()
        SettingsProperty.SetValue(Nothing, New NordeDorSettings With {.Server = "127.0.0.1", .Port = 18080, .ShortName = "demo"})
        Dim classId As String = Guid.NewGuid().ToString()
        Dim recent As New RecentlyUsedManager(folder)
        recent.RegisterNewServerFile("Week 1", CommunicationStringManager.GetCommunicationString(), classId, "Biology", "teacher", False)

        Dim link As String = recent.GetRecentlyUsed().Single()
        Dim conn As String = Nothing, cid As String = Nothing, cname As String = Nothing, nb As String = Nothing, owner As String = Nothing
        Dim isShared As Boolean
        Assert.True(New ServerNotebookLink().GetInfoFromLink(link, conn, cid, cname, nb, owner, isShared))
        Assert.Equal({classId, "Biology", "Week 1", "teacher"}, {cid, cname, nb, owner})

        SettingsProperty.SetValue(Nothing, New NordeDorSettings())
        CommunicationStringManager.SetCommunicationSettings(conn)
        Dim restored As NordeDorSettings = SettingsProperty.GetValue(Nothing)
        Assert.Equal({"127.0.0.1", "18080", "demo"}, {restored.Server, CStr(restored.Port), restored.ShortName})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub
End Class

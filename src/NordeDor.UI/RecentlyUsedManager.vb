Imports System.ComponentModel
Imports System.IO
Imports NordeDor.Common

''' <summary>
''' Keeps the list of recently used notebooks, newest first, for the Recent Notebooks buttons. A
''' local notebook is listed by its path. A server notebook is listed by a .dlnk link file, written
''' in the user's Recent folder, that LoadClass opens (it asks for sign-on with the stored
''' connection, class and notebook name).
''' </summary>
Public Class RecentlyUsedManager

    ''' <summary>
    ''' How many notebooks the list keeps.
    ''' </summary>
    Public Const MaxEntries As Integer = 10

    Private Const ListFileName As String = "recent.txt"
    Private Const LinkExtension As String = ".dlnk"

    Private Shared m_Instance As RecentlyUsedManager
    Private Shared ReadOnly InstanceLock As New Object
    Private ReadOnly ListLock As New Object
    Private ReadOnly m_Folder As String

    Public Shared ReadOnly Property Instance As RecentlyUsedManager
        Get
            SyncLock InstanceLock
                If m_Instance Is Nothing Then
                    m_Instance = New RecentlyUsedManager(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "NordeDor", "Recent"))
                End If
                Return m_Instance
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The list and the link files live in folder.
    ''' </summary>
    Public Sub New(ByVal folder As String)
        m_Folder = folder
    End Sub

    ''' <summary>
    ''' Puts a local notebook at the top of the list.
    ''' </summary>
    Public Sub RegisterNewFile(ByVal filePath As String)
        If String.IsNullOrEmpty(filePath) Then Return
        AddToTop(Path.GetFullPath(filePath))
    End Sub

    ''' <summary>
    ''' Writes the link of a server notebook and puts it at the top of the list.
    ''' </summary>
    Public Sub RegisterNewServerFile(ByVal nbName As String, ByVal commString As String, ByVal classId As String, ByVal className As String, ByVal userId As String, ByVal isShared As Boolean)
        Dim linkPath As String = ServerLinkPath(nbName, classId)
        Directory.CreateDirectory(Path.GetDirectoryName(linkPath))
        If New ElviLio.Client.ServerNotebookLink().CreateLink(linkPath, commString, classId, className, nbName, userId, isShared) Then
            AddToTop(linkPath)
        Else
            Log.WriteError("Could not write the recent link for server notebook " & nbName)
        End If
    End Sub

    ''' <summary>
    ''' Drops a server notebook (one that no longer opens) from the list and deletes its link.
    ''' </summary>
    Public Sub UnregisterServerFile(ByVal nbName As String, ByVal commString As String, ByVal classId As String, ByVal className As String, ByVal userId As String)
        Dim linkPath As String = ServerLinkPath(nbName, classId)
        SyncLock ListLock
            Dim entries As List(Of String) = ReadList()
            entries.RemoveAll(Function(p) String.Equals(p, linkPath, StringComparison.OrdinalIgnoreCase))
            WriteList(entries)
            If File.Exists(linkPath) Then File.Delete(linkPath)
        End SyncLock
    End Sub

    ''' <summary>
    ''' BackgroundWorker.DoWork handler: the result is the list, newest first, without entries whose
    ''' file is gone.
    ''' </summary>
    Public Sub LoadRecentlyUsed(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        e.Result = GetRecentlyUsed()
    End Sub

    ''' <summary>
    ''' The listed notebooks that still exist, newest first.
    ''' </summary>
    Public Function GetRecentlyUsed() As List(Of String)
        SyncLock ListLock
            Return ReadList().Where(Function(p) File.Exists(p)).ToList()
        End SyncLock
    End Function

    Private Sub AddToTop(ByVal entry As String)
        SyncLock ListLock
            Dim entries As List(Of String) = ReadList()
            entries.RemoveAll(Function(p) String.Equals(p, entry, StringComparison.OrdinalIgnoreCase))
            entries.Insert(0, entry)
            If entries.Count > MaxEntries Then entries.RemoveRange(MaxEntries, entries.Count - MaxEntries)
            WriteList(entries)
        End SyncLock
    End Sub

    Private Function ServerLinkPath(ByVal nbName As String, ByVal classId As String) As String
        Return Path.Combine(m_Folder, ElviLio.Client.GlobalHelpers.StripInvalidPathChars(classId), ElviLio.Client.GlobalHelpers.StripInvalidPathChars(nbName) & LinkExtension)
    End Function

    Private Function ReadList() As List(Of String)
        Dim listPath As String = Path.Combine(m_Folder, ListFileName)
        If Not File.Exists(listPath) Then Return New List(Of String)
        Return File.ReadAllLines(listPath).Where(Function(l) l.Trim().Length > 0).ToList()
    End Function

    Private Sub WriteList(ByVal entries As List(Of String))
        Directory.CreateDirectory(m_Folder)
        File.WriteAllLines(Path.Combine(m_Folder, ListFileName), entries)
    End Sub

End Class

' Shows the all-users and current-user Start Menu folders as one tree in a user control and
' reports the chosen program's ApplicationInfo through FileDoubleClickedEvent or
' SelectedApplicationInfo. Reset clears the tree and image list, then builds the root level. Each
' folder's contents are loaded one level ahead. Deeper folders get a placeholder child, and
' AfterExpand swaps it for the real contents. Each TreeNode's Tag holds a FolderNode, a FolderNode
' array for merged same-named folders, or a FileNode, and the handlers read that Tag. Icons live
' in imgTree under string keys: the three static icons use "0" to "2", and each program icon takes
' the next number from ImageKeyTree.
#Region "Imports..."

Imports System.IO
Imports DevComponents.DotNetBar
Imports NordeDor.Common

#End Region

Public Class StartMenuBrowser

#Region "Private Enumerations..."

    Private Enum NodeType
        FOLDER
        FILE
    End Enum

#End Region

#Region "Private Classes..."

    ''' <summary>
    ''' Data holder kept in a TreeNode's Tag rather than shown itself. It carries the path, the
    ''' display name, whether the entry is a folder or a file, and the ApplicationInfo handed out on
    ''' selection or double-click. The inherited ImageKey and SelectedImageKey hold the icon keys
    ''' chosen while loading, and callers copy them onto the TreeNode.
    ''' </summary>
    Private MustInherit Class ExTreeNode
        Inherits System.Windows.Forms.TreeView


        Public Sub New()
            '//
        End Sub

        Public Sub New(ByVal inNodePath As String,
                       ByVal InNodeName As String)
            Path = inNodePath
            PublicName = InNodeName
        End Sub

#Region "Private methods..."

        Private m_sPath As String = String.Empty
        Private m_Type As NodeType = NodeType.FOLDER
        Private m_bDirectoryLoaded As Boolean = False
        Private m_sName As String = String.Empty
        ''' <summary>
        ''' Only file entries use this. CreateNotShortcut fills this default instance for .exe and
        ''' .msc files, while shortcuts replace it with the AppInfoService result.
        ''' </summary>
        Public Application As New NordeDor.Common.ApplicationInfo
#End Region

#Region "Private Properties..."

        Public Property Path() As String
            Get
                Return m_sPath
            End Get
            Set(ByVal Value As String)
                m_sPath = Value
            End Set
        End Property

        Public Property PublicName() As String
            Get
                Return m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        Public Property MyType() As NodeType
            Get
                Return m_Type
            End Get
            Set(ByVal Value As NodeType)
                m_Type = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The TreeNode text in LoadObjectsIntoNode and Application.Name in CreateNotShortcut both
        ''' come from here.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return PublicName
        End Function
    End Class

    Private Class FileNode
        Inherits ExTreeNode

        Public Sub New()
            '//
        End Sub

        Public Sub New(ByVal inNodePath As String,
                       ByVal inNodeName As String)
            Path = inNodePath
            PublicName = inNodeName
            MyType = NodeType.FILE
        End Sub

    End Class

    Private Class FolderNode
        Inherits ExTreeNode

        Public Sub New()
            '//
        End Sub

        Public Sub New(ByVal inNodePath As String,
                       ByVal inNodeName As String)
            Path = inNodePath
            PublicName = inNodeName
            MyType = NodeType.FOLDER
            ' Every folder starts with the closed-folder key "0".
            ImageKey = ICONFOLDER.ToString
        End Sub
    End Class
#End Region

#Region "Private constants..."

    ''' <summary>
    ''' These serve both as indexes into imgStatic and, through ToString, as the keys "0", "1" and
    ''' "2" in imgTree.
    ''' </summary>
    Private Const ICONFOLDER As Integer = 0
    Private Const ICONFOLDEROPEN As Integer = 1
    Private Const ICONFILEDEFAULT As Integer = 2
    ''' <summary>
    ''' This is the last key taken by a static icon, so program icons count up from the next number.
    ''' </summary>
    Private Const IMAGESTARTPOS As Integer = 2
    ''' <summary>
    ''' Text of the placeholder child put under unloaded folders so they show an expand button.
    ''' AfterExpand recognises the placeholder only by this text.
    ''' </summary>
    Private Const TEMPNODESTRING As String = "NORDEDOR/TEMP/NODE"

#End Region

#Region "Private variables..."

    ''' <summary>
    ''' When True, plain .msc files and shortcuts whose AppPath ends in .msc are hidden. It is read
    ''' only while loading, so a change shows after the next Reset.
    ''' </summary>
    Private m_ShowOnlyExecutablePrograms As Boolean = False

#End Region

#Region "Event Handlers..."

    Public Delegate Sub FileDoubleClickedEventDel(ByVal appinfo As NordeDor.Common.ApplicationInfo)

    ''' <summary>
    ''' Raised by a double-click on a FILE entry, passing that entry's ApplicationInfo.
    ''' </summary>
    Public Event FileDoubleClickedEvent As FileDoubleClickedEventDel
#End Region

#Region "Private Properties..."

    Private Property ImageKeyTree() As Integer
        Get
            Return m_ImageKeyTree
        End Get
        Set(ByVal Value As Integer)
            m_ImageKeyTree = Value
        End Set
    End Property

#End Region

#Region "Public Properties..."

    ''' <summary>
    ''' Returns Nothing unless the selected node's Tag is a single FILE entry. Folders, merged
    ''' folder arrays and placeholders all give Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedApplicationInfo() As NordeDor.Common.ApplicationInfo
        Get
            SelectedApplicationInfo = Nothing
            If tvStartMenu.SelectedNode IsNot Nothing Then
                If TypeOf (tvStartMenu.SelectedNode.Tag) Is ExTreeNode Then
                    Dim currentExTreeNode As ExTreeNode = DirectCast(tvStartMenu.SelectedNode.Tag, ExTreeNode)
                    If currentExTreeNode.MyType = NodeType.FILE Then
                        SelectedApplicationInfo = currentExTreeNode.Application
                    End If
                End If
            End If
        End Get
    End Property


    Public Property ShowOnlyExecutablePrograms() As Boolean
        Get
            Return m_ShowOnlyExecutablePrograms
        End Get
        Set
            m_ShowOnlyExecutablePrograms = Value
        End Set
    End Property

#End Region

#Region "UI Events..."

    Private Sub tvStartMenu_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStartMenu.AfterCollapse
        ' Returns both the normal and the selected image to the closed-folder icon.
        e.Node.ImageKey = ICONFOLDER.ToString
        e.Node.SelectedImageKey = ICONFOLDER.ToString
    End Sub

    Private Sub tvStartMenu_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStartMenu.AfterExpand
        Try
            e.Node.ImageKey = ICONFOLDEROPEN.ToString
            e.Node.SelectedImageKey = ICONFOLDEROPEN.ToString
            ' A single child carrying the placeholder text means the folder is not loaded yet.
            ' Clearing it first keeps the placeholder out of the loaded list, and folders that are
            ' already loaded are left alone.
            If (e.Node.Nodes.Count = 1) Then
                If (e.Node.Nodes(0).Text = TEMPNODESTRING) Then
                    e.Node.Nodes.Clear()
                    ExpandCurrentNode(e.Node)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An array Tag means several same-named folders share this node, so each directory is loaded
    ''' into it in turn. The later loads merge their same-named subfolders into the earlier ones
    ''' through FindMatchingDirectoryNodeInTransversedTree.
    ''' </summary>
    Private Sub ExpandCurrentNode(ByRef expandedNode As TreeNode)
        If expandedNode.Tag IsNot Nothing AndAlso TypeOf expandedNode.Tag Is FolderNode Then
            Dim fn As FolderNode = DirectCast(expandedNode.Tag, FolderNode)
            ExpandFolderNode(expandedNode, fn)
        ElseIf expandedNode.Tag IsNot Nothing AndAlso TypeOf expandedNode.Tag Is FolderNode() Then
            For Each fn As FolderNode In DirectCast(expandedNode.Tag, FolderNode())
                ExpandFolderNode(expandedNode, fn)
            Next
        End If
    End Sub

    Private Sub ExpandFolderNode(ByRef expandedNode As TreeNode, ByRef fn As FolderNode)
        Dim currentDirInfo As DirectoryInfo = New DirectoryInfo(fn.Path)
        Dim hasFiles As Boolean = False
        ' Depth 1 loads the direct children right away so empty subfolders can be dropped. Folders
        ' one level further down get placeholders instead.
        LoadObjectsIntoNode(currentDirInfo, expandedNode, hasFiles, 1)
    End Sub


    Private Sub tvStartMenu_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvStartMenu.BeforeCollapse
    End Sub


    Private Sub tvStartMenu_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvStartMenu.BeforeExpand
    End Sub


    Private Sub tvStartMenu_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvStartMenu.DoubleClick
        Try
            If tvStartMenu.SelectedNode IsNot Nothing Then
                ' Only FILE entries raise the event. A double-click on a folder node raises
                ' nothing.
                Dim exNode As ExTreeNode = DirectCast(tvStartMenu.SelectedNode.Tag, ExTreeNode)
                If (exNode.MyType = NodeType.FILE) Then
                    RaiseEvent FileDoubleClickedEvent(exNode.Application)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Frees the tree icons when the control is disposed. Any error here is swallowed.
    ''' </summary>
    Private Sub StartMenuBrowser_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            If (Not imgTree Is Nothing) Then
                imgTree.Images.Clear()
                imgTree = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Dim _Is64Bits As Boolean = False
    ''' <summary>
    ''' Read once when the control is created, and copied into ApplicationInfo for .exe and .msc
    ''' entries.
    ''' </summary>
    Dim _SystemVersionMajor As Integer = Environment.OSVersion.Version.Major

    Private Sub StartMenuBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An 8-byte pointer means the process runs as 64-bit. The flag is set only on Load, so
        ' entries built by a Reset before Load carry False.
        If IntPtr.Size = 8 Then
            _Is64Bits = True
        End If
    End Sub

#End Region

#Region "Public methods..."

    ''' <summary>
    ''' Rebuilds the whole tree synchronously. DoEvents lets the loading label paint before the
    ''' blocking load; ExpandRootFolderNode and the next line both hide it afterwards.
    ''' </summary>
    Public Sub Reset()
        Initialize()
        lblLoading.Visible = True
        Application.DoEvents()
        LoadStartMenuDirectory()
        lblLoading.Visible = False
    End Sub

#End Region

#Region "Private properties..."

    Private m_ImageKeyTree As Integer = IMAGESTARTPOS
    Private m_ImageKeyList As Integer = 2

#End Region

#Region "Private methods..."

    Private Sub Initialize()
        ' Restarts key numbering at the static icons, matching the image list that is cleared
        ' next.
        ImageKeyTree = IMAGESTARTPOS

        InitializeStartmenuTreeView()
    End Sub

    ''' <summary>
    ''' Clearing imgTree drops every program icon as well, so the three static keys are re-added
    ''' before any node is created.
    ''' </summary>
    Private Sub InitializeStartmenuTreeView()
        '
        ' Remove all current nodes
        '
        tvStartMenu.Nodes.Clear()

        '
        ' Remove all current Images
        '
        imgTree.Images.Clear()

        '
        ' Re-add basic icons
        '
        imgTree.Images.Add(ICONFOLDER.ToString(), imgStatic.Images(ICONFOLDER))
        imgTree.Images.Add(ICONFOLDEROPEN.ToString(), imgStatic.Images(ICONFOLDEROPEN))
        imgTree.Images.Add(ICONFILEDEFAULT.ToString(), imgStatic.Images(ICONFILEDEFAULT))
    End Sub

    Private Sub LoadStartMenuDirectory()
        Try

            Dim sCurrentUsersStartDir As String = String.Empty
            Dim sStartDir As String = String.Empty
            ' Windows major version 6 and later keep the all-users Start Menu under the common
            ' application data folder; earlier versions keep it under the all-users profile.
            If (Environment.OSVersion.Version.Major >= 6) Then
                sCurrentUsersStartDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\Microsoft\\Windows\\Start Menu"
            Else
                sCurrentUsersStartDir = Environment.ExpandEnvironmentVariables("%allusersprofile%") + "\\Start Menu"
            End If
            ' The current user's Start Menu is passed second, so its root folders merge into
            ' same-named all-users folders.
            sStartDir = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
            '
            ' Note that if we do not return a proper Start Directory then return
            '
            If String.IsNullOrEmpty(sCurrentUsersStartDir) Then Return

            '
            ' Go and load tree with detected items
            '
            If LoadTreeWithStartMenuObjects(sCurrentUsersStartDir, sStartDir) = 0 Then
                ' LoadTreeWithStartMenuObjects returns 0 on every path, so the first root folder
                ' is expanded after each load.
                ExpandRootFolderNode()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the root level from the entries of both Start Menu directories. A root folder is
    ''' added only if it ends up with content. A folder whose name is already at the root is loaded
    ''' into that existing node instead of getting a second node. Valid root files are appended
    ''' unsorted.
    ''' </summary>
    Private Function LoadTreeWithStartMenuObjects(ByVal inDir As String,
                                                  ByVal inUserDir As String) As Integer

        Dim ret As Integer = 0

        Try

            Dim fsiArray() As FileSystemInfo = Nothing
            Try
                NordeDor.Common.ApplicationInfo.GetFileSystemInfos(inDir, fsiArray)
                NordeDor.Common.ApplicationInfo.GetFileSystemInfos(inUserDir, fsiArray)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try


            For Each fsi As FileSystemInfo In fsiArray
                ' Each entry has its own Try, so a failing entry is logged and skipped while the
                ' rest still load.
                Try
                    If (fsi.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                        '// Directory
                        Dim di As New DirectoryInfo(fsi.FullName)
                        Dim fn As New FolderNode(di.FullName, di.Name)
                        Dim tn As New TreeNode(fn.PublicName)
                        ' On a match, tn is replaced by the existing root node, so the load below
                        ' adds this directory's contents into that node.
                        Dim exists As Boolean = FindMatchingDirectoryNodeInTree(tn)
                        Dim hasFiles As Boolean = False
                        If LoadObjectsIntoNode(di, tn, hasFiles, 1) <> 0 Then Continue For
                        ' A matched node is already in the tree and keeps its original Tag. A new
                        ' folder with nothing valid inside is dropped.
                        If hasFiles AndAlso Not exists Then
                            tn.Tag = fn
                            tn.ImageKey = fn.ImageKey
                            AddNodeToTree(tn)
                        End If
                    Else
                        Dim fi As New FileInfo(fsi.FullName)
                        Dim fn As New FileNode(fi.FullName, fi.Name)
                        Dim isValid As Boolean = False
                        If GetFileInfoObject(fi, fn, isValid) = 0 Then
                            If isValid Then
                                Dim tn As New TreeNode(fn.PublicName)
                                tn.Tag = fn
                                tn.ImageKey = fn.ImageKey
                                tn.SelectedImageKey = fn.SelectedImageKey
                                AddNodeToTree(tn)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            Next

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Decides whether a file becomes a program entry and fills inFn with its ApplicationInfo, name
    ''' and icon keys. Shortcuts are resolved by AppInfoService and named after the result's
    ''' ToString. An .exe, or an .msc unless ShowOnlyExecutablePrograms is set, is described by
    ''' CreateNotShortcut. Any other extension leaves inIsValidFile False. The return stays 0 and
    ''' errors are only logged.
    ''' </summary>
    Private Function GetFileInfoObject(ByVal inFile As FileInfo,
                                       ByRef inFn As FileNode,
                                       ByRef inIsValidFile As Boolean) As Integer

        Dim ret As Integer = 0

        Try
            inIsValidFile = False
            If (IsFileShortcut(inFile.Extension)) Then
                Dim appInfoService As New NordeDor.ModernUITools.AppInfoService
                inFn.Application = appInfoService.AppInfoFromFileInfo(inFile)
                If inFn.Application IsNot Nothing AndAlso ShouldAllowApp(inFn) Then
                    inFn.PublicName = inFn.Application.ToString
                    inIsValidFile = True
                End If
            ElseIf IsValidFileExt(inFile.Extension) Then
                CreateNotShortcut(inFile, inFn)
                inIsValidFile = True
            End If

            If inIsValidFile Then
                ' imgKey keeps ICONFOLDER if the icon add fails, because AddImageToTreeImageList
                ' returns 0 either way.
                Dim imgKey As Integer = ICONFOLDER

                If inFn.Application.AppIcon IsNot Nothing Then
                    If AddImageToTreeImageList(inFn.Application.AppIcon, imgKey) = 0 Then
                        inFn.ImageKey = imgKey.ToString
                        inFn.SelectedImageKey = imgKey.ToString
                        ' Exit Try skips the default-icon assignment below once a program icon has
                        ' been stored.
                        Exit Try
                    End If
                End If

                inFn.ImageKey = ICONFILEDEFAULT.ToString
                inFn.SelectedImageKey = ICONFILEDEFAULT.ToString
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return ret
    End Function

    Private Function ShouldAllowApp(ByVal inFn As FileNode) As Boolean
        ' Only shortcuts pass through here. For example, a shortcut whose AppPath ends in
        ' "compmgmt.msc" is hidden when only executables are wanted.
        If (m_ShowOnlyExecutablePrograms AndAlso inFn.Application.AppPath.EndsWith(".msc", StringComparison.InvariantCultureIgnoreCase)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Describes a plain .exe or .msc from the file itself. Path, target and file name all point at
    ''' the file, the working directory is its folder, and the icon comes from the associated shell
    ''' icon.
    ''' </summary>
    Private Sub CreateNotShortcut(ByVal inFile As FileInfo, ByVal inFn As FileNode)
        With inFn.Application
            .AppPath = inFile.FullName
            If inFn.PublicName.EndsWith(".lnk") Then
                inFn.PublicName = inFn.PublicName.Substring(0, inFn.PublicName.IndexOf(".lnk"))
            End If
            ' Takes PublicName, for example "calc.exe" for that file.
            .Name = inFn.ToString
            .FileName = inFile.Name
            .Arguments = String.Empty
            .Description = String.Empty
            .TargetPath = inFile.FullName
            ' If the working directory or the icon cannot be set, the failure is logged and the
            ' entry is still accepted by GetFileInfoObject.
            Try
                .WorkingDirectory = inFile.DirectoryName
                .WindowStyle = 2
                .AppIcon = Drawing.Icon.ExtractAssociatedIcon(inFile.FullName)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            Try
                Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(inFile.FullName)
                ' InternalName comes from the version resource, falling back to the file name when
                ' that value is empty or unreadable.
                If Not String.IsNullOrEmpty(info.InternalName) Then
                    .InternalName = info.InternalName
                Else
                    .InternalName = inFile.Name
                End If
            Catch ex As Exception
                Log.WriteException(ex)
                .InternalName = inFile.Name
            End Try

            .is64Bits = _Is64Bits
            .SystemVersionMajor = _SystemVersionMajor
        End With
    End Sub

    Private Function IsValidFileExt(ByVal inExtension As String) As Boolean
        ' Extension includes the dot and the match ignores case, so ".EXE" is accepted. An .msc
        ' passes only while ShowOnlyExecutablePrograms is False.
        If inExtension.EndsWith(".exe", StringComparison.InvariantCultureIgnoreCase) OrElse
        (Not ShowOnlyExecutablePrograms AndAlso inExtension.EndsWith(".msc", StringComparison.InvariantCultureIgnoreCase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsFileShortcut(ByVal inExtension As String) As Boolean
        Return inExtension.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Adds the icon under the next numeric key and returns that key through inKey. For example,
    ''' after Initialize ImageKeyTree is 2, so the first icon gets "3" and the next "4". Keys are
    ''' not reused until Initialize resets the counter, so each program gets its own image.
    ''' </summary>
    Private Function AddImageToTreeImageList(ByRef ico As Drawing.Icon,
                                             ByRef inKey As Integer) As Integer

        Dim ret As Integer = 0

        Try

            ImageKeyTree += 1
            imgTree.Images.Add(ImageKeyTree.ToString, ico)
            inKey = ImageKeyTree

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Fills inTn with a directory's subfolders, sorted ahead of its valid program files, and sets
    ''' inHasFiles when inTn ends up with any child. Above depth 0, each subfolder is loaded at once
    ''' one level lower and kept only if it is non-empty. At depth 0, subfolders are added unchecked
    ''' with a placeholder. A subfolder whose name already exists under inTn is merged into that
    ''' node.
    ''' </summary>
    Private Function LoadObjectsIntoNode(ByRef inDir As DirectoryInfo,
                                         ByRef inTn As TreeNode,
                                         ByRef inHasFiles As Boolean,
                                         Optional inMaxRecursion As Integer = 0) As Integer

        Dim ret As Integer = 0

        Try

            For Each d As DirectoryInfo In inDir.GetDirectories
                Dim hasFiles As Boolean = False
                Dim fn As New FolderNode(d.FullName, d.Name)
                Dim tn As New TreeNode(fn.ToString)
                '
                ' Check if we should add a separate node
                ' or just one for the new subfolder
                '
                Dim exists As Boolean = FindMatchingDirectoryNodeInTransversedTree(tn, inTn)
                If (inMaxRecursion > 0) Then
                    If LoadObjectsIntoNode(d, tn, hasFiles, inMaxRecursion - 1) = 0 Then
                        If hasFiles Then
                            ' The existing node now stands for two directories, and storing both
                            ' in an array lets ExpandCurrentNode load each of them later.
                            If exists AndAlso tn.Tag IsNot Nothing AndAlso TypeOf tn.Tag Is FolderNode Then
                                Dim nodeArray(1) As FolderNode
                                nodeArray(0) = tn.Tag
                                nodeArray(1) = fn
                                tn.Tag = nodeArray
                            Else
                                tn.Tag = fn
                                tn.ImageKey = fn.ImageKey
                                Dim index As Integer = CalculateFolderNodeInsertionIndex(inTn, tn)
                                inTn.Nodes.Insert(index, tn)
                            End If
                        End If
                    End If
                ElseIf exists AndAlso tn.Tag IsNot Nothing AndAlso TypeOf tn.Tag Is FolderNode Then
                    Dim nodeArray(1) As FolderNode
                    nodeArray(0) = tn.Tag
                    nodeArray(1) = fn
                    tn.Tag = nodeArray
                Else
                    tn.Tag = fn
                    tn.ImageKey = fn.ImageKey
                    ' The placeholder gives the node an expand button; AfterExpand replaces it
                    ' with the real contents.
                    Dim tempNode As New TreeNode(TEMPNODESTRING)
                    tn.Nodes.Add(tempNode)
                    Dim index As Integer = CalculateFolderNodeInsertionIndex(inTn, tn)
                    inTn.Nodes.Insert(index, tn)
                End If
            Next

            For Each f As FileInfo In inDir.GetFiles
                Dim isValid As Boolean = False
                Dim fn As New FileNode(f.FullName, f.Name)
                If GetFileInfoObject(f, fn, isValid) = 0 Then
                    If isValid Then
                        inHasFiles = True
                        Dim tn As New TreeNode(fn.PublicName)
                        tn.Tag = fn
                        tn.ImageKey = fn.ImageKey
                        tn.SelectedImageKey = fn.SelectedImageKey
                        Dim index As Integer = CalculateFileNodeInsertionIndex(inTn, tn)
                        inTn.Nodes.Insert(index, tn)
                    End If
                End If
            Next

            ' A folder holding only subfolders, including ones that still carry a placeholder,
            ' also counts as non-empty, so its caller keeps it.
            If Not inHasFiles AndAlso inTn.Nodes.Count > 0 Then
                inHasFiles = True
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns the position among folder children that keeps folders in ascending text order.
    ''' Non-folder children are skipped without counting. Because files are always inserted after
    ''' folders, the result stays inside the folder block. Example: for folders "Accessories" and
    ''' "Games", inserting "Business" counts Accessories, stops at Games and gives 1.
    ''' </summary>
    Private Function CalculateFolderNodeInsertionIndex(ByRef masterNode As TreeNode, ByRef insertionNode As TreeNode) As Integer
        Dim index As Integer = 0

        For Each treeNode As TreeNode In masterNode.Nodes
            If treeNode.Tag Is Nothing Then Continue For
            If Not (TypeOf (treeNode.Tag) Is FolderNode OrElse TypeOf treeNode.Tag Is FolderNode()) Then Continue For
            If treeNode.Text.CompareTo(insertionNode.Text) >= 0 Then
                Exit For
            End If
            index += 1
        Next

        Return index
    End Function

    ''' <summary>
    ''' Unlike the folder version, every child before the stop point is counted, so a file lands
    ''' after all folders and before the first file that compares equal or greater. Example: for
    ''' [Accessories folder, Calc file, Paint file], inserting "Notepad" counts the folder and Calc,
    ''' stops at Paint and gives 2.
    ''' </summary>
    Private Function CalculateFileNodeInsertionIndex(ByRef masterNode As TreeNode, ByRef insertionNode As TreeNode) As Integer
        Dim index As Integer = 0

        For Each treeNode As TreeNode In masterNode.Nodes
            If treeNode.Tag IsNot Nothing Then
                If TypeOf (treeNode.Tag) Is FileNode OrElse TypeOf treeNode.Tag Is FileNode() Then
                    If treeNode.Text.CompareTo(insertionNode.Text) >= 0 Then
                        Exit For
                    End If
                End If
            End If
            index += 1
        Next

        Return index
    End Function

    ''' <summary>
    ''' Appends at the root without sorting. The reference check keeps the same node from being
    ''' added twice.
    ''' </summary>
    Private Sub AddNodeToTree(ByRef inNode As TreeNode)
        If Not tvStartMenu.Nodes.Contains(inNode) Then
            tvStartMenu.Nodes.Add(inNode)
        End If
    End Sub

    ''' <summary>
    ''' Looks only at root nodes whose Tag is a single FolderNode and matches them on display text.
    ''' On success, inNode is swapped for the found node through ByRef.
    ''' </summary>
    Private Function FindMatchingDirectoryNodeInTree(ByRef inNode As TreeNode) As Boolean

        For Each tn As TreeNode In tvStartMenu.Nodes
            If tn.Tag IsNot Nothing AndAlso TypeOf tn.Tag Is FolderNode AndAlso
            tn.Text = inNode.Text Then
                inNode = tn
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Same match as FindMatchingDirectoryNodeInTree, but among the children of treeToTransverse.
    ''' </summary>
    Private Function FindMatchingDirectoryNodeInTransversedTree(ByRef inNode As TreeNode, ByRef treeToTransverse As TreeNode) As Boolean
        For Each tn As TreeNode In treeToTransverse.Nodes
            If tn.Tag IsNot Nothing AndAlso TypeOf tn.Tag Is FolderNode AndAlso
            tn.Text = inNode.Text Then
                inNode = tn
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Expands only the first root node tagged with a single folder. Root folders are already
    ''' loaded, so AfterExpand only switches that node's icon.
    ''' </summary>
    Private Sub ExpandRootFolderNode()
        Try
            lblLoading.Visible = False
            For i As Integer = 0 To tvStartMenu.Nodes.Count - 1
                If TypeOf (tvStartMenu.Nodes(i).Tag) Is FolderNode Then
                    tvStartMenu.Nodes(i).Expand()
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region

End Class

' Serves as the base for the explorer's list views. It holds a server-filled data set, the column
' headers and the list of data columns to show, and turns the rows of the table named DEX into
' ListView items. A derived view sets ItemKind and NumColumns, calls SetUp to create the headers,
' and fills their text and IncludedItems. It then calls ReloadItems to fill ViewData, and
' DisplayItems must come after that, since it reads ViewData and calls the overridable
' BuildListItem and GetIcon for each row. FindString and ToFlag supply the row lookups behind the
' class, session, media and block queries.
Imports NordeDor.ElviLio
Imports System.Data.SqlClient
Imports NordeDor.Common

Public Class ViewClass

#Region "Class variables"
    ''' <summary>
    ''' Replaced by each ReloadItems; display and every lookup read its DEX table.
    ''' </summary>
    Protected ViewData As DataSet
    Protected ClassIsActive As Boolean
    Protected classIsInSession As Boolean


    Protected ColumnNames() As ColumnHeader
    Protected ListItems() As ListViewItem


    Protected NumColumns As Short
    Protected IncludedItems() As String
    Protected ItemKind As itemType
    ''' <summary>
    ''' Nothing here gives Guid.Empty until a view assigns it; BlockUser and the notebook reload
    ''' send it to the server.
    ''' </summary>
    Protected ClassID As Guid = Nothing
    ''' <summary>
    ''' The file count and size total are only added to by the notebook view and are reset in
    ''' DisplayItems.
    ''' </summary>
    Protected iNumFiles As Integer
    Protected iTotalFileSize As Integer

    'whether or not the class uses media
    Protected usingMedia As Boolean

#End Region

#Region "Props"
    ''' <summary>
    ''' GetIcon's result is assigned to ImageIndex, so each value is also a position in the list's
    ''' image list; no member has the value 2.
    ''' </summary>
    Protected Enum itemType
        classroom = 0
        notebook = 1
        insession = 3
        blocked = 4
        signedup = 5
        user = 6
        blockedUser = 7
        sharednotebook = 8
    End Enum

    Public Property IsClassActive() As Boolean
        Get
            Return ClassIsActive
        End Get
        Set(ByVal Value As Boolean)
            ClassIsActive = Value
        End Set
    End Property
    Public Property IsClassInSession() As Boolean
        Get
            Return classIsInSession
        End Get
        Set(ByVal Value As Boolean)
            classIsInSession = Value
        End Set
    End Property
    Public ReadOnly Property NumFiles() As Integer
        Get
            Return iNumFiles
        End Get
    End Property
    Public ReadOnly Property TotalFileSize() As Integer
        Get
            Return iTotalFileSize
        End Get
    End Property

#End Region

    Public Overridable Function AlreadyEnrolled(ByVal ClassID As Guid) As Boolean
        ' Empty text, from no matching row or no INCLASS column, counts as not enrolled.
        Return ToFlag(FindString("DCLASSID", "INCLASS", ClassID.ToString, ViewData))
    End Function

    Public Overridable Sub BlockUser(ByVal UserName As String)
        Dim nErrorNumber As Integer
        ' Uses the ClassID field, not a parameter, so that field must be set first; the returned
        ' code then goes to ErrorHandling.
        nErrorNumber = ServerCon.Srv.GetCVBlockClassUser(ServerCon.User.gNodeID, UserName, ClassID)
        ErrorHandling(nErrorNumber)
    End Sub
    Protected Overridable Function BuildListItem(ByVal Row As DataRow) As ListViewItem
        Dim NewListItem As New System.Windows.Forms.ListViewItem
        Dim x As Short
        ' UBound gives the last index, so the array has one slot per included column.
        Dim strings(UBound(IncludedItems)) As String
        Try
            For x = 0 To UBound(strings)
                strings(x) = Row(IncludedItems(x))
            Next x
            Return New System.Windows.Forms.ListViewItem(strings)

        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.velravex.ErrorBuildingListOfItems, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' This blank item, created up front, is returned only when reading a row failed.
        Return NewListItem
    End Function
    Public Overridable Function GetClassUsingMedia(ByVal ClassID As Guid) As Boolean
        ' Needs both the user's media permission and a true USEMEDIA value for the class.
        Return ServerCon.User.bAllowMedia AndAlso ToFlag(FindString("DCLASSID", "USEMEDIA", ClassID.ToString, ViewData))
    End Function
    Public Overridable Function GetClassSession(ByVal ClassID As Guid) As Boolean
        ' Only the exact text 1 counts, because unlike ToFlag no CBool conversion is applied.
        Return FindString("DCLASSID", "INSESSION", ClassID.ToString, ViewData).Equals("1")
    End Function
    Public Overridable Sub DisplayItems(ByRef ClassList As ListView)
        ' Layout and painting are held until all rows are in, then released in reverse order.
        ClassList.SuspendLayout()
        ClassList.BeginUpdate()
        ClassList.Columns.Clear()

        ' Widths are set on the headers before the headers are added to the list.
        SetColumnWidths(ClassList)
        ClassList.Columns.AddRange(ColumnNames)
        ClassList.Items.Clear()

        'we are doing some housecleaning if we are the NoteView
        'We need to reset the number of files and total file size.
        If TypeOf Me Is NoteView Then
            iNumFiles = 0
            iTotalFileSize = 0
        End If

        ' With no DEX table the list keeps its headers and shows no rows.
        If ViewData.Tables("DEX") IsNot Nothing Then

            For Each TR As DataRow In ViewData.Tables("DEX").Rows
                Dim ListItem As ListViewItem = BuildListItem(TR)
                ' The enum value is used directly as the image index.
                ListItem.ImageIndex = GetIcon(TR)
                ClassList.Items.Add(ListItem)
            Next TR
        End If
        ClassList.EndUpdate()
        ClassList.ResumeLayout()
    End Sub
    ''' <summary>
    ''' The empty body returns False; views that check names override it.
    ''' </summary>
    Public Overridable Function DoesNameExist(ByVal Name As String) As Boolean

    End Function
    Protected Sub ErrorHandling(ByVal ErrorValue As Integer)

        ' Zero means success, and any other value is treated as an error code.
        If ErrorValue Then
            ' Code 900000102 while signed on shows the message, then signs the session off, but
            ' only if the main form instance exists.
            If ErrorValue = 900000102 And ServerCon.SignedOn = True Then
                MessageBox.Show(NordeDor.Common.Errors.getMessage(ErrorValue), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If frmMyNordeDor.Instance IsNot Nothing Then mdiNORDEDOR.Instance.Session_SignOff()
            ElseIf ErrorValue = 900000102 Then
                'don't show an error message if the server isn't responding and you aren't logged on
            Else
                MessageBox.Show(NordeDor.Common.Errors.getMessage(ErrorValue), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If
    End Sub
    Public Function FindString(ByVal SearchColumnName As String, ByVal ReturnColumnName As String, ByVal ClueString As String, ByVal Viewdata As DataSet) As String
        'takes the ViewData, searches it for searchcolumnname to match cluestring
        'then returns returncolumnname
        If Viewdata.Tables("DEX").Columns.IndexOf(SearchColumnName) = -1 Or Viewdata.Tables("DEX").Columns.IndexOf(ReturnColumnName) = -1 Then Return String.Empty
        ' Returns empty text when either column is absent or no row matches; the first matching
        ' row wins, and its value is converted to text on return.
        For Each ARow As DataRow In Viewdata.Tables("DEX").Rows
            If ARow.Item(SearchColumnName) = ClueString Then Return ARow.Item(ReturnColumnName)
        Next
        Return String.Empty
    End Function
    Protected Function ToFlag(ByVal Value As String) As Boolean
        ' Empty text is False, and anything else goes through CBool, so for example True or 1
        ' gives True.
        Return Value <> String.Empty AndAlso CBool(Value)
    End Function
    Public Overridable Function GetClassName(ByVal ClassID As Guid) As String
        Return FindString("DCLASSID", "NAME", ClassID.ToString, ViewData)
    End Function
    Public Overridable Function GetHeader() As String
        Return "NordeDor Explorer"
    End Function

    Protected Overridable Function GetIcon(ByVal Row As DataRow) As ViewClass.itemType
        Return ItemKind
    End Function
    Public Overridable Function GetUserID(ByVal UserName As String) As Guid
        ' Searches the NAME column for the user name and reads the DCLASSID column of that row as
        ' a GUID.
        Return New Guid(FindString("NAME", "DCLASSID", UserName, ViewData))

    End Function
    Public Overridable Function ModeratorPrivelages(ByVal ClassID As Guid) As Boolean
        ' Only the teacher's class role counts; a member's role, a missing class or column does not.
        Return FindString("DCLASSID", "DCLASSUSERTYPEID", ClassID.ToString, ViewData) = CStr(UserType.TEACHER)
    End Function
    ''' <summary>
    ''' The empty body returns 0; each view overrides it to load its own data.
    ''' </summary>
    Public Overridable Function ReloadItems() As Integer

    End Function
    Public Overridable Sub SetColumnWidths(ByVal classlist As ListView)
        ' Splits the list width evenly after setting aside 10 pixels, so a 610-pixel list with 3
        ' columns gives floor(203.33 - 3.33) = 200 per column.
        Dim width As Integer = Math.Floor(classlist.Width / NumColumns - 10 / NumColumns)
        Dim x As Int16
        For x = 0 To UBound(ColumnNames)
            ColumnNames(x).Width = width
        Next
    End Sub
    Protected Sub SetUp(ByVal Size As Short)
        'dims arrays
        Dim x As Short
        ' ReDim takes the upper bound, so a Size of 2 makes three headers, which is why callers
        ' pass NumColumns - 1.
        ReDim ColumnNames(Size)
        For x = 0 To UBound(ColumnNames)
            ColumnNames(x) = New System.Windows.Forms.ColumnHeader
        Next

    End Sub
    ''' <summary>
    ''' The empty body returns False; the active-class view overrides it.
    ''' </summary>
    Public Overridable Function UserBlocked(ByVal theItem As String) As Boolean

    End Function

End Class

' Lists the notebooks of one class as four-column rows of name, creation date, last-modified date
' and size, built on ViewClass. Building each row also adds to the file count and size total that
' ViewClass exposes. The base DisplayItems resets those totals before it builds rows, so they
' describe the last display pass. Each row carries a NotebookSharedHelper in its Tag, recording
' whether the notebook is shared and who owns it.
Imports System.Data.SqlClient
Imports NordeDor.Common

Public Class NoteView
    Inherits ViewClass


    Public Sub New(ByVal theClassID As Guid, ByRef RetVal As Integer)
        ClassID = theClassID
        ItemKind = itemType.notebook
        NumColumns = 4

        SetUp(NumColumns - 1)


        ColumnNames(0).Text = My.Resources.eldemex.NotebookName
        ColumnNames(1).Text = My.Resources.eldemex.CreationDate
        ColumnNames(2).Text = My.Resources.eldemex.LastModified
        ColumnNames(3).Text = My.Resources.eldemex.Size

        IncludedItems = New String() {"NOTEBOOKNAME", "CREATEDATE", "MODDATE", "SIZE"}
        RetVal = ReloadItems()

    End Sub
    Protected Overrides Function BuildListItem(ByVal Row As DataRow) As ListViewItem
        'ListViewItem(stringarray)
        Dim x As Short
        ' UBound gives the last index, so there is one slot per included item, indexes 0 to 3.
        Dim strings(UBound(IncludedItems)) As String
        Dim sharedHelper As New NotebookSharedHelper()

        Dim d As Date
        For x = 0 To UBound(strings)
            If (IncludedItems(x) = "CREATEDATE") OrElse (IncludedItems(x) = "MODDATE") Then
                d = Convert.ToDateTime(Row(IncludedItems(x)))
                ' Date and time are joined in the current culture's short-date and long-time
                ' formats, with a space between them.
                strings(x) = d.ToShortDateString & " " & d.ToLongTimeString
            ElseIf IncludedItems(x) = "SIZE" Then
                ' Integer division rounds down and then one is added, so 0 gives 1 KB, 1500 gives
                ' 2 KB and 2048 gives 3 KB.
                Dim tempSize As Integer = (Row(IncludedItems(x)) \ 1024) + 1

                strings(x) = tempSize.ToString("N0") & " " & "KB"
                ' Running totals in kilobytes, cleared by the base DisplayItems before the rows
                ' are built.
                iTotalFileSize += tempSize
                iNumFiles += 1

            ElseIf IncludedItems(x) = "NOTEBOOKNAME" Then
                ' Both columns must be present; without them the helper keeps its defaults and the
                ' name is shown without the shared label.
                If Row.Table.Columns.Contains("SHARED") AndAlso Row.Table.Columns.Contains("OWNER") Then
                    sharedHelper.sharedNB = Convert.ToBoolean(Row("SHARED"))
                    ' Owner is stored lower-cased.
                    sharedHelper.owner = Row("OWNER").ToString.ToLower

                    If sharedHelper.sharedNB = True Then
                        'This is a shared notebook
                        strings(x) = Row(IncludedItems(x)) + " " + My.Resources.rallevel.SharedNotebook
                    Else
                        strings(x) = Row(IncludedItems(x))
                    End If

                Else
                    strings(x) = Row(IncludedItems(x))
                End If
            Else
                strings(x) = Row(IncludedItems(x))
            End If

        Next x

        Dim newListItem As New ListViewItem(strings)
        ' The helper goes into the Tag even when the sharing columns were missing; it then holds
        ' an empty owner and False.
        newListItem.Tag = sharedHelper
        Return newListItem

    End Function

    Public Overrides Sub DisplayItems(ByRef ClassList As ListView)
        MyBase.DisplayItems(ClassList)
    End Sub
    Public Overrides Function DoesNameExist(ByVal Name As String) As Boolean
        If ViewData.Tables("DEX") IsNot Nothing Then

            For Each TR As DataRow In ViewData.Tables("DEX").Rows
                ' Only the first included column, the notebook name, is compared, using VB's
                ' equality operator on the row value.
                If TR(IncludedItems(0)) = Name Then
                    Return True
                End If
            Next TR

        End If
        ' Also False when no DEX table was loaded.
        Return False
    End Function

    Protected Overrides Function GetIcon(ByVal Row As DataRow) As ViewClass.itemType

        ' Tables without a SHARED column always get the plain notebook image.
        If Row.Table.Columns.Contains("SHARED") Then
            If CBool(Row("SHARED")) Then
                Return itemType.sharednotebook
            End If
        End If

        Return itemType.notebook
    End Function
    Public Overrides Function ReloadItems() As Integer
        ViewData = New System.Data.DataSet
        ' Each reload replaces the data set, and the server's return code goes straight back to
        ' the caller. ClassID must be set before this runs, as the constructor does.
        Return ServerCon.Srv.GetCVClassNotes(ServerCon.User.gNodeID, ClassID, ViewData)

    End Function
End Class


''' <summary>
''' Holds sharing details for one notebook row. Fields not passed to a constructor keep their empty
''' or False defaults, and BuildListItem never sets dclassid.
''' </summary>
Public Class NotebookSharedHelper
    Public owner As String = String.Empty
    Public sharedNB As Boolean = False
    Public dclassid As String = String.Empty

    Sub New()
    End Sub

    Sub New(ownerIn As String, shareIn As Boolean)
        owner = ownerIn
        sharedNB = shareIn
    End Sub

    Sub New(ownerIn As String, shareIn As Boolean, dclassidIn As String)
        owner = ownerIn
        sharedNB = shareIn
        dclassid = dclassidIn
    End Sub

End Class

' Shows the current node's active classes as three-column list rows of name, description and
' status, built on ViewClass. The constructor creates the headers and names the data columns. It
' then loads rows from the server through ReloadItems and passes that call's return code back
' through RetVal. BuildListItem folds the in-session and blocked flags into one status cell.
' GetIcon picks the row image from the same two flags, and blocked ranks first.
Imports System.Data.SqlClient
Imports NordeDor.Common

Public Class ActiveView
    Inherits ViewClass


    Public Sub New(ByRef RetVal As Integer)
        ClassIsActive = True
        ItemKind = itemType.classroom
        NumColumns = 3

        SetUp(NumColumns - 1)

        ColumnNames(0).Text = My.Resources.eldemex.ClassViewName
        ColumnNames(1).Text = My.Resources.eldemex.Description
        ColumnNames(2).Text = My.Resources.eldemex.Status

        ' Four data columns feed three display columns, because the two flags share the status
        ' cell.
        IncludedItems = New String() {"NAME", "DESCRIPTION", "INSESSION", "BLOCKED"}

        RetVal = ReloadItems()

    End Sub
    Protected Overrides Function BuildListItem(ByVal Row As DataRow) As ListViewItem
        Dim x As Short
        ' UBound minus one gives three slots, indexes 0 to 2, for four included items, so BLOCKED
        ' at index 3 has no slot of its own and writes into slot 2 instead.
        Dim strings(UBound(IncludedItems) - 1) As String
        Try
            For x = 0 To UBound(IncludedItems)
                If IncludedItems(x) <> "INSESSION" AndAlso IncludedItems(x) <> "BLOCKED" Then
                    strings(x) = Row(IncludedItems(x)).ToString()
                ElseIf IncludedItems(x) = "INSESSION" AndAlso Row(IncludedItems(x)) = True Then
                    strings(x) = My.Resources.eldemex.InSession
                ElseIf IncludedItems(x) = "BLOCKED" AndAlso Row(IncludedItems(x)) = True Then
                    strings(x - 1) = My.Resources.eldemex.Blocked
                Else
                    ' Keeps a false BLOCKED flag at index 3 from writing past the last slot.
                    If (x <= UBound(strings)) Then
                        strings(x) = String.Empty
                    End If
                End If

            Next x

            Dim newListItem As New ListViewItem(strings)
            ' The class GUID rides in the Tag so callers can tell which class a selected row
            ' stands for.
            newListItem.Tag = New Guid(Row("DCLASSID").ToString)
            Return newListItem
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(My.Resources.velravex.ErrorBuildingListOfItems, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached only after an error, giving a blank row rather than stopping the whole list.
        Return New ListViewItem
    End Function


    Protected Overrides Function GetIcon(ByVal Row As DataRow) As ViewClass.itemType

        If Row("BLOCKED") = True Then
            Return itemType.blocked
        ElseIf Row("INSESSION") = True Then
            Return itemType.insession
        Else
            Return itemType.classroom
        End If
    End Function
    Public Overrides Function ReloadItems() As Integer
        ViewData = New System.Data.DataSet
        Dim RetVal As Integer = 0
        RetVal = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, ViewData)

        '' update the view data to include whether or not the class is using media
        If RetVal Then Return RetVal
        ' Reached only when the server returned zero, because a nonzero code goes straight back to
        ' the caller; the column is added only if a table came back.
        If ViewData.Tables.Count > 0 Then
            AddMediaColumn(ViewData)
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Create and add the column for displaying if a class is using media
    ''' </summary>
    ''' <param name="ds">The data set in which the table is updated with the media column</param>
    Private Sub AddMediaColumn(ByRef ds As DataSet)

        ' Adds the column once, so repeated reloads do not hit a duplicate name; existing rows
        ' read its default of False.
        If Not ViewData.Tables(0).Columns.Contains("UseMedia") Then
            ' add new column in the DataTable
            Dim mediaColumn As New DataColumn("UseMedia")
            mediaColumn.DefaultValue = False
            ViewData.Tables(0).Columns.Add(mediaColumn)
        End If

    End Sub
    Public Overrides Function UserBlocked(ByVal ClassID As String) As Boolean
        ' An empty lookup, from no matching class or no BLOCKED column, counts as not blocked.
        Return ToFlag(FindString("DCLASSID", "BLOCKED", ClassID, ViewData))
    End Function
End Class

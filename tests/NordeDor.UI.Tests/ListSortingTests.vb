Imports NordeDor.UI

''' <summary>
''' viewItemSorter orders the notebook, panel and search result lists by the clicked column.
''' </summary>
Public Class ListSortingTests

    Private Shared Function Item(ByVal name As String, ByVal column As String) As ListViewItem
        Return New ListViewItem(New String() {name, column})
    End Function

    <Fact>
    Public Sub Dates_NewestFirst_Sizes_ByNumberNotText()
        Dim items As New ArrayList From {Item("old", "2020-03-01"), Item("new", "2024-01-15"), Item("mid", "2022-07-30")}
        items.Sort(New viewItemSorter With {.ColumnIndex = 1, .SortAs = SortType.DateType, .Sorting = SortOrder.Descending})
        Assert.Equal({"new", "mid", "old"}, items.Cast(Of ListViewItem).Select(Function(i) i.Text))

        items = New ArrayList From {Item("big", "100 KB"), Item("small", "9 KB"), Item("mid", "20 KB")}
        items.Sort(New viewItemSorter With {.ColumnIndex = 1, .SortAs = SortType.SizeType, .Sorting = SortOrder.Ascending})
        Assert.Equal({"small", "mid", "big"}, items.Cast(Of ListViewItem).Select(Function(i) i.Text))

        ' Equal sizes compare as equal, so a sort never sees an item as less than itself.
        Dim sizes As New viewItemSorter With {.ColumnIndex = 1, .SortAs = SortType.SizeType, .Sorting = SortOrder.Ascending}
        Assert.Equal(0, sizes.Compare(Item("a", "5 KB"), Item("b", "5 KB")))
    End Sub
End Class

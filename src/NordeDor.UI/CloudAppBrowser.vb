' Shows cloud app bundles in a single-column, headerless list sorted by localized name, with a
' loading label visible until data arrives. LoadListViewFromCloud fills the list and stores each
' bundle as JSON in its item's Tag. A double-click raises AppDoubleClickedEvent with no arguments.
' Reset empties the list and shows the loading label again.
Imports Newtonsoft.Json

Public Class CloudAppBrowser
  ''' <summary>
  ''' Holds the list passed to the last LoadListViewFromCloud call (the same list object, not a
  ''' copy); it stays Nothing until then.
  ''' </summary>
  Dim myApplications As List(Of AppBundleViewModel) = Nothing

  Private Sub CloudAppBrowser_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    lvCloudApps.View = View.Details
    Dim ch As ColumnHeader = New ColumnHeader()
    ch.Text = ""
    ch.Name = "col1"
    ' This one 230-pixel column holds the names; setting HeaderStyle to None hides its empty
    ' header.
    ch.Width = 230
    lvCloudApps.Columns.Add(ch)
    lvCloudApps.HeaderStyle = ColumnHeaderStyle.None
    lvCloudApps.LabelEdit = False
    lvCloudApps.AllowColumnReorder = False
    lvCloudApps.CheckBoxes = False
    lvCloudApps.FullRowSelect = True
    lvCloudApps.GridLines = False
    ' Items are ordered by their text, the localized name, not by their position in apps.
    lvCloudApps.Sorting = SortOrder.Ascending
    lvCloudApps.Scrollable = True
    lblLoading.Visible = True
  End Sub
  Private Sub CloudAppBrowser_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
    Try
    Catch ex As Exception

    End Try
  End Sub

  Public Delegate Sub AppDoubleClickedEventDel()
  Public Event AppDoubleClickedEvent As AppDoubleClickedEventDel

  Private Sub lvCloudApps_DoubleClick(sender As Object, e As System.EventArgs) Handles lvCloudApps.DoubleClick
    RaiseEvent AppDoubleClickedEvent()
  End Sub

  Public Sub LoadListViewFromCloud(ByVal apps As List(Of AppBundleViewModel), ByVal images As System.Windows.Forms.ImageList)
    If lblLoading.Visible = True Then
      lblLoading.Visible = False
    End If
    If lvCloudApps.Items.Count > 0 Then
      lvCloudApps.Items.Clear()
    End If
    myApplications = apps
    Dim li As ListViewItem
    For i As Integer = 0 To apps.Count - 1
      li = New ListViewItem(apps.Item(i).LocalizedName)
      ' The Tag holds JSON text rather than the object, so a reader must deserialize it to get an
      ' AppBundleViewModel back.
      li.Tag = JsonConvert.SerializeObject(apps.Item(i))
      ' Every item uses key "0" and index 0, so all items show the first image of the list that is
      ' attached after the loop.
      li.ImageKey = "0"
      li.ImageIndex = 0
      lvCloudApps.Items.Add(li)
    Next
    lvCloudApps.SmallImageList = images
  End Sub

  Sub Reset()
    Me.lvCloudApps.Items.Clear()
    lblLoading.Visible = True
  End Sub

End Class

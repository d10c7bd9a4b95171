' Lets the user move the open document to a page, either by page number in a spinner or by picking
' a participant row that lists who owns each page. On load the form publishes itself as the shared
' instance, subscribes to document events and the main window's close request, and fills the list.
' The Closing handler undoes all of this. When the active document changes or a panel is added or
' removed, the form runs SetNudBounds and then SetAnswerValues, so the spinner range and the rows
' follow the current document. Header clicks and list refreshes share one sorter through its
' ColumnIndex and SortAs settings.
Imports System.Windows.Forms

Imports NordeDor.ElviLio.Controls
Partial Public Class frmJump
#Region "Member variables"
    ''' <summary>
    ''' Set in Load and cleared in Closing, so Instance is Nothing before the form loads and after
    ''' it closes.
    ''' </summary>
    Private Shared m_Instance As frmJump
#End Region
#Region "Constructor"
    '   Sets the document that this sigle instance window jumps to
    Public Sub New(ByVal doc As UI.frmDocument)
        ' Document must be set before SetNudBounds runs below, because that reads its page count;
        ' a Nothing doc fails there.
        Document = doc
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetNudBounds()
    End Sub

    ''' <summary>
    ''' Replaced whenever another document window becomes active.
    ''' </summary>
    Public Document As frmDocument
    ''' <summary>
    ''' Created in Load and cleaned up in Closing.
    ''' </summary>
    Public DocEvents As DocEvents
#End Region

    Friend Shared ReadOnly Property Instance() As frmJump
        Get
            Return m_Instance
        End Get
    End Property
    Private Sub SetNudBounds()
        ' Maximum is set before Value so that the active page falls inside the new range;
        ' NumericUpDown rejects a Value outside Minimum to Maximum.
        nudPage.Maximum = Document.Inboxes.dScroll.PageCount
        nudPage.Value = Document.Inboxes.dScroll.activePage
    End Sub

    Private Sub frmJump_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On screens 480 pixels tall or less, a more compact layout is used.
        If System.Windows.Forms.Screen.PrimaryScreen IsNot Nothing AndAlso System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height <= 480 Then
            GroupBox1.Location = New System.Drawing.Point(5, 0)
            GroupBox1.Size = New System.Drawing.Size(232, 368)
            btnClose.Location = New System.Drawing.Point(128, 373)
            Me.Size = New System.Drawing.Size(247, 425)
        End If

        ' The instance is published at load rather than at construction.
        m_Instance = Me
        DocEvents = New DocEvents()
        AddHandler DocEvents.ActiveDocChanged, AddressOf DocEvents_ActiveDocChanged
        AddHandler DocEvents.PanelAdded, AddressOf DocEvents_PanelAdded
        AddHandler DocEvents.PanelRemoved, AddressOf DocEvents_PanelRemoved
        ' The main window can ask all tool windows to close; this form then closes itself.
        AddHandler UI.mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow

        SetAnswerValues()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmJump_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Every subscription made in Load is removed here, so a closed form no longer reacts to
        ' document events.
        DocEvents.CleanUp()
        RemoveHandler DocEvents.ActiveDocChanged, AddressOf DocEvents_ActiveDocChanged
        RemoveHandler DocEvents.PanelAdded, AddressOf DocEvents_PanelAdded
        RemoveHandler DocEvents.PanelRemoved, AddressOf DocEvents_PanelRemoved
        RemoveHandler UI.mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub DocEvents_ActiveDocChanged()
        Dim doc As Form
        doc = UI.mdiNORDEDOR.Instance.ActiveMdiChild
        ' The form follows only document windows; if the active child is missing or of another
        ' kind, the form closes.
        If doc IsNot Nothing AndAlso TypeOf doc Is UI.frmDocument Then
            Document = doc
            SetNudBounds()
            SetAnswerValues()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub DocEvents_PanelAdded()
        SetNudBounds()
        SetAnswerValues()
    End Sub


    Private Sub DocEvents_PanelRemoved()
        SetNudBounds()
        SetAnswerValues()
    End Sub


    Private Sub closewindow()
        Me.Close()
    End Sub

    Private Sub btnViewAnswer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewAnswer.Click
        If rbtnNumberJump.Checked Then
            ' Number mode jumps straight to the spinner's page.
            Document.jumpToPanel(Convert.ToInt32(nudPage.Value))
        Else
            ' With no selected row, the click does nothing.
            If partAnswerLv.Items.Count > 0 AndAlso partAnswerLv.SelectedItems.Count > 0 Then
                ' The first column holds the page number as text; for example "12" gives page 12.
                Dim pageNum As Integer = CInt(Val(partAnswerLv.SelectedItems(0).Text))
                If Document IsNot Nothing Then
                    Document.jumpToPanel(pageNum)
                End If
            End If
        End If

    End Sub

    Private Sub partAnswerLv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles partAnswerLv.DoubleClick
        ' A double-click takes the same path as the button.
        btnViewAnswer.PerformClick()
    End Sub

    Private Sub SetAnswerValues()
        ' The refresh must come first, because enableAndDisablePanels reads the row count and
        ' selects row 0.
        refreshAnswers()
        enableAndDisablePanels()
    End Sub

    Private Sub refreshAnswers()
        Dim vals() As String
        Try

            partAnswerLv.Items.Clear()
            ' Rows added below are compared using the type of the column being sorted.
            If lvwColumnSorter.ColumnIndex = 1 Then
                lvwColumnSorter.SortAs = SortType.StringType
            ElseIf lvwColumnSorter.ColumnIndex = 2 Then
                lvwColumnSorter.SortAs = SortType.DateType
            End If
            If (Document IsNot Nothing) Then
                Dim pnum As Integer
                ' Pages are numbered from 1 to PageCount.
                For pnum = 1 To Document.Inboxes.dScroll.PageCount Step 1
                    Dim author As String = ""
                    Dim page = Document.Inboxes.dScroll.Book.GetPages(pnum)
                    ' The preference picks display names or owner ids; for a group-owned page the
                    ' other owners are appended in brackets.
                    If (ServerCon.Preferences IsNot Nothing AndAlso ServerCon.Preferences.StatusUseNames()) Then
                        If page.OwnerName <> "" Then
                            author = page.OwnerName
                            If page.GroupOwned Then
                                author = AppendListToString(page.OwnerNameList, author)
                            End If
                        End If
                    Else
                        If page.Owner <> "" Then
                            author = page.Owner
                            If page.GroupOwned Then
                                author = AppendListToString(page.OwnerList, author)
                            End If
                        End If
                    End If
                    ' Pages with no owner are left out, so the list can have fewer rows than the
                    ' document has pages.
                    If Not String.IsNullOrEmpty(author) Then
                        Dim sDateTime As String = String.Empty
                        Dim oDateTime As DateTime

                        ' An unparseable submit date leaves the time column empty; otherwise only
                        ' the short time of day is shown.
                        If Date.TryParse(page.SubmitDate, oDateTime) Then
                            sDateTime = oDateTime.ToShortTimeString()
                        End If
                        vals = New String() {pnum.ToString(), author, sDateTime}
                        Dim lvi As New ListViewItem(vals)
                        partAnswerLv.Items.Add(lvi)
                    End If
                Next
            End If

        Catch ex As Exception
            ' A failure is logged, and the rows added before it stay in the list.
            NordeDor.Common.Log.WriteException(ex)
        End Try
    End Sub

    'Sets disabled/enabled status of components
    Private Sub enableAndDisablePanels()
        ' Each refresh that yields rows switches to participant mode and selects the first row;
        ' with no rows, only number mode is available.
        If partAnswerLv.Items.Count > 0 Then
            rbtnParticipantJump.Enabled = True
            partAnswerLv.Enabled = True

            rbtnNumberJump.Checked = False
            rbtnParticipantJump.Checked = True
            nudPage.Enabled = False

            partAnswerLv.Items.Item(0).Selected = True
        Else
            rbtnParticipantJump.Enabled = False
            partAnswerLv.Enabled = False
            If Not rbtnNumberJump.Checked Then
                rbtnNumberJump.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds names in brackets until the text passes 25 characters. For example, "Ann" with {Bob,
    ''' Cy} builds "Ann (Bob, Cy, " and returns "Ann (Bob, Cy)". With an empty list it returns
    ''' "Ann".
    ''' </summary>
    Private Function AppendListToString(ByVal theList As List(Of String), ByVal theStr As String) As String
        theStr += " ("
        For Each name As String In theList
            ' The check runs before each name, so the last name added can push the text past 25.
            ' An owner string of 24 or more characters gets no names at all.
            If theStr.Length > 25 Then
                Exit For
            End If
            theStr += name + ", "
        Next
        ' This strips the trailing ", " before the closing bracket is added. When no name was
        ' appended, the " (" is stripped and no bracket is added.
        If theStr.EndsWith(" (") Then
            Return theStr.Remove(theStr.Length - 2, 2)
        End If
        Return theStr.Remove(theStr.Length - 2, 2) + ")"
    End Function

    Private Sub nudPage_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnViewAnswer_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewAnswer.ContextMenuChanged

    End Sub

    Private Sub rbtnNumberJump_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnNumberJump.CheckedChanged
        ' In number mode the list's selection is hidden when the list loses focus, so it no longer
        ' looks like the jump target.
        If rbtnNumberJump.Checked Then
            nudPage.Enabled = True
            partAnswerLv.HideSelection = True
        Else
            nudPage.Enabled = False
        End If
    End Sub

    Private Sub rbtnParticipantJump_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnParticipantJump.CheckedChanged
        ' In participant mode the selected row stays highlighted even without focus.
        If rbtnParticipantJump.Checked Then
            partAnswerLv.Enabled = True
            partAnswerLv.HideSelection = False
        Else
            partAnswerLv.Enabled = False
        End If
    End Sub

    Private Sub partAnswerLv_DoubleClick1(ByVal sender As Object, ByVal e As System.EventArgs)
        btnViewAnswer.PerformClick()
    End Sub

    Private Sub partAnswerLv_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles partAnswerLv.MouseLeave
        ToolTip1.Hide(Me)
        ' This reset lets the tooltip show again when the pointer comes back to the same row.
        lastIndexMousedOver = -1
    End Sub

    ''' <summary>
    ''' -1 means no row is being tracked.
    ''' </summary>
    Private lastIndexMousedOver As Integer = -1
    Private Sub partAnswerLv_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles partAnswerLv.MouseMove
        Dim showTooltip As Boolean = True

        Try
            Dim item As ListViewItem = partAnswerLv.GetItemAt(e.X, e.Y)
            ' Moving within one row repeats the same index, and the early return below then skips
            ' rebuilding the tooltip.
            Dim indexMousedOver = partAnswerLv.Items.IndexOf(item)

            ' We have already showed the tooltip so don't do anything for same index
            If lastIndexMousedOver = indexMousedOver Then
                Return
            End If

            lastIndexMousedOver = indexMousedOver

            If indexMousedOver >= 0 AndAlso indexMousedOver < partAnswerLv.Items.Count Then
                ' The page number is taken as the row index plus one.
                Dim page = Document.Inboxes.dScroll.Book.GetPages(indexMousedOver + 1)
                If page.GroupOwned Then
                    Dim toolTipText As String = ""
                    Dim ownerList As List(Of String)
                    If (ServerCon.Preferences IsNot Nothing AndAlso ServerCon.Preferences.StatusUseNames()) Then
                        ' The first line is the primary owner, followed by one line for each
                        ' listed owner.
                        toolTipText = page.OwnerName & Environment.NewLine
                        ownerList = page.OwnerNameList
                    Else
                        toolTipText = page.Owner & Environment.NewLine
                        ownerList = page.OwnerList
                    End If

                    For Each other In ownerList
                        toolTipText = toolTipText & other & Environment.NewLine
                    Next

                    ' The tooltip is placed at the list's right edge, level with its top.
                    ToolTip1.Show(toolTipText, partAnswerLv, New Drawing.Point(partAnswerLv.Width, 0))
                    showTooltip = False
                End If
            End If
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            showTooltip = True
        End Try

        ' The flag is still True when the row has no group tooltip or when building it failed. The
        ' tooltip is then hidden and tracking is reset, so the next move is checked again.
        If showTooltip Then
            Try
                ToolTip1.Hide(Me)
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try
            lastIndexMousedOver = -1
        End If
    End Sub

    ''' <summary>
    ''' This sorter is also read by refreshAnswers, which sets SortAs from its ColumnIndex.
    ''' </summary>
    Private lvwColumnSorter As New viewItemSorter()
    Private Sub clmHeader_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles partAnswerLv.ColumnClick
        ' Sets the criteria to sort as for this column

        partAnswerLv.ListViewItemSorter = lvwColumnSorter

        ' Column 0 holds page numbers, column 1 author text and column 2 times; each column gets
        ' its matching comparison type.
        If e.Column = 0 Then
            lvwColumnSorter.SortAs = SortType.SizeType
        ElseIf e.Column = 1 Then
            lvwColumnSorter.SortAs = SortType.StringType
        ElseIf e.Column = 2 Then
            lvwColumnSorter.SortAs = SortType.DateType
        End If

        ' Determine whether clicked column is already being sorted.
        If (e.Column = lvwColumnSorter.ColumnIndex) Then
            ' Change sort order.
            If (lvwColumnSorter.Sorting = SortOrder.Ascending) Then
                lvwColumnSorter.Sorting = SortOrder.Descending
            Else
                lvwColumnSorter.Sorting = SortOrder.Ascending
            End If
        Else
            ' A new column always starts ascending; clicking the same column again flips the
            ' order, so two clicks on column 2 give ascending and then descending.
            lvwColumnSorter.ColumnIndex = e.Column
            lvwColumnSorter.Sorting = SortOrder.Ascending
        End If

        ' Sort the list
        partAnswerLv.Sort()
        ' After the sort, SortAs goes back to SizeType. Later comparisons use it until the next
        ' header click or list refresh.
        lvwColumnSorter.SortAs = SortType.SizeType
    End Sub

End Class

' Lets a user sort participants into numbered work groups: unassigned people are checkable items
' in clbParticipants, and each group is a top-level node in tvGroupings whose child nodes are its
' members. User data is fetched on demand by raising NeedUserInfo, whose handler fills a DataSet
' and an error code, and each load path rebuilds m_userDictionary (user ID to "Last, First") from
' that data. Every list item and member node keeps the user ID in Tag, while its Text shows either
' the ID or the name depending on UseNames, so moving a person between list and tree rebuilds the
' text from the Tag. m_listOfUsersInGroups mirrors which IDs are in the tree so that refreshes can
' leave them out of the list. Most edits then raise Modified and call handleStateChange to
' re-enable the buttons.
Imports NordeDor.Common

Public Class GroupCreator
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set by tvGroupings_ItemDrag to the member node being dragged; tvGroupings_DragDrop reads its
    ''' Parent.
    ''' </summary>
    Dim m_tnSource As TreeNode
    Dim cancelOK As Boolean = False
    ''' <summary>
    ''' Table and column names expected in the DataSet returned through NeedUserInfo; a table under
    ''' any other name is treated as if no users came back.
    ''' </summary>
    Private Const DEX As String = "DEX"
    Private Const DUSERID As String = "DuserID"
    Private Const LASTNAME As String = "LastName"
    Private Const FIRSTNAME As String = "FirstName"
    ''' <summary>
    ''' Maps user ID to "LastName, FirstName". When UseNames is on, every Tag is looked up here to
    ''' make display text, so an ID missing from it makes that lookup throw.
    ''' </summary>
    Private m_userDictionary As New Dictionary(Of String, String)
    ''' <summary>
    ''' User IDs currently placed in some group. The add, remove, delete-group, ungroup and load
    ''' paths keep it in step with the tree so that refreshParticipantList can skip grouped users.
    ''' </summary>
    Private m_listOfUsersInGroups As New List(Of String)
    Private m_UseNames As Boolean = False

    ''' <summary>
    ''' One more than the current number of groups, so with three groups the next title uses 4.
    ''' Titles stay consecutive because btnDeleteGroup_Click renumbers the groups after a deletion.
    ''' </summary>
    Private ReadOnly Property nextGroupNum As Integer
        Get
            If tvGroupings Is Nothing OrElse tvGroupings.Nodes Is Nothing Then
                Return 1
            Else
                Return tvGroupings.Nodes.Count + 1
            End If
        End Get
    End Property
    Public Property UserDictionary As Dictionary(Of String, String)
        Get
            Return m_userDictionary
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            ' Passing Nothing empties the current dictionary rather than storing Nothing, so the
            ' field is never Nothing. A non-null value is stored by reference, so later Clear
            ' calls inside this control also empty the caller's dictionary.
            If Value Is Nothing Then
                m_userDictionary.Clear()
            Else
                m_userDictionary = Value
            End If
        End Set
    End Property

    Public Property UseNames() As Boolean
        Get
            Return m_UseNames
        End Get
        Set(ByVal Value As Boolean)
            ' Only a real change triggers ChangeNameDisplay, which queries the users again through
            ' NeedUserInfo and rewrites every visible label.
            If Not Value = m_UseNames Then
                m_UseNames = Value
                ChangeNameDisplay(m_UseNames)
            End If
        End Set
    End Property

    Public ReadOnly Property RandomAllowed As Boolean
        Get
            ' Random grouping needs at least two unassigned participants and no existing groups.
            ' And, unlike AndAlso, evaluates both sides.
            Return clbParticipants.Items.Count > 1 And tvGroupings.Nodes.Count = 0
        End Get
    End Property

    Public ReadOnly Property HasGroups As Boolean
        Get
            Return tvGroupings.Nodes.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The handler fills the DataSet and sets ErrorCode through ByRef. Zero means success, one
    ''' specific code wipes the control, and any other code is shown to the user.
    ''' </summary>
    Public Event NeedUserInfo(ByRef NewUserDataSet As DataSet, ByRef ErrorCode As Int32)
    Public Event Modified()

    ''' <summary>
    ''' Leaves the control completely empty: no users, groups, grouped IDs or list items.
    ''' </summary>
    Private Sub ErrorOutAndClear()
        m_userDictionary.Clear()
        tvGroupings.Nodes.Clear()
        m_listOfUsersInGroups.Clear()
        clbParticipants.Items.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the dictionary from a fresh NeedUserInfo call, then sets the Text of each list item
    ''' and each member node from its Tag. The inner Try logs fetch failures so that relabeling
    ''' still runs afterwards.
    ''' </summary>
    Public Sub ChangeNameDisplay(ByVal usename As Boolean)
        Try
            Dim dsNewUserData As New DataSet
            Dim dtData As DataTable = Nothing
            Dim errorcode As Int32
            m_userDictionary.Clear()
            Try
                RaiseEvent NeedUserInfo(dsNewUserData, errorcode)
                If errorcode = 0 Then
                    dtData = dsNewUserData.Tables(DEX)
                    If Not dtData Is Nothing Then
                        For Each drUserData As DataRow In dtData.Rows
                            ' If the table repeats an ID, the first row's name is kept.
                            If Not m_userDictionary.ContainsKey(drUserData(DUSERID)) Then
                                m_userDictionary.Add(drUserData(DUSERID), drUserData(LASTNAME) & ", " & drUserData(FIRSTNAME))
                            End If
                        Next
                    End If
                Else
                    ' This code empties everything and skips relabeling. Any other nonzero code
                    ' shows its message and goes on to relabel with an empty dictionary.
                    If errorcode = 900000102 Then
                        ErrorOutAndClear()
                        Exit Sub
                    Else
                        MessageBox.Show(Me, Errors.getMessage(errorcode))
                    End If
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            For Each lviClient As ListViewItem In clbParticipants.Items
                Dim strUser As String = lviClient.Tag
                If usename Then
                    ' An ID missing from the dictionary makes Item throw. The outer catch logs it,
                    ' and the items not yet processed keep their old text.
                    lviClient.Text = m_userDictionary.Item(strUser)
                Else
                    lviClient.Text = strUser
                End If
            Next

            ' The tree has only two levels, groups and their members, so two loops reach every
            ' member.
            For Each groupingNode As TreeNode In tvGroupings.Nodes
                For Each tnUserNode As TreeNode In groupingNode.Nodes
                    If usename Then
                        tnUserNode.Text = m_userDictionary.Item(tnUserNode.Tag)
                    Else
                        tnUserNode.Text = tnUserNode.Tag
                    End If
                Next
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            'width doesn't handle resize automatically
            User.Width = -1
        End Try
    End Sub

    Private Sub handleStateChange()
        ' Remove needs a selected member node (one with a parent). Add needs a selected group node
        ' and at least one checked participant. For example, selecting a member enables Remove and
        ' disables both Add and Delete Group.
        btnRemove.Enabled = Not (tvGroupings.SelectedNode Is Nothing OrElse tvGroupings.SelectedNode.Parent Is Nothing)
        btnAdd.Enabled = Not (tvGroupings.SelectedNode Is Nothing OrElse (Not tvGroupings.SelectedNode.Parent Is Nothing) OrElse clbParticipants.CheckedItems.Count <= 0)
        btnNewGroup.Enabled = clbParticipants.CheckedItems.Count > 0
        btnDeleteGroup.Enabled = Not (tvGroupings.SelectedNode Is Nothing OrElse Not tvGroupings.SelectedNode.Parent Is Nothing)
        'width doesn't handle resize automatically
        User.Width = -1
        Me.tvGroupings.Invalidate()
    End Sub

    Sub tvGroupings_DragEnter(ByVal sender As System.Object, _
                            ByVal e As System.Windows.Forms.DragEventArgs) Handles tvGroupings.DragEnter
        Try
            ' Every drag entering the tree is offered Move. The drop handler decides what actually
            ' happens.
            e.Effect = DragDropEffects.Move
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Sub tvGroupings_DragDrop(ByVal sender As Object, _
                         ByVal e As System.Windows.Forms.DragEventArgs) Handles tvGroupings.DragDrop
        Try
            ' Only TreeNode payloads are handled. Any other drop just refreshes the buttons.
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then

                ' DragEventArgs gives screen coordinates, but GetNodeAt needs client coordinates.
                Dim p As Point _
                    = Me.tvGroupings.PointToClient( _
                        New Point(e.X, e.Y))

                Dim tnDest As TreeNode = Me.tvGroupings.GetNodeAt(p)
                ' A drop onto a member goes to that member's group, so members never nest under
                ' members.
                If Not tnDest.Parent Is Nothing Then
                    tnDest = tnDest.Parent
                End If

                If Me.tvGroupings.AllowDrop Then
                    Dim parent As TreeNode = m_tnSource.Parent
                    Dim tnSource As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                    If tnSource.Parent.GetNodeCount(True) > 0 Then
                        ' The move is done by cloning into the destination and then removing the
                        ' original. The clone carries Text and Tag, so the grouped-ID list needs
                        ' no change. Dropping into the member's own group moves it to the end of
                        ' that group.
                        Dim tnNew As TreeNode = CType(tnSource.Clone(), TreeNode)

                        tnDest.Nodes.Add(tnNew)

                        tvGroupings.SelectedNode = tnNew
                        ' The highlight is set by hand here because a programmatic selection makes
                        ' tvGroupings_AfterSelect return early. BeforeSelect resets the node that
                        ' was selected before.
                        tvGroupings.SelectedNode.BackColor = Color.Blue
                        tvGroupings.SelectedNode.ForeColor = Color.White
                        tnDest.ExpandAll()
                        tnSource.Remove()
                    End If
                    RaiseEvent Modified()
                Else
                    MessageBox.Show(Me, My.Resources.velravex.CantDropHereWillCreateCircularReference)
                    Exit Sub
                End If
            End If
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Sub tvGroupings_ItemDrag(ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvGroupings.ItemDrag
        Try
            ' Only member nodes can be dragged; group nodes have no Parent and are ignored.
            If CType(e.Item, TreeNode).Parent IsNot Nothing Then
                m_tnSource = CType(e.Item, TreeNode)
                Me.DoDragDrop(e.Item, DragDropEffects.Move)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub tvGroupings_NodeMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseHoverEventArgs) Handles tvGroupings.NodeMouseHover
        Try
            ' Hovering a group sets the tooltip to its members' texts, folded pairwise through a
            ' resource format string. With members A, B and C, the format is applied as
            ' format(format(A, B), C). An empty group gives an empty tooltip.
            If e.Node.Parent Is Nothing Then
                Dim index As Integer = 0
                Dim toolTipStr As String = String.Empty
                For index = 0 To e.Node.Nodes.Count - 1
                    If index = 0 Then
                        toolTipStr = e.Node.Nodes(index).Text
                    Else
                        toolTipStr = String.Format(My.Resources.welleto.GroupMemberConcatenation, toolTipStr, e.Node.Nodes(index).Text)
                    End If
                Next
                ' The tooltip belongs to the whole tree, so the last group's text is still shown
                ' while hovering a member.
                Me.ToolTip1.SetToolTip(tvGroupings, toolTipStr)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub tvGroupings_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvGroupings.BeforeSelect
        Try
            ' Restores the default colours on the outgoing selection before the new node is
            ' highlighted.
            If Me.tvGroupings.SelectedNode IsNot Nothing Then
                Me.tvGroupings.SelectedNode.BackColor = Color.White
                Me.tvGroupings.SelectedNode.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub tvGroupings_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvGroupings.AfterSelect
        Try
            ' Programmatic selections such as setting SelectedNode from code report Unknown and
            ' return here. The code that made the selection sets the colours and calls
            ' handleStateChange itself.
            If e.Action = TreeViewAction.Unknown Then Exit Sub
            tvGroupings.SelectedNode.BackColor = Color.Blue
            tvGroupings.SelectedNode.ForeColor = Color.White
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub tvGroupings_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvGroupings.AfterExpand
        Try
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub tvGroupings_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvGroupings.AfterCollapse
        Try
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnDeleteGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteGroup.Click
        Try
            ' Each member goes back to the participant list, and the groups after the deleted one
            ' are retitled. Deleting group 2 of 4 (index 1) retitles the nodes now at indexes 1
            ' and 2 as groups 2 and 3.
            If Me.tvGroupings.SelectedNode.Parent Is Nothing Then
                Dim groupNumber As Integer = Me.tvGroupings.SelectedNode.Index
                For Each children As TreeNode In Me.tvGroupings.SelectedNode.Nodes
                    If m_UseNames Then
                        clbParticipants.Items.Add(m_userDictionary(children.Tag))
                    Else
                        clbParticipants.Items.Add(CStr(children.Tag))
                    End If
                    ' Tag is set on the item just added, which is the last one, so it can be moved
                    ' again later.
                    clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = children.Tag
                    m_listOfUsersInGroups.Remove(children.Tag)
                Next
                Me.tvGroupings.SelectedNode.Remove()
                ' Clearing the selection makes handleStateChange disable the group buttons.
                Me.tvGroupings.SelectedNode = Nothing
                For index As Integer = groupNumber To tvGroupings.Nodes.Count - 1
                    Me.tvGroupings.Nodes(index).Text = String.Format(My.Resources.welleto.WorkGroup, index + 1)
                Next
                RaiseEvent Modified()
            End If
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' Refetches users but keeps the existing groups; only users who are not grouped are
            ' listed again.
            refreshParticipantList()
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub btnNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewGroup.Click
        Try
            Dim groupNode As New TreeNode
            If clbParticipants.CheckedItems.Count > 0 Then
                ' The new group takes the next consecutive number, and every checked participant
                ' moves into it.
                groupNode = tvGroupings.Nodes.Add(String.Format(My.Resources.welleto.WorkGroup, nextGroupNum))
                For Each lviItem As ListViewItem In clbParticipants.CheckedItems
                    If m_UseNames Then
                        groupNode.Nodes.Add(m_userDictionary.Item(lviItem.Tag))
                    Else
                        groupNode.Nodes.Add(lviItem.Tag)
                    End If
                    ' Recording the ID keeps a later refresh from listing this user again.
                    m_listOfUsersInGroups.Add(lviItem.Tag)
                    groupNode.Nodes(groupNode.Nodes.Count - 1).Tag = lviItem.Tag
                    lviItem.Remove()
                Next
                tvGroupings.ExpandAll()
            Else
                MessageBox.Show(Me, My.Resources.velravex.NoParticipantsSelectedToGroup)
            End If
            ' Modified is raised even when nothing was checked and only the message was shown.
            RaiseEvent Modified()
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim groupNode As TreeNode = tvGroupings.SelectedNode
            ' Works only when the selected node is a group; with a member selected, the checked
            ' items stay where they are.
            If Not groupNode Is Nothing AndAlso groupNode.Parent Is Nothing Then
                For Each lviParticipant As ListViewItem In clbParticipants.CheckedItems
                    If m_UseNames Then
                        groupNode.Nodes.Add(m_userDictionary(lviParticipant.Tag))
                    Else
                        groupNode.Nodes.Add(lviParticipant.Tag)
                    End If
                    m_listOfUsersInGroups.Add(lviParticipant.Tag)
                    groupNode.Nodes(groupNode.Nodes.Count - 1).Tag = lviParticipant.Tag
                    lviParticipant.Remove()
                Next
            End If
            RaiseEvent Modified()
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            If Not tvGroupings.SelectedNode Is Nothing Then
                If tvGroupings.SelectedNode.Parent Is Nothing Then
                    ' Group nodes cannot be removed here; whole groups go through
                    ' btnDeleteGroup_Click.
                    MessageBox.Show(Me, My.Resources.velravex.YouCantDeleteTheWorkGroupNumber)
                Else
                    If m_UseNames Then
                        clbParticipants.Items.Add(m_userDictionary(CStr(tvGroupings.SelectedNode.Tag)))
                    Else
                        clbParticipants.Items.Add(CStr(tvGroupings.SelectedNode.Tag))
                    End If
                    m_listOfUsersInGroups.Remove(CStr(tvGroupings.SelectedNode.Tag))
                    ' Tag is set on the item just added, which is the last one, so it can be
                    ' grouped again.
                    clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = CStr(tvGroupings.SelectedNode.Tag)
                    tvGroupings.SelectedNode.Remove()
                    tvGroupings.SelectedNode = Nothing
                End If
            End If
            RaiseEvent Modified()
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnUngroupAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUngroupAll.Click
        UngroupAll()
    End Sub

    ''' <summary>
    ''' Returns False if any step throws. loadWithoutGroups refetches the users, so everyone is
    ''' listed again.
    ''' </summary>
    Private Function UngroupAll() As Boolean
        Try
            tvGroupings.Nodes.Clear()
            m_listOfUsersInGroups.Clear()
            loadWithoutGroups()
            RaiseEvent Modified()
            tvGroupings.SelectedNode = Nothing
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the participant list from NeedUserInfo and empties the tree and the grouped-ID
    ''' list.
    ''' </summary>
    Public Sub loadWithoutGroups()
        Try
            ' BeginUpdate suspends repainting. The Finally block's EndUpdate pairs with it on
            ' every exit, including the Exit Sub lines.
            clbParticipants.BeginUpdate()
            clbParticipants.Items.Clear()
            m_userDictionary.Clear()
            tvGroupings.Nodes.Clear()
            m_listOfUsersInGroups.Clear()

            Dim dsNewUserData As New DataSet
            Dim dtData As DataTable = Nothing
            Dim errorcode As Int32
            RaiseEvent NeedUserInfo(dsNewUserData, errorcode)
            If errorcode = 0 Then
                dtData = dsNewUserData.Tables(DEX)
                If Not dtData Is Nothing Then
                    For Each drUserData As DataRow In dtData.Rows
                        ' The name here is joined with a literal ", ", while
                        ' refreshParticipantList uses a resource format string.
                        m_userDictionary.Add(drUserData(DUSERID), drUserData(LASTNAME) & ", " & drUserData(FIRSTNAME))
                        If Not m_UseNames Then
                            clbParticipants.Items.Add(drUserData(DUSERID))
                        Else
                            clbParticipants.Items.Add(drUserData(LASTNAME) & ", " & drUserData(FIRSTNAME))
                        End If
                        clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = drUserData(DUSERID)
                    Next
                    Exit Sub
                End If
            Else
                ' Same error handling as ChangeNameDisplay: this code empties the control, and
                ' other codes show a message with a title.
                If errorcode = 900000102 Then
                    ErrorOutAndClear()
                    Exit Sub
                Else
                    MessageBox.Show(Me, Errors.getMessage(errorcode, 1200), My.Resources.Resources.ErrorMsg)
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            ' handleStateChange runs after every load, even a failed one, so the buttons match the
            ' emptied list.
            clbParticipants.EndUpdate()
            handleStateChange()
        End Try
    End Sub

    Private Sub addUsersNotInGroupsToListView()
        ' Rebuilds the list from the cached dictionary without querying again. Grouped IDs are
        ' skipped, and the order follows the dictionary's enumeration.
        clbParticipants.Items.Clear()
        For Each kvpUser As KeyValuePair(Of String, String) In m_userDictionary
            If Not m_listOfUsersInGroups.Contains(kvpUser.Key) Then
                If m_UseNames Then
                    clbParticipants.Items.Add(kvpUser.Value)
                Else
                    clbParticipants.Items.Add(kvpUser.Key)
                End If
                clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = kvpUser.Key
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike loadWithoutGroups, this leaves the tree and the grouped-ID list alone, so grouped
    ''' users stay in their groups and are not listed. It does not update the buttons; the caller
    ''' does.
    ''' </summary>
    Private Sub refreshParticipantList()
        Try
            clbParticipants.BeginUpdate()
            Dim dsNewUserData As New DataSet
            Dim dtData As DataTable = Nothing
            Dim errorcode As Int32
            m_userDictionary.Clear()
            clbParticipants.Items.Clear()
            RaiseEvent NeedUserInfo(dsNewUserData, errorcode)
            If errorcode = 0 Then
                dtData = dsNewUserData.Tables(DEX)
                If Not dtData Is Nothing Then
                    For Each drUserData As DataRow In dtData.Rows
                        ' If an ID repeats, only its first row is used.
                        If Not m_userDictionary.ContainsKey(drUserData(DUSERID)) Then
                            m_userDictionary.Add(drUserData(DUSERID), String.Format(My.Resources.welleto.LastnameFirstname, drUserData(LASTNAME).ToString, drUserData(FIRSTNAME).ToString))
                            If Not m_listOfUsersInGroups.Contains(drUserData(DUSERID)) Then
                                If m_UseNames Then
                                    clbParticipants.Items.Add(String.Format(My.Resources.welleto.LastnameFirstname, drUserData(LASTNAME).ToString, drUserData(FIRSTNAME).ToString))
                                Else
                                    clbParticipants.Items.Add(drUserData(DUSERID).ToString)
                                End If
                                clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = drUserData(DUSERID)
                            End If
                        End If
                    Next
                    Exit Sub
                End If
            Else
                If errorcode = 900000102 Then
                    ErrorOutAndClear()
                    Exit Sub
                Else
                    MessageBox.Show(Me, Errors.getMessage(errorcode, 1200), My.Resources.Resources.ErrorMsg)
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            clbParticipants.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' GroupList holds one list of user IDs per group, and its position sets the title: index 0
    ''' becomes group 1. Users in any group are left out of the list. Group IDs not present in the
    ''' fetched data are skipped, but the group node is still created, so a group can come out
    ''' empty.
    ''' </summary>
    Public Sub loadWithGroups(ByVal GroupList As List(Of List(Of String)))
        Try
            clbParticipants.Items.Clear()
            tvGroupings.Nodes.Clear()
            m_listOfUsersInGroups.Clear()
            m_userDictionary.Clear()
            Dim dsNewUserData As New DataSet
            Dim dtData As DataTable = Nothing
            Dim bAddButton As Boolean = False
            Dim errorcode As Int32 = 0

            RaiseEvent NeedUserInfo(dsNewUserData, errorcode)
            If errorcode = 0 Then
                dtData = dsNewUserData.Tables(DEX)
                If Not dtData Is Nothing Then
                    For Each drUserData As DataRow In dtData.Rows
                        m_userDictionary.Add(drUserData(DUSERID), drUserData(LASTNAME) & ", " & drUserData(FIRSTNAME))
                        bAddButton = True
                        ' Scans every group for each row, so the cost is rows times total group
                        ' size.
                        For index As Integer = 0 To GroupList.Count - 1
                            If GroupList(index).Contains(drUserData(DUSERID)) Then
                                bAddButton = False
                                Exit For
                            End If
                        Next
                        If bAddButton Then
                            If m_UseNames Then
                                clbParticipants.Items.Add(drUserData(LASTNAME) & ", " & drUserData(FIRSTNAME))
                            Else
                                clbParticipants.Items.Add(drUserData(DUSERID))
                            End If
                            clbParticipants.Items.Item(clbParticipants.Items.Count - 1).Tag = drUserData(DUSERID)
                        End If
                    Next
                End If
            Else
                If errorcode = 900000102 Then
                    ErrorOutAndClear()
                    Exit Sub
                Else
                    ' After this message the dictionary is empty, so the loop below creates group
                    ' nodes with no members.
                    MessageBox.Show(Me, Errors.getMessage(errorcode, 1200), My.Resources.Resources.ErrorMsg)
                End If
            End If
            For groupNumber As Integer = 0 To GroupList.Count - 1
                Dim groupNode = tvGroupings.Nodes.Add(String.Format(My.Resources.welleto.WorkGroup, groupNumber + 1))
                For userIndex As Integer = 0 To GroupList(groupNumber).Count - 1
                    Dim userId As String = GroupList(groupNumber).Item(userIndex)
                    If m_userDictionary.ContainsKey(userId) Then
                        m_listOfUsersInGroups.Add(userId)
                        If m_UseNames Then
                            groupNode.Nodes.Add(m_userDictionary.Item(userId))
                        Else
                            groupNode.Nodes.Add(userId)
                        End If
                        groupNode.Nodes(groupNode.Nodes.Count - 1).Tag = userId
                    End If
                Next
            Next
            tvGroupings.ExpandAll()
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            handleStateChange()
        End Try
    End Sub

    Private Sub clbParticipants_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbParticipants.ItemActivate

    End Sub

    Private Sub clbParticipants_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles clbParticipants.ItemChecked
        Try
            ' Checking or unchecking changes which of Add and New Group are enabled.
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub clbParticipants_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbParticipants.SelectedIndexChanged
        Try
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' True once any group has two or more members. Groups of sizes 1 and 3 give True; sizes 1 and
    ''' 1 give False.
    ''' </summary>
    Public Function validateGroups() As Boolean
        Try
            For Each gnParent As TreeNode In tvGroupings.Nodes
                If gnParent.Nodes.Count >= 2 Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Function
    Public Function getGroupListFromTree() As List(Of List(Of String))
        Try
            Dim groupLists = New List(Of List(Of String))
            ' A nonzero Count converts to True. With no groups, an empty list is returned.
            If Me.tvGroupings.Nodes.Count Then
                For Each gnParent As TreeNode In tvGroupings.Nodes
                    Dim groupList As New List(Of String)
                    For Each tnChild As TreeNode In gnParent.Nodes
                        ' Member Tags give the IDs in tree order, the same shape that
                        ' loadWithGroups accepts.
                        groupList.Add(tnChild.Tag)
                    Next
                    groupLists.Add(groupList)
                Next
            End If
            Return groupLists
        Catch ex As Exception
            Log.WriteException(ex)
            Return New List(Of List(Of String))
        End Try
    End Function

    ''' <summary>
    ''' Shuffles the participant list from the end backwards. At each position index, a slot from 0
    ''' to index is picked and swapped in. NextDouble is below 1, so Int(NextDouble * (index + 1))
    ''' stays in range; with four items, the first pass picks from 0 to 3.
    ''' </summary>
    Private Sub ShuffleArray()
        Try
            Dim indexToReplace As Integer
            Dim temp As ListViewItem
            Dim prng As New Random
            For index As Integer = clbParticipants.Items.Count - 1 To 1 Step -1
                indexToReplace = Int(prng.NextDouble() * (index + 1))

                If index <> indexToReplace Then
                    temp = clbParticipants.Items(index)
                    ' A clone goes into index because the item at indexToReplace is still in the
                    ' list, and the displaced original then takes the freed slot.
                    clbParticipants.Items(index) = CType(clbParticipants.Items(indexToReplace).Clone(), ListViewItem)
                    clbParticipants.Items(indexToReplace) = temp
                End If
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the unassigned list, shuffles it, creates theNumGroups empty groups, then deals
    ''' participants round-robin. Seven participants in 3 groups go to offsets 0, 1, 2, 0, 1, 2, 0,
    ''' giving sizes 3, 2 and 2.
    ''' </summary>
    Public Function RandomizeGroups(ByVal theNumGroups As Integer) As Boolean
        Try
            tvGroupings.Nodes.Clear()
            loadWithoutGroups()
            ShuffleArray()
            Dim groupNode = New TreeNode
            For index As Integer = 1 To theNumGroups
                groupNode = tvGroupings.Nodes.Add(String.Format(My.Resources.welleto.WorkGroup, nextGroupNum))
            Next
            Dim numOffset As Integer = 0
            For Each participantLVI As ListViewItem In clbParticipants.Items
                ' Wraps back to the first group once each group has received one more member.
                If numOffset >= theNumGroups Then
                    numOffset = 0
                End If

                groupNode = tvGroupings.Nodes(numOffset)
                If m_UseNames Then
                    groupNode.Nodes.Add(m_userDictionary(participantLVI.Tag))
                Else
                    groupNode.Nodes.Add(participantLVI.Tag)
                End If

                m_listOfUsersInGroups.Add(participantLVI.Tag)
                groupNode.Nodes(groupNode.Nodes.Count - 1).Tag = participantLVI.Tag
                participantLVI.Remove()
                numOffset += 1
            Next
            tvGroupings.ExpandAll()
            handleStateChange()
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
        ' Modified is raised only after a successful run; a failure returns False without it.
        RaiseEvent Modified()
        Return True
    End Function
End Class

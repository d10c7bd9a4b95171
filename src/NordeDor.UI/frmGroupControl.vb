Imports NordeDor.Common
Imports NordeDor.ElviLio.Commands

''' <summary>
''' The moderator's live work groups in a session: students are put into groups (by hand, at
''' random, or from the class's stored groups) and the groups work on all panels or on a panel
''' range. Start sends GroupMode (node ids per group, names when participants may see the list)
''' and GroupPanelManagement (the range, lower bound 0 for all panels); End sends both empty.
''' </summary>
Public Class frmGroupControl

    Private Shared m_Instance As frmGroupControl = Nothing
    Private Shared s_LowerPanel As Integer = 0
    Private Shared s_UpperPanel As Integer = 0

    Public Shared ReadOnly Property instance() As frmGroupControl
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' True when work groups are on and the panels start..end all lie in the range the groups work
    ''' on (any panel when they work on all of them).
    ''' </summary>
    Public Shared Function PanelRangeIsGroup(ByVal startPanel As Integer, ByVal endPanel As Integer) As Boolean
        If Not ServerCon.inGroup Then Return False
        Return s_LowerPanel = 0 OrElse (startPanel >= s_LowerPanel AndAlso endPanel <= s_UpperPanel)
    End Function

    ''' <summary>
    ''' The node ids of each group of a GroupMode command.
    ''' </summary>
    Public Shared Function nodesToUsers(ByVal groups As List(Of GroupList)) As List(Of List(Of String))
        Dim result As New List(Of List(Of String))
        If groups Is Nothing Then Return result
        For Each g As GroupList In groups
            result.Add(If(g.userList Is Nothing, New List(Of String), New List(Of String)(g.userList)))
        Next
        Return result
    End Function

    Private Sub frmGroupControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_Instance = Me
        GroupCreator1.UseNames = ServerCon.Preferences.StatusUseNames
        Dim pages As Integer = Math.Max(1, ServerCon.SessionDoc.Inboxes.dScroll.PageCount)
        nudFrom.Maximum = pages
        nudTo.Maximum = pages
        nudFrom.Value = 1
        nudTo.Value = pages
        If ServerCon.inGroup AndAlso ServerCon.groupList.Count > 0 Then
            GroupCreator1.loadWithGroups(ServerCon.groupList)
        Else
            Dim stored As New StoredGroups
            If ServerCon.Srv.GetGroups(ServerCon.User.gNodeID, ServerCon.SessionDoc.ClassID, stored) = 0 AndAlso stored.groupsList IsNot Nothing AndAlso stored.groupsList.Count > 0 Then
                GroupCreator1.loadWithGroups(nodesToUsers(stored.groupsList))
            Else
                GroupCreator1.loadWithoutGroups()
            End If
        End If
        numRandGroups.Maximum = Math.Max(1, GroupCreator1.UserDictionary.Count)
        numRandGroups.Value = Math.Max(1, GroupCreator1.UserDictionary.Count \ 2)
        rbRange.Checked = ServerCon.inGroup AndAlso s_LowerPanel <> 0
        rbAllPanels.Checked = Not rbRange.Checked
        btnEnd.Enabled = ServerCon.inGroup
    End Sub

    Private Sub GroupCreator1_NeedUserInfo(ByRef NewUserDataSet As DataSet, ByRef ErrorCode As Integer) Handles GroupCreator1.NeedUserInfo
        NewUserDataSet = New DataSet
        ErrorCode = ServerCon.Srv.GetAttendanceDataSimple(ServerCon.User.gNodeID, ServerCon.SessionDoc.ClassID, Guid.Empty, NewUserDataSet)
        If ErrorCode <> 0 Then Log.WriteError(ErrorCode, "Work groups: could not get the class's users")
    End Sub

    Private Sub rbRange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbRange.CheckedChanged
        nudFrom.Enabled = rbRange.Checked
        nudTo.Enabled = rbRange.Checked
    End Sub

    Private Sub btnRand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRand.Click
        GroupCreator1.RandomizeGroups(Convert.ToInt32(numRandGroups.Value))
    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStart.Click
        If Not GroupCreator1.validateGroups() Then
            MessageBox.Show(Me, My.Resources.velravex.TwoOrMoreStudentsMustBeInWorkGroup, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If rbRange.Checked AndAlso nudFrom.Value > nudTo.Value Then
            MessageBox.Show(Me, My.Resources.velravex.InvalidPanelRange, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim groups As List(Of List(Of String)) = GroupCreator1.getGroupListFromTree()
        Dim command As New GroupMode(groups.Select(Function(g) New GroupList(g)).ToList())
        If cbCanViewList.Checked Then
            command.ParticipantsCanViewList = True
            command.FullNames = groups.Select(Function(g) New GroupList(g.Select(Function(id) If(GroupCreator1.UserDictionary.ContainsKey(id), GroupCreator1.UserDictionary(id), id)).ToList())).ToList()
        End If
        SendGroups(command, If(rbRange.Checked, CInt(nudFrom.Value), 0), If(rbRange.Checked, CInt(nudTo.Value), 0))
        Close()
    End Sub

    Private Sub btnEnd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnd.Click
        SendGroups(New GroupMode(New List(Of GroupList)), 0, 0)
        Close()
    End Sub

    Private Sub SendGroups(ByVal command As GroupMode, ByVal lowerPanel As Integer, ByVal upperPanel As Integer)
        s_LowerPanel = lowerPanel
        s_UpperPanel = upperPanel
        ServerCon.groupList = nodesToUsers(command.GroupListAL)
        ServerCon.inGroup = ServerCon.groupList.Any(Function(g) g.Count > 0)
        Dim panels As New GroupPanelManagement()
        panels.lowerBound = lowerPanel
        panels.upperBound = upperPanel
        ServerCon.SessionDoc.transmitCmd(command)
        ServerCon.SessionDoc.transmitCmd(panels)
        mdiNORDEDOR.Instance.setGroupControl()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub frmGroupControl_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        m_Instance = Nothing
    End Sub

End Class

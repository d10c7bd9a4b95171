' Lets a signed-on user pick one of their classes, then edit, randomize and save that class's work
' groups through the GroupCreator1 control, using the server calls on ServerCon.Srv. Load checks
' sign-on and mdiNORDEDOR.HasModClass, then FillClasses fills cbClass. Setting the combo's
' selection raises SelectedIndexChanged, which fetches the stored groups and loads them into the
' control. The control asks for class members through NeedUserInfo and reports edits through
' Modified. The enabled state of btnSave serves as the unsaved-changes flag that ToContinue checks
' before a class switch or a close, and Instance is non-null only while a successfully loaded form
' is open.
Imports NordeDor.Common

Public Class frmOfflineWorkGroups

#Region "Member Declarations"
    ''' <summary>
    ''' Combo box entry that pairs a display name with a class Guid; ToString supplies the text the
    ''' combo box shows.
    ''' </summary>
    Private Class ListItem
        Public _val As Guid
        Public Text As String

        Public Sub New(ByVal description As String, ByVal val As Guid)
            _val = val
            Text = description
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public ReadOnly Property _Value() As Guid
            Get
                Return _val
            End Get
        End Property

        Public ReadOnly Property Display() As String
            Get
                Return Text
            End Get
        End Property

    End Class

    Private Shared m_instance As frmOfflineWorkGroups = Nothing

    ''' <summary>
    ''' Placeholder entry at index 0; its Guid.Empty value marks "no class chosen" to the handlers
    ''' that read the selection.
    ''' </summary>
    Private sSelectClass As New ListItem(My.Resources.SelectClass, Guid.Empty)
    ''' <summary>
    ''' Index of the last accepted class, used to restore the combo box when the user cancels a
    ''' switch.
    ''' </summary>
    Private m_selectedIndex As Integer = -1
    ''' <summary>
    ''' Set only while the handler itself reverts the selection, so the re-raised event skips the
    ''' save prompt and the reload.
    ''' </summary>
    Private m_classChanging As Boolean = False
#End Region

#Region "Properties"
    Public Shared ReadOnly Property Instance() As frmOfflineWorkGroups
        Get
            Return m_instance
        End Get
    End Property
#End Region


    Private Sub frmOfflineWorkGroups_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        m_instance = Nothing
    End Sub

    Private Sub frmOfflineWorkGroups_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' ToContinue may prompt to save; Cancel, or a failed save after Yes, keeps the form open
        ' and leaves the event handler attached.
        If Not ToContinue() Then
            e.Cancel = True
            Exit Sub
        End If
        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf ChangeNameDisplay
    End Sub

    Private Sub frmOfflineWorkGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each failed check logs, informs the user and closes the form before the handler is
        ' attached and before m_instance is set.
        If (ServerCon.SignedOn) Then
            Me.GroupCreator1.UseNames = ServerCon.Preferences.StatusUseNames
            If mdiNORDEDOR.HasModClass Then
                ' Clears the control first, so FillClasses starts from an empty tree when its
                ' selection triggers the group load.
                Me.GroupCreator1.loadWithoutGroups()
                If Not Me.FillClasses() Then
                    MessageBox.Show(My.Resources.SeeClientLogs, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.Close()
                    Exit Sub
                End If
            Else
                Log.WriteError("Attempt to create work groups when user has no classes.  Closing form.")
                MessageBox.Show(My.Resources.velravex.MustBeModeratorToCreateWorkGroups, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.Close()
                Exit Sub
            End If
        Else
            Log.WriteError("Attempt to create work groups when not signed on or without class.  Closing form.")
            MessageBox.Show(My.Resources.velravex.CannotCreateWorkGroupsWhileOffline, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
            Exit Sub
        End If
        ' Attached only after a successful load, and detached in FormClosing, so name-display
        ' preference changes reach the control while the form is open.
        AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf ChangeNameDisplay
        m_instance = Me
    End Sub

    ''' <summary>
    ''' Handler for the main window's preference event that passes the new setting to the group
    ''' control.
    ''' </summary>
    Public Sub ChangeNameDisplay(ByVal usename As Boolean)
        GroupCreator1.UseNames = usename
    End Sub

    Private Function FillClasses() As Boolean
        Dim ds As New DataSet
        Try
            ' A nonzero code means the server call failed; it is logged and Load closes the form.
            Dim ErrorCode As Integer = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, ds)
            If (ErrorCode <> 0) Then
                Log.WriteError(ErrorCode, "Error in Offline Work Groups.  Could not load classes")
                Return False
            End If

            ' The placeholder is always added first, so any real classes start at index 1.
            Me.cbClass.Items.Add(Me.sSelectClass)
            If ((ds.Tables.Count > 0) AndAlso (ds.Tables(0).Rows.Count > 0)) Then
                Dim dt As DataTable = ds.Tables(0)
                Dim dr As DataRow
                For Each dr In dt.Rows
                    ' Only rows whose dclassusertypeid equals 1 become entries; other rows are
                    ' skipped.
                    If dr("dclassusertypeid") = 1 Then
                        Dim sDesc As String = CStr(dr("name"))
                        ' The class id is parsed from its string form; a malformed value throws,
                        ' the exception is caught below, and FillClasses returns False.
                        Dim sClassID As Guid = New Guid(dr("dclassid").ToString)
                        Dim item As New ListItem(sDesc, sClassID)
                        Me.cbClass.Items.Add(item)
                    End If
                Next dr
            End If

            ' The count includes the placeholder, so 2 means exactly one qualifying class. For
            ' example, one class gives index 1, while zero or three classes give index 0. Either
            ' assignment raises SelectedIndexChanged.
            If (Me.cbClass.Items.Count = 2) Then
                'select the only class as the moddable class
                Me.cbClass.SelectedIndex = 1
            Else
                Me.cbClass.SelectedIndex = 0
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try

        Return True
    End Function

    Private Sub GroupCreator1_Modified() Handles GroupCreator1.Modified
        ' Any edit marks the groups as unsaved, which ToContinue and the close path act on.
        Me.btnSave.Enabled = True
        ' Random grouping is offered only while the tree has no groups and the class has at least
        ' one user.
        Me.btnRand.Enabled = Not Me.GroupCreator1.HasGroups And Me.GroupCreator1.UserDictionary.Count > 0
    End Sub

    Private Sub GroupCreator1_NeedUserInfo(ByRef NewUserDataSet As System.Data.DataSet, ByRef ErrorCode As Integer) Handles GroupCreator1.NeedUserInfo
        ' With no selection, the control receives an empty data set and code 0, so it shows no
        ' users and reports no error.
        If Not Me.cbClass.SelectedItem Is Nothing Then
            If ServerCon.SignedOn = True Then
                Dim gClassID As Guid = CType(Me.cbClass.SelectedItem, ListItem)._Value
                ErrorCode = ServerCon.Srv.GetAttendanceDataSimple(ServerCon.User.gNodeID, gClassID, Guid.Empty, NewUserDataSet)
                If ErrorCode <> 0 Then
                    Log.WriteError(ErrorCode, "Error in OfflineWorkGroups, could not get class user data")
                End If
            Else
                ' Sign-off during the session returns ERR_NO_NODE with an empty data set and
                ' closes the form.
                Log.WriteError("Not signed on in offlineworkgroups, closing form")
                ErrorCode = Errors.ERR_NO_NODE
                NewUserDataSet = New DataSet
                Me.Close()
            End If
        Else
            ErrorCode = 0
            NewUserDataSet = New DataSet
        End If
    End Sub

    Private Sub cbClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbClass.SelectedIndexChanged
        ' Skipped while m_classChanging is True, which lets the re-raised event from the revert
        ' below only record the index and clear the flag.
        If Me.m_classChanging = False Then
            If Not Me.ToContinue() Then
                ' Setting SelectedIndex raises this event again with the flag set, and that nested
                ' call resets the flag and stores the restored index.
                Me.m_classChanging = True
                Me.cbClass.SelectedIndex = Me.m_selectedIndex
                Exit Sub
            Else
                'get work groups here
                If Not Me.cbClass.SelectedItem Is Nothing Then
                    ' Selecting the placeholder skips the server and falls through to the empty
                    ' load below.
                    If TypeOf Me.cbClass.SelectedItem Is ListItem AndAlso Not CType(Me.cbClass.SelectedItem, ListItem)._Value = Guid.Empty Then
                        Try
                            Dim gClassID As Guid = CType(Me.cbClass.SelectedItem, ListItem)._Value
                            Dim ds As New DataSet
                            Dim dt As DataTable = Nothing
                            'Get work groups using nodeids
                            Dim Groups As New StoredGroups
                            Dim ErrorCode As Integer = ServerCon.Srv.GetGroups(ServerCon.User.gNodeID, gClassID, Groups)
                            If ErrorCode = 0 Then
                                If Groups IsNot Nothing Then
                                    'loop through all groups
                                    Dim groupli As List(Of List(Of String)) = New List(Of List(Of String))
                                    ' Each stored group's user list becomes one inner list, in
                                    ' server order.
                                    For Each _g As GroupList In Groups.groupsList
                                        groupli.Add(_g.userList)
                                    Next
                                    Me.GroupCreator1.loadWithGroups(groupli)
                                    ' Freshly loaded groups count as saved.
                                    Me.btnSave.Enabled = False
                                    Me.lblNumUsers.Text = String.Format(My.Resources.velravex.UsersInClass, Me.GroupCreator1.UserDictionary.Count.ToString)
                                    Me.numRandGroups.Maximum = Me.GroupCreator1.UserDictionary.Count
                                    ' The default count is half the users, rounded down, when
                                    ' there are more than two users, otherwise 1. For example, 7
                                    ' users give 3, and 2 users give 1.
                                    Me.numRandGroups.Value = IIf(Me.GroupCreator1.UserDictionary.Count > 2, Me.GroupCreator1.UserDictionary.Count \ 2, 1)
                                    Me.btnRand.Enabled = Not Me.GroupCreator1.HasGroups And Me.GroupCreator1.UserDictionary.Count > 0
                                    Me.m_selectedIndex = Me.cbClass.SelectedIndex
                                    ' Returns early so the fallback below does not overwrite the
                                    ' loaded groups.
                                    Exit Sub
                                End If
                            Else
                                Log.WriteError(ErrorCode, "Could not Get Groups, loading without groups.")
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try
                    End If
                End If
                'If groups is nothing load without groups
                Me.GroupCreator1.loadWithoutGroups()
                Me.btnSave.Enabled = False
                Me.btnRand.Enabled = Not Me.GroupCreator1.HasGroups And Me.GroupCreator1.UserDictionary.Count > 0
                Me.lblNumUsers.Text = String.Format(My.Resources.velravex.UsersInClass, Me.GroupCreator1.UserDictionary.Count.ToString)
            End If
        End If
        ' Also runs in the nested call raised by a revert, where it clears m_classChanging.
        Me.m_selectedIndex = Me.cbClass.SelectedIndex
        Me.m_classChanging = False
    End Sub

    Private Function ToContinue() As Boolean
        ' Only a disabled Save button, meaning no pending edits, skips the prompt. No discards the
        ' edits and continues, Yes continues only if the save succeeds, and Cancel stops.
        If Me.btnSave.Enabled Then
            Dim dr As DialogResult = MessageBox.Show(My.Resources.velravex.WorkGroupsForClassChangedSaveChanges, My.Resources.NordeDor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If dr = DialogResult.Cancel Then
                Return False
            ElseIf dr = DialogResult.Yes Then
                Return Me.SaveGroups()
            End If
        End If
        Return True
    End Function

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.SaveGroups()
    End Sub

    Private Function SaveGroups() As Boolean
        Try
            ' validateGroups runs only after a real class is confirmed, because AndAlso stops at
            ' the first False condition.
            If Not Me.cbClass.SelectedItem Is Nothing AndAlso TypeOf Me.cbClass.SelectedItem Is ListItem AndAlso Not CType(Me.cbClass.SelectedItem, ListItem)._Value = Guid.Empty AndAlso Me.GroupCreator1.validateGroups() Then
                Dim gClassID As Guid = CType(Me.cbClass.SelectedItem, ListItem)._Value
                'Get list of groups with names
                Dim Groups As List(Of List(Of String)) = Me.GroupCreator1.getGroupListFromTree()
                Dim StoredGroups As New StoredGroups()
                For Each _g As List(Of String) In Groups
                    Dim groupItem As New GroupList(_g)
                    StoredGroups.AddGroupList(groupItem)
                Next
                ' On a nonzero code the error is only logged and False is returned, so btnSave
                ' stays enabled and later closes or class switches prompt again.
                Dim ErrorCode As Integer = ServerCon.Srv.SaveGroups(ServerCon.User.gNodeID, gClassID, StoredGroups)
                If ErrorCode = 0 Then
                    MessageBox.Show(Me, My.Resources.velravex.WorkGroupsSaved, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.btnSave.Enabled = False
                    Return True
                Else
                    Log.WriteError(ErrorCode, "Could not Save Groups in offline group mode.")
                End If
            Else
                ' Shown for a missing class as well as for groups that fail validation.
                MessageBox.Show(Me, My.Resources.velravex.TwoOrMoreStudentsMustBeInWorkGroup, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return False
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnRand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRand.Click
        Try
            Dim nGroupsToCreate As Integer = Convert.ToInt32(Me.numRandGroups.Value)
            ' Counts of zero or less are logged and ignored.
            If nGroupsToCreate > 0 Then
                Me.GroupCreator1.RandomizeGroups(nGroupsToCreate)
            Else
                Log.WriteError("Cannot randomly create 0 groups.  Ignoring click")
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnRand_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRand.EnabledChanged
        ' Keeps the count selector and its label in step with the button whenever another handler
        ' enables or disables it.
        Me.numRandGroups.Enabled = Me.btnRand.Enabled
        Me.lblNumRandGroups.Enabled = Me.btnRand.Enabled
    End Sub
End Class

' Lets the user choose a URL whitelist plan from a list built from three sources: a synthetic
' read-only allow-all entry, the plans in ServerCon.Preferences.UrlWhitelist, and the shared plans
' returned by CommServ. The New, Edit, Delete and Make Default buttons change the preferences
' collections directly and then rebuild or patch the list. The list is owner-drawn so that the
' default plan stands out. OK copies the selection into SelectedPolicy, and both OK and Cancel ask
' CommServ to reload subitems. CommServ must be set before refreshPlans runs, because refreshPlans
' calls it.
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls
Public Class frmSetUrlWhitelist
    Public SharedList As List(Of UrlWhitelistPolicy)
    Public SelectedPolicy As UrlWhitelistPolicy
    Public CommServ As CommService
    Dim strBlockAll As String = My.Resources.Resources.ApplyUrlFilteringToAllWks
    Dim strBlockDir As String = My.Resources.Resources.ApplyUrlFilteringToSomeWks

    Public Sub New()
        Me.New(New CommService())
    End Sub

    ''' <summary>
    ''' CommServ is assigned before refreshPlans because refreshPlans calls
    ''' CommServ.GetSharedUrlPlans, so passing Nothing makes construction fail there.
    ''' </summary>
    Public Sub New(commService As CommService)
        CommServ = commService
        InitializeComponent()
        refreshPlans()
        setStatusLabel()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim frmEditPlan As frmUrlPlanDetailDialog = New frmUrlPlanDetailDialog()
        Dim result = frmEditPlan.ShowDialog(Me)

        If result <> DialogResult.OK Then
            Return
        End If

        Try
            ' Drops at most one stored plan whose ToString matches the new plan, so a plan with
            ' the same display text is replaced rather than duplicated. The For bound is evaluated
            ' only once, so Exit For right after RemoveAt keeps the loop from indexing past the
            ' shortened list.
            For i = 0 To ServerCon.Preferences.UrlWhitelist.Count - 1
                If (ServerCon.Preferences.UrlWhitelist(i).ToString() = frmEditPlan.policy.ToString()) Then
                    lbPlans.Items.Remove(ServerCon.Preferences.UrlWhitelist(i))
                    ServerCon.Preferences.UrlWhitelist.RemoveAt(i)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' Runs even when the loop above threw and was logged, so the new plan is always appended.
        ServerCon.Preferences.UrlWhitelist.Add(frmEditPlan.policy)
        lbPlans.Items.Add(frmEditPlan.policy)
        lbPlans.SelectedItem = frmEditPlan.policy

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If (Me.lbPlans.SelectedItems.Count = 0) Then
            Return
        End If

        Dim tempPolicy As UrlWhitelistPolicy = Me.lbPlans.SelectedItem
        Dim frmEditPlan As frmUrlPlanDetailDialog = New frmUrlPlanDetailDialog(tempPolicy)
        Dim result = frmEditPlan.ShowDialog(Me)

        If (result <> DialogResult.OK) Then
            Return
        End If

        Dim selectedPolicyString As String = UrlWhitelistPolicy.xmlSerialize(frmEditPlan.policy)

        ' List.Remove returns False and changes nothing when tempPolicy is not stored there, as
        ' happens for shared plans or the allow-all entry. The loop below then removes another
        ' stored plan that now shares the edited plan's text.
        ServerCon.Preferences.UrlWhitelist.Remove(tempPolicy)
        Try
            For i = 0 To ServerCon.Preferences.UrlWhitelist.Count - 1
                If (ServerCon.Preferences.UrlWhitelist(i).ToString() = frmEditPlan.policy.ToString()) Then
                    ServerCon.Preferences.UrlWhitelist.RemoveAt(i)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ServerCon.Preferences.UrlWhitelist.Add(frmEditPlan.policy)

        ' refreshPlans reselects by the name of the still-selected old object. After a rename
        ' nothing matches, so the list falls back to allow-all, and the next line restores the
        ' edited plan.
        refreshPlans()
        Me.lbPlans.SelectedItem = frmEditPlan.policy

    End Sub

    ''' <summary>
    ''' Example: 3 selected users with 10 connected workstations formats strBlockDir with 3 and 10.
    ''' Zero selected, or a selected count equal to the online count, shows strBlockAll. Any
    ''' exception also shows strBlockAll.
    ''' </summary>
    Private Sub setStatusLabel()

        Try
            If (NordeDorMonitorWksStatus.Instance IsNot Nothing) Then

                Dim numSelected As Integer = NordeDorMonitorWksStatus.Instance.getSelectedUsers().Count

                Dim numOnline As Integer = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations().Count

                If (numSelected > 0 AndAlso numSelected <> numOnline) Then
                    Me.lblStatus.Text = String.Format(strBlockDir, numSelected, numOnline)
                Else
                    Me.lblStatus.Text = strBlockAll
                End If
            Else
                Me.lblStatus.Text = strBlockAll
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Me.lblStatus.Text = strBlockAll
        End Try

    End Sub

    ''' <summary>
    ''' The selected name is captured before Items.Clear drops the selection. Shared plans are
    ''' scanned after the stored ones, so when names collide the last match wins. allowAll is never
    ''' matched by either loop and is reached only through the fallback below, which selects a
    ''' freshly created default object.
    ''' </summary>
    Private Sub refreshPlans()
        Dim allowAll As String = String.Format("*{0}", My.Resources.Resources.AllowAll)
        Dim selectionName As String
        If (Me.lbPlans.SelectedItem IsNot Nothing) Then
            selectionName = DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy).NAME
        Else
            selectionName = allowAll
        End If
        Me.lbPlans.Items.Clear()
        Dim defaultPlan As UrlWhitelistPolicy = New UrlWhitelistPolicy()
        defaultPlan.policyName = allowAll
        defaultPlan.ReadOnly = True
        Me.lbPlans.Items.Add(defaultPlan)
        For Each plan As UrlWhitelistPolicy In ServerCon.Preferences.UrlWhitelist
            Me.lbPlans.Items.Add(plan)
            If (plan.NAME = selectionName) Then
                Me.lbPlans.SelectedItem = plan
            End If
        Next
        For Each plan As UrlWhitelistPolicy In CommServ.GetSharedUrlPlans()
            Me.lbPlans.Items.Add(plan)
            If (plan.NAME = selectionName) Then
                Me.lbPlans.SelectedItem = plan
            End If
        Next
        If Me.lbPlans.SelectedItem Is Nothing Then
            Me.lbPlans.SelectedItem = defaultPlan
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If (Me.lbPlans.SelectedItems.Count = 0) Then
            Return
        End If

        Try
            Dim temp As UrlWhitelistPolicy = DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy)
            ' The default is compared by ToString text, and clearing it here stops the deleted
            ' plan from staying the default.
            If (String.Compare(ServerCon.Preferences.DefaultURLWhitelistPlan.ToString(), temp.ToString()) = 0) Then
                ServerCon.Preferences.DefaultURLWhitelistPlan = String.Empty
            End If


            ServerCon.Preferences.UrlWhitelist.Remove(temp)
            ' Removes only the first recent entry whose name matches. Exit For is needed because
            ' the loop bound was fixed before RemoveAt shortened the list.
            For i = 0 To ServerCon.Preferences.RecentUrlWhitelistPlans.Count - 1
                If ServerCon.Preferences.RecentUrlWhitelistPlans(i) = DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy).NAME Then
                    ServerCon.Preferences.RecentUrlWhitelistPlans.RemoveAt(i)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        refreshPlans()

    End Sub

    Public Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' This may be the allow-all entry, a new instance that refreshPlans creates on each call
        ' and that is not stored in the preferences.
        Me.SelectedPolicy = Me.lbPlans.SelectedItem
        ReloadURLWhitelistSubItems()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Subitems are reloaded on Cancel as well, because the preference edits above were already
    ''' applied and are not rolled back.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ReloadURLWhitelistSubItems()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ReloadURLWhitelistSubItems()
        Try
            CommServ.GetReloadURLWhitelistSubItems()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub lbPlans_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lbPlans.DoubleClick
        If (btnEdit.Enabled) Then
            btnEdit.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Any failure, such as an out-of-range index, is logged and the item is left undrawn instead
    ''' of crashing the paint.
    ''' </summary>
    Private Sub lbPlans_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lbPlans.DrawItem
        Try
            Dim plan As UrlWhitelistPolicy = Me.lbPlans.Items(e.Index)
            Dim planNameDisplay As String = String.Empty
            Dim planNameColor As Brush = Brushes.Black

            ' The default plan gets a suffix and blue text. Selected rows are always drawn in
            ' white, so the blue shows only when the row is not selected.
            If (String.Compare(plan.ToString(), ServerCon.Preferences.DefaultURLWhitelistPlan.ToString()) = 0) Then
                planNameDisplay = plan.ToString() + String.Format(" {0}", My.Resources.Resources.DefaultPlan)
                planNameColor = Brushes.Blue
            Else
                planNameDisplay = plan.ToString()
            End If

            e.DrawBackground()
            e.DrawFocusRectangle()

            If ((e.State And DrawItemState.Selected) <> 0) Then
                e.Graphics.DrawString(planNameDisplay, Me.lbPlans.Font, Brushes.White, e.Bounds.X, e.Bounds.Y)
            Else
                e.Graphics.DrawString(planNameDisplay, Me.lbPlans.Font, planNameColor, e.Bounds.X, e.Bounds.Y)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Read-only plans can be viewed but not deleted. Make Default is disabled for the allow-all
    ''' entry and for the plan that is already the default.
    ''' </summary>
    Private Sub lbPlans_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lbPlans.SelectedIndexChanged
        Me.btnOK.Enabled = Me.lbPlans.SelectedItem IsNot Nothing
        Dim currentPolicy = DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy)
        If currentPolicy Is Nothing Then
            Me.btnDelete.Enabled = False
            Me.btnMakeDefault.Enabled = False
            Return
        End If
        If currentPolicy.ReadOnly Then
            Me.btnEdit.Text = My.Resources.Resources.View
        Else
            Me.btnEdit.Text = My.Resources.Resources.Edit
        End If
        Me.btnDelete.Enabled = Not (DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy).ReadOnly)

        Me.btnMakeDefault.Enabled = Not (String.Compare(currentPolicy.NAME, String.Format("*{0}", My.Resources.Resources.AllowAll)) = 0 OrElse
            String.Compare(currentPolicy.NAME, ServerCon.Preferences.DefaultURLWhitelistPlan) = 0)
    End Sub

    Private Sub btnMakeDefault_Click(sender As System.Object, e As System.EventArgs) Handles btnMakeDefault.Click
        If (Me.lbPlans.SelectedItems.Count = 0) Then
            Return
        End If

        ' The default is stored by name. The refresh repaints the list so DrawItem marks the new
        ' default.
        ServerCon.Preferences.DefaultURLWhitelistPlan = DirectCast(Me.lbPlans.SelectedItem, UrlWhitelistPolicy).NAME
        refreshPlans()

    End Sub
End Class

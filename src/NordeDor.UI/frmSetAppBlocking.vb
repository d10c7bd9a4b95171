Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls

''' <summary>
''' Picks the application blocking plan to apply, the app twin of frmSetUrlWhitelist: the built-in
''' *Allow all plan, the user's own plans (which can be added, edited, deleted or made default) and
''' the shared plans. The caller reads SelectedPolicy after OK.
''' </summary>
Public Class frmSetAppBlocking
    Public SelectedPolicy As ProgramBlockPolicy
    Public CommServ As CommService
    Dim strBlockAll As String = "The plan is applied to all workstations."
    Dim strBlockDir As String = "The plan is applied to {0} of {1} workstations."

    Public Sub New()
        Me.New(New CommService())
    End Sub

    Public Sub New(commService As CommService)
        CommServ = commService
        InitializeComponent()
        refreshPlans()
        setStatusLabel()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim frmEditPlan As New frmPlanDetailDialog()
        If frmEditPlan.ShowDialog(Me) <> DialogResult.OK Then Return
        ' A plan of the same name is replaced.
        RemovePlanNamed(frmEditPlan.policy.ToString())
        ServerCon.Preferences.AppBlockPlans.Add(frmEditPlan.policy)
        refreshPlans()
        lbPlans.SelectedItem = frmEditPlan.policy
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If lbPlans.SelectedItem Is Nothing Then Return
        Dim tempPolicy As ProgramBlockPolicy = lbPlans.SelectedItem
        Dim frmEditPlan As New frmPlanDetailDialog(tempPolicy)
        If frmEditPlan.ShowDialog(Me) <> DialogResult.OK Then Return
        ServerCon.Preferences.AppBlockPlans.Remove(tempPolicy)
        RemovePlanNamed(frmEditPlan.policy.ToString())
        ServerCon.Preferences.AppBlockPlans.Add(frmEditPlan.policy)
        refreshPlans()
        lbPlans.SelectedItem = frmEditPlan.policy
    End Sub

    Private Sub RemovePlanNamed(ByVal name As String)
        Dim found As ProgramBlockPolicy = ServerCon.Preferences.AppBlockPlans.FirstOrDefault(Function(p) p.ToString() = name)
        If found IsNot Nothing Then ServerCon.Preferences.AppBlockPlans.Remove(found)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim temp As ProgramBlockPolicy = TryCast(lbPlans.SelectedItem, ProgramBlockPolicy)
        If temp Is Nothing OrElse temp.ReadOnly Then Return
        If String.Compare(ServerCon.Preferences.DefaultAppBlockPlan, temp.NAME) = 0 Then
            ServerCon.Preferences.DefaultAppBlockPlan = String.Empty
        End If
        ServerCon.Preferences.AppBlockPlans.Remove(temp)
        ServerCon.Preferences.RecentAppBlockPlans.Remove(temp.NAME)
        refreshPlans()
    End Sub

    Private Sub btnMakeDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeDefault.Click
        If lbPlans.SelectedItem Is Nothing Then Return
        ServerCon.Preferences.DefaultAppBlockPlan = DirectCast(lbPlans.SelectedItem, ProgramBlockPolicy).NAME
        refreshPlans()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SelectedPolicy = lbPlans.SelectedItem
        DialogResult = DialogResult.OK
    End Sub

    Private Sub lbPlans_DoubleClick(sender As Object, e As EventArgs) Handles lbPlans.DoubleClick
        If btnEdit.Enabled Then btnEdit.PerformClick()
    End Sub

    Private Sub lbPlans_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbPlans.SelectedIndexChanged
        Dim currentPolicy As ProgramBlockPolicy = TryCast(lbPlans.SelectedItem, ProgramBlockPolicy)
        btnOK.Enabled = currentPolicy IsNot Nothing
        btnDelete.Enabled = currentPolicy IsNot Nothing AndAlso Not currentPolicy.ReadOnly
        btnEdit.Enabled = currentPolicy IsNot Nothing
        If currentPolicy Is Nothing Then
            btnMakeDefault.Enabled = False
            Return
        End If
        btnEdit.Text = If(currentPolicy.ReadOnly, My.Resources.Resources.View, My.Resources.Resources.Edit)
        btnMakeDefault.Enabled = Not (currentPolicy.NAME = String.Format("*{0}", My.Resources.Resources.AllowAll) OrElse
                                      currentPolicy.NAME = ServerCon.Preferences.DefaultAppBlockPlan)
    End Sub

    ''' <summary>
    ''' The default plan is shown in blue with the default marker.
    ''' </summary>
    Private Sub lbPlans_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lbPlans.DrawItem
        If e.Index < 0 Then Return
        Dim plan As ProgramBlockPolicy = lbPlans.Items(e.Index)
        Dim text As String = plan.ToString()
        Dim color As Brush = Brushes.Black
        If text = ServerCon.Preferences.DefaultAppBlockPlan Then
            text &= String.Format(" {0}", My.Resources.Resources.DefaultPlan)
            color = Brushes.Blue
        End If
        e.DrawBackground()
        e.DrawFocusRectangle()
        e.Graphics.DrawString(text, lbPlans.Font, If((e.State And DrawItemState.Selected) <> 0, Brushes.White, color), e.Bounds.X, e.Bounds.Y)
    End Sub

    Private Sub refreshPlans()
        Dim allowAll As String = String.Format("*{0}", My.Resources.Resources.AllowAll)
        Dim selectionName As String = allowAll
        If lbPlans.SelectedItem IsNot Nothing Then selectionName = DirectCast(lbPlans.SelectedItem, ProgramBlockPolicy).NAME
        lbPlans.Items.Clear()
        Dim defaultPlan As New ProgramBlockPolicy()
        defaultPlan.policyName = allowAll
        defaultPlan.ReadOnly = True
        lbPlans.Items.Add(defaultPlan)
        Dim plans As New List(Of ProgramBlockPolicy)(ServerCon.Preferences.AppBlockPlans)
        Dim sharedPlans As List(Of ProgramBlockPolicy) = CommServ.GetSharedAppBlockPlans()
        If sharedPlans IsNot Nothing Then plans.AddRange(sharedPlans)
        For Each plan As ProgramBlockPolicy In plans
            lbPlans.Items.Add(plan)
            If plan.NAME = selectionName Then lbPlans.SelectedItem = plan
        Next
        If lbPlans.SelectedItem Is Nothing Then lbPlans.SelectedItem = defaultPlan
    End Sub

    Private Sub setStatusLabel()
        Try
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                Dim numSelected As Integer = NordeDorMonitorWksStatus.Instance.getSelectedUsers().Count
                Dim numOnline As Integer = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations().Count
                If numSelected > 0 AndAlso numSelected <> numOnline Then
                    lblStatus.Text = String.Format(strBlockDir, numSelected, numOnline)
                    Return
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        lblStatus.Text = strBlockAll
    End Sub

End Class

Imports NordeDor.Common

''' <summary>
''' Edits a web filtering plan, the URL twin of frmPlanDetailDialog: its name, whether it allows
''' every site except the listed ones (state 1) or blocks every site except them (state 2), and the
''' list of sites. The caller reads policy after OK; Cancel leaves the policy untouched.
''' </summary>
Public Class frmUrlPlanDetailDialog
    Public policy As UrlWhitelistPolicy

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = "New web filtering plan"
        policy = New UrlWhitelistPolicy
        rdoBlock.Checked = True
    End Sub

    Public Sub New(ByRef policy As UrlWhitelistPolicy)
        MyBase.New()
        InitializeComponent()
        Me.txtPolicyName.Text = policy.policyName
        If policy.state = 1 Then
            Me.rdoAllow.Checked = True
        Else
            Me.rdoBlock.Checked = True
        End If
        lbException.BeginUpdate()
        For Each url As UrlEntry In policy.exceptionList.urls
            lbException.Items.Add(url.strUrlName)
        Next
        lbException.EndUpdate()
        If policy.ReadOnly Then
            Me.Text = "View web filtering plan"
            Me.btnCancel.Text = My.Resources.Close
            Me.btnSave.Enabled = False
            Me.rdoAllow.Enabled = False
            Me.rdoBlock.Enabled = False
            Me.btnAdd.Enabled = False
            Me.btnRemoveException.Enabled = False
            Me.txtUrl.Enabled = False
        Else
            Me.Text = "Edit web filtering plan"
        End If
        Me.policy = policy
    End Sub

    ''' <summary>
    ''' Adds the typed site as a host name: "https://www.example.org/a" becomes "www.example.org".
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim site As String = txtUrl.Text.Trim()
        If site.Length = 0 Then Return
        Dim parsed As Uri = Nothing
        If Uri.TryCreate(If(site.Contains("://"), site, "http://" & site), UriKind.Absolute, parsed) AndAlso parsed.Host.Length > 0 Then
            site = parsed.Host
        End If
        If lbException.Items.IndexOf(site) = -1 Then lbException.Items.Add(site)
        txtUrl.Clear()
    End Sub

    Private Sub btnRemoveException_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveException.Click
        If lbException.SelectedItems.Count = 0 Then Return
        lbException.Items.Remove(lbException.SelectedItem)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If txtPolicyName.Text.Trim.Length = 0 Then
            MessageBox.Show(Me, My.Resources.PleaseSupplyAPlanName, My.Resources.PlanNameRequired, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        ElseIf txtPolicyName.Text.Substring(0, 1) = "*" Then
            ' Names starting with * are kept for the built-in plans (such as *Allow all).
            MessageBox.Show(Me, "A plan name may not begin with *.", My.Resources.InvalidName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If rdoAllow.Checked Then
            policy.state = 1
        Else
            policy.state = 2
        End If
        policy.exceptionList.urls.Clear()
        For Each site As String In lbException.Items
            Dim entry As New UrlEntry
            entry.strUrlName = site
            policy.exceptionList.urls.Add(entry)
        Next
        Dim policyName As String = mdiNORDEDOR.GetCleanString(txtPolicyName.Text)
        If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
            policyName = txtPolicyName.Text
        End If
        If policyName.Length = 0 Then
            policyName = "-"
        End If
        policy.policyName = policyName
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class

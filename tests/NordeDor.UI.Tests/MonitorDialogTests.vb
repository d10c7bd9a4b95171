Imports NordeDor.Common
Imports NordeDor.UI

''' <summary>
''' The monitor's dialogs build what frmMonitor2 hands to MCRClass: lock flags, the shut-down
''' command, the URL plan.
''' </summary>
Public Class MonitorDialogTests

    Private Shared Function Control(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub Attention_BlankScreensAlsoLocksKeyboardAndMouse()
        Using dlg As New frmSetAttention("Eyes front", 0)
            Control(Of CheckBox)(dlg, "cbBlankScreens").Checked = True
            dlg.btnOk_Click(Nothing, EventArgs.Empty)
            Assert.Equal(7, dlg.LockFlags)
            Assert.Equal("Attn-Scrn,Attn-Kb/Mouse", ComputerLockFlags.Message(dlg.LockFlags))
            Assert.Equal("Eyes front", dlg.AttentionMSG)
        End Using
    End Sub

    <Fact>
    Public Sub ShutDown_ChosenActionBecomesTheCommand()
        Using dlg As New frmShutDownWks()
            dlg.Show()
            Control(Of ComboBox)(dlg, "cbSelection").SelectedIndex = 1
            Control(Of Button)(dlg, "btnOK").PerformClick()
            dlg.Close()
            Assert.NotNull(dlg.ShutDownCmd)
            Assert.True(dlg.ShutDownCmd.DoRestart)
            Assert.False(dlg.ShutDownCmd.DoShutDown)
        End Using
    End Sub

    Private Class PlansOnly
        Inherits CommService
        Public ReadOnly Plans As New List(Of UrlWhitelistPolicy)
        Public Overrides Function GetSharedUrlPlans() As List(Of UrlWhitelistPolicy)
            Return Plans
        End Function
        Public Overrides Function GetSharedAppBlockPlans() As List(Of ProgramBlockPolicy)
            Return New List(Of ProgramBlockPolicy)
        End Function
        Public Overrides Function GetReloadURLWhitelistSubItems() As Object
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub UrlWhitelist_HandsOnThePlanChosen()
        ServerCon.Preferences = New UserPreferences()
        Dim own As New UrlWhitelistPolicy With {.policyName = "Research", .state = 2}
        own.exceptionList.urls.Add(New UrlEntry With {.strUrlName = "example.org"})
        ServerCon.Preferences.UrlWhitelist.Add(own)
        Dim comm As New PlansOnly()
        comm.Plans.Add(New UrlWhitelistPolicy With {.policyName = "School", .state = 1, .ReadOnly = True})
        Using dlg As New frmSetUrlWhitelist(comm)
            Dim plans = Control(Of ListBox)(dlg, "lbPlans")
            Assert.Equal(3, plans.Items.Count)
            Assert.True(DirectCast(plans.SelectedItem, UrlWhitelistPolicy).ReadOnly)
            plans.SelectedItem = own
            dlg.btnOK_Click(Nothing, EventArgs.Empty)
            Assert.Same(own, dlg.SelectedPolicy)
            Assert.Equal("example.org", dlg.SelectedPolicy.exceptionList.urls.Single().strUrlName)
        End Using
    End Sub

    <Fact>
    Public Sub AppBlocking_DeletedDefaultPlanIsForgottenAndAllowAllHandedOn()
        ServerCon.Preferences = New UserPreferences()
        Dim exams As New ProgramBlockPolicy With {.policyName = "Exams", .state = 2}
        ServerCon.Preferences.AppBlockPlans.Add(exams)
        Using dlg As New frmSetAppBlocking(New PlansOnly())
            dlg.Show()
            Control(Of ListBox)(dlg, "lbPlans").SelectedItem = exams
            Control(Of Button)(dlg, "btnMakeDefault").PerformClick()
            Assert.Equal("Exams", ServerCon.Preferences.DefaultAppBlockPlan)
            Control(Of Button)(dlg, "btnDelete").PerformClick()
            Assert.Empty(ServerCon.Preferences.AppBlockPlans)
            Assert.Equal("", ServerCon.Preferences.DefaultAppBlockPlan)
            Control(Of Button)(dlg, "btnOK").PerformClick()
            Assert.True(dlg.SelectedPolicy.ReadOnly)
            dlg.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TakenWks_UntickingAndRetickingOneItemKeepsTheOthersAndSelectAllInStep()
        Using dlg As New frmMonitorTakenWksDialog()
            Dim users = Control(Of CheckedListBox)(dlg, "chkLstUsers")
            Dim all = Control(Of CheckBox)(dlg, "chkAll")
            users.Items.AddRange(New Object() {"s01", "s02", "s03"})
            all.Checked = True
            users.SetItemChecked(1, False)
            Assert.False(all.Checked)
            Assert.Equal(2, users.CheckedItems.Count)
            users.SetItemChecked(1, True)
            Assert.True(all.Checked)
            Assert.Equal(3, users.CheckedItems.Count)
        End Using
    End Sub

    Private Class OneClassView
        Inherits ViewClass
        Public Sub New(ByVal classId As Guid, ByVal role As Integer)
            ViewData = New System.Data.DataSet()
            Dim dex = ViewData.Tables.Add("DEX")
            dex.Columns.Add("DCLASSID", GetType(String))
            dex.Columns.Add("DCLASSUSERTYPEID", GetType(Integer))
            dex.Rows.Add(classId.ToString(), role)
        End Sub
    End Class

    <Fact>
    Public Sub VisionStart_OnlyTheClassTeacherHasModeratorRights()
        Dim id = Guid.NewGuid()
        Assert.True(New OneClassView(id, UserType.TEACHER).ModeratorPrivelages(id))
        Assert.False(New OneClassView(id, UserType.User).ModeratorPrivelages(id))
    End Sub
End Class

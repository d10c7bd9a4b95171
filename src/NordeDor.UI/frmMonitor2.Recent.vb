Imports DevComponents.DotNetBar
Imports NordeDor.Common

Partial Public Class frmMonitor2

    ''' <summary>
    ''' How many recently applied plans and opened applications the ribbon menus list.
    ''' </summary>
    Private Const MaxRecentItems As Integer = 5

    ''' <summary>
    ''' Puts an applied blocking plan at the top of the recent plans (the built-in *Allow all plan
    ''' is not listed).
    ''' </summary>
    Private Sub AddRecentAppBlockingPlan(ByVal plan As ProgramBlockPolicy)
        AddRecentName(ServerCon.Preferences.RecentAppBlockPlans, plan.NAME)
    End Sub

    Private Sub AddRecentURLWhitelistPlan(ByVal plan As UrlWhitelistPolicy)
        AddRecentName(ServerCon.Preferences.RecentUrlWhitelistPlans, plan.NAME)
    End Sub

    Private Sub AddRecentName(ByVal recent As List(Of String), ByVal name As String)
        If recent Is Nothing OrElse String.IsNullOrEmpty(name) OrElse name.StartsWith("*") Then Return
        recent.Remove(name)
        recent.Insert(0, name)
        If recent.Count > MaxRecentItems Then recent.RemoveRange(MaxRecentItems, recent.Count - MaxRecentItems)
    End Sub

    ''' <summary>
    ''' Puts the applications just opened at the top of the recent applications.
    ''' </summary>
    Private Sub AddRecentOpenApplication(ByVal pkg As ElviLio.Monitor.MonitorEventAppPackage)
        If pkg Is Nothing OrElse pkg.Apps Is Nothing Then Return
        If ServerCon.Preferences.RecentOpenApplications Is Nothing Then ServerCon.Preferences.RecentOpenApplications = New List(Of ApplicationInfo)
        Dim recent As List(Of ApplicationInfo) = ServerCon.Preferences.RecentOpenApplications
        For i As Integer = pkg.Apps.Count - 1 To 0 Step -1
            recent.Remove(pkg.Apps(i))
            recent.Insert(0, pkg.Apps(i))
        Next
        If recent.Count > MaxRecentItems Then recent.RemoveRange(MaxRecentItems, recent.Count - MaxRecentItems)
    End Sub

    ''' <summary>
    ''' Rebuilds a recent-items menu: one button per entry, the entry in its Tag, clicks going to
    ''' the main window's handler for that menu.
    ''' </summary>
    Private Shared Sub RebuildRecentMenu(ByVal container As ItemContainer, ByVal entries As IEnumerable(Of Object), ByVal handler As EventHandler)
        For Each old As BaseItem In container.SubItems
            RemoveHandler old.Click, handler
        Next
        container.SubItems.Clear()
        For Each entry As Object In entries
            Dim btn As New ButtonItem
            btn.Text = entry.ToString()
            btn.Tag = entry
            btn.CanCustomize = False
            AddHandler btn.Click, handler
            container.SubItems.Add(btn)
        Next
    End Sub

    ''' <summary>
    ''' The default plan button shows the default plan when one is set (not *Allow all).
    ''' </summary>
    Private Shared Sub ShowDefault(ByVal defaultName As String, ByVal label As BaseItem, ByVal button As ButtonItem)
        Dim hasDefault As Boolean = Not (String.IsNullOrEmpty(defaultName) OrElse defaultName = String.Format("*{0}", My.Resources.Resources.AllowAll))
        label.Visible = hasDefault
        button.Visible = hasDefault
        If hasDefault Then button.Text = defaultName
    End Sub

    Public Sub ReloadAppBlockingSubItems()
        Try
            Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
            ShowDefault(ServerCon.Preferences.DefaultAppBlockPlan, main.lblAppBlockDefault, main.btnAppBlockDefault)
            RebuildRecentMenu(main.icAppBlocking, ServerCon.Preferences.RecentAppBlockPlans.Cast(Of Object), AddressOf main.appBlockPlan_click)
            main.lblAppBlockList.Visible = main.icAppBlocking.SubItems.Count > 0
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub ReloadURLWhitelistSubItems()
        Try
            Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
            ShowDefault(ServerCon.Preferences.DefaultURLWhitelistPlan, main.lblURLWhitelistDefault, main.btnURLWhitelistDefault)
            RebuildRecentMenu(main.icURLFiltering, ServerCon.Preferences.RecentUrlWhitelistPlans.Cast(Of Object), AddressOf main.bMoreURLWhitelist_Click)
            main.lblURLWhitelistList.Visible = main.icURLFiltering.SubItems.Count > 0
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub ReloadOpenApplicationsSubItems()
        Try
            Dim main As mdiNORDEDOR = mdiNORDEDOR.Instance
            Dim defaultApp As ApplicationInfo = ServerCon.Preferences.DefaultOpenApplication
            Dim hasDefault As Boolean = defaultApp IsNot Nothing AndAlso Not String.IsNullOrEmpty(defaultApp.ToString)
            main.btnOpenAppDefault.Visible = hasDefault
            main.lblManageAppDefault.Visible = hasDefault
            If hasDefault Then
                main.btnOpenAppDefault.Text = String.Format(My.Resources.Resources.LaunchApp, defaultApp.ToString)
                main.btnOpenAppDefault.Tag = defaultApp
            End If
            Dim recent As IEnumerable(Of Object) = If(ServerCon.Preferences.RecentOpenApplications, New List(Of ApplicationInfo)).Cast(Of Object)
            RebuildRecentMenu(main.icOpenApplicationsSub, recent, AddressOf main.btnMoreOpenApp_Click)
            For Each btn As ButtonItem In main.icOpenApplicationsSub.SubItems
                btn.Text = String.Format(My.Resources.Resources.LaunchApp, btn.Tag.ToString)
            Next
            main.lblRecentApplications.Visible = main.icOpenApplicationsSub.SubItems.Count > 0
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

End Class

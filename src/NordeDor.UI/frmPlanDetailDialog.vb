' Builds or edits an application blocking plan: a name, an allow-all or block-all mode, and a list
' of program exceptions shown in a list box. Exceptions come from three sources: the start menu
' browser (Add button or double-click), a file picked with the Browse dialog, or an app bundle
' found by searching the cloud catalog. The searchCloud flag records which browser is showing, and
' Add reads from that browser. Save copies the form state back into the public policy field and
' closes with OK, and the caller reads the result from there. Names pass through GetCleanString
' only when the server version number is below 5052100.
Imports NordeDor.Common
Imports NordeDor.Interop
Imports Newtonsoft.Json
Imports NordeDor.Communication

Public Class frmPlanDetailDialog
    ''' <summary>
    ''' Holds the plan being edited. After the dialog returns OK, the caller reads the saved name,
    ''' state and exceptions from this field.
    ''' </summary>
    Public policy As ProgramBlockPolicy
    Private m_tooltip_allow As String = My.Resources.AllowAllAppsExceptExceptions
    Private m_tooltip_block As String = My.Resources.BlockAllAppsExceptExceptions
    ''' <summary>
    ''' True while the cloud browser is shown in place of the start menu browser. Cloud search sets
    ''' it and Refresh clears it.
    ''' </summary>
    Private searchCloud As Boolean = False
    ''' <summary>
    ''' Index of the default icon in imgStatic. Its string form is also used as the image key for
    ''' cloud results.
    ''' </summary>
    Private Const ICONFILEDEFAULT As Integer = 0

    ''' <summary>
    ''' Builds the dialog for a new plan, starting from a fresh ProgramBlockPolicy and showing the
    ''' start menu browser.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        CloudAppBrowser1.Visible = False
        Me.Text = My.Resources.eldemex.NewApplicationBlockingPlan
        policy = New ProgramBlockPolicy
    End Sub

    ''' <summary>
    ''' Builds the dialog for an existing plan. State 1 selects Allow and any other value selects
    ''' Block. A read-only plan disables every editing control and relabels Cancel as Close.
    ''' </summary>
    Public Sub New(ByRef policy As ProgramBlockPolicy)
        MyBase.New()
        InitializeComponent()
        CloudAppBrowser1.Visible = False
        'reflect policy's information into the dialog
        Me.txtPolicyName.Text = policy.policyName
        If policy.state = 1 Then
            Me.rdoAllow.Checked = True
        Else
            Me.rdoBlock.Checked = True
        End If
        'and the list of exceptions
        lbException.BeginUpdate()
        ' Adds the stored listings themselves, so a listing that stays in the list box is the same
        ' object that Save writes back.
        For Each pl As ProgramListing In policy.exceptionList.programs
            lbException.Items.Add(pl)
        Next
        lbException.EndUpdate()
        If policy.ReadOnly Then
            Me.Text = My.Resources.eldemex.ViewApplicationBlockingPlan
            Me.btnCancel.Text = My.Resources.Close
            Me.btnSave.Enabled = False
            Me.rdoAllow.Enabled = False
            Me.rdoBlock.Enabled = False
            Me.btnAdd.Enabled = False
            Me.btnRemoveException.Enabled = False
            Me.btnBrowse.Enabled = False
        Else
            Me.Text = My.Resources.eldemex.EditApplicationBlockingPlan
        End If

        'update the member
        Me.policy = policy

    End Sub

    ''' <summary>
    ''' Adds the current selection from whichever browser is visible. A start menu item adds one
    ''' listing. A cloud bundle adds one listing per application in the bundle. Entries already in
    ''' the list box are skipped.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim pl As ProgramListing = Nothing
        If searchCloud = False Then
            Dim appinfo As ApplicationInfo
            appinfo = Nothing
            appinfo = StartMenuBrowser1.SelectedApplicationInfo

            If appinfo IsNot Nothing Then
                ' The blocker is held only while getProgramListing runs and is disposed as soon as
                ' it returns.
                Using ts As New Wow64RedirectionBlocker
                    pl = appinfo.getProgramListing()
                End Using
                If pl IsNot Nothing Then
                    'a programlisting is an element in our exception list
                    If lbException.Items.IndexOf(pl) = -1 Then
                        Dim progTitle = mdiNORDEDOR.GetCleanString(pl.progTitle)
                        ' At server version 5052100 or higher the raw title is kept. Below that,
                        ' the cleaned form is used.
                        If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                            progTitle = pl.progTitle
                        End If
                        pl.progTitle = progTitle

                        Dim progInternalName = mdiNORDEDOR.GetCleanString(pl.progInternalName)
                        If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                            progInternalName = pl.progInternalName
                        End If
                        pl.progInternalName = progInternalName
                        lbException.Items.Add(pl)
                    End If
                End If
            End If
        ElseIf CloudAppBrowser1.lvCloudApps.SelectedItems.Count > 0 Then
            ' Each cloud list item's Tag holds the JSON for one AppBundleViewModel, which is
            ' turned back into an object here.
            Dim tag As String = CStr(CloudAppBrowser1.lvCloudApps.SelectedItems(0).Tag)
            Dim programListings = GetProgramListingsForCloudAppBundle(JsonConvert.DeserializeObject(Of AppBundleViewModel)(tag))
            For Each program As ProgramListing In programListings
                If lbException.Items.IndexOf(program) = -1 Then
                    lbException.Items.Add(program)
                End If
            Next
        End If

    End Sub

    Private Sub btnRemoveException_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveException.Click
        ' Returns early when nothing is selected. Only the primary SelectedItem is removed.
        If lbException.SelectedItems.Count = 0 Then Return
        lbException.Items.Remove(lbException.SelectedItem)
    End Sub

    ''' <summary>
    ''' Builds a listing from an executable the user picks, reading the name and description from
    ''' its version resource. Any failure is logged and nothing is added.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try

            Using dlg As New OpenFileDialog
            dlg.DereferenceLinks = True
            dlg.Filter = My.Resources.velravex.ExeFileType
            Dim dr As DialogResult = dlg.ShowDialog(Me)
            ' Returning inside the Using block still disposes the dialog.
            If dr = DialogResult.Cancel Then Return
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(dlg.FileName)
            Dim pl As New NordeDor.Common.ProgramListing
            pl.progInternalName = fvi.InternalName
            pl.progTitle = fvi.FileDescription
            Dim index As Integer = 0
            If pl.progInternalName Is Nothing OrElse (pl.progInternalName.Trim = String.Empty) Then
                'if the fvi.InternalName is null or empty
                'use the last part of the filename
                index = dlg.FileName.LastIndexOf("\")
                ' Keeps the text after the last backslash: "C:\Tools\app.exe" gives "app.exe".
                ' With no backslash, LastIndexOf returns -1, so Substring(0) keeps the whole path.
                pl.progInternalName = dlg.FileName.Substring(index + 1)
            End If
            If pl.progTitle Is Nothing OrElse pl.progTitle.Trim = String.Empty Then
                'If FVI.FileDescription is null or empty
                'use the ProgInternalName
                pl.progTitle = pl.progInternalName
            End If

            Dim progTitle = mdiNORDEDOR.GetCleanString(pl.progTitle)
            If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                progTitle = pl.progTitle
            End If
            pl.progTitle = progTitle

            Dim progInternalName = mdiNORDEDOR.GetCleanString(pl.progInternalName)
            If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                progInternalName = pl.progInternalName
            End If
            pl.progInternalName = progInternalName

            ' The icon bytes come from the file itself, so DrawItem can show the icon later.
            pl.Icon = ProgramBlockPolicy.getIconBytes(dlg.FileName)
            Dim strIconEncoding As String = Convert.ToBase64String(pl.Icon)
            lbException.Items.Add(pl)
            End Using
        Catch ex As System.Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the name, then writes the mode, exceptions and name into policy. It sets
    ''' DialogResult only on success, so a failed check leaves the dialog open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'vaildate and save
        If txtPolicyName.Text.Trim.Length = 0 Then
            MessageBox.Show(Me, My.Resources.PleaseSupplyAPlanName, My.Resources.PlanNameRequired, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        ElseIf txtPolicyName.Text.Substring(0, 1) = "*" Then
            MessageBox.Show(Me, My.Resources.AppBlockingPlanMayNotBeginWithAsterisk, My.Resources.InvalidName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        'update this policy
        If rdoAllow.Checked Then
            policy.state = 1 'allow all except
        Else
            policy.state = 2 'block all except
        End If
        ' The list box is the source of truth. The stored list is cleared and rebuilt from it in
        ' display order, so removals take effect.
        policy.exceptionList.programs.Clear()
        For Each obj As Object In lbException.Items
            policy.exceptionList.programs.Add(obj)
        Next

        Dim policyName As String = mdiNORDEDOR.GetCleanString(txtPolicyName.Text)
        If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
            policyName = txtPolicyName.Text
        End If
        ' If the chosen name ends up empty, "-" is stored so the plan never gets an empty name.
        If policyName.Length = 0 Then
            policyName = "-"
        End If
        policy.policyName = policyName

        ' Setting DialogResult closes a modally shown form and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Owner-draws each row: background and focus rectangle first, then the icon at x 0 and the
    ''' title at x 20, both on the row's top edge.
    ''' </summary>
    Private Sub lbException_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbException.DrawItem
        Dim pl As ProgramListing
        Try
            If e.Index >= 0 Then
                pl = DirectCast(DirectCast(sender, ListBox).Items(e.Index), ProgramListing)
                e.DrawBackground()
                e.DrawFocusRectangle()
                ' The icon is drawn in its own Try, so a listing whose icon fails still gets its
                ' title drawn.
                Try
                    e.Graphics.DrawImage(pl.getIconAsBitmap, 0, e.Bounds.Y)
                Catch ex As System.Exception
                    Log.WriteException(ex)
                End Try
                e.Graphics.DrawString(pl.progTitle, Me.Font, System.Drawing.Brushes.Black, CType(20, Single), e.Bounds.Y)
            End If
        Catch ex As System.Exception
            Log.WriteException(ex)
        End Try
    End Sub

    'this one handles a file that has been double clicked in the fileListView
    Private Sub StartMenuBrowser1_FileDoubleClickedEvent(ByVal appinfo As ApplicationInfo) Handles StartMenuBrowser1.FileDoubleClickedEvent
        ' Mirrors the start menu path of btnAdd_Click: the same duplicate check and the same
        ' version-gated cleaning before adding.
        Dim pl As ProgramListing = Nothing
        If appinfo IsNot Nothing Then
            Using ts As New Wow64RedirectionBlocker
                pl = appinfo.getProgramListing
            End Using
            If pl IsNot Nothing Then
                'a programlisting is an element in our exception list
                If lbException.Items.IndexOf(pl) = -1 Then
                    'it is not yet in the list

                    Dim progTitle = mdiNORDEDOR.GetCleanString(pl.progTitle)
                    If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                        progTitle = pl.progTitle
                    End If
                    pl.progTitle = progTitle

                    Dim progInternalName = mdiNORDEDOR.GetCleanString(pl.progInternalName)
                    If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                        progInternalName = pl.progInternalName
                    End If
                    pl.progInternalName = progInternalName
                    lbException.Items.Add(pl)
                End If
            End If
        End If
    End Sub

    Private Sub frmPlanDetailDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'we only want to browse executable items
        Me.StartMenuBrowser1.ShowOnlyExecutablePrograms = True
    End Sub

    Private Sub frmPlanDetailDialog_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Fills the start menu browser once the form is visible.
        Me.StartMenuBrowser1.Reset()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Leaves cloud mode first: it hides and resets the cloud browser, clears the search text
        ' and shows the start menu browser again.
        If searchCloud = True Then
            CloudAppBrowser1.Visible = False
            CloudAppBrowser1.Reset()
            StartMenuBrowser1.Visible = True
            txtCloudSearch.Text = ""
            searchCloud = False
        End If
        ' The button stays disabled while Reset runs, so a second click cannot start another
        ' reset.
        btnRefresh.Enabled = False
        StartMenuBrowser1.Reset()
        btnRefresh.Enabled = True
    End Sub

    Private Sub rdoAllow_CheckedChanged(sender As Object, e As EventArgs) Handles rdoAllow.CheckedChanged

    End Sub

    Private Sub rdoAllow_MouseHover(sender As Object, e As EventArgs) Handles rdoAllow.MouseHover
        MyBase.OnMouseHover(e)
        ' Shows the tooltip for 5000 ms, placed relative to the form: 230 px left of the plan type
        ' group box and 20 px below its bottom edge.
        ToolTip1.Show(m_tooltip_allow, Me, gbPlanType.Location.X - 230, gbPlanType.Location.Y + gbPlanType.Size.Height + 20, 5000)
    End Sub

    Private Sub rdoBlock_MouseHover(sender As Object, e As EventArgs) Handles rdoBlock.MouseHover
        MyBase.OnMouseHover(e)
        ' Same placement as the Allow tooltip, but 210 px to the left.
        ToolTip1.Show(m_tooltip_block, Me, gbPlanType.Location.X - 210, gbPlanType.Location.Y + gbPlanType.Size.Height + 20, 5000)
    End Sub

    ''' <summary>
    ''' Adds every application in the double-clicked bundle, skipping any already listed. It reads
    ''' the first selected item, assuming the double-click has selected one.
    ''' </summary>
    Private Sub CloudBrowser1_DoubleClick() Handles CloudAppBrowser1.AppDoubleClickedEvent
        Dim bundleJson As String = CStr(CloudAppBrowser1.lvCloudApps.SelectedItems(0).Tag)
        Dim programListings = GetProgramListingsForCloudAppBundle(JsonConvert.DeserializeObject(Of AppBundleViewModel)(bundleJson))
        For Each program As ProgramListing In programListings
            If lbException.Items.IndexOf(program) = -1 Then
                lbException.Items.Add(program)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first click switches to the cloud view and repaints before the search runs. Later clicks
    ''' only search again.
    ''' </summary>
    Private Sub btnCloudSearch_Click(sender As Object, e As EventArgs) Handles btnCloudSearch.Click
        If searchCloud = False Then
            searchCloud = True
            StartMenuBrowser1.Visible = False
            CloudAppBrowser1.Visible = True
            Me.Refresh()
        End If
        LoadCloudApps()
    End Sub

    Public Sub LoadCloudApps()
        Try
            ' A Nothing result, for example from a JSON body of null, is skipped without showing
            ' anything.
            Dim apps As List(Of AppBundleViewModel) = GetListOfAppsFromCloud(txtCloudSearch.Text)
            If apps IsNot Nothing Then
                Dim images As ImageList = GetAppImages(apps)
                CloudAppBrowser1.LoadListViewFromCloud(apps, images)
                ' Exactly 30 results triggers the notice asking the user to refine the search.
                If apps.Count = 30 Then
                    MessageBox.Show("The maximum number of results were returned. If the application you are looking for is not represented, please try refining your search", "NordeDor")
                End If
            End If
        Catch ex As Exception
            Log.WriteFormatted("PlanDetailDialog", "An error occurred attempting to get Apps from the cloud.")
            Log.WriteException(ex)
            ShowCloudError()
        End Try

    End Sub

    ''' <summary>
    ''' Overridable, so a subclass can replace the error message box.
    ''' </summary>
    Public Overridable Sub ShowCloudError()
        MessageBox.Show("There was an error while trying to search cloud apps. If this persists, please contact your NordeDor Administrator.", "NordeDor Error", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Builds an image list with one entry per app. Every entry is the default imgStatic icon under
    ''' the key "0".
    ''' </summary>
    Private Function GetAppImages(apps As List(Of AppBundleViewModel)) As ImageList
        Dim images As ImageList = New ImageList
        Dim apiClient As New CloudApiClient
        For Each app In apps
            images.Images.Add(ICONFILEDEFAULT.ToString, imgStatic.Images(ICONFILEDEFAULT))
        Next
        Return images
    End Function

    Private Function GetListOfAppsFromCloud(term As String) As List(Of AppBundleViewModel)
        Dim apiClient As New CloudApiClient
        ' Sends the search box text along with the server and short name from the connection
        ' settings.
        Dim responseJson = apiClient.GetApplicationsFromCloud(txtCloudSearch.Text, ServerCon.Settings.Server, ServerCon.Settings.ShortName)
        Return Deserialize(responseJson)
    End Function

    'deserialize Cloud objects
    Private Function Deserialize(json As String) As List(Of AppBundleViewModel)
        Dim deserializeResponse As List(Of AppBundleViewModel) = Nothing
        deserializeResponse = JsonConvert.DeserializeObject(Of List(Of AppBundleViewModel))(json)
        Return deserializeResponse
    End Function

    ''' <summary>
    ''' Makes one listing per application in the bundle. The internal name and title come from the
    ''' app's InternalName and LocalizedName, and are cleaned only below server version 5052100.
    ''' </summary>
    Private Function GetProgramListingsForCloudAppBundle(bundle As AppBundleViewModel) As List(Of ProgramListing)
        Dim programListings As List(Of ProgramListing) = New List(Of ProgramListing)
        For Each app As AppViewModel In bundle.Applications
            Dim pl As ProgramListing = New ProgramListing
            pl.InternalName = If(ServerCon.Srv.ServerVersionNumber >= 5052100, app.InternalName, mdiNORDEDOR.GetCleanString(app.InternalName))
            pl.Title = If(ServerCon.Srv.ServerVersionNumber >= 5052100, app.LocalizedName, mdiNORDEDOR.GetCleanString(app.LocalizedName))
            Dim strIconEncoding As Byte() = Convert.FromBase64String(ProgramBlockPolicy.strIconDefault)
            programListings.Add(pl)
        Next
        Return programListings
    End Function

End Class

Imports NordeDor.Common
Imports NordeDor.Communication.InboxHandlers
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Interop

Public Class frmSetOpenCloseApp

#Region "Declares"

    Const GBCLOSEACTIONHEIGHT As Integer = 100
    Const DEFAULTAPPICON As Integer = 0

    'ImageList.
    Private Const INITIMAGEKEY As Integer = 0

    ''' <summary>
    ''' After a reload this refers to the same list object as
    ''' ServerCon.Preferences.OpenCloseAppList, so changes made through either one, such as clearing
    ''' isNewApp or deleting, affect both.
    ''' </summary>
    Private _AppPkg As New List(Of ApplicationInfo)

    Private m_bForceClose As Boolean = False

    'Flag to know when form is in the CLOSE Mode or OPEN mode.
    Private m_bCloseForm As Boolean = False

    'Image key used for the image list.
    Private m_nImageKey As Integer = INITIMAGEKEY

#End Region

    ''' <summary>
    ''' Counter used to build image keys; InitializeList resets it to 0 and each app with an icon
    ''' takes the next number, so three such apps get keys "1", "2" and "3". It is shared with
    ''' LoadPredefinedApps so keys do not collide within one load.
    ''' </summary>
    Private Property ImageKey() As Integer
        Get
            Return Me.m_nImageKey
        End Get
        Set(ByVal value As Integer)
            Me.m_nImageKey = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by OK with the tags of the checked rows and never cleared by this form.
    ''' </summary>
    Public SelectedApps As New List(Of ApplicationInfo)

#Region "CloseForm"
    Private Property CloseForm() As Boolean
        Get
            Return Me.m_bCloseForm
        End Get
        Set(ByVal value As Boolean)
            Me.m_bCloseForm = value
        End Set
    End Property

#End Region

#Region "ForceClose"

    Public Property ForceClose() As Boolean
        Get
            Return Me.m_bForceClose
        End Get
        Set(ByVal value As Boolean)
            Me.m_bForceClose = value
        End Set
    End Property
#End Region


#Region "Functions"

    ''' <summary>
    ''' This is the constructor for the class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal isCloseAppForm As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Close mode relabels the form, shows the safe or forced choice and hides Make Default;
        ' open mode hides and collapses the close-action group.
        If isCloseAppForm Then
            Me.Text = My.Resources.CloseApplications
            Me.gbMain.Text = My.Resources.ChooseAppsToClose
            Me.btnOK.Text = My.Resources.Terminate
            Me.lblSelectInstructions.Text = My.Resources.velravex.SelectTheApplicationsToClose
            Me.gbCloseAction.Visible = True
            ' Must be set before setStatusMessage runs at the end of the constructor, because the
            ' status text picks Open or Close from it.
            CloseForm = True
            ' Close mode has no default app to set, so the button is hidden.
            Me.btnMakeDefault.Visible = False

            Try
                If Not ServerCon.Preferences Is Nothing Then
                    ' With no preferences, or on an error, the designer default of Safe stays
                    ' checked.
                    rbForce.Checked = ServerCon.Preferences.ForceCloseApplications
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Else
            Me.Text = My.Resources.OpenApplications
            Me.gbMain.Text = My.Resources.ChooseAppsToOpen
            Me.btnOK.Text = My.Resources.Launch
            Me.lblSelectInstructions.Text = My.Resources.velravex.SelectTheApplicationsToOpen
            Me.gbCloseAction.Visible = False
            Me.gbCloseAction.Size = New System.Drawing.Size(Me.gbCloseAction.Size.Width, 0)
        End If

        'Set status message.
        setStatusMessage()
    End Sub

#End Region

#Region "form events and load"

    Private Sub frmSetOpenCloseApp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NewFormSize As New System.Drawing.Size(Me.Size.Width, Me.Size.Height)
        If Not CloseForm Then
            ' Open mode hides the close-action group, so the form loses that height; for example
            ' 400 pixels tall becomes 300.
            NewFormSize = New System.Drawing.Size(NewFormSize.Width, NewFormSize.Height - GBCLOSEACTIONHEIGHT)
        End If
        If mdiNORDEDOR.Instance IsNot Nothing AndAlso mdiNORDEDOR.Instance.ScaleFactor > 1 Then
            ' Above a scale factor of 1 the form is widened by a further 25 pixels.
            NewFormSize = New System.Drawing.Size(NewFormSize.Width + 25, NewFormSize.Height)
        End If
        Me.Size = NewFormSize
    End Sub

    ''' <summary>
    ''' The list is rebuilt from the current preferences every time the form is shown.
    ''' </summary>
    Private Sub frmSetOpenCloseApp_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Reload all open applications.
        ReloadAppPreferences()
    End Sub

    Private strAppsAll As String = My.Resources.OpenOrCloseApplicationsOnAllWks ' "All workstations will open selected applications."
    Private strAppsDirected As String = My.Resources.OpenOrCloseApplicationsOnSomeWks ' "{0} out of {1} workstations will open selected applications."

    ''' <summary>
    '''  Set the status message. the selected workstations and connected workstations.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setStatusMessage()
        'all users
        Try
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                Dim nSelectedStations As Integer = NordeDorMonitorWksStatus.Instance.getSelectedUsers.Count
                Dim nConnectedStations As Integer = NordeDorMonitorWksStatus.Instance.getConnectedWorkstations.Count
                ' Example: 3 selected of 10 connected shows the "some workstations" text; 0
                ' selected, or 10 of 10, shows the "all workstations" text.
                If nSelectedStations > 0 AndAlso nSelectedStations <> nConnectedStations Then
                    ' Format arguments are, in order, the Open or Close word, the selected count
                    ' and the connected count.
                    lblStatus.Text = String.Format(strAppsDirected, IIf(CloseForm, My.Resources.Close, My.Resources.Open), _
                                        nSelectedStations, nConnectedStations)
                Else
                    lblStatus.Text = String.Format(strAppsAll, IIf(CloseForm, My.Resources.Close, My.Resources.Open))
                End If
            Else
                lblStatus.Text = String.Format(strAppsAll, IIf(CloseForm, My.Resources.Close, My.Resources.Open))
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            lblStatus.Text = String.Format(strAppsAll, IIf(CloseForm, My.Resources.Close, My.Resources.Open))
        End Try

    End Sub

#End Region

#Region "ReloadAppPreferences"
    ''' <summary>
    ''' This method reload the app preferences
    ''' </summary>
    ''' <param name="bModifiedList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReloadAppPreferences(Optional ByVal bModifiedList As Boolean = False) As Integer
        Dim nCountError As Integer = 0

        Try
            If Not ServerCon.Preferences Is Nothing And Not ServerCon.Preferences.OpenCloseAppList Is Nothing Then


                '3) Load the server side informatation.
                _AppPkg = ServerCon.Preferences.OpenCloseAppList

                LoadAppPreferencesIntoLV(bModifiedList)

            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        btnOK.Focus()

        Return nCountError
    End Function

#End Region

#Region "LoadAppPreferencesIntoLV"
    ''' <summary>
    ''' First will load the prepacked apps then it will load the acutal apps.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadAppPreferencesIntoLV(Optional ByVal bModifiedList As Boolean = False) As Integer
        Dim nCountError As Integer = 0

        ' The Wow64RedirectionBlocker is disposed on leaving the block, including through the
        ' Return, so it spans the whole load.
        Using Redirection As New NordeDor.Interop.Wow64RedirectionBlocker

            Try

                'A) ReInitialize the list.
                InitializeList()

                '1) Add Default Apps to List.
                Dim nDefaultIndex As Integer = -1
                LoadPredefinedApps(nDefaultIndex)

                '2) Add the Default Application if it exists.
                Dim bDefaultExists As Boolean = False
                Dim bDefaultSelected As Boolean = False
                If Not ServerCon.Preferences.DefaultOpenApplication Is Nothing Then
                    Dim nIndex As Integer = -1
                    ' IndexOf compares with Equals, so the default counts as present only if an
                    ' equal entry is in the saved list; a predefined default is marked in
                    ' LoadPredefinedApps instead.
                    nIndex = _AppPkg.IndexOf(ServerCon.Preferences.DefaultOpenApplication)
                    If nIndex >= 0 Then
                        bDefaultExists = True
                    End If
                End If


                '3) Load the app preferences.
                For Each app As ApplicationInfo In _AppPkg

                    ' Each app has its own Try so one bad entry is logged and skipped while the
                    ' rest still load.
                    Try
                        Dim lviApp As New ListViewItem(app.ToString)

                        Dim bAppSelected As Boolean = False

                        '6) If the Application is the default application.
                        If Not CloseForm AndAlso bDefaultExists AndAlso ServerCon.Preferences.DefaultOpenApplication.Equals(app) Then
                            lviApp.Text &= String.Format(My.Resources.DefaultIdentifier)
                            lviApp.ForeColor = System.Drawing.Color.Blue
                            bAppSelected = True
                        ElseIf CloseForm AndAlso ServerCon.Preferences.DefaultCloseApplication.Equals(app) Then
                            bAppSelected = True
                        End If

                        'b) Add the icon.
                        If Not app.AppIcon Is Nothing Then
                            ImageKey += 1
                            lviApp.ImageKey = ImageKey.ToString
                            imgIcons.Images.Add(ImageKey.ToString, app.AppIcon)
                        Else
                            lviApp.ImageKey = DEFAULTAPPICON.ToString
                        End If

                        '7) Add the application into the Listview.
                        lviApp.Tag = app
                        lvApps.Items.Add(lviApp)


                        '9) Set control state based on whether anything is selected.
                        If bAppSelected Then
                            lviApp.Selected = True
                            lviApp.Checked = True
                            bDefaultSelected = True
                        End If

                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try

                Next app

                'Variable to store the "select" state for new app.
                Dim bNewAppChecked As Boolean = False

                'Loop through list to check new app.
                For Each lviApp As ListViewItem In lvApps.Items

                    'Check if icon is new app.
                    If CType(lviApp.Tag, ApplicationInfo).isNewApp Then
                        lviApp.Selected = True
                        lviApp.Checked = True
                        bNewAppChecked = True
                    End If
                Next

                'Reset new app boolean
                For Each appInfo As ApplicationInfo In _AppPkg
                    ' Clearing the flag on the shared preference objects means a newly added app
                    ' is pre-checked only on the first load after it was added.
                    If appInfo.isNewApp Then
                        appInfo.isNewApp = False
                    End If
                Next

                ' The fallback pre-selection applies only when no new app was checked, the list
                ' has rows, and the reload did not follow a list change.
                If (Not bNewAppChecked) Then
                    If (lvApps.Items.Count > 0) Then
                        ' Select first item in the list.
                        If (Not bModifiedList) Then
                            If CloseForm AndAlso Not bDefaultSelected Then
                                lvApps.Items(0).Selected = True
                                lvApps.Items(0).Checked = True
                            ElseIf Not bDefaultSelected Then
                                ' lvApps sorts ascending, so index 0 is the first item
                                ' alphabetically, not the first one added.
                                lvApps.Items(0).Selected = True
                                lvApps.Items(0).Checked = True
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            Return nCountError
        End Using

    End Function

#End Region

#Region "Initialization.."

#Region "InitializeList"
    Public Sub InitializeList()

        Try
            'Clear the list.
            Me.lvApps.Items.Clear()
            ' Clearing the images along with the items lets the keys restart from 1 on each reload
            ' without clashing.
            Me.imgIcons.Images.Clear()

            'Add the unknown icon image.
            imgIcons.Images.Add(imgStatic.Images(INITIMAGEKEY))

            'Set image key.
            ImageKey = INITIMAGEKEY
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
#End Region

#Region "LoadPredefinedApps"
    ''' <summary>
    ''' Load the predefined apps from the write method.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadPredefinedApps(Optional ByRef nDefaultIndex As Integer = -1)


        Try


            For Each app As ApplicationInfo In ApplicationInfo.GetDefaultApps

                Try
                    ' Predefined apps are shown in gray; the default among them turns blue in open
                    ' mode.
                    Dim lvi As New ListViewItem(app.ToString)
                    lvi.ForeColor = System.Drawing.Color.Gray

                    '1) If the Application is the default application.
                    Dim bIsDefault As Boolean = False
                    If Not CloseForm AndAlso Not ServerCon.Preferences.DefaultOpenApplication Is Nothing AndAlso ServerCon.Preferences.DefaultOpenApplication.Equals(app) Then
                        lvi.Text &= String.Format(My.Resources.DefaultIdentifier)
                        lvi.ForeColor = System.Drawing.Color.Blue
                        bIsDefault = True
                    End If

                    '2) Add the icon.
                    If Not app.AppIcon Is Nothing Then
                        ImageKey += 1
                        lvi.ImageKey = ImageKey.ToString
                        Me.imgIcons.Images.Add(ImageKey.ToString, app.AppIcon)
                    Else
                        lvi.ImageKey = DEFAULTAPPICON.ToString
                    End If

                    '3) Add the application into the Listview.
                    lvi.Tag = app
                    Me.lvApps.Items.Add(lvi)

                    If bIsDefault Then
                        nDefaultIndex = lvi.Index
                    End If

                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

            Next app
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
#End Region

#End Region

#Region "Form Controls"

    Private Sub lvApps_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvApps.SelectedIndexChanged
        Try
            If lvApps.SelectedItems.Count = 1 AndAlso Not lvApps.SelectedItems(0) Is Nothing Then

                'A) Change "Make Default" button depending.
                If lvApps.SelectedItems(0).Text.EndsWith(String.Format(My.Resources.DefaultIdentifier)) Then
                    'Make default button should be unclickable.
                    btnMakeDefault.Enabled = False
                Else
                    'All other applicaitons,make default 
                    btnMakeDefault.Enabled = True
                End If

                'B) Change "Delete".
                Try
                    ' Predefined apps cannot be deleted.
                    If (CType(lvApps.SelectedItems(0).Tag, ApplicationInfo).IsDefaultApp) Then
                        btnDelete.Enabled = False
                    Else
                        btnDelete.Enabled = True
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

                'b) If no application is selected, or multiple applications are selected, then disable.
            Else
                ' Make Default needs exactly one selected row.
                btnMakeDefault.Enabled = False

                Dim bDisable As Boolean = False
                Try
                    'Check to see if the default is 
                    For Each item As ListViewItem In lvApps.SelectedItems
                        ' With several rows selected, one predefined app among them disables
                        ' Delete for the whole selection.
                        If (CType(item.Tag, ApplicationInfo).IsDefaultApp) Then
                            bDisable = True
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

                If bDisable Then
                    btnDelete.Enabled = False
                Else
                    If lvApps.SelectedItems.Count = 0 Then
                        btnDelete.Enabled = False
                    Else
                        btnDelete.Enabled = True
                    End If
                End If

            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try


    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try

            Dim frmEditAppDetail As New frmOpenCloseDetailDialog

            If frmEditAppDetail.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Reloading without the modified flag reapplies the pre-selection of the default
                ' or first row.
                ReloadAppPreferences()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnMakeDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeDefault.Click
        Try


            ' Uses the first selected row; the button is enabled only when exactly one row is
            ' selected.
            If lvApps.SelectedItems.Count > 0 AndAlso Not lvApps.SelectedItems(0).Tag Is Nothing AndAlso Not ServerCon.Preferences Is Nothing Then
                'Set application as new default app.
                ServerCon.Preferences.DefaultOpenApplication = lvApps.SelectedItems(0).Tag

                'Reload the app preferences.
                ReloadAppPreferences()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim nCtr As Integer

        Try

            If lvApps.CheckedItems.Count > 0 Then
                Try

                    For nCtr = 0 To lvApps.CheckedItems.Count - 1
                        If Not lvApps.CheckedItems(nCtr).Tag Is Nothing Then
                            SelectedApps.Add(lvApps.CheckedItems(nCtr).Tag)
                        End If
                    Next
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            End If

            'B) Set the force close on preferences if close is requested.
            If CloseForm Then
                ' Callers read ForceClose after the dialog returns; it changes only here, in close
                ' mode.
                ForceClose = rbForce.Checked

                If Not ServerCon.Preferences Is Nothing Then
                    ' Stored so the next close dialog starts with the same safe or forced choice,
                    ' which the constructor reads back.
                    ServerCon.Preferences.ForceCloseApplications = rbForce.Checked

                    If SelectedApps.Count > 0 Then
                        ' The first checked app, in the list's sorted order, is stored so that the
                        ' next close dialog pre-checks it.
                        ServerCon.Preferences.DefaultCloseApplication = SelectedApps(0)
                    End If

                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        'C) Reload the app preferences.
        ReloadAppPreferences()
        'D) Reload open applications in group modification.
        ReloadOpenApplicationsSubitems()

        ' btnOK has no DialogResult in the designer, so setting it here is what closes the modal
        ' dialog; the reload steps above run even if collecting the selection failed.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnManageApplicationsList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim frmEdittAppList As New frmOpenCloseDetailDialog

            If frmEdittAppList.ShowDialog = Windows.Forms.DialogResult.OK Then
                ReloadAppPreferences(True)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        'Reload open applications in group modification.
        ReloadOpenApplicationsSubitems()

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#Region "ReloadOpenApplicationsSubitems"
    ''' <summary>
    ''' This method will reload open applications in group modification dialog.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReloadOpenApplicationsSubitems()

        ' Any failure here is discarded without logging, so OK and Cancel still go on to set
        ' DialogResult.
        Try
            'Force to reload.
            frmMonitor2.Instance.ReloadOpenApplicationsSubItems()

        Catch ex As Exception
        End Try
    End Sub

#End Region


    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click


        Try

            'Flag to determine is changes were made.
            Dim bChangesMade As Boolean = False

            'A) If there are applications.
            If Not ServerCon.Preferences.OpenCloseAppList Is Nothing Then

                'B) Loop through all Selected listviewitems.

                For Each lvAppsSel As ListViewItem In lvApps.SelectedItems
                    'Check to see if the tag is a ApplicationInfo object.
                    If Not lvAppsSel.Tag Is Nothing Then
                        'C) Get the application identified by the tag.
                        Dim app As ApplicationInfo = CType(lvAppsSel.Tag, ApplicationInfo)

                        'D) Remove Application from the preferences list.
                        ServerCon.Preferences.OpenCloseAppList.Remove(app)

                        'E) Set change to true.
                        bChangesMade = True

                        'F) If the app is the default app, then set the default as new.
                        If ServerCon.Preferences.DefaultOpenApplication IsNot Nothing AndAlso ServerCon.Preferences.DefaultOpenApplication.Equals(app) Then
                            ' The default becomes a new ApplicationInfo rather than Nothing, so
                            ' the Nothing checks on load still pass and only the Equals
                            ' comparisons decide whether any row is marked as default.
                            ServerCon.Preferences.DefaultOpenApplication = New ApplicationInfo
                        End If
                    End If
                Next

                'G) If changes were made then reload applications.
                If bChangesMade Then
                    ' Passing True skips the fallback pre-selection, so after a delete only a new
                    ' app or the default is pre-checked.
                    ReloadAppPreferences(True)
                End If

            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub


#End Region

End Class

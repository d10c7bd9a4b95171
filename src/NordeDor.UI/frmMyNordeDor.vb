' Hosts the start page of the main window: a sign-on panel and a web browser that shows
' server-rendered class pages, with the form itself exposed to page script. After signOn succeeds,
' every navigation builds its URL from the signed-on user's node and type, the monitor flag,
' b_CopyExtend, the current sort fields and the product version. WebBrowser1_DocumentCompleted
' reads the page's hidden fields back into str_CurrentView, the sort fields and CurrentClassInfo,
' then sets the session toolbar buttons and the refresh timer for that view. RefreshMyNordeDor,
' tRefresh and the tmrError/ResourceErrorHandling pair all re-navigate based on that shared state.
' Load must run first, because it registers the instance, wires the sign-on control and sets the
' scripting object.
Imports NordeDor.ElviLio
Imports system.IO
Imports NordeDor.Common
Imports System.Math
Imports NordeDor.ElviLio.WPFUtilities
Imports DevComponents.DotNetBar
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports System.Security.Cryptography

''' <summary>
''' The NordeDor UI namespace contains all User Interface related components.
''' </summary>
''' <remarks></remarks>
''' <summary>
''' The MyNordeDorPage class represents the MyNordeDorPage.
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(True)> Public Class frmMyNordeDor

''' <summary>
''' Set in Load and cleared in FormClosed, so Instance returns Nothing before the form loads and
''' after it closes; callers must check for that.
''' </summary>
Private Shared m_Instance As frmMyNordeDor = Nothing

''' <summary>
''' Load assigns WpfSignOn1 to this WithEvents alias, and only then do the Handles wso.* handlers
''' receive the sign-on control's clicks.
''' </summary>
Private WithEvents wso As wpfSignOn
''' <summary>
''' Created with the form and added, hidden and auto-sized, to pnlWeb in Load; DocumentCompleted
''' hides it again each time a page with a valid title arrives.
''' </summary>
Private WithEvents resourceError As New Label

Public Shared ReadOnly Property Instance() As frmMyNordeDor
    Get
        Return m_Instance
    End Get
End Property

''' <summary>
''' The CurrentMyNordeDorPage property gets or sets the current MyNordeDorPage.
''' </summary>
''' <remarks></remarks> 
Dim str_CurrentPage As String
''' <summary>
''' Backed by str_CurrentPage, which DocumentCompleted sets to the last URL segment of each good
''' page and HandlePostErrors compares with MyNordeDor_Classes.aspx.
''' </summary>
Property CurrentMyNordeDorPage() As String
    Get
        Return str_CurrentPage
    End Get
    Set(ByVal Value As String)
        str_CurrentPage = Value
    End Set
End Property

Dim str_NewPage As String
''' <summary>
''' Set True by every navigation made through RefreshMyNordeDor, EndSessionUpdate and
''' CreateClassFolder, and by a completed CurrentClasses page; Activated and the ClassDetail path of
''' tRefresh_Tick restart or refresh only while it is True.
''' </summary>
Dim b_CanStartRefreshTimer As Boolean
''' <summary>
''' Replaced by ParseClassDetails on each ClassDetail page and reset to a new ClassInfo on the
''' class-list views; its dclassid and classType go into the detail, roster and setup URLs, and
''' insession and dclassusertypeid drive the session commands.
''' </summary>
Dim CurrentClassInfo As ClassInfo
''' <summary>
''' SetUserType sets this to 1 when the server user type id is 1 and to 0 for any other id.
''' </summary>
Dim UserType As Int16

''' <summary>
''' Counts consecutive completed pages whose title is foreign; a good page or a user Retry resets it
''' to 0, and ResourceErrorHandling asks the user only once it exceeds 3.
''' </summary>
Dim n_ResourceRetry As Int16
''' <summary>
''' View name taken from the page's CurrentView hidden field, or CurrentClasses when the field is
''' absent; RefreshMyNordeDor, tRefresh_Tick and the command handlers branch on it.
''' </summary>
Dim str_CurrentView As String
Dim str_ClassInfo As String
''' <summary>
''' Passed to StartSession as the prepared notebook; an empty value starts the session without a
''' notebook.
''' </summary>
Dim str_SelectedNotebook As String
''' <summary>
''' Chosen from the auth type at sign-on and sent in every URL as ce=true or ce=false, because the
''' value is lower-cased.
''' </summary>
Dim b_CopyExtend As Boolean
''' <summary>
''' Sort order read back from each page's sortOrd field and sent as so; it defaults to ASC, and
''' SignOff clears it.
''' </summary>
Dim str_sortOrd As String
''' <summary>
''' Sort expression read back from each page's sortExp field and sent as se; when the field is empty
''' the default depends on the view, and SignOff clears it.
''' </summary>
Dim str_sortExp As String
Dim key() As Byte
Dim IV() As Byte

''' <summary>
''' Runs on every activation, so the visible panel always follows ServerCon.SignedOn: signed out
''' shows the sign-on panel with an empty browser, and signed in shows the web panel and reloads the
''' current view.
''' </summary>
Private Sub frmMyNordeDor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    Try
        Me.Invalidate()

        WebBrowser1.Visible = True

        If (Not ServerCon.SignedOn) Then
            pnlSignOn.Visible = True
            ' Clearing the Url keeps a page from the previous session from showing behind the
            ' sign-on panel.
            WebBrowser1.Url = Nothing
            pnlWeb.Visible = False
            WpfSignOn1.SetTxtUserNameFocus()
        Else
            pnlSignOn.Visible = False
            pnlWeb.Visible = True
            Dim bClass As Boolean = mdiNORDEDOR.HasModClass()
            ' RefreshMyNordeDor navigates only while signed on, so this reloads whatever view
            ' str_CurrentView names.
            Me.RefreshMyNordeDor()
        End If

        ' The toolbar Refresh button is enabled only while the web panel is showing.
        mdiNORDEDOR.bRefresh.Enabled = pnlWeb.Visible

        ' Deactivate stops tRefresh, so the timer restarts here only if some view has allowed
        ' refreshing since the last deactivation.
        If b_CanStartRefreshTimer Then
            tRefresh.Start()
        End If

        If pnlSignOn.Visible Then
            ' Covers a PowerPoint launch that asks to start a session while the user is still
            ' signed out; the notice is deferred through tPPt.
            If mdiNORDEDOR.Loader.FromPowerPoint AndAlso mdiNORDEDOR.Loader.PowerPointStartSession Then
                PowerPointImportMessage()
            End If
        End If

    Catch ex As Exception

        Common.Log.WriteException(ex)

    End Try

End Sub

Public Sub PowerPointImportMessage()
    ' tPPt_Tick rechecks that the sign-on panel is still visible before it shows anything, so
    ' starting the timer here costs nothing if sign-on completes first.
    tPPt.Start()
End Sub

Public Function ShowingSessionClass() As Boolean
    Try
        ' Returns True only on the ClassDetail view when insession converts to True (any non-zero
        ' value); any exception while reading CurrentClassInfo yields False.
        If (str_CurrentView = "ClassDetail") Then
            If CurrentClassInfo.insession Then
                Return True
            End If
        End If
    Catch ex As Exception
    End Try
    Return False
End Function
Private Sub frmMyNordeDor_Deactivate1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
    ' Stops polling and greys out Refresh while another window is active; Activated undoes both.
    tRefresh.Stop()
    DisableStartPageItems()

End Sub

Private Sub frmMyNordeDor_FormClosed1(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    'Prevent MyNordeDor from handling any events once it is closed

    m_Instance = Nothing
End Sub

Private Sub frmMyNordeDor_FormClosing1(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Try


    Catch ex As Exception
        Common.Log.WriteException(ex)
    End Try
End Sub

Private Sub frmMyNordeDor_Load_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Registered first so that code reached during the rest of Load can already find the form
    ' through Instance.
    m_Instance = Me

    ' Turns off the browser's own context menu so only the page's controls act on the content.
    WebBrowser1.IsWebBrowserContextMenuEnabled = False

    resourceError.AutoSize = True
    resourceError.Visible = False
    ' The error label belongs to pnlWeb, so it shows and hides together with the web panel.
    pnlWeb.Controls.Add(resourceError)

    If (ServerCon.SignedOn) Then
        'branch her if user click on MyNordeDor from sessionBox
        pnlWeb.BringToFront()
        pnlWeb.Visible = True
        WebBrowser1.ScrollBarsEnabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        'following line load mydyknow
        WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                             "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString() & "&u=" & _
                             ServerCon.User.nDUserTypeID.ToString() & "&cv=cc&m=" & _
                             ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                             & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
        ' Sets UserType from the user that is already signed on.
        SetUserType()
    Else
        pnlWeb.Visible = False
        pnlSignOn.BringToFront()
    End If

    wso = Me.WpfSignOn1
    ' Together with the next line, this stops drag-and-drop and browser shortcut keys from leaving
    ' the hosted pages.
    WebBrowser1.AllowWebBrowserDrop = False
    WebBrowser1.WebBrowserShortcutsEnabled = False
    ' Page script can call the form's public methods (JoinSessionMessage, MonitorMessage and the
    ' like) through window.external; the class's ComVisible attribute is needed for the browser to
    ' accept this object.
    Me.WebBrowser1.ObjectForScripting = Me
End Sub

Private Sub lnkComSettings_LinkClicked() Handles wso.CommunicationSettingsClick
    ' wpfSignOn1 Communication Settings Button OnClicked
    mdiNORDEDOR.Instance.CommunicationSettings()
End Sub

Private Sub btnNewNB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewNB.Click
    ' Assumes the form is an MDI child of mdiNORDEDOR; any other parent makes the cast fail.
    CType(Me.ParentForm, mdiNORDEDOR).NewNotebook()
End Sub

Private Sub btn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewNB.MouseEnter, btnOpenNB.MouseEnter, btnHelp.MouseEnter
    ' The cursor changes only from Default, so a wait cursor shown during sign-on or loading is
    ' not replaced by the hand.
    If (Me.Cursor Is Cursors.Default) Then
        Me.Cursor = Cursors.Hand
    End If
End Sub

Private Sub btn_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.MouseLeave, btnOpenNB.MouseLeave, btnNewNB.MouseLeave
    ' The cursor is restored only if it is still the hand set on enter, so a wait cursor set
    ' meanwhile is left in place.
    If (Me.Cursor Is Cursors.Hand) Then
        Me.Cursor = Cursors.Default
    End If
End Sub

Sub btnSignOn_Click() Handles wso.SignOnClick
    Try
        ' A new MessageClass is built from the current settings on each attempt, so changes made
        ' in Communication Settings take effect on the next click.
        ServerCon.Srv = New Communication.MessageClass(ServerCon.Settings)

        WpfSignOn1.UserName = WpfSignOn1.UserName
        WpfSignOn1.Password = WpfSignOn1.Password
        ' signOn reports its outcome only through ServerCon.SignedOn; every failure path leaves it
        ' False or unset, and then the browser is not touched.
        signOn(False)

        If ServerCon.SignedOn Then
            If Not ServerCon.User Is Nothing Then
                ' Copy and extend are offered in the page only for AUTH_ION and
                ' AUTH_ACTIVECLIENT users. The flag travels as &ce=true or &ce=false in every
                ' MyNordeDor URL.
                Select Case ServerCon.User.nAuthType
                    Case NordeDor.Common.Enums.CAuthType.AUTH_ION
                        b_CopyExtend = True
                    Case NordeDor.Common.Enums.CAuthType.AUTH_ACTIVECLIENT
                        b_CopyExtend = True
                    Case NordeDor.Common.Enums.CAuthType.AUTH_SERVER
                        b_CopyExtend = False
                    Case NordeDor.Common.Enums.CAuthType.AUTH_ADSSO
                        b_CopyExtend = False
                    Case Else
                        b_CopyExtend = False
                End Select
            End If
            'handles branch for login
            WebBrowser1.ScrollBarsEnabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim sUrl As String
            'following line loads MyNordeDor
            sUrl = ServerCon.Settings.MyNordeDorConnection & "MYNordeDor_JavaScript.aspx?n=" & ServerCon.User.gNodeID.ToString() & "&u=" & _
                ServerCon.User.nDUserTypeID.ToString() & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion


            ' Navigation is asynchronous; view state, sort state and buttons are updated later by
            ' DocumentCompleted.
            WebBrowser1.Navigate(sUrl)

            ' The panels switch at once, without waiting for the page to finish loading.
            pnlWeb.Visible = True
            pnlSignOn.Visible = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    Catch ex As Exception
        ' Any exception during sign-on, including one raised in signOn, shows the generic logon
        ' error and is logged.
        MessageBox.Show(My.Resources.rallevel.LogOnError, My.Resources.Resources.ErrorMsg)
        Common.Log.WriteException(ex)
    End Try
End Sub

Private Sub frmMyNordeDor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Dim nTop As Int32 = ehSignOn.Location.Y
    ' Centres ehSignOn horizontally: X = round((Width - ehSignOn.Width) / 2). For example, an
    ' 801-pixel form with a 300-pixel panel gives 250.5, which Math.Round makes 250 (half rounds
    ' to even).
    Dim pntNew As New Point(CType(Math.Round((Me.Width - ehSignOn.Width) / 2), Integer), ehSignOn.Location.Y)
    ehSignOn.Location = pntNew
    ' Y is copied unchanged, so this always holds: the panel moves one pixel and back, which
    ' forces a location change even when the centred X has not changed.
    If nTop = pntNew.Y Then
        ehSignOn.Location = New Point(pntNew.X - 1, pntNew.Y)
        ehSignOn.Location = pntNew
    End If
End Sub

Function isValid() As Boolean
    ' Trim rejects whitespace-only input. The user name is checked first, so with both fields
    ' empty only the user-name message appears and focus goes there.
    If Trim(WpfSignOn1.UserName) = String.Empty Then
        Dim frm As Form = Me.Owner
        ' The Owner is cleared for the duration of the message box and then restored; signOn and
        ' lnkNewUser_LinkClicked wrap their message boxes the same way.
        Me.Owner = Nothing
        MessageBox.Show(Me, My.Resources.rallevel.NoUsername, My.Resources.Resources.ErrorMsg)
        Me.Owner = frm

        WpfSignOn1.SelectTxtUserName()
        WpfSignOn1.SetTxtUserNameFocus()

        Return False
    ElseIf Trim(WpfSignOn1.Password) = String.Empty Then
        Dim frm As Form = Me.Owner
        Me.Owner = Nothing
        MessageBox.Show(Me, My.Resources.rallevel.NoPassword, My.Resources.Resources.ErrorMsg)
        Me.Owner = frm

        WpfSignOn1.SelectTxtPassword()
        WpfSignOn1.SetTxtPasswordFocus()

        Return False
    End If
    Return True
End Function

Private Sub SetUserType()
    ' Only a server user type id of exactly 1 maps to 1; every other id maps to 0.
    If (ServerCon.User.nDUserTypeID = 1) Then
        UserType = 1
    Else
        UserType = 0
    End If


End Sub

Public Sub SignOff()
    ' Stops polling first so that no refresh can navigate while the page is being torn down.
    tRefresh.Stop()
    ' Credentials are cleared only when the web panel was showing, so text typed into a visible
    ' sign-on panel is kept.
    If Not pnlSignOn.Visible Then
        WpfSignOn1.Password = String.Empty
        WpfSignOn1.UserName = String.Empty
        pnlSignOn.Visible = True
    End If
    ' Failures while clearing the browser are ignored so the panel switch and the flag reset below
    ' still run.
    Try
        If Not WebBrowser1 Is Nothing Then
            If Not WebBrowser1.Url Is Nothing Then
                WebBrowser1.Url = Nothing
                ' The sort state is reset only when a page had been loaded, so the next session
                ' starts from the page's default sort.
                str_sortOrd = Nothing
                str_sortExp = Nothing
            End If
        End If
    Catch
    End Try


    pnlWeb.Visible = False
    pnlSignOn.BringToFront()
    WpfSignOn1.SetTxtUserNameFocus()

    'set static user data
    ServerCon.SignedOn = False
    ' Both the signed-on flag and the moderated-class flag are reset, so Activated and the toolbar
    ' treat the user as signed out.
    mdiNORDEDOR.HasModClass = False


End Sub

''' <summary>
''' bOverride is False on a normal click and True only on the recursive retry after
''' WARN_ALREADY_SIGNED_IN. Srv.SignOn fills User, Preferences and the message of the day, and its
''' return code picks one branch below.
''' </summary>
Private Sub signOn(ByVal bOverride As Boolean)

    Cursor.Current = Cursors.WaitCursor
    mdiNORDEDOR.bCloseAllActiveSessions = False


    'do sign on stuff
    'show passward change if necessary
    'handles back to notebooks, deals with Preferencesw
    'get programs
    If Not (isValid()) Then
        ' Invalid input stops here, before any server call, leaving ServerCon unchanged.
        Return
    End If

    ' Preferences and User are reset and the message of the day is emptied, so that the call fills
    ' fresh objects and an earlier message is not shown again.
    ServerCon.Preferences = Nothing
    ServerCon.User = New Common.UserInfo
    Dim nRetCode As Int32
    frmMOD.MessOfDay = String.Empty
    nRetCode = ServerCon.Srv.SignOn(ServerCon.Settings.ShortName, WpfSignOn1.UserName, WpfSignOn1.Password, ServerCon.User, bOverride, ServerCon.Preferences, frmMOD.MessOfDay)
    Select Case nRetCode
        Case 0
            Dim dyUser As New Common.NordeDorUser
            dyUser.User = ServerCon.User.strUserID
            ' Records the machine-level sign-on under the server user id that SignOn just filled
            ' in.
            Common.NordeDorUser.MachineSignOn(ServerCon.User.strUserID)

            ' The preferences returned by the sign-on call are applied before any further step.
            mdiNORDEDOR.Instance.ApplyPreferences(False, False)
            ' The fields are cleared only on success; on failure they keep the typed values, which
            ' the override retry relies on.
            WpfSignOn1.Password = String.Empty
            WpfSignOn1.UserName = String.Empty

            ' If the user cancels the mandatory password change, the server session is signed off
            ' and the method returns before SignedOn is set, so btnSignOn_Click loads no page.
            If ServerCon.User.bMustChangePassword Then
                Dim frm As New frmChangePassword(frmChangePasswordTypes.MustChangePassword)
                Dim owner As Form = Me.Owner
                Me.Owner = Nothing

                If (frm.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
                    Me.Owner = owner
                    ServerCon.Srv.SignOff(ServerCon.User.gNodeID, ServerCon.Preferences, True)
                    Cursor.Current = Cursors.Default
                    Return
                End If

                Me.Owner = owner
                frm = Nothing
            End If

            ' SignedOn becomes True only after the password step, and it must be True before the
            ' loader's temporary book is stored below.
            ServerCon.SignedOn = True

            ' Shares the connection, node and user with the ElviLio layer so its controls use the
            ' new session.
            ElviLio.ServerConnection.SetServerConnection(ServerCon.Srv, ServerCon.User.gNodeID, ServerCon.User)

            ' Each open document's images are stored to the database. Only communication errors
            ' prompt: Retry repeats the store, while Cancel reverts the sign-on, disconnects and
            ' returns. Other non-zero results pass without a prompt.
            For Each f In mdiNORDEDOR.Instance.MdiChildren

                If TypeOf (f) Is frmDocument Then
                    Dim nResult As Int32
                    Dim dlgResult As DialogResult
                    Do
                        dlgResult = Windows.Forms.DialogResult.OK
                        nResult = CType(f, frmDocument).Inboxes.dScroll.Book.StoreImagesToDB()
                        If (Errors.IsCommunicationError(nResult)) Then
                            dlgResult = MessageBox.Show(Me, Errors.getMessage(nResult), My.Resources.Resources.NordeDor, MessageBoxButtons.RetryCancel)
                        End If
                    Loop While dlgResult = Windows.Forms.DialogResult.Retry
                    If dlgResult = Windows.Forms.DialogResult.Cancel Then
                        'This closes the connecting UI
                        ServerCon.SignedOn = False
                        ElviLio.ServerConnection.Disconnected()
                        Cursor.Current = Cursors.Default
                        Return
                    End If
                End If
            Next

            Dim loader As Client.LoadClass
            loader = mdiNORDEDOR.Instance.Loader
            If (Not loader Is Nothing) Then
                If (Not loader.TmpBook Is Nothing) Then
                    If (ServerCon.SignedOn = True) Then
                        ' The loader's temporary book is stored once, with False as its argument,
                        ' and with no retry prompt.
                        loader.TmpBook.StoreImagesToDB(False)
                    End If
                End If
            End If

            mdiNORDEDOR.Instance.sbpConnection.Text = String.Format(My.Resources.Resources.OnlineAs, ServerCon.User.strUserID)

            ' The message of the day opens, owned by the main window, only if one arrived and it
            ' has not yet been displayed.
            If frmMOD.bHaveMessage And Not frmMOD.bBeenDisplay Then
                Dim frmM As New frmMOD
                frmM.Owner = mdiNORDEDOR.Instance
                frmM.Show()
                frmM.Focus()
            End If
        ' The user is warned about an existing session elsewhere; Yes repeats the whole sign-on
        ' with the override set, and No leaves the user signed out with the fields still filled.
        Case Errors.WARN_ALREADY_SIGNED_IN
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            Dim res As DialogResult
            res = MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.rallevel.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Me.Owner = owner

            Cursor.Current = Cursors.Default


            If res = Windows.Forms.DialogResult.Yes Then
                ' The recursive call validates and sends the same user name and password again,
                ' because the fields are cleared only on success.
                signOn(True)
                Return
            End If

        ' Bad institution id or short name: the message is fetched with the additional argument
        ' 1000, and the user is marked signed out.
        Case Errors.WARN_INVALID_INSTID_OR_SHORTNAME
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode, 1000), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
            ServerCon.SignedOn = False
        ' Unknown user: focus returns to the user-name field.
        Case Errors.WARN_NO_DUSER_RECORD
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
            WpfSignOn1.SelectTxtUserName()
            WpfSignOn1.SetTxtUserNameFocus()
            ServerCon.SignedOn = False
        ' Wrong password: the password is selected for retyping.
        Case Errors.WARN_INVALID_PASSWORD
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
            WpfSignOn1.SelectTxtPassword()
            WpfSignOn1.SetTxtPasswordFocus()
            ServerCon.SignedOn = False
        ' This case, ERR_DATACOM and Case Else show a message without touching ServerCon.SignedOn.
        Case Errors.ERR_V5_TO_V4_ERROR
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
        Case Errors.ERR_AUTH_INVALID_PASSWORD
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
            WpfSignOn1.SelectTxtPassword()
            WpfSignOn1.SetTxtPasswordFocus()
            ServerCon.SignedOn = False
        Case Errors.ERR_DATACOM
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            ' With no server configured, a specific message replaces the generic communication
            ' error.
            If ServerCon.Settings.Server.Equals(String.Empty) Then
                MessageBox.Show(Me, My.Resources.rallevel.NoServer, My.Resources.Resources.ErrorMsg)
            Else
                MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            End If
            Me.Owner = owner
        Case Else
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(nRetCode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
    End Select
End Sub


''' <summary>
''' Shows the sign-on panel and empties the browser, but unlike SignOff it leaves
''' ServerCon.SignedOn, the typed credentials, the sort state and tRefresh unchanged.
''' </summary>
Public Sub ForcedOffline()
    pnlSignOn.Visible = True
    WebBrowser1.Url = Nothing
    pnlWeb.Visible = False
    pnlSignOn.BringToFront()
    Me.Invalidate()
    Me.Cursor = System.Windows.Forms.Cursors.Default
End Sub

Public Sub DisableStartPageItems()
    Try
        ' Only the Refresh button is disabled; a failure is logged and reported to the user.
        mdiNORDEDOR.Instance.bRefresh.Enabled = False
    Catch ex As Exception
        Common.Log.WriteException(ex)
        MessageBox.Show(My.Resources.rallevel.MyNordeDorDisable, My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK)

    End Try

End Sub

Public Sub ExecuteCommand(ByVal command As String)
    ' Dispatches toolbar and menu command names; both the button and menu names map to the same
    ' action, and names not listed are ignored.
    Select Case command
        Case "bFolderUp"
            ' Folder Up acts only while the page is showing: a class of type PREVIOUS returns to
            ' the previous-classes list (cv=pc), and any other class returns to the current list
            ' (cv=cc).
            If pnlWeb.Visible Then
                If (WebBrowser1.Visible) Then
                    If (CurrentClassInfo.classType = ClassType.PREVIOUS) Then


                        WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                                          "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                                          ServerCon.User.nDUserTypeID.ToString & "&cv=pc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                                          & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
                    Else

                        ' Go back to ClassBrowse
                        WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                             "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                             ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                             & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
                    End If
                End If
            End If
        Case "bRefresh", "mnuRefresh"

            Me.RefreshMyNordeDor()
        Case "bJoinSession", "mnuJoinSession"

            Dim b_InSession As Boolean = False
            ' insession 0 maps to False and 1 to True; any other value keeps the default False.
            If (CurrentClassInfo.insession = 0) Then
                b_InSession = False
            ElseIf (CurrentClassInfo.insession = 1) Then
                b_InSession = True
            End If
            JoinSession(ServerCon.User.gNodeID, CurrentClassInfo.dclassid, CurrentClassInfo.fullClassName, CurrentClassInfo.dclassusertypeid, b_InSession, ServerCon.User.bAllowMedia, CurrentClassInfo.blocked)

        Case "bStartSession", "mnuStartSession"
            Dim b_InSession As Boolean = False
            If (CurrentClassInfo.insession = 0) Then
                b_InSession = False
            ElseIf (CurrentClassInfo.insession = 1) Then
                b_InSession = True
            End If

            ' A session starts only from the detail or roster views, where CurrentClassInfo holds
            ' the chosen class; in other views the command does nothing.
            If str_CurrentView.Equals("ClassDetial") Or str_CurrentView.Equals("ClassDetail") Or str_CurrentView.Equals("ClassRoster") Then
                StartSession(ServerCon.User.gNodeID, CurrentClassInfo.dclassid, CurrentClassInfo.fullClassName, CurrentClassInfo.dclassusertypeid, b_InSession, ServerCon.User.bAllowMedia, str_SelectedNotebook)

            End If
        Case "bEndSession"

            ' Ending a session requires the class to be in session, the detail view and the user's
            ' confirmation; EndSession then checks the moderator type itself.
            If CurrentClassInfo.insession = 1 Then
                If (str_CurrentView.Equals("ClassDetail")) Then
                    If (mdiNORDEDOR.promptUserToEndSession()) Then
                        EndSession(ServerCon.User.gNodeID, CurrentClassInfo.dclassid, CurrentClassInfo.dclassusertypeid)
                    End If
                End If
            End If
    End Select
End Sub

''' <summary>
''' Every MyNordeDor navigation ends here. This handler checks the title, records the page name
''' and view, reads sort state, handles a post message, and sets the session buttons and refresh
''' timer for the view.
''' </summary>
Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
    Dim doc As HtmlDocument
    Dim sNodes() As String
    Dim sResult As String

    Try
        ' Empty titles are ignored and change no state, because the document may not be
        ' finished yet. A foreign title starts the retry path. A title that still reads
        ' MyNordeDor_JavaScript means the sign-on page never moved on, so scripting is taken
        ' as disabled and the user is signed off.
        doc = WebBrowser1.Document
        'First check the title of the page
        If (doc.Title.Equals("") = True) Then
            Return
        ElseIf (Not doc.Title.StartsWith("MyNordeDor") AndAlso Not doc.Title.StartsWith(My.Resources.Resources.MyNordeDor)) Then
            ' Counts consecutive pages whose title is neither empty nor a MyNordeDor title.
            ' The browser is hidden so the error page is not shown, and tmrError hands the
            ' decision to ResourceErrorHandling after 1000 ms.
            n_ResourceRetry += 1
            WebBrowser1.Hide()

            ' An interval of 1000 is also a stage marker: tmrError_Tick sends a tick at this
            ' interval to ResourceErrorHandling, and a tick at ERRORHANDLING_TIMEOUT to a reload.
            tmrError.Interval = 1000
            tmrError.Start()

            NordeDor.Common.Log.WriteError("Error in MyNordeDor: received title: " & doc.Title)
            Cursor.Current = Cursors.Default
            Return

        ElseIf (doc.Title.Equals("MyNordeDor_JavaScript") = True) Then
            ' The order matters: polling stops before the MDI prompt and the local SignOff, so no
            ' refresh runs while the message box is open.
            tRefresh.Stop()
            mdiNORDEDOR.Instance.promptSignOff()
            SignOff()
            MessageBox.Show(Me, My.Resources.rallevel.JavascriptDisabled, My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Common.Log.WriteRaw("Javascript is currently disabled" & Environment.NewLine)
            Return
        End If

        'Check to see that the WebBrowser is visible or else the refresh page is showing
        If (WebBrowser1.Visible = False) Then
            WebBrowser1.Show()
        End If

        ' The last path segment is the page name. For .../MyNordeDor_Classes.aspx it is
        ' MyNordeDor_Classes.aspx, which HandlePostErrors compares against.
        sNodes = WebBrowser1.Url.Segments
        If sNodes.Length > 0 Then
            str_CurrentPage = sNodes(sNodes.Length - 1)
        End If

        ' A page with a valid title ends any run of bad pages, so the next failure starts counting
        ' from 1 again.
        n_ResourceRetry = 0
        resourceError.Visible = False

        WebBrowser1.Visible = True

        ' The postMsg hidden field holds an encoded XML event; it is decoded first, and
        ' PostMessageHandling runs only if something remains.
        If (Not doc.GetElementById("postMsg") Is Nothing) Then
            sResult = doc.GetElementById("postMsg").GetAttribute("Value").ToString
            sResult = HtmlDecodePostMsg(sResult)
            If sResult <> String.Empty Then
                PostMessageHandling(sResult)
            End If
        End If
        ' For example, an empty sortExp on ClassDetail becomes moddate, and on CurrentClasses or
        ' ClassRoster it becomes name; other views keep the previous value. An empty or missing
        ' sortOrd becomes ASC, and any exception resets all three to the class-list defaults.
        Try
            If (Not doc.GetElementById("CurrentView") Is Nothing) Then
                str_CurrentView = doc.GetElementById("CurrentView").GetAttribute("Value").ToString
            Else
                str_CurrentView = "CurrentClasses"
            End If

            If (Not doc.GetElementById("sortExp") Is Nothing AndAlso Not doc.GetElementById("sortExp").GetAttribute("value") Is Nothing) Then
                If doc.GetElementById("sortExp").GetAttribute("value") <> String.Empty Then
                    str_sortExp = doc.GetElementById("sortExp").GetAttribute("value").ToString
                Else
                    Select Case str_CurrentView
                        Case "CurrentClasses"
                            str_sortExp = "name"
                        Case "ClassDetail"
                            str_sortExp = "moddate"
                        Case "ClassRoster"
                            str_sortExp = "name"
                    End Select
                End If
            Else
                Select Case str_CurrentView
                    Case "CurrentClasses"
                        str_sortExp = "name"
                    Case "ClassDetail"
                        str_sortExp = "moddate"
                    Case "ClassRoster"
                        str_sortExp = "name"
                End Select
            End If


            If (Not doc.GetElementById("sortOrd") Is Nothing AndAlso Not doc.GetElementById("sortOrd").GetAttribute("value") Is Nothing) Then
                If doc.GetElementById("sortOrd").GetAttribute("value") <> String.Empty Then
                    str_sortOrd = doc.GetElementById("sortOrd").GetAttribute("value").ToString
                Else
                    str_sortOrd = "ASC"
                End If
            Else
                str_sortOrd = "ASC"
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)

            str_CurrentView = "CurrentClasses"
            str_sortExp = "name"
            str_sortOrd = "ASC"

        End Try


        If (str_CurrentView = "CurrentClasses") Then

            Try

                ' The flag is set only when the field reads exactly "true"; Start Session is
                ' enabled for moderated classes only while no session is running.
                If (Not doc.GetElementById("hasModClasses") Is Nothing) Then
                    If (doc.GetElementById("hasModClasses").GetAttribute("Value").Equals("true")) Then
                        mdiNORDEDOR.HasModClass = True
                        mdiNORDEDOR.Instance.bStartSession.Enabled = Not (ServerCon.InSession)
                    Else
                        mdiNORDEDOR.HasModClass = False
                    End If

                    ' This runs on every completed CurrentClasses page, timer refreshes included.
                    ' A PowerPoint launch that asks for a session with moderated classes starts
                    ' one only if no session dialog is open and no session is running; other
                    ' PowerPoint launches open the notebook, and a non-PowerPoint file that needs
                    ' a login is handed on for server processing.
                    Dim loader As Client.LoadClass
                    loader = mdiNORDEDOR.Instance().Loader
                    If (Not loader Is Nothing) Then
                        If loader.FromPowerPoint Then
                            Dim uiStartSession As Boolean = False
                            If ((loader.PowerPointStartSession) AndAlso (mdiNORDEDOR.HasModClass = True)) Then
                                uiStartSession = True
                            End If
                            If uiStartSession = True Then
                                If (frmVisionMonitorStart2.Instance Is Nothing AndAlso frmSessionAdvanced2.Instance Is Nothing AndAlso Not ServerCon.InSession) Then
                                    mdiNORDEDOR.StartPPtSession()
                                End If
                            Else
                                mdiNORDEDOR.OpenPPtNotebook()
                            End If
                        Else
                            If loader.hasFile And loader.RequiresLogin Then
                                mdiNORDEDOR.Instance.ProcessForServerNotebook(loader) 'begin getting the notebooks from the classes in loader
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                NordeDor.Common.Log.WriteException(ex)
            End Try
            ' The class list is the view that enables polling and marks it as allowed for later
            ' activations.
            tRefresh.Start()
            b_CanStartRefreshTimer = True
            ' On the class list, End Session follows the running session: it is enabled only when
            ' a session document exists and this user moderates it.
            If (Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator = True) Then
                mdiNORDEDOR.Instance.bEndSession.Enabled = True
            Else
                mdiNORDEDOR.Instance.bEndSession.Enabled = False
            End If

            CurrentClassInfo = New ClassInfo() 'flush class info when going back to class list
            If (Not WebBrowser1.Document Is Nothing) Then
                ' Tells the page script its client area through EventFromClient; for example, a
                ' 600x800 area sends browserHeight value='600' and browserWidth value='800'. Every
                ' view branch and SizeChanged send the same event.
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        ElseIf (str_CurrentView = "ClassDetail") Then
            ' The detail view polls only if refreshing was allowed earlier; it does not grant
            ' permission itself.
            If (Not tRefresh Is Nothing AndAlso b_CanStartRefreshTimer) Then
                tRefresh.Start()
            End If
            ' A missing ClassDetails field throws here, and the outer handler logs it with the
            ' rest of this branch skipped.
            str_ClassInfo = HtmlDecodePostMsg(doc.GetElementById("ClassDetails").GetAttribute("Value").ToString())
            ParseClassDetails(str_ClassInfo)

            ' When the class is in session, End Session depends on the class user type (1 enables
            ' it); otherwise it follows the running session's moderator flag.
            If CurrentClassInfo.insession = 1 Then
                If (CurrentClassInfo.dclassusertypeid = 1) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            Else
                If (Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator = True) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            End If

            If (Not WebBrowser1.Document Is Nothing) Then
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        ElseIf (str_CurrentView = "PreviousClasses") Then
            ' Previous classes never poll, cannot end a session, and drop the selected class.
            tRefresh.Stop()
            If (mdiNORDEDOR.Instance.bEndSession.Enabled = True) Then
                mdiNORDEDOR.Instance.bEndSession.Enabled = False
            End If
            CurrentClassInfo = New ClassInfo() 'flush class info when going back to class list

            If (Not WebBrowser1.Document Is Nothing) Then
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        ElseIf (str_CurrentView = "OfferedClasses") Then
            ' Offered classes stop polling and disable End Session, but keep CurrentClassInfo.
            tRefresh.Stop()
            If (mdiNORDEDOR.Instance.bEndSession.Enabled = True) Then
                mdiNORDEDOR.Instance.bEndSession.Enabled = False
            End If
            If (Not WebBrowser1.Document Is Nothing) Then
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        ElseIf (str_CurrentView = "ClassRoster") Then
            ' Roster pages carry no ClassDetails field, so the End Session rule uses the class
            ' parsed from the last detail page.
            tRefresh.Stop()
            If CurrentClassInfo.insession = 1 Then
                If (CurrentClassInfo.dclassusertypeid = 1) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            Else
                If (Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator = True) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            End If
            If (Not WebBrowser1.Document Is Nothing) Then
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        ElseIf (str_CurrentView = "ClassSetup") Then
            ' Setup pages likewise reuse the class from the last detail page and stop polling.
            tRefresh.Stop()

            If CurrentClassInfo.insession = 1 Then
                If (CurrentClassInfo.dclassusertypeid = 1) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            Else
                If (Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator = True) Then
                    mdiNORDEDOR.Instance.bEndSession.Enabled = True
                Else
                    mdiNORDEDOR.Instance.bEndSession.Enabled = False
                End If
            End If
            If (Not WebBrowser1.Document Is Nothing) Then
                WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
            End If
        End If
        If (ServerCon.SignedOn = True) Then
            ' The about:blank placeholder has the path "blank"; only a real page brings the web
            ' panel to the front and hides the sign-on panel.
            If WebBrowser1.Url.AbsolutePath <> "blank" Then

                pnlWeb.BringToFront()
                If (pnlWeb.Visible = False) Then
                    pnlWeb.Visible = True
                    pnlSignOn.Visible = False
                End If
            End If
        End If



    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    Finally
        ' Runs on every exit, including the early returns for bad titles, so the wait cursor never
        ' outlives the load.
        Cursor.Current = Cursors.Default
    End Try
End Sub

Private Function HtmlDecodePostMsg(ByVal codeIn As String) As String
    ' Replacements are literal and case-sensitive, so %3C in upper case is left alone. %20 and %22
    ' are removed, not turned into a space and a quote. For example, &lt;event
    ' id=&quot;x&quot;&gt; becomes <event id="x">, and a%2cb%3d1 becomes a&b=1.
    Dim result As String = codeIn
    If result.Contains("&quot;") Then
        'This should come first if any quotes are single quotes
        result = result.Replace("&quot;", Chr(34))
    End If
    If result.Contains("&lt;") Then
        result = result.Replace("&lt;", "<")
    End If
    If result.Contains("%3c") Then
        result = result.Replace("%3c", "<")
    End If
    If result.Contains("&gt;") Then
        result = result.Replace("&gt;", ">")
    End If
    If result.Contains("%3e") Then
        result = result.Replace("%3e", ">")
    End If
    If result.Contains("%20") Then
        result = result.Replace("%20", "")
    End If
    If result.Contains("%22") Then
        result = result.Replace("%22", "")
    End If
    If result.Contains("%2c") Then
        result = result.Replace("%2c", "&")
    End If
    If result.Contains("%3d") Then
        result = result.Replace("%3d", "=")
    End If
    Return result
End Function

''' <summary>
''' Expects a single root &lt;event id='...'&gt;, where id must be the first attribute. "none"
''' is ignored; "error" is read for retcode, retMsg and sender. Any other id, or any malformed
''' XML, does nothing because the exception is swallowed.
''' </summary>
''' <summary>
''' Reads the class detail page's ClassDetails value, one element whose attributes carry the
''' ClassInfo fields by name (dclassid, fullClassName, shortClassName, fullDescription,
''' shortDescription, dclassusertypeid, insession, blocked, classType), into CurrentClassInfo.
''' Fields the element lacks keep their defaults.
''' </summary>
Private Sub ParseClassDetails(ByVal detailsIn As String)
    ' info starts with defaults, and it is assigned even after a parse error, so attributes read
    ' before the failure are kept and the previous class is always replaced.
    Dim info As New ClassInfo
    Try
        Dim xmlr As New System.Xml.XmlTextReader(New StringReader(detailsIn))
        xmlr.XmlResolver = Nothing
        ' MoveToContent moves to the root element, and the loop walks only that element's
        ' attributes, with names matched case-insensitively; child elements are never read.
        xmlr.MoveToContent()
        While xmlr.MoveToNextAttribute()
            Select Case xmlr.Name.ToLowerInvariant()
                ' A value that is not a Guid throws here, which ends parsing with the earlier
                ' attributes already stored.
                Case "dclassid" : info.dclassid = New Guid(xmlr.Value)
                Case "fullclassname" : info.fullClassName = xmlr.Value
                Case "shortclassname" : info.shortClassName = xmlr.Value
                Case "fulldescription" : info.fullDescription = xmlr.Value
                Case "shortdescription" : info.shortDescription = xmlr.Value
                Case "dclassusertypeid" : info.dclassusertypeid = CInt(xmlr.Value)
                Case "insession" : info.insession = CInt(xmlr.Value)
                ' "1" or "true" in any case means blocked; any other text means not blocked.
                Case "blocked" : info.blocked = (xmlr.Value = "1" OrElse xmlr.Value.ToLowerInvariant() = "true")
                ' The numeric value is cast straight to ClassType.
                Case "classtype" : info.classType = CType(CInt(xmlr.Value), ClassType)
            End Select
        End While
    Catch ex As Exception
        Common.Log.WriteException(ex)
    End Try
    CurrentClassInfo = info
End Sub

Private Sub PostMessageHandling(ByVal msgIn As String)
    Try
        Dim xmlr As System.Xml.XmlTextReader
        Dim eventID As String

        Dim b_result As Boolean
        Dim n_ReturnCode As Int32 = 0
        Dim s_Message As String = String.Empty
        Dim s_Sender As String = String.Empty
        Dim s_errorMessage As String

        xmlr = New System.Xml.XmlTextReader(New StringReader(msgIn))
        xmlr.XmlResolver = Nothing
        ' Read stops on the first node, which must be the event element itself; anything before
        ' it, an XML declaration for example, makes the message ignored.
        xmlr.Read()

        If (xmlr.Name = "event") Then
            ' Only the first attribute is checked, so id must come first on the event element.
            xmlr.MoveToNextAttribute()
            If (xmlr.Name = "id") Then
                eventID = xmlr.Value.ToString()
                If (eventID.Equals("none")) Then
                    'No processing for none events
                    Return
                ElseIf (eventID.Equals("error")) Then
                    n_ReturnCode = 0
                    s_Message = String.Empty
                    s_Sender = String.Empty

                    xmlr.MoveToElement()
                    ' Moves to the node after the event start; its first attribute decides which
                    ' of the two parameter layouts is read below.
                    xmlr.Read()
                    'See if there are parameters
                    b_result = True
                    If (xmlr.HasAttributes()) Then
                        'Check for value
                        xmlr.MoveToFirstAttribute()
                        ' A first attribute of "1" selects the text layout. For example, <r
                        ' ok='1'><param id='retcode'>12</param></r> gives return code 12, because
                        ' each param's id names the text node that follows.
                        If (xmlr.Value.Equals("1")) Then
                            b_result = False
                            xmlr.MoveToElement()
                        End If
                    End If

                    If (b_result = False) Then
                        s_errorMessage = String.Empty
                        ' The loop reads to the end of the message, so the last retcode, retMsg or
                        ' sender found wins.
                        Do While (xmlr.Read)
                            If (xmlr.NodeType = System.Xml.XmlNodeType.Element) Then
                                'Parameter Node
                                If (xmlr.Name.Equals("param")) Then

                                    If (xmlr.HasAttributes()) Then
                                        xmlr.MoveToFirstAttribute()
                                        If (xmlr.Name.Equals("id")) Then
                                            s_errorMessage = xmlr.Value
                                        End If
                                    End If


                                End If
                            ElseIf (xmlr.NodeType = System.Xml.XmlNodeType.Text) Then
                                Select Case s_errorMessage
                                    Case "retcode"
                                        ' Non-numeric text throws, and the outer handler swallows
                                        ' it, so HandlePostErrors is not called.
                                        n_ReturnCode = Convert.ToInt32(xmlr.Value)
                                        s_errorMessage = String.Empty
                                    Case "retMsg"
                                        s_Message = xmlr.Value
                                        s_errorMessage = String.Empty
                                    Case "sender"
                                        s_Sender = xmlr.Value
                                        s_errorMessage = String.Empty
                                    Case Else
                                        s_errorMessage = String.Empty
                                End Select
                            End If
                        Loop


                        HandlePostErrors(n_ReturnCode, s_Message)
                        Return
                    ElseIf (Not xmlr.IsEmptyElement) Then
                        'Read parameters
                        Do While (xmlr.Read)
                            If (xmlr.Name.Equals("param")) Then

                                If (xmlr.MoveToFirstAttribute() = True) Then
                                    If (xmlr.Name.Equals("id")) Then
                                        Select Case xmlr.Value
                                            Case "retcode"
                                                'Get next attribute to read value
                                                xmlr.MoveToNextAttribute()
                                                n_ReturnCode = Convert.ToInt32(xmlr.Value)

                                            Case "retMsg"
                                                xmlr.MoveToNextAttribute()
                                                s_Message = xmlr.Value

                                            Case "sender"
                                                xmlr.MoveToNextAttribute()
                                                s_Sender = xmlr.Value

                                        End Select
                                    End If
                                End If
                                ' Returning to the element keeps the next Read moving forward from
                                ' the param node rather than from its attributes.
                                xmlr.MoveToElement()
                            End If
                        Loop
                    End If

                    ' Reached for the attribute layout and for an empty element; a return code of
                    ' 0 is ignored by HandlePostErrors.
                    HandlePostErrors(n_ReturnCode, s_Message)
                    Return
                End If

            End If
        End If
    Catch ex As Exception

    End Try

End Sub

Private Sub HandlePostErrors(ByVal retCode As Int32, ByVal retMsg As String)
    Try
        ' Code 0 means success and does nothing. Any other code is logged after its handling.
        If (retCode <> 0) Then
            ' A lost node takes the whole window offline through the MDI parent, with the sign-on
            ' panel shown and the browser emptied here.
            If (retCode = Errors.ERR_NO_NODE) Then
                pnlSignOn.Visible = True
                WebBrowser1.Url = Nothing
                pnlWeb.Visible = False
                mdiNORDEDOR.Instance.ForcedOffline(retCode)
                Me.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf (str_CurrentPage <> "MyNordeDor_Classes.aspx") Then
                str_CurrentPage = "MyNordeDor_Classes.aspx"
                str_CurrentView = "CurrentClasses"
                Me.RefreshMyNordeDor()
            End If
            NordeDor.Common.Log.WriteError(Errors.getMessage(retCode))
        End If
    Catch ex As Exception
    End Try

End Sub

Private Sub ResourceErrorHandling()
    ' Guards against re-entry: modal message boxes keep timer and browser events flowing, and a
    ' new bad page could otherwise start another round of dialogs.
    If Not b_inErrorHandling Then
        b_inErrorHandling = True
        ' The user is asked on the fourth consecutive bad page. Retry resets the count and
        ' reloads; Cancel offers sign-off, whose Yes goes through the same lost-node path as a
        ' server error and whose No reloads.
        If (n_ResourceRetry > 3) Then
            Dim result As DialogResult
            result = MessageBox.Show(Me, My.Resources.rallevel.MyNordeDorConnectionError, My.Resources.rallevel.CommunicationError, MessageBoxButtons.RetryCancel)
            If (result = Windows.Forms.DialogResult.Retry) Then
                n_ResourceRetry = 0
                RefreshMyNordeDor()
            Else
                result = MessageBox.Show(Me, My.Resources.rallevel.LogOffConfirm, My.Resources.Resources.NordeDor, MessageBoxButtons.YesNo)
                If result = Windows.Forms.DialogResult.Yes Then
                    HandlePostErrors(Errors.ERR_NO_NODE, "")
                Else
                    RefreshMyNordeDor()
                End If
            End If
        Else
            ' For three or fewer bad pages, waits ERRORHANDLING_TIMEOUT and then reloads. For
            ' example, the first bad page sets the count to 1, the 1000 ms tick lands here, and
            ' the 10000 ms tick reloads.
            Const ERRORHANDLING_TIMEOUT = 10000
            tmrError.Interval = ERRORHANDLING_TIMEOUT
            tmrError.Start()
        End If
        b_inErrorHandling = False
    End If

End Sub

Private Function EvaluateQuery(ByVal queryIn As String) As ArrayList
    Dim queries As String()
    Dim querySTR As String = String.Empty
    Dim querySplit As String()
    Dim queryRes As ArrayList = New ArrayList

    Try
        ' Expects a leading "?"; anything else returns an empty list.
        If (Not queryIn.StartsWith("?")) Then
            Return queryRes
        Else
            querySTR = queryIn.Substring(1)
            If querySTR.Contains("%20") Then
                querySTR = querySTR.Replace("%20", "")
            End If
            If querySTR.Contains("%22") Then
                querySTR = querySTR.Replace("%22", "")
            End If
            If querySTR.Contains("%2c") Then
                querySTR = querySTR.Replace("%2c", "&")
            End If
            If querySTR.Contains("%3d") Then
                querySTR = querySTR.Replace("%3d", "=")
            End If

            ' For example, "?a=1&b=2" yields the pairs (a,1) and (b,2). A pair without "=" throws,
            ' which is swallowed, so only the pairs before it are returned.
            queries = querySTR.Split("&"c)
            Dim qO As QueryObj
            For Each query As String In queries
                qO = New QueryObj
                querySplit = query.Split("="c)
                qO.queryID = querySplit(0)
                qO.queryValue = querySplit(1)
                queryRes.Add(qO)
            Next
        End If
    Catch ex As Exception

    End Try

    Return queryRes

End Function

Private Sub DownloadRequestedAudio(ByVal classID As Guid, ByVal audioID As Guid, ByVal nbName As String)
    Dim saveFile As SaveFileDialog
    Dim dlgResult As New DialogResult
    Dim Result As Int32
    Try

        ' The whole dialog and copy run inside the blocker's using scope, which ends even when an
        ' exception leaves the block.
        Using New Interop.Wow64RedirectionBlocker
            Result = 0
            saveFile = New SaveFileDialog
            ' dlgResult starts as None, so an audio file that already exists locally skips the
            ' transfer and is copied directly.
            dlgResult = Windows.Forms.DialogResult.None
            With saveFile
                .FileName = nbName
                .Filter = My.Resources.velravex.WindowsMediaAudioType
                .DefaultExt = ".wma"
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim audio As New ElviLio.Controls.AudioFile(audioID)

                    ' A missing local file is fetched through the transfer dialog first; only
                    ' Abort from that dialog cancels the copy.
                    If audio.DoesExist = False Then
                        'Get the user file before getting the NBook
                        Dim transfer As New frmAudioTransfer(audio, False, True)
                        dlgResult = transfer.ShowDialog()
                    End If
                    If (dlgResult <> Windows.Forms.DialogResult.Abort) Then
                        Try
                            If (Not File.Exists(audio.FileName)) Then
                                Throw New Exception(My.Resources.rallevel.AudioSaveError)
                            End If

                            ' Overwrites an existing file at the chosen path; the user already
                            ' confirmed the path in the save dialog.
                            IO.File.Copy(audio.FileName, saveFile.FileName, True)
                            MessageBox.Show(My.Resources.rallevel.AudioDownloaded, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)

                        Catch ex As Exception
                            ' Rethrown so the outer handler logs the error and shows the download
                            ' error message.
                            Throw
                        Finally
                            Cursor = Cursors.Default
                        End Try

                    End If
                End If
            End With
        End Using

    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
        MessageBox.Show(My.Resources.rallevel.AudioDownloadError, My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
    Finally
        Cursor = Cursors.Default
    End Try
End Sub

Private Function SaveFileLocal(ByVal DBfilename As String, ByVal LocalFileName As String, ByVal dclassid As Guid, Optional ByVal nbNum As Integer = 0, Optional ByVal nbTotal As Integer = 0) As DialogResult
    'First modify the filename
    Try
        Using New Interop.Wow64RedirectionBlocker
            ' The extension check ignores case; for example, "Bio" is saved as "Bio.dyz" and
            ' "Bio.DYZ" is kept as it is.
            If (Not LocalFileName.ToLower.EndsWith(".dyz")) Then
                LocalFileName = LocalFileName & ".dyz"
            End If
            'Before attempting to open and read the file check for the file's existence.
            If (File.Exists(LocalFileName) AndAlso (nbNum <> 0 And Not frmFileExists.bYesToAll)) Then
                Dim frm As New frmFileExists(ElviLio.Controls.NoteBook.TrimFileName(LocalFileName), nbNum <> 0)
                frm.Owner = mdiNORDEDOR.Instance
                Dim dlg As DialogResult = frm.ShowDialog
                If (dlg = Windows.Forms.DialogResult.Cancel) Then
                    Return Windows.Forms.DialogResult.Cancel
                ElseIf (dlg = Windows.Forms.DialogResult.No) Then
                    Return Windows.Forms.DialogResult.OK
                End If
            End If
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' The shared-notebook suffix shown in the list is stripped before the name is looked
            ' up on the server.
            If (DBfilename.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase)) Then
                DBfilename = DBfilename.Substring(0, DBfilename.Length - My.Resources.rallevel.SharedNotebook.Length)
            End If
            mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.rallevel.RequestingNotebook
            'for a local notebook, instantiate a new notebook...
            Dim nBook As New ElviLio.Controls.NoteBook(False, True, DBfilename, Application.ProductVersion, dclassid, False)

            If (nBook Is Nothing) Then
                'Operation cancelled in saving notebook, pop up dialog and say saving notebook cancelled
                mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.rallevel.SaveCancelled
                Exit Function
            End If
            ' An incompatible version and any other non-zero code both stop before saving; any
            ' other code also signs off the current session.
            If (nBook.RetCode = Errors.WARN_NOTEBOOK_INCOMPATIBLE) Then
                'Operation cancelled in saving notebook do to version imcompatibility
                MessageBox.Show(Me, Errors.getMessage(nBook.RetCode), My.Resources.rallevel.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.rallevel.IncompatibleNotebook
                mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.rallevel.UnsupportedVersion
                Cursor.Current = Cursors.Default
                Exit Function
            ElseIf (nBook.RetCode <> 0) Then
                MessageBox.Show(Me, My.Resources.rallevel.NotebookOfflineError & Environment.NewLine & Errors.getMessage(nBook.RetCode), My.Resources.Resources.NordeDor, MessageBoxButtons.OK)
                mdiNORDEDOR.Instance.Session_SignOff()
                Cursor.Current = Cursors.Default
                Exit Function
            End If
            mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.eldemex.Saving
            mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.rallevel.NotebookSaveWait
            ' Writes the notebook fetched from the server to the local path chosen above.
            nBook.Save(LocalFileName)
            mdiNORDEDOR.Instance.sbpSave.Text = My.Resources.eldemex.Saving
            mdiNORDEDOR.Instance.sbpSave.Tooltip = My.Resources.rallevel.NotebookSaved
        End Using
    Catch ex As Exception

        Common.Log.WriteException(ex)
        MessageBox.Show(Me, My.Resources.rallevel.SaveNotebookErrorMsg & ex.Message, My.Resources.rallevel.SaveNotebookError, MessageBoxButtons.OK)

    Finally
        Cursor.Current = Cursors.Default
        ' The class list reloads after every attempt, whether the save succeeded, failed or was
        ' cancelled.
        RefreshMyNordeDor()
    End Try
End Function


Private Sub CopyClass(ByVal classid As Guid)
    Dim b_CVC As Boolean
    Dim retcode As Int32 = 0
    Dim maxS As Int32
    Dim minS As Int32
    Dim ModStatus As Int32
    Dim autoJoinS As Int32
    Dim classroleid As Int32
    Dim numDays As Int32
    Dim sortexp As String = ""
    Dim ds As New DataSet
    Dim dt As DateTime = DateTime.Now()
    Dim term As String = "Semester"
    Dim dr As DialogResult
    Try
        'Get the information to determine which question to ask the teacher.
        retcode = ServerCon.Srv.GetCVDclassRequired(New Guid(ServerCon.User.gNodeID.ToString()), numDays, maxS, minS, b_CVC, autoJoinS, classroleid, sortexp, ModStatus, dt, ds)
        If retcode = 0 Then
            ' Under b_CVC, role 2 means Semester, 3 Tri-mester and 4 Quarter; any other role keeps
            ' Semester.
            If b_CVC Then
                'Don't display anything if we are not in Classview classroleids = 2 or higher
                If classroleid = 2 Then
                    term = "Semester"
                ElseIf classroleid = 3 Then
                    term = "Tri-mester"
                ElseIf classroleid = 4 Then
                    term = "Quarter"
                End If
            End If
        Else
            HandlePostErrors(retcode, "")
            Return
        End If
        ' With b_CVC the user confirms and the server copies the class. Cancel leaves retcode at 0
        ' from the first call, so the class list still reloads.
        If (b_CVC) Then
            If MessageBox.Show(Me, String.Format(My.Resources.velravex.CopyClassDialog, term), String.Format(My.Resources.velravex.CopyClassIntoCurrentPeriod, term), MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                retcode = ServerCon.Srv.CVCopyClass(New Guid(ServerCon.User.gNodeID.ToString()), classid)
            End If
        Else
            ' Otherwise the add-class form opens in mode 1 for this class, and the list reloads
            ' only when it returns OK.
            Dim frm As New frmAddClass(classid, numDays, maxS, minS, ds, 1, False)
            dr = frm.ShowDialog

            If dr = Windows.Forms.DialogResult.OK Then
                Me.WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                        "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                       ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                       & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)

            End If
            Return

        End If

        If retcode <> 0 Then

            ' This code returns without any message or reload.
            If retcode = Errors.ERR_ANGEL_INVALID_CLASS_COPY Then
                Return
            End If

            MessageBox.Show(Errors.getMessage(retcode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            HandlePostErrors(retcode, "")
        Else
            Me.WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                    "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                    ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                    & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
        MessageBox.Show(Me, My.Resources.rallevel.CopyNotebookErrorMsg & ex.Message, My.Resources.rallevel.CopyNotebookError, MessageBoxButtons.OK)
    End Try

End Sub


Private Sub ExtendClass(ByVal classid As Guid)
    Dim b_CVC As Boolean
    Dim retcode As Int32 = 0
    Dim maxS As Int32
    Dim minS As Int32
    Dim ModStatus As Int32
    Dim autoJoinS As Int32
    Dim classroleid As Int32
    Dim numDays As Int32
    Dim sortexp As String = ""
    Dim ds As New DataSet
    Dim dt As DateTime = DateTime.Now()
    Dim term As String = "Semester"
    Dim dr As DialogResult
    ' Same server call and term mapping as CopyClass, without the surrounding exception handler.
    retcode = ServerCon.Srv.GetCVDclassRequired(New Guid(ServerCon.User.gNodeID.ToString()), numDays, maxS, minS, b_CVC, autoJoinS, classroleid, sortexp, ModStatus, dt, ds)
    If retcode = 0 Then
        If b_CVC Then
            'Don't display anything if we are not in Classview classroleids = 2 or higher
            If classroleid = 2 Then
                term = "Semester"
            ElseIf classroleid = 3 Then
                term = "Tri-mester"
            ElseIf classroleid = 4 Then
                term = "Quarter"
            End If
        End If
    Else
        HandlePostErrors(retcode, "")
        Return
    End If


    If (b_CVC) Then
        ' The warning dialog defaults to Cancel (Button2). Cancelling leaves retcode at 0, which
        ' reloads the list.
        If MessageBox.Show(Me, String.Format(My.Resources.velravex.ExtendClassDialog, term, term, term), String.Format(My.Resources.velravex.ExtendClassIntoCurrentPeriod, term), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            retcode = ServerCon.Srv.CVExtendClass(ServerCon.User.gNodeID, classid)
        End If

        If retcode <> 0 Then
            MessageBox.Show(Errors.getMessage(retcode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Me.WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                   "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                  ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                  & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
        End If
    Else
        ' Without b_CVC the add-class form opens in mode 2 for this class.
        Dim frm As New frmAddClass(classid, numDays, maxS, minS, ds, 2, False)

        dr = frm.ShowDialog

        If dr = Windows.Forms.DialogResult.OK Then
            Me.WebBrowser1.Navigate(ServerCon.Settings.MyNordeDorConnection & _
                                    "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                    ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                    & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
        End If

    End If
End Sub

''' <summary>
''' Called from page script with string arguments. The ids must parse as Guids and ismod as an
''' integer, or the exception goes back to the script. The in-session flag comes from ServerCon, not
''' from the page.
''' </summary>
Public Sub JoinSessionMessage(ByVal row As String, ByVal nodeid As String, ByVal classid As String, ByVal classname As String, ByVal ismod As String, ByVal blocked As String)
    Dim dclassid As System.Guid
    Dim dnodeid As Guid = New Guid(nodeid)
    dclassid = New System.Guid(classid)
    Dim cutype As Int32 = 0
    cutype = Convert.ToInt32(ismod)
    Dim isBlocked As Boolean = Convert.ToBoolean(blocked)
    JoinSession(dnodeid, dclassid, classname, cutype, ServerCon.InSession, ServerCon.User.bAllowMedia, blocked)
End Sub

Public Sub MonitorMessage()
    ' Page-script entry that starts monitoring with an empty class id.
    mdiNORDEDOR.Instance.StartMCR(Guid.Empty)
End Sub

Public Sub NewNotebookMessage()
    mdiNORDEDOR.NewNotebook()
End Sub

Public Sub OpenNotebookMessage(ByVal classid As String, ByVal classname As String, ByVal nbName As String, ByVal isMod As String)
    ' Page-script entry that ignores its arguments and only shows the folder message.
    MessageBox.Show(My.Resources.rallevel.OpenFolder)
End Sub


Private Sub WebBrowser1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.SizeChanged
    Try
        ' Keeps the page's layout in step with the browser size; a document that is still loading
        ' may be Nothing, which is skipped.
        If (Not WebBrowser1.Document Is Nothing) Then
            WebBrowser1.Document.InvokeScript("EventFromClient", New String() {"<event id='SizeUpdate'><params><param id='browserHeight' value='" + WebBrowser1.ClientRectangle.Height.ToString() + "' /><param id='browserWidth' value ='" + WebBrowser1.ClientRectangle.Width.ToString() + "' /></params></event>"})
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
End Sub

Private Function StartSession(ByVal gnodeid As System.Guid, ByVal dclassid As System.Guid, ByVal className As String, ByVal isMod As ElviLio.Enums.CUserType, ByVal inSession As Boolean, ByVal usingMedia As Boolean, ByVal preparedNotes As String) As Boolean
    Dim result As Boolean = False
    Try
        ' Without the bVision flag no session starts; the user is told, and the function returns
        ' False.
        If (Not ServerCon.Srv.bVision) Then
            MessageBox.Show(My.Resources.rallevel.InvalidVisionLicense, My.Resources.rallevel.InvalidSession, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Try
        Else
            ' An empty selection starts the session with the media flag; otherwise a notebook is
            ' built from the selected name and passed in instead.
            If Me.str_SelectedNotebook = "" Then 'pass in no notebook
                If (SessionHandlers.StartSession(dclassid, className, isMod, inSession, usingMedia)) Then
                    Cursor.Current = Cursors.Default
                    Return True
                End If
            Else ' pass in notebook
                Dim str_Dbname As String = str_SelectedNotebook
                If (str_SelectedNotebook.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase)) Then
                    str_Dbname = str_Dbname.Substring(0, str_Dbname.Length - My.Resources.rallevel.SharedNotebook.Length)
                End If
                ' The notebook is tagged with the executing assembly version, while the URLs carry
                ' Application.ProductVersion.
                Dim dyVer As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
                Dim nBook As New ElviLio.Controls.NoteBook(False, True, str_Dbname, dyVer, dclassid, False)
                If (SessionHandlers.StartSession(dclassid, className, isMod, inSession, nBook)) Then
                    Cursor.Current = Cursors.Default
                    Return True
                End If
            End If
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
    Return False
End Function

Private Function JoinSession(ByVal gnodeid As System.Guid, ByVal dclassid As System.Guid, ByVal className As String, ByVal ClassUserType As ElviLio.Enums.CUserType, ByVal inSession As Boolean, ByVal usingMedia As Boolean, ByVal isBlocked As Boolean) As Boolean
    Dim retcode As Boolean
    Try
        ' Same license check as StartSession; an exception in the check counts as a refusal.
        If (Not ServerCon.Srv.bVision) Then
            MessageBox.Show(My.Resources.rallevel.InvalidVisionLicense, My.Resources.rallevel.InvalidSession, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
    Catch ex As Exception
        Common.Log.WriteException(ex)
        Return False
    End Try
    Cursor.Current = Cursors.WaitCursor
    Dim blocked = isBlocked
    Dim type = ClassUserType
    Dim sessionown = inSession
    Dim media = usingMedia
    Dim classname1 = className
    Dim classid1 = dclassid
    'joining the session is possible while blocked, the session handlers deal with the input

    Try
        ' Returns whatever the session handler reports; an exception is logged, shown over the
        ' active MDI child, and returns False.
        retcode = SessionHandlers.JoinSession(classid1, className, type, sessionown, blocked, media)
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
        MessageBox.Show(mdiNORDEDOR.Instance.ActiveMdiChild, My.Resources.rallevel.JoinSessionError & ex.Message, My.Resources.Resources.JoinSession)
        Return False
    End Try
    Return retcode

End Function

Private Sub EndSession(ByVal nodeid As System.Guid, ByVal dclassid As System.Guid, ByVal isMod As Int32)
    Try
        ' Only moderators, with user type 1, can end a session; anyone else returns silently.
        If (isMod <> 1) Then
            Exit Sub
        Else
            'Are we in a session?
            If (Not ServerCon.SessionDoc Is Nothing) Then
                'Is it the same class?
                If (Not ServerCon.SessionDoc.ClassID = dclassid) Then
                    MessageBox.Show(My.Resources.rallevel.InSessionError, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Cursor.Current = Cursors.WaitCursor
            SessionHandlers.Session_End(dclassid, False)
        End If

    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
    Cursor.Current = Cursors.Default
End Sub


''' <summary>
''' Called after a session ends, so the view shows the new state. Roster and setup are rebuilt
''' here because RefreshMyNordeDor would do the same for them.
''' </summary>
Public Sub EndSessionUpdate(ByVal dclassid As System.Guid, ByVal isMod As Boolean)
    ' No Current CLasses
    If (str_CurrentView = "CurrentClasses") Then

        Me.RefreshMyNordeDor()
        ' Classdetail page
    ElseIf (str_CurrentView = "ClassDetail") Then
        Me.RefreshMyNordeDor()
    ElseIf (str_CurrentView = "ClassRoster") Then
        ' Unlike RefreshMyNordeDor, the roster URL here puts the monitor flag before the user
        ' name, but it carries the same parameters.
        Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                            "MyNordeDor_Roster.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                           ServerCon.User.nDUserTypeID.ToString & "&cid=" & CurrentClassInfo.dclassid.ToString & "&m=" & ServerCon.Srv.bMonitor.ToString() & _
                           "&un=" & ServerCon.User.strUserID & "&ct=" & CurrentClassInfo.classType.ToString _
                           & "&ce=" & b_CopyExtend.ToString.ToLower & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)

        b_CanStartRefreshTimer = True
        WebBrowser1.Navigate(classUri)

    ElseIf (str_CurrentView = "ClassSetup") Then
        ' The setup URL carries no sort parameters, so the setup page uses its own order.
        Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                            "MyNordeDor_ClassSetup.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                           ServerCon.User.nDUserTypeID.ToString & "&cid=" & CurrentClassInfo.dclassid.ToString & "&un=" & ServerCon.User.strUserID & "&m=" & ServerCon.Srv.bMonitor.ToString() & _
                           "&ct=" & CurrentClassInfo.classType.ToString & "&ce=" & b_CopyExtend.ToString.ToLower & "&v=" & Application.ProductVersion)

        b_CanStartRefreshTimer = True
        WebBrowser1.Navigate(classUri)
    End If

End Sub


Public Sub RefreshMyNordeDor()
    Try
        ' Does nothing while signed out or when str_CurrentView names no known view; exceptions
        ' are swallowed.
        If ServerCon.SignedOn Then
            Select Case str_CurrentView
                Case "CurrentClasses"
                    ' The cv code picks the list: cc for current, pc for previous, cd for detail
                    ' and oc for offered classes.
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                            ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString() & "&ce=" & b_CopyExtend.ToString.ToLower _
                                            & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
                    b_CanStartRefreshTimer = True
                    WebBrowser1.Navigate(classUri)


                Case "PreviousClasses"
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                            ServerCon.User.nDUserTypeID.ToString & "&cv=pc&m=" & ServerCon.Srv.bMonitor.ToString & "&ce=" & b_CopyExtend.ToString.ToLower _
                                            & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)
                    b_CanStartRefreshTimer = True
                    WebBrowser1.Navigate(classUri)


                Case "ClassDetail"
                    ' The detail URL also needs the class id and type, for example
                    ' &cv=cd&cid=<dclassid>&ct=<classType name>, so CurrentClassInfo must already
                    ' hold the class.
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                            ServerCon.User.nDUserTypeID.ToString & "&cv=cd&cid=" & CurrentClassInfo.dclassid.ToString & "&m=" & ServerCon.Srv.bMonitor.ToString & "&ct=" & CurrentClassInfo.classType.ToString _
                                            & "&ce=" & b_CopyExtend.ToString.ToLower & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)

                    b_CanStartRefreshTimer = True

                    WebBrowser1.Navigate(classUri)


                Case "OfferedClasses"
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                           ServerCon.User.nDUserTypeID.ToString & "&cv=oc&m=" & ServerCon.Srv.bMonitor.ToString & "&ce=" & b_CopyExtend.ToString.ToLower _
                                           & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)

                    b_CanStartRefreshTimer = True
                    WebBrowser1.Navigate(classUri)

                Case "ClassRoster"
                    ' Roster and setup use their own pages, keyed by class id and also by user
                    ' name.
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_Roster.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                           ServerCon.User.nDUserTypeID.ToString & "&cid=" & CurrentClassInfo.dclassid.ToString & "&un=" & ServerCon.User.strUserID & "&m=" & ServerCon.Srv.bMonitor.ToString & _
                                           "&ct=" & CurrentClassInfo.classType.ToString & "&ce=" & b_CopyExtend.ToString.ToLower & "&se=" & str_sortExp & "&so=" & str_sortOrd & "&v=" & Application.ProductVersion)

                    b_CanStartRefreshTimer = True
                    WebBrowser1.Navigate(classUri)

                Case "ClassSetup"
                    Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                            "MyNordeDor_ClassSetup.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                                           ServerCon.User.nDUserTypeID.ToString & "&cid=" & CurrentClassInfo.dclassid.ToString & "&un=" & ServerCon.User.strUserID & "&m=" & ServerCon.Srv.bMonitor.ToString & _
                                           "&ct=" & CurrentClassInfo.classType.ToString & "&ce=" & b_CopyExtend.ToString.ToLower & "&v=" & Application.ProductVersion)

                    b_CanStartRefreshTimer = True
                    WebBrowser1.Navigate(classUri)
            End Select
        End If

    Catch ex As Exception

    End Try


End Sub

Private Sub tRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tRefresh.Tick
    ' The timer is stopped while it works and restarted at the end, so a slow reload never
    ' overlaps the next tick.
    tRefresh.Stop()
    ' Only the class list and class detail reload on a tick; the detail view reloads only while
    ' refreshing is allowed.
    If (str_CurrentView = "CurrentClasses") Then
        Me.RefreshMyNordeDor()
    ElseIf (str_CurrentView = "ClassDetail") Then
        If b_CanStartRefreshTimer = True Then
            Me.RefreshMyNordeDor()
        End If
    End If
    If (ServerCon.InSession = True) Then
        ' Polls every 60 s during a session and every 30 s otherwise; the interval is set for the
        ' next tick.
        tRefresh.Interval = 60000
    Else
        tRefresh.Interval = 30000
    End If
    tRefresh.Start()
End Sub

''' <summary>
''' This is to display the notification after it has passed a brief period of time
''' Its purpose is to prevent the notification from displaying when the sign-on button is clicked repetitively
''' </summary>
''' <param name="sender"></param>
''' <param name="e"></param>
''' <remarks></remarks>
Private Sub tPPt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tPPt.Tick
    ' Stopping first makes each start of tPPt show at most one notice.
    tPPt.Stop()
    If (pnlSignOn.Visible) Then
        If (mdiNORDEDOR.Loader.FromPowerPoint AndAlso mdiNORDEDOR.Loader.PowerPointStartSession) Then
            mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.rallevel.PowerPointSignOn)
        End If
    End If
End Sub


Private Sub btnOpenNB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenNB.Click
    ' Opening a notebook is delegated to the main window.
    mdiNORDEDOR.Instance.OpenNotebook()
End Sub
Private Sub pnlWeb_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWeb.VisibleChanged
    ' Every show or hide of the web panel is mirrored on the toolbar Refresh button.
    mdiNORDEDOR.Instance.bRefresh.Enabled = pnlWeb.Visible
End Sub

Private Sub CreateClassFolder()
    Dim isDialogGood As DialogResult
    Dim frm As New frmAddClass
    frm.Owner = mdiNORDEDOR.Instance
    ' The add-class form is opened with no arguments and owned by the main window.
    isDialogGood = frm.ShowDialog()
    If isDialogGood = Windows.Forms.DialogResult.OK Then
        ' The reload omits se and so, so the class list comes back in the page's default order.
        Dim classUri As New Uri(ServerCon.Settings.MyNordeDorConnection & _
                                "MyNordeDor_Classes.aspx?n=" & ServerCon.User.gNodeID.ToString & "&u=" & _
                               ServerCon.User.nDUserTypeID.ToString & "&cv=cc&m=" & ServerCon.Srv.bMonitor.ToString _
                               & "&ce=" & b_CopyExtend.ToString.ToLower & "&v=" & Application.ProductVersion)
        b_CanStartRefreshTimer = True
        WebBrowser1.Navigate(classUri)
    End If
End Sub


Private Sub lnkNewUser_LinkClicked() Handles wso.NewUserClick

    Dim ds As New DataSet
    Dim xml As String
    Dim retcode As Int32
    Dim resStr As String
    Try
        ' A failure to build the connection is only logged; the call below then uses whatever
        ' ServerCon.Srv already held.
        ServerCon.Srv = New NordeDor.Communication.MessageClass(ServerCon.Settings)
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
    ds = New DataSet
    xml = ""
    resStr = ""
    Try
        retcode = ServerCon.Srv.GetDUserFieldInfo(ServerCon.Settings.ShortName, ds, xml, resStr)
        If (retcode = 0) Then

            ' The DEX table from the field-info dataset defines the registration form.
            Dim frm As New frmUserRegister(ds.Tables("DEX"))
            frm.Owner = mdiNORDEDOR.Instance

            Dim owner As Form = Me.Owner
            Me.Owner = Nothing

            frm.ShowDialog()

            Me.Owner = owner

            frm.Close()
            frm = Nothing

            ' Makes this form visible again after the modal registration form closes.
            Visible = True
        ElseIf (retcode = Errors.ERR_UNKNOWN_TRANSACTION) Then
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, My.Resources.rallevel.Server50Error, My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
        Else
            Dim owner As Form = Me.Owner
            Me.Owner = Nothing
            MessageBox.Show(Me, Errors.getMessage(retcode), My.Resources.Resources.ErrorMsg)
            Me.Owner = owner
            ' The New User link is disabled only when self-registration is turned off; for any
            ' other error it is re-enabled.
            WpfSignOn1.SetNewUserEnabled((retcode <> Errors.WARN_OE_DUSER_DISABLED))
        End If
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
        MessageBox.Show(My.Resources.rallevel.RegisterError, My.Resources.rallevel.RegistrationError, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
End Sub


Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
    CallHelp()
End Sub

Private Sub CallHelp()
    Try
        ' Opens the help site with the system's default handler; failures are only logged.
        Process.Start("https://support.vendor-help.example")
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)


    End Try

End Sub

''' <summary>
''' OnPaintBackground reuses this path and replaces the brush on every paint; both must exist before
''' the first paint, because the old brush is disposed first.
''' </summary>
Dim gPath As System.Drawing.Drawing2D.GraphicsPath
Dim lGradientRectangle As Rectangle
Dim lGradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
Dim gradientColor1 As System.Drawing.Color
Dim gradientColor2 As System.Drawing.Color

Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    ' A zero-size form is skipped, since a gradient brush cannot be built on an empty rectangle.
    If Me.Width = 0 OrElse Me.Height = 0 Then Exit Sub
    Me.SuspendLayout()
    Try
        With e.Graphics
            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            'Reset Rectangle And Brush Size
            lGradientRectangle.Width = Me.Width
            lGradientRectangle.Height = Me.Height
            'Dispose Of Old LinearGradientBrush (To Prevent GDI Leak) 
            lGradientBrush.Dispose()
            'Create New LinearGradientBrush Of Appropriate Size And Colors
            lGradientBrush = New Drawing2D.LinearGradientBrush( _
              lGradientRectangle, _
              Me.gradientColor1, _
              Me.gradientColor2, _
              Drawing2D.LinearGradientMode.Vertical)
            'Reset GraphicsPath Object
            gPath.Reset()
            'Add Rectangle To GraphicsPath
            gPath.AddRectangle(lGradientRectangle)
            'Fill GraphicsPath With LinearGradientBrush
            .FillPath(lGradientBrush, gPath)
        End With
    Catch ex As Exception
        NordeDor.Common.Log.WriteException(ex)
    End Try
    Me.ResumeLayout(True)
End Sub
Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    ' When the window receives message &H82, the main window's childDestroyed runs first, and the
    ' message then goes on to the base handler as usual.
    If m.Msg = &H82 Then
        If Not mdiNORDEDOR.Instance Is Nothing Then
            mdiNORDEDOR.Instance.childDestroyed()
        End If
    End If
    MyBase.WndProc(m)
End Sub

''' <summary>
''' This event handler is for when a SERVER_50_ERROR happens. This is so classes won't keep being retried
''' too quickly if the server isn't ready to respond. 
''' </summary>
''' <param name="sender"></param>
''' <param name="e"></param>
''' <remarks></remarks>
Private Sub tmrError_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrError.Tick
    tmrError.Stop()
    ' The interval records the stage: ERRORHANDLING_TIMEOUT means the retry wait has ended, so the
    ' interval returns to 1000 and the view reloads; any other interval hands the decision to
    ' ResourceErrorHandling.
    If tmrError.Interval = ERRORHANDLING_TIMEOUT Then
        tmrError.Interval = 1000
        Me.RefreshMyNordeDor()
    Else
        Me.ResourceErrorHandling()
    End If
End Sub

''' <summary>
''' True only while ResourceErrorHandling runs, so a tick or page that arrives during its dialogs
''' does not start a second round.
''' </summary>
Private b_inErrorHandling As Boolean
''' <summary>
''' Must equal the local constant in ResourceErrorHandling, because tmrError_Tick detects the retry
''' stage by comparing the interval with this value.
''' </summary>
Private Const ERRORHANDLING_TIMEOUT As Int32 = 10000

End Class

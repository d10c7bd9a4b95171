' Implements the options dialog's commit and cancel paths and the handlers for the buttons and
' fields on its panels. OK runs Apply, which first validates and saves communication settings
' through SetCommSettings if the user is not signed on, then pushes preferences into
' ServerCon.Preferences and the main window, and transmits session commands when the user
' moderates the current session. Cancel runs Rollback, which puts back the old* communication
' values and re-saves them silently. ShowOptionPanel is the one place that switches the visible
' panel, and the communication panel's lock state is decided there. Several handlers act
' immediately rather than waiting for Apply, such as the auto-sync buttons, logging, disk cache
' and password change.
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.Ribbon
Imports NordeDor.Communication

Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Security
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands

Imports NordeDor.Audio.ClassRecorder
Imports NordeDor.Common

Partial Public Class frmNordeDorOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whether the form is closed by OK, Cancel or the window frame. The owner link is
    ''' dropped, the customize special cases are switched back on, and m_Instance is reset so it no
    ''' longer refers to this closing form.
    ''' </summary>
    Private Sub frmNordeDorOptions_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Owner = Nothing
        ToggleCustomizeSpecialCases(True)

        m_Instance = Nothing
    End Sub

#Region "Cancel/OK"
    ''' <summary>
    ''' The dialog stays open when Apply returns False, so the user can correct the panel that
    ''' ShowOptionPanel brought forward.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim bIsApplied As Boolean

        bIsApplied = Apply()

        If (bIsApplied) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rollback restores only the communication fields. Other preference controls are left as they
    ''' are, but they have no effect because Apply is never called on this path.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Rollback()
        Me.Close()
    End Sub
#End Region

#Region "Apply"
    ''' <summary>
    ''' Sets the shared panel flag, then updates each open frmDocument. Documents whose scroller
    ''' reports InSession are skipped, so their user-ID display keeps its current state.
    ''' </summary>
    Private Sub ViewUserIDs()
        mdiNORDEDOR.ViewUserIDOnPanel = mnuViewUserIDs.Checked

        For Each i As Form In mdiNORDEDOR.Instance.MdiChildren
            If TypeOf (i) Is frmDocument Then
                If Not DirectCast(i, frmDocument).Inboxes.dScroll.InSession Then
                    DirectCast(i, frmDocument).Inboxes.ShowUserIDs = mnuViewUserIDs.Checked
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when everything was applied. It returns False only when the communication
    ''' settings fail validation while signed off, or when capturing the active document's tool
    ''' defaults throws; in that second case everything before the Try has already been applied.
    ''' </summary>
    Private Function Apply() As Boolean
        Dim DocBox As frmDocument

        ' Communication settings can only be edited while signed off, so they are validated and
        ' saved here first. A failure returns early, before any other preference is changed.
        If ServerCon.SignedOn = False Then
            If SetCommSettings(False) = False Then
                Return False
            End If
        End If

        ' The combo text is converted to a GUID string by the main window. With no selection
        ' (index -1), the stored background is left unchanged.
        If ServerCon.Preferences IsNot Nothing Then
            If cbDefaultPrivateNotesBackground.SelectedIndex <> -1 Then
                ServerCon.Preferences.PrivateNotesBackground = mdiNORDEDOR.Instance.GetPrivateNotesBGGuid(DirectCast(cbDefaultPrivateNotesBackground.SelectedItem, ComboItem).Text).ToString()
            End If
        End If

        ' Applies the chosen background straight away, but only when the student margin exists and
        ' an item is selected.
        If mdiNORDEDOR.Instance.StudentMargin IsNot Nothing AndAlso cbDefaultPrivateNotesBackground.SelectedIndex <> -1 Then
            mdiNORDEDOR.Instance.SelectPrivateNotesBG(DirectCast(cbDefaultPrivateNotesBackground.SelectedItem, ComboItem).Text)
        End If

        'If we have the status control visible and they are a moderator
        If ServerCon.InSession Then
            ' Only a moderator in a live session has the participant-list and on-task status
            ' controls configured. The view-by combo maps index 1 to true, and the alert limit is
            ' converted from the numeric control's Decimal to Int32.
            If ServerCon.SessionDoc.ClassUserType = CUserType.MODERATOR Then
                NordeDorClassStatus2.setOptions(cbPartListLetters.Checked, cbViewUsersBy.SelectedIndex = 1, cbPartListStatus.Checked, cbPartListName.Checked, cbPartListSubmitted.Checked, cbPartListControl.Checked, cbAlertUser.Checked, System.Convert.ToInt32(nudAlertCountLimit.Value))
                NordeDorOnTaskStatus.setOptions(ServerCon.Preferences.StatusUseNames)
            End If
        End If

        ' Matches the selected item by reference against the three known items. Any other
        ' selection, including none, is logged and docked right.
        If cbDocksite.SelectedItem Is cbItemLeft Then
            mdiNORDEDOR.Instance.SetControlsDockSide(DockStyle.Left)
        ElseIf cbDocksite.SelectedItem Is cbItemRight Then
            mdiNORDEDOR.Instance.SetControlsDockSide(DockStyle.Right)
        ElseIf cbDocksite.SelectedItem Is cbItemBottom Then
            mdiNORDEDOR.Instance.SetControlsDockSide(DockStyle.Bottom)
        Else
            Log.WriteError("Unsupported docksite requested, defaulting to right")
            mdiNORDEDOR.Instance.SetControlsDockSide(DockStyle.Right)
        End If

        'Fix for username Pref toggle
        Call mdiNORDEDOR.Instance.UserNamePrefChanged(cbViewUsersBy.SelectedIndex = 1)
        Call ViewUserIDs()

        mdiNORDEDOR.PreviewPanelVisible = mnuPreviewPanel.Checked

        '**VIEW USER IDS ON PANEL
        Call ViewUserIDs()


        ' Remembered so the auto-sync command can be sent further down, but only inside the
        ' moderator block; non-moderators just store the preference.
        Dim bSynchPrefChanged As Boolean = False

        '*** PARTICIPANT SYNCHRONIZATION MODE
        If ServerCon.Preferences.ParticipantSynchronization <> cbAutoSynch.SelectedIndex Then
            ' if we are connected to the server, a command will be transmitted automatically so no extra code is needed below
            ServerCon.Preferences.ParticipantSynchronization = cbAutoSynch.SelectedIndex
            bSynchPrefChanged = True

        End If

        If ServerCon.Preferences.VisionChatDefault <> cbVisChat.SelectedIndex Then
            ServerCon.Preferences.VisionChatDefault = cbVisChat.SelectedIndex
        End If

        If ServerCon.Preferences.MonitorChatDefault <> cbMonChat.SelectedIndex Then
            ServerCon.Preferences.MonitorChatDefault = cbMonChat.SelectedIndex
        End If

        ' If we have a server connection and we are the moderator of the session
        If (ServerCon.SessionX IsNot Nothing AndAlso ServerCon.SessionDoc IsNot Nothing) Then
            ' Session-wide switches are applied only when both session objects exist and the user
            ' is the moderator. Each one is compared with the current session state first, so a
            ' command is transmitted only on a real change.
            If (ServerCon.SessionDoc.ClassUserType = CUserType.MODERATOR) Then

                ' Sends the PartBrowse command, updates the session flag, and mirrors the new
                ' value on the main window's ribbon button so both controls agree.
                If ServerCon.SessionX.bPartBrowse <> cbAllowPartBrowsing.Checked Then
                    Dim pb As New PartBrowse(cbAllowPartBrowsing.Checked)
                    If ServerCon.SessionDoc IsNot Nothing Then ServerCon.SessionDoc.transmitCmd(pb)
                    ServerCon.SessionX.bPartBrowse = cbAllowPartBrowsing.Checked
                    mdiNORDEDOR.Instance.btnPartBrowsing.Checked = cbAllowPartBrowsing.Checked

                End If

                '******* Allow Anonymous Submission
                If ServerCon.Preferences.AllowAnonymousSubmission <> cbAllowAnonSub.Checked Then
                    ' The preference, the session flag and the transmitted AnonSub command all
                    ' take the same checkbox value.
                    ServerCon.Preferences.AllowAnonymousSubmission = cbAllowAnonSub.Checked
                    ServerCon.SessionX.bAllowAnonAM = cbAllowAnonSub.Checked
                    Dim bcmd As New AnonSub(cbAllowAnonSub.Checked)
                    If ServerCon.SessionDoc IsNot Nothing Then ServerCon.SessionDoc.transmitCmd(bcmd)

                End If

                '******* Display on Prepared
                If ServerCon.Preferences.AllowPrivateInkImport <> cbDisplayOnPrepared.Checked Then
                    ServerCon.Preferences.AllowPrivateInkImport = cbDisplayOnPrepared.Checked
                End If

                ' The session flag is updated before the command is sent, which is the reverse of
                ' the order used for part browsing; both end in the same state.
                If (ServerCon.SessionX.bCanViewNonSession <> cbAllowPartViewNonSess.Checked) Then
                    ServerCon.SessionX.bCanViewNonSession = cbAllowPartViewNonSess.Checked
                    Dim pb As New ViewNonSessionNB(cbAllowPartViewNonSess.Checked)
                    If ServerCon.SessionDoc IsNot Nothing Then ServerCon.SessionDoc.transmitCmd(pb)
                End If

                ' bFilterPI holds the inverse of the transmit-ink checkbox, so equal values mean a
                ' change. For example, checkbox True and bFilterPI True: bFilterPI becomes False
                ' and FilterPI(False) is transmitted.
                If ServerCon.SessionX.bFilterPI = cbTransmitInk.Checked Then
                    ServerCon.SessionX.bFilterPI = Not cbTransmitInk.Checked
                    Dim FilterPICmd = New FilterPI(ServerCon.SessionX.bFilterPI)
                    ServerCon.SessionDoc.transmitCmd(FilterPICmd)
                End If

                '******* if auto sync changed
                If bSynchPrefChanged Then
                    ' The new combo index is passed on unchanged as the auto-sync mode.
                    mdiNORDEDOR.Instance.SendAutoSyncCommand(cbAutoSynch.SelectedIndex)
                End If

                '*** we have a prepared notes doc open
                If _openedNotebook IsNot Nothing Then
                    ' A notebook chosen with btnSelectNew_Click is handed to the session here.
                    ' preparedResult is reset to None; _openedNotebook itself is not cleared.
                    preparedResult = Windows.Forms.DialogResult.None
                    If ServerCon.SessionDoc IsNot Nothing Then
                        ServerCon.SessionDoc.SetPreparedNotebook(_openedNotebook)
                    End If
                End If

                ' Hides the pending prepared-notes label that btnSelectNew_Click showed, now that
                ' the choice has been applied.
                lblNote.Visible = False

            End If
        End If

        Dim theRibbon As RibbonControl
        theRibbon = mdiNORDEDOR.Instance.RibbonControl1

        ' Quick Access Toolbar edits are copied to the main ribbon only when the customize panel
        ' reports a change.
        If Me.QatCustomizePanel1.DataChanged Then
            theRibbon.ApplyQatCustomizePanelChanges(Me.QatCustomizePanel1)
        End If


        '*** INK SMOOTHER PREFERENCES
        NordeDor.ElviLio.Controls.WPFInbox.RealTimeSmoothing = mnuSmoothInk.Checked
        ' These are shared (static) settings on WPFInbox, so they affect every inbox at once.
        ' Pressure is ignored when the pressure menu item is unchecked.
        NordeDor.ElviLio.Controls.WPFInbox.IgnorePressure = Not mnuPressure.Checked
        NordeDor.ElviLio.Controls.WPFInbox.CheckSpelling = mnuSpellCheck.Checked

        ' Each checked box copies the current tool state of the active document into the defaults.
        ' If the active child is not a frmDocument, nothing is captured, and the method still
        ' returns True.
        Try

            '*** If the current MDI child is a document, set the default tool settings
            If mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing Then
                If TypeOf (mdiNORDEDOR.Instance.ActiveMdiChild) Is frmDocument Then
                    DocBox = DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)

                    If cbDrawingColor.Checked Then
                        ServerCon.Preferences.DrawingColor = (DocBox.Inboxes.localTool.drawingColor.Name)
                    End If
                    If cbDrawingThickness.Checked Then
                        ServerCon.Preferences.DrawingThickness = DocBox.Inboxes.localTool.PixelThickness
                    End If
                    If cbHighlighterColor.Checked Then
                        ServerCon.Preferences.HighlighterColor = (DocBox.Inboxes.localTool.HighlightColor.Name)
                    End If
                    If cbHighlighterThickness.Checked Then
                        ServerCon.Preferences.HighlighterThickness = DocBox.Inboxes.localTool.PixelHighLighterThickness
                    End If
                    ' Table dimensions and font values come from shared state on clsDrawingTool
                    ' and NordeDorRichTextBox, not from DocBox. Font size is rounded by CInt; for
                    ' example, 10.5 becomes 10 under banker's rounding.
                    If cbTableDimensions.Checked Then
                        ServerCon.Preferences.TableCols = clsDrawingTool.TableCols
                        ServerCon.Preferences.TableRows = clsDrawingTool.TableRows
                    End If
                    If cbFontFamily.Checked Then
                        ServerCon.Preferences.FontFamily = NordeDorRichTextBox.locFont.Name.ToString()
                    End If
                    If cbFontSize.Checked Then
                        ServerCon.Preferences.FontSize = CInt(NordeDorRichTextBox.locFont.Size)
                    End If
                    If cbFontStyle.Checked Then
                        ServerCon.Preferences.FontStyle = CInt(NordeDorRichTextBox.locFont.Style)
                    End If
                    If cbSelectionTool.Checked Then
                        ServerCon.Preferences.SelectionBoxDefault = mdiNORDEDOR.Instance.bSelectionBox.Checked
                    End If
                End If
            End If
            ' Reached whether or not a document was active.
            Return True
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
            MessageBox.Show(My.Resources.OptionsSaveError, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try
    End Function
#End Region


    ''' <summary>
    ''' Stores the requested panel for later display. A moderator in session who asks for Popular is
    ''' shown the Session panel instead.
    ''' </summary>
    Public Sub New(ByVal panel As ShowPanel)
        MyBase.New()
        InitializeComponent()
        panelToShow = panel
        ' Both operands of And are evaluated, but SessionDoc is only dereferenced once the whole
        ' condition is True.
        If (panelToShow = ShowPanel.Popular And ServerCon.InSession) Then
            If ServerCon.SessionDoc.Moderator Then
                panelToShow = ShowPanel.Session
            End If
        End If


    End Sub

#Region "Comm Settings"
    ''' <summary>
    ''' Any edit to a communication field clears the previous test result. Test is then enabled only
    ''' when the field used by the current layout is not empty.
    ''' </summary>
    Private Sub tbvalueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxProxy.TextChanged, tbxPort.TextChanged, tbxServerID.TextChanged, tbxServerName.TextChanged, tbxCommunicationString.TextChanged
        ' When the toggle button offers the classic view, the metro layout is the one showing, and
        ' it relies on the single communication string.
        If btnClassicView.Text.Equals(My.Resources.ShowClassicCommSettings) Then       ' metro ui
            btnTest.Enabled = Not tbxCommunicationString.Text = ""
            lblComCheck.Text = ""
        Else                                                             ' classic ui
            btnTest.Enabled = Not tbxServerName.Text = ""
            lblComCheck.Text = ""
        End If

        'Automatically change the displayed port number if they change the ssl setting (without warning)
        If sender Is cbSSL Then
            If cbSSL.Checked Then
                tbxPort.Text = My.Resources.velravex.Port443
            Else
                tbxPort.Text = My.Resources.velravex.Port80
            End If
        End If

        If sender Is cbUseProxy Then
            tbxProxy.Enabled = cbUseProxy.Checked
            lblProxySample.Enabled = cbUseProxy.Checked
        End If

    End Sub
    ''' <summary>
    ''' Changing SSL or proxy always re-enables Test. Turning SSL on or off rewrites the port with
    ''' the matching resource value and overwrites any port the user typed.
    ''' </summary>
    Private Sub cbvalueChanged(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.CheckBoxChangeEventArgs) Handles cbSSL.CheckedChanged, cbUseProxy.CheckedChanged
        btnTest.Enabled = True
        lblComCheck.Text = ""

        'Automatically change the displayed port number if they change the ssl setting (without warning)
        If sender Is cbSSL Then
            If cbSSL.Checked Then
                tbxPort.Text = My.Resources.velravex.Port443
            Else
                tbxPort.Text = My.Resources.velravex.Port80
            End If
        End If

        If sender Is cbUseProxy Then
            tbxProxy.Enabled = cbUseProxy.Checked
            lblProxySample.Enabled = cbUseProxy.Checked
        End If
    End Sub
    ''' <summary>
    ''' Puts back the values captured in the old* fields, then re-saves them silently so the stored
    ''' settings match what was there before the dialog.
    ''' </summary>
    Private Sub Rollback()
        tbxServerName.Text = oldtxtHostName
        tbxServerID.Text = oldtxtInstituteName

        cbSSL.Checked = oldcbSSL
        tbxPort.Text = oldtxtPort

        cbUseProxy.Checked = oldcbUseProxy
        tbxProxy.Text = oldtxtProxy


        ' Silent mode never shows the panel or message boxes.
        SetCommSettings(True)
    End Sub
    ''' <summary>
    ''' Shared by Apply, Rollback and the Test button. synchCommunicationSettings fills
    ''' dykCommSettings, which is then copied into ServerCon.Settings and saved only when Valid()
    ''' passes.
    ''' </summary>
    Private Function SetCommSettings(Optional ByVal BeSilent As Boolean = False) As Boolean
        Dim res As CommRetVal
        Dim intPort As Integer

        '*** Save the settings whether they are valid or not
        res = Me.synchCommunicationSettings()

        ' In noisy mode a sync failure switches to the communication panel, shows a message for
        ' the two known failure codes, and returns False. In silent mode execution continues and
        ' copies the settings anyway.
        If res <> CommRetVal.Success Then

            If BeSilent = False Then
                ShowOptionPanel(frmNordeDorOptions.ShowPanel.ComSettings)

                If res = CommRetVal.ValidateCommString Then
                    MessageBox.Show(Me, My.Resources.CommunicationValidationError, My.Resources.NordeDor, MessageBoxButtons.OK)
                ElseIf res = CommRetVal.ValidateProxy Then
                    MessageBox.Show(Me, My.Resources.CommunicationInvalidProxyError, My.Resources.NordeDor, MessageBoxButtons.OK)
                End If
                Return False
            End If
        End If

        ' The institution name is stored as the settings' ShortName.
        ServerCon.Settings.Server = dykCommSettings.Server
        ServerCon.Settings.ShortName = dykCommSettings.InstitutionName


        ServerCon.Settings.SSL = dykCommSettings.SSL

        Try
            ' Conversion failures fall back to port 0. For example, "8080" gives 8080, while "abc"
            ' (FormatException) or "-1" (OverflowException from ToUInt32) give 0.
            intPort = System.Convert.ToUInt32(dykCommSettings.Port)
            ServerCon.Settings.Port = intPort
        Catch
            intPort = System.Convert.ToUInt32(0)
            ServerCon.Settings.Port = intPort
        End Try


        ' Proxy mode is stored as 2 when the checkbox is ticked, with the typed address. Otherwise
        ' it is 0 and the address is emptied.
        If cbUseProxy.Checked Then
            ServerCon.Settings.ProxySetting = 2
            ServerCon.Settings.ProxyAddress = tbxProxy.Text
        Else
            ServerCon.Settings.ProxySetting = 0
            ServerCon.Settings.ProxyAddress = String.Empty
        End If

        ' Modified is cleared only after a successful save.
        If ServerCon.Settings.Valid() Then
            ServerCon.Settings.Save()
            Modified = False
            lblComCheck.Text = ""
            Return True
        Else
            If BeSilent = False Then
                ShowOptionPanel(frmNordeDorOptions.ShowPanel.ComSettings)
                MessageBox.Show(Me, ServerCon.Settings.Message, My.Resources.ValidationError, MessageBoxButtons.OK)
                Return False
            End If
        End If

        ' Reached only in silent mode after Valid() fails, so silent mode always returns True.
        Return True
    End Function

    ''' <summary>
    ''' Runs the same validation as Apply, then saves the settings before testing, so a successful
    ''' test leaves the new values stored even if the dialog is later cancelled.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim commtest As MessageClass
        Dim iRet As Integer
        Dim res As CommRetVal

        Cursor.Current = Cursors.WaitCursor

        lblComCheck.Text = ""
        lblComCheck.ForeColor = Color.Black

        res = Me.synchCommunicationSettings()
        ' A proxy error gets its own message. Every other sync failure, and a failed save, shows
        ' the generic validation message.
        If res = CommRetVal.Success Then
            If SetCommSettings() Then
                commtest = New MessageClass(ServerCon.Settings)
                iRet = commtest.ComCheck()
                ' ComCheck returns 0 for success. Any other value is an error code that
                ' Errors.getMessage turns into text.
                If iRet = 0 Then
                    lblComCheck.Text = My.Resources.CommTestSuccess
                Else
                    lblComCheck.ForeColor = Color.Red
                    lblComCheck.Text = String.Format(My.Resources.CommTestFailWithError, Common.Errors.getMessage(iRet))
                End If
            Else
                lblComCheck.ForeColor = Color.Red
                lblComCheck.Text = My.Resources.CommTestFailWithValidationError
            End If
        ElseIf res = CommRetVal.ValidateProxy Then
            lblComCheck.ForeColor = Color.Red
            lblComCheck.Text = My.Resources.CommTestFailWithProxy
        Else
            lblComCheck.ForeColor = Color.Red
            lblComCheck.Text = My.Resources.CommTestFailWithValidationError
        End If
        ' Test stays disabled until a field or checkbox changes again, because the change handlers
        ' re-enable it.
        btnTest.Enabled = False
        lblComCheck.Enabled = True
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Takes effect at once, without Apply, and does nothing when there is no session document. The
    ''' Manual button below sends AutoSync(False) the same way.
    ''' </summary>
    Private Sub btnTurnAutoSynchOn_Click(sender As Object, e As EventArgs) Handles btnAutoSynch.Click
        Dim acmd As New AutoSync(True)
        If ServerCon.SessionDoc IsNot Nothing Then ServerCon.SessionDoc.transmitCmd(acmd)
    End Sub

    Private Sub btnTurnAutoSynchOff_Click(sender As Object, e As EventArgs) Handles btnManualSynch.Click
        Dim acmd As New AutoSync(False)
        If ServerCon.SessionDoc IsNot Nothing Then ServerCon.SessionDoc.transmitCmd(acmd)

    End Sub

    ''' <summary>
    ''' The choice is only staged here in _openedNotebook and lblNote. Apply sends it to the session
    ''' when the user is the moderator.
    ''' </summary>
    Private Sub btnSelectNew_Click(sender As Object, e As EventArgs) Handles btnSelectNotes.Click
        Me.Cursor = Cursors.WaitCursor
        Dim opendlg As New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
        opendlg.Owner = DirectCast(Me.Parent, Form)
        opendlg.Text = My.Resources.SelectPreparedNotes
        Dim parentform As Form = Me.Owner
        ' This form's owner is detached while the modal open dialog runs and restored afterwards,
        ' whatever the dialog result.
        Me.Owner = Nothing
        preparedResult = opendlg.ShowDialog()
        Me.Owner = parentform
        ' Cancelling keeps any notebook chosen earlier, but preparedResult still records the
        ' cancel.
        If preparedResult = Windows.Forms.DialogResult.OK Then
            _openedNotebook = opendlg.OpenedNotebook
            lblNote.Visible = True
            lblPreparedName.Text = _openedNotebook.PreparedNotesFileName
        End If
        opendlg.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    ''' <summary>
    ''' Warns once per form instance about changing the default chat. Indexes 2 and 3 are the values
    ''' the two combos fall back to, and the warning appears only when neither combo holds its
    ''' fallback.
    ''' </summary>
    Private Sub cbVisChat_SelectionChanged(sender As Object, e As EventArgs)
        If Not bDualChatWarning Then
            ' For example, with vision index 2 nothing happens. With vision 1 and monitor 0 the
            ' warning is shown, and Cancel puts vision back to 2.
            If cbVisChat.SelectedIndex <> 2 AndAlso cbMonChat.SelectedIndex <> 3 Then
                If DialogResult.Cancel = DualChatWarning() Then
                    ' The handler is detached while the index is reset so the programmatic change
                    ' does not run this handler again.
                    RemoveHandler cbVisChat.SelectedIndexChanged, AddressOf cbVisChat_SelectionChanged
                    cbVisChat.SelectedIndex = 2
                    AddHandler cbVisChat.SelectedIndexChanged, AddressOf cbVisChat_SelectionChanged
                End If
                bDualChatWarning = True
            End If
        End If
    End Sub

    Private Sub cbMonChat_SelectionChanged(sender As Object, e As EventArgs)
        If Not bDualChatWarning Then
            If cbVisChat.SelectedIndex <> 2 AndAlso cbMonChat.SelectedIndex <> 3 Then
                If DialogResult.Cancel = DualChatWarning() Then
                    RemoveHandler cbMonChat.SelectedIndexChanged, AddressOf cbMonChat_SelectionChanged
                    cbMonChat.SelectedIndex = 3
                    AddHandler cbMonChat.SelectedIndexChanged, AddressOf cbMonChat_SelectionChanged
                End If
                bDualChatWarning = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag before showing the box, so the warning cannot appear a second time even if the
    ''' user cancels.
    ''' </summary>
    Private Function DualChatWarning() As DialogResult
        bDualChatWarning = True
        Return MessageBox.Show(My.Resources.SetDefaultChatNote, My.Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
    End Function

    Private Sub mnuChangePassword_Click(sender As Object, e As EventArgs) Handles mnuChangePassword.Click
        '*** Change Password
        mdiNORDEDOR.Instance.ChangePassword()
    End Sub

    ''' <summary>
    ''' The alert count limit can only be edited while alerts are on; Apply reads its value whatever
    ''' its enabled state.
    ''' </summary>
    Private Sub cbAlertUser_CheckedChanged(sender As Object, e As CheckBoxChangeEventArgs) Handles cbAlertUser.CheckedChanged
        If cbAlertUser.Checked = True Then
            nudAlertCountLimit.Enabled = True
        Else
            nudAlertCountLimit.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Positions are restored on the main window straight away. The combo is set to the right-hand
    ''' item so that the next Apply also docks right.
    ''' </summary>
    Private Sub btnRestoreControlLocations_Click(sender As Object, e As EventArgs) Handles btnRestoreControlLocations.Click
        mdiNORDEDOR.Instance.RestoreDefaultControlLocations()
        cbDocksite.SelectedItem = cbItemRight

    End Sub

    ''' <summary>
    ''' Keeps a single About window: an existing one is activated rather than a second one opened.
    ''' </summary>
    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        If frmAbout.instance Is Nothing Then
            Dim f As New frmAbout()
            f.Owner = Me
            f.Show()
        Else
            frmAbout.instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Modal, and disposed once closed.
    ''' </summary>
    Private Sub btnSendInfo_Click(sender As Object, e As EventArgs) Handles btnSendInfo.Click
        Dim f As New frmSendDiagnosticInfo()
        f.Owner = Me
        f.ShowDialog()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Signed-on admins get the override dialog. After it closes, the settings are reloaded and the
    ''' button and label text are updated to match.
    ''' </summary>
    Private Sub btnLogging_Click(sender As Object, e As EventArgs) Handles btnLogging.Click
        ' The Enabled and Disabled resource words are swapped inside the existing label text with
        ' Replace, so the label must already contain one of them.
        If (ServerCon.SignedOn) AndAlso (ServerCon.User.nDUserTypeID = DUserType.Admin) Then
            Dim f As New frmLoggingOverride()
            f.ShowDialog()
            f.Dispose()
            Dim settings As NordeDorSettings = NordeDorSettings.Load()
            If Not settings.Logging Then
                btnLogging.Text = My.Resources.Enable
                lblLoggingDetail.Text = lblLoggingDetail.Text.Replace(My.Resources.Enabled, My.Resources.Disabled)
            Else
                btnLogging.Text = My.Resources.Disable
                lblLoggingDetail.Text = lblLoggingDetail.Text.Replace(My.Resources.Disabled, My.Resources.Enabled)
            End If
        Else
            ' Other users can only turn logging on when it is off with a default of 0, or undo an
            ' override of 7 that they set themselves. Any other state shows the not-authorized
            ' message.
            Dim settings As NordeDorSettings = NordeDorSettings.Load()
            ' And evaluates both sides; both are plain settings reads.
            If Not settings.Logging And settings.LoggingDefault = 0 Then
                settings.LoggingOverride = 7
                settings.LoggingOverrideByUser = True
                settings.Save()
            ElseIf settings.LoggingOverride = 7 AndAlso settings.LoggingOverrideByUser Then
                settings.LoggingOverride = -1
                settings.LoggingOverrideByUser = False
                settings.Save()
            Else
                MessageBox.Show(Me, My.Resources.NotAuthorized, My.Resources.NordeDor)
            End If
            ' Reuses the freshly saved settings object, so the text matches the change just made,
            ' or the unchanged state after the refusal message.
            If Not settings.Logging Then
                btnLogging.Text = My.Resources.Enable
                lblLoggingDetail.Text = lblLoggingDetail.Text.Replace(My.Resources.Enabled, My.Resources.Disabled)
            Else
                btnLogging.Text = My.Resources.Disable
                lblLoggingDetail.Text = lblLoggingDetail.Text.Replace(My.Resources.Disabled, My.Resources.Enabled)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The chosen size is read from a shared field on frmDiskCache after the dialog has been
    ''' disposed. A value of -1 means there is nothing to apply.
    ''' </summary>
    Private Sub btnModify_Click(sender As Object, e As EventArgs) Handles btnModify.Click
        Dim f As New frmDiskCache()
        Dim result As DialogResult

        f.Owner = Me
        result = f.ShowDialog()
        f.Dispose()

        ' The new audio cache size is saved only if the whole settings object still passes
        ' Valid().
        If result = Windows.Forms.DialogResult.OK And Not frmDiskCache.diskCacheSize = -1 Then
            ServerCon.Settings.AudioCacheSize = frmDiskCache.diskCacheSize
            If ServerCon.Settings.Valid() Then
                ServerCon.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single instance owned by the main window rather than by this dialog, so it can stay open
    ''' after the options form closes.
    ''' </summary>
    Private Sub btnViewMoTD_Click(sender As Object, e As EventArgs) Handles btnViewMoTD.Click
        If frmMOD.Instance Is Nothing Then
            Dim f As New frmMOD()
            f.Owner = mdiNORDEDOR.Instance
            f.Show()
            f.Focus()
        Else
            frmMOD.Instance.Owner = mdiNORDEDOR.Instance
            frmMOD.Instance.Show()
            frmMOD.Instance.Focus()
        End If
    End Sub

    Private Sub btnCustomize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCustomize.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.Customize)
    End Sub

    Private Sub btnTools_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTools.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.Tools)
    End Sub

    Private Sub btnResources_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResources.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.Resources)
    End Sub

    Private Sub bCommSettings_Click(ByVal sender As Object, _
                                       ByVal e As EventArgs) Handles bCommSettings.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.ComSettings)
    End Sub

    Private Sub btnPopular_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPopular.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.Popular)
    End Sub

    Private Sub btnSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSession.Click
        ShowOptionPanel(frmNordeDorOptions.ShowPanel.Session)
    End Sub
    ''' <summary>
    ''' Every navigation button is unchecked and all six panels are disabled, then only the
    ''' requested panel is enabled, brought to the front and has its button checked.
    ''' </summary>
    Private Sub ShowOptionPanel(ByVal thePanel As ShowPanel)
        Dim ButItem As ButtonItem

        For Each ButItem In ipOptionsButtons.Items
            ButItem.Checked = False
        Next

        ' Disabling the hidden panels keeps their controls out of the tab order and focus.
        ipToolOptions.Enabled = False
        ipPopular.Enabled = False
        ipCommSettings.Enabled = False
        ipSession.Enabled = False
        ipResources.Enabled = False
        ipCustomize.Enabled = False

        Select Case thePanel
            Case frmNordeDorOptions.ShowPanel.ComSettings

                ipCommSettings.BringToFront()

                Dim CommSettingsLocked As Boolean = NordeDorSettings.CommLocked
                Dim CommSettingsTampered As Boolean = NordeDorSettings.CommTampered

                ipCommSettings.Enabled = True

                ' The communication panel is read-only while signed on or when settings are
                ' locked. Only Test can stay enabled, and only when signed off with locked
                ' settings.
                If ServerCon.SignedOn OrElse CommSettingsLocked Then
                    cbSSL.Enabled = False
                    cbUseProxy.Enabled = False

                    ' Only the panel's direct child controls are visited by this loop; SSL and
                    ' proxy are disabled explicitly above.
                    For Each c As Control In ipCommSettings.Controls
                        If c.Name <> btnTest.Name Then
                            c.Enabled = False
                        Else
                            ' only enabled if we are not signed on
                            c.Enabled = (Not ServerCon.SignedOn)
                        End If
                    Next

                    ' A tampered lock shows its own header and takes priority over the plain lock
                    ' message. Both are shown in red.
                    If CommSettingsLocked Then
                        If CommSettingsTampered Then
                            lblCommSettingsHeader.Text = My.Resources.ComTamperHeader
                        Else
                            lblCommSettingsHeader.Text = My.Resources.ComLockHeader
                        End If
                        lblCommSettingsHeader.Visible = True
                        lblCommSettingsHeader.ForeColor = Color.Red
                    Else
                        lblCommSettingsHeader.Text = My.Resources.NordeDorCommunicationSettings
                        lblCommSettingsHeader.ForeColor = Color.Black
                    End If
                End If


                bCommSettings.Checked = True

            Case frmNordeDorOptions.ShowPanel.Customize

                ipCustomize.BringToFront()
                ipCustomize.Enabled = True
                btnCustomize.Checked = True

            Case frmNordeDorOptions.ShowPanel.Popular

                ipPopular.BringToFront()
                ipPopular.Enabled = True
                btnPopular.Checked = True

            Case frmNordeDorOptions.ShowPanel.Resources

                ipResources.BringToFront()
                ipResources.Enabled = True
                btnResources.Checked = True

            Case frmNordeDorOptions.ShowPanel.Session

                ipSession.BringToFront()
                ipSession.Enabled = True
                btnSession.Checked = True

            Case frmNordeDorOptions.ShowPanel.Tools

                ipToolOptions.BringToFront()
                ipToolOptions.Enabled = True
                btnTools.Checked = True

        End Select
    End Sub


End Class

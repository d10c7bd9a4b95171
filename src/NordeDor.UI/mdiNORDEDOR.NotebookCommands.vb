' Routes ribbon, menu and quick access toolbar commands of the MDI parent form either to the
' active child window or to the shared frmMonitor2 instance, and carries out notebook actions such
' as append, new, open, save, print and close. Most handlers first call UpdatePreviewAnimation.
' They then either pass the clicked item's GlobalName to doExecuteCommand as a command string, or
' call frmMonitor2.Instance directly after checking that it is not Nothing. Notebook actions
' commit pending inbox edits on the active frmDocument before showing dialogs, saving or closing,
' so that text being typed reaches the notebook first. Toolbar helpers record and restore
' DotNetBar bar visibility by bar name.
#Region "Imports statements"

Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.SessionDataInfo
Imports NordeDor.ElviLio.Commands
Imports System.ComponentModel
Imports NordeDor.ElviLio.Dialogs
Imports NordeDor.TeacherApplication.Windows
Imports System.Windows.Threading
Imports NordeDor.TeacherApplication.Widgets
Imports NordeDor.Common
Imports Microsoft.Win32
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls.BaseBox
Imports NordeDor.TeacherApplication.DisplayWindow
Imports NordeDor.TeacherApplication.Windows.MonitorStream

#End Region

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Private Variables"

#End Region

#Region "Events"


    ''' <summary>
    ''' iterates through controls names and calls execute command
    ''' </summary>
    ''' <param name="cmdName"></param>
    ''' <remarks></remarks>
    Private Sub doExecuteCommand(ByVal cmdName As String)

        ' Picks the target by the runtime type of the active MDI child. If no child is active, or
        ' the child matches none of the branches, the command string is dropped without any
        ' message.
        UpdatePreviewAnimation()
        Dim fdActive As Form = Me.ActiveMdiChild
        If fdActive IsNot Nothing Then
            ' The monitor form's ExecuteCommand takes a button argument, and this path always
            ' passes Nothing for it.
            Dim btnControl As DevComponents.DotNetBar.ButtonItem = Nothing

            ' frmDocument and frmMyNordeDor receive only the command name, while frmMonitor2 also
            ' receives the button argument.
            If TypeOf fdActive Is frmDocument Then
                CType(fdActive, frmDocument).ExecuteCommand(cmdName)
            ElseIf TypeOf fdActive Is frmMonitor2 Then
                CType(fdActive, frmMonitor2).ExecuteCommand(cmdName, btnControl)
            ElseIf TypeOf fdActive Is frmMonitor2 Then
                CType(fdActive, frmMonitor2).ExecuteCommand(cmdName, btnControl)
            ElseIf TypeOf fdActive Is frmMyNordeDor Then
                CType(fdActive, frmMyNordeDor).ExecuteCommand(cmdName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Executes the plain text form Clear Panel command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuClearPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearPanelHistory.Click, mnuClearPanel.Click, mnuDeletePanel.Click, mnuSelectPanel.Click, mnuStartSessionUsingActive.Click, mnuStartSessionUsingActiveHome.Click, mnuUseActiveAsPrepared.Click, bRefresh.Click, bOutdent.Click, bNumberedList.Click, bBold.Click, bItalic.Click, bUnderline.Click, bLine1.Click, bLine15.Click, bLine2.Click, bIndent.Click
        ' The item's GlobalName serves as the command string, so one handler covers all these
        ' items. Any items that share a GlobalName, such as a copy placed on the quick access
        ' toolbar, issue the same command. The cast requires the sender to be a DotNetBar
        ' BaseItem.
        doExecuteCommand(CType(sender, DevComponents.DotNetBar.BaseItem).GlobalName)
    End Sub

    ''' <summary>
    ''' Changes the font size of the TextBox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bFontSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFontSize.Click

        ' The dontFireComboClick flag lets other code change the combo selection without issuing a
        ' font size command.
        If dontFireComboClick Then Return

        UpdatePreviewAnimation()
        Dim ci As DevComponents.DotNetBar.ComboBoxItem = CType(sender, DevComponents.DotNetBar.ComboBoxItem)
        Try
            ' Syncing happens only when the clicked combo's owner type name contains "QatToolbar".
            ' Every combo with the same GlobalName and type in the ribbon strip is then set to the
            ' same selection.
            If ci.GetOwner.GetType.ToString().Contains("QatToolbar") Then
                Dim index As Integer = ci.SelectedIndex
                Dim itemList As ArrayList = RibbonControl1.RibbonStrip.GetItems(bFontSize.GlobalName, bFontSize.GetType, True)
                For Each comboItem As DevComponents.DotNetBar.ComboBoxItem In itemList
                    ' The handler is detached while SelectedIndex is set, so that a Click raised
                    ' by the change cannot re-enter this method once per copy. It is attached
                    ' again right after the change.
                    RemoveHandler comboItem.Click, AddressOf bFontSize_Click
                    comboItem.SelectedIndex = index
                    ' Because ci is the sender, this writes the same index as the line above.
                    comboItem.SelectedIndex = CType(sender, DevComponents.DotNetBar.ComboBoxItem).SelectedIndex
                    AddHandler comboItem.Click, AddressOf bFontSize_Click
                Next
            End If
        Catch ex As Exception
            ' A failure while syncing the copies is only logged, and the font size command below
            ' still runs.
            Log.WriteException(ex)
        End Try


        ' The command runs for every click that passes the flag check, whether or not the item
        ' came from the quick access toolbar.
        doExecuteCommand(ci.GlobalName)

    End Sub

    ''' <summary>
    ''' Changes the font family of the TextBox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bFontFamily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFontFamily.Click
        ' This follows the same steps as bFontSize_Click, using bFontFamily's GlobalName and its
        ' own handler for the detach and reattach.
        If dontFireComboClick Then Return

        UpdatePreviewAnimation()
        Dim ci As DevComponents.DotNetBar.ComboBoxItem = CType(sender, DevComponents.DotNetBar.ComboBoxItem)
        Try
            If ci.GetOwner.GetType.ToString().Contains("QatToolbar") Then
                Dim index As Integer = ci.SelectedIndex
                Dim itemList As ArrayList = RibbonControl1.RibbonStrip.GetItems(bFontFamily.GlobalName, bFontFamily.GetType, True)
                For Each comboItem As DevComponents.DotNetBar.ComboBoxItem In itemList
                    RemoveHandler comboItem.Click, AddressOf bFontFamily_Click
                    comboItem.SelectedIndex = index
                    comboItem.SelectedIndex = CType(sender, DevComponents.DotNetBar.ComboBoxItem).SelectedIndex
                    AddHandler comboItem.Click, AddressOf bFontFamily_Click
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' The font family command runs after syncing, even when syncing threw and was logged.
        doExecuteCommand(ci.GlobalName)

    End Sub


    ''' <summary>
    ''' embed web page event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuEmbeddedWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEmbeddedWebPage.Click
        EmbedNew()
    End Sub

    ''' <summary>
    ''' More Attention link Event Handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bMoreAttention_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bApplyAttention.Click, bFreeAttention.Click, bMoreAttention.Click, bApplyAttentionHome.Click, bFreeAttentionHome.Click, bMoreAttentionHome.Click
        UpdatePreviewAnimation()
        Dim btnSender As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

        ' Only the three literal GlobalNames are forwarded to the monitor. A Home item reaches the
        ' monitor only if its GlobalName equals one of them; otherwise the click does nothing
        ' here.
        Select Case btnSender.GlobalName
            Case "bMoreAttention", "bFreeAttention", "bApplyAttention"
                If frmMonitor2.Instance IsNot Nothing Then
                    frmMonitor2.Instance.ExecuteCommand(btnSender.GlobalName, Nothing)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Chooses between three actions by GlobalName: open the monitor's full app blocking command,
    ''' apply an allow all plan, or toggle the blocking entry stored in the button's Tag. Each
    ''' action requires a live frmMonitor2.Instance.
    ''' </summary>
    Public Sub appBlockPlan_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bFreeAppBlock.Click, bMoreAppBlock.Click, bFreeAppBlockHome.Click
        UpdatePreviewAnimation()
        Dim btnSender As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

        If btnSender.GlobalName = "bMoreAppBlock" Then
            If frmMonitor2.Instance IsNot Nothing Then
                frmMonitor2.Instance.ExecuteCommand(btnSender.GlobalName, Nothing)
            End If
        ElseIf btnSender.GlobalName = bFreeAppBlock.GlobalName Then
            If frmMonitor2.Instance IsNot Nothing Then

                ' Builds a read-only plan whose name is the AllowAll resource text with an
                ' asterisk in front. The plan is applied directly instead of being chosen from a
                ' list.
                Dim plan As New ProgramBlockPolicy
                plan.policyName = String.Format("*{0}", My.Resources.AllowAll)
                plan.ReadOnly = True
                frmMonitor2.Instance.ExecuteAppBlockingPlan(plan)
            End If
        Else
            If frmMonitor2.Instance IsNot Nothing Then
                ' The Tag is passed unchanged, so its content must be whatever ToggleBlocking
                ' expects.
                frmMonitor2.Instance.ToggleBlocking(btnSender.Tag, Nothing)

            End If
        End If
    End Sub

    ''' <summary>
    ''' A sender whose GlobalName matches btnMoreOpenApp opens the monitor's command. Any other
    ''' sender must carry an ApplicationInfo in its Tag; otherwise the cast throws, and the
    ''' exception is caught and logged.
    ''' </summary>
    Public Sub btnMoreOpenApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreOpenApp.Click
        Try
            Dim btnSender As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

            If btnSender.GlobalName = btnMoreOpenApp.GlobalName Then
                If frmMonitor2.Instance IsNot Nothing Then
                    frmMonitor2.Instance.ExecuteCommand(btnSender.GlobalName, Nothing)
                End If
            Else
                If frmMonitor2.Instance IsNot Nothing Then
                    frmMonitor2.Instance.doOpenApplication(CType(btnSender.Tag, ApplicationInfo), Nothing)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors btnMoreOpenApp_Click for closing. The Else branch casts the Tag to ApplicationInfo
    ''' and passes False as the second argument of doCloseApplication.
    ''' </summary>
    Public Sub btnMoreCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreCloseApp.Click
        Try

            Dim btnSender As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

            If btnSender.GlobalName = btnMoreCloseApp.GlobalName Then
                If frmMonitor2.Instance IsNot Nothing Then
                    frmMonitor2.Instance.ExecuteCommand(btnSender.GlobalName, Nothing)
                End If
            Else
                If frmMonitor2.Instance IsNot Nothing Then
                    frmMonitor2.Instance.doCloseApplication(CType(btnSender.Tag, ApplicationInfo), False)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' More Free URL whitelist Link Event Handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub bMoreURLWhitelist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFreeURLWhitelist.Click, bMoreURLWhitelist.Click
        ' Same three-way split as appBlockPlan_click, applied to URL whitelisting: open the full
        ' command, apply an allow all whitelist, or toggle the entry stored in the button's Tag.
        UpdatePreviewAnimation()
        Dim btnSender As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

        If btnSender.GlobalName = "bMoreURLWhitelist" Then

            If frmMonitor2.Instance IsNot Nothing Then
                frmMonitor2.Instance.ExecuteCommand(btnSender.GlobalName, Nothing)
            End If
        ElseIf btnSender.GlobalName = bFreeURLWhitelist.GlobalName Then
            If frmMonitor2.Instance IsNot Nothing Then

                Dim plan As New Common.UrlWhitelistPolicy
                ' A ProgramBlockPolicy with default values is created and passed alongside the
                ' whitelist plan, because ExecuteURLFilteringPlan takes both.
                Dim appblock As New Common.ProgramBlockPolicy
                plan.policyName = String.Format("*{0}", My.Resources.AllowAll)
                plan.ReadOnly = True

                frmMonitor2.Instance.ExecuteURLFilteringPlan(plan, appblock)
            End If
        Else
            If frmMonitor2.Instance IsNot Nothing Then
                frmMonitor2.Instance.ToggleURLFiltering(btnSender.Tag, Nothing)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the rich text tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bRichText_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles bRichText.Click, bRichTextHome.Click, bRichTextAuthoring.Click
        SelectRichTextTool()
    End Sub

    Private Sub bStdBullet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStdBullet.Click
        ' Sends the bullet item's GlobalName through the same command path as the formatting
        ' buttons.
        doExecuteCommand(CType(sender, DevComponents.DotNetBar.BaseItem).GlobalName)

    End Sub


    ''' <summary>
    ''' Show Moderated Objects
    ''' </summary>
    ''' <param name="sender">mnuViewModObjs</param>
    ''' <param name="e">Item Click</param>
    ''' <remarks>This is in a ribbon</remarks>
    Private Sub mnuViewModObjs_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewModObjs.Click
        ViewModObjs()
    End Sub

    ''' <summary>
    ''' Show Participant Objects
    ''' </summary>
    ''' <param name="sender">mnuViewPartObjs</param>
    ''' <param name="e">Item Click</param>
    ''' <remarks>This is in a ribbon</remarks>
    Private Sub mnuViewPartObjs_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewPartObjs.Click
        ViewPartObjs()
    End Sub

    ''' <summary>
    ''' Show Background Objects
    ''' </summary>
    ''' <param name="sender">mnuViewBackObjs</param>
    ''' <param name="e">Item Click</param>
    ''' <remarks>This is in a ribbon</remarks>
    Private Sub mnuViewBackObjs_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewBackObjs.Click
        ViewBackObjs()
    End Sub

    ''' <summary>
    ''' Appends pages from another notebook file to the active notebook. The CType cast requires the
    ''' active MDI child to be a frmDocument.
    ''' </summary>
    Private Sub AppendNotebook()
        UpdatePreviewAnimation()
        Cursor.Current = Cursors.WaitCursor
        Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
        'commit changes
        If activeDoc.Inboxes.localTool.activeText Or activeDoc.Inboxes.localTool.activeRichText Then
            ' Inbox changes are committed only when a text or rich text tool is active, so that
            ' pending typed text is part of the notebook before pages are added.
            activeDoc.CommitInboxChanges()
        End If

        Dim dlgRes As DialogResult = Nothing

        'open save dialog
        Dim frmIO As New NordeDor.UI.frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
        dlgRes = frmIO.ShowDialog()
        ' The wait cursor is set again after the modal dialog returns, because a Cursor.Current
        ' value does not persist through the dialog's message loop.
        Cursor.Current = Cursors.WaitCursor

        ' Nothing is appended unless the user confirmed the dialog and it actually loaded a
        ' notebook.
        If (dlgRes = Windows.Forms.DialogResult.OK And frmIO.OpenedNotebook IsNot Nothing) Then

            Dim carrystring As String = String.Empty

            ' The message inserted into the warning depends on whether the active notebook itself
            ' has audio.
            If (activeDoc.Inboxes.dScroll.Book.HasAudio) Then
                carrystring = My.Resources.welleto.OnlyActiveNotebookRetainAudio
            Else
                carrystring = My.Resources.welleto.ActiveNotebookNoAudio
            End If

            If (frmIO.OpenedNotebook.HasAudio) Then
                ' If the incoming notebook has audio, the user must answer Yes, and No is the
                ' default button. On No, the method returns without appending anything.
                If Not MessageBox.Show(Me, String.Format(My.Resources.welleto.UnableToAppendAudio, carrystring), _
                                       My.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                Else
                    ' The incoming notebook's audio is cleared before its pages are taken, so the
                    ' appended pages carry no audio.
                    frmIO.OpenedNotebook.ClearAudio()
                End If

            End If

            Dim pages As List(Of Page) = frmIO.OpenedNotebook.GetPages()
            ' The pages go to the document identified by the active form's Tag.
            frmBasicPartPanelManagement.append(pages, activeDoc.Tag, True, True, False)
        End If
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Creates a new notebook window titled from the format resource and DocIndex, and returns it
    ''' to the caller.
    ''' </summary>
    Public Function NewNotebook() As frmDocument
        UpdatePreviewAnimation()
        Cursor.Current = Cursors.WaitCursor

        Dim ndfNew As frmDocument
        If ServerCon.SignedOn Then
            ' When signed on, the server user's type ID is converted to the client user type. When
            ' signed off, Teacher is used.
            ndfNew = New frmDocument(String.Format(My.Resources.eldemex.NotebookWithFormat, DocIndex), [Guid].Empty, String.Empty, ElviLio.Enums.Convert.toCUserType(CType(ServerCon.User.nDUserTypeID, DUserType)), False)
        Else
            ndfNew = New frmDocument(String.Format(My.Resources.eldemex.NotebookWithFormat, DocIndex), [Guid].Empty, String.Empty, CUserType.Teacher, False)
        End If

        ' Reactivates the main form after the child is created, and redraws the projector view
        ' when projector mode is on.
        Me.Activate()
        Cursor.Current = Cursors.Default
        If (isProjectorMode) Then
            frmProjectorMode.Instance.redraw()
        End If
        Return ndfNew
    End Function

    ''' <summary>
    ''' Commits any active text or rich text edit before closing, so that pending text is not lost.
    ''' The active child must be a frmDocument.
    ''' </summary>
    Private Sub CloseNotebook()
        UpdatePreviewAnimation()
        Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
        'commit changes
        If activeDoc.Inboxes.localTool.activeText Or activeDoc.Inboxes.localTool.activeRichText Then
            activeDoc.CommitInboxChanges()
        End If

        activeDoc.Close()

    End Sub

    ''' <summary>
    ''' Unlike AppendNotebook and CloseNotebook, this commits inbox changes whether or not a text
    ''' tool is active.
    ''' </summary>
    Private Sub PrintNotebook()
        UpdatePreviewAnimation()
        Dim activeDoc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
        'commit changes
        activeDoc.CommitInboxChanges()


        ' frmPrint.instance acts as a single-window guard. If a print window already exists, it is
        ' brought forward instead of a second one being opened.
        If frmPrint.instance Is Nothing Then
            Dim printForm As New frmPrint
            printForm.Owner = Me

            Try
                printForm.ShowDialog()
            Catch ex As Exception
                Log.WriteException(ex)
                ' If the print dialog throws, the exception is logged and the user is told the
                ' operation was cancelled.
                MessageBox.Show(My.Resources.welleto.OperationCancelled)
            End Try

        Else
            frmPrint.instance.Activate()

        End If

    End Sub

    Private Sub SaveNotebookAs()
        Try
            UpdatePreviewAnimation()
            ' CType throws when the active child is not a frmDocument. The surrounding Try logs
            ' that exception, and a missing active child is simply skipped.
            Dim fdActive As frmDocument = CType(Me.ActiveMdiChild, frmDocument)

            If fdActive IsNot Nothing Then
                ' UpdateCanChangeUserType runs only after SaveAs reports success, so the menu
                ' state follows the newly saved copy.
                If fdActive.SaveAs() Then
                    'a save of a new copy was successful reset menu stuff
                    UpdateCanChangeUserType(fdActive)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a ForceSave command addressed to the Participant user type over the current session.
    ''' The sender ID comes from ServerCon.User, so a signed-on user is required.
    ''' </summary>
    Private Sub ForceParticipantSave()
        UpdatePreviewAnimation()
        Dim fsc As New ForceSave()
        Dim args As New SessionDataArgs()
        args.ToUserType = CUserType.Participant
        Dim sdi As New SessionDataInfo(ServerCon.User.strUserID, fsc, args)
        ServerCon.SessionX.Transmit(sdi)
    End Sub

    ''' <summary>
    ''' Save the current document selected
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveNotebook()

        Try
            UpdatePreviewAnimation()

            ' TryCast is used so that a non-notebook active child produces a logged error instead
            ' of an exception.
            Dim fdActive As frmDocument = TryCast(Me.ActiveMdiChild, frmDocument)

            If fdActive IsNot Nothing Then
                ' UpdateCanChangeUserType runs only when Save returns True.
                If fdActive.Save() Then
                    'A save was performed that could represent a user type change, update the menu
                    UpdateCanChangeUserType(fdActive)
                End If
            Else
                Log.WriteError("Attempted to save when activemdichild was not notebook")
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Public Sub OpenNotebook()
        UpdatePreviewAnimation()
        Cursor.Current = Cursors.WaitCursor
        ' Commits inbox changes only when the active child is a notebook. Other child windows are
        ' left untouched.
        If Me.ActiveMdiChild IsNot Nothing AndAlso TypeOf Me.ActiveMdiChild Is frmDocument Then
            CType(Me.ActiveMdiChild, frmDocument).CommitInboxChanges()
        End If

        Dim frmIO As New NordeDor.UI.frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
        Dim dlgRes As DialogResult = frmIO.ShowDialog()
        Cursor.Current = Cursors.WaitCursor
        If dlgRes = Windows.Forms.DialogResult.OK Then
            ' Creates the new document window from the notebook, full path, class ID and class
            ' name that the dialog returned.
            CreateNordeDorDocument(frmIO.OpenedNotebook, frmIO.FullNameAndPath, frmIO.ClassID, frmIO.ClassName)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' When signed off, opens the start page, or brings the existing frmMyNordeDor forward if it is
    ''' already open. When a frmMOD instance exists, it is brought forward in either case.
    ''' </summary>
    Private Sub SignOn()
        UpdatePreviewAnimation()
        If (Not ServerCon.SignedOn) Then
            If frmMyNordeDor.Instance Is Nothing Then
                StartPage()
            Else
                frmMyNordeDor.Instance.Activate()
            End If
        End If

        If frmMOD.Instance IsNot Nothing Then
            frmMOD.Instance.Activate()
        End If

    End Sub

    ''' <summary>
    ''' Two paths: during a session, the chosen notebook becomes the prepared notes for that
    ''' session; outside a session, it is used to start a new session.
    ''' </summary>
    Private Sub OpenPreparedNotes()
        UpdatePreviewAnimation()
        Me.Cursor = Cursors.WaitCursor
        Dim preparedNotebook As NoteBook
        Dim dlgRes As DialogResult
        If ServerCon.InSession Then
            'if an active session then create prepare note dialog
            Dim frmIO As frmSave = New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
            frmIO.Owner = Me.Parent
            frmIO.Text = My.Resources.SelectPreparedNotes
            Dim ownerTemp As Form = Me.Parent
            ' Me.Owner is cleared while the dialog is open and afterwards set to Me.Parent, the
            ' same form the dialog is owned by.
            Me.Owner = Nothing
            dlgRes = frmIO.ShowDialog()
            Me.Owner = ownerTemp

            If dlgRes = Windows.Forms.DialogResult.OK Then
                nbPreparedNotes = frmIO.OpenedNotebook

                ' The prepared notes index is reset before the film strip is filled with the newly
                ' opened notebook.
                ResetPreparedNotesIndex()

                PreparedFilmStripFill.SetPreparedNotes(frmIO.OpenedNotebook)
            End If

            Me.Cursor = Cursors.Default
        Else

            'if not in session the open load prepare notes dialog
            Dim frmIO As frmSave = New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
            frmIO.Owner = Me.Parent
            frmIO.Text = My.Resources.SelectPreparedNotes
            Dim ownerTemp As Form = Me.Parent
            Me.Owner = Nothing
            dlgRes = frmIO.ShowDialog()
            Me.Owner = ownerTemp
            If dlgRes = Windows.Forms.DialogResult.OK Then
                preparedNotebook = frmIO.OpenedNotebook
            Else
                ' On cancel, the cursor is restored and no session dialog is shown.
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' ServerCon.Srv.bMonitor decides which session start form is used. Both forms take the
            ' notebook, its prepared notes file name and the StartSession caption.
            If ServerCon.Srv.bMonitor Then
                Dim frmCreateSession As New frmVisionMonitorStart2(preparedNotebook, preparedNotebook.PreparedNotesFileName, My.Resources.StartSession, False)
                ' RetCode is read right after construction, before the form is shown. Code 0 shows
                ' the form modally, 900000102 goes to ForcedOffline with that code, and any other
                ' code shows the text from Errors.getMessage.
                If frmCreateSession.RetCode = 0 Then
                    frmCreateSession.ShowDialog(Me)
                ElseIf frmCreateSession.RetCode = 900000102 Then
                    ForcedOffline(900000102)
                Else
                    MessageBox.Show(Me, Errors.getMessage(frmCreateSession.RetCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' The form is disposed whichever RetCode branch ran.
                frmCreateSession.Dispose()
            Else
                Dim frmCreateSession As New frmSessionAdvanced2(preparedNotebook, preparedNotebook.PreparedNotesFileName, My.Resources.StartSession, False)
                If frmCreateSession.RetCode = 0 Then
                    frmCreateSession.ShowDialog(Me)
                ElseIf frmCreateSession.RetCode = 900000102 Then
                    ForcedOffline(900000102)
                Else
                    MessageBox.Show(Me, Errors.getMessage(frmCreateSession.RetCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                frmCreateSession.Dispose()

            End If

        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Captures the names of the bars that are visible at call time, so that MakeStoredTBVisible
    ''' can later show them again.
    ''' </summary>
    Private Function StoreVisTBNames() As List(Of String)
        Dim toolbarList As New List(Of String)
        For Each t As DevComponents.DotNetBar.Bar In Me.DotNetBarManager1.Bars
            If t.Visible Then
                toolbarList.Add(t.Name)
            End If
        Next
        Return toolbarList
    End Function


    ''' <summary>
    ''' Captures the names of the bars that are hidden at call time, for use with
    ''' MakeStoredTBNotVisible.
    ''' </summary>
    Private Function StoreNonVisTBNames() As List(Of String)
        Dim toolbarList As New List(Of String)
        For Each t As DevComponents.DotNetBar.Bar In Me.DotNetBarManager1.Bars
            If Not t.Visible Then
                toolbarList.Add(t.Name)
            End If
        Next
        Return toolbarList
    End Function

    Private Sub MakeStoredTBVisible(ByVal al As List(Of String))
        For Each t As DevComponents.DotNetBar.Bar In Me.DotNetBarManager1.Bars
            ' Only bars that are named in the list and currently hidden are changed. Bars not in
            ' the list keep their state.
            If al.Contains(t.Name) And t.Visible = False Then
                t.Visible = True
            End If
        Next
    End Sub

    Private Sub MakeStoredTBNotVisible(ByVal al As List(Of String))
        For Each t As DevComponents.DotNetBar.Bar In Me.DotNetBarManager1.Bars
            If al.Contains(t.Name) And t.Visible Then
                If Not t Is Nothing Then
                    ' A listed visible bar is hidden only if its Tag is the string "UserHidden".
                    ' The Tag is then cleared, so a later call will not hide that bar again unless
                    ' it is marked once more.
                    If TypeOf t.Tag Is String AndAlso t.Tag = "UserHidden" Then
                        t.Visible = False
                        t.Tag = Nothing
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves every open notebook window, starting with the active one. The first failed save stops
    ''' all remaining saves and skips ActiveDocChanged.
    ''' </summary>
    Public Sub SaveAll()
        UpdatePreviewAnimation()
        Cursor.Current = Cursors.WaitCursor
        Dim saveFailed As Boolean

        Dim documentList As New List(Of frmDocument)
        For Each childForm In Me.MdiChildren
            If TypeOf (childForm) Is frmDocument Then
                ' Only frmDocument children are collected, so monitor and start page windows are
                ' never saved here.
                documentList.Add(childForm)
            End If
        Next

        If documentList.Count = 0 Then Exit Sub

        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            Dim notebookForm As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
            ' Example: with notebooks A, B and C open and B active, B is saved first and then A
            ' and C in MdiChildren order. If A fails, C is not saved.
            saveFailed = Not notebookForm.Save()
            If saveFailed Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            ' The active notebook is removed from the list so that the loop below does not save it
            ' a second time.
            documentList.Remove(notebookForm)
        End If

        For Each notebookForm In documentList
            saveFailed = Not notebookForm.Save()
            If saveFailed Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Next
        ' ActiveDocChanged runs only after every notebook saved successfully.
        ActiveDocChanged()
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Start the most current MCR file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartMCR()
        ' Calls the other StartMCR overload with Guid.Empty as its argument.
        StartMCR([Guid].Empty)
    End Sub

#End Region

End Class

' Ribbon event handlers for the main MDI form. They toggle follow-me syncing, apply or clear
' animations on the active document, switch between the session and monitor views, and re-lay out
' ribbon panels when they resize. Most handlers first call UpdatePreviewAnimation, so animation
' preview is off before they act. The follow-me button and its lock are kept consistent with the
' AutoSync commands sent through ServerCon.SessionDoc. Animation changes on the active frmDocument
' are mirrored to frmProjectorMode.Instance when it is open. Two small nested helper classes and
' several delegate types follow the handlers.
Imports System
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Color
Imports System.Threading
Imports System.Windows.Forms

Imports NordeDor.Audio
Imports NordeDor.ElviLio
Imports NordeDor.Demonstration
Imports NordeDor.Common
Imports NordeDor.Communication

Imports DevComponents.DotNetBar

Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.OSCReader
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Enums
Imports NordeDor.Interop

Imports Microsoft.Win32

Imports System.Windows.Media
Imports NordeDor.ElviLio.Utilities
Imports NordeDor.ElviLio.Tracker
Imports System.Configuration
Imports System.Linq
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports IWshRuntimeLibrary
Imports System.Data.OleDb
Imports System.Net.NetworkInformation.NetworkInterface

Imports NordeDor.ZalvaTro

Imports NordeDor.ElviLio.Controls.Inboxes

Imports WPFUtilities
Imports NordeDor.ElviLio.Controls.Buttons.NordeDorButton
Imports NordeDor.ElviLio.Controls.DragNDrop
Imports System.Windows.Media.Animation
Imports NordeDor.Demonstration.CommandQueues
Imports NordeDor.ElviLio.SessionDocSupporting
Imports System.Security.Cryptography

Imports System.Security.Principal

Imports Ink = System.Windows.Ink
Imports System.Windows.Automation

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "ribbon events and methods"

    ''' <summary>
    ''' Shared by two dropdown buttons. On expand it adds the URL whitelist and URL filtering items
    ''' to the button's single ItemContainer the first time. The Contains checks stop later
    ''' expansions from adding them again. If the button does not hold exactly one ItemContainer, it
    ''' logs an error and changes nothing. Collapsing does nothing.
    ''' </summary>
    Private Sub bUrlWhitelist_ExpandChange(sender As Object, e As EventArgs) Handles bUrlWhitelist.ExpandChange, bUrlWhitelistHome.ExpandChange
        ' sender is assigned to a ButtonItem without an explicit cast, so this relies on late
        ' conversion and fails if another control type raises the event.
        Dim parentItem As ButtonItem = sender

        If parentItem.Expanded Then
            'Add the url whitelisting to the Monitor button if it is not already there. If it is, don't do anything.
            Dim childContainer As ItemContainer = Nothing
            If (parentItem.SubItems.Count() = 1 AndAlso TypeOf parentItem.SubItems(0) Is ItemContainer) Then
                childContainer = parentItem.SubItems(0)
            Else
                Log.WriteError(String.Format("Error when clicking on dropdown for Monitor button {0}: expected subitems were not present.", parentItem.Name))
            End If

            If childContainer IsNot Nothing Then
                If Not childContainer.SubItems.Contains(icURLWhitelistSub) Then
                    ' The whitelist item goes in at position 3 so it sits among the existing
                    ' entries, while the filtering item below is appended at the end.
                    childContainer.SubItems.Add(icURLWhitelistSub, 3)
                End If
                If Not childContainer.SubItems.Contains(icURLFiltering) Then
                    childContainer.SubItems.Add(icURLFiltering)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Preview is stopped first. The refresh is then passed to the monitor window by the button's
    ''' GlobalName, and only if that window exists.
    ''' </summary>
    Private Sub bRefreshMonitor_Click(sender As Object, e As EventArgs) Handles bRefreshMonitor.Click
        UpdatePreviewAnimation()
        If frmMonitor2.Instance IsNot Nothing Then
            frmMonitor2.Instance.ExecuteCommand(bRefreshMonitor.GlobalName)
        End If
    End Sub

    ''' <summary>
    ''' Each ribbon panel resize handler re-runs its own layout routine, so controls are rearranged
    ''' for the new width.
    ''' </summary>
    Private Sub rpHome_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpHome.Resize
        RelayoutHome()
    End Sub

    Private Sub rpAuthoring2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpAuthoring2.Resize
        RelayoutAuthoring()
    End Sub

    Private Sub rpView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpView.Resize
        RelayoutView()
    End Sub

    Private Sub rpTextEditing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpTextEditing.Resize
        RelayoutTextEditing()
    End Sub

    Private Sub rpAuthoring1_Resize(sender As Object, e As EventArgs) Handles rpAuthoring1.Resize
        RelayoutInsert()
    End Sub

    Private Sub rpMonitor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpMonitor.Resize
        RelayoutMonitor()
    End Sub

    ''' <summary>
    ''' Only a moderator who is in a session can ask the status window to clear; all other users
    ''' click to no effect.
    ''' </summary>
    Private Sub btnRequestStatus_Click(sender As Object, e As EventArgs) Handles btnRequestStatus.Click, btnRequestStatusHome.Click
        If ServerCon.InSession AndAlso ServerCon.SessionDoc.Moderator Then
            StatusWindow.RequestClear()
        End If

    End Sub

    ''' <summary>
    ''' bPartControl is checked only when the control panel is expanded, control 4 is active, at
    ''' least one status item is selected and GiveControlState is False. For example, 2 items
    ''' selected with GiveControlState True gives unchecked, and 0 selected always gives unchecked.
    ''' </summary>
    Private Sub SetParticipantControlChecked()
        If ExpandableNordeDorControls1.Expanded AndAlso ExpandableNordeDorControls1.ActiveControl = 4 Then

            bPartControl.Checked = If(StatusWindow.SelectedItemsCount > 0, If(StatusWindow.GiveControlState, False, True), False)
        Else
            bPartControl.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates the participant control button whenever the expandable panel switches control,
    ''' because the check depends on which control is active.
    ''' </summary>
    Private Sub ExpandableNordeDorControls1_ActiveControlChanged(ByVal newControl As Common.NordeDorControlType) Handles ExpandableNordeDorControls1.ActiveControlChanged
        SetParticipantControlChecked()
    End Sub

    Private Sub rpVision2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rpVision2.Resize
        RelayoutSession()
    End Sub

    'Change the active mdi to the session window

    Public Sub ActivateSessionDoc()

        ' Only a moderator's existing session document is activated. childDestroyed runs right
        ' after activation, within the same guard.
        If Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator Then
            ServerCon.SessionDoc.Activate()
            childDestroyed()


        End If


    End Sub

    ''' <summary>
    ''' Brings the session document forward and then, for a moderator only, switches the side panel
    ''' to control 4 unless it is already showing.
    ''' </summary>
    Private Sub rtabVision2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtabVision2.Click
        ActivateSessionDoc()
        If Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator Then
            If ExpandableNordeDorControls1.ActiveControl <> 4 Then
                ExpandableNordeDorControls1.ActivateControl(4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only acts when the monitor window exists. It activates that window and switches the panel to
    ''' control 5.
    ''' </summary>
    Private Sub rtabMonitor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtabMonitor.Click
        If Not frmMonitor2.Instance Is Nothing Then
            frmMonitor2.Instance.Activate()
            If Me.ExpandableNordeDorControls1.ActiveControl <> 5 Then
                ExpandableNordeDorControls1.ActivateControl(5)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles follow-me from the button's current Checked state. Unchecked sends AutoSync(True,
    ''' False) and shows the "on" icon. Checked sends AutoSync(False, False) and also clears the
    ''' lock button, so turning follow-me off always releases the lock. Nothing happens without a
    ''' session document. Errors are logged rather than raised.
    ''' </summary>
    Private Sub btnFollowMe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFollowMe.Click
        Dim syncCmd As Commands.AutoSync
        UpdatePreviewAnimation()
        Try
            If Not ServerCon.SessionDoc Is Nothing Then

                'turn on auto broadcast
                If btnFollowMe.Checked = False Then
                    syncCmd = New Commands.AutoSync(True, False)
                    btnFollowMe.Image = My.Resources.followmeon32
                    ' Checked changes only after transmitCmd returns, so an exception here leaves
                    ' the button's checked state as it was.
                    ServerCon.SessionDoc.transmitCmd(syncCmd)
                    btnFollowMe.Checked = True

                    'turn off autobroadcast
                Else
                    syncCmd = New Commands.AutoSync(False, False)
                    btnFollowMe.Image = My.Resources.followme32
                    ServerCon.SessionDoc.transmitCmd(syncCmd)
                    btnFollowMe.Checked = False
                    bFollowMeLock.Checked = False
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the lock. Turning it off sends AutoSync(False, False) and clears both buttons.
    ''' Turning it on sends AutoSync(True, True) and checks both buttons, so locking always switches
    ''' follow-me on as well.
    ''' </summary>
    Private Sub bFollowMeLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bFollowMeLock.Click
        Dim syncCmd As Commands.AutoSync


        If ServerCon.SessionDoc Is Nothing Then Exit Sub

        If bFollowMeLock.Checked Then
            syncCmd = New Commands.AutoSync(False, False)
            ServerCon.SessionDoc.transmitCmd(syncCmd)
            bFollowMeLock.Checked = False
            btnFollowMe.Checked = False
            btnFollowMe.Image = My.Resources.followme32
        Else
            syncCmd = New Commands.AutoSync(True, True)
            ServerCon.SessionDoc.transmitCmd(syncCmd)
            btnFollowMe.Checked = True
            bFollowMeLock.Checked = True
            btnFollowMe.Image = My.Resources.followmelock32

        End If

    End Sub

    ''' <summary>
    ''' Used to send message to monitor window updating it on status of autosync
    ''' </summary>
    ''' <param name="Setting">0 = followMe button not checked, 1 = follow me button checked, 2 = follow me button and lock checked</param>
    ''' <remarks></remarks>
    Friend Sub SendAutoSyncCommand(ByVal Setting As Integer)
        ' The default is an "off" command. A Setting other than 0, 1 or 2 leaves both buttons
        ' untouched but still transmits AutoSync(False, False). The buttons are reached through
        ' Instance rather than Me.
        Dim autoSCmd As Commands.AutoSync = New Commands.AutoSync(False, False)
        ' Setting 0 clears both buttons, 1 checks follow-me only, and 2 checks both and shows the
        ' lock icon. Each sets the AutoSync pair to match the buttons.
        If Setting = 0 Then
            Instance.btnFollowMe.Checked = False
            Instance.bFollowMeLock.Checked = False
            Instance.btnFollowMe.Image = My.Resources.followme32
            autoSCmd = New Commands.AutoSync(False, False)

        ElseIf Setting = 1 Then
            Instance.btnFollowMe.Checked = True
            Instance.bFollowMeLock.Checked = False
            Instance.btnFollowMe.Image = My.Resources.followmeon32
            autoSCmd = New Commands.AutoSync(True, False)

        ElseIf Setting = 2 Then
            Instance.btnFollowMe.Checked = True
            Instance.bFollowMeLock.Checked = True
            Instance.btnFollowMe.Image = My.Resources.followmelock32
            autoSCmd = New Commands.AutoSync(True, True)
        End If

        If autoSCmd IsNot Nothing Then
            ServerCon.SessionDoc.transmitCmd(autoSCmd)
        End If
    End Sub

    ''' <summary>
    ''' Opens the table setup dialog. Only when the user confirms with OK are the dimensions button
    ''' text refreshed and the table tool selected; cancelling leaves the tool unchanged.
    ''' </summary>
    Private Sub btnSetupTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetupTable.Click, btnSetupTableHome.Click
        UpdatePreviewAnimation()

        Dim frmTable As New frmSetTable

        If frmTable.ShowDialog() = DialogResult.OK Then
            SetTableDimensionsButtonText()

            SelectTableTool()

        End If

    End Sub

    ''' <summary>
    ''' Picks the table tool with the dimensions already stored, without showing the setup dialog.
    ''' </summary>
    Private Sub btnTableDimensions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTableDimensions.Click, btnTableDimensionsHome.Click
        SelectTableTool()


    End Sub

    ''' <summary>
    ''' Same guard as ActivateSessionDoc: only a moderator's session document. It also checks the
    ''' session ribbon tab and shows control 4.
    ''' </summary>
    Private Sub btnGoToSessionHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGoToSessionHome.Click
        UpdatePreviewAnimation()
        If Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator Then
            ActivateSessionDoc()
            rtabVision2.Checked = True
            ExpandableNordeDorControls1.ActivateControl(4)
        End If
    End Sub

    ''' <summary>
    ''' Requires sign-on, the server's monitor flag, a nonzero user type ID and an open monitor
    ''' window. It then activates the monitor, checks its tab and shows control 5.
    ''' </summary>
    Private Sub btnGoToMonitorHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGoToMonitorHome.Click
        UpdatePreviewAnimation()
        If ServerCon.SignedOn AndAlso ServerCon.Srv.bMonitor AndAlso ServerCon.User.nDUserTypeID <> 0 AndAlso Not frmMonitor2.Instance Is Nothing Then
            frmMonitor2.Instance.Activate()
            If Not rtabMonitor.Checked Then
                rtabMonitor.Checked = True
            End If

            ExpandableNordeDorControls1.ActivateControl(5)
        End If
    End Sub

    ''' <summary>
    ''' While a polling form is open, a new poll is refused with an error message. Otherwise the
    ''' clicked button's GlobalName is forwarded, so the Home and Monitor copies of the button send
    ''' the same command.
    ''' </summary>
    Private Sub btnPollMonitor_Click(sender As Object, e As EventArgs) Handles btnPollMonitor.Click, btnPollMonitorHome.Click
        If frmPolling.Instance IsNot Nothing Then
            MessageBox.Show(My.Resources.ToSendPoll, My.Resources.SendPoll, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf (frmMonitor2.Instance IsNot Nothing) AndAlso (TypeOf sender Is ButtonItem) Then
            frmMonitor2.Instance.ExecuteCommand(DirectCast(sender, ButtonItem).GlobalName)
        End If
    End Sub

    ''' <summary>
    ''' Despite the name, this runs on dropdown expand. It refreshes the line spacing controls from
    ''' the active document so the menu shows its current state.
    ''' </summary>
    Private Sub bLineSpacing_Click(sender As Object, e As EventArgs) Handles bLineSpacing.ExpandChange
        If (TypeOf Me.ActiveMdiChild Is frmDocument) Then
            DirectCast(Me.ActiveMdiChild, frmDocument).UpdateLineSpacingUI()
        End If


    End Sub

    Private Sub btnAnimationAppearByObject_Click(sender As Object, e As EventArgs) Handles btnAnimationAppearByObject.Click
        SetAppearByObject()

    End Sub

    ''' <summary>
    ''' Applies appear-by-object animation to the current selection. Only the first selected element
    ''' is tested. If it is a rich text box holding private ink, a message is shown and nothing is
    ''' animated. Otherwise the selection is animated, the ribbon buttons are updated and any
    ''' projector view is redrawn.
    ''' </summary>
    Private Sub SetAppearByObject()
        UpdatePreviewAnimation()

        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)
                If TypeOf (.Inboxes.MyInkCanvas.GetSelectedElements()(0)) Is NordeDorRichTextBox AndAlso CType(.Inboxes.MyInkCanvas.GetSelectedElements()(0), NordeDorRichTextBox).getContentsColor = Enums.ContentsColor.PrivateInk Then
                    MessageBox.Show(My.Resources.AnimationsNotAppliedPrivateInk, My.Resources.NordeDor, MessageBoxButtons.OK)
                    Exit Sub
                End If

                .Inboxes.AnimateSelectedElements(Enums.AnimationType.AppearByObject)
                .SetAnimationButtons(Enums.AnimationType.AppearByObject)

                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.redraw()
                End If
            End With

        End If
    End Sub

    Private Sub btnAnimationNone_Click(sender As Object, e As EventArgs) Handles btnAnimationNone.Click
        SetNoAnimation()

    End Sub

    ''' <summary>
    ''' Removes animation from the selection, resets the animation buttons to no type and redraws
    ''' the projector view if it is open. No private ink check is needed here.
    ''' </summary>
    Private Sub SetNoAnimation()
        UpdatePreviewAnimation()

        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)
                .Inboxes.UnAnimateAndUpdateGui()
                .SetAnimationButtons(Nothing)
                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.redraw()
                End If
            End With


        End If
    End Sub

    Private Sub btnAnimateAppearByParagraph_Click(sender As Object, e As EventArgs) Handles btnAnimationAppearByParagraph.Click
        SetAppearByParagraph()



    End Sub

    ''' <summary>
    ''' Same steps as SetAppearByObject, with the paragraph animation type. The same private ink
    ''' test on the first selected element blocks it.
    ''' </summary>
    Private Sub SetAppearByParagraph()
        UpdatePreviewAnimation()

        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)

                If TypeOf (.Inboxes.MyInkCanvas.GetSelectedElements()(0)) Is NordeDorRichTextBox AndAlso CType(.Inboxes.MyInkCanvas.GetSelectedElements()(0), NordeDorRichTextBox).getContentsColor = Enums.ContentsColor.PrivateInk Then
                    MessageBox.Show(My.Resources.AnimationsNotAppliedPrivateInk, My.Resources.NordeDor, MessageBoxButtons.OK)
                    Exit Sub
                End If
                .Inboxes.AnimateSelectedElements(Enums.AnimationType.AppearByParagraph)
                .SetAnimationButtons(Enums.AnimationType.AppearByParagraph)

                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.redraw()
                End If
            End With

        End If
    End Sub

    ''' <summary>
    ''' The timeline (control 6) is shown when the document is not in a session or the user is its
    ''' moderator. A participant in a session gets nothing.
    ''' </summary>
    Private Sub btnShowTimeline_Click(sender As Object, e As EventArgs) Handles btnShowTimeline.Click
        Dim doc As frmDocument = Nothing
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            doc = Me.ActiveMdiChild
            If Not doc.Inboxes.dScroll.InSession OrElse doc.Moderator Then
                If ExpandableNordeDorControls1.ActiveControl <> 6 Then
                    ExpandableNordeDorControls1.ActivateControl(6)
                End If
            End If
        End If

    End Sub

    Private Sub btnAnimationClearAll_Click(sender As Object, e As EventArgs) Handles btnAnimationClearAll.Click
        ClearAllAnimations()
    End Sub

    ''' <summary>
    ''' Clears every animation on the current page after confirmation. A page with AnimationCount 0
    ''' gets an informational message and returns before the question. After the projector redraw,
    ''' the clear and the button reset are run again.
    ''' </summary>
    Private Sub ClearAllAnimations()
        UpdatePreviewAnimation()

        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)
                If .Inboxes.dScroll.CurrentPage.AnimationCount = 0 Then
                    MessageBox.Show(Me, My.Resources.NoAnimationsToClear, My.Resources.NordeDor, MessageBoxButtons.OK)
                    Exit Sub
                End If

                ' Button2 ("No") is the default, so pressing Enter on the dialog does not wipe the
                ' page's animations.
                Dim whoConfirms As DialogResult = MessageBox.Show(Me, My.Resources.ClearPanelConfirmation, My.Resources.NordeDor, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0)
                If whoConfirms = DialogResult.Yes Then
                    .Inboxes.ClearAllAnimations()
                    .SetAnimationButtons(Nothing)

                    If frmProjectorMode.Instance IsNot Nothing Then
                        frmProjectorMode.Instance.redraw()
                    End If


                    .Inboxes.ClearAllAnimations()
                    .SetAnimationButtons(Nothing)
                End If

            End With
        End If

    End Sub

    Private Sub btnAnimationPreviewNext_Click(sender As Object, e As EventArgs) Handles btnAnimationPreviewNext.Click
        PreviewNextAnimationStep()
    End Sub

    ''' <summary>
    ''' Steps preview forward one animation, only outside a session. The projector's Inboxes receive
    ''' the same step so both views stay in step.
    ''' </summary>
    Private Sub PreviewNextAnimationStep()
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)
                If Not .Inboxes.dScroll.InSession Then
                    .Inboxes.InsertAdvanceAnimation()
                    If frmProjectorMode.Instance IsNot Nothing Then
                        frmProjectorMode.Instance.Inboxes.InsertAdvanceAnimation()
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Toggles preview on the document and copies the new value to the projector and the ribbon
    ''' button. The student margin flips its own flag instead of copying. For example, document
    ''' False and margin True become document True and margin False.
    ''' </summary>
    Private Sub btnAnimationPreviewStart_Click(sender As Object, e As EventArgs) Handles btnAnimationPreviewStart.Click
        If TypeOf Me.ActiveMdiChild Is frmDocument Then
            With DirectCast(Me.ActiveMdiChild, frmDocument)
                .Inboxes.PreviewAnimations = Not .Inboxes.PreviewAnimations
                If Instance.StudentMargin IsNot Nothing Then
                    Instance.StudentMargin.PreviewAnimations = Not Instance.StudentMargin.PreviewAnimations
                End If
                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.Inboxes.PreviewAnimations = .Inboxes.PreviewAnimations
                End If
                btnAnimationPreviewStart.Checked = .Inboxes.PreviewAnimations
            End With
        End If
    End Sub

    Private Sub RibbonControl1_SelectedRibbonTabChanged(sender As Object, e As EventArgs) Handles RibbonControl1.SelectedRibbonTabChanged
        UpdatePreviewAnimation()
    End Sub

    ''' <summary>
    ''' Forces animation preview off on the document, the projector and the student margin. Each
    ''' flag is written only when it is True. Nothing is reset unless the active child is a
    ''' document, including the student margin. Exceptions are logged, so callers can run it first
    ''' without their own error handling.
    ''' </summary>
    Friend Sub UpdatePreviewAnimation()
        Try
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                With DirectCast(Me.ActiveMdiChild, frmDocument)
                    If .Inboxes.PreviewAnimations Then
                        .Inboxes.PreviewAnimations = False
                    End If
                    If frmProjectorMode.Instance IsNot Nothing Then
                        If frmProjectorMode.Instance.Inboxes.PreviewAnimations Then
                            frmProjectorMode.Instance.Inboxes.PreviewAnimations = False
                        End If
                    End If
                    If Instance.StudentMargin IsNot Nothing AndAlso Instance.StudentMargin.PreviewAnimations Then
                        Instance.StudentMargin.PreviewAnimations = False
                    End If
                End With
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps every ribbon copy of the poll font size combo on the same index. GlobalItem is
    ''' switched off around each assignment so each copy is set directly. The command is then run
    ''' once by GlobalName while the clicked item is non-global, and its global flag is restored
    ''' afterwards.
    ''' </summary>
    Private Sub bPollFontSize_Click(sender As Object, e As EventArgs) Handles btnPollFontSize.Click
        Dim newItem As ComboBoxItem = sender
        Dim index As Integer = newItem.SelectedIndex
        Dim itemList As ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(btnPollFontSize.GlobalName, btnPollFontSize.GetType, True)
        For Each item As ComboBoxItem In itemList
            item.GlobalItem = False
            item.SelectedIndex = DirectCast(sender, ComboBoxItem).SelectedIndex
            item.GlobalItem = True
        Next

        newItem.GlobalItem = False

        doExecuteCommand(newItem.GlobalName)

        newItem.GlobalItem = True
    End Sub

    ''' <summary>
    ''' Brings the monitor forward if it is not already the active child, expands the side panel and
    ''' shows chat if hidden. A Tag of "att" marks an attention icon, which is replaced with the
    ''' normal icon and cleared.
    ''' </summary>
    Private Sub btnMonitorChat_Click(sender As Object, e As EventArgs) Handles btnMonitorChat.Click
        If Not frmMonitor2.Instance Is mdiNORDEDOR.Instance.ActiveMdiChild Then
            frmMonitor2.Instance.Activate()
        End If

        'activate chat

        If ExpandableNordeDorControls1.Expanded = False Then
            ExpandableNordeDorControls1.Expanded = True
        End If

        If ExpandableNordeDorControls1.ChatVisible = False Then
            ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.Chat)
        End If

        If btnMonitorChat.Tag.Equals("att") Then
            btnMonitorChat.Image = My.Resources.monitorchat32
            btnMonitorChat.Tag = String.Empty
        End If


    End Sub

    ''' <summary>
    ''' Runs auto-save recovery with True, then blanks and hides the recover button so it is only
    ''' offered once.
    ''' </summary>
    Private Sub btnRecoverSub_click(sender As Object, e As EventArgs) Handles btnRecoverSub.Click
        RecoverAutoSaves(True)

        Me.btnRecoverSub.Text = ""
        btnRecoverSub.Visible = False
    End Sub

#End Region

    ''' <summary>
    ''' Pairs a display name with a Guid. ToString returns the name, so a list or combo box showing
    ''' these objects displays the name while the Guid travels with it.
    ''' </summary>
    Public Class comboBI
        Public name As String
        Public data As Guid

        Public Overrides Function ToString() As String
            Return name
        End Function

        Public Sub New(ByVal newname As String, ByVal newdata As Guid)
            name = newname
            data = newdata
        End Sub
    End Class

    ''' <summary>
    ''' Handles a pushed set of panels. obj must be a Commands.AManagement, because CType throws
    ''' otherwise. Each received page is processed into the main form. When GroupNum is above 0,
    ''' pages with a non-empty owner list are relabelled; for example, GroupNum 3 gives Owner and
    ''' OwnerName "Group 3". Pages without owners are logged and keep their owner. The whole
    ''' submission is then recorded and PanelPushed is raised.
    ''' </summary>
    Public Class PushPanelClass
        Public Event PanelPushed()

        Public Sub pushed(ByVal obj As Object)
            Dim groupNumber As Integer
            Dim pg As ElviLio.Controls.Page
            Dim receivedPages As List(Of ElviLio.Controls.Page) = CType(obj, Commands.AManagement).ReceivedPages
            groupNumber = CType(obj, Commands.AManagement).GroupNum
            For Each pg In receivedPages
                ' The page is processed before its owner is rewritten, so ProcessPageFromSession
                ' sees the page's original owner values.
                mdiNORDEDOR.Instance.ProcessPageFromSession(pg)
                If groupNumber > 0 Then
                    If pg.OwnerList IsNot Nothing AndAlso pg.OwnerList.Count > 0 Then
                        pg.Owner = "Group " & CStr(groupNumber)
                        pg.OwnerName = "Group " & CStr(groupNumber)
                    Else
                        Log.WriteError("Error in panel.pushed: ownerlist was null or had no members. For group " & CStr(groupNumber) & ". Not changing ownership to group.")
                    End If
                End If
            Next
            ' The submission is recorded and the event raised only after every page has been
            ' handled, so listeners see the complete set.
            frmBasicPartPanelManagement.AddSubmission(CType(obj, Commands.AManagement))
            RaiseEvent PanelPushed()
        End Sub
    End Class

    ''' <summary>
    ''' Delegate signatures for the form's events: closing session windows, colour changes, HTTP
    ''' results and errors, user name preference, windows needing closing, and work group changes.
    ''' </summary>
    Public Delegate Sub CloseSessionWindowsEventHandler()
    Public Delegate Sub ColorChangedEventHandler(ByVal theColor As System.Drawing.Color)
    Public Delegate Sub ProcessHTTPErrorEvents(ByVal errorCode As Integer, ByVal msg As String)
    Public Delegate Sub ProcessHTTPEvents(ByVal info As ElviLio.SessionDataInfo)
    Public Delegate Sub UserNamePreferenceChangedEventHandler(ByVal useName As Boolean)
    Public Delegate Sub WindowsNeedClosingEventHandler()
    Public Delegate Sub WorkGroupsChangedEventHandler()

End Class

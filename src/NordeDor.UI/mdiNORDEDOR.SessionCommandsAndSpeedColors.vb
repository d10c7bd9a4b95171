' Ribbon command handlers on the main MDI window that open session tools, control follow-along
' synchronization with the moderator, and keep ribbon icons in step with the current pen color and
' panel state. Most tool commands first call UpdatePreviewAnimation, then open a tool window or
' bring its existing one forward; each of those windows is found through its static
' Instance/instance member. Synchronization state lives on ServerCon.SessionX, where bAutoSync is
' derived from bLastPartAutoSync and the requested value. The speed toolbar keeps three
' recent-color slots in speedColors and speedNumbers, where the highest number marks the slot used
' most recently.
Imports NordeDor.ModernUITools
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio
Imports NordeDor.Common
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports System.Threading
Imports Window = System.Windows.Window
Imports NordeDor.ZalvaTro
Imports System.Windows.Interop
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows.Forms.Integration
Imports NordeDor.Audio
Imports NordeDor.Demonstration
Imports System.Security
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports WPFUtilities
Imports WPFInboxes

Imports Timer = System.Timers.Timer
Imports System.Windows.Threading
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm
#Region "Components"

#End Region

    ''' <summary>
    ''' Exits early if a group control window is open. Otherwise, in a session and outside a group,
    ''' it either acts on the participants selected in the expanded participant list or opens the
    ''' participant control window, reusing it when it is already open.
    ''' </summary>
    Private Sub PartControl()
        Me.UpdatePreviewAnimation()


        ' Check to see whether our window has opened a share window
        If frmGroupControl.instance IsNot Nothing Then
            MessageBox.Show(Me, My.Resources.welleto.ShareControlCloseGroups, My.Resources.welleto.ShareControl, MessageBoxButtons.OK)
            Exit Sub
        End If

        If ((InSession) And (inGroup = False)) Then

            ' When the participant list panel is expanded with at least one row selected, the
            ' command acts on those rows through StatusWindow instead of opening a window.
            If ExpandableNordeDorControls1.Expanded AndAlso ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.ParticipantList _
                    AndAlso StatusWindow.SelectedItemsCount > 0 Then
                StatusWindow.ChangeControl()
            Else


                ' Sets the status window's control mode to 2 before the participant control window
                ' is shown.
                StatusWindow.setPartAndGroupControl(2)
                If frmParticapantControl.instance Is Nothing Then
                    Dim partControlForm As New NordeDor.UI.frmParticapantControl()
                    ' Owner makes the tool stay above the main window and close with it.
                    partControlForm.Owner = Me  'make child of parent
                    partControlForm.Show()
                Else
                    frmParticapantControl.instance.Activate()
                End If
            End If
        ElseIf inGroup Then
            ' Being in a group blocks participant control with the same message shown when a group
            ' control window is open.
            MessageBox.Show(Me, My.Resources.welleto.ShareControlCloseGroups, My.Resources.welleto.ShareControl, MessageBoxButtons.OK)
            Exit Sub
        Else
            MessageBox.Show(Me, My.Resources.welleto.NotInASession, My.Resources.Resources.Warning)

        End If


    End Sub
    Private Sub ReturnAnswers()
        Me.UpdatePreviewAnimation()
        ' Casts the active MDI child to frmDocument, so the command expects a notebook document to
        ' be active.
        Dim frmReturnNBsTemp As New NordeDor.UI.frmReturnNBs(CType(Me.ActiveMdiChild, NordeDor.UI.frmDocument))
        ' The dialog is shown only when its constructor reported RetCode 0. It is disposed in both
        ' cases.
        If frmReturnNBsTemp.RetCode = 0 Then
            frmReturnNBsTemp.ShowDialog(Me)
        End If
        frmReturnNBsTemp.Dispose()
    End Sub
    ''' <summary>
    ''' Only moderators can start a demonstration; for others the command does nothing. An existing
    ''' setup window is shown again rather than created anew.
    ''' </summary>
    Private Sub StartDemonstration()
        If ServerCon.SessionDoc.Moderator Then
            If NordeDor.UI.frmDMBasicInit.Instance Is Nothing Then
                Dim demoInitForm As New NordeDor.UI.frmDMBasicInit()
                demoInitForm.Owner = Me  'make child of parent
                demoInitForm.Show()
            Else
                NordeDor.UI.frmDMBasicInit.Instance.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moderators either fetch panels for the selected participants or open the panel management
    ''' window. Participants open the panel submission window instead.
    ''' </summary>
    Private Sub PanelManagement()
        Me.UpdatePreviewAnimation()
        If InSession Then
            If ServerCon.SessionDoc.Moderator Then
                If ExpandableNordeDorControls1.Expanded AndAlso ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.ParticipantList _
                    AndAlso StatusWindow.SelectedItemsCount > 0 Then
                    StatusWindow.RequestGetPanels()
                Else
                    If frmBasicPartPanelManagement.Instance Is Nothing Then
                        ' The new window is also kept in the myFrmBasicpartPanelManagement field,
                        ' so other members of the form can reach it.
                        myFrmBasicpartPanelManagement = New NordeDor.UI.frmBasicPartPanelManagement
                        myFrmBasicpartPanelManagement.Owner = Me  'make child of parent
                        myFrmBasicpartPanelManagement.Show()
                    Else
                        frmBasicPartPanelManagement.Instance.Activate()
                    End If
                End If
            Else
                If frmPanelSubmission.instance Is Nothing Then
                    Dim panelSubmission As New NordeDor.UI.frmPanelSubmission()
                    panelSubmission.Owner = Me  'make child of parent
                    panelSubmission.Show()
                Else
                    frmPanelSubmission.instance.Activate()
                End If
            End If

        Else
            MessageBox.Show(Me, My.Resources.welleto.NotInASession, My.Resources.Resources.ErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' Picks one of three paths: warn while a polling monitor is open, insert an embedded poll into
    ''' a non-session document, or, for a moderator on the session document, open the live polling
    ''' window.
    ''' </summary>
    Private Sub MCAnswers()
        Me.UpdatePreviewAnimation()

        If frmPollingMonitor.Instance IsNot Nothing Then
            MessageBox.Show(My.Resources.welleto.PollParticipantsWarningMonitor, My.Resources.welleto.PollParticipants, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' After the warning, restores a minimized monitor so the user can find the window that
            ' is blocking the command.
            If frmPollingMonitor.Instance.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                frmPollingMonitor.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
        ElseIf Me.ActiveMdiChild IsNot ServerCon.SessionDoc Then
            Dim dlg As New frmInsertPoll()
            dlg.ShowDialog()

            ' The poll is inserted only when the user confirmed with OK and the active child is a
            ' notebook document. The dialog is disposed either way.
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                Dim doc As frmDocument = CType(Me.ActiveMdiChild, frmDocument)
                If dlg.DialogResult = DialogResult.OK Then
                    doc.Inboxes.insertEmbeddedPoll(dlg.PollCreator1.GetPoll, GetPollSize())
                End If
            End If
            dlg.Dispose()
        Else
            If ServerCon.SessionDoc.Moderator Then
                If frmPolling.Instance Is Nothing Then
                    Dim frmMC As New frmPolling
                    frmMC.Owner = Me
                    ' Start is called before Show, so the polling window is initialized before it
                    ' first appears.
                    frmMC.Start()
                    frmMC.Show()
                Else
                    If frmPolling.Instance.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                        frmPolling.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                    frmPolling.Instance.Activate()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the poll font size from the ribbon combo. A selected item "28" returns 28, while no
    ''' selection or a non-numeric item such as "Large" falls through to the default of 22.
    ''' Exceptions are logged and also yield 22.
    ''' </summary>
    Public Function GetPollSize() As Integer
        Try
            Dim i As Integer

            If Not btnPollFontSize.SelectedItem Is Nothing AndAlso Integer.TryParse(btnPollFontSize.SelectedItem.ToString(), i) Then
                Return i
            End If
        Catch e As Exception
            Log.WriteException(e)
        End Try

        Return 22
    End Function

    Private Sub JumpToPanel()
        Me.UpdatePreviewAnimation()
        If frmJump.Instance Is Nothing Then
            ' The jump window is created for the active document and kept to a single instance
            ' through frmJump.Instance.
            Dim dlg As New frmJump(CType(Me.ActiveMdiChild, NordeDor.UI.frmDocument))
            dlg.Owner = Me
            dlg.Show()
        Else
            frmJump.Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Sends a synch command from the teacher to his or her students.  Change past note book panel or note book tab,
    ''' tell students this information.  Any opened tools that are connected should be closed, so as not to obscure
    ''' what the students see.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Synchronize()

        Dim sessDoc As frmDocument = ServerCon.SessionDoc

        If sessDoc IsNot Nothing Then
            Try

                ' ReturnOffsetZero gives the position to synchronize to. A value of -1 raises an
                ' error that the Catch below only logs, so nothing is sent.
                Dim lastSynch As Integer = ServerCon.SessionX.BoardConfig.ReturnOffsetZero
                If lastSynch = -1 Then
                    Throw New Exception(Errors.getMessage(900090000))
                End If

                ' Inbox changes are committed and old tools closed only when the user is not
                ' interacting with the inboxes, so an interaction in progress is not cut off.
                If Not sessDoc.Inboxes.Interacting Then
                    Me.CommitInboxChangesAndCloseOldTools()
                End If
                ' Calls the Integer overload, which does the actual transmission for the offset
                ' found above.
                Me.Synchronize(lastSynch)
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Toggles following along, or streaming, of the teacher.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToggleSynchronization()
        ' Flips the remembered participant preference first, then requests the opposite of the
        ' current state. For example, with both flags False the preference becomes True and
        ' SetSynchronization(True) turns following on. With both True, the preference becomes
        ' False and SetSynchronization(False) turns it off.
        ServerCon.SessionX.bLastPartAutoSync = Not ServerCon.SessionX.bLastPartAutoSync
        Me.SetSynchronization(Not ServerCon.SessionX.bAutoSync)
    End Sub

    ''' <summary>
    ''' Allows you to select whether to follow along the teacher's screen.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetSynchronization(ByVal AutoSync As Boolean)
        Try

            Me.UpdatePreviewAnimation()
            If InSession Then


                ' Following is on if either the request or the remembered preference is True.
                ' While bLastPartAutoSync stays True, a call with False cannot turn following off.
                ServerCon.SessionX.bAutoSync = If(AutoSync OrElse ServerCon.SessionX.bLastPartAutoSync, True, False)


                ' The status text has three states: off, on while locked (MySynchState is
                ' synchLocked), and plain on.
                If ServerCon.SessionX.bAutoSync = False Then
                    sbpAutoSynch.Text = My.Resources.Resources.FollowAlongOff
                ElseIf MySynchState = SynchState.synchLocked Then
                    sbpAutoSynch.Text = My.Resources.eldemex.FollowAlongOnLocked
                Else
                    sbpAutoSynch.Text = My.Resources.Resources.FollowAlongOn
                End If
                bPin.Checked = ServerCon.SessionX.bAutoSync
                ' Uses the generic IIf below, so each call returns an Image of the same type as
                ' its arguments rather than an Object.
                bPin.Image = IIf(ServerCon.SessionX.bAutoSync, My.Resources.Resources.pin32, My.Resources.Resources.pinned32)
                bPin.ImageSmall = IIf(ServerCon.SessionX.bAutoSync, My.Resources.Resources.pin16, My.Resources.Resources.pinned16)
                'Update auto synch on scrollbar

                ServerCon.SessionDoc.d_VerticalScroll.IsAutoSynched = ServerCon.SessionX.bAutoSync
                'Enable or disable Back, Forward, Synch buttons

                Me.SetMenusAndToolbarState()
                'Disable or enable annotations and drawings on student screen

                Dim childForm As Form

                ' Every open notebook document is told of the lock change, not just the active
                ' one, so annotation permissions stay consistent across windows.
                For Each childForm In Me.MdiChildren
                    If TypeOf (childForm) Is frmDocument Then
                        CType(childForm, frmDocument).SynchLockChange()
                    End If
                Next

                'Enable or disable items on the RIBBON for toolbars
                If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
                    CType(Me.ActiveMdiChild, frmDocument).EnableDocumentItems()
                End If

                ' Only participants jump to the moderator's position right away. A moderator, or a
                ' participant reviewing a replay, keeps the current view.
                If ServerCon.SessionX.bAutoSync AndAlso ServerCon.SessionDoc.Moderator = False AndAlso ServerCon.SessionDoc.Inboxes.localTool.activeReplay = False Then
                    '  an automatic synch should be done, within the constraints of if the current doc is the one that the moderator opened and if
                    '  there isn't a replay being reviewed (Don't move along your canvas when you are observing a replay with your audio)

                    Me.Synchronize()

                End If

                ' Update students that synch availability is changing
                ServerCon.SessionDoc.TransmitSynchCmd(True)
            Else
                ' Outside a session the pin button is disabled, so it cannot toggle again until
                ' something else enables it.
                Log.WriteError("Tried to SetSynchronization when not in Session.  Disabling pin.")
                Me.bPin.Enabled = False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Generic, same-named counterpart of VB's IIf. Both arguments are evaluated before the call,
    ''' and the result keeps type T, so no cast is needed at the call sites.
    ''' </summary>
    Public Function IIf(Of T)(ByVal expression As Boolean, ByVal truePart As T, ByVal falsePart As T) As T
        If expression Then
            Return truePart
        Else
            Return falsePart
        End If
    End Function


#Region "Speed Menu"

    ''' <summary>
    ''' This function gets called in mdiNordeDor Form_Activated event.
    ''' This funtion is also called when any new color is selected in setColorButtonInMdiNordeDor() and when 
    ''' the color button dropdown (arrow) panel is clicked 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setSpeedToolbar(ByVal theColor As System.Drawing.Color)
        ' maxValue starts at 0, so if every slot is 0 or below, the new slot number becomes 1.
        Dim maxValue, minValue As Integer
        Dim speedNo As String
        Dim index As Integer = 0
        ' leastValue is read from slot 0 here, before the normalization below changes the numbers.
        Dim leastValue As Integer = speedNumbers(0)

        minValue = 100
        speedNo = "speed"
        ' Finds the smallest usage number across all entries; minValue starts at 100, so only
        ' numbers below 100 can replace it.
        For i As Integer = 0 To speedColors.Count - 1
            ' determine the min value so we can subtract it from the three slots in the toolbar
            If speedNumbers(i) < minValue Then
                minValue = speedNumbers(i)
            End If
        Next
        ' subtract out the minValue from the 3 toolbar slots when the first slot is above 50
        If speedNumbers(0) > 50 Then
            For i As Integer = 0 To 2
                speedNumbers(i) -= minValue
            Next

        End If
        ' Now determine which color is the highest after subtracting out the minValue
        For i As Integer = 0 To speedColors.Count - 1
            If speedNumbers(i) > maxValue Then
                maxValue = speedNumbers(i)
            End If
        Next
        ' If theColor is not displayed in the toolbar then find the least used toolbar slot and replace it with the new color
        If speedColors.Contains(theColor.Name) = False Then
            For i As Integer = 0 To 2
                ' loop through each value to find the slot with the least value
                If speedNumbers(i) < leastValue Then
                    leastValue = speedNumbers(i)
                    index = i
                End If
            Next
            speedColors(index) = theColor.Name
            speedNumbers(index) = maxValue + 1
            ' In VB, + binds tighter than &, so this appends index + 1: index 0 gives "speed1",
            ' matching the 1-based ribbon item names.
            speedNo = speedNo & index + 1
            getColorImage(speedColors(index), speedNo)
        Else
            ' A color already in the toolbar keeps its icon. Only its number rises to max + 1,
            ' which marks it as the most recent and protects it from the next replacement.
            For i As Integer = 0 To speedColors.Count - 1
                ' loop through each value to find the slot holding theColor
                If speedColors(i) = theColor.Name Then
                    index = i
                End If
            Next
            ' if we reach here theColor that was chosen exists in the toolbar so put it in the
            ' last position of the toolbar by giving it the max value
            speedNumbers(index) = maxValue + 1
        End If

    End Sub

    ''' <summary>
    ''' Marks slot n as the most recently used by giving it one more than the current highest
    ''' number. n must be a valid index into speedNumbers.
    ''' </summary>
    Public Sub setSpeedNumber(ByVal n As Integer)
        Dim maxValue As Integer
        For i As Integer = 0 To speedColors.Count - 1
            ' loop through each value to find the slot with the highest value
            If speedNumbers(i) > maxValue Then
                maxValue = speedNumbers(i)
            End If
        Next
        speedNumbers(n) = maxValue + 1
    End Sub

    ''' <summary>
    ''' Maps a System.Drawing color name to its 24-pixel ribbon icon. A custom color whose Name is
    ''' not in this list is logged and shown with the black icon.
    ''' </summary>
    Public Function getColorIconFromColorName(ByVal colorName As String) As Image
        Select Case colorName
            Case "Aqua"
                Return My.Resources.aqua24
            Case "Black"
                Return My.Resources.black24
            Case "Blue"
                Return My.Resources.blue24
            Case "Fuchsia"
                Return My.Resources.fuchsia24
            Case "Gray"
                Return My.Resources.gray24
            Case "Green"
                Return My.Resources.green24
            Case "Lime"
                Return My.Resources.lime24
            Case "Maroon"
                Return My.Resources.maroon24
            Case "Navy"
                Return My.Resources.navy24
            Case "Olive"
                Return My.Resources.olive24
            Case "Purple"
                Return My.Resources.purple24
            Case "Red"
                Return My.Resources.red24
            Case "Silver"
                Return My.Resources.silver24
            Case "Teal"
                Return My.Resources.teal24
            Case "White"
                Return My.Resources.white24
            Case "Yellow"
                Return My.Resources.yellow24
            Case "Gold"
                Return My.Resources.gold24
            Case "Orange"
                Return My.Resources.orange24
            Case "SaddleBrown"
                Return My.Resources.brown24
            Case "SeaGreen"
                Return My.Resources.seagreen24
        End Select
        Log.WriteError("Error in GetColorIconFromColorName: unrecognized color passed to function.")
        Return My.Resources.black24
    End Function
    Public Sub getColorImage(ByVal c As String, ByVal n As String)

        ' Collects every ribbon item with name n and the same type as speed1, so each copy of that
        ' speed button on the ribbon gets the new image.
        Dim list As System.Collections.ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(n, (speed1.GetType), True)
        Dim colorImage As Image = getColorIconFromColorName(c)

        For Each item As DevComponents.DotNetBar.ButtonItem In list
            item.Image = colorImage
        Next
    End Sub
#End Region
#Region "Color Menu"

    ''' <summary>
    ''' Same color-name mapping as the speed icons, but it returns 32-pixel color-and-thickness
    ''' bitmaps. It has the same logged fallback to black.
    ''' </summary>
    Private Function GetColorThicknessIconFromColorName(ByVal colorName As String) As Bitmap
        Select Case colorName
            Case "Aqua"
                Return My.Resources.colorthickness_aqua32
            Case "Black"
                Return My.Resources.colorthickness_black32
            Case "Blue"
                Return My.Resources.colorthickness_blue32
            Case "Fuchsia"
                Return My.Resources.colorthickness_fuchsia32
            Case "Gray"
                Return My.Resources.colorthickness_gray32
            Case "Green"
                Return My.Resources.colorthickness_green32
            Case "Lime"
                Return My.Resources.colorthickness_lime32
            Case "Maroon"
                Return My.Resources.colorthickness_maroon32
            Case "Navy"
                Return My.Resources.colorthickness_navy32png
            Case "Olive"
                Return My.Resources.colorthickness_olive32
            Case "Purple"
                Return My.Resources.colorthickness_purple32
            Case "Red"
                Return My.Resources.colorthickness_red32
            Case "Silver"
                Return My.Resources.colorthickness_silver32
            Case "Teal"
                Return My.Resources.colorthickness_teal32
            Case "White"
                Return My.Resources.colorthickness_white32
            Case "Yellow"
                Return My.Resources.colorthickness_yellow32
            Case "Gold"
                Return My.Resources.colorthickness_gold32
            Case "Orange"
                Return My.Resources.colorthickness_orange32
            Case "SaddleBrown"
                Return My.Resources.colorthickness_brown32
            Case "SeaGreen"
                Return My.Resources.colorthickness_seagreen32
        End Select
        Log.WriteError("Error in GetColorThicknessIconFromColorName: unrecognized color passed to function.")
        Return My.Resources.colorthickness_black32
    End Function

    Friend Sub SetColorButton(ByVal c As System.Drawing.Color)
        For Each button As DevComponents.DotNetBar.ButtonItem In ColorButtons
            ' Checks only the palette button whose Description equals the color name and unchecks
            ' all others.
            button.Checked = (c.Name = button.Description)
        Next

        ' Gathers the color buttons from the boards group and the windows group into one list, so
        ' both are updated together.
        Dim colorInBoardsGroup As System.Collections.ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(bColor.GlobalName, (bColor.GetType), True)
        Dim colorInWindowsGroup As System.Collections.ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(btnColorPoll.GlobalName, (btnColorPoll.GetType), True)

        colorInBoardsGroup.AddRange(colorInWindowsGroup)

        ' Each button's Description holds its current color name. If the first item already shows
        ' this color, the icons are left as they are. This needs at least one item in the list.
        If CType(colorInBoardsGroup(0), DevComponents.DotNetBar.ButtonItem).Description = c.Name Then
            Exit Sub
        End If


        Dim thicknessIcon As Bitmap = GetColorThicknessIconFromColorName(c.Name)

        For Each item As DevComponents.DotNetBar.ButtonItem In colorInBoardsGroup
            item.Image = thicknessIcon
            item.Description = c.Name
        Next


    End Sub
#End Region
#Region "PartPanelManagement Menu"

    ''' <summary>
    ''' Fires when a panel is pushed. The management icon turns active only while the panel
    ''' management window is closed or hidden, since an open window already shows the new panel.
    ''' </summary>
    Private Sub partPanelManagement_iconRed() Handles panel.PanelPushed
        If frmBasicPartPanelManagement.Instance Is Nothing OrElse Not frmBasicPartPanelManagement.Instance.Visible Then
            Dim panelManagementSubMenu As System.Collections.ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(bAnswerManagement.GlobalName, (bAnswerManagement.GetType), True)

            For Each item As DevComponents.DotNetBar.ButtonItem In panelManagementSubMenu
                ' Each item is wrapped separately, so a failure on one ribbon copy is logged and
                ' the rest are still updated.
                Try
                    item.Image = My.Resources.Resources.panelmanagement_active32
                    item.ImageSmall = My.Resources.Resources.panelmanagement_active16
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' Puts the normal panel management icon back on every ribbon copy, clearing the active state
    ''' set by partPanelManagement_iconRed.
    ''' </summary>
    Public Sub partPanelManagement_iconGrey()
        Dim panelManagementSubMenu As System.Collections.ArrayList = Me.RibbonControl1.RibbonStrip.GetItems(bAnswerManagement.GlobalName, (bAnswerManagement.GetType), True)

        For Each item As DevComponents.DotNetBar.ButtonItem In panelManagementSubMenu
            Try
                item.Image = My.Resources.Resources.panelmanagement32
                item.ImageSmall = My.Resources.Resources.panelmanagement16
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Next
    End Sub
#End Region
#Region "Help Menu"
    Private Sub Contents()
        Me.UpdatePreviewAnimation()
        Try
            ' Opens the support page through the shell's default handler. Any failure to launch is
            ' logged instead of shown.
            System.Diagnostics.Process.Start("https://support.vendor.example")
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region
#Region "Other Menu"
    ''' <summary>
    ''' Sends the chat type change to the session first, then applies it to the local chat control.
    ''' The notification helper is queried before UpdateChatType, and when it returns True on
    ''' Windows 8 with the launcher visible, a toast is shown.
    ''' </summary>
    Private Sub ToggleChatSession(ByVal chatType As Integer)
        Dim chat As New ChatTypeUpdate(chatType, False)
        If ServerCon.SessionDoc IsNot Nothing Then
            ServerCon.SessionDoc.transmitCmd(chat)
            If ServerCon.SessionDoc.ChatControl.NotificationStateChangeHelper(chat.ChatType) AndAlso ModernUIManager.IsWin8AndLauncherVisible() Then
                ModernUIManager.sendToast(My.Resources.Resources.ChatEnabled)
            End If
            ServerCon.SessionDoc.ChatControl.UpdateChatType(chat)
        End If

    End Sub

    ''' <summary>
    ''' The parameter has the inverse meaning: passing True disables the relaunch button.
    ''' </summary>
    Private Sub EnableMediaReLaunchButton(ByVal status As Boolean)
        bRelaunchMedia.Enabled = Not status
    End Sub

    Public Sub RelaunchMedia()

        Me.UpdatePreviewAnimation()
        ' Renames the button to the restart text, and the layout calls below make the ribbon
        ' redraw it at its new size.
        bRelaunchMedia.Text = My.Resources.welleto.RestartBroadcast
        bRelaunchMedia.Tooltip = bRelaunchMedia.Text
        'Force ribbon to show new button properties
        Me.rbAudio.RecalcLayout()
        Me.rbParticipantVision.RecalcLayout()
        Me.rpVision2.PerformLayout()

        Dim returnCode As Integer
        Dim streamName As String = String.Empty  'Media setup needs to support
        'setting visibility on the chat screen.  Since we are only re-launching, the chat screen should be the same
        returnCode = 0

        ' Media is started late when the session has none yet, or restarted when it is already in
        ' use. In both cases a failure does not end the session.
        If ServerCon.SessionX.UseMedia = False Then
            'Try to launch media but don't stop the session if we fail
            returnCode = ServerCon.SessionX.LateStartMedia(streamName)
            ' Return code 0 disables the button until it is needed again. Code 900020031 opens the
            ' restart audio dialog with streamName, and any other code is shown as an error
            ' message.
            If returnCode = 0 Then
                bRelaunchMedia.Enabled = False
            ElseIf returnCode = 900020031 Then
                Dim dlg As New frmRestartAudioDialog(streamName)
                dlg.ShowDialog(Me)
            Else
                ' alert user
                MessageBox.Show(Me, Errors.getMessage(returnCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            'Try to re-launch media but don't stop the session if we fail
            returnCode = ServerCon.SessionX.RestartMedia(streamName)
            ' Handles the restart result with the same three-way branch as the late start above.
            If returnCode = 0 Then
                bRelaunchMedia.Enabled = False
            ElseIf returnCode = 900020031 Then
                Dim dlg As New frmRestartAudioDialog(streamName)
                dlg.ShowDialog(Me)
            Else
                ' alert user
                MessageBox.Show(Me, Errors.getMessage(returnCode), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If


    End Sub

#End Region

End Class

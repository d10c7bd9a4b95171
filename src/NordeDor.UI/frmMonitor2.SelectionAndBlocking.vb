' Handles workstation thumbnails and selection, the attention lock, app blocking and URL filtering
' toggles, and opening the file receive window for the monitor form. Thumbnail images are placed
' on the viewer item keyed by the user's Guid; if that item is missing, it is first built from the
' workstation status window. The selection helpers return Nothing to mean "no specific selection",
' and doManageReceiveFiles turns that into an undirected request. The blocking and filtering
' toggles decide what to apply from the Checked state of the main window's buttons and submenu
' items, so those checks must match the plan in force before a toggle runs. Opening file receive
' sets FeatureManager.ReceiveFiles, and the window's FormClosed handler clears it.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.BackgroundWorker
Imports System.Threading

Imports NordeDor.Common
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Data
Imports NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus

Imports NordeDor.ElviLio.StudentInterface
Imports NordeDor.ElviLio.SessionExec
Imports NordeDor.ElviLio.Utilities
Imports NordeDor.ElviLio.PowerPoint

Imports DevComponents.DotNetBar

Imports System.Collections.Generic
Imports NordeDor.ElviLio.Monitor.Policy
Imports NordeDor.PowerPointImport

Imports NordeDor.ZalvaTro.Monitor.Thumbnails


Partial Public Class frmMonitor2
    Inherits Form


#Region "Attention Setting Default"

#End Region

#Region "Default App and URL Blocking and Filtering Setting"


#End Region


#Region "Workstation Type constants"

#End Region


    '=================================================
    '  Thumbnail returned message handler. This 
    '  sets the image in the ImageViewerItem for the
    '  user.
    '=================================================
#Region "Thumbnail RETURNED event message handler"
    Private Sub DetailReturnedMDI()
        mdiNORDEDOR.Instance.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Puts a returned thumbnail on the viewer item for gWho, creating the item first when the
    ''' viewer does not have one yet.
    ''' </summary>
    Private Sub ThumbnailReturned(ByVal gWho As Guid, ByRef img As MonitorEventImage)
        Try
            Dim vi As ImageViewerItem = Nothing
            If viewer.getImageViewerItem(gWho, vi) Then
                vi.Image = img.getImage()
            Else
                '32428 - Shared Memory Thumbnail message requested throwing an exception if the user was a guest user and disconnected from the system
                'Possible race condition occured between when the thumbnail was shared and when this logic was invoked.
                Dim arrwho As ArrayList = New ArrayList()
                arrwho.Add(gWho)
                ' Looks up the status of this single Guid; an empty result means the status window
                ' no longer knows the user, so there is nothing to add.
                Dim detailarr As List(Of WksStatus) = mdiNORDEDOR.Instance.WksStatusWindow.getUserDetailArr(arrwho)
                If detailarr.Count > 0 Then
                    Dim detail As WksStatus = detailarr.Item(0)
                    ' Adds the item from the status detail, then repeats the lookup so the image
                    ' lands on the newly created item.
                    AddItemToImageViewer(detail.UniqueID, detail.status)
                    If viewer.getImageViewerItem(gWho, vi) Then
                        vi.Image = img.getImage()
                    Else
                        'Should never get here
                        Common.Log.WriteError("Could not get vieweritem even after adding for thumbnail" & gWho.ToString())
                    End If
                Else
                    'This is a guest user that was disconnected before we got their thumbnail(rare)
                    Common.Log.WriteError("Received thumbnail for user not online")
                End If

            End If
        Catch ex As System.Exception
            ' Errors are logged and not rethrown, so a bad image never reaches the caller of this
            ' handler.
            Log.WriteFormatted("MCR PROCESS", "Error Setting the ImageViewerItem on thumbnail returned.")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the caption inside a Try so a failure is only logged.
    ''' </summary>
    Private Sub UpdateImageViewerItemCaption(ByRef vi As ImageViewerItem, ByVal caption As String)
        Try
            vi.Caption = caption
        Catch ex As System.Exception
            Log.WriteFormatted("MCR PROCESS", "Error Setting the ImageViewerItem on update caption.")
            Log.WriteException(ex)
        End Try

    End Sub

#End Region

    Private Sub ShowTakenUsers(ByVal myDataset As DataSet)
        Try
            Dim bTimerStopped As Boolean
            bTimerStopped = False
            ' The timer is paused only when workstations are expected, and bTimerStopped makes
            ' sure Start runs only in that same case.
            If _MCR2.ExpectedWorkstationCount > 0 Then
                tmrInitialize.Stop()
                bTimerStopped = True
            End If

            Dim WksDialog As frmMonitorTakenWksDialog
            WksDialog = New frmMonitorTakenWksDialog(_MCR2, myDataset)
            ' show this because the Taken Dialog overwrites the parent does not show 
            Dim result As DialogResult = WksDialog.ShowDialog(mdiNORDEDOR.Instance)
            ' Disposed right after the modal ShowDialog returns, since the dialog is not reused.
            WksDialog.Dispose()

            If bTimerStopped Then
                tmrInitialize.Start()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    '=================================================
    '  Handles building the caption for the workstation
    '  image.
    '=================================================
#Region "Build User Image Caption"

    '32428 switched input param to wkstype and look up name
    Private Function buildCaption(ByVal wksname As String, ByVal desc As String) As String
        Dim result As String
        ' desc is matched against the workstation type constants; a match is replaced by its
        ' localized resource text, and any other value is kept unchanged.
        Select Case desc
            Case AdHocUserWks
                desc = My.Resources.eldemex.AdHocUserWks
            Case LabWks
                desc = My.Resources.eldemex.LabWks
            Case OneToOneUserWks
                desc = My.Resources.eldemex.OneToOneUserWks
        End Select
        ' Example: wksname "LAB01" with desc equal to LabWks gives "LAB01", a line break, then the
        ' LabWks resource text.
        result = String.Concat(wksname, Environment.NewLine, desc)
        Return result

    End Function

#End Region

    ''' <summary>
    ''' Returns 0 on success, or ERR_MCR_IMGVIEWER_EX when viewer.remove throws.
    ''' </summary>
    Private Function RemoveItemFromImageViewer(ByVal gGuid As String) As Integer
        Try
            viewer.remove(gGuid)
        Catch ex As Exception
            Log.WriteException(ex)
            Return Errors.ERR_MCR_IMGVIEWER_EX
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Returns the Who Selection Array.  The array returned is an arraylist of
    ''' Who ID's.
    ''' </summary>
    ''' <param name="arrLst"></param>
    ''' <remarks></remarks>
    Private Function getSelectedUsers(ByRef arrLst As ArrayList) As Integer
        ' The selection comes back through the ByRef arrLst. The function reaches its end without
        ' a Return, so it yields 0 unless an exception occurs.
        arrLst = New ArrayList
        Dim count As Integer = 0
        Try
            arrLst = InvokeGetWksSelectionArr()
            count = InvokeConnectedWksCount()
            ' If nothing is selected or the teachers selected everyone individually, return nothing.
            If arrLst.Count = 0 OrElse arrLst.Count = count Then
                arrLst = Nothing
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Return Errors.ERR_MCR_GET_SELECTION_EX
        End Try
    End Function

    ''' <summary>
    ''' Unlike getSelectedUsers, this returns Nothing only when the selection is empty; selecting
    ''' every workstation still returns the full list.
    ''' </summary>
    Private Function getSelectedUsersDetail(ByRef arr As ArrayList) As Integer
        arr = New ArrayList
        Try
            arr = InvokeGetWksSelections()
            If arr.Count = 0 Then
                arr = Nothing
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Return Errors.ERR_MCR_GET_SELECTION_EX
        End Try
    End Function

    Private Function getUsersDetail(ByRef arrWho As ArrayList) As ArrayList
        Dim status As New ArrayList
        Try
            ' If this throws, the exception is logged and the empty list created on entry is
            ' returned instead.
            status = InvokeGetWksDetail(arrWho)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return status
    End Function

    Private Sub setSelectedUsers(ByVal arr As ArrayList)
        Dim retCode As Integer = 0
        Try
            ' Nothing or an empty list returns at once; otherwise the list is sorted in place,
            ' which changes the caller's ArrayList order.
            If arr Is Nothing Then
                Exit Sub
            End If
            If arr.Count = 0 Then
                Exit Sub
            End If
            Dim i As Integer = 0
            arr.Sort()
        Catch ex As Exception
            Log.WriteException(ex)
            retCode = Errors.ERR_MCR_SET_SELECTION_EX
        End Try
    End Sub

    Private Function evaluateSelectedUsers() As ArrayList
        'need to check whether this is active control.
        Dim VarRetArr As New ArrayList
        '32208 check mdi control first for current tab.  Some dialogs are modal and will fail the test. If the CET is active return. If not
        'check if mdi is active current tab then run active child test.
        If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Or My.Forms.mdiNORDEDOR.ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.WorkstationList Then
            ' The code goes to retCode, while the list itself comes back through the ByRef
            ' argument.
            retCode = getSelectedUsers(VarRetArr)
        Else
            VarRetArr = Nothing
        End If

        Return VarRetArr
    End Function

    Private Function evaluateSelectedUsersDetail() As ArrayList
        'need to check whether this is active control.
        Dim VarRetArr As New ArrayList
        '32208 check mdi control first for current tab.  Some dialogs are modal and will fail the test. If the CET is active return. If not
        'check if mdi is active current tab then run active child test.
        If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Or My.Forms.mdiNORDEDOR.ExpandableNordeDorControls1.ActiveControl = NordeDorControlType.WorkstationList Then
            retCode = getSelectedUsersDetail(VarRetArr)
        Else
            VarRetArr = Nothing
        End If

        Return VarRetArr
    End Function

    Private Function evaluateGetUsersDetail(ByVal arrwho As ArrayList) As ArrayList
        ' Passes straight through with no active-control check, unlike the two evaluate functions
        ' above.
        Return getUsersDetail(arrwho)
    End Function

    Private Function ToggleAttention() As Integer
        ' An unchecked button applies LastAttentionFlag to lock; a checked button applies 0 to
        ' release.
        If mdiNORDEDOR.Instance.bAttention.Checked = False Then
            Return ExecuteAttentionPlan(LastAttentionFlag)
        Else
            Return ExecuteAttentionPlan(0)
        End If
    End Function

    ''' <summary>
    ''' Executes the Attention form and processes the return value from the dialog
    '''   based on the button pressed and the option selected. (OK, Cancel)
    ''' </summary>
    ''' <returns>Returns Integer value representing error codes. If successful returns 0. </returns>
    ''' <remarks></remarks>
    Private Function doAttentionForm() As Integer
        Dim ret As Integer = 0
        Try
            Dim currentFlags As Integer
            ' The dialog opens showing LastAttentionFlag while attention is on, and 0 while it is
            ' off.
            If mdiNORDEDOR.Instance.bAttention.Checked Then
                currentFlags = LastAttentionFlag
            Else
                currentFlags = 0
            End If

            Dim setAttentionForm As New frmSetAttention(ServerCon.Preferences.AttentionMessage, currentFlags)
            Dim dr As DialogResult = setAttentionForm.ShowDialog(mdiNORDEDOR.Instance)
            If dr = DialogResult.OK Then
                Dim clearedString As String = mdiNORDEDOR.GetCleanString(setAttentionForm.AttentionMSG)
                ' The message is cleaned by GetCleanString unless the server version number is
                ' 5052100 or higher, in which case the raw text is kept.
                If ServerCon.Srv.ServerVersionNumber >= 5052100 Then
                    clearedString = setAttentionForm.AttentionMSG
                End If
                ' The message is saved to preferences before the plan runs, so it is kept even if
                ' ExecuteAttentionPlan fails.
                ServerCon.Preferences.AttentionMessage = clearedString
                'Changes the Attention to the specified value.
                ret = ExecuteAttentionPlan(setAttentionForm.LockFlags)
                ' A failure returns early and skips forceUpdate.
                If Not ret = 0 Then Return ret
            End If

            ' Runs after both OK and Cancel; a failure is logged and also returned as ret.
            ret = forceUpdate()
            If Not ret = 0 Then
                Log.WriteError(ret, Errors.getMessage(ret))
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            ret = Errors.ERR_MCR_DO_ATTENTION_EX
        End Try
        Return ret
    End Function

#Region "Blocking Menu Functions"

    Private Sub CheckAppBlockButtonLastUsedSubitem()
        ' Only the subitem whose Text equals LastAppPlan ends up checked; if no text matches,
        ' every subitem ends up unchecked.
        For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icAppBlocking.SubItems
            If bmbi.Text = LastAppPlan Then
                bmbi.Checked = True
            Else
                bmbi.Checked = False
            End If
        Next
    End Sub

    Private Sub UncheckAppBlockButtonLastUsedSubitem()
        Try
            For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icAppBlocking.SubItems
                bmbi.Checked = False
            Next

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub CheckURLWhitelistButtonLastUsedSubitem()
        ' Same rule as the app blocking menu, keyed on LastURLPlan.
        For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icURLFiltering.SubItems
            If bmbi.Text = LastURLPlan Then
                bmbi.Checked = True
            Else
                bmbi.Checked = False
            End If
        Next
    End Sub

    Private Sub UncheckURLWhitelistButtonLastUsedSubitem()
        Try
            For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icURLFiltering.SubItems
                bmbi.Checked = False
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This function does the switching of the state of Default App Blocking
    ''' </summary>
    ''' <returns>Returned Error Code rc.ToString if failed</returns>
    ''' <remarks></remarks>
    Public Function ToggleBlocking(ByVal AppPlan As String, Optional ByRef item As ButtonItem = Nothing) As Integer
        ' Callers pass item to act on a submenu entry; without it, the main bAppBlocking button is
        ' used.
        Dim retCode As Integer = 0
        Try
            Dim tmp As mdiNORDEDOR = mdiNORDEDOR.Instance

            Dim bmbi As ButtonItem
            bmbi = Nothing
            If item Is Nothing Then
                bmbi = tmp.bAppBlocking
            Else
                bmbi = item
            End If

            ' A read-only "*"-prefixed allow-all policy; applying it turns app blocking off.
            Dim selectedPolicy As New ProgramBlockPolicy
            selectedPolicy.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll)
            selectedPolicy.ReadOnly = True

            ' VB's string = treats Nothing as empty and Or evaluates both sides, so a Nothing
            ' AppPlan does not throw here.
            If AppPlan Is Nothing Or AppPlan = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                ' With no named plan, a checked button switches blocking off. An unchecked button
                ' applies the default plan, but only when the default button is visible and a
                ' default name is set.
                If bmbi.Checked Then 'Last button state was on
                    retCode = ExecuteAppBlockingPlan(selectedPolicy)
                Else 'Last button state was off
                    Dim appPolicy As ProgramBlockPolicy = Nothing '32445
                    If tmp.btnAppBlockDefault.Visible AndAlso Not String.IsNullOrEmpty(ServerCon.Preferences.DefaultAppBlockPlan) Then
                        appPolicy = GetAppBlockPlan(ServerCon.Preferences.DefaultAppBlockPlan)
                    End If

                    If (appPolicy Is Nothing) Then
                        ' With no usable default plan, the button's menu is expanded so the user
                        ' can pick one.
                        bmbi.Expanded = True
                    Else
                        If Not ServerCon.Preferences Is Nothing Then
                            ' The multimedia and modern-app flags always come from the current
                            ' preferences, not from the stored plan.
                            appPolicy.AdvanceGameDetection = ServerCon.Preferences.MultiMediaApplicationBlockingEnabled
                        End If

                        If Not ServerCon.Preferences Is Nothing Then
                            appPolicy.BlockModernApps = ServerCon.Preferences.ModernApplicationBlockingEnabled
                        End If

                        retCode = ExecuteAppBlockingPlan(appPolicy)
                    End If
                End If
            Else
                ' Choosing a plan that is already checked switches blocking off instead, with
                ' modern-app blocking cleared.
                If IsAppPlanApplied(AppPlan) Then
                    selectedPolicy.BlockModernApps = False
                    retCode = ExecuteAppBlockingPlan(selectedPolicy)
                Else
                    Dim chosenPlan As ProgramBlockPolicy = GetAppBlockPlan(AppPlan)
                    If Not ServerCon.Preferences Is Nothing Then
                        chosenPlan.AdvanceGameDetection = ServerCon.Preferences.MultiMediaApplicationBlockingEnabled
                        chosenPlan.BlockModernApps = ServerCon.Preferences.ModernApplicationBlockingEnabled
                    End If
                    retCode = ExecuteAppBlockingPlan(chosenPlan)
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return retCode
    End Function

    ''' <summary>
    ''' Depends on the submenu Checked states, which the Check/Uncheck helpers above keep in step
    ''' with the applied plan.
    ''' </summary>
    Private Function IsAppPlanApplied(ByVal PlanName As String) As Boolean
        For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icAppBlocking.SubItems
            Try
                If bmbi.Checked AndAlso bmbi.Text = PlanName Then Return True
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Next
        Return False
    End Function

    Private Function IsUrlPlanApplied(ByVal PlanName As String) As Boolean
        For Each bmbi As ButtonItem In mdiNORDEDOR.Instance.icURLFiltering.SubItems
            Try
                If bmbi.Checked AndAlso bmbi.Text = PlanName Then Return True
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Toggles the state of the Block button
    ''' </summary>
    ''' <returns>Returned Error integer value</returns>
    ''' <remarks></remarks>
    Public Function ToggleBlocking() As Integer
        Dim retCode As Integer = 0
        ' Passing Nothing gives plain button-click behaviour on bAppBlocking.
        retCode = ToggleBlocking(Nothing)
        Return retCode
    End Function

#End Region

#Region "New URL Filtering Functions"

    ''' <summary>
    ''' Follows the same pattern as ToggleBlocking, but each URL plan is applied together with
    ''' GlobalAppBlockPlan.
    ''' </summary>
    Public Function ToggleURLFiltering(ByVal UrlPlan As String, Optional ByRef item As ButtonItem = Nothing) As Integer
        Dim retCode As Integer = 0
        Try
            Dim tmp As mdiNORDEDOR = mdiNORDEDOR.Instance
            Dim bmbi As ButtonItem = Nothing
            If item Is Nothing Then
                bmbi = tmp.bUrlWhitelist
            Else
                bmbi = item
            End If

            Dim selectedPolicy As New UrlWhitelistPolicy
            selectedPolicy.policyName = String.Format("*{0}", My.Resources.Resources.AllowAll)
            selectedPolicy.ReadOnly = True

            If UrlPlan Is Nothing Or UrlPlan = String.Format("*{0}", My.Resources.Resources.AllowAll) Then
                If bmbi.Checked Then 'Last button state was on
                    retCode = ExecuteURLFilteringPlan(selectedPolicy, GlobalAppBlockPlan)
                Else
                    Dim urlPolicy As UrlWhitelistPolicy = Nothing

                    '32445
                    If tmp.btnURLWhitelistDefault.Visible AndAlso Not ServerCon.Preferences().DefaultURLWhitelistPlan Is Nothing Then
                        urlPolicy = GetUrlPlan(ServerCon.Preferences().DefaultURLWhitelistPlan)
                    End If

                    If (urlPolicy Is Nothing) Then
                        bmbi.Expanded = True
                    Else
                        retCode = ExecuteURLFilteringPlan(urlPolicy, GlobalAppBlockPlan)
                    End If
                End If
            Else
                ' A named plan is switched off only when the button is checked and that plan's
                ' subitem is checked; otherwise the named plan is applied.
                If bmbi.Checked AndAlso IsUrlPlanApplied(UrlPlan) Then
                    retCode = ExecuteURLFilteringPlan(selectedPolicy, GlobalAppBlockPlan)
                Else
                    retCode = ExecuteURLFilteringPlan(GetUrlPlan(UrlPlan), GlobalAppBlockPlan)
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return retCode
    End Function

    Public Function ToggleURLFiltering() As Integer
        Dim retCode As Integer = 0
        ' Passing Nothing gives plain button-click behaviour on bUrlWhitelist.
        retCode = ToggleURLFiltering(Nothing)
        Return retCode

    End Function

#End Region

    Private Function doBlockingForm() As Integer
        Dim retCode As Integer = 0
        Try
            Dim blockingForm As New frmSetAppBlocking
            Dim dr As DialogResult = blockingForm.ShowDialog(mdiNORDEDOR.Instance)
            ' On Cancel nothing is applied and retCode stays 0.
            If dr = Windows.Forms.DialogResult.OK Then
                If Not ServerCon.Preferences Is Nothing Then
                    ' The preference flags are copied onto the dialog's policy before it is
                    ' applied, matching ToggleBlocking.
                    blockingForm.SelectedPolicy.AdvanceGameDetection = ServerCon.Preferences.MultiMediaApplicationBlockingEnabled
                End If

                If Not ServerCon.Preferences Is Nothing Then
                    blockingForm.SelectedPolicy.BlockModernApps = ServerCon.Preferences.ModernApplicationBlockingEnabled
                End If
                retCode = ExecuteAppBlockingPlan(blockingForm.SelectedPolicy)
            End If
            If Not retCode = 0 Then Return retCode
        Catch ex As Exception
            Log.WriteException(ex)
            Return Errors.ERR_MCR_DO_APPBLOCK_EX
        End Try
    End Function

    Private Function doUrlBlockingForm() As Integer
        Dim retCode As Integer = 0
        Try
            Dim blockingForm As New frmSetUrlWhitelist
            Dim dr As DialogResult = blockingForm.ShowDialog(mdiNORDEDOR.Instance)
            If dr = Windows.Forms.DialogResult.OK Then
                ' With no thumbnails selected, the chosen policy is applied directly. With a
                ' selection, it goes through ToggleURLFiltering by name, so a plan already checked
                ' there is switched off instead.
                If Me.viewer.selectedValues.Count = 0 Then
                    retCode = ExecuteURLFilteringPlan(blockingForm.SelectedPolicy, GlobalAppBlockPlan)
                Else
                    retCode = ToggleURLFiltering(blockingForm.SelectedPolicy.NAME)
                End If
            End If
            If Not retCode = 0 Then Return retCode
        Catch ex As Exception
            Log.WriteException(ex)
            Return Errors.ERR_MCR_DO_URLWHITELIST_EX
        End Try
    End Function

    Private Function doManageReceiveFiles() As Integer
        Dim rc As Integer = 0

        Try

            Dim arrwho As ArrayList
            ' Nothing here means no usable selection: the form is inactive, nothing is selected,
            ' or every workstation is selected. Any of these leads to an undirected request with
            ' an empty list.
            arrwho = Instance.InvokeEvaluateSelectedUsers
            If arrwho Is Nothing Then
                Return doFileReceive(mdiNORDEDOR.Instance, False, New ArrayList)
            Else
                Return doFileReceive(mdiNORDEDOR.Instance, True, arrwho)
            End If
        Catch ex As Exception
            rc = 0
            Log.WriteException(ex, rc)
        End Try
    End Function

    Private Function doFileTransfer() As Integer
        Dim rc As Integer = 0

        Try

            ' Always undirected, with an empty list; exceptions become ERR_MCR_DO_FILETRANSFER_EX.
            rc = doFileTransfer(mdiNORDEDOR.Instance, False, New ArrayList)
        Catch ex As Exception
            rc = Errors.ERR_MCR_DO_FILETRANSFER_EX
            Log.WriteException(ex, rc)
        End Try
        Return rc
    End Function

    Public Function doFileReceive(ByRef frmOwner As Windows.Forms.Form, ByVal isDirectedViewScreen As Boolean, ByVal arrList As ArrayList) As Integer
        Dim rc As Integer = 0
        Try
            ' Servers below version number 5030000 get a message. Exit Function then returns the
            ' Integer default of 0.
            If ServerCon.Srv.ServerVersionNumber < 5030000 Then
                MessageBox.Show(My.Resources.welleto.RequestFileUnsupported, My.Resources.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK)
                Exit Function
            End If
            'If all users are prior to 5.3 exit
            If AllOld() Then
                MessageBox.Show(Me, My.Resources.welleto.UsersPrior53RequestFile, My.Resources.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK)
                Return 0
            End If


            ' The checks below refuse to open while a screen broadcast, file send, demonstration
            ' or frmDMBasicInit is active. Each shows its message and returns 0.
            If FeatureManager.ScreenBroadcaster Then
                MessageBox.Show(Me, My.Resources.welleto.CurrentlyBroadcastingScreen, My.Resources.welleto.RequestFiles, System.Windows.Forms.MessageBoxButtons.OK)
                Return 0
            End If

            If FeatureManager.TransferFiles Then
                MessageBox.Show(Me, My.Resources.welleto.CurrentlySendingFiles, My.Resources.welleto.RequestFiles, System.Windows.Forms.MessageBoxButtons.OK)
                Return 0
            End If
            If Not ServerCon.SessionX Is Nothing Then
                If ServerCon.SessionX.bDemonstrationRunning Then
                    MessageBox.Show(Me, My.Resources.welleto.CurrentlyBroadcastingSession, My.Resources.welleto.RequestFiles, System.Windows.Forms.MessageBoxButtons.OK)
                    Return 0
                End If
            End If

            If frmDMBasicInit.Instance Is Nothing = False Then
                MessageBox.Show(Me, My.Resources.welleto.PleaseExitScreenbroadcaster, My.Resources.welleto.RequestFiles, System.Windows.Forms.MessageBoxButtons.OK)
                Return 0
            End If

            ' Only one receive window exists at a time. A new one hooks FormClosed to clear the
            ' flag; an existing one is just brought forward.
            If frmFileReceive.instance Is Nothing Then
                Dim grecvForm As New frmFileReceive(_MCR2, isDirectedViewScreen, arrList)
                grecvForm.Show(frmOwner)
                AddHandler grecvForm.FormClosed, AddressOf frmFileReceive_Closed
            Else
                frmFileReceive.instance.BringToFront()
            End If
            forceUpdate()
            ' Set after the window is shown or brought forward; frmFileReceive_Closed clears it.
            FeatureManager.ReceiveFiles = True
        Catch ex As Exception
            rc = Errors.ERR_MCR_DO_FILETRANSFER_EX
            Log.WriteException(ex, rc)
        End Try
        Return rc
    End Function

    Private Sub frmFileReceive_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Unhooks itself from the closing form before clearing ReceiveFiles, so the handler runs
        ' once per window.
        RemoveHandler DirectCast(sender, System.Windows.Forms.Form).FormClosed, AddressOf frmFileReceive_Closed
        FeatureManager.ReceiveFiles = False
    End Sub

    Private Sub frmFileTransfer_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Mirrors frmFileReceive_Closed for the transfer window. It clears TransferFiles, which
        ' doFileReceive checks before opening.
        RemoveHandler DirectCast(sender, System.Windows.Forms.Form).FormClosed, AddressOf frmFileTransfer_Closed

        FeatureManager.TransferFiles = False

    End Sub


End Class

Imports System
Imports System.Threading
Imports System.Collections.Generic
Imports System.Linq

Imports NordeDor.UI.NordeDorConst
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Settings
Imports NordeDor.Common.Globals
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports NordeDor.Common
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports Newtonsoft.Json
Imports NordeDor.ElviLio.Common
Imports DevComponents.DotNetBar

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region "Fields"

    ' #1876 attempt to keep account of which plans disconnected seats are using

#End Region


    ''' <summary>
    ''' This method is called from the form that the MDI is being closed.
    ''' </summary>
    ''' <returns>Returns true if the event is not to be allowed mostly intented becasue the user canceled the event. </returns>
    ''' <remarks></remarks>
    Private Function EndMCR() As Boolean
        ' Returns True only when the user cancels the prompt. Every other path returns False,
        ' and closing goes on.
        Dim RV As Boolean = False

        Dim dlgrsp As DialogResult = Windows.Forms.DialogResult.Cancel
        If Not _MCR2 Is Nothing AndAlso _MCR2.ACTIVE Then

            ' When all sessions are being closed, the prompt is skipped and stopping counts as
            ' confirmed.
            If mdiNORDEDOR.bCloseAllActiveSessions Then
                dlgrsp = Windows.Forms.DialogResult.OK
            Else
                ' The flag is set only while the prompt is on screen and is cleared as soon as
                ' MessageBox.Show returns.
                RibbonForm.isNordeDorMessageboxOpen = True
                dlgrsp = MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.StopMonitoringCaption, My.Resources.StopMonitoringTitle, MessageBoxButtons.OKCancel)
                RibbonForm.isNordeDorMessageboxOpen = False
            End If


            If dlgrsp = Windows.Forms.DialogResult.OK Then

                ' Listeners are told before async processing stops and before the MCR is
                ' stopped.
                RaiseEvent MonitorWindowNeedsClosing()
                StopAsyncProcessing()

                ' If the MCR is no longer active here, it is not stopped and RV stays False.
                If _MCR2.ACTIVE Then
                    Dim nRet As Integer

                    ' RS mode is ended before StopMCR is called.
                    If isRSModeActive Then
                        ' rs was active so stop it
                        KillRSMode(True)
                    End If

                    nRet = _MCR2.StopMCR()
                    ' _MCR2 is cleared whatever StopMCR returns, so later events skip the
                    ' error display and the reset.
                    _MCR2 = Nothing

                    Select Case nRet
                        Case 0 ' success 
                            ' success
                        Case Errors.ERR_DM_MCR_DOESNT_EXIST '"MCR is not currently running." ... something odd if happens
                            ' success
                        Case Else
                            ' Any other result is only reported. RV stays False and closing
                            ' continues.
                            MessageBox.Show(mdiNORDEDOR.Instance, Errors.getMessage(nRet), My.Resources.rallevel.NordeDorMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select
                    RV = False
                End If
            Else
                ' On cancel, b_ExternallyStopped is reset and ServerCon is told that closing
                ' was cancelled.
                b_ExternallyStopped = False
                RV = True

                ServerCon.NordeDorClosingCanceled = True

            End If
        Else

            ' With no active MCR there is nothing to confirm. Listeners are still told and
            ' async processing stopped. A failure is logged and does not block closing.
            Try
                RaiseEvent MonitorWindowNeedsClosing()
                StopAsyncProcessing()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            RV = False
        End If

        Return RV
    End Function

#Region "MCR handler sub-routines"
    ''' <summary>
    ''' Dispatches MCR events. Every exception is logged and swallowed, so one bad event does
    ''' not stop later ones.
    ''' </summary>
    Private Sub _MCRClass_EventHandler(ByVal data As NordeDor.ElviLio.Monitor.MonitorEventData) Handles _MCR2.MonitorEvent

        Dim nRet As Integer = 0

        Try

            Select Case data.EventType

                Case MonitorEventType.WKS_UPDATE_ALL

                    Dim ds As DataSet = data.data
                    nRet = handleWksUpdate(ds)

                Case MonitorEventType.SAFE_STOP_SVC
                    handleMcrStopped()

                Case MonitorEventType.MESSAGE_FROM_SERVER
                    Dim msg As MCRMessageData = data.data
                    handleMCRMessage(msg)

                Case MonitorEventType.FILE_TRANSFER_DOWNLOAD
                    Dim fileNotice As FileTransferDownloadData = data.data
                    processFileTransferDownloadNotice(fileNotice)

                Case MonitorEventType.FILE_TRANSFER_WKS_FILE
                    Dim fileData As MonitorEventFile = data.data
                    processFileChunk(fileData)

                Case MonitorEventType.EXPECTEDWKSDATA

                    Dim ds As DataSet = data.data
                    nRet = handleExpectedWksUpdate(ds)

            End Select

            ' Display any errors if necessary
            If nRet <> 0 Then
                ' Only the two workstation updates set nRet. Errors are shown, and the MCR
                ' reset, only while it is still active. After EndMCR clears _MCR2 they are
                ' dropped.
                If Not _MCR2 Is Nothing AndAlso _MCR2.ACTIVE Then
                    InvokeShowMessageBox(mdiNORDEDOR.Instance, Errors.getMessage(nRet), My.Resources.Resources.ErrorMsg, MessageBoxIcon.Error)
                    _MCR2.Reset()
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Handles a workstation update message
    ''' </summary>
    ''' <param name="ds">Data table containing the workstation info</param>
    ''' <returns>Returns 0 if all went well, something else if not. </returns>
    ''' <remarks></remarks>
    Private Function handleWksUpdate(ByVal ds As DataSet) As Integer
        Dim RV As Integer = 0

        Try

            If ds.Tables.Count <> 0 Then

                Dim uiSelections As New ArrayList
                ' Selections are read before the purge and reload so they can be reapplied to
                ' the rebuilt list.
                RV = getSelectedUsers(uiSelections)

                ' On failure this update is dropped and the code goes back to the event
                ' handler, which shows it and resets the MCR.
                If RV <> 0 Then Return RV

                ' Purge workstations that are no longer connected so that they can be added again if they reconnect.
                InvokePurgeDeletedItems(ds.Tables(0))

                ' we should also update the images that we already have AFTER we add new WksStatus entries
                UpdateImageViewer(ds.Tables(0))

                ' don't re-load the workstation list until the images are done updating
                ' somehow the image viewer list and the wksList need to stay in sync
                ' so annoying... wish we could combine those
                InvokeLoadWksList(ds.Tables(0))

                ' save off datatable for use with updating details window 
                _wksCache = ds.Tables(0)

                Dim args(0) As Object
                args(0) = uiSelections
                ' Invoke runs setSelectedUsers on the form's UI thread and waits for it to
                ' finish.
                Me.Invoke(New setsel(AddressOf setSelectedUsers), args)

            Else
                ' An update with no tables empties both the viewer and the workstation list.
                InvokeClearViewer()
                InvokeClearWksList()
                If _MCR2.HighBandWidthDemo Then
                    InvokeHighSpeedNag()
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            ' This code is passed to the event handler, which shows the message and resets the
            ' MCR while it is active.
            RV = Errors.ERR_MCR_UPDATE_WKS_EX
        End Try

        Return RV
    End Function

    ''' <summary>
    ''' Handles a expected workstation update message
    ''' </summary>
    ''' <param name="ds">Data table containing the expected workstation info</param>
    ''' <returns>Returns 0 if all went well, something else if not. </returns>
    ''' <remarks></remarks>
    Private Function handleExpectedWksUpdate(ByVal ds As DataSet) As Integer
        Dim RV As Integer = 0

        Try

            'Handle the expected stations
            If ds.Tables.Count > 0 Then
                InvokeLoadExpectedWksList(ds)
            Else
                ' An empty expected list is only logged. Returning 0 keeps the handler from
                ' showing an error or resetting the MCR.
                Log.WriteError("No workstations expected")
            End If

        Catch ex As Exception
            Log.WriteException(ex)
            RV = Errors.ERR_MCR_UPDATE_EXPECTEDWKS_EX
        End Try

        Return RV
    End Function

#End Region

#Region "MonitorEvent subs"
    Private Sub handleMCRMessage(ByVal Msg As MCRMessageData)

        Try
            ' Commands not listed here are ignored.
            Select Case Msg.nMCRCommand
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RETURN_DETAIL
                    processReturnedDetail(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RETURN_THUMB
                    processReturnedThumbnail(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_PR_WKS_ON
                    AddWks(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RS_START
                    processRSStart(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RS_END
                    processRSEnd(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RS_FRAME
                    processRSFrame(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE_ACK
                    processRSKeepAlive(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RS_RR_ACK
                    processRSRRAck(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_RS_TIMEOUT
                    processRSTimeout(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_FILE_START
                    processFileDownloadAck(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE
                    ProcessChatMessage(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE_MULT
                    ProcessChatMessageMult(Msg)
                Case MonitorTypes.MCR_COMMAND_TYPE.MCR_SUBMIT
                    processParticipantFileSubmission(Msg)
            End Select
        Catch ex As Exception
            Log.WriteException(ex)
            ' Unlike thumbnail errors, this box is shown for every failing message.
            InvokeShowMessageBox(mdiNORDEDOR.Instance, My.Resources.rallevel.MonitorMessageError, My.Resources.Resources.ErrorMsg, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub processReturnedThumbnail(ByVal msg As MCRMessageData)

        Try

            Dim image As MonitorEventImage = msg.oData

            If image.ImageData.Length > 0 Then
                ' An empty image is ignored and no message is shown.
                InvokeThumbnailReturned(msg.gFromWho, image)
            End If

        Catch ex As Exception
            Log.WriteException(ex)

            'Could be annoying to users, add a cap to it, so the user only see this message once
            If Not ReturnThumbnailErrorReceived Then
                ReturnThumbnailErrorReceived = True
                InvokeShowMessageBox(mdiNORDEDOR.Instance, My.Resources.rallevel.ThumbnailDisplayError, My.Resources.Resources.ErrorMsg, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Private Sub processReturnedDetail(ByVal msg As MCRMessageData)

        Try
            Dim detailHandler As ProcessDetailThumb = New ProcessDetailThumb(AddressOf _MCR_detailsReturned)
            Dim img As MonitorEventImage = msg.oData
            Dim args(1) As Object

            ' The timer is stopped and the main window told before the image is checked, so an
            ' empty image still ends the wait.
            detailTimer.Stop()
            InvokeDetailReturnedMDI()

            If img.ImageData.Length > 0 Then
                args(0) = msg.gFromWho
                args(1) = img.getImage()
                Me.Invoke(detailHandler, args)
            End If

        Catch ex As Exception
            ' The main window is also told on failure so it does not stay waiting.
            InvokeDetailReturnedMDI()
            Log.WriteException(ex)
            InvokeShowMessageBox(mdiNORDEDOR.Instance, My.Resources.rallevel.DetailedScreenshotError, My.Resources.Resources.ErrorMsg, MessageBoxIcon.Error)
        End Try
    End Sub

    'Handles file download ACK response received from client
    Private Sub processFileDownloadAck(ByVal msg As MCRMessageData)
        'Do nothing as Monitor is acting like download is successful
    End Sub
    ''' <summary>
    ''' This writes the data to a newly created file from the first file transfer
    ''' </summary>
    ''' <param name="filedata">A MonitorEventFile object</param>
    ''' <remarks></remarks>
    Private Sub processFileChunk(ByRef filedata As MonitorEventFile)

        Try
            ' Chunks that arrive while no receive window is open are dropped.
            If Not frmFileReceive.instance Is Nothing Then
                frmFileReceive.instance.WriteFileChunk(filedata)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Progress of a file collection from the workstations, for the open receive window.
    ''' </summary>
    Private Sub processFileTransferDownloadNotice(ByVal fileNotice As FileTransferDownloadData)
        Try
            If Not frmFileReceive.instance Is Nothing Then
                frmFileReceive.instance.processFileDownloadEvent(fileNotice)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Files a participant handed in, for the open receive window.
    ''' </summary>
    Private Sub processParticipantFileSubmission(ByVal msg As MCRMessageData)
        Try
            If Not frmFileReceive.instance Is Nothing Then
                frmFileReceive.instance.processParticipantFileGroup(msg)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


#End Region

#Region "Handle MCR events"

    ''' <summary>
    ''' Method to handle the received detail 
    ''' </summary>
    ''' <param name="gWksId"></param>
    ''' <param name="img"></param>
    ''' <remarks></remarks>
    Private Sub _MCR_detailsReturned(ByVal gWksId As Guid, ByVal img As Image)
        Try
            Dim frm As frmDetailScreenshot
            ' One screenshot window is reused for every returned detail.
            If frmDetailScreenshot.Instance Is Nothing Then
                frm = New frmDetailScreenshot()
            Else
                frm = frmDetailScreenshot.Instance
            End If

            Dim wksStudentName As String = String.Empty
            If _wksCache IsNot Nothing Then
                Dim wksRows As DataRow() = _wksCache.Select("WHOID = '" & gWksId.ToString & "'")
                ' The title shows a name only when exactly one cached row matches this
                ' workstation. Otherwise the plain title is used.
                If wksRows.Length = 1 Then
                    If ServerCon.Preferences.StatusUseNames Then
                        wksStudentName = wksRows(0)("FULLNAME").ToString()
                    Else
                        wksStudentName = wksRows(0)("DUSERID").ToString()
                    End If
                End If
            End If


            frm.Text = My.Resources.rallevel.DetailedScreenshot
            If Not wksStudentName = String.Empty Then
                frm.Text = String.Format(My.Resources.welleto.DetailedScreenShotWithDash, wksStudentName)
            End If
            frm.Owner = mdiNORDEDOR.Instance

            ' Make sure the image is the same resolution as it was sent
            frm.picBox.Image = img


            ' The window is placed at the top-left of the screen that shows the main window.
            frm.Top = Screen.FromControl(mdiNORDEDOR.Instance).Bounds.Top
            frm.Left = Screen.FromControl(mdiNORDEDOR.Instance).Bounds.Left
            frm.Show()

        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.rallevel.DetailedScreenshotError2, My.Resources.Resources.ErrorMsg)
        End Try
    End Sub

    Private Sub handleMcrStopped()


        ' When b_ExternallyStopped is set, the form is left open here. Otherwise Close runs on
        ' the UI thread through Invoke.
        If Not b_ExternallyStopped Then
            Dim args() As Object = Nothing

            Dim closeDelegate As New VoidMethodDelegate(AddressOf Me.Close)

            Me.Invoke(closeDelegate, args)
        End If
    End Sub


#End Region

#Region "Registry settings"

    Private Sub UserNamePreferenceChanged(ByVal useName As Boolean)
        Try
            forceUpdate()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region


#Region "identify which plans disconnected workstations are using"

    ''' <summary>
    ''' Collects the button state from every connected workstation. It is used when no single
    ''' workstation is selected.
    ''' </summary>
    Private Sub SetCheckedStateBooleansForAll(ByRef attnChecked As Boolean, ByRef attnCount As Integer, _
                                              ByRef appBlockChecked As Boolean, ByRef AppBlockCount As Integer, _
                                              ByRef urlChecked As Boolean, ByRef urlCount As Integer, _
                                              ByRef appPlanName As String, ByRef HasMultipleAppPlans As Boolean, _
                                              ByRef urlPlanName As String, ByRef HasMultipleURLPlans As Boolean)

        'we need to identify the plans being used by all the workstations where authoritative data actually exists
        'ALL computers would show the same buttons as if they were selected
        'PC can be connected, or disconnected
        Try
            ' While the status window does not exist nothing is counted, and the caller's
            ' starting values are used unchanged.
            If NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                Dim workstations As List(Of NordeDorMonitorWksStatus.WksStatus) = InvokeGetConnectedWks()

                For Each workstation As NordeDorMonitorWksStatus.WksStatus In workstations
                    SetBooleansCheckedStateForItem(workstation.AttentionFlag, workstation.AppPlanName, workstation.UrlPlanName, _
                                                   attnChecked, attnCount, _
                                                   appBlockChecked, AppBlockCount, _
                                                   urlChecked, urlCount, _
                                                   appPlanName, HasMultipleAppPlans, _
                                                   urlPlanName, HasMultipleURLPlans)
                    ' we don't care about updating any variables once they are flagged to be globally set.
                    If AttentionIsGlobal And AppBlockIsGlobal And URLPlanIsGlobal Then
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Manages setting up the button states according to which plans selected workstations are using.
    ''' </summary>
    ''' <param name="attnChecked"></param>
    ''' <param name="attnCount"></param>
    ''' <param name="appBlockChecked"></param>
    ''' <param name="appBlockCount"></param>
    ''' <param name="urlChecked"></param>
    ''' <param name="urlCount"></param>
    ''' <param name="appPlanName"></param>
    ''' <param name="HasMultipleAppPlans"></param>
    ''' <param name="urlPlanName"></param>
    ''' <param name="HasMultipleURLPlans"></param>
    ''' <remarks></remarks>
    Private Sub SetBooleansCheckedStateForItem(ByVal myAttnPlan As Integer, ByVal myAppPlan As String, ByVal myURLplan As String, _
                                               ByRef attnChecked As Boolean, ByRef attnCount As Integer, _
                                               ByRef appBlockChecked As Boolean, ByRef appBlockCount As Integer, _
                                               ByRef urlChecked As Boolean, ByRef urlCount As Integer, _
                                               ByRef appPlanName As String, ByRef HasMultipleAppPlans As Boolean, _
                                               ByRef urlPlanName As String, ByRef HasMultipleURLPlans As Boolean)

        ' Results build up across calls. The caller starts every Checked flag at True and
        ' every count at 0, so a flag stays True only when every workstation has that setting,
        ' and the count tells how many have it.
        If myAttnPlan = 0 Then
            attnChecked = False
        Else
            attnCount = attnCount + 1
        End If
        ' An empty name and "*" followed by the AllowAll text both mean this workstation has
        ' no blocking plan.
        If myAppPlan = "" Or myAppPlan = String.Format("*{0}", My.Resources.AllowAll) Then
            appBlockChecked = False
        End If
        If myURLplan = "" Or myURLplan = String.Format("*{0}", My.Resources.AllowAll) Then
            urlChecked = False
        End If

        ' app block plan
        If myAppPlan <> "" And myAppPlan <> String.Format("*{0}", My.Resources.AllowAll) Then
            If appPlanName = "" Then
                appPlanName = myAppPlan
            Else
                If myAppPlan <> appPlanName Then
                    HasMultipleAppPlans = True
                End If
            End If

            appBlockCount = appBlockCount + 1
        End If

        ' url plan
        If myURLplan <> "" And myURLplan <> String.Format("*{0}", My.Resources.AllowAll) Then
            If urlPlanName = "" Then
                urlPlanName = myURLplan
            Else
                If myURLplan <> urlPlanName Then
                    HasMultipleURLPlans = True
                End If
            End If

            urlCount = urlCount + 1
        End If
    End Sub

    ''' <summary>
    ''' Applies the collected state to the attention, app-blocking and URL buttons and to their
    ''' plan subitems.
    ''' </summary>
    Private Sub SetButtonsBasedOnBooleans(ByVal appPlanName As String, ByVal HasMultipleAppPlans As Boolean, _
                                          ByVal urlPlanName As String, ByVal HasMultipleURLPlans As Boolean, _
                                          ByVal attnChecked As Boolean, ByVal attnCount As Integer, _
                                          ByVal appBlockChecked As Boolean, ByVal appBlockCount As Integer, _
                                          ByVal urlChecked As Boolean, ByVal urlCount As Integer, _
                                          ByVal SelWksCount As Integer)

        Dim frmProgramBlocking As mdiNORDEDOR = mdiNORDEDOR.Instance

        ' #2043 added so row will not stay checked even if no workstations are selected (either no selection made or user clicked next to icons)
        ' Button appName and URL plan name will not be set to empty string if empty a workstation has button from multiple plans selected
        If appPlanName = "" Then
            UncheckAppBlockButtonLastUsedSubitem()
        Else
            For Each bi As ButtonItem In frmProgramBlocking.icAppBlocking.SubItems
                ' When the workstations use different plans, no subitem is checked.
                If HasMultipleAppPlans Then
                    bi.Checked = False
                Else
                    bi.Checked = (bi.Text = appPlanName)
                End If
            Next
        End If
        If urlPlanName = "" Then
            UncheckURLWhitelistButtonLastUsedSubitem()
        Else
            For Each bi As ButtonItem In frmProgramBlocking.icURLFiltering.SubItems
                'set it false, last used item selected on the fly
                If HasMultipleURLPlans Then
                    bi.Checked = False
                Else
                    bi.Checked = (bi.Text = urlPlanName)
                End If
            Next
        End If

        'If there are no available PCs, then reflect what the non-visible stuff is using, since there are no workstations
        Dim AvailWKS As Integer = InvokeConnectedWksCount()
        ' With no connected workstations every count is zero, so the class-wide flags decide
        ' the three buttons instead.
        If AvailWKS = 0 Then
            attnChecked = AttentionIsGlobal
            appBlockChecked = AppBlockIsGlobal
            urlChecked = URLPlanIsGlobal
        End If


        ' #2021 we lose precision when selecting workstations that have no plan while others do...
        ' This code helps restore the correct state when workstations with plans are selected in combination with those without
        If Not attnChecked Then
            If SelWksCount > 0 AndAlso attnCount > 0 Then
                frmProgramBlocking.bAttention.Checked = True
            Else
                frmProgramBlocking.bAttention.Checked = attnChecked
            End If
        Else
            frmProgramBlocking.bAttention.Checked = attnChecked
        End If

        If Not appBlockChecked Then
            If SelWksCount > 0 AndAlso appBlockCount > 0 Then
                frmProgramBlocking.bAppBlocking.Checked = True
            Else
                frmProgramBlocking.bAppBlocking.Checked = appBlockChecked
            End If
        Else
            frmProgramBlocking.bAppBlocking.Checked = appBlockChecked
            ' The last used subitem is checked only on this path, where every counted
            ' workstation has a plan. The partial path above leaves the subitems as they were
            ' set earlier.
            CheckAppBlockButtonLastUsedSubitem()
        End If

        If Not urlChecked Then
            If SelWksCount > 0 AndAlso urlCount > 0 Then
                frmProgramBlocking.bUrlWhitelist.Checked = True
            Else
                frmProgramBlocking.bUrlWhitelist.Checked = urlChecked
            End If
        Else
            frmProgramBlocking.bUrlWhitelist.Checked = urlChecked
            CheckURLWhitelistButtonLastUsedSubitem()
        End If
    End Sub

    ' the monitorlist calls this
    ' if you need to alter the status bar buttons, do so here.
    Private Sub MonitorList_SelectedIndexChanged(ByVal arr As ArrayList)
        ' SelectItem and ClearSelection raise SelectedValueChanged. Detaching its handler
        ' stops the viewer from pushing the selection back into the list while this copies it
        ' over. The handler is attached again after the Try, so an exception still restores
        ' it.
        RemoveHandler viewer.SelectedValueChanged, AddressOf viewer_SelectedValueChanged

        Dim attnChecked As Boolean = True
        Dim attnCount As Integer = 0
        Dim appBlockChecked As Boolean = True
        Dim appBlockCount As Integer = 0
        Dim urlChecked As Boolean = True
        Dim urlCount As Integer = 0
        Dim currAppBlockPlan As String = String.Empty
        Dim HasMultipleAppPlans As Boolean = False
        Dim currUrlPlan As String = String.Empty
        Dim HasMultipleURLPlans As Boolean = False

        Try
            ' An empty list means no single workstation is chosen. The header is highlighted
            ' and the buttons reflect all connected workstations.
            If arr.Count = 0 Then
                viewer.ClearSelection()
                SetHeader(True)

                ' if user clicks elsewhere to deselect all, you need to grab the actual attn flag
                ' there are many rows in that table when maybe only one should be used and shows two different persons buttons
                SetCheckedStateBooleansForAll(attnChecked, attnCount, appBlockChecked, appBlockCount, urlChecked, urlCount, _
                                              currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans)
            Else

                SetHeader(False)
                viewer.ClearSelection()
                For Each itm As NordeDorMonitorWksStatus.WksStatus In arr
                    viewer.SelectItem(itm.UniqueID)
                    SetBooleansCheckedStateForItem(itm.AttentionFlag, itm.AppPlanName, itm.UrlPlanName, _
                                                   attnChecked, attnCount, appBlockChecked, appBlockCount, urlChecked, urlCount, _
                                                   currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans)
                Next
            End If

            ' An arr.Count of 0 tells SetButtonsBasedOnBooleans the whole class is shown, so
            ' partial counts do not check the buttons.
            SetButtonsBasedOnBooleans(currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans, attnChecked, attnCount, _
                                      appBlockChecked, appBlockCount, urlChecked, urlCount, arr.Count)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        AddHandler viewer.SelectedValueChanged, AddressOf viewer_SelectedValueChanged
    End Sub

    Private Sub viewer_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewer.SelectedValueChanged
        ' This mirrors MonitorList_SelectedIndexChanged. Detaching Selection_Changed stops
        ' InvokeSetWksSelection from calling back into this method.
        RemoveHandler mdiNORDEDOR.WksStatusWindow.Selection_Changed, AddressOf MonitorList_SelectedIndexChanged

        Dim attnChecked As Boolean = True
        Dim attnCount As Integer = 0
        Dim appBlockChecked As Boolean = True
        Dim appBlockCount As Integer = 0
        Dim urlChecked As Boolean = True
        Dim urlCount As Integer = 0
        Dim currAppBlockPlan As String = ""
        Dim HasMultipleAppPlans As Boolean = False
        Dim currUrlPlan As String = ""
        Dim HasMultipleURLPlans As Boolean = False

        If viewer.selectedValues.Count = 0 Then

            SetHeader(True)

            'SetHeader takes care of SelectAllWksInMonitor but need to make sure attnButtons are selected correctly
            'When All workstations are selected
            InvokeSetWksSelection(New List(Of Guid))
            SetCheckedStateBooleansForAll(attnChecked, attnCount, appBlockChecked, appBlockCount, urlChecked, urlCount, _
                                          currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans)

        Else

            SetHeader(False)

            InvokeSetWksSelection(viewer.selectedValues)

            Dim selections As ArrayList = InvokeGetWksSelections()
            For Each itm As NordeDorMonitorWksStatus.WksStatus In selections
                SetBooleansCheckedStateForItem(itm.AttentionFlag, itm.AppPlanName, itm.UrlPlanName, _
                                               attnChecked, attnCount, appBlockChecked, appBlockCount, urlChecked, urlCount, _
                                               currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans)
            Next
        End If


        SetButtonsBasedOnBooleans(currAppBlockPlan, HasMultipleAppPlans, currUrlPlan, HasMultipleURLPlans, attnChecked, attnCount, _
            appBlockChecked, appBlockCount, urlChecked, urlCount, viewer.selectedValues.Count)

        AddHandler mdiNORDEDOR.WksStatusWindow.Selection_Changed, AddressOf MonitorList_SelectedIndexChanged
    End Sub

    Private Sub lblHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHeader.Click
        SelectAllWksInMonitor()
    End Sub

    Private Sub lblHeader_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblHeader.MouseDown
        SelectAllWksInMonitor()
    End Sub

    Private Sub SelectAllWksInMonitor()
        Try
            'SetHeader takes over this. The SelectedValueChanged is fired if you call SelectItem, or just ClearSelection
            SetHeader(True)
            viewer.ClearSelection()
            InvokeSetWksSelection(New List(Of Guid))          'This method will take care of the empty selection
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub SetHeader(ByVal isSelected As Boolean)
        If isSelected Then
            lblHeader.BackColor = SystemColors.Highlight
            lblHeader.ForeColor = Color.White
        Else
            lblHeader.BackColor = SystemColors.Window
            lblHeader.ForeColor = Color.Black
        End If
    End Sub


    Private Function GetUrlPlan(ByVal name As String) As UrlWhitelistPolicy
        ' Local preference plans are searched before SharedUrlPlans, so a local plan wins over
        ' a shared one with the same name. Returns Nothing when neither has it.
        For Each plan As UrlWhitelistPolicy In ServerCon.Preferences.UrlWhitelist
            If plan.NAME = name Then
                Return plan
            End If
        Next

        For Each plan As UrlWhitelistPolicy In SharedUrlPlans
            If plan.NAME = name Then
                Return plan
            End If
        Next

        Return Nothing
    End Function

    Private Function GetAppBlockPlan(ByVal name As String) As ProgramBlockPolicy
        ' Local preference plans are searched before SharedAppBlockPlans, so a local plan wins
        ' over a shared one with the same name. Returns Nothing when neither has it.
        For Each plan As ProgramBlockPolicy In ServerCon.Preferences.AppBlockPlans
            If plan.NAME = name Then
                Return plan
            End If
        Next

        For Each plan As ProgramBlockPolicy In SharedAppBlockPlans
            If plan.NAME = name Then
                Return plan
            End If
        Next

        Return Nothing
    End Function

#End Region


End Class

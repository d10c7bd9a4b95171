' Part of the monitor form that holds its private enums and delegate types and connects the chat
' control to the monitoring connection `_MCR2`. Chat type changes are mapped to a numeric state
' and sent through `_MCR2`. Outgoing messages go either to one workstation or to all, and incoming
' single or grouped messages are added to `ChatControl`. After each incoming message, the main
' window's chat area is notified on its own UI thread. `bDualChatHandled` is set in
' `ChatTypeChanged` and read in `NewChatMessage`, and the shared `mdiNORDEDOR.bSeenChatWarning`
' stops the running-chat question from repeating once it is accepted or an error occurs.
Imports System.Text.RegularExpressions
Imports System.Threading

Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Types
Imports NordeDor.Interop

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar.Controls
Imports System.Drawing
Imports ResourcesLocale = NordeDor.UI.My.Resources.welleto
Imports System.Windows.Forms.Integration

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

    ''' <summary>
    ''' Values are distinct powers of two, so browsers can be combined as bit flags; for example
    ''' FIREFOX Or CHROME gives 2 + 16 = 18, and NONE (0) means no bit is set.
    ''' </summary>
    Private Enum BrowersBlocked As Integer
        NONE = 0
        INTERNETEXPLORER = 1
        FIREFOX = 2
        OPERA = 4
        SAFARI = 8
        CHROME = 16
    End Enum

    Private Enum ViewType As Byte
        Details = 0
        Thumbs = 1
        WksList = 2
    End Enum

#Region "Private Delegates"

    ''' <summary>
    ''' These signatures match the form's methods so those methods can be passed to Control.Invoke
    ''' or BeginInvoke and run on the UI thread when called from a monitor callback thread.
    ''' </summary>
    Private Delegate Sub _AddItemToListViewDelegate(ByVal lvi As ListViewItem)
    Private Delegate Sub _AddItemsDelegate(ByVal lvi() As ListViewItem)
    Private Delegate Sub _ClearDelegate()
    Private Delegate Sub _ClearWksListDelegate()
    Private Delegate Sub _ClearWksViewerDelegate()
    Private Delegate Function _ConnectedWksCount() As Integer
    Private Delegate Sub _DetailReturnedMdi()
    Private Delegate Function _EvaluateSelectedUsers() As ArrayList
    Private Delegate Function _GetLVSelectionDelegate() As ArrayList
    Private Delegate Function _GetWksDetailDelegate(ByVal arrWho As ArrayList) As List(Of NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.WksStatus)
    Private Delegate Function _GetWksListWks() As List(Of NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.WksStatus)
    Private Delegate Function _GetWksSelectionArrDelegate() As ArrayList
    Private Delegate Function _GetWksSelectionsDelegate() As ArrayList
    Private Delegate Sub _KilRSDel(ByVal closeFrm As Boolean)
    Private Delegate Sub _LoadExpectedWksListDelegate(ByVal ds As DataSet)
    Private Delegate Sub _LoadWksListDelegate(ByVal myData As DataTable)
    Private Delegate Sub _NoArgumentsDelegate()
    Private Delegate Sub _NotifyIcon(ByVal message As String)
    Private Delegate Sub _ProcessChatMessageDelegate(ByVal c As Chat)
    Private Delegate Sub _ProcessWks(ByVal gWho As Guid, ByVal wksState As MonitorEventWksState)
    Private Delegate Sub _PurgeDeletedDelegate(ByVal myData As DataTable)
    Private Delegate Sub _RSFrameEvent(ByVal rcFrame As MonitorEventRCFrame)
    Private Delegate Function _RSRCPackDel(ByVal pack As List(Of RCINPUT)) As Integer
    Private Delegate Sub _RSStartDel(ByVal rcInterval As Integer)
    Private Delegate Sub _ResetWksListDelegate()
    Private Delegate Sub _SetLblTextDelegate(ByVal lblText As String)
    Private Delegate Sub _SetTitleDelegate(ByVal title As String)
    Private Delegate Sub _SetUserDisplayButtonsDelegate(ByVal useName As Boolean)
    Private Delegate Sub _SetWksSelectionDelegate(ByVal arr As List(Of Guid))
    Private Delegate Sub _ShowBox(ByVal msg As String)
    Private Delegate Sub _ShowMessageBox(ByRef owner As IWin32Window, ByVal sMessage As String, ByVal sCaption As String, ByVal icon As MessageBoxIcon)
    Private Delegate Function _ShowQuestion(ByVal msg As String, ByVal caption As String, ByVal btns As MessageBoxButtons, ByVal icn As MessageBoxIcon) As DialogResult
    Private Delegate Sub _ShowTakenUsersDelegate(ByVal myData As DataSet)
    Private Delegate Sub _ShowWorkstationName()
    Private Delegate Sub _ThumbnailReturned(ByVal gwho As Guid, ByRef img As MonitorEventImage)
    Private Delegate Sub _UpdateImageViewerItemCaptionDelgate(ByRef vi As ImageViewerItem, ByVal cap As String)
    Private Delegate Sub setsel(ByVal arr As ArrayList)

#End Region

    Public Delegate Sub ProcessDetailThumb(ByVal gWksId As Guid, ByVal img As System.Drawing.Image)

    Public Delegate Sub ChangedUseNamePrefEventHandler(ByVal useName As Boolean)

    Public Delegate Sub AttentionAppliedToViewScreenedWorkstationEventHandler(ByVal nFlag As Integer)

    Public Delegate Sub OpenApplicationsSubItemsChangedEventHandler()
    Public Delegate Sub MonitorWindowNeedsClosingEventHandler()

    Public Delegate Sub ProcessPartFileGroupDelegate(ByVal msg As MCRMessageData)

    Public Delegate Sub ProcessFileTransferDownloadDelegate(ByVal data As FileTransferDownloadData)

#Region "Private Methods"

#Region "Chat"

    ''' <summary>
    ''' Clears `bDualChatHandled` first, so the flag only reflects a decline made during this one
    ''' type change; `NewChatMessage` reads and resets it.
    ''' </summary>
    Private Sub ChatTypeChanged(ctu As ChatTypeUpdate) Handles ChatControl.ChangeChatType
        bDualChatHandled = False
        'see if a classcast window is running
        If Not ctu.ChatType = ChatTypeUpdate.CType.NONE Then

            ' The running-chat check is only done while the shared warning flag is unset; after it
            ' has been accepted once, later type changes skip the question.
            If Not mdiNORDEDOR.bSeenChatWarning Then

                Try

                    ' The question is asked only when a session is active with a session document
                    ' whose chat is either real or not of the CLASSCAST type.
                    If ServerCon.InSession AndAlso ServerCon.SessionDoc IsNot Nothing AndAlso (ServerCon.SessionDoc.ChatControl.RealChats Or ServerCon.SessionDoc.ChatControl.MyChatType <> ChatTypeUpdate.CType.CLASSCAST) Then
                        'if a class cast window is running a chat is also running
                        Dim result As DialogResult = MessageBox.Show(ResourcesLocale.VisionChatAlreadyRunning, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                        If result = System.Windows.Forms.DialogResult.No Then

                            ' Status change events are suppressed only for the span of the forced
                            ' reset to NONE and are re-enabled before leaving.
                            ChatControl.SupressStatusChangeEvent = True
                            ChatControl.UpdateChatType(New ChatTypeUpdate(ChatTypeUpdate.CType.NONE, False))
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = ResourcesLocale.MonitorChatOff
                            ChatControl.SupressStatusChangeEvent = False
                            Dim messageCount As Integer = ChatControl.ChatMessages.Count
                            ' The start index is Count minus Count, which is always 0, so this
                            ' removes every message held by the control.
                            ChatControl.ChatMessages.RemoveRange(ChatControl.ChatMessages.Count - messageCount, messageCount)

                            bDualChatHandled = True

                            ' Leaves before the state mapping, so `_MCR2` is not told and
                            ' `lastChatState` keeps its previous value.
                            Exit Sub
                        Else
                            mdiNORDEDOR.bSeenChatWarning = True
                        End If
                    End If

                Catch ex As Exception
                    ' Any failure in the check sets the warning flag, so the question is not
                    ' retried on later changes.
                    Log.WriteFormatted("frmMonitor2", "Error while handling dual chat in chattypechanged.")
                    Log.WriteException(ex)
                    mdiNORDEDOR.bSeenChatWarning = True
                End Try
            End If

        End If

        Dim nChatState As Integer = 0

        ' Maps the chat type to the numeric state sent to `_MCR2`: TEACHER 1, SCHOOL 2, CLASSCAST
        ' 3, NONE 0. Any other value leaves it at 0, which also turns chat off.
        Select Case ctu.ChatType
            Case ChatTypeUpdate.CType.TEACHER
                nChatState = 1
            Case ChatTypeUpdate.CType.SCHOOL
                nChatState = 2
            Case ChatTypeUpdate.CType.CLASSCAST
                nChatState = 3
            Case ChatTypeUpdate.CType.NONE
                nChatState = 0 ' Turn it off
        End Select

        ' The feature flag is set before the old-user check, so it is already true when that check
        ' returns early.
        FeatureManager.Chat = (nChatState <> 0)

        If nChatState <> 0 Then
            'check if there are any users prior to 5.3
            If AllOld() Then
                MessageBox.Show(Me, My.Resources.welleto.UsersPrior53Chat, My.Resources.welleto.NordeDorChat, MessageBoxButtons.OK)
                ChatControl.ChatEnabled = False
                Return
            End If
        End If

        ' Sends the state and then records it; the two only run together, after every early exit
        ' has been passed.
        _MCR2.MCRSetChatState(nChatState)
        lastChatState = nChatState
    End Sub

    Private Sub NewChatMessage(message As Chat) Handles ChatControl.NewChatMessage


        'Below if checks to see that there isn't already a chat happening. With the new AIO classcast and chat. There shouldn't
        'ever be a case where a chat is happening and a classcast is inprogress.
        If Not mdiNORDEDOR.bSeenChatWarning Then
            Try
                If ServerCon.SessionDoc IsNot Nothing AndAlso ServerCon.SessionDoc.ChatControl.ChatMessages.Count > 0 Then

                    ' The flag is set when the user declined in `ChatTypeChanged`; the message
                    ' just added is discarded once and the flag is cleared so later messages are
                    ' sent normally.
                    If bDualChatHandled Then
                        ChatControl.ChatMessages.RemoveAt(ChatControl.ChatMessages.Count - 1)
                        bDualChatHandled = False
                        Exit Sub
                    End If

                    Dim result As DialogResult = MessageBox.Show(ResourcesLocale.VisionChatAlreadyRunning, My.Resources.Resources.Warning, MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                    If result = System.Windows.Forms.DialogResult.No Then
                        ' Declining removes the last message from the local list, so it is neither
                        ' shown nor sent.
                        ChatControl.ChatMessages.RemoveAt(ChatControl.ChatMessages.Count - 1)
                        Exit Sub
                    Else
                        mdiNORDEDOR.bSeenChatWarning = True
                    End If
                End If

            Catch ex As Exception
                Log.WriteFormatted("frmMonitor2", "Error while handling dual chat in newchatmessage.")
                Log.WriteException(ex)
                mdiNORDEDOR.bSeenChatWarning = True
            End Try
        End If

        Dim msgData As MCRMessageData
        Dim mc As MonitorChat = MonitorChat.ConvertFromNordeDorChat(message)

        ' An empty receiver and the Guid.Empty string form both fall through to the broadcast
        ' below; only any other id is parsed and sent to that one workstation.
        If Not String.IsNullOrEmpty(mc.ReceiverID) Then
            If mc.ReceiverID = Guid.Empty.ToString Then
            Else
                'Send to a specific workstation.
                Dim gWho As New Guid(mc.ReceiverID)
                msgData = New MCRMessageData(gWho, MonitorTypes.MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE, mc)
                _MCR2.SendMessage(msgData)
                Exit Sub
            End If
        End If

        ' The constructor without a Guid is used for messages that go to every connected
        ' workstation.
        msgData = New MCRMessageData(MonitorTypes.MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE, mc)
        _MCR2.SendMessage(msgData)
    End Sub

    Private Sub Chat_RequestParticipantList() Handles ChatControl.RequestParticipantList
        Try
            Dim DS As New DataSet
            Dim dt As New DataTable
            Dim LoginIDs As New List(Of String)
            Dim UniqueIDs As New List(Of String)
            Dim FullNames As New List(Of String)


            Dim listWks As List(Of NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.WksStatus) = Nothing
            ' Without a status instance the list stays Nothing and no participant list is passed
            ' to the chat control.
            If Not NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.Instance Is Nothing Then

                listWks = NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.Instance.getConnectedWorkstations

            End If
            If Not listWks Is Nothing Then
                For i As Integer = 0 To listWks.Count - 1

                    ' Only workstations whose version number exceeds 5030000 are listed. The three
                    ' lists are filled together, so index i refers to the same station in each.
                    If listWks(i).WksVersionNumber > 5030000 Then
                        LoginIDs.Add(listWks(i).status.sDuserId)
                        UniqueIDs.Add(listWks(i).UniqueID.ToString)
                        ' IIf evaluates both branches; a missing first name is replaced with the
                        ' localized NoneNone text.
                        FullNames.Add(IIf(String.IsNullOrEmpty(listWks(i).status.sFName), My.Resources.welleto.NoneNone, listWks(i).status.sFName))
                    End If

                Next

                ' Runs even when no station passed the version filter, in which case the three
                ' lists are empty.
                ChatControl.ProcessParticipantList(LoginIDs, UniqueIDs, FullNames)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ProcessChatMessageMult(ByVal msg As MCRMessageData)

        Try

            Dim group As List(Of MonitorChat)
            ' The payload must be a `MonitorChatGroup`; any other type throws and is only logged.
            group = DirectCast(msg.oData, MonitorChatGroup).Chats


            ' The main window is notified once per chat. If a conversion fails, the loop stops,
            ' and earlier chats in the group stay added.
            For i As Integer = 0 To group.Count - 1
                ChatControl.AddMessage(MonitorChat.ConvertToNordeDorChat(group(i)))
                InvokeProcessChatMessage()
            Next
        Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
        End Try

    End Sub

    Private Sub ProcessChatMessage(ByVal msg As MCRMessageData)
        Try
            Dim cht As Chat
            ' The payload must be a single `MonitorChat`; the cast fails and is logged otherwise.
            cht = MonitorChat.ConvertToNordeDorChat(DirectCast(msg.oData, MonitorChat))

            ChatControl.AddMessage(cht)
            InvokeProcessChatMessage()

        Catch exp As Exception
            NordeDor.Common.Log.WriteException(exp)
        End Try
    End Sub

    Private Sub InvokeProcessChatMessage()
        ' The delegate declares one Chat parameter while `ProcessChatRecieved` takes none; VB's
        ' relaxed delegate conversion allows this.
        Dim d As New _ProcessChatMessageDelegate(AddressOf ProcessChatRecieved)
        ' A one-element array holding Nothing supplies the single argument the delegate's
        ' signature expects; the target ignores it.
        Dim o(0) As Object
        Try
            ' Invoke runs the call on the thread that owns the control and waits for it to finish;
            ' failures such as a missing handle are only logged.
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Invoke(d, o)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ProcessChatRecieved()
        ' Always reports the message as a MONITOR chat, whichever chat type is active.
        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.chatReceived(ChatType.MONITOR)
    End Sub

    Private Sub MonitorChatsSaved() Handles ChatControl.MonitorChatsSaved
        ' Looks up the status bar item by its key "sbpSave" and replaces its text with the saved
        ' notice.
        mdiNORDEDOR.Instance.barStatus.GetItem("sbpSave").Text = ResourcesLocale.MonitorChatSaved

    End Sub

#End Region

#End Region

End Class

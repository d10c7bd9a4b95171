' Lets the session user choose which participants share control. The checklist is rebuilt from the
' server's session user list, and Apply or OK sends the checked participants' node IDs as a
' control command. updateMe fills partList and the checklist together, so row i of one describes
' row i of the other, and sendPartControlCMD and changeParts rely on that index match. Loading the
' form exposes it through instance and subscribes it to main window events, and closing undoes
' both and refreshes the status window's part menus.
Imports NordeDor.Common

Public Class frmParticapantControl

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Variables"

    ''' <summary>
    ''' Set when the form loads and cleared when it closes, so callers get Nothing while no form is
    ''' open.
    ''' </summary>
    Friend Shared ReadOnly Property instance As frmParticapantControl
        Get
            Return m_Instance
        End Get
    End Property

    Private Shared m_Instance As frmParticapantControl = Nothing
    ''' <summary>
    ''' Holds the last session user table, and is set to Nothing when the query returns no rows.
    ''' </summary>
    Dim dtParticipants As DataTable
    ''' <summary>
    ''' Filled by sendPartControlCMD and shown in a notification by the Apply and OK handlers once
    ''' the command has been sent.
    ''' </summary>
    Dim alertMessage As String = ""

    Private Structure PartType
        Dim nodeID As String
        Dim userID As String
        Dim userName As String
    End Structure

    ''' <summary>
    ''' One entry per checklist row, in the same order, giving the node ID sent to the server for
    ''' that row.
    ''' </summary>
    Dim partList As New List(Of PartType)

#End Region

#Region "Form Methods"

    Private Sub frmParticapantControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me
        ' These subscriptions are removed in the Closing handler, and both close events share
        ' closewindow.
        AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        updateMe()
    End Sub

#End Region

#Region "Control Methods"

#Region "Event Handlers"

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list shows either names or user IDs, so a preference change rebuilds it, which also
    ''' resets each check to its role-based default.
    ''' </summary>
    Private Sub UserNamePreferenceChangedHandler(value As Boolean)
        updateMe()
    End Sub

    Private Sub closewindow()
        Me.Close()
    End Sub

#End Region

    ' Send the control command for the checked Participants to the Server
    Private Sub sendPartControlCMD()
        ' Walks rows by index into partList, so with rows 0 and 2 checked, ucList holds the node
        ' IDs of those two entries.
        Dim ucList As New List(Of String)

        If partList IsNot Nothing Then
            For i As Integer = 0 To partList.Count - 1
                If clbParticipants.GetItemCheckState(i) = CheckState.Checked Then
                    ucList.Add(partList(i).nodeID)
                End If
            Next
        End If
        Dim pc As NordeDor.ElviLio.Commands.ParticipantControl = New NordeDor.ElviLio.Commands.ParticipantControl(ucList)
        ' The command is sent before the Try block, so only the status window update and the
        ' message choice lead to the error message.
        ServerCon.SessionDoc.transmitCmd(pc)
        Try
            mdiNORDEDOR.Instance.StatusWindow.ProcessControlList(pc.GetUCList())

            ' With three checked rows the many-participants text is formatted with 3, one row
            ' gives the single text, and none means control is removed.
            If ucList.Count > 1 Then
                alertMessage = String.Format(My.Resources.welleto.SharedControlToMany, ucList.Count)
            ElseIf ucList.Count = 1 Then
                alertMessage = My.Resources.welleto.SharedControlToOne
            Else
                alertMessage = My.Resources.welleto.SharedControlRemoved
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            alertMessage = My.Resources.welleto.SharedControlError
        End Try
    End Sub

    'Function to toggle Participant selection
    Public Sub togglePart(ByVal userID As String)

        ' Compares each row's displayed text and flips only the first match, and no match leaves
        ' the list unchanged.
        For row As Integer = 0 To clbParticipants.Items.Count() - 1
            If clbParticipants.Items.Item(row).ToString() = userID Then
                clbParticipants.SetItemChecked(row, Not clbParticipants.GetItemChecked(row))
                Exit For
            End If
        Next
    End Sub

    'Function to set specific Participants selected in frmParticipants
    Public Sub changeParts(ByVal userList As Dictionary(Of String, String), ByVal InControl As Boolean)

        ' Looks up each row's node ID from partList among the keys of userList, sets matching rows
        ' to InControl and leaves other rows as they were.
        For row As Integer = 0 To clbParticipants.Items.Count() - 1
            If userList.ContainsKey(partList(row).nodeID) Then
                clbParticipants.SetItemChecked(row, InControl)
            End If
        Next
    End Sub

#End Region

#Region "Reload Participant List"

    Private Sub updateMe()
        ' Both collections are cleared together so their indexes stay aligned during the rebuild.
        clbParticipants.Items.Clear()
        partList.Clear()

        Dim tResultSet As DataSet = New DataSet
        Dim tResult As Integer = ServerCon.Srv.GetSessionUsers(ServerCon.User.gNodeID, ServerCon.SessionX.ClassID, tResultSet, 16)
        ' Zero means success, and the rows come from the table named DEX; a missing table leaves
        ' the list empty.
        If tResult = 0 Then
            dtParticipants = tResultSet.Tables("DEX") 'dtParticipants gets filled with results
            If dtParticipants IsNot Nothing Then 'if there is no error
                partList.Clear()
                For row As Integer = 0 To dtParticipants.Rows.Count - 1
                    Dim inCon As Boolean

                    Dim tmpRow As PartType
                    tmpRow.nodeID = dtParticipants.Rows(row)("NodeID").ToString
                    tmpRow.userID = dtParticipants.Rows(row)("DUserID").ToString
                    ' Both parts empty gives "None, None", and if only one is empty the comma
                    ' stays, so an empty first name yields the last name followed by ", ".
                    tmpRow.userName = IIf(String.IsNullOrEmpty(dtParticipants.Rows(row)("LastName").ToString) And _
                                          String.IsNullOrEmpty(dtParticipants.Rows(row)("FirstName").ToString),
                                          "None, None",
                                           dtParticipants.Rows(row)("LastName").ToString & ", " & dtParticipants.Rows(row)("FirstName").ToString)
                    partList.Add(tmpRow)

                    ' Rows whose role is Participant start checked.
                    inCon = (dtParticipants.Rows(row)("RoleTypeID") = ElviLio.Enums.RoleType.Participant)
                    If (ServerCon.Preferences.StatusUseNames) Then
                        clbParticipants.Items.Add(tmpRow.userName, inCon)
                    Else
                        clbParticipants.Items.Add(tmpRow.userID, inCon)
                    End If
                Next
                If dtParticipants.Rows.Count = 0 Then
                    dtParticipants = Nothing
                End If
            End If
        ElseIf tResult = Errors.ERR_NO_NODE Then
            mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            Me.Close()
            Exit Sub
        Else
            MessageBox.Show(Me, Errors.getMessage(tResult, 1200), My.Resources.ErrorMsg)
        End If
    End Sub

#End Region

#Region "Button Methods"

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        For row As Integer = 0 To Me.clbParticipants.Items.Count() - 1
            clbParticipants.SetItemChecked(row, True)
        Next
        ' Enabling Apply marks pending changes, which btnOK_Click checks to decide whether to
        ' send.
        btnApply.Enabled = True
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        For row As Integer = 0 To Me.clbParticipants.Items.Count() - 1
            clbParticipants.SetItemChecked(row, False)
        Next
        btnApply.Enabled = True
    End Sub

    Private Sub clbParticipants_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbParticipants.SelectedIndexChanged, clbParticipants.Click, clbParticipants.KeyUp
        ' With CheckOnClick, clicking an item or pressing space changes its check, so these events
        ' mark the list as changed.
        btnApply.Enabled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Apply runs first because it sets alertMessage, which the notification then shows.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Apply()
        mdiNORDEDOR.Instance.ShowNotifyIcon(alertMessage)
    End Sub

    Private Sub Apply()
        sendPartControlCMD()
        btnApply.Enabled = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With Apply disabled nothing has changed since the last send, so OK only closes.
        If btnApply.Enabled Then
            Apply()
            Me.Close()
            mdiNORDEDOR.Instance.ShowNotifyIcon(alertMessage)
        Else
            Me.Close()
        End If
    End Sub

#End Region

#Region "Close methods"
    'frmParticapantControl Closes
    Private Sub frmParticapantControl_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Mirrors the handlers added on load so the closed form stops receiving main window
        ' events.
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
        Me.Owner = Nothing
        m_Instance = Nothing
        ' The menu state passed depends on participant control: 2 when inPartControl is set, 1
        ' otherwise.
        If mdiNORDEDOR.inPartControl Then
            mdiNORDEDOR.setStatusWindowGroupPartMenus(2)
        Else
            mdiNORDEDOR.setStatusWindowGroupPartMenus(1)
        End If
    End Sub

#End Region

End Class

Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Common
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports System.Windows.Forms
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Enums
Imports NordeDor.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Public Class frmBasicPartPanelManagement

#Region "Constant/Class Level Declarations"
    ' Holds the total Participant in Sessin
    Private userTotal As Integer
    Private myOptions As AdvancedOptions
    Private Shared theBox As PrintBox

    ''' <summary>
    ''' While False, selection changes in lvSubmissions do not draw a preview.
    ''' </summary>
    Private drawstatus As Boolean
    Public Event pushedPanelsSeen()


#End Region

#Region "Class Level Variables"
    ' Holds the a static instance of the form
    Private Shared m_Instance As frmBasicPartPanelManagement = Nothing
    ''' <summary>
    ''' Number of appended pages that get real filmstrip images in append; pages beyond this get a
    ''' refresh placeholder.
    ''' </summary>
    Public Const IGNORE_IMAGE_CACHE As Integer = 50

    ' Holds the entry and page offset of the current preview
    Private lastEntrynum As Integer
    Private lastOffset As Integer

    ' Sorts the submission list by column
    Private lvwColumnSorter As New viewItemSorter()

    ' First requested panel of the selected submission
    Private firstPanel As Integer

    ' Holds the list of received pushes
    Private Shared PushedQueue As New System.Collections.Generic.List(Of AManagement)


    ''' <summary>
    ''' One outstanding retrieve request: the user asked and the notebook the pages are to go into.
    ''' </summary>
    Protected Class PanelRetrieval

        Private m_docguid As String = Guid.Empty.ToString()
        Public Property DocGuid() As String
            Get
                Return m_docguid
            End Get
            Set(ByVal value As String)
                m_docguid = value
            End Set
        End Property

        Private m_userid As String = ""
        Public Property UserId() As String
            Get
                Return m_userid
            End Get
            Set(ByVal value As String)
                m_userid = value
            End Set
        End Property

        Private m_IsGroup As Boolean = False
        Public Property IsGroup() As Boolean
            Get
                Return m_IsGroup
            End Get
            Set(ByVal value As Boolean)
                m_IsGroup = value
            End Set
        End Property

        Public Overrides Function GetHashCode() As Integer
            Return (UserId + DocGuid).GetHashCode()
        End Function

        Public Sub New(ByVal newUserId As String, ByVal newDocGuid As String, ByVal newIsGroup As Boolean)
            UserId = newUserId
            DocGuid = newDocGuid
            IsGroup = newIsGroup
        End Sub

        ' only overridden because of growing RetrievalRequestList which is a list
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' IsGroup is left out of equality, matching GetHashCode. List.Remove relies on this
            ' and drops the first request with the same user and notebook.
            If TypeOf (obj) Is PanelRetrieval Then
                Dim pr As PanelRetrieval = CType(obj, PanelRetrieval)
                Return UserId = pr.UserId And DocGuid = pr.DocGuid
            End If
            Return False
        End Function
    End Class

    ' Keeps track of outstanding panel retrieval requests
    ' Created when a specific user is selected, but not necessarily on retrieve
    ' see BuildCommand(), RetrievePanelsFromSelectedUsers()
    Protected Shared RetrievalRequestList As New List(Of PanelRetrieval)

    ' Shared member variable to track new pushed
    Friend Shared NewPushedPanels As Boolean = False

    ''' <summary>
    ''' Progress counters for the latest retrieve request, shared by all instances; BuildCommand
    ''' resets them.
    ''' </summary>
    Public Shared countExpected As Integer = 0
    Public Shared countReceived As Integer = 0
    Public Shared totalPanelsReceived As Integer = 0
    Public Shared countNewPushed As Integer = 0, isAppending As Boolean = False
    ''' <summary>
    ''' Pages appended since the last reset, compared against IGNORE_IMAGE_CACHE.
    ''' </summary>
    Private Shared totalPanelsInPushedQueue As Integer = 0

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Nothing whenever the form is not open.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As frmBasicPartPanelManagement
        Get
            Return m_Instance
        End Get
    End Property

    'Holds unanswered document/submissions
    Public Shared ReadOnly Property PushedItems() As List(Of AManagement)
        Get
            ' Returns the live queue. ResetVariables replaces it with a new list, so references
            ' taken earlier stop following it.
            Return PushedQueue
        End Get
    End Property
#End Region

#Region "Shared Methods"
    ' Handles incoming submissions
    Friend Shared Sub AddSubmission(ByVal cmd As AManagement)
        Try
            ' The submission is stamped with its receive time in UTC, replacing any date it
            ' carried. Each page gets the same time as local text.
            cmd.SubmitDate = Date.UtcNow()

            For Each singlePage As Page In cmd.ReceivedPages
                singlePage.SubmitDate = cmd.SubmitDate.ToLocalTime().ToString(CultureInfo.CurrentCulture)
            Next

            ' NewSubmission takes its index from PushedQueue.Count - 1, so the Add has to come
            ' before that call.
            PushedQueue.Add(cmd)
            NewPushedPanels = True
            countNewPushed += 1
            mdiNORDEDOR.Instance.sbpAM.Text = String.Format(My.Resources.velravex.SubmittedXNewPanels, countNewPushed)
            mdiNORDEDOR.Instance.StatusWindow.AddPanelSender(cmd.User)
            ' Instance is Nothing while the form is closed; the queue keeps filling and is listed
            ' when the form next opens.
            If Not Instance Is Nothing Then Instance.NewSubmission(cmd)

        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(String.Format(My.Resources.velravex.ErrorOccuredWhileReceivingPanelsFromParticipant, ex.Message), My.Resources.ErrorMsg)
        End Try
    End Sub

    ' Handles remove submissions
    Friend Shared Sub RemoveSubmissions(ByVal cmd As RemoveSubmissions)
        Try
            ' Matches are collected first because removing from PushedQueue inside the For Each
            ' would throw.
            Dim RemoveQueue As New List(Of AManagement)

            ' Locate all the object in the queue that match
            For Each pushedItem As AManagement In PushedQueue
                ' Submissions without a SubmissionID (Guid.Empty) are never removed by this
                ' command.
                If Not pushedItem.SubmissionID.Equals(Guid.Empty) AndAlso cmd.IDs.Contains(pushedItem.SubmissionID) Then
                    RemoveQueue.Add(pushedItem)
                End If
            Next

            ' Iterator through all the matachs and remove them from the queue
            For Each matchedItem As AManagement In RemoveQueue
                mdiNORDEDOR.Instance.StatusWindow.RemovePanelSender(matchedItem.User)
                PushedQueue.Remove(matchedItem)
                countNewPushed -= 1
            Next

            If Not Instance Is Nothing Then Instance.refreshSubmissions()
            mdiNORDEDOR.Instance.partPanelManagement_iconGrey()
            NewPushedPanels = False
            If PushedQueue.Count = 0 Then mdiNORDEDOR.Instance.StatusWindow.checkPanelSynch(True)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region

#Region "Closewindow"

    Private Sub closewindow()
        ' Goes through btnDone so that a session close runs the same cleanup as the button.
        btnDone.PerformClick()
    End Sub

#End Region

    Private Sub handleWorkGroupsChange()
        If ServerCon.groupList IsNot Nothing AndAlso ServerCon.groupList.Count > 0 Then
            rbGroups.Enabled = True
            If rbGroups.Checked Then GeneratePartsList()
        Else
            ' Moves to users before disabling, so connParts does not keep showing groups.
            If rbGroups.Checked Then rbUsers.Checked = True
            rbGroups.Enabled = False
        End If
    End Sub
    ' Handles the loading of thie form
    Private Sub frmBasicpartPanelManagement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CenterToParent()
            m_Instance = Me ' Used to maintain instance
            ' set initial numeric values
            numSinglePan.Value = ServerCon.SessionDoc.Inboxes.dScroll.activePage
            numStartRange.Value = ServerCon.SessionDoc.Inboxes.dScroll.activePage
            numEndRange.Value = ServerCon.SessionDoc.Inboxes.dScroll.activePage

            ' set initial maximum values
            setMaximums()

            ' generate document list
            refreshDocs()

            ' generate user submission list
            refreshSubmissions()

            TabControl1.SelectedIndex = 0 'set to the first tab

            ' Check to see if the group radio button should be enabled
            rbGroups.Enabled = If(ServerCon.groupList IsNot Nothing AndAlso ServerCon.groupList.Count > 0, True, False)

            ' Groups are the default whenever any exist. This raises rbUsers_CheckedChanged, which
            ' rebuilds and checks the list.
            If rbGroups.Enabled Then rbGroups.Checked = True

            msgTimer.Interval = 5000
        Catch ex As Exception
            Log.WriteException(ex)
            Me.Close()
            Return
        End Try

        ' Connect to async event to respond to image fetches
        ServerCon.SessionX.AdviseAsyncReturn(New AsyncReturnDelegate(AddressOf ProcessImageReturn))
        ' Handle the close sesion
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.WorkGroupsChanged, AddressOf handleWorkGroupsChange
        AddHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
    End Sub

    ' hand activation of form
    Private Sub frmBasicPartPanelManagement_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' Read again on every activation, so the limits follow page-count changes made while the
        ' form was inactive.
        setMaximums()
    End Sub

    ' Sets the maximum values necessary for the controls
    Private Sub setMaximums()
        ' Maximums follow the page count of the session notebook. Lowering Maximum below a
        ' control's value clamps that value, so the page numbers set in Load stay in range.
        If Not ServerCon.SessionDoc Is Nothing Then
            numSinglePan.Maximum = ServerCon.SessionDoc.Inboxes.dScroll.PageCount
            numStartRange.Maximum = ServerCon.SessionDoc.Inboxes.dScroll.PageCount
            numEndRange.Maximum = ServerCon.SessionDoc.Inboxes.dScroll.PageCount
        End If
    End Sub

    ' Handles the moving between the tab pages
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            ' Refresh the dropdown in case has changed
            refreshDocs()

            If TabControl1.SelectedIndex = 0 Then
                ' Opening the submissions tab counts as seeing the new pushes. The counter and
                ' status text are cleared, and pushedPanelsSeen is raised once per batch because
                ' NewPushedPanels is reset.
                If NewPushedPanels Then ' stop flashing 
                    NewPushedPanels = False
                    countNewPushed = 0
                    mdiNORDEDOR.Instance.sbpAM.Text = String.Empty
                    RaiseEvent pushedPanelsSeen()
                End If
                activateAppendButtons(lvSubmissions.CheckedItems.Count <> 0)
            Else
                ' Moving to the retrieve tab requeries the session users and rebuilds connParts,
                ' which resets each check to its row's Selected value.
                GenerateConnectedPartsList()
                GeneratePartsList()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ' Handles the pressing of the done button
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Try
            ' The status window is hidden only when no submissions remain.
            If PushedQueue.Count = 0 Then ' no need to show if no pending panels left
                mdiNORDEDOR.Instance.StatusWindow.checkPanelSynch(True) 'hide
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        ' Dispose of the preview
        PreviewBox.Image = Nothing

        Me.Close()
    End Sub

    ' Handles the closing of this form
    Private Sub frmBasicpartPanelManagement_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing
        ' Disconnect the event 
        ServerCon.SessionX.UnAdviseAsyncReturn(New AsyncReturnDelegate(AddressOf ProcessImageReturn))
        ' Disconnect handle the close session
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.UserNamePreferenceChanged, AddressOf UserNamePreferenceChangedHandler
        RemoveHandler mdiNORDEDOR.Instance.WorkGroupsChanged, AddressOf handleWorkGroupsChange
        '' turn Panel Submission Icon off
        mdiNORDEDOR.Instance.partPanelManagement_iconGrey()

        ' Set the form owner to nothing now that we are closing
        Me.Owner = Nothing
        ' Mantain our instance variable
        m_Instance = Nothing
    End Sub

    ' Generates the document drop down
    Private Sub refreshDocs()
        ' Both lists are rebuilt with the new-notebook placeholder at index 0, followed by every
        ' open notebook. Both are reset to the placeholder, which drops the previous choice.
        Try
            ' Clear out the dropdowns
            cbDoc.Items.Clear()
            cbAMDocs.Items.Clear()

            ' Populate the new favs list 
            cbDoc.Items.Add(New mdiNORDEDOR.comboBI(String.Format("<..{0}..>", My.Resources.NewNotebook), Nothing))
            cbAMDocs.Items.Add(New mdiNORDEDOR.comboBI(String.Format("<..{0}..>", My.Resources.NewNotebook), Nothing))
            For Each frmChild As Form In mdiNORDEDOR.Instance.MdiChildren
                If TypeOf (frmChild) Is frmDocument Then
                    Dim frmDoc As frmDocument = CType(frmChild, frmDocument)
                    cbDoc.Items.Add(New mdiNORDEDOR.comboBI(frmDoc.Text(), frmDoc.Tag))
                    cbAMDocs.Items.Add(New mdiNORDEDOR.comboBI(frmDoc.Text(), frmDoc.Tag))
                End If
            Next
            cbDoc.SelectedIndex = 0
            cbAMDocs.SelectedIndex = 0
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ' Resets the variable to a clean state
    Friend Shared Sub ResetVariables()
        NewPushedPanels = False
        PushedQueue = New List(Of AManagement)
    End Sub

#Region "Call from Mainline"

    ' Allows this form to be brought to the front by a call from the main form
    Public Sub switchToPushed()
        TabControl1.SelectedIndex = 0
    End Sub

    ' Force to mdiNORDEDOR to refresh it doc lists
    Public Sub ForceRefreshDocs()
        Try
            refreshDocs()

            If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                For docIndex As Integer = 0 To cbDoc.Items.Count - 1
                    ' After the rebuild, selects the active notebook in cbDoc, matched by its Guid
                    ' Tag.
                    If DirectCast(cbDoc.Items(docIndex), mdiNORDEDOR.comboBI).data = CType(CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Tag, Guid) Then
                        cbDoc.SelectedIndex = docIndex
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region

#Region "Part 3: Retrieve"

#Region "Create the Command"
    ' Generates the connected parts list
    Private Sub GenerateConnectedPartsList()
        ' Get a recent data list
        Dim dsStudents As New DataSet

        Dim iResults As Integer = ServerCon.Srv.GetSessionUsers(ServerCon.User.gNodeID, ServerCon.SessionX.ClassID, dsStudents, 16)

        If iResults = 0 Then
            myOptions.dtStudents = dsStudents.Tables("DEX")

            If myOptions.dtStudents IsNot Nothing Then
                'Add a column to the table to record the selected state.
                Dim colSelection As New DataColumn("Selected", Type.GetType("System.Boolean"))
                ' Every student starts out selected.
                colSelection.DefaultValue = True
                myOptions.dtStudents.Columns.Add(colSelection)

                ' An empty table is stored as Nothing, so the lists treat it as having no
                ' students.
                If myOptions.dtStudents.Rows.Count = 0 Then myOptions.dtStudents = Nothing
            End If
        ElseIf iResults = Errors.ERR_NO_NODE Then
            ' This result forces the client offline and closes the window.
            mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
            btnDone.PerformClick()
        Else
            MessageBox.Show(Me, Errors.getMessage(iResults), My.Resources.ErrorMsg)
        End If
    End Sub

    'Generate and transmit an AManagement command.
    Private Sub BuildCommand()
        Try
            'Add the selected page(s) to in the requestedPages list.
            Dim requestedPages As New List(Of Integer)
            If optSingle.Checked Then
                requestedPages.Add(CType(numSinglePan.Value, Integer))
            ElseIf optRange.Checked Then
                ' The range is inclusive, so 3 to 5 requests pages 3, 4 and 5. The range handlers
                ' keep start <= end, so the list is never empty while optRange is checked.
                For pan As Integer = CType(numStartRange.Value, Integer) To CType(numEndRange.Value, Integer)
                    requestedPages.Add(pan)
                Next
            End If

            Dim frmActive As Form = mdiNORDEDOR.Instance.ActiveMdiChild
            Dim destinationDoc As String

            'Figure out what document the pages should be placed on.
            If cbAMDocs.SelectedItem.ToString = (String.Format("<..{0}..>", My.Resources.Resources.NewNotebook)) Then
                'Create a new notebook to house the pushed panels.
                Dim newDocForm As New frmDocument(String.Format(My.Resources.RetrievedPanels, mdiNORDEDOR.DocIndex), ServerCon.SessionX.ClassID, ServerCon.SessionDoc.ClassName, CUserType.CUserType_MODERATOR_ID, False)
                ' The new notebook is added to cbAMDocs, but the selection stays on the
                ' placeholder, so each retrieve with the placeholder selected creates another
                ' notebook.
                cbAMDocs.Items.Add(New mdiNORDEDOR.comboBI(newDocForm.Text, newDocForm.Tag))
                Dim tmp_nbName As Guid = newDocForm.Tag
                destinationDoc = tmp_nbName.ToString
            Else
                destinationDoc = (DirectCast(cbAMDocs.SelectedItem, mdiNORDEDOR.comboBI)).data.ToString
            End If

            Dim requestedUsers As New List(Of String)

            'Build the list of users to request panels from.  
            If myOptions.dtStudents IsNot Nothing Then
                'Check the Selected property for each instructor in dtStudents.
                For Each student As DataRow In myOptions.dtStudents.Rows
                    ' The command addresses users by NodeID, while the tracking entry is keyed by
                    ' DuserID, which is what UpdateRespondIfGroupRetrieval compares with the
                    ' reply's User.
                    If CBool(student.Item("Selected")) Then
                        'The student is selected, so add her to the list.
                        requestedUsers.Add(CStr(student.Item("NodeID")))
                        'Add the user to our list of recently requested for tracking purposes
                        RetrievalRequestList.Add(New PanelRetrieval(CStr(student.Item("DuserID")), destinationDoc, rbGroups.Checked))
                    End If
                Next
            End If

            'Show the document so the user sees that the pushed panels are being imported.
            frmActive.Activate()

            Dim cmd As New AManagement(AnsType.RETRIEVEPANEL, requestedUsers, requestedPages, ServerCon.User.gNodeID.ToString, destinationDoc, cbAnonymous.Checked)
            Dim totalExpected As Integer = cmd.RequestedPages.Count * cmd.UserList.Count
            ' countExpected counts users, not pages. The received counters restart at zero for
            ' each request.
            countExpected = cmd.UserList.Count
            countReceived = 0
            totalPanelsReceived = 0
            mdiNORDEDOR.Instance.sbpAM.Text = String.Format(My.Resources.velravex.ReceivedFrom0ofXUsers, countExpected)
            ServerCon.SessionDoc.transmitCmd(cmd)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region

#Region "UI handing for Part 3"
    ' Enable/Disable pages ranges
    Private Sub optSingle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSingle.CheckedChanged
        If optSingle.Checked Then
            numSinglePan.Enabled = True
            numStartRange.Enabled = False
            numEndRange.Enabled = False
            ' Groups are offered only when PanelRangeIsGroup reports the chosen page as a group
            ' page. rbGroups_EnabledChanged falls back to users otherwise.
            rbGroups.Enabled = frmGroupControl.PanelRangeIsGroup(numSinglePan.Value, numSinglePan.Value)
        End If
    End Sub

    ' Enable/Disable pages ranges
    Private Sub optRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRange.CheckedChanged
        If optRange.Checked Then
            numSinglePan.Enabled = False
            numStartRange.Enabled = True
            numEndRange.Enabled = True
            ' Same group-page check over the whole range.
            rbGroups.Enabled = frmGroupControl.PanelRangeIsGroup(numStartRange.Value, numEndRange.Value)
        End If
    End Sub

    ' Swaps the values in the panel range numerics to ensure correct order
    Private Sub numStartRange_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numStartRange.ValueChanged
        ' Keeps start <= end. Raising start above end pulls end up, so start 7 with end 5 sets end
        ' to 7.
        If numStartRange.Value > numEndRange.Value Then
            ' It is changed does not fire an event so it is placed first
            numEndRange.Value = numStartRange.Value
        End If
        If optRange.Checked Then
            rbGroups.Enabled = frmGroupControl.PanelRangeIsGroup(numStartRange.Value, numEndRange.Value)
        End If

    End Sub

    ' Swaps the values in the panel range numerics to ensure correct order
    Private Sub numEndRange_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numEndRange.ValueChanged
        ' Keeps start <= end. Lowering end below start pulls start down, so end 2 with start 4
        ' sets start to 2.
        If numEndRange.Value < numStartRange.Value Then
            ' It is changed does not fire an event so it is placed first
            numStartRange.Value = numEndRange.Value
        End If
        If optRange.Checked Then
            rbGroups.Enabled = frmGroupControl.PanelRangeIsGroup(numStartRange.Value, numEndRange.Value)
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Refresh the list of docs
        refreshDocs()
    End Sub

    Private Sub btnRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetrieve.Click
        ' An existing notebook must still be open. The placeholder skips this check because
        ' BuildCommand creates a notebook for it.
        If cbAMDocs.SelectedItem.ToString <> (String.Format("<..{0}..>", My.Resources.Resources.NewNotebook)) Then
            Dim destinationDoc As frmDocument = mdiNORDEDOR.Document(DirectCast(cbAMDocs.SelectedItem, mdiNORDEDOR.comboBI).data)

            If destinationDoc Is Nothing Then
                MessageBox.Show(My.Resources.velravex.SelectedNotebookCouldNotBeFound, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        'Itterate through the items in connParts that are checked.
        'Create a command with the specified pages and user list.
        RetrievePanelsFromSelectedUsers()
    End Sub

    Private Sub StartTimer()
        lblRetrievingMessage.Visible = True
        ' Stop then Start restarts the 5-second interval set in Load, so a repeated retrieve keeps
        ' the message up for a full 5 seconds.
        msgTimer.Stop()
        msgTimer.Start()
    End Sub

    Private Sub msgTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msgTimer.Tick
        msgTimer.Stop()
        lblRetrievingMessage.Visible = False
    End Sub
#End Region

#Region "UI for participant list"
    ' <summary>
    ' Generates the list of connected parts
    ' </summary>
    ' <remarks>
    ' If you are working on this method be sure to check that it does not conflict with any of
    ' the other code currently being built to generate parts lists.
    ' </remarks>
    Private Sub GeneratePartsList()
        connParts.Items.Clear()
        ' CurChatNumber was originally incremented after the if block, but after thinking more about it
        ' I decided that it was better design to keep it close to where it was used.
        If Not myOptions.dtStudents Is Nothing Then
            'Itterate through the manager list and update the lists.
            If rbGroups.Checked AndAlso Not ServerCon.groupList Is Nothing AndAlso ServerCon.groupList.Count > 0 Then
                Dim curChatNumber As Integer = 1

                ' Add group title name in the list checkboxes
                For Each theGroup As List(Of String) In ServerCon.groupList
                    Dim groupHeading As String

                    If theGroup.Count = 0 Then
                        ' Empty groups get no row but still use up a number, so the number in each
                        ' heading stays equal to its groupList index plus one.
                        curChatNumber += 1
                        Continue For
                    Else
                        ' The heading must start with "Group <n> (" because
                        ' RetrievePanelsFromSelectedUsers and connParts_MouseMove parse n back out
                        ' with a regex and use n - 1 as the groupList index.
                        groupHeading = "Group " & curChatNumber
                    End If

                    Dim theList As List(Of String)
                    If ServerCon.Preferences.StatusUseNames Then
                        theList = listUserToFullNames(theGroup)
                    Else
                        theList = theGroup
                    End If

                    If theList IsNot Nothing Then
                        groupHeading = AppendListToString(theList, groupHeading)
                    End If

                    connParts.Items.Add(groupHeading, True)
                    curChatNumber += 1
                Next
            Else
                ' Rows with empty last and first names are shown as "None, None".
                For Each student As DataRow In myOptions.dtStudents.Rows
                    If ServerCon.Preferences.StatusUseNames Then
                        connParts.Items.Add(IIf(student.Item("lastname").Equals(String.Empty) And student.Item("firstname").Equals(String.Empty),
                                                    "None, None", student.Item("lastname").ToString() + ", " + student.Item("firstname").ToString()), student.Item("Selected"))
                        'Update the users Selected property from the check box
                    Else
                        ' The check state comes from each row's Selected column.
                        connParts.Items.Add(student.Item("DuserID"), student.Item("Selected"))
                    End If
                Next
            End If
        End If

        ' Initialization of retrieve participant list connParts
        userTotal = connParts.Items.Count

        ' With no entries the select, clear and random controls are disabled, so btnRandom never
        ' runs against an empty list.
        If userTotal = 0 Then
            btnSelectAllParts.Enabled = False
            btnClearAllParts.Enabled = False
            btnRandom.Enabled = False
            numRndUser.Enabled = False
        Else
            btnSelectAllParts.Enabled = True
            btnClearAllParts.Enabled = True
            btnRandom.Enabled = True
            numRndUser.Enabled = True

            ' enabled to record total number of users in session
            lbTotalUser.Text = IIf(rbUsers.Checked, "Users in Session: ", "Number of Groups: ") & userTotal

            ' Change the label on the lbSelectUser depending on whether or not a group or user is selected
            lbSelectUser.Text = IIf(rbUsers.Checked, "Users to Retrieve:", "Groups to Retrieve:")
        End If

    End Sub

    Private Function AppendListToString(ByVal theList As List(Of String), ByVal theStr As String) As String
        If Not theList Is Nothing Then
            theStr = theStr & " ("

            For Each userName As String In theList
                ' The length test runs before each name is added, so the heading can pass 25
                ' characters by at most one name. "Group 1 (" plus "ab" and "cd" gives "Group 1
                ' (ab, cd)".
                If (theStr.Length > 25) Then Exit For
                theStr = theStr & userName & ", "
            Next

            ' Drops the trailing ", ". GeneratePartsList never passes an empty group.
            Return theStr.Remove(theStr.Length - 2, 2) & ")"
        End If

        Log.WriteError("AppendListToString passed in an empty list")
        If Not theStr Is Nothing Then Return theStr
        Return String.Empty
    End Function

    ' Handles the select all button 
    Private Sub btnSelectAllParts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAllParts.Click
        SelectAllRetrieve()
    End Sub

    Private Sub SelectAllRetrieve()
        For indx As Integer = 0 To connParts.Items.Count - 1
            connParts.SetItemChecked(indx, True)
        Next
    End Sub

    ' Handles the clear all button 
    Private Sub btnClearAllParts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAllParts.Click
        For indx As Integer = 0 To connParts.Items.Count - 1
            connParts.SetItemChecked(indx, False)
        Next
    End Sub

    ' Handles the refresh participant button
    Private Sub btnRefreshParticipantList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshParticipantList.Click
        GenerateConnectedPartsList()
        GeneratePartsList()
    End Sub
#End Region

#Region "Once the command is generated"

    'Finds the selected users in connParts and builds the command.
    Private Sub RetrievePanelsFromSelectedUsers()
        If Not myOptions.dtStudents Is Nothing Then
            If rbGroups.Checked Then
                Dim selectedUsers As New List(Of String)
                ' Matches the heading text built in GeneratePartsList; n - 1 is the groupList
                ' index, so "Group 3 (..." selects groupList(2).
                Dim headerregex As Regex = New Regex("^Group (?<num>\d+) \(")

                For Each groupcheckstr As String In connParts.CheckedItems
                    If headerregex.IsMatch(groupcheckstr) Then
                        Dim groupnum As String = headerregex.Match(groupcheckstr).Result("${num}")
                        Try
                            Dim index As Integer = System.Convert.ToInt32(groupnum) - 1
                            If index < 0 OrElse ServerCon.groupList.Count <= index Then
                                Log.WriteError(String.Format("Index: {0} was outside the bounds of the grouplist where count is {1}", index, ServerCon.groupList.Count))
                            Else
                                ' just retrieve from the first member of the group that is in the class
                                Dim selectedUser As String = Nothing
                                ' Only one member per group is asked for pages: the first one
                                ' found in UserDictionary.
                                For Each userString As String In ServerCon.groupList(index)
                                    If myOptions Is Nothing OrElse myOptions.UserDictionary.ContainsKey(userString) Then
                                        selectedUser = userString
                                        Exit For
                                    End If
                                Next
                                If selectedUser IsNot Nothing Then
                                    selectedUsers.Add(selectedUser)
                                    Log.WriteFormatted("Group retrieval", String.Format("{0} will represent group {1}", selectedUser, index + 1))
                                Else
                                    Log.WriteError("No user was available for group: " + index.ToString)
                                End If
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteError("an exception was thrown on string: " + groupnum)
                        End Try
                    End If
                Next
                ' The group choice is written back into the Selected column because BuildCommand
                ' reads only that column, not connParts.
                For Each instructor As DataRow In myOptions.dtStudents.Rows
                    instructor("Selected") = selectedUsers.Contains(instructor("DuserID"))
                Next
            Else
                For Each instructor As DataRow In myOptions.dtStudents.Rows
                    If ServerCon.Preferences.StatusUseNames Then
                        ' The text must match the "lastname, firstname" form that
                        ' GeneratePartsList put in the list. Students with the same display name
                        ' are selected or cleared together.
                        instructor("Selected") = connParts.CheckedItems.Contains(IIf(instructor("lastname").Equals(String.Empty) And instructor("firstname").Equals(String.Empty),
                                                    "None, None", instructor("lastname").ToString() + ", " + instructor("firstname").ToString()))
                    Else
                        instructor("Selected") = connParts.CheckedItems.Contains(instructor("DuserID"))
                    End If
                Next
            End If
        End If

        'Build the command.
        BuildCommand()

        'Start the timer that lets the user now they are getting messages.
        StartTimer()
    End Sub

    ' Updates an outstanding retrieval request to show the group membership
    Public Sub UpdateRespondIfGroupRetrieval(ByVal o As AManagement)
        Dim foundrequest As PanelRetrieval = Nothing

        ' Find the outstanding request in the list
        For Each pr As PanelRetrieval In RetrievalRequestList
            ' A reply matches the first outstanding request with the same user and destination
            ' notebook. That entry is removed below, so each reply uses up one request.
            If pr.UserId = o.User AndAlso pr.DocGuid = o.DestinationNbName Then
                foundrequest = pr

                ' Assumes one group member matches pr.UserId.
                ' As of right now get the first group from any member of that group (even if other group members would qualify and other groups would qualify as well)
                ' This fix may be improved on in the future

                If pr.IsGroup Then
                    ' The group number is the index of the first group that contains the user,
                    ' plus one, the same numbering used in the connParts headings.
                    For groupnum As Integer = 0 To ServerCon.groupList.Count - 1
                        Dim curGroup As List(Of String) = ServerCon.groupList(groupnum)
                        If curGroup.Contains(pr.UserId) Then
                            Dim theList As List(Of String) = listUserToFullNames(curGroup)
                            If Not theList Is Nothing Then
                                ' Renames the reply and its pages to the group, so the submission
                                ' is listed as "Group n" and its tooltip can list all members.
                                o.GroupNum = groupnum + 1
                                o.User = "Group " & (groupnum + 1).ToString
                                o.UserName = "Group " & (groupnum + 1).ToString

                                ' Insert the new groups fresh info
                                For Each page As Page In o.ReceivedPages
                                    page.Owner = o.User
                                    page.OwnerList = curGroup
                                    page.OwnerNameList = theList
                                Next
                            Else
                                Log.WriteError("listUsersToFullNames returned null in UpdateRespondIfGroupRetrieval, cannot change AManagement sender to group type")
                            End If
                            Exit For 'second loop only
                        End If
                    Next
                End If

                Exit For 'first loop only
            End If
        Next

        If Not foundrequest Is Nothing Then
            RetrievalRequestList.Remove(foundrequest)
        Else
            Log.WriteError("Error in UpdateRespondIfGroupRetrieval: could not find the PanelRetrieval in the list")
        End If
    End Sub

    ' Builds a new full names list from the users list using the userdictionary
    ' Users that are not in the userdictionary, or all users if there are errors, are listed as <unknown>
    Private Function listUserToFullNames(ByVal userlist As List(Of String)) As List(Of String)
        ' Always returns a list with one entry per user, using "<unknown>" where no name is found,
        ' so callers can pair it with the group by position.
        Dim newlist As List(Of String) = Nothing
        Dim recovered As Boolean = False

        If myOptions Is Nothing OrElse myOptions.UserDictionary Is Nothing OrElse myOptions.UserDictionary.Count = 0 Then
            ' try to recover
            Try
                ' Requeries the session users in an attempt to fill the options before names are
                ' looked up.
                GenerateConnectedPartsList()
            Catch ex As Exception
                Log.WriteException(ex)
                Log.WriteError("could not use userDictionary in listUsersToFullNames, returning null")
                ' recovered is set only when the requery throws. The lookup is then skipped and
                ' every entry becomes "<unknown>".
                recovered = True
            End Try
        End If

        If Not recovered Then
            Try
                If Not myOptions Is Nothing AndAlso Not myOptions.UserDictionary Is Nothing Then
                    Dim listTemp As New List(Of String)
                    For Each userUsername As String In userlist
                        If myOptions.UserDictionary.ContainsKey(userUsername) Then
                            listTemp.Add(myOptions.UserDictionary(userUsername))
                        Else
                            listTemp.Add("<unknown>")
                        End If
                    Next
                    newlist = listTemp
                Else
                    Log.WriteError("Error in listUserToFullNames: Cannot convert to full names because userdictionary was null")
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If

        ' Revert to <unknown> entries if an error occured
        If newlist Is Nothing Then
            newlist = New List(Of String)
            For s As Integer = 0 To userlist.Count - 1
                newlist.Add("<unknown>")
            Next
        End If

        Return newlist
    End Function

    ' Appends the pages to the document specified by docID.
    ' bShouldNavigate instructs the document to navigate to the first appended page after the append
    ' keepPrivateObjects indicates whether private objects should be included in the append.
    ' removeAnimations clears the animations of the page(s) before they are added.
    ' Preconditions docID contains the guid of a document that is currently open.
    Public Shared Sub append(ByVal plist As List(Of Page), ByVal docID As Guid, ByVal bShouldNavigate As Boolean, ByVal keepPrivateObjects As Boolean, ByVal removeAnimations As Boolean)
        ' isAppending is shared and stays True for the whole append.
        isAppending = True
        Try
            Dim theDoc As frmDocument = mdiNORDEDOR.Document(docID)

            If Not theDoc Is Nothing Then
                ' Page number the first appended page will get. The +1 applies only when the
                ' notebook already has content; an empty notebook, or one holding only the audio
                ' start, keeps Book.Count. For example, 4 pages with content give 5, which
                ' JumpToPanel uses below.
                Dim endPreAppendBook As Integer = theDoc.Inboxes.dScroll.Book.Count

                If Not theDoc.Inboxes.dScroll.isVirginNotebook And Not theDoc.Inboxes.dScroll.onlyContainsAudioStart Then
                    endPreAppendBook += 1
                End If

                For indx As Integer = 0 To plist.Count - 1
                    Dim thePage As Page = plist.Item(indx)
                    ' Ensure that the page will have a unique ID.
                    thePage.UniqueID = Guid.NewGuid()

                    If removeAnimations Then
                        thePage.AnimationList.Clear()
                    End If
                    ' Show or hide the private content accordingly
                    mdiNORDEDOR.Instance.RemoveUnwantedObjectsFromPage(thePage, keepPrivateObjects)
                    'Adjust all page objects' timstamps so that they will be rendered correctly
                    'when the notebook is exported or played.
                    If theDoc.Inboxes.dScroll.currentlySyncingObjects Then
                        ' While objects are being synced, the page's timestamps are shifted by the
                        ' seconds since audioStartTime. A page appended 90 seconds after the start
                        ' receives 90.
                        Dim previousTime As DateTime = theDoc.Inboxes.dScroll.audioStartTime
                        Dim syncDiff As TimeSpan = DateTime.Now.Subtract(previousTime)
                        thePage.setAllObjectTimeStamps(syncDiff.TotalSeconds)
                    End If

                    If theDoc.Inboxes.dScroll.isVirginNotebook Or theDoc.Inboxes.dScroll.onlyContainsAudioStart Then
                        'The notebook did not contain any pages before the pushed page(s).
                        If theDoc.Inboxes.dScroll.onlyContainsAudioStart Then
                            ' Carries the first object of the existing page 1 over to the front of
                            ' the pushed page before it is pasted at position 1.
                            thePage.iList.Insert(0, theDoc.Inboxes.dScroll.Book.GetPages(1).iList(0))
                        End If
                        theDoc.transmitObj(thePage, 1)
                        theDoc.Inboxes.dScroll.PastePage(thePage, 1, True)
                        totalPanelsInPushedQueue = totalPanelsInPushedQueue + 1
                    Else
                        'The notebook did contain pages before the pushed page(s).
                        ' If there is going to be more than the image cache number of pushed pages in the document, then
                        ' add these top the cache with refresh icon on them for speed of import
                        If totalPanelsInPushedQueue >= IGNORE_IMAGE_CACHE Then
                            ' From the 51st page counted in totalPanelsInPushedQueue on, pages
                            ' skip image caching. The counter is tested here before it is
                            ' incremented below.
                            thePage.IgnoreImageCaching = True
                        End If
                        theDoc.transmitObj(thePage, TransmitInfo.AddPage)
                        theDoc.Inboxes.dScroll.AddPage(thePage)
                        ' Add the pages to the cache if there is equal to or less 
                        totalPanelsInPushedQueue = totalPanelsInPushedQueue + 1

                        ' The first IGNORE_IMAGE_CACHE (50) pages get a real filmstrip image and
                        ' later ones get the refresh placeholder. The counter is shared and is
                        ' reset to 0 only after an append from the submission list.
                        If totalPanelsInPushedQueue <= IGNORE_IMAGE_CACHE Then
                            theDoc.MyFilmStrip.addImage(thePage.UniqueID, "", theDoc.Inboxes.dScroll.PageCount, True)
                        Else
                            theDoc.MyFilmStrip.addImage(thePage.UniqueID, "Resources.Refresh", theDoc.Inboxes.dScroll.PageCount, True)
                        End If
                    End If

                Next

                ' Equals 1 when the first appended page lands on page 1. In that case the whole
                ' document is refreshed instead of jumping to a page.
                If endPreAppendBook = 1 Then
                    ' jump to relative page as appending only complete new user's submission 
                    theDoc.ExecuteCommand("mnuRefresh")
                Else
                    ' jump to first page of submission
                    If bShouldNavigate Then theDoc.Inboxes.dScroll.JumpToPanel(endPreAppendBook)
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' Placed after the Try block so that isAppending is cleared even when an exception is
        ' caught.
        isAppending = False
    End Sub

#End Region

#End Region

#Region "Part 4: Manage Submissions"
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        ' Confirm that the user really wants to remove all submissions before doing so.
        Dim result As DialogResult
        Try
            ' With nothing to clear, no prompt is shown.
            If PushedQueue.Count = 0 Then Exit Sub

            result = MessageBox.Show(Me, My.Resources.velravex.AreYouSureYouWantToClearAllSubmittedPanels, My.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If result = Windows.Forms.DialogResult.Yes Then
                If PushedQueue.Count > 0 Then
                    ' If the submission contains a page then record its GUID so that it can be
                    ' removed from all other students' lists.
                    Dim toRemove As New List(Of Guid)
                    For Each submission In PushedQueue
                        ' Only submitted panels with a SubmissionID are announced for removal.
                        ' Every entry is dropped from the local queue below either way.
                        If submission.AnswerType = AnsType.SUBMITPANEL Then
                            If Not submission.SubmissionID.Equals(Guid.Empty) Then 'Pushed items
                                toRemove.Add(submission.SubmissionID)
                                mdiNORDEDOR.Instance.StatusWindow.RemovePanelSender(submission.User)
                            End If
                        End If
                    Next
                    ' Build the command.
                    Dim removeCmd As New RemoveSubmissions(toRemove)
                    ' Transmit the command
                    ServerCon.SessionDoc.transmitCmd(removeCmd)
                End If

                ' Clear all the framework
                PushedQueue.Clear()
                mdiNORDEDOR.Instance.StatusWindow.checkPanelSynch(True)
                refreshSubmissions()
                PreviewBox.Image = Nothing
                HScrollBar1.Visible = False
                btnAppend.Enabled = False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Cursor.Current = Cursors.WaitCursor
        Dim destDoc As Guid
        Try
            If lvSubmissions.CheckedItems Is Nothing Then Exit Sub
            If cbDoc.SelectedItem.ToString = (String.Format("<..{0}..>", My.Resources.NewNotebook)) Then
                Dim tmp_dArgs As String = String.Format(My.Resources.eldemex.SubmittedWork, mdiNORDEDOR.DocIndex)
                Dim tmp_frmDoc As New frmDocument(tmp_dArgs, ServerCon.SessionX.ClassID, ServerCon.SessionDoc.ClassName, CUserType.CUserType_MODERATOR_ID, False)
                ' Selecting the new entry sends later appends to this notebook instead of creating
                ' another one.
                cbDoc.SelectedIndex = cbDoc.Items.Add(New mdiNORDEDOR.comboBI(tmp_dArgs, tmp_frmDoc.Tag))
                Dim tmp_nbName As Guid = tmp_frmDoc.Tag
                destDoc = tmp_nbName
            Else
                destDoc = (DirectCast(cbDoc.SelectedItem, mdiNORDEDOR.comboBI)).data
            End If

            ' The destination can be missing if the chosen notebook was closed after the list was
            ' filled.
            If Not mdiNORDEDOR.Document(destDoc) Is Nothing Then
                ' Create a list of submissions and answers from which to remove the items 
                Dim toRemove As New List(Of AManagement)
                ' only the first appended submission navigates to its pages
                Dim bShouldNavigate As Boolean = True
                Dim count As Integer
                For Each lvi As ListViewItem In lvSubmissions.CheckedItems
                    ' Column 3 holds the item's index into PushedQueue, not its row position, so
                    ' the lookup stays right after a column sort. The indices stay valid only
                    ' because nothing is removed from PushedQueue until this loop has finished.
                    count = lvi.SubItems(3).Text
                    countNewPushed -= 1

                    ' Add a group name to Submitted Group pushes
                    For Each page As Page In PushedQueue(count).ReceivedPages
                        ' Owner lists are kept only for group answers; other pages are appended
                        ' without them.
                        If Not PushedQueue(count).IsGroupAnswer Then
                            page.OwnerList = Nothing
                            page.OwnerNameList = Nothing
                        End If
                        page.SubmitDate = PushedQueue(count).SubmitDate.ToLocalTime().ToString(CultureInfo.CurrentCulture)
                    Next

                    ' The list item holds the index of its submission in PushedQueue, so the
                    ' PushedQueue has to stay in the order in which the list was built.
                    append(PushedQueue(count).ReceivedPages, destDoc, bShouldNavigate, ServerCon.Preferences.AllowPrivateInkImport, True)
                    mdiNORDEDOR.Instance.StatusWindow.RemovePanelSender(PushedQueue(count).User)
                    ' only allow the first appended to cause a page flip
                    bShouldNavigate = False

                    toRemove.Add(PushedQueue(count))
                Next
                ' Resets the shared counter that decides which appended pages get real filmstrip
                ' images.
                totalPanelsInPushedQueue = 0
                mdiNORDEDOR.Instance.sbpAM.Text = String.Format(My.Resources.velravex.XPanelsAccepted, lvSubmissions.CheckedItems.Count)

                ' Remove the items from the list.  
                Dim toRemoveGuids As New List(Of Guid)
                ' Removal waits until every checked item has been appended. Removing earlier would
                ' shift PushedQueue and make the indices stored in later rows point at the wrong
                ' submission.
                For Each appendedItem As AManagement In toRemove
                    PushedQueue.Remove(appendedItem)

                    If appendedItem.AnswerType = AnsType.SUBMITPANEL Then
                        If Not appendedItem.SubmissionID.Equals(Guid.Empty) Then 'Pushed items
                            toRemoveGuids.Add(appendedItem.SubmissionID)
                        End If
                    End If
                Next

                If toRemoveGuids.Count > 0 Then 'Pushed items
                    ' Build the command.
                    Dim removeCmd As New RemoveSubmissions(toRemoveGuids)
                    ' Transmit the command
                    ServerCon.SessionDoc.transmitCmd(removeCmd)
                End If
                refreshSubmissions()
                PreviewBox.Image = Nothing
                HScrollBar1.Visible = False
                btnAppend.Enabled = False
            Else
                MessageBox.Show(My.Resources.velravex.SelectedNotebookCouldNotBeFound, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            If mdiNORDEDOR.Instance.isProjectorMode Then frmProjectorMode.Instance.redraw()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ' selects the listview submission for a particular user
    Public Sub lvSubmissionSelect(ByVal userID As String)
        Try
            Dim indx As Integer = 0
            ' Searches from the newest submission, so the latest one from that user is the one
            ' checked.
            indx = PushedQueue.Count - 1
            While indx >= 0
                If PushedQueue.Item(indx).User = userID Then
                    For Each lvi As ListViewItem In lvSubmissions.Items
                        If lvi.SubItems(3).Text = indx.ToString Then lvi.Checked = True
                    Next
                    Exit While
                End If
                indx = indx - 1
            End While
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ' enable/disable append buttons according to CheckedItems.Count <> 0
    Private Sub lvSubmissions_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvSubmissions.ItemCheck
        Try
            ' ItemCheck fires before the new state is applied, so CheckedItems still leaves this
            ' change out. The count is moved by one to match the state about to be set.
            Dim currentCheckCount As Integer = lvSubmissions.CheckedItems.Count
            If e.NewValue = CheckState.Checked Then
                currentCheckCount += 1
            Else
                currentCheckCount -= 1
            End If
            ' Selecting the row shows its preview through lvSubmissions_SelectedIndexChanged.
            lvSubmissions.Items(e.Index).Selected = True
            activateAppendButtons(currentCheckCount <> 0)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ' activates/deactivates appendbuttons
    Private Sub activateAppendButtons(ByVal val As Boolean)
        btnAppend.Enabled = val
    End Sub

    ' Refreshes the list of submissions
    Public Sub refreshSubmissions()
        Try
            If ServerCon.Preferences.StatusUseNames Then
                lvSubmissions.Columns(0).Text = My.Resources.velravex.Name
            Else
                lvSubmissions.Columns(0).Text = My.Resources.UserID
            End If

            ' Rebuilding renumbers every row from its current position in PushedQueue, which keeps
            ' the stored indices in step after removals.
            lvSubmissions.Items.Clear()
            For indx As Integer = 0 To PushedQueue.Count - 1
                Dim cmd As AManagement = PushedQueue.Item(indx)
                AddPushToList(cmd, indx)
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Public Sub NewSubmission(ByVal cmd As AManagement)
        ' Must run after the submission has been added to PushedQueue, so that its index is the
        ' last one.
        Dim ind As Integer = PushedQueue.Count - 1
        AddPushToList(cmd, ind)
    End Sub

    Private Sub AddPushToList(ByVal cmd As AManagement, ByVal index As Integer)
        Try
            Dim pagerepresentation As String = ""

            If Not cmd.RequestedPages Is Nothing AndAlso cmd.RequestedPages.Count <> 0 Then
                If cmd.RequestedPages.Count > 1 Then
                    ' A range is shown by its first and last requested page, so 3, 4, 5 becomes "3
                    ' - 5".
                    pagerepresentation = cmd.RequestedPages.Item(0) & " - " & cmd.RequestedPages.Item(cmd.RequestedPages.Count - 1)
                Else
                    pagerepresentation = cmd.RequestedPages.Item(0)
                End If
            End If

            ' The fourth value is the PushedQueue index. With only three columns it is never
            ' shown, but it travels with the row when the list is sorted.
            Dim listitem As String() = If(ServerCon.Preferences.StatusUseNames,
                                         New String() {cmd.UserName, pagerepresentation, cmd.SubmitDate.ToLocalTime.ToShortTimeString, index.ToString},
                                         New String() {cmd.User, pagerepresentation, cmd.SubmitDate.ToLocalTime.ToShortTimeString, index.ToString})
            If cmd.IsGroupAnswer Then
                listitem(0) = "Group " & cmd.GroupNum
            End If

            lvSubmissions.Items.Add(New ListViewItem(listitem))
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ' Draw the submission in the preview section
    Public Sub DrawPreview(ByVal EntryNum As Integer, ByVal offset As Integer)
        ' theBox is shared by all instances and is created once, on the first preview.
        If theBox Is Nothing Then theBox = New PrintBox(False, 35)
        Try
            lastEntrynum = EntryNum
            lastOffset = offset

            ' The previous preview image is disposed before a new one replaces it.
            If Not PreviewBox.Image Is Nothing Then
                PreviewBox.Image.Dispose()
            End If

            theBox.UseName(ServerCon.Preferences.StatusUseNames)

            ' Renders the page to an image file and copies it into the preview
            Dim thePage As Page = PushedQueue(EntryNum).ReceivedPages(offset)
            ' The page number drawn on the image is firstPanel + offset; firstPanel 3 and offset 1
            ' give page 4.
            Dim fPath As String = theBox.createImageFromPage(thePage, (offset + firstPanel), Nothing, Nothing, True)

            ' Bitmap.FromFile keeps the file locked until the bitmap is disposed. The image is
            ' therefore copied into a new bitmap and the file-backed one is disposed at once.
            Dim bmp As Bitmap = Bitmap.FromFile(fPath)
            Dim newbmp As New Bitmap(bmp.Width, bmp.Height)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newbmp)
            g.DrawImage(bmp, 0, 0)
            g.Dispose()
            g = Nothing
            bmp.Dispose()
            bmp = Nothing
            PreviewBox.Image = Nothing
            PreviewBox.Image = newbmp
            newbmp = Nothing
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub clmHeader_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
      Handles lvSubmissions.ColumnClick
        lvSubmissions.ListViewItemSorter = lvwColumnSorter

        If e.Column = 0 Then                              ' Perform the string sort on column one. 
            lvwColumnSorter.SortAs = SortType.StringType
        Else
            If e.Column = 1 Then                          ' Perform the Range sort on column two. 
                lvwColumnSorter.SortAs = SortType.RangeType
            Else
                If e.Column = 2 Then
                    lvwColumnSorter.SortAs = SortType.DateType
                End If
            End If
        End If

        ' Clicking the current sort column reverses the order, and a new column starts ascending.
        If e.Column = lvwColumnSorter.ColumnIndex Then
            If lvwColumnSorter.Sorting = SortOrder.Ascending Then
                lvwColumnSorter.Sorting = SortOrder.Descending
            Else
                lvwColumnSorter.Sorting = SortOrder.Ascending
            End If

        Else
            lvwColumnSorter.ColumnIndex = e.Column
            lvwColumnSorter.Sorting = SortOrder.Ascending
        End If

        lvSubmissions.Sort()

        ' close column limiting conditional
        lvwColumnSorter.SortAs = SortType.NoType
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            ' drawstatus stays False until the last item, so only the last selection draws a
            ' preview. With MultiSelect off, each Selected = True moves the selection and would
            ' otherwise redraw.
            drawstatus = False ' don't draw preview yet
            For count As Integer = 0 To lvSubmissions.Items.Count - 1
                If count = lvSubmissions.Items.Count - 1 Then drawstatus = True
                lvSubmissions.Items(count).Selected = True
                lvSubmissions.Items(count).Checked = True
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click
        ' Unselects all of the Items
        Try
            drawstatus = False ' don't draw preview here
            For count As Integer = 0 To lvSubmissions.Items.Count - 1
                lvSubmissions.Items(count).Checked = False
                lvSubmissions.Items(count).Selected = False
            Next

            PreviewBox.Image = Nothing
            HScrollBar1.Visible = False

            ' Previews are allowed again once the list has been cleared.
            drawstatus = True
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ' Clears any tooltips when the mouse leaves the listview
    Private Sub lvSubmissions_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSubmissions.MouseLeave
        ToolTip1.Hide(Me)
        lastIndexMousedOver = -1
    End Sub

    ' Track the cell that is moused over for a tooltip
    Dim lastIndexMousedOver As Integer = -1
    ' Handles the moving of the mouse on the sender listview control
    Private Sub lvSubmissions_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvSubmissions.MouseMove
        Try

            Dim selectedItem As ListViewHitTestInfo = lvSubmissions.HitTest(e.Location)

            Dim itemNum As Integer = -1
            Dim shouldHideToolTip As Boolean = True
            Try
                If Not selectedItem.Item Is Nothing Then
                    itemNum = System.Convert.ToInt32(selectedItem.Item.SubItems(3).Text)

                End If

                ' Tooltips appear only over the first column and only once per row.
                ' lastIndexMousedOver is shared with connParts_MouseMove and is reset to -1 on
                ' mouse leave.
                If Not selectedItem.SubItem Is Nothing AndAlso selectedItem.Item.SubItems.IndexOf(selectedItem.SubItem) = 0 Then
                    If itemNum = lastIndexMousedOver Then
                        'There is a tooltip being shown for the same object, so don't show another.
                        Exit Sub
                    Else
                        lastIndexMousedOver = itemNum
                    End If

                    Dim aMan As AManagement

                    ' The index read from the row is checked against PushedQueue before use.
                    If itemNum >= 0 And itemNum < PushedQueue.Count Then
                        aMan = PushedQueue(itemNum)
                        If aMan.IsGroupAnswer Then
                            Dim groupnum As Integer = aMan.GroupNum

                            ' Select the first pages group for now.
                            Dim theList As List(Of String) = Nothing
                            For Each p As Page In aMan.ReceivedPages
                                If Not ServerCon.Preferences Is Nothing AndAlso ServerCon.Preferences.StatusUseNames Then
                                    theList = p.OwnerNameList
                                Else
                                    theList = p.OwnerList
                                End If

                                If Not theList Is Nothing Then Exit For
                            Next

                            If Not theList Is Nothing Then
                                Dim toolTipString As String = String.Format(My.Resources.velravex.GroupName, groupnum.ToString)
                                For Each user As String In theList
                                    toolTipString += user + Environment.NewLine
                                Next
                                ToolTip1.Show(toolTipString, gbSubmissions, New Point(gbSubmissions.Width, 0))
                                shouldHideToolTip = False
                            End If

                        End If
                    End If

                End If

            Catch ex As Exception
                Log.WriteException(ex)
                shouldHideToolTip = True
            End Try

            If shouldHideToolTip Then
                ToolTip1.Hide(Me)
                lastIndexMousedOver = -1
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub lvSubmissions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSubmissions.SelectedIndexChanged
        Try
            ' Also held back while drawstatus is False, so Select All draws only once.
            If lvSubmissions.SelectedIndices.Count > 0 And drawstatus = True Then
                Dim indx As String = lvSubmissions.SelectedItems(0).SubItems(3).Text
                Dim selectedSubmission As AManagement = PushedQueue(CType(indx, Integer))
                firstPanel = selectedSubmission.RequestedPages(0)
                Dim lastPanel As Integer = selectedSubmission.RequestedPages(selectedSubmission.RequestedPages.Count - 1)
                Dim difference As Integer = lastPanel - firstPanel + 1

                ' Value is reset to 1 before Maximum changes, so it never lies outside the new
                ' range. LargeChange is 1, so the bar can actually reach Maximum.
                HScrollBar1.Value = 1
                ' One scroll step per requested page. Pages 3 to 6 give difference 4 and values 1
                ' to 4, and HScrollBar1_ValueChanged previews offset Value - 1. This treats
                ' RequestedPages as running contiguously from its first entry to its last.
                HScrollBar1.Maximum = difference

                If difference > 1 Then
                    HScrollBar1.Visible = True
                Else
                    HScrollBar1.Visible = False
                End If

                DrawPreview(CType(indx, Integer), 0)
            Else
                PreviewBox.Image = Nothing
                HScrollBar1.Visible = False
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        If lvSubmissions.SelectedIndices.Count > 0 Then
            Dim indx As String = lvSubmissions.SelectedItems(0).SubItems(3).Text
            ' Scroll value 1 is the first requested page, so the offset is Value - 1.
            DrawPreview(CType(indx, Integer), HScrollBar1.Value - 1)
        End If
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
    End Sub

    ' Handles the image return from the sender 
    Private Sub ProcessImageReturn(ByVal aob As AsyncCallObj)
        Dim d As New AsyncReturnDelegate(AddressOf pImageReturn)
        ' Invoke runs the handler on the form's UI thread and blocks until it finishes.
        Me.Invoke(d, New Object() {aob})
    End Sub

    ' Handles the image return from the sender 
    Private Sub pImageReturn(ByVal aob As AsyncCallObj)
        Try
            ' Redraws only when a row is selected and the returned object belongs to the page now
            ' shown in the preview.
            If lvSubmissions.SelectedIndices.Count > 0 And aob.Tran = 14 Then
                Dim thePage As Page = PushedQueue(lastEntrynum).ReceivedPages(lastOffset)
                If thePage.GetItems.IndexOf(aob.obj_1) <> -1 Then
                    DrawPreview(lastEntrynum, lastOffset)
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub UserNamePreferenceChangedHandler(ByVal value As Boolean)
        refreshSubmissions()
        GeneratePartsList()

        ' The cached preview shows names or IDs under the old preference, so it is dropped.
        If Not PreviewBox Is Nothing AndAlso Not PreviewBox.Image Is Nothing Then
            PreviewBox.Image.Dispose()
            PreviewBox.Image = Nothing
        End If
    End Sub

#End Region

#Region "Part 3 Random Button"

    Private Sub numRndUser_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numRndUser.ValueChanged
        'Keep the numeric from being larger than the number of available users to select from
        If numRndUser.Value > userTotal Then numRndUser.Value = userTotal
    End Sub

    Private Sub btnRandom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRandom.Click
        Try
            ' Clear all selected connected users first
            For indx As Integer = 0 To connParts.Items.Count - 1
                connParts.SetItemChecked(indx, False)
            Next

            ' Worked example: with 5 entries and numRndUser 3, indices 0 to 4 are shuffled by
            ' ordering on new GUIDs, and the first three shuffled indices are checked.
            Dim selectedUserTotal As Integer = CType((numRndUser.Value - 1), Integer)
            ' Upper bound of the index array, one less than the number of entries.
            Dim userTotalLeft As Integer = userTotal - 1
            Dim result(userTotalLeft) As Integer

            For indx As Integer = 0 To userTotalLeft
                result(indx) = indx
            Next

            ' LINQ statement that randomly orders the set of Integers
            Dim ListRnd() As Integer = (From num In result Order By Guid.NewGuid() Select num).ToArray()

            ' See how many students to retrieve from connParts
            For indx As Integer = 0 To selectedUserTotal
                ' The loop is bounded by numRndUser, which is held at or below userTotal, so it
                ' stays within ListRnd.
                connParts.SetItemChecked(ListRnd(indx), True)
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Fires both when rbUsers is checked and when it is unchecked, so every switch between users
    ''' and groups rebuilds the list and checks all entries.
    ''' </summary>
    Private Sub rbUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUsers.CheckedChanged
        GeneratePartsList()
        SelectAllRetrieve()
    End Sub


    ' enables the Groups radio button if the page numbers entered correspond to a group page
    Private Sub numSinglePan_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numSinglePan.ValueChanged
        ' Repeats the group-page check whenever the single page changes.
        If optSingle.Checked Then
            rbGroups.Enabled = frmGroupControl.PanelRangeIsGroup(numSinglePan.Value, numSinglePan.Value)
        End If
    End Sub

    ' if groups get disabled and they have them selected change to users 
    Private Sub rbGroups_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGroups.EnabledChanged
        ' Also covers disabling by the page-range checks; the switch to users rebuilds connParts
        ' through rbUsers_CheckedChanged.
        If Not rbGroups.Enabled AndAlso rbGroups.Checked Then
            rbUsers.Checked = True
        End If
    End Sub

    Private Sub connParts_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles connParts.MouseLeave
        ToolTip1.Hide(Me)
        lastIndexMousedOver = -1
    End Sub

    ' handles the generation of tool tips in the connparts box
    Private Sub connParts_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles connParts.MouseMove
        Dim shouldHideToolTip As Boolean = True
        If rbGroups.Checked Then
            Try
                Dim selectedItem As Integer = connParts.IndexFromPoint(e.Location)
                ' Same row as last time, so the tooltip is already showing.
                If selectedItem = lastIndexMousedOver Then
                    'There is a tooltip being shown for the same object, so don't show another.
                    Exit Sub
                Else
                    lastIndexMousedOver = selectedItem
                End If
                'Show tooltip with the list of group members
                If selectedItem >= 0 And selectedItem < connParts.Items.Count Then


                    ' A heading that does not match makes Result throw. This is caught below and
                    ' the tooltip stays hidden.
                    Dim groupregex As New Regex("^Group (?<num>\d+) \(")
                    Dim groupnum As String = groupregex.Match(CType(connParts.Items(selectedItem), String)).Result("${num}")
                    Try
                        Dim index As Integer = System.Convert.ToInt32(groupnum) - 1
                        If index >= 0 AndAlso ServerCon.groupList.Count > index Then
                            Dim toolTipString As String = String.Format(My.Resources.velravex.GroupName, groupnum)
                            Dim theList As List(Of String)
                            If Not ServerCon.Preferences Is Nothing AndAlso ServerCon.Preferences.StatusUseNames Then
                                theList = listUserToFullNames(ServerCon.groupList(index))
                            Else
                                theList = ServerCon.groupList(index)
                            End If

                            If Not theList Is Nothing Then
                                For Each user As String In theList
                                    toolTipString += user + Environment.NewLine
                                Next

                                ToolTip1.Show(toolTipString, gbPartsRetrieve, New Point(gbPartsRetrieve.Width, 0))
                                shouldHideToolTip = False
                            Else
                                Log.WriteError("theList was nothing in connParts_MouseMove: could not generate tooltip with work group members.")
                            End If

                        End If

                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try

                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If

        If shouldHideToolTip Then
            ToolTip1.Hide(Me)
            lastIndexMousedOver = -1
        End If
    End Sub

    Private Sub gbSubmissions_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbSubmissions.Enter

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub lbTotalUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbTotalUser.Click

    End Sub

    Private Sub lblRetrievingMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRetrievingMessage.Click

    End Sub
End Class

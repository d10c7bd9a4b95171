Imports NordeDor.ElviLio.Monitor
Imports NordeDor.Common
Public Class frmMonitorTakenWksDialog


    Public dsTakenUsers As DataSet
    Public m_mcr As MCRClass
    Dim dv As DataView
    ''' <summary>
    ''' Loop error codes only set DialogResult to Abort; this stays 0 unless there is no MCR or an
    ''' exception occurs.
    ''' </summary>
    Public retCode As Integer = 0

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dsTakenUsers = New DataSet
        m_mcr = Nothing

    End Sub

    Public Sub New(ByRef m As MCRClass, ByRef ds As DataSet)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_mcr = m
        'copies the dataset to this objects ds.
        dsTakenUsers = ds

    End Sub

    Private Sub frmMonitorTakenWksDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_mcr Is Nothing Then
            retCode = Errors.ERR_MCR_NOTACTIVE
            ' Setting DialogResult during Load closes the dialog, but the rest of Load still runs.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

        If Not dsTakenUsers.Tables.Count = 0 Then
            dv = dsTakenUsers.Tables(0).DefaultView
            dv.Sort = "duserid ASC"
            If Srv.ServerVersionNumber < 5050700 Then
                Me.Label2.Text = My.Resources.Resources.UserCurrentMonitoringInstructor
                'loops through each row in the dataset
                Dim strTest As String = "{0} - ({1})"
                Dim item As String = String.Empty

                Dim i As Integer
                For i = 0 To dsTakenUsers.Tables(0).Rows.Count - 1
                    item = String.Format(strTest, dv.Item(i)("duserid").ToString(), dv.Item(i)("owner").ToString())
                    'adds it to the list
                    Me.chkLstUsers.Items.Add(item)
                Next

            Else
                Me.Label2.Text = My.Resources.Resources.UserCurrentMonitoringInstructorClass
                ' Example item: "s01 - (t01: 7B)", with full names used instead when
                ' StatusUseNames is set.
                Dim strTest As String = "{0} - ({1}: {2})"
                Dim item As String = String.Empty
                Dim i As Integer
                For i = 0 To dsTakenUsers.Tables(0).Rows.Count - 1
                    If Preferences.StatusUseNames = False Then
                        item = String.Format(strTest, dv.Item(i)("duserid").ToString(), dv.Item(i)("owner").ToString(), dv.Item(i)("class_name"))
                    Else
                        item = String.Format(strTest, dv.Item(i)("fullname").ToString(), dv.Item(i)("owner_fullname").ToString(), dv.Item(i)("class_name"))
                    End If
                    Me.chkLstUsers.Items.Add(item)
                Next
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            If Me.chkLstUsers.CheckedItems.Count = 0 Then 'Make sure that at least 1 student has been selected
                ' Choosing OK here goes on to answer every student with the box unticked.
                Dim result As System.Windows.Forms.DialogResult = MessageBox.Show(Me, My.Resources.Resources.NoSelectedUsersToControl, My.Resources.Resources.NoSelectedWorkstations, MessageBoxButtons.OKCancel)
                If result = System.Windows.Forms.DialogResult.OK Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    ' Exit Sub still runs the Finally block, which leaves the expected count alone
                    ' while the dialog stays open.
                    Exit Sub
                End If

            End If

            Dim ret_code As Integer = 0
            Dim i As Integer
            Dim checkchanged As Boolean
            Dim student_guid As Guid
            Dim item As String

            Try
                'Loops through each checkbox and sends out the take control if necessary.
                'If the workstation is checked, then the ret_code will equal the value of the return from the Answer Take Control Function.
                'As long as the ret_code is zero it will continue to ask for control for the other students.  If one becomes non-zero, then
                'the loop is exited.
                For i = 0 To chkLstUsers.Items.Count - 1
                    ' List index i is taken as the row of the sorted view at i, since Load added
                    ' the items in that order; changing the sort or adding items elsewhere breaks
                    ' this.
                    item = dv.Item(i)("duserid").ToString()
                    student_guid = New Guid(dv.Item(i)("whoid").ToString())
                    checkchanged = chkLstUsers.GetItemChecked(i)
                    ' Every listed student gets an answer, checked or not, with the tick state
                    ' passed as the second argument.
                    ret_code = m_mcr.AnswerTakeControl(student_guid, checkchanged)
                    If Not (ret_code = 0) Then
                        ' Students after the first non-zero code get no answer at all.
                        Exit For
                    End If
                Next
                'If any of the actions returned a error code, set to exit this dialog with the appropriate return value.
                If Not (ret_code = 0) Then
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                Else
                    'Success, exit dialog with normal exit value.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            Catch ex As Exception
                Log.WriteException(ex)
                Me.retCode = Errors.ERR_MCR_TAKEN_WKS_PROCESSING
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End Try
        Finally
            'once the dialog closes, set the expected workstation count to the default whether it happened or not.
            If Not Me.DialogResult = Windows.Forms.DialogResult.None Then
                m_mcr.ExpectedWorkstationCount -= (chkLstUsers.Items.Count - chkLstUsers.CheckedItems.Count)
                'If we have gone under 1 workstation, set value to 1 (aka our instructor)
                If (m_mcr.ExpectedWorkstationCount < 1) Then
                    ' Unticked items are removed from the count, e.g. expected 3, five listed, one
                    ' ticked gives 3 - 4 = -1, raised to 1.
                    m_mcr.ExpectedWorkstationCount = 1
                End If
            End If
        End Try
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        ' Detached so each SetItemChecked below does not reset chkAll while the loop runs.
        RemoveHandler Me.chkLstUsers.ItemCheck, AddressOf Me.chklstusers_itemCheck
        Dim i As Integer
        For i = 0 To Me.chkLstUsers.Items.Count - 1
            Me.chkLstUsers.SetItemChecked(i, chkAll.Checked)
        Next
        AddHandler Me.chkLstUsers.ItemCheck, AddressOf Me.chklstusers_itemCheck

    End Sub

    Private Sub chklstusers_itemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkLstUsers.ItemCheck
        ' ItemCheck fires before the item's state changes, so the count is corrected by the new
        ' state. Detached so setting chkAll here does not tick or untick every item.
        RemoveHandler Me.chkAll.CheckedChanged, AddressOf Me.chkAll_CheckedChanged
        If Me.chkLstUsers.CheckedItems.Count + If(e.NewValue = CheckState.Checked, 1, -1) = Me.chkLstUsers.Items.Count Then
            Me.chkAll.Checked = True
        Else
            Me.chkAll.Checked = False
        End If
        AddHandler Me.chkAll.CheckedChanged, AddressOf Me.chkAll_CheckedChanged
    End Sub
End Class

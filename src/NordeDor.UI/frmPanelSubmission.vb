' Copies a chosen range of pages from an open document window, strips per-page extras and tags
' each copy with an owner, anonymous or group identity, then wraps the pages in a submission
' command and transmits it over the session. Load fills the document list, sizes the page-range
' spinners from the selected document and hooks the main window's events; Closing unhooks them and
' clears the shared instance. The spinners keep start no greater than end. The anonymous and group
' boxes exclude each other, and a disabled box is always unchecked.
Imports NordeDor.Common


Public Class frmPanelSubmission
    ''' <summary>
    ''' Set only by submit when the document is found; the Submit button shows it after closing, so
    ''' a missing document shows the previous text.
    ''' </summary>
    Dim NotifyMessage As String = ""
    ''' <summary>
    ''' Assigned in Load and reset in Closing or when Load fails, so instance is Nothing before the
    ''' form loads and after it closes.
    ''' </summary>
    Private Shared m_Instance As frmPanelSubmission = Nothing 'Use this variable to reference this singleton
#Region "UI Functions for selecting pages, doc, etc"

    Friend Shared ReadOnly Property instance() As frmPanelSubmission
        Get
            Return m_Instance
        End Get
    End Property


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Friend Sub submit(ByVal NotebookID As Guid, ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal AsAnon As Boolean, ByVal AsGroup As Boolean)

        Dim i As Integer
        Dim SubmittedPages As List(Of ElviLio.Controls.Page) = New List(Of ElviLio.Controls.Page)
        Dim SubmittedPageNumbers As List(Of Integer) = New List(Of Integer)
        ' The inclusive page-number list is built first because both document checks below take it
        ' before any page is copied; for start 3 and end 5 it holds 3, 4, 5.
        For i = startIndex To endIndex
            SubmittedPageNumbers.Add(i)

        Next
        Dim d As frmDocument = mdiNORDEDOR.Document(NotebookID)
        ' With no matching document nothing is transmitted and NotifyMessage is left unchanged.
        If d IsNot Nothing Then
            d.CheckTextForAM(SubmittedPageNumbers)
            d.CheckImagesForSynch(SubmittedPageNumbers)
            Dim p As ElviLio.Controls.Page
            For i = startIndex To endIndex
                ' All edits below go to the result of Copy, not to the page held by the open book.
                p = CType(d.Inboxes.dScroll.Book.GetPages(i).Copy(), ElviLio.Controls.Page)
                p.RemoveAudioReferences()
                ' Each submitted copy gets a new identifier.
                p.UniqueID = Guid.NewGuid
                If AsAnon Then
                    p.Owner = String.Empty
                    p.OwnerName = String.Empty
                    p.IsAnonymous = True
                Else
                    p.Owner = User.strUserID
                    ' Gives "Last, First", or "None, None" when both names are empty; a last name
                    ' alone gives "Last, ".
                    p.OwnerName = CType(IIf(User.strLastName.Equals(String.Empty) And User.strFirstName.Equals(String.Empty), "None, None", User.strLastName & ", " & User.strFirstName), String)
                End If
                ' Group owner lists are set only when a session exists; otherwise the copy keeps
                ' whatever lists it had.
                If AsGroup AndAlso SessionX IsNot Nothing Then
                    p.OwnerList = SessionX.GroupMembers
                    p.OwnerNameList = SessionX.GroupMembersFull
                End If
                p.FootNotes = Nothing
                p.margin = Nothing
                SubmittedPages.Add(p)
            Next

            ' Sender identity follows the same name rule; anonymous submissions replace both ID
            ' and name with the resource text.
            Dim Name As String = CType(IIf(User.strLastName.Equals(String.Empty) And User.strFirstName.Equals(String.Empty), "None, None", User.strLastName & ", " & User.strFirstName), String)
            Dim UserID As String = User.strUserID
            If AsAnon Then
                UserID = My.Resources.velravex.Anonymous
                Name = My.Resources.velravex.Anonymous
            End If
            Dim Answer As ElviLio.Commands.AManagement = New ElviLio.Commands.AManagement(ElviLio.Commands.AnsType.Submission, UserID, Name, SubmittedPages, SubmittedPageNumbers)
            If AsGroup AndAlso SessionX IsNot Nothing Then
                Answer.GroupNum = SessionX.Group
            End If
            ' The envelope is built from User.strUserID whatever AsAnon is; anonymity is carried
            ' inside Answer.
            Dim DataInfo As ElviLio.SessionDataInfo = New ElviLio.SessionDataInfo(User.strUserID, Answer)
            DataInfo.nToUserType = ElviLio.SessionDataInfo.ToUserType.ClientOnly
            SessionX.Transmit(DataInfo)
            ' Several pages give a range message from the first and last numbers (3 and 5 above);
            ' one page gives the single-page message.
            NotifyMessage = CStr(IIf(SubmittedPageNumbers.Count > 1, String.Format(My.Resources.velravex.SubmittedRange,
                                                                              SubmittedPageNumbers(0),
                                                                              SubmittedPageNumbers(SubmittedPageNumbers.Count - 1),
                                                                              d.Text),
                                String.Format(My.Resources.velravex.SubmittedPage,
                                               SubmittedPageNumbers(0),
                                               d.Text)))

        End If
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' The selected item's data is the document window's Guid taken from its Tag in
        ' createDocList; submit runs before Close so NotifyMessage is ready for the tray notice.
        submit(CType(cbDocs.SelectedItem, mdiNORDEDOR.comboBI).data, CInt(nudStartIndex.Value), CInt(nudEndIndex.Value), chkAnon.Checked, chkGroup.Checked)
        Me.Close()
        mdiNORDEDOR.Instance.ShowNotifyIcon(NotifyMessage)
    End Sub


    ''' <summary>
    ''' Routed through the Cancel button so main-window close requests take the same path as a user
    ''' cancel.
    ''' </summary>
    Private Sub closewindow()
        btnCancel.PerformClick()
    End Sub
    ''' <summary>
    ''' Hooked in Load; refreshes the spinner limits on reactivation, as the document's page count
    ''' may have changed.
    ''' </summary>
    Private Sub frmSubmitAnswer_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        setNuds()
    End Sub

    ''' <summary>
    ''' Minimums are set before the list is filled, and the ValueChanged handlers are attached only
    ''' after the spinners hold the active page, so that initial assignment triggers no clamping.
    ''' Any failure logs, clears the instance and closes the form.
    ''' </summary>
    Private Sub frmSubmitAnswer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_Instance = Me

            nudStartIndex.Minimum = CDec(1)
            nudEndIndex.Minimum = CDec(1)

            createDocList()

            setNuds()

            If TypeOf (mdiNORDEDOR.Instance.ActiveMdiChild) Is frmDocument Then
                ' An active page above the new maximum makes NumericUpDown throw, which the Catch
                ' below handles by closing.
                nudStartIndex.Value = CType(CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes, ElviLio.Controls.BaseBox).dScroll.activePage
                nudEndIndex.Value = CType(CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes, ElviLio.Controls.BaseBox).dScroll.activePage
            End If

            AddHandler nudEndIndex.ValueChanged, AddressOf nudEndIndex_ValueChanged
            AddHandler nudStartIndex.ValueChanged, AddressOf nudStartIndex_ValueChanged
            AddHandler Activated, AddressOf frmSubmitAnswer_Activated
            AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
            AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
            AddHandler mdiNORDEDOR.Instance.WorkGroupsChanged, AddressOf WorkGroupsChanged

            chkAnon.Enabled = SessionX.bAllowAnonAM
            chkGroup.Enabled = CanSendAsGroup

        Catch ex As Exception
            Log.WriteException(ex)
            m_Instance = Nothing
            Me.Close()
        End Try
    End Sub

    Private Sub nudEndIndex_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Keeps end at or above start: with start 4, lowering end to 2 resets it to 4.
        If nudEndIndex.Value < nudStartIndex.Value Then nudEndIndex.Value = nudStartIndex.Value
        chkGroup.Enabled = CanSendAsGroup
    End Sub

    Private Sub nudStartIndex_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If nudStartIndex.Value > nudEndIndex.Value Then nudStartIndex.Value = nudEndIndex.Value
        chkGroup.Enabled = CanSendAsGroup
    End Sub

    Private Sub setNuds()
        Try
            ' Reads the page count of the document selected in the list; a missing selection or
            ' document is logged and closes the form.
            Dim numPages As Integer = CType(mdiNORDEDOR.Document(CType(cbDocs.SelectedItem, mdiNORDEDOR.comboBI).data).Inboxes, ElviLio.Controls.BaseBox).dScroll.PageCount
            If numPages > 0 Then
                nudStartIndex.Maximum = CDec(numPages)
                nudEndIndex.Maximum = CDec(numPages)
            Else
                ' A document with no pages still allows page 1, matching the minimum set in Load.
                nudStartIndex.Maximum = CDec(1)
                nudEndIndex.Maximum = CDec(1)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Each entry pairs a document window's title with the Guid in its Tag. With no document
    ''' windows, setting index 0 throws and Load's Catch closes the form.
    ''' </summary>
    Private Sub createDocList()
        Dim frm As Form
        cbDocs.Items.Clear()
        cbDocs.BeginUpdate()
        For Each frm In mdiNORDEDOR.Instance.MdiChildren
            If TypeOf (frm) Is frmDocument Then
                cbDocs.Items.Add(New mdiNORDEDOR.comboBI(CType(frm, frmDocument).Text, CType(frm.Tag, Guid)))
            End If
        Next
        cbDocs.EndUpdate()
        cbDocs.SelectedIndex = 0
        ' Prefers the active document over the first entry when it is a document window.
        If TypeOf (mdiNORDEDOR.Instance.ActiveMdiChild) Is frmDocument Then
            For Each node As mdiNORDEDOR.comboBI In cbDocs.Items
                If node.data = CType(CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Tag, Guid) Then
                    cbDocs.SelectedItem = node
                End If
            Next
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Unhooks the main window's events, which otherwise keep calling into this form after it
    ''' closes.
    ''' </summary>
    Private Sub frmSubmitAnswer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.WorkGroupsChanged, AddressOf WorkGroupsChanged
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub cbDocs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDocs.SelectedIndexChanged
        setNuds()
    End Sub

    Private Sub chkGroup_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroup.CheckedChanged
        Try
            ' Group submission excludes anonymity, so anonymous is disabled while group is checked
            ' and otherwise follows the session's permission.
            If chkGroup.Checked Then
                chkAnon.Enabled = False
            Else
                chkAnon.Enabled = SessionX IsNot Nothing AndAlso SessionX.bAllowAnonAM
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disabling the box also unchecks it, so submit never receives a group flag the user can't see
    ''' or change.
    ''' </summary>
    Private Sub chkGroup_EnabledChanged(sender As Object, e As EventArgs) Handles chkGroup.EnabledChanged
        If Not chkGroup.Enabled Then
            chkGroup.Checked = False
        End If
    End Sub

    Private ReadOnly Property CanSendAsGroup As Boolean
        Get
            ' Group submission needs three things: the active window is the session document,
            ' frmGroupControl accepts the page range as a group, and the session has at least one
            ' group member.
            If mdiNORDEDOR.Instance.ActiveMdiChild IsNot SessionDoc OrElse Not frmGroupControl.PanelRangeIsGroup(CInt(nudStartIndex.Value), CInt(nudEndIndex.Value)) OrElse
                Not (SessionX IsNot Nothing AndAlso SessionX.GroupMembers IsNot Nothing AndAlso SessionX.GroupMembers.Count > 0) Then Return False
            Return True
        End Get
    End Property

    Private Sub WorkGroupsChanged()
        ' Also stays disabled while anonymous is checked, keeping the two options exclusive after
        ' a group change.
        chkGroup.Enabled = CanSendAsGroup AndAlso Not chkAnon.Checked
    End Sub

    Private Sub chkAnon_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnon.CheckedChanged
        Try
            If chkAnon.Checked Then
                chkGroup.Enabled = False
            Else
                chkGroup.Enabled = CanSendAsGroup
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub chkAnon_EnabledChanged(sender As Object, e As EventArgs) Handles chkAnon.EnabledChanged
        ' Unchecking on disable keeps an anonymous flag from reaching submit once the session or
        ' group state disables it.
        If Not chkAnon.Enabled Then chkAnon.Checked = False
    End Sub
End Class

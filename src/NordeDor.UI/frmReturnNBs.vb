' Returns the pages of the current document to their owners, as one notebook per owner in a chosen
' class. The constructor fills the class combo from the server. Load preselects and locks the
' document's own class and proposes a dated name. OK groups the document's pages by owner, checks
' the name once against the server, then saves a notebook for each owner and reports how many
' saves succeeded and failed. The combo's first entry is always the liSelectClass placeholder when
' loading got that far, and OK refuses it.
Imports NordeDor.ElviLio.Controls

Public Class frmReturnNBs
    'Provides a simple class to track the Item Text and Value for our combobox
    Dim bHasClasses As Boolean = False
    Private Class ListItem
        Dim _gClassID As System.Guid
        Public Text As String
        Public Sub New(ByVal description As String, ByVal pClassID As System.Guid)
            _gClassID = pClassID
            Text = description
        End Sub
        'Overrides ToString because otherwise the Class Name is displayed instead of the text
        Public Overrides Function ToString() As String
            Return Text
        End Function
        'Readonly values so we can't change the item within the combobox by changing these values
        Public ReadOnly Property ClassID() As System.Guid
            Get
                Return _gClassID
            End Get
        End Property
        Public ReadOnly Property Display() As String
            Get
                Return Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Placeholder entry carrying Guid.Empty; btnOK recognises it by reference, not by its ID.
    ''' </summary>
    Dim liSelectClass As New ListItem(My.Resources.Resources.SelectClass, System.Guid.Empty)
    ''' <summary>
    ''' Last server code from FillClasses; 0 means the class list was fetched.
    ''' </summary>
    Public RetCode As Integer = 0
    Private currentDoc As frmDocument
    Sub New(ByVal doc As frmDocument)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        currentDoc = doc
        ' A False result only ends constructor work; the form still opens, possibly with an empty
        ' or placeholder-only combo.
        If Not FillClasses() Then
            Exit Sub
        End If
    End Sub

    Private Sub frmReturnNBs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim class_id As Guid
        class_id = currentDoc.ClassID

        ' A document without a class leaves the combo as FillClasses set it and enabled.
        If Not class_id.Equals(Guid.Empty) Then
            For Each item As ListItem In cbClass.Items
                If item.ClassID.Equals(currentDoc.ClassID) Then
                    cbClass.SelectedItem = item
                    ' Locks the combo so pages go back to the document's own class; if no item
                    ' matches, the combo stays editable.
                    cbClass.Enabled = False
                    Exit For
                End If
            Next
        End If

        ' A new DateTimeFormatInfo is culture-invariant, and "m" formats with MonthDayPattern, so
        ' the date appears as, e.g., "Mar 5".
        Dim oDFI As New System.Globalization.DateTimeFormatInfo
        oDFI.MonthDayPattern = "MMM d"
        Me.txtName.Text = String.Format(My.Resources.velravex.ReturnedWorkWithDate, Now.ToString("m", oDFI))
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The class is checked before the name, so only one message shows per click.
        If Me.cbClass.SelectedItem Is Nothing OrElse (Me.cbClass.SelectedItem Is Me.liSelectClass) Then
            MessageBox.Show(My.Resources.velravex.PleaseSelectClass)
            Exit Sub
        ElseIf Me.txtName.Text.Trim = String.Empty Then
            MessageBox.Show(My.Resources.velravex.PleaseEnterFilename)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        Dim empty As Boolean = False
        ' arrUserPages stores positions in this list, so it must stay unchanged until the saves
        ' below finish.
        Dim arrPages As List(Of Page) = currentDoc.Inboxes.dScroll.Book.GetPages()
        ' Parallel lists: arrUserIndexes(i) is an owner name and arrUserPages(i) holds that
        ' owner's page positions.
        Dim arrUserPages As New List(Of List(Of Integer))
        Dim arrUserIndexes As New List(Of String)
        For pageIndex = 0 To arrPages.Count - 1 'indexes of pages being sent
            ' Pages with no owner that aren't anonymous match neither branch and are silently left
            ' out.
            If arrPages(pageIndex).Owner <> String.Empty And Not arrPages(pageIndex).IsAnonymous Then
                If arrPages(pageIndex).GroupOwned Then
                    ' A group-owned page is added to every listed owner, so one page can go into
                    ' several notebooks.
                    For Each o In arrPages(pageIndex).OwnerList
                        'organize the list of users and pages into a collection
                        IndexUsersAndPanels(arrUserIndexes, o, arrUserPages, pageIndex)
                    Next
                Else
                    'organize the list of users and pages into a collection
                    IndexUsersAndPanels(arrUserIndexes, arrPages(pageIndex).Owner, arrUserPages, pageIndex)
                End If
            ElseIf arrPages(pageIndex).IsAnonymous Then
                ' This flag only matters when no owned page was found; it picks the
                ' anonymous-panel message.
                empty = True
            End If
        Next

        'now loop through the user to get the pages their panels are for and save a notebook
        If arrUserIndexes.Count > 0 Then
            'first check if notebook already exists
            Dim iRetCode As Integer
            Dim bExistsAsStudent As Boolean
            ' Checked once for the typed name and chosen class before any save; bExistsAsStudent
            ' is filled by the call.
            iRetCode = ServerCon.Srv.DoesNotebookExistInClass(ServerCon.User.gNodeID,
                                                         DirectCast(cbClass.SelectedItem, ListItem).ClassID, Me.txtName.Text, bExistsAsStudent)

            If iRetCode = 0 Then
                ' A name that exists but not for students is allowed, and saving goes ahead under
                ' it.
                If bExistsAsStudent Then
                    MessageBox.Show(Me, My.Resources.velravex.NameInUseByStudents, My.Resources.Resources.ErrorMsg)
                    Exit Sub
                Else
                    If Not NoteBook.ValidateFilename(Me.txtName.Text) Then
                        MessageBox.Show(Me, String.Format(My.Resources.velravex.FileNameHasInvalidCharacters, txtName.Text),
                                        My.Resources.Resources.Warning, MessageBoxButtons.OK)
                        Exit Sub
                    End If
                End If
            Else
                MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(iRetCode, 1500), My.Resources.Resources.Warning)
                Exit Sub
            End If

            Dim successCount As Integer = 0
            Dim failures As Integer = 0
            Dim returnCode As Integer = 0

            ' Example: page 0 owned by A, page 1 group-owned by A and B, page 2 by B gives owners
            ' [A, B] and pages [[0,1],[1,2]], so two notebooks are saved.
            For userIndex As Integer = 0 To arrUserIndexes.Count - 1
                Dim nb As New NoteBook(Application.ProductVersion, DirectCast(cbClass.SelectedItem, ListItem).ClassID)
                For pageNum As Integer = 0 To arrUserPages(userIndex).Count - 1
                    nb.AddPage(arrPages(arrUserPages(userIndex)(pageNum)))
                Next
                nb.fileName = Me.txtName.Text
                mdiNORDEDOR.Instance.sbpAM.Text = String.Format(My.Resources.velravex.ReturningNotebookXofY, (userIndex + 1).ToString, _
                                                              arrUserIndexes.Count.ToString)

                ' Each notebook is saved for its owner name; 0 counts as success.
                iRetCode = nb.SaveAMNoteBook(arrUserIndexes(userIndex))
                If iRetCode = 0 Then
                    successCount += 1
                Else
                    failures += 1
                    ' Only the last failing code is kept and shown in the summary.
                    returnCode = iRetCode
                End If
            Next

            mdiNORDEDOR.Instance.sbpAM.Text = My.Resources.velravex.ReturnNotebookComplete
            If failures = 0 Then
                MessageBox.Show(Me, String.Format(My.Resources.velravex.NotebookSuccessfulyReturnedToXStudents, successCount.ToString),
                                My.Resources.velravex.PanelManagement)
            Else
                MessageBox.Show(Me, String.Format(My.Resources.velravex.NotebookSuccessfulyReturnedToXStudents, successCount.ToString) _
                                    & Environment.NewLine & String.Format(My.Resources.velravex.NotebooksWereNotReturnedToXStudents, failures.ToString, NordeDor.Common.Errors.getMessage(returnCode)),
                                    My.Resources.velravex.PanelManagement)
            End If
            ' OK is returned even when some or all saves failed.
            Me.DialogResult = DialogResult.OK
        Else
            ' Reached only when no page had a returnable owner; both cases cancel the dialog.
            If empty Then
                MessageBox.Show(Me, My.Resources.velravex.AnonymousPanelsCannotBeReturned, My.Resources.Resources.ErrorMsg)
                mdiNORDEDOR.Instance.sbpAM.Text = My.Resources.velravex.NoParticipantAnswersReturned
                Me.DialogResult = DialogResult.Cancel
            Else
                MessageBox.Show(Me, My.Resources.velravex.PanelHasNoReturnableAnswers, My.Resources.Resources.ErrorMsg)
                mdiNORDEDOR.Instance.sbpAM.Text = My.Resources.velravex.NoParticipantAnswersReturned
                Me.DialogResult = DialogResult.Cancel
            End If
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds the owner with a new empty page list on first sight, so both lists keep the same length
    ''' and order. The page index then goes into the list found through IndexOf. An owner listed
    ''' twice on one page gets that page twice.
    ''' </summary>
    Private Sub IndexUsersAndPanels(ByVal arrUserIndexes As List(Of String), ByVal owner As String, _
                                    ByVal arrUserPages As List(Of List(Of Integer)), ByVal pageIndex As Integer)
        Dim arrPageIndx As List(Of Integer)
        If Not arrUserIndexes.Contains(owner) Then
            'if the owner isn't in the array of index names add it and add an array to the associated index
            'for holding page indexes
            arrUserIndexes.Add(owner)
            arrPageIndx = New List(Of Integer)
            arrUserPages.Add(arrPageIndx)
        End If
        arrUserPages(arrUserIndexes.IndexOf(owner)).Add(pageIndex)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Only rows whose user type is TEACHER become entries, each after the placeholder.
    ''' </summary>
    Private Function FillClasses() As Boolean
        Dim ds As New DataSet
        Try
            RetCode = ServerCon.Srv.GetCVActiveClasses(ServerCon.User.gNodeID, ds)
            ' A nonzero server code or an exception makes this return False.
            If RetCode <> 0 Then
                Return False
            End If
            Dim row As DataRow
            cbClass.Items.Add(liSelectClass)
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                With ds.Tables(0)
                    For Each row In .Rows
                        If row("dclassusertypeid") = NordeDor.Common.UserType.TEACHER Then
                            Dim sName As String = CStr(row("name"))
                            ' A class ID that doesn't parse as a Guid throws, and the handler
                            ' below ends the fill, keeping the items already added.
                            Dim gClassID As New System.Guid(row("dclassid").ToString)
                            Dim newListItem As New ListItem(sName, gClassID)
                            cbClass.Items.Add(newListItem)
                        End If
                    Next
                End With
            End If
            ' Exactly one teacher class (two items with the placeholder) is selected
            ' automatically; otherwise the placeholder is shown.
            If cbClass.Items.Count = 2 Then
                cbClass.SelectedIndex = 1
            Else
                cbClass.SelectedIndex = 0
            End If

        Catch Ex As Exception
            NordeDor.Common.Log.WriteException(Ex)
            Return False
        End Try
        Return True
    End Function
End Class

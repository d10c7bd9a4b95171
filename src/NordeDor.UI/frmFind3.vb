' Runs a find dialog over notebook documents, with two search modes that share the option fields
' and the results list. Find Next walks the current document page by page through a fixed sequence
' of text areas. It keeps its position in fields, so each press resumes after the previous hit,
' and it wraps to further open documents when the scope allows. Find All builds tables of open and
' server notebooks, then runs searchfullnotebook on a separate STA thread that scans each notebook
' and marshals result rows and progress steps back through Invoke. Any change to the criteria
' calls ResetSearch, which clears the results and rewinds the Find Next position.
Imports System.Threading
Imports System.Windows.Documents
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Enums
Imports NordeDor.Common
Imports Microsoft.Win32
Imports System.Drawing.Font
Imports System.Drawing.FontStyle

Partial Public Class frmFind3
    ''' <summary>
    ''' Set at the end of Load and cleared in Closing; the Instance property hands it to other code.
    ''' </summary>
    Private Shared m_Instance As frmFind3
    Private SearchedItems As New List(Of String) 'to hold previously searched items
    'for storing select scope choices in finds combobox
    Private sThisNotebook As String = My.Resources.ThisNotebook, sOpenNotebooks As String = My.Resources.OpenNotebooks, sServerNotebooks As String = My.Resources.ServerNotebooks, sAllNotebooks As String = My.Resources.AllNotebooks
    Private g_TextModeModID, g_TextModePartID As Guid 'placeholders to use as IDs for the Full Text Text Boxes since we don't have a Boxes instance to get them from
    Private CurrentDoc As frmDocument 'Document whose pages are currently being searched
    Private SearchPageNo As Integer 'used to track what page we are on during multi page searches
    Private Sorter As viewItemSorter 'used to sort viewItems
    Private sortColumn As Integer 'used to track what column is being sorted
    Private bFoundOnPage As Boolean 'used during FindNext procedure
    Private FindNextSearchBox As SearchBox 'keeps one SearchBox to use as needed so we don't instantiate a lot of them
    Private rtbFindOptions As FindOptions 'Find options selected by user
    Private searchLocation As CurrentSearchLocation 'indicates the current location that FindNext will search
    Private saveSize As System.Drawing.Size 'holds the previous size so the form may be scaled back up
    ''' <summary>
    ''' WinForms RichTextBoxFinds flags that mirror rtbFindOptions. ResetSearch builds both from the
    ''' Whole word and Match case boxes: these for RichTextBox.Find, the other for the run search
    ''' and highlighting.
    ''' </summary>
    Private rtbfSearchOptions As RichTextBoxFinds
    Private iCurrentControl As Integer 'starting control for FindNext to look at
    Private iCurrentRun As Integer 'starting run for FindNext to look at
    Private iCurrentIndex As Integer 'starting index in run for Findnext
    Private bQuickFind As Boolean = False 'to allow far faster searches from the documents instead of grabbing all the images and re-rendering them
    ''' <summary>
    ''' Server class rows in table DEX, filled in Load and RefreshClassList.
    ''' GetServerNotebooksToSearch reads it to choose which classes to query.
    ''' </summary>
    Protected ClassList As DataSet
    ''' <summary>
    ''' Records which surface holds the current Find Next highlight, so ClearLastHighlight knows
    ''' what to remove; None means nothing is highlighted.
    ''' </summary>
    Private lastHighlighted As lastHighlightedEnum
    ''' <summary>
    ''' Reused box that FindNext loads with slide text so it can test the text with
    ''' RichTextBox.Find.
    ''' </summary>
    Dim searchRichTextBox As New RichTextBox
    Private startingDocument As frmDocument 'Keeps track of the first document that is seen.  If we get to the same document during the search and are searching all open notebooks then we have looped through the entire search.  The find is complete.  Prevents infinite loop.
    Private startPageNo As Integer ''Keeps track of the first note page number that is seen.  If we get to the same page during the search and are only searching one notebook then we have looped through the entire search.  The find is complete.  Prevents infinite loop.

    ''' <summary>
    ''' Worker thread for Find All; while it is alive the Find buttons do nothing and Cancel only
    ''' sets cancelThread.
    ''' </summary>
    Private t As Threading.Thread
    ''' <summary>
    ''' Polled by searchfullnotebook before each notebook and by searchSingleNotebook before each
    ''' page; ResetSearch sets it back to False.
    ''' </summary>
    Private cancelThread As Boolean
    ''' <summary>
    ''' Backing value for the Synch property.
    ''' </summary>
    Dim myLock As SynchState
    ''' <summary>
    ''' Inbox values name the open document's page and Private values name the private margin;
    ''' ClearLastHighlight groups them by the surface to clear.
    ''' </summary>
    Private Enum lastHighlightedEnum
        InboxPowerPoint
        InboxModerator
        InboxParticipant
        InboxControls
        InboxHandwritten
        PrivateModerator
        PrivateParticipant
        PrivateControls
        PrivateHandwritten
        None
    End Enum
    ''' <summary>
    ''' Tells Navigate whether the private margin panel must be shown before jumping to the page.
    ''' </summary>
    Private Enum findLocation
        Page
        Margin
    End Enum
    ''' <summary>
    ''' Steps of the per-page Find Next walk, listed in the order FindNext visits them. Each Select
    ''' branch names its successor explicitly, so reordering these values alone changes nothing.
    ''' </summary>
    Private Enum CurrentSearchLocation
        PowerPoint
        TextModeModerator
        TextModeParticipant
        InboxControls
        TextModePrivateModerator
        TextModePrivateParticipant
        PrivateControls
    End Enum
    ''' <summary>
    ''' Nothing until Load has run, and again after Closing.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As frmFind3
        Get
            Return m_Instance
        End Get
    End Property
    Private Sub SetHandWritten(ByVal advanced As Boolean)
    End Sub

    ''' <summary>
    ''' Brings a hit into view: activates the document, opens the private notes panel first when the
    ''' hit is in the margin and notes are hidden, then jumps to the page. Exceptions are logged
    ''' rather than raised to the caller.
    ''' </summary>
    Private Sub Navigate(ByVal doc As frmDocument, ByVal pageno As Integer, ByVal loc As findLocation)
        Try
            doc.Activate()
            Select Case loc
                Case findLocation.Margin
                    If Not mdiNORDEDOR.Instance.ExpandableNordeDorControls1.NotesVisible Then
                        If Not mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Expanded Then
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Expanded = True
                        End If
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.PrivateNotes)
                    End If
            End Select
            doc.jumpToPanel(pageno)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    'This will add an item to the listview object with the text contained within it
    Private Sub AddListViewItem(ByRef dr As System.Data.DataRow, ByVal pNum As Integer)
        ' The tag keeps the class ID and shared flag, so a double-click on this row can reopen the
        ' notebook when no open window matches it. Rows without a SHARED column count as not
        ' shared.
        Dim vhelper As ListViewFindHelper
        If dr.Table.Columns.Contains("SHARED") Then
            Dim dclassID As Guid = New Guid(dr("DCLASSID").ToString())
            vhelper = New ListViewFindHelper(dclassID, CBool(dr("SHARED")))
        Else
            Dim dclassID As Guid = New Guid(dr("DCLASSID").ToString())
            vhelper = New ListViewFindHelper(dclassID, False)
        End If
        ' Columns follow the list view order: notebook name, page number, class name, description,
        ' then term name and year joined by a space. The double-click handler reads the page back
        ' from sub-item 1.
        Dim lvItem As New ListViewItem
        lvItem.Tag = vhelper
        lvItem.Text = CStr(dr("NOTEBOOKNAME"))
        lvItem.SubItems.Add(pNum.ToString)
        lvItem.SubItems.Add(dr("NAME"))
        lvItem.SubItems.Add(dr("DESCRIPTION"))
        lvItem.SubItems.Add(dr("SEMESTERNAME") & " " & dr("SEMESTERYEAR"))

        ' Called from the Find All worker thread, so the add is marshalled to the UI thread when
        ' needed.
        If Me.lvNotebooks.InvokeRequired Then
            Dim d As New AddItemDelegate(AddressOf addItem)
            Me.lvNotebooks.Invoke(d, New Object() {Me.lvNotebooks, lvItem})
        Else
            addItem(Me.lvNotebooks, lvItem)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the Look in choices in step with current state. Open notebooks needs an open notebook,
    ''' Server notebooks needs a sign-on, All notebooks needs both, and This notebook needs a
    ''' document as the active MDI child. Every scope except This notebook is removed while
    ''' synch-locked. It runs on each activation and from ResetSearch.
    ''' </summary>
    Private Sub PopulateLookIn()
        'if "look in" contains open notebooks and not open notebooks, remove the open notebooks option
        If cbLookIn.Items.Contains(sOpenNotebooks) Then
            If Not mdiNORDEDOR.nbOpen Or mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                cbLookIn.Items.Remove(sOpenNotebooks)
            End If
        Else
            If mdiNORDEDOR.nbOpen Then
                If mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    cbLookIn.Items.Add(sOpenNotebooks)
                End If
            End If
        End If
        'if "look in" contains this notebook and this notebook is not top doc on mdi, remove it
        If cbLookIn.Items.Contains(sThisNotebook) Then

            If Not TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                cbLookIn.Items.Remove(sThisNotebook)
            End If

        Else
            If (TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument) Then
                cbLookIn.Items.Add(sThisNotebook)
            End If
        End If
        If cbLookIn.Items.Contains(sServerNotebooks) Then
            If Not ServerCon.SignedOn Or mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                cbLookIn.Items.Remove(sServerNotebooks)
            End If
        Else
            If ServerCon.SignedOn And Not mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                cbLookIn.Items.Add(sServerNotebooks)
            End If
        End If
        If cbLookIn.Items.Contains(sAllNotebooks) Then
            If Not ServerCon.SignedOn Or Not mdiNORDEDOR.nbOpen Or mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                cbLookIn.Items.Remove(sAllNotebooks)
            End If
        Else
            If ServerCon.SignedOn And mdiNORDEDOR.nbOpen And Not mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                cbLookIn.Items.Add(sAllNotebooks)
            End If
        End If

        ' With no scope left to offer there is nothing to search, so the dialog closes.
        If cbLookIn.SelectedText = "" And cbLookIn.Items.Count = 0 Then
            Me.Close()
        End If

    End Sub
    'Resets the search variables for a different search
    Private Sub ResetSearch()
        ' Rewinds Find Next to the PowerPoint step with run, control and index at zero, clears the
        ' results and status, and rebuilds both option flag sets from the check boxes.
        Try

            'clears the search variables on search criteria change
            PopulateLookIn()
            cancelThread = False
            SearchPageNo = 1
            iCurrentControl = 0
            iCurrentRun = 0
            iCurrentIndex = 0
            searchLocation = CurrentSearchLocation.PowerPoint
            pbTotal.Value = 0
            pbTotal.Visible = False
            statusLabel.Text = ""
            ' Class and term filters only matter when the scope reaches server notebooks.
            gbServerSearchOptions.Enabled = (cbLookIn.SelectedItem = sServerNotebooks Or
                                            (ServerCon.SignedOn AndAlso
                                            cbLookIn.SelectedItem = sAllNotebooks))
            btnFindAll.Enabled = cbSearch.Text.Trim <> ""
            btnFindNext.Enabled = cbSearch.Text.Trim <> ""
            lblFoundNothing.Visible = False
            lvNotebooks.Items.Clear()
            rtbFindOptions = 0
            rtbfSearchOptions = RichTextBoxFinds.None
            If cbWholeWord.Checked = True Then
                rtbfSearchOptions = rtbfSearchOptions Or RichTextBoxFinds.WholeWord
                rtbFindOptions = rtbFindOptions Or FindOptions.MatchWholeWord
            End If
            If cbCase.Checked = True Then
                rtbfSearchOptions = rtbfSearchOptions Or RichTextBoxFinds.MatchCase
                rtbFindOptions = rtbFindOptions Or FindOptions.MatchCase
            End If

            ' The active document is preferred; otherwise the first open document in MDI order
            ' becomes the search start.
            If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                CurrentDoc = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
            Else
                If mdiNORDEDOR.nbOpen Then
                    For Each f In mdiNORDEDOR.Instance.MdiChildren
                        If TypeOf f Is frmDocument Then
                            CurrentDoc = CType(f, frmDocument)
                            Exit For
                        End If
                    Next
                End If
            End If

            ' FindNext stops when it comes back round to this document and page, which ends the
            ' wrap-around search after one full round.
            startingDocument = CurrentDoc
            ' With no document open, startPageNo keeps its previous value.
            If CurrentDoc IsNot Nothing Then
                startPageNo = CurrentDoc.Inboxes.dScroll.activePage
            End If

            SetHandWritten(True)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    'Re-populates the classList combinations according from which periods are selected
    Private Sub RefreshClassList()
        ' Rebuilds the class combo from the server: All classes first, then one entry per class
        ' row, labelled with NAME, DESCRIPTION, SEMESTERNAME and SEMESTERYEAR joined by spaces.
        ' GetServerNotebooksToSearch matches the selected text against the same joined label, so
        ' both places must build it the same way.
        If ServerCon.SignedOn Then
            Dim sPeriod As String
            Me.Cursor = Cursors.AppStarting

            Try

                Dim dr As DataRow
                Dim iResponse As Integer = 0
                cbClassList.SuspendLayout()
                cbClassList.BeginUpdate()
                cbClassList.Items.Clear()
                cbClassList.Items.Add(My.Resources.AllClasses)
                Try
                    ClassList = New DataSet
                    ' The current-term radio button decides whether only current classes are
                    ' fetched. A nonzero result is an error code, shown through Errors.getMessage.
                    iResponse = ServerCon.Srv.GetCVClassesEx(ServerCon.User.gNodeID, rbCurrSemester.Checked, ClassList)

                    If iResponse <> 0 Then
                        Log.WriteError(NordeDor.Common.Errors.getMessage(iResponse))
                        MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(iResponse), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        'Disable search options in form
                        btnFindAll.Enabled = False
                        btnFindNext.Enabled = False
                        rbAllSemesters.Enabled = False
                        lvNotebooks.Enabled = False
                        rbCurrSemester.Enabled = False
                        cbClassList.Enabled = False
                        cbSearch.Enabled = False
                        cbCase.Enabled = False
                        lvNotebooks.Items.Clear()
                        lvNotebooks.Items.Add(My.Resources.ErrorMsg)
                        Exit Sub
                    Else
                        If Not ClassList.Tables("DEX") Is Nothing Then
                            For Each dr In ClassList.Tables("DEX").Rows
                                sPeriod = dr("NAME") & " " & dr("DESCRIPTION") & " " & dr("SEMESTERNAME") & " " & dr("SEMESTERYEAR")
                                cbClassList.Items.Add(sPeriod)
                            Next
                        End If

                    End If

                Catch exRefresh As Exception
                    Log.WriteException(exRefresh)
                End Try

                cbClassList.EndUpdate()
                cbClassList.ResumeLayout()

                ' Selecting All classes raises SelectedIndexChanged, which searchCriteriaChanged
                ' turns into a reset.
                cbClassList.SelectedItem = My.Resources.AllClasses
            Catch ex As Exception
                Log.WriteException(ex)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    'replaces the old contains method in find that didn't check for word boundaries.  The options passed in control how the method will search.
    Private Function ContainedInObj(ByRef runVerifier As Run, ByRef index As Integer, ByVal searchText As String, ByVal options As FindOptions) As Boolean
        ' Looks for the next match in one run, starting at index, and on success moves index to
        ' the match start. With MatchWholeWord, each occurrence that IsWholeWord rejects is
        ' skipped by its length. Example: in "cat scatter" from index 3, "cat" is found at 5
        ' inside "scatter" and rejected, so index becomes 8. There is no further match, so the
        ' loop steps index up to 11 and returns False. An index already at or past the run's end
        ' returns False unchanged.
        Try
            ContainedInObj = False
            If index < runVerifier.Text.Length Then
                Dim start As TextPointer = runVerifier.ContentStart.GetPositionAtOffset(index, LogicalDirection.Forward)
                Dim remainingText As String = runVerifier.Text
                While index < remainingText.Length
                    ' The comparison comes from the MatchCase flag: CurrentCulture when set,
                    ' CurrentCultureIgnoreCase otherwise.
                    Dim i As Integer = remainingText.IndexOf(searchText, index, CType(IIf((options And FindOptions.MatchCase) = FindOptions.MatchCase, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase), StringComparison))
                    If i > -1 Then
                        If (options And FindOptions.MatchWholeWord) = FindOptions.MatchWholeWord Then
                            ' The range covers exactly the matched characters, from the match
                            ' start to its end.
                            Dim tr As TextRange = New TextRange(runVerifier.ContentStart.GetPositionAtOffset(i, LogicalDirection.Forward), runVerifier.ContentStart.GetPositionAtOffset(i + searchText.Length, LogicalDirection.Backward))
                            If SearchBox.IsWholeWord(tr, runVerifier) Then
                                ContainedInObj = True
                                index = i
                                Exit While
                            Else
                                index = i + searchText.Length
                                ContainedInObj = False
                            End If
                        Else
                            ContainedInObj = True
                            index = i
                            Exit While
                        End If
                    Else
                        ContainedInObj = False
                        index = index + 1
                    End If
                End While
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resumes the search at run iCurrentRun and offset iCurrentIndex in the given box. On the
    ''' first hit it navigates to the page, highlights the match in highlightInbox, records the
    ''' highlighted surface and moves iCurrentIndex past the match, so the next Find Next continues
    ''' after it. The run list is returned so callers can see whether the runs were used up, which
    ''' is when iCurrentRun reaches its count.
    ''' </summary>
    Private Function searchAndHighlightRuns(ByVal textboxGuid As Guid, ByVal searchText As String, ByVal p As Page, ByVal pageNo As Integer, ByVal highlightInbox As WPFInbox, ByVal p_lastHighlighted As lastHighlightedEnum, ByVal rtb As NordeDorRichTextBox) As List(Of Run)
        'Get the runs for this rtb
        Dim runList As New List(Of Run)
        ' Collects every Run in document order: a position whose backward context is an element
        ' start and whose parent is a Run lies just inside that run's start.
        Dim textPosition As TextPointer = rtb.Document.ContentStart
        While textPosition.CompareTo(rtb.Document.ContentEnd) < 0
            Dim context As TextPointerContext = textPosition.GetPointerContext(LogicalDirection.Backward)
            If context = TextPointerContext.ElementStart AndAlso TypeOf textPosition.Parent Is Run Then
                runList.Add(CType(textPosition.Parent, Run))
            End If
            textPosition = textPosition.GetNextContextPosition(LogicalDirection.Forward)
        End While

        While iCurrentRun < runList.Count
            ' A run already read to its end is passed over, and the next run starts at offset 0.
            If iCurrentIndex < runList(iCurrentRun).Text.Length Then
                If ContainedInObj(runList(iCurrentRun), iCurrentIndex, searchText, rtbFindOptions) Then
                    bFoundOnPage = True
                    ' A hit in the private margin opens the margin, so the highlight is on screen.
                    Navigate(CurrentDoc, pageNo, If(highlightInbox Is mdiNORDEDOR.Instance.StudentMargin, findLocation.Margin, findLocation.Page))
                    highlightInbox.highlightFoundText(textboxGuid, iCurrentRun, searchText, iCurrentIndex, rtbFindOptions)
                    lastHighlighted = p_lastHighlighted
                    iCurrentIndex += searchText.Length
                    FindNextSearchBox.DrawPage(p, pageNo, False)
                    Exit While
                Else
                    iCurrentRun += 1
                    iCurrentIndex = 0
                End If
            Else
                iCurrentRun += 1
                iCurrentIndex = 0
            End If
        End While
        Return runList

    End Function


    ''' <summary>
    ''' Searches one full-panel text body in a throwaway box, preferring XAML over RTF when both are
    ''' set. When the body is empty, or its runs run out without a further hit, the position is
    ''' rewound and searchLocation moves to nextType. After a hit the position is kept, so the next
    ''' call resumes in the same body.
    ''' </summary>
    Private Sub FindNextFullPanelText(ByVal textBoxGuid As Guid, ByVal RTFContents As String, ByVal XAMLContents As String, ByVal nextType As CurrentSearchLocation, ByVal searchText As String, ByVal p As Page, ByVal pageNo As Integer, ByVal highlightInbox As WPFInbox, ByVal p_lastHighlighted As lastHighlightedEnum)
        ClearLastHighlight()
        If Not (String.IsNullOrEmpty(RTFContents) And String.IsNullOrEmpty(XAMLContents)) Then

            Dim rtb As NordeDorRichTextBox = New NordeDorRichTextBox()
            If String.IsNullOrEmpty(XAMLContents) Then
                rtb.Rtf = RTFContents
            Else
                rtb.Xaml = XAMLContents
            End If
            Dim runList As List(Of Run) = searchAndHighlightRuns(textBoxGuid, searchText, p, pageNo, highlightInbox, p_lastHighlighted, rtb)
            ' All runs were read without a hit, so the next call starts at the next location.
            If iCurrentRun >= runList.Count Then
                iCurrentRun = 0
                iCurrentIndex = 0
                searchLocation = nextType
            End If
        Else
            iCurrentRun = 0
            iCurrentIndex = 0
            searchLocation = nextType
        End If

    End Sub

    ''' <summary>
    ''' Draws the page into FindNextSearchBox and searches its removable rich text boxes from
    ''' iCurrentControl onward, skipping any other child. When no box has a further hit,
    ''' searchLocation moves to curSearchLocation and all counters return to zero.
    ''' </summary>
    Private Sub FindNextControls(ByVal searchText As String, ByVal pageNo As Integer, ByVal p As Page, ByVal inbox As WPFInbox, ByVal lastHighlight As lastHighlightedEnum, ByVal curSearchLocation As CurrentSearchLocation)
        ClearLastHighlight()
        FindNextSearchBox.DrawPage(p, pageNo, False)
        While iCurrentControl < FindNextSearchBox.MyInkCanvas.Children.Count
            Dim c As System.Windows.UIElement = FindNextSearchBox.MyInkCanvas.Children(iCurrentControl)
            If TypeOf c Is NordeDorRichTextBox AndAlso CType(c, NordeDorRichTextBox).Removable Then

                ' does the control contain the search string
                Dim rtb As NordeDorRichTextBox = CType(c, NordeDorRichTextBox)
                ' The box's stored search content, RTF before XAML, is loaded into it and then
                ' cleared before its runs are read.
                If Not String.IsNullOrEmpty(rtb.SearchRTF) Then
                    rtb.RTF = rtb.SearchRTF
                ElseIf Not String.IsNullOrEmpty(rtb.SearchXaml) Then
                    rtb.Xaml = rtb.SearchXaml
                End If
                rtb.SearchRTF = Nothing
                rtb.SearchXaml = Nothing

                Dim runList As New List(Of Run)
                runList = searchAndHighlightRuns(rtb.UniqueID, searchText, p, pageNo, inbox, lastHighlight, rtb)
                ' A hit leaves iCurrentControl on this box, so the next press resumes inside it.
                If bFoundOnPage Then
                    Exit While
                Else
                    If iCurrentRun >= runList.Count Then
                        iCurrentRun = 0
                        iCurrentIndex = 0
                        iCurrentControl += 1
                    End If
                End If
            Else
                iCurrentRun = 0
                iCurrentIndex = 0
                iCurrentControl += 1
            End If
        End While

        ' Counters are cleared only on a miss; after a hit they hold the resume point.
        If Not bFoundOnPage Then
            searchLocation = curSearchLocation
            iCurrentControl = 0
            iCurrentIndex = 0
            iCurrentRun = 0
        End If

    End Sub

    Public Function searchInk86(ByVal searchText As String) As Boolean
        Return False
    End Function

    Private Sub HighlightInk86(ByVal searchText As String, ByVal pageNo As Integer, ByVal isMargin As Boolean)

    End Sub


    ''' <summary>
    ''' Removes the highlight named by lastHighlighted and sets it back to None. Page text
    ''' highlights are cleared on CurrentDoc, handwriting highlights on the active MDI child, and
    ''' margin highlights on the shared StudentMargin.
    ''' </summary>
    Private Sub ClearLastHighlight()
        Select Case lastHighlighted
            Case lastHighlightedEnum.InboxModerator, lastHighlightedEnum.InboxParticipant, lastHighlightedEnum.InboxControls
                CurrentDoc.Inboxes.ClearTextBoxHighlight()
                lastHighlighted = lastHighlightedEnum.None
            Case lastHighlightedEnum.InboxHandwritten
                CType(mdiNORDEDOR.ActiveMdiChild, frmDocument).Inboxes.MyInkCanvas.RemoveInkHighlight()
                lastHighlighted = lastHighlightedEnum.None
            Case lastHighlightedEnum.PrivateModerator, lastHighlightedEnum.PrivateParticipant, lastHighlightedEnum.PrivateControls
                mdiNORDEDOR.Instance.StudentMargin.ClearTextBoxHighlight()
                lastHighlighted = lastHighlightedEnum.None
            Case lastHighlightedEnum.PrivateHandwritten
                mdiNORDEDOR.Instance.StudentMargin.MyInkCanvas.RemoveInkHighlight()
                lastHighlighted = lastHighlightedEnum.None
        End Select

    End Sub

    ''' <summary>
    ''' Finds the next hit after the saved position. Each page is walked through slide text,
    ''' moderator and participant text and page text boxes, then the margin's two texts and text
    ''' boxes; a hit returns at once. With no hit the search moves to the next page, wrapping to
    ''' page 1, until it reaches startPageNo again. For open or all notebooks it then moves to the
    ''' next document, until startingDocument comes round.
    ''' </summary>
    Private Sub FindNext()
        Me.Cursor = Cursors.WaitCursor
        Try

            If FindNextSearchBox Is Nothing Then
                FindNextSearchBox = New SearchBox(True)
            End If

            ' If the user switched documents under This notebook scope, the old position does not
            ' apply, so the search restarts in the new active document.
            If CStr(cbLookIn.SelectedItem) = sThisNotebook AndAlso Not CurrentDoc Is mdiNORDEDOR.Instance.ActiveMdiChild Then
                ClearLastHighlight()
                ResetSearch()
                searchLocation = CurrentSearchLocation.PowerPoint
            End If
            Dim searchText As String = cbSearch.Text
            Do
                ' A different active page means the user moved, so the search restarts on that
                ' page from its first control.
                If SearchPageNo <> CurrentDoc.Inboxes.dScroll.activePage Then
                    SearchPageNo = CurrentDoc.Inboxes.dScroll.activePage
                    iCurrentControl = 0
                End If
                Do
                    Dim i As Integer
                    Dim p As Page
                    i = SearchPageNo
                    p = CurrentDoc.Inboxes.dScroll.Book.GetPages(i)
                    While Not bFoundOnPage
                        Select Case searchLocation
                            Case CurrentSearchLocation.PowerPoint
                                ' A slide hit only navigates to the page; no text is highlighted
                                ' and lastHighlighted is unchanged. Either way the walk moves on
                                ' to the moderator text, so the next press continues there.
                                For Each shape As ElviLio.Graphics.Image In p.GetItems.OfType(Of ElviLio.Graphics.Image)()
                                    If Not String.IsNullOrEmpty(shape.slideText) Then
                                        searchRichTextBox.Text = shape.slideText
                                        If searchRichTextBox.Find(searchText, rtbfSearchOptions) <> -1 Then
                                            bFoundOnPage = True
                                            Navigate(CurrentDoc, i, findLocation.Page)
                                        End If
                                    End If

                                Next
                                searchLocation = CurrentSearchLocation.TextModeModerator

                            Case CurrentSearchLocation.TextModeModerator
                                FindNextFullPanelText(g_TextModeModID, p.TextModeContentsMod, p.TextModeContentsModXaml, CurrentSearchLocation.TextModeParticipant, searchText, p, i, CurrentDoc.Inboxes, lastHighlightedEnum.InboxModerator)
                            Case CurrentSearchLocation.TextModeParticipant
                                FindNextFullPanelText(g_TextModePartID, p.TextModeContentsPart, p.TextModeContentsPartXaml, CurrentSearchLocation.InboxControls, searchText, p, i, CurrentDoc.Inboxes, lastHighlightedEnum.InboxParticipant)
                            Case CurrentSearchLocation.InboxControls
                                FindNextControls(searchText, i, p, CurrentDoc.Inboxes, lastHighlightedEnum.InboxControls, CurrentSearchLocation.TextModePrivateModerator)

                                'Find Margin Here
                            Case CurrentSearchLocation.TextModePrivateModerator
                                If p.margin IsNot Nothing Then
                                    ' Margin items are wrapped in a Page so the same routines can
                                    ' search and draw them, with highlights going to
                                    ' StudentMargin.
                                    FindNextFullPanelText(g_TextModeModID, p.margin.TextModeContentsMod, p.margin.TextModeContentsModXaml, CurrentSearchLocation.TextModePrivateParticipant, searchText, New Page(p.margin.GetItems), i, mdiNORDEDOR.Instance.StudentMargin, lastHighlightedEnum.PrivateModerator)
                                Else : searchLocation = CurrentSearchLocation.TextModePrivateParticipant
                                End If

                            Case CurrentSearchLocation.TextModePrivateParticipant
                                If p.margin IsNot Nothing Then
                                    FindNextFullPanelText(g_TextModePartID, p.margin.TextModeContentsPart, p.margin.TextModeContentsPartXaml, CurrentSearchLocation.PrivateControls, searchText, New Page(p.margin.GetItems), i, mdiNORDEDOR.Instance.StudentMargin, lastHighlightedEnum.PrivateParticipant)
                                Else : searchLocation = CurrentSearchLocation.PrivateControls
                                End If
                            Case CurrentSearchLocation.PrivateControls
                                If p.margin IsNot Nothing Then
                                    FindNextControls(searchText, i, New Page(p.margin.GetItems), mdiNORDEDOR.Instance.StudentMargin, lastHighlightedEnum.PrivateControls, CurrentSearchLocation.PowerPoint)
                                Else : searchLocation = CurrentSearchLocation.PowerPoint
                                End If
                                ' After the last margin step the page is finished, found or not,
                                ' so the loop leaves and the page result is checked below.
                                Exit While
                        End Select
                    End While
                    ' Only bFoundOnPage is cleared here; the run, index, control and location
                    ' fields keep the resume point for the next press.
                    If bFoundOnPage Then
                        bFoundOnPage = False
                        statusLabel.Text = String.Format(My.Resources.welleto.FoundOnPage, cbSearch.Text, i.ToString())
                        Return
                    Else 'check to see if we just raced through a locked notebook
                        ' While synch-locked only the current page is searched, so a miss there
                        ' ends the search.
                        If mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                            MessageBox.Show(Me, My.Resources.velravex.FinishedSearchingNotebook, My.Resources.velravex.Find, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ClearLastHighlight()
                            ResetSearch()
                            bFoundOnPage = False
                            Return
                        Else
                            'find the next document page count
                            Dim pageCount = CurrentDoc.Inboxes.dScroll.Book.GetPages.Count

                            ' Next page, with wrap: with 5 pages, page 3 gives 4 Mod 6 = 4, and
                            ' page 5 gives 6 Mod 6 = 0, which becomes page 1.
                            SearchPageNo = (i + 1) Mod (pageCount + 1)
                            If SearchPageNo = 0 Then
                                SearchPageNo = 1
                            End If

                            'potential infinite loop check
                            If startPageNo > pageCount Then
                                ' A start page past the last page could never equal SearchPageNo
                                ' in the Loop Until test, so the search logs and stops.
                                Log.WriteError(String.Format("Exiting potential infinite loop in FindNext startPage: {0} pageCount: {1}", startPageNo, pageCount))
                                Return
                            End If

                        End If
                        ' Each new page starts again from slide text.
                        searchLocation = CurrentSearchLocation.PowerPoint
                    End If
                Loop Until SearchPageNo = startPageNo
                If Not bFoundOnPage Then
                    If CStr(cbLookIn.SelectedItem) = sOpenNotebooks Or CStr(cbLookIn.SelectedItem) = sAllNotebooks Then
                        ' For multi-notebook scopes the search moves to the next open document and
                        ' anchors its page loop at that document's active page.
                        CurrentDoc = GetNextDocument()
                        startPageNo = CurrentDoc.Inboxes.dScroll.activePage
                    End If

                End If

            Loop While Not bFoundOnPage AndAlso ((CStr(cbLookIn.SelectedItem) = sOpenNotebooks Or CStr(cbLookIn.SelectedItem) = sAllNotebooks) AndAlso CurrentDoc IsNot startingDocument)

            ' Reached only when every page in scope was checked without a hit; the dialog reports
            ' this and resets so the next press starts over.
            If Not bFoundOnPage Then
                MessageBox.Show(Me, My.Resources.velravex.FinishedSearchingNotebook, My.Resources.velravex.Find, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClearLastHighlight()
                ResetSearch()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Returns the open document after CurrentDoc in MDI child order, wrapping to the first: with
    ''' three documents, index 2 gives 3 Mod 3 = 0. A CurrentDoc not in the list gives IndexOf -1,
    ''' and so the first document. With no documents the Mod by zero throws, is logged, and Nothing
    ''' is returned.
    ''' </summary>
    Private Function GetNextDocument() As frmDocument
        Try
            Dim allDocs As List(Of frmDocument) = mdiNORDEDOR.Instance.MdiChildren.OfType(Of frmDocument)().ToList()
            Dim index As Integer = allDocs.IndexOf(CurrentDoc)
            Return allDocs.Item((index + 1) Mod allDocs.Count)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Scans one notebook for Find All and adds one result row per matching page, or only the first
    ''' match when Limit to first occurrence is checked. Pages are numbered from 1 in list order;
    ''' while synch-locked only the current document's active page is scanned, under its own number.
    ''' Each page is tried against the moderator and participant text, the margin texts, slide text,
    ''' then a rendered search of the page and of its margin, stopping at the first source that
    ''' matches.
    ''' </summary>
    Private Sub searchSingleNotebook(ByRef searchText As String, ByRef tempBook As NoteBook, ByRef rtb As RichTextBox, ByRef draw As SearchBox, ByVal searchHandWriting As Boolean, ByRef dr As System.Data.DataRow)
        Dim pagecount As Integer = 0
        ' index is a found flag: 0 means no hit yet and -1 means a hit. Not works bitwise on it,
        ' so Not 0 is -1 (true, keep looking) and Not -1 is 0 (false, skip the remaining checks).
        Dim index As Integer = 0
        Dim Pages As New List(Of Page)
        'set up bookmark or active page
        If mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
            ' The active page's number is used, so the result row points to that page.
            Pages.Add(tempBook.GetPages(CurrentDoc.Inboxes.dScroll.activePage))
            pagecount = CurrentDoc.Inboxes.dScroll.activePage
        Else
            Pages = tempBook.GetPages
        End If
        'loop through pages of book to find search term
        For Each p As Page In Pages
            ' Cancel takes effect between pages.
            If cancelThread Then
                Return
            End If
            If mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then pagecount += 1
            rtb.Rtf = p.TextModeContentsMod
            If rtb.Find(searchText, rtbfSearchOptions) <> -1 Then
                index = -1
            End If
            rtb.Rtf = p.TextModeContentsPart
            ' Each further check runs only while no hit has been found on this page.
            If (Not index) AndAlso rtb.Find(searchText, rtbfSearchOptions) <> -1 Then
                index = -1
            End If
            If (Not index) AndAlso Not p.margin Is Nothing Then
                rtb.Rtf = p.margin.TextModeContentsMod
                If rtb.Find(searchText, rtbfSearchOptions) <> -1 Then
                    index = -1
                End If
            End If
            If (Not index) AndAlso Not p.margin Is Nothing Then
                rtb.Rtf = p.margin.TextModeContentsPart
                If rtb.Find(searchText, rtbfSearchOptions) <> -1 Then
                    index = -1
                End If
            End If
            If (Not index) Then
                For Each i As ElviLio.Graphics.Image In p.GetItems.OfType(Of ElviLio.Graphics.Image)()
                    rtb.Text = i.slideText
                    If rtb.Find(searchText, rtbfSearchOptions) <> -1 Then
                        index = -1
                        Exit For
                    End If
                Next
            End If
            If (Not index) Then
                System.Windows.Forms.Application.DoEvents()
                ' searchHandWriting is passed straight through; every call from searchfullnotebook
                ' passes False.
                If draw.SearchPage(p, pagecount, searchHandWriting, searchText, rtbFindOptions) Then
                    index = -1
                End If
            End If
            If (Not index) AndAlso Not p.margin Is Nothing Then
                System.Windows.Forms.Application.DoEvents()
                If draw.SearchPage(New Page(p.margin.GetItems), pagecount, searchHandWriting, searchText, rtbFindOptions) Then
                    index = -1
                End If
            End If
            ' After reporting, index goes back to 0 so the next page starts with no hit.
            If Not index = 0 Then
                System.Windows.Forms.Application.DoEvents()
                AddListViewItem(dr, pagecount)
                If cbLimitFirstOcc.Checked Then
                    Return
                Else : index = 0
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Worker-thread body of Find All. Server notebooks are checked first, then open local ones,
    ''' each through searchSingleNotebook, and result rows and progress steps reach the form through
    ''' Invoke. The progress bar steps once per notebook after the first, then takes a final step of
    ''' Maximum. cancelThread is checked before each notebook.
    ''' </summary>
    Private Sub searchfullnotebook(ByVal SearchServer As Boolean, ByVal SearchLocal As Boolean, ByVal searchText As String, ByVal ServerNotebooks As Data.DataSet, ByVal LocalNotebooks As Data.DataSet)
        Dim hWnd As IntPtr = Nothing
        Dim draw As SearchBox
        Dim bookname As String
        Dim subdir As String
        Dim rtb As RichTextBox
        Dim first As Boolean
        Dim tempBook As NoteBook
        Dim retCode As Integer = -1
        Dim SearchServerNotebooks As Boolean = False

        ' Created on this worker thread, so its dispatcher belongs to this thread and is shut down
        ' in Finally.
        draw = New SearchBox(False)
        'using progress bar to indicate search progress.  Each index refers to progressBar maxValue / loadNotebooks
        'we use a counter to know if it is at the beginning of loop and not to use the first progress bar's worth
        Dim counter As Integer = 0

        rtb = New RichTextBox()
        first = True
        Try
            If SearchServer Then
                For Each dr As System.Data.DataRow In ServerNotebooks.Tables("DEX").Rows
                    If cancelThread Then
                        Exit For
                    End If

                    ' first is shared with the local loop below, so across both loops exactly one
                    ' notebook takes no step: with four notebooks and a step of 100, the bar reads
                    ' 300 before the final fill.
                    If first Then
                        first = False
                    Else
                        If Me.lvNotebooks.InvokeRequired Then
                            Dim d As New pbStepDelegate(AddressOf pbStep)
                            Me.lvNotebooks.Invoke(d, New Object() {pbTotal, pbTotal.Step, statusLabel})
                        Else
                            pbStep(pbTotal, pbTotal.Step, statusLabel)
                        End If
                    End If

                    ' The server call is chosen by ServerVersionNumber. With either text query,
                    ' the notebook is loaded and scanned only when the server returns a DEX row,
                    ' and that row supplies the result columns. The shared flag is set only for a
                    ' shared notebook whose DUSERID differs from the signed-in user.
                    If ServerCon.Srv.ServerVersionNumber >= 5040000 Then
                        Dim dsTmp As New Data.DataSet
                        retCode = ServerCon.Srv.GetNoteBookHasText54(ServerCon.User.gNodeID, New Guid(dr("DCLASSID").ToString), dr("NOTEBOOKNAME").ToString, searchText, System.Convert.ToBoolean(dr("SHARED")) AndAlso dr("DUSERID").ToString <> ServerCon.User.strUserID, dsTmp)
                        Dim dt As Data.DataTable
                        If retCode = 0 AndAlso dsTmp.Tables.Count > 0 Then
                            dt = dsTmp.Tables("DEX")
                            If dt.Rows.Count > 0 Then
                                ' The shared flag is computed the same way as in the text query
                                ' above.
                                tempBook = New NoteBook(False, False, dr("NOTEBOOKNAME").ToString, ServerCon.Settings.Version, New Guid(dr("DCLASSID").ToString), System.Convert.ToBoolean(dr("SHARED")) AndAlso dr("DUSERID").ToString <> ServerCon.User.strUserID)
                                searchSingleNotebook(searchText, tempBook, rtb, draw, False, dt.Rows(0))
                            End If
                        End If
                    ElseIf ServerCon.Srv.ServerVersionNumber >= 5011100 Then
                        Dim dsTmp As New Data.DataSet
                        retCode = ServerCon.Srv.GetNoteBookHasText(ServerCon.User.gNodeID, New Guid(dr("DCLASSID").ToString), dr("NOTEBOOKNAME").ToString, searchText, dsTmp)
                        Dim dt As Data.DataTable
                        If retCode = 0 AndAlso dsTmp.Tables.Count > 0 Then
                            dt = dsTmp.Tables("DEX")
                            If dt.Rows.Count > 0 Then
                                tempBook = New NoteBook(False, False, dr("NOTEBOOKNAME").ToString, ServerCon.Settings.Version, New Guid(dr("DCLASSID").ToString), False)
                                searchSingleNotebook(searchText, tempBook, rtb, draw, False, dt.Rows(0))
                            End If
                        End If
                    Else
                        ' Without a text query every server notebook is loaded and scanned, with
                        ' the class row used for the results, and then disposed.
                        tempBook = New NoteBook(False, False, dr("NOTEBOOKNAME").ToString, ServerCon.Settings.Version, New Guid(dr("DCLASSID").ToString), False)
                        searchSingleNotebook(searchText, tempBook, rtb, draw, False, dr)
                        tempBook.Dispose()

                    End If
                    Application.DoEvents()
                Next
            End If
            'We have done all of the servers, if this was the only ones there or we are not searching this computer then go to the end
            If SearchLocal Then
                'Search all local notebooks
                For Each dr As Data.DataRow In LocalNotebooks.Tables("LocalNotebooks").Rows
                    If cancelThread Then
                        Exit For
                    End If
                    'this if was moved here because if performed in the doevents below it went backwards
                    If first Then
                        first = False
                    Else
                        If Me.lvNotebooks.InvokeRequired Then
                            Dim d As New pbStepDelegate(AddressOf pbStep)
                            Me.lvNotebooks.Invoke(d, New Object() {pbTotal, pbTotal.Step, statusLabel})
                        Else
                            pbStep(pbTotal, pbTotal.Step, statusLabel)
                        End If
                    End If

                    ' Local rows carry the window handle set by FindAll. It is turned back into
                    ' the open frmDocument, whose loaded book is searched in memory.
                    Dim tempHandle = dr("Handle")
                    Dim tmpHandle As IntPtr
                    If (tempHandle Is Nothing) Then
                        tmpHandle = hWnd
                    Else
                        tmpHandle = DirectCast(tempHandle, IntPtr)
                    End If

                    Dim f As Form = Control.FromHandle(tmpHandle)

                    Dim tempDocument As frmDocument = CType(f, frmDocument)
                    Dim tempNotebook As NoteBook = tempDocument.Inboxes.dScroll.Book
                    searchSingleNotebook(searchText, tempNotebook, rtb, draw, False, dr)

                    Application.DoEvents()
                Next dr
            End If
            ' A final step of Maximum fills the bar, since PerformStep stops at Maximum, so pbStep
            ' hides it and writes the finished count.
            If Me.lvNotebooks.InvokeRequired Then
                Dim d As New pbStepDelegate(AddressOf pbStep)
                Me.lvNotebooks.Invoke(d, New Object() {pbTotal, pbTotal.Maximum, statusLabel})
            Else
                pbStep(pbTotal, pbTotal.Maximum, statusLabel)
            End If

            If lvNotebooks.Items.Count = 0 Then
                If lvNotebooks.InvokeRequired Then
                    Dim d As New VisibleDelegate(AddressOf SetVisible)
                    Me.lvNotebooks.Invoke(d, New Object() {lblFoundNothing})
                Else
                    lblFoundNothing.Visible = True
                End If
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            ' This cleanup runs after a normal end, a cancel or an error.
            ElviLio.Controls.TextBoxCache.UnregisterThread()
            If rtb IsNot Nothing Then
                rtb.Dispose()
                rtb = Nothing
            End If

            If draw IsNot Nothing Then
                draw.cls()
                draw.CleanUpForDisposal()
                GC.Collect()
                ' Queues KillDispatcher at idle priority before Dispatcher.Run, which blocks this
                ' thread until the dispatcher shuts down. The queued call shuts it down once
                ' pending work has drained, so Run returns and the thread can finish.
                draw.Dispatcher.BeginInvoke(
                    DirectCast(AddressOf KillDispatcher, System.Windows.Forms.MethodInvoker),
                    System.Windows.Threading.DispatcherPriority.ApplicationIdle,
                    New Object() {})
                System.Windows.Threading.Dispatcher.Run()
                GC.Collect()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Shuts down the calling thread's dispatcher, which ends the Dispatcher.Run in
    ''' searchfullnotebook.
    ''' </summary>
    Private Sub KillDispatcher()
        System.Windows.Threading.Dispatcher.CurrentDispatcher.InvokeShutdown()
    End Sub
    ''' <summary>
    ''' Prepares and starts a Find All: picks notebooks by the Look in scope, sizes the progress bar
    ''' at 100 units per notebook, and starts searchfullnotebook on a new thread. Nothing here waits
    ''' for that thread; results arrive later through Invoke.
    ''' </summary>
    Private Sub FindAll()
        Dim SearchServerNotebooks As Boolean
        Dim SearchLocal As Boolean

        Try
            Dim dsLocalNotebooks As New DataSet()
            Dim dsServerNotebooks As New DataSet() 'Holds the server classlist for the classes selected in combobox
            Me.Cursor = Cursors.WaitCursor

            ' Local rows use the same column names as the server DEX rows, so AddListViewItem can
            ' read either kind. Handle lets the worker find the open window.
            Dim LocalNotebooksdt As New System.Data.DataTable("LocalNotebooks")
            LocalNotebooksdt.Columns.Add(New DataColumn("Handle", Type.GetType("System.IntPtr")))
            LocalNotebooksdt.Columns.Add(New DataColumn("DCLASSID"))
            LocalNotebooksdt.Columns.Add(New DataColumn("NAME"))
            LocalNotebooksdt.Columns.Add(New DataColumn("NOTEBOOKNAME"))
            LocalNotebooksdt.Columns.Add(New DataColumn("DESCRIPTION"))
            LocalNotebooksdt.Columns.Add(New DataColumn("SEMESTERNAME"))
            LocalNotebooksdt.Columns.Add(New DataColumn("SEMESTERYEAR"))
            LocalNotebooksdt.Columns.Add(New DataColumn("SHARED"))
            dsLocalNotebooks.Tables.Add(LocalNotebooksdt)

            Select Case CStr(cbLookIn.SelectedItem)
                Case sThisNotebook
                    SearchLocal = True
                    If TypeOf (mdiNORDEDOR.Instance.ActiveMdiChild) Is frmDocument Then
                        Dim dr As System.Data.DataRow = LocalNotebooksdt.NewRow()
                        ' The window handle lets the worker find this form again with
                        ' Control.FromHandle.
                        dr("Handle") = mdiNORDEDOR.Instance.ActiveMdiChild.Handle
                        dr("DCLASSID") = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).ClassID
                        dr("NAME") = My.Resources.eldemex.None
                        dr("NOTEBOOKNAME") = mdiNORDEDOR.Instance.ActiveMdiChild.Text
                        dr("DESCRIPTION") = My.Resources.welleto.OpenNotebookAdjective
                        ' Open notebooks carry no term, so blank text fills the term fields.
                        dr("SEMESTERNAME") = "   "
                        dr("SEMESTERYEAR") = "   "
                        ' Stored as text; AddListViewItem reads it back with CBool.
                        dr("SHARED") = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.Book.IsShared.ToString
                        LocalNotebooksdt.Rows.Add(dr)
                    End If
                Case sOpenNotebooks
                    SearchLocal = True
                    GetLocalNotebooksToSearch(LocalNotebooksdt, SearchLocal)
                Case sServerNotebooks
                    SearchServerNotebooks = True
                    GetServerNotebooksToSearch(dsServerNotebooks, SearchServerNotebooks)

                Case sAllNotebooks
                    SearchServerNotebooks = True
                    SearchLocal = True
                    GetLocalNotebooksToSearch(LocalNotebooksdt, SearchLocal)
                    GetServerNotebooksToSearch(dsServerNotebooks, SearchServerNotebooks)

            End Select

            'Get the numbers for the progress bar total
            Dim totalNotebooks As Integer = 0
            If SearchServerNotebooks Then
                totalNotebooks = dsServerNotebooks.Tables("DEX").Rows.Count
            End If
            If SearchLocal Then
                totalNotebooks += dsLocalNotebooks.Tables("LocalNotebooks").Rows.Count
            End If
            ' Example: 2 server and 3 local notebooks give a Maximum of 500, and a Step of 500 / 5
            ' = 100.
            pbTotal.Maximum = totalNotebooks * 100
            ' No scope produced anything to search, so the result is reported at once and no
            ' thread is started.
            If Not SearchServerNotebooks And Not SearchLocal Then
                lblFoundNothing.Visible = True
                pbTotal.Value = pbTotal.Maximum
                pbTotal.Visible = False
                Me.Cursor = Cursors.Default
                statusLabel.Text = My.Resources.welleto.FinishedSearchingFound0
                Exit Sub
            Else
                If SearchServerNotebooks Then
                    ' Server scopes may include local notebooks too, so the divisor counts both
                    ' tables.
                    pbTotal.Step = pbTotal.Maximum / (dsServerNotebooks.Tables("DEX").Rows.Count + dsLocalNotebooks.Tables("LocalNotebooks").Rows.Count)
                ElseIf SearchLocal Then
                    pbTotal.Step = pbTotal.Maximum / dsLocalNotebooks.Tables("LocalNotebooks").Rows.Count
                End If
            End If

            'Do the search in a separate thread so that we can show the progress bar and allow the user to stop it
            Dim sa As New SearchArgs
            sa.StartDelegate = New StartSearchDelegate(AddressOf searchfullnotebook)
            sa.searchText = cbSearch.Text
            sa.ServerNotebooks = dsServerNotebooks
            sa.SearchServer = SearchServerNotebooks
            sa.LocalNotebooks = dsLocalNotebooks
            sa.SearchLocal = SearchLocal

            pbTotal.Width = Me.Width
            pbTotal.Visible = True
            statusLabel.Text = ""
            ' The worker creates UI objects of its own, which need a single-threaded apartment.
            t = New Thread(AddressOf sa.StartSearching)
            t.Name = "sa.StartSearching Notebooks"
            t.SetApartmentState(ApartmentState.STA)
            t.Start()

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one row per open frmDocument in MDI order, and sets bsearchlocal to whether any row was
    ''' added.
    ''' </summary>
    Private Sub GetLocalNotebooksToSearch(ByRef dtLocalnotebooks As System.Data.DataTable, ByRef bsearchlocal As Boolean)
        Dim drThis As DataRow
        For Each f In mdiNORDEDOR.Instance.MdiChildren
            If TypeOf f Is frmDocument Then
                drThis = dtLocalnotebooks.NewRow()
                drThis("Handle") = f.Handle
                drThis("DCLASSID") = CType(f, frmDocument).ClassID
                drThis("NAME") = My.Resources.eldemex.None
                drThis("NOTEBOOKNAME") = f.Text
                drThis("DESCRIPTION") = My.Resources.welleto.OpenNotebookAdjective
                drThis("SEMESTERNAME") = "   "
                drThis("SEMESTERYEAR") = "   "
                drThis("SHARED") = CType(f, frmDocument).Inboxes.dScroll.Book.IsShared.ToString
                dtLocalnotebooks.Rows.Add(drThis)


            End If
        Next
        bsearchlocal = dtLocalnotebooks.Rows.Count <> 0

    End Sub


    ''' <summary>
    ''' With All classes, every class row is queried into the same DataSet; otherwise only the class
    ''' whose joined label equals the combo text is queried. The first error code shows a message
    ''' and stops the queries.
    ''' </summary>
    Private Sub GetServerNotebooksToSearch(ByRef dsServerNotebooks As DataSet, ByRef bsearchserver As Boolean)
        Dim classID As Guid
        Dim dr As DataRow
        Dim iResult As Integer = 0

        If cbClassList.SelectedItem.ToString = My.Resources.AllClasses Then

            For Each dr In ClassList.Tables("DEX").Rows
                iResult = ServerCon.Srv.GetNoteBooksHaveTextList(ServerCon.User.gNodeID, New Guid(dr("DCLASSID").ToString), False, dsServerNotebooks)
                If iResult <> 0 Then
                    Log.WriteError(iResult)
                    MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(iResult), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit For
                End If
            Next
        Else
            For Each dr In ClassList.Tables("DEX").Rows
                ' Builds the label in the same format RefreshClassList puts in the combo.
                If dr("NAME") & " " & dr("DESCRIPTION") & " " & dr("SEMESTERNAME") & " " & dr("SEMESTERYEAR") = cbClassList.SelectedItem.ToString Then
                    iResult = ServerCon.Srv.GetNoteBooksHaveTextList(ServerCon.User.gNodeID, New Guid(dr("DCLASSID").ToString), False, dsServerNotebooks)
                    If iResult <> 0 Then
                        Log.WriteError(iResult)
                        MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(iResult), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit For
                    End If
                    Exit For
                End If
            Next

        End If
        ' True only when a DEX table with at least one row came back.
        bsearchserver = Not (dsServerNotebooks.Tables.Count = 0 OrElse dsServerNotebooks.Tables("dex").Rows.Count = 0)
    End Sub

    'Searches for the search text by using either FindNext or searching the entire notebook
    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindAll.Click, btnFindNext.Click
        ' While a Find All thread is running, both buttons do nothing.
        If t Is Nothing OrElse Not t.IsAlive Then
            ' History keeps each trimmed search once; Load adds the entries back, newest first.
            If Not SearchedItems.Contains(cbSearch.Text.Trim) Then
                SearchedItems.Add(cbSearch.Text.Trim)
                cbSearch.Items.Add(cbSearch.Text)
            End If
            ' Find All starts fresh, while Find Next keeps the saved position, so repeated presses
            ' step through the hits.
            If sender Is btnFindAll Then
                ResetSearch()
                FindAll()

            ElseIf sender Is btnFindNext Then
                FindNext()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel stops a running Find All between notebooks or pages. Otherwise it clears the text
        ' highlights in every open document and in the margin, then closes the dialog.
        If t IsNot Nothing AndAlso t.IsAlive Then
            cancelThread = True
        Else
            For Each c In mdiNORDEDOR.Instance.MdiChildren
                If TypeOf (c) Is frmDocument Then
                    CType(c, frmDocument).Inboxes.ClearTextBoxHighlight()
                    mdiNORDEDOR.Instance.StudentMargin.ClearTextBoxHighlight()
                End If
            Next
            Me.Close()
        End If
    End Sub

    Private Sub rbClass_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCurrSemester.CheckedChanged, rbAllSemesters.CheckedChanged
        Try
            RefreshClassList()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub lvNotebooks_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvNotebooks.ColumnClick
        'Set the ListViewItemSorter property to a new ListViewItemComparer
        'object. Setting this property immediately sorts the
        'ListView using the ListViewItemComparer object.
        Try
            If e.Column <> sortColumn Then
                ' Set the sort column to the new column.
                sortColumn = e.Column
                ' Set the sort order to ascending by default.
                lvNotebooks.Sorting = SortOrder.Ascending
            Else
                ' Determine what the last sort order was and change it.
                If lvNotebooks.Sorting = SortOrder.Ascending Then
                    lvNotebooks.Sorting = SortOrder.Descending
                Else
                    lvNotebooks.Sorting = SortOrder.Ascending
                End If
            End If

            ' Call the sort method to manually sort.
            lvNotebooks.Sort()
            ' Set the ListViewItemSorter property to a new ListViewItemComparer
            ' object.
            Me.lvNotebooks.ListViewItemSorter = New ListViewItemComparer(e.Column, lvNotebooks.Sorting)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the result under the mouse. It matches an open document by title, jumps to the page
    ''' and runs FindNext there to highlight the first hit. If no window matches, the notebook is
    ''' opened from the class ID and shared flag in the row's tag.
    ''' </summary>
    Private Sub lvNotebooks_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvNotebooks.MouseDoubleClick
        Try

            ' The error row added by RefreshClassList has only its own text, so it is ignored.
            If lvNotebooks.SelectedItems(0).SubItems.Count <= 1 Then Exit Sub
            Try
                Dim bFound As Boolean
                Me.Cursor = Cursors.WaitCursor
                Dim sNotebook As String : sNotebook = lvNotebooks.SelectedItems(0).Text
                SearchPageNo = CInt(lvNotebooks.SelectedItems(0).SubItems(1).Text)

                bFound = False
                For Each h In mdiNORDEDOR.Instance.MdiChildren
                    ' A title matches when it equals the row's notebook name, either as is or with
                    ' the session text removed from the name.
                    If TypeOf (h) Is frmDocument AndAlso (CType(h, frmDocument).Text = sNotebook Or CType(h, frmDocument).Text = sNotebook.Replace(My.Resources.SessionWithParens, "")) Then
                        'if we are doing a session and synching, then we only want to operate on pages below 
                        'the teacher's cur page.  Search result pages above that, so show them in browse mode if they want to
                        bFound = True
                        CurrentDoc = CType(h, frmDocument)


                        ' In a locked session only the current page may be shown, so a hit on
                        ' another page is ignored.
                        If CurrentDoc.Inboxes.dScroll.InSession AndAlso mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                            If CurrentDoc.Inboxes.ActivePage <> SearchPageNo Then
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If
                        End If
                        CType(h, frmDocument).Activate()
                        CType(h, frmDocument).jumpToPanel(SearchPageNo)
                        iCurrentIndex = 0
                        iCurrentControl = 0
                        searchLocation = CurrentSearchLocation.PowerPoint
                        ' Anchoring the start at the page now active lets FindNext search it first
                        ' and stop after one round of the notebook.
                        startPageNo = CurrentDoc.Inboxes.dScroll.activePage
                        FindNext()
                    End If
                Next

                ' if not found, list notebook in listview is for saved notebook; open it
                If Not bFound Then
                    Dim vhelp As ListViewFindHelper = CType(lvNotebooks.SelectedItems(0).Tag, ListViewFindHelper)
                    ' Loads the notebook with this application's version, using the class ID and
                    ' shared flag saved in the row's tag; a RetCode of 0 means it loaded.
                    Dim NewNoteBook As New NoteBook(False, False, sNotebook, Application.ProductVersion, vhelp.dclassID, vhelp.isShared)

                    If Not (NewNoteBook Is Nothing) AndAlso NewNoteBook.RetCode = 0 Then
                        Dim doc As frmDocument
                        doc = New frmDocument(sNotebook, vhelp.dclassID, lvNotebooks.SelectedItems(0).SubItems(2).Text, CUserType.Student, NewNoteBook)
                        ' A shared notebook opened this way is marked modified and unsaved, with
                        ' no file name.
                        If vhelp.isShared Then
                            NewNoteBook.fileName = ""
                            NewNoteBook.isModified = True
                            NewNoteBook.hasBeenSaved = False
                        End If
                        CurrentDoc = doc
                        doc.Inboxes.dScroll.JumpToPanel(SearchPageNo)
                        iCurrentIndex = 0
                        searchLocation = CurrentSearchLocation.PowerPoint
                        FindNext()
                    Else
                        MessageBox.Show(My.Resources.velravex.RequestedNotebookNoLongerAvailable, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' A notebook that can no longer be opened is dropped from the results.
                        lvNotebooks.Items.Remove(lvNotebooks.SelectedItems(0))
                    End If
                End If
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

        Catch ex As Exception
            'lvNotebooksDoubleClick exception -- try catch ignores exception 
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any change to the text, options, scope or class clears the results and rewinds Find Next.
    ''' </summary>
    Private Sub searchCriteriaChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSearch.SelectedIndexChanged, cbSearch.TextChanged, cbWholeWord.CheckedChanged, cbLimitFirstOcc.CheckedChanged, cbCase.CheckedChanged, cbLookIn.SelectedIndexChanged, cbClassList.SelectedIndexChanged
        ResetSearch()
    End Sub


    ''' <summary>
    ''' Sets the flag that the Find All worker polls.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cancelThread = True
    End Sub

    ''' <summary>
    ''' Collapsing shrinks the dialog to 75 pixels high and saves the old size, so expanding
    ''' restores it.
    ''' </summary>
    Private Sub btnMoreLess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreLess.Click
        'controls visibility of options.
        If btnMoreLess.Text = My.Resources.HideOptions Then
            gbSearchOptions.Visible = False
            gbServerSearchOptions.Visible = False
            lvNotebooks.Visible = False
            saveSize = Me.Size
            Me.Height = 75
            btnMoreLess.Text = My.Resources.ShowOptions
        Else
            gbSearchOptions.Visible = True
            gbServerSearchOptions.Visible = True
            lvNotebooks.Visible = True
            Me.Size = saveSize
            btnMoreLess.Text = My.Resources.HideOptions
        End If
    End Sub
    ''' <summary>
    ''' Scope availability can change while the dialog is in the background, so the choices are
    ''' rebuilt on each activation.
    ''' </summary>
    Private Sub frmFind3_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        PopulateLookIn()
    End Sub

    Private Sub frmFind3_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Sets up the dialog: resets the search, chooses a default scope and Enter button from the
    ''' current state, restores search history and publishes the instance. When signed on, it also
    ''' loads classes and adapts the term labels.
    ''' </summary>
    Private Sub frmFind3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'set scope of search per state
        Try
            ResetSearch()

            ' A document in front makes This notebook and Find Next the defaults; otherwise Find
            ' All is the default, with the widest scope the state allows.
            If TypeOf (mdiNORDEDOR.Instance.ActiveMdiChild) Is frmDocument Then
                cbLookIn.SelectedItem = sThisNotebook
                Me.AcceptButton = btnFindNext
            ElseIf ServerCon.SignedOn And mdiNORDEDOR.nbOpen Then
                cbLookIn.SelectedItem = sAllNotebooks
                Me.AcceptButton = btnFindAll
            ElseIf ServerCon.SignedOn And Not mdiNORDEDOR.nbOpen Then
                cbLookIn.SelectedItem = sServerNotebooks
                Me.AcceptButton = btnFindAll
            ElseIf Not ServerCon.SignedOn And mdiNORDEDOR.nbOpen Then
                cbLookIn.SelectedItem = sOpenNotebooks
                Me.AcceptButton = btnFindAll
            End If

            'add in all previously searched items
            For i As Integer = SearchedItems.Count - 1 To 0 Step -1
                cbSearch.Items.Add(SearchedItems(i))
            Next
            If cbSearch.Items.Count > 0 Then
                cbSearch.SelectedIndex = 0
                cbSearch.SelectAll()
            End If

            ' Published after setup, so other code reaches the dialog through Instance.
            m_Instance = Me
            lvNotebooks.Columns(0).Width = 125
            lvNotebooks.Columns(1).Width = 43
            lvNotebooks.Columns(2).Width = 65
            lvNotebooks.Columns(3).Width = 164
            lvNotebooks.Columns(4).Width = 87

            'Community Version doesn't let students search server notebooks
            If ServerCon.SignedOn Then

                'Start instantiating items to populate dates/periods

                ClassList = New DataSet() 'dataset to hold classlist returned from server
                Dim iResponse As Integer = 0  'for storing error codes

                'Populate the Class list combobox with all of the semesters/classes
                iResponse = ServerCon.Srv.GetCVClassesEx(ServerCon.User.gNodeID, True, ClassList)

                ' A failure removes the two server scopes from Look in, which leaves local
                ' searching.
                If iResponse <> 0 Then
                    Log.WriteError(NordeDor.Common.Errors.getMessage(iResponse))
                    MessageBox.Show(Me, NordeDor.Common.Errors.getMessage(iResponse), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    'Disable search options in form
                    cbLookIn.Items.Remove(sServerNotebooks)
                    cbLookIn.Items.Remove(sAllNotebooks)
                Else
                    ' Column 5 of the first class row chooses the term labels: 2, 3 and 4 select
                    ' the semester, trimester and quarter texts, and any other value selects the
                    ' class period text.
                    If ClassList.Tables("DEX") Is Nothing OrElse ClassList.Tables("DEX").Rows.Count = 0 Then
                        ' No class rows, so the designer's term labels stay.
                    ElseIf ClassList.Tables("DEX").Rows(0).Item(5) = 2 Then
                        lvNotebooks.Columns(4).Text = My.Resources.welleto.SemesterYear
                    ElseIf ClassList.Tables("DEX").Rows(0).Item(5) = 3 Then
                        lvNotebooks.Columns(4).Text = My.Resources.welleto.TrimesterYear
                        rbCurrSemester.Text = My.Resources.welleto.CurrentTrimester
                        rbAllSemesters.Text = My.Resources.welleto.AllTrimesters

                    ElseIf ClassList.Tables("DEX").Rows(0).Item(5) = 4 Then
                        lvNotebooks.Columns(4).Text = My.Resources.welleto.QuarterYear
                        rbCurrSemester.Text = My.Resources.welleto.CurrentQuarter
                        rbAllSemesters.Text = My.Resources.welleto.AllQuarters
                    Else
                        lvNotebooks.Columns(4).Text = My.Resources.ClassPeriod
                    End If
                    ' Refetches the classes for the current radio choice and fills the class
                    ' combo.
                    RefreshClassList()

                End If
            End If

            cbSearch.Select()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes any Find Next highlight, detaches from the owner and clears Instance, so a closed
    ''' dialog is not handed out.
    ''' </summary>
    Private Sub frmFind3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If lastHighlighted <> lastHighlightedEnum.None Then
                Me.ClearLastHighlight()
            End If
            Me.Owner = Nothing
            m_Instance = Nothing


        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Setting it rebuilds the Look in scopes only when the state enters or leaves synchLocked;
    ''' PopulateLookIn itself reads mdiNORDEDOR.MySynchState.
    ''' </summary>
    Public Property Synch() As SynchState
        Get
            Return myLock
        End Get
        Set(ByVal Value As SynchState)
            ' if we are going from sessions to not or the reverse update the combo box
            If ((myLock = SynchState.synchLocked And Value <> SynchState.synchLocked) Or
                (myLock <> SynchState.synchLocked And Value = SynchState.synchLocked)) Then
                myLock = Value
                PopulateLookIn()
            Else
                myLock = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' These delegates and handlers let the worker thread update controls through Invoke.
    ''' </summary>
    Public Delegate Sub VisibleDelegate(ByVal c As Control)
    Public Sub SetVisible(ByVal c As Control)
        c.Visible = True
    End Sub

    Public Delegate Sub pbStepDelegate(ByVal pb As ToolStripProgressBar, ByVal stepSize As Integer, ByVal sl As ToolStripStatusLabel)
    ''' <summary>
    ''' Advances the bar by stepSize. Once it reaches Maximum, the bar hides and the status shows
    ''' the number of rows found.
    ''' </summary>
    Public Sub pbStep(ByVal pb As ToolStripProgressBar, ByVal stepSize As Integer, ByVal sl As ToolStripStatusLabel)
        pb.Step = stepSize
        pb.PerformStep()
        If pb.Value = pb.Maximum Then
            pb.Visible = False
            Dim i As Integer = lvNotebooks.Items.Count
            Me.Cursor = Cursors.Default
            sl.Text = String.Format(My.Resources.welleto.FinishedSearchingNotebooks, i.ToString())
        End If
    End Sub

    Public Delegate Sub AddItemDelegate(ByVal lv As ListView, ByVal lvItem As ListViewItem)
    ''' <summary>
    ''' Under This notebook scope the bar tracks pages: with 40 entries in NBData and a hit on page
    ''' 12, the bar shows 12 of 40.
    ''' </summary>
    Public Sub addItem(ByVal lv As ListView, ByVal lvItem As ListViewItem)
        If cbLookIn.SelectedItem = My.Resources.ThisNotebook Then
            If pbTotal.Maximum <> CurrentDoc.Inboxes.dScroll.Book.NBData.Count Then
                pbTotal.Maximum = CurrentDoc.Inboxes.dScroll.Book.NBData.Count
            End If
            pbTotal.Value = CInt(lvItem.SubItems(1).Text)
        End If

        lv.Items.Add(lvItem)
        ' Pumps pending messages so the list repaints while a long search continues.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sorts result rows by the text of one sub-item using String.Compare, reversed for descending.
    ''' Page numbers compare as text, so "10" sorts before "9" in ascending order.
    ''' </summary>
    Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' The sub-item index to compare and the direction applied to the result.
        ''' </summary>
        Private col As Integer
        Private order As SortOrder


        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            col = column
            Me.order = order
        End Sub

        ''' <summary>
        ''' Example: comparing "Algebra" with "Biology" gives a negative value, which becomes
        ''' positive under Descending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim returnVal As Integer = -1
            returnVal = [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)

            ' Determine whether the sort order is descending.
            If order = SortOrder.Descending Then
                ' Invert the value returned by String.Compare.
                returnVal *= -1
            End If

            Return returnVal
        End Function
    End Class

    ''' <summary>
    ''' Has the same signature as searchfullnotebook, so SearchArgs can call it.
    ''' </summary>
    Delegate Sub StartSearchDelegate(ByVal SearchServer As Boolean, ByVal SearchLocal As Boolean, ByVal searchText As String, ByVal ServerNotebooks As System.Data.DataSet, ByVal LocalNotebooks As Data.DataSet)

    ''' <summary>
    ''' A thread start method takes no arguments, so this object carries the search inputs, and
    ''' StartSearching passes them on to searchfullnotebook on the new thread.
    ''' </summary>
    Private Class SearchArgs
        Public SearchServer As Boolean
        Public SearchLocal As Boolean
        Public searchText As String
        Public StartDelegate As StartSearchDelegate
        Public ServerNotebooks As System.Data.DataSet
        Public LocalNotebooks As Data.DataSet
        Public Sub StartSearching()
            StartDelegate.Invoke(SearchServer, SearchLocal, searchText, ServerNotebooks, LocalNotebooks)
        End Sub
    End Class
End Class

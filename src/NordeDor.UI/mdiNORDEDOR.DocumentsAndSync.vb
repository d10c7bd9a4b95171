' Manages the document child windows of the main window and keeps them in step with a live
' session. New document forms are built from a notebook and the sign-on state. Tab colours, ribbon
' tools, menus and the filmstrip follow whichever document is active. Other open copies of the
' same notebook can be reloaded from one of them, and a forced sign-off tears down recording,
' session, status windows and menus in a fixed order. Synchronize sets a target page on
' ServerCon.SessionDoc and starts AutoSynchTimer; each tick does the jump once nobody is drawing,
' and CheckSynched compares the active page with the board configuration to refresh the sync
' buttons.
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio

Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Variable Declarations"

#End Region
#Region "Form Routines and helpers"
    ''' <summary>
    ''' Called before another child form is shown; the only effect is that a start page form that is
    ''' currently active gets its items disabled. Any exception is logged and not passed on to the
    ''' caller.
    ''' </summary>
    Public Sub DisableActiveChildItems(ByVal frmToBeShown As Form)
        Try
            Dim bPowerPointDocument As Boolean = False
            Dim bNewOneIsDoc As Boolean = TypeOf frmToBeShown Is frmDocument

            If (TypeOf (Me.ActiveMdiChild) Is frmDocument) Then
                bPowerPointDocument = True
            ElseIf TypeOf (Me.ActiveMdiChild) Is frmMyNordeDor Then
                CType(Me.ActiveMdiChild, frmMyNordeDor).DisableStartPageItems()
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region
#Region "Dim frm Document"
    ''' <summary>
    ''' Closes the palette and set-table tool windows if they are open, then commits pending inbox
    ''' edits of the active child, but only when that child is a document form.
    ''' </summary>
    Private Sub CommitInboxChangesAndCloseOldTools()
        If frmPalette.instance IsNot Nothing Then
            frmPalette.instance.Close()
        End If
        If frmSetTable.Instance IsNot Nothing Then
            frmSetTable.Instance.Close()
        End If
        If Me.ActiveMdiChild IsNot Nothing Then
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                CType(Me.ActiveMdiChild, frmDocument).CommitInboxChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a document form for a notebook. The user type starts as CUserType.QuickUser and
    ''' becomes the signed-on user's type when ServerCon reports a sign-on. An empty pClassID marks
    ''' a notebook with no class; only that case trims the display name and may set FilePath.
    ''' </summary>
    Private Sub CreateNordeDorDocument(ByVal pnb As NoteBook, ByVal pFileName As String, ByVal pClassID As System.Guid, ByVal pclassname As String)

        Cursor.Current = Cursors.WaitCursor

        'Put this in check sign on and make it use that.
        Dim usertype As CUserType = CUserType.QuickUser  ' Message: Must Sign-On
        Dim docName As String = pFileName


        If ServerCon.SignedOn Then
            ' Converts the server's numeric user type ID into the client-side CUserType enum.
            usertype = ElviLio.Enums.Convert.toCUserType(ServerCon.User.nDUserTypeID)
        End If
        If pClassID.Equals(Guid.Empty) Then
            docName = NoteBook.TrimFileName(pFileName)
        End If

        ' Create a new frmDocument
        Dim childForm As New frmDocument(docName, pClassID, pclassname, usertype, pnb)
        'Set File Path
        If pClassID.Equals(Guid.Empty) Then
            ' Comparison is on the lowercased name, so "Deck.PPTX" matches as well; files ending
            ' in .ppt or .pptx get no FilePath here.
            If pFileName.ToLower.EndsWith(".ppt") = False And pFileName.ToLower.EndsWith(".pptx") = False Then
                childForm.FilePath = pFileName
            End If
        End If

        Me.Activate()
        ' With exactly one document open, the pen becomes the selected ribbon tool.
        If NumDocs = 1 Then
            Call SelectPenTool()
            If childForm.Moderator = True Then
            End If
        End If
        ' New Power point launches have been moved to be inside
        ' the frmDocument load event

        Cursor.Current = Cursors.Default
    End Sub
#End Region
#Region "SetTabColors"
    ''' <summary>
    ''' With Open True, colours the passed tab according to the kind of form it hosts, and Tab must
    ''' not be Nothing. With Open False, the default, the argument is ignored and the tab showing
    ''' the session document is reset instead. Exceptions are logged.
    ''' </summary>
    Public Sub SetTabColor(Optional ByRef Tab As TabItem = Nothing, Optional ByVal Open As Boolean = False)
        Try
            If Open = True Then
                If TypeOf (Tab.AttachedControl) Is frmMyNordeDor Then
                    Tab.PredefinedColor = CType(1, eTabItemColor)
                ElseIf TypeOf (Tab.AttachedControl) Is frmMonitor2 Then
                    Tab.PredefinedColor = CType(5, eTabItemColor)
                ElseIf TypeOf (Tab.AttachedControl) Is frmDocument Then
                    ' A document in a session gets its own colour and bumps RecentTabColor; any
                    ' other document gets the plain document colour.
                    If TypeOf (Tab.AttachedControl) Is frmDocument AndAlso CType(Tab.AttachedControl, frmDocument).Inboxes.dScroll.InSession Then
                        Tab.PredefinedColor = CType(13, eTabItemColor)
                        RecentTabColor += 1
                    Else
                        Tab.PredefinedColor = CType(15, eTabItemColor)
                    End If
                End If
            Else
                ' Tabs are matched to the session document by window handle. The colour set here
                ' is the same one a non-session document receives.
                If ServerCon.SessionDoc IsNot Nothing Then
                    For Each Tab In TabStrip1.Tabs
                        If Tab.AttachedControl.Handle = ServerCon.SessionDoc.Handle Then
                            Tab.PredefinedColor = CType(15, eTabItemColor)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region
#Region "ForcedOffline"
    ''' <summary>
    ''' Handles losing the server connection. Repeat calls while one is running, and calls when
    ''' already signed off, return at once. RetVal selects the message text and defaults to a fixed
    ''' code. The message box is modal, so all teardown waits until the user dismisses it.
    ''' </summary>
    Public Sub ForcedOffline(Optional ByVal RetVal As Integer = 900000102)
        If bProcessingForcedOffline = True Or ServerCon.SignedOn = False Then
            Exit Sub
        End If
        bProcessingForcedOffline = True
        MessageBox.Show(Me, Errors.getMessage(RetVal, 1000), My.Resources.Resources.ErrorMsg)
        Try
            sbpConnection.Text = My.Resources.Resources.Offline
            ' Inner Try, so a failure stopping the recording or the meter is logged and the
            ' session teardown still runs.
            Try
                If audioController IsNot Nothing Then
                    If audioController.isRecording Then
                        audioController.StopRecording()
                    End If
                End If

                ' The VU meter is only touched when the process is 32-bit, that is, when the
                ' pointer size is not 8 bytes.
                If IntPtr.Size <> 8 Then
                    If Instance.vuMeterContainer.Visible = True Then
                        Instance.vuMeterContainer.Visible = False
                        Instance.statusvuMeter.Stop()
                    End If
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try


            ' The moderator ends session sync and stops the session. A participant turns
            ' synchronization off, detaches and loses control. MySynchState is switched off before
            ' either path.
            If ServerCon.InSession Then
                MySynchState = SynchState.synchOff
                Call clsDemonstrationMode.CloseDemonstration()
                If ServerCon.SessionDoc.Moderator Then
                    Call EndSessionSync()
                    ServerCon.SessionX.Stop()
                Else
                    Call Me.SetSynchronization(False)
                    ServerCon.SessionX.Detach()
                    ServerCon.InControl = False
                End If
                ' Strips the session marker from the session document's caption.
                ServerCon.SessionDoc.Text = (ServerCon.SessionDoc.Text.Replace(My.Resources.Resources.SessionWithParens, ""))

                ' Remove session color from the tab
                Me.SetTabColor()
                If Me.statusBalloon IsNot Nothing Then
                    If Me.statusBalloon.Visible = True Then
                        Me.statusBalloon.Visible = False
                    End If
                End If

            End If
            ResetSyncButtons()

            ' These flags are cleared only after the session branch above, which relies on
            ' InSession and SessionDoc.
            ServerCon.SignedOn = False
            ServerCon.InSession = False
            HasModClass = False
            If frmMonitor2.Instance IsNot Nothing Then
                frmMonitor2.Instance.Close()
            End If

            ' The start page is told about the sign-off in every case, but it signs off only when
            ' it is the active child.
            If frmMyNordeDor.Instance IsNot Nothing Then
                frmMyNordeDor.ForcedOffline()
                If Me.ActiveMdiChild Is frmMyNordeDor.Instance Then
                    frmMyNordeDor.Instance.SignOff()
                End If

                ServerCon.InSession = False
                ServerCon.InControl = False
            End If
            StatusWindow.ClearControl()
            OnTaskWindow.ClearControl()
            Call frmBasicPartPanelManagement.ResetVariables()
            Call SetMenusAndToolbarState()
            ServerConnection.Disconnected() ' Fire the Disconnected Event

            ' A document that is still active gets its items re-enabled for offline use, and the
            ' expandable panel's buttons are refreshed.
            If TypeOf Me.ActiveMdiChild Is frmDocument Then
                Call CType(Me.ActiveMdiChild, frmDocument).EnableDocumentItems()
                Instance.ExpandableNordeDorControls1.UpdateButtonsAndText()
            End If
            ' Matches the exact literal text only, so a pending import label is cleared and any
            ' other status text is kept.
            If (Me.sbpSave.Text = "Pending PPt Import...") Then
                Me.sbpSave.Text = String.Empty
            End If
            'Delete files for any saved lectures that are not uploaded.
            Call CleanUpPPtInLoader()

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        ' Reset outside the Try, so a later forced sign-off is not blocked even when this teardown
        ' threw.
        bProcessingForcedOffline = False
    End Sub

#End Region
#Region "ReturnSamedocs"
    'This is used in multiple places, should probably make it a function in frmdocument
    Private Function ReturnAllSameDocs(ByRef doc As frmDocument) As List(Of frmDocument)
        ' When signed on, a form counts as the same document when it has the same non-empty
        ' ClassID, the same book fileName, and is not in a session. When signed off, it counts
        ' when it has the same non-empty FilePath. On an exception the list gathered so far is
        ' returned.
        Dim myListSame As New List(Of frmDocument)
        Dim childForm As Form
        Try
            For Each childForm In Me.MdiChildren
                If TypeOf (childForm) Is frmDocument Then
                    If ServerCon.SignedOn Then
                        If CType(childForm, frmDocument).ClassID.Equals(doc.ClassID) Then
                            ' While signed on, notebooks with no class never match, even when
                            ' their file names are identical.
                            If doc.ClassID.Equals(Guid.Empty) = True Then
                                Continue For
                            End If
                            ' Keeps only forms whose book fileName equals doc's and which are not
                            ' in a session; every other form is skipped.
                            If (CType(childForm, frmDocument).Inboxes.dScroll.Book.fileName = doc.Inboxes.dScroll.Book.fileName _
                            And CType(childForm, frmDocument).Inboxes.dScroll.InSession = False) = False Then
                                Continue For
                            End If
                            myListSame.Add(CType(childForm, frmDocument))
                        End If
                    End If
                    If ServerCon.SignedOn = False Then
                        ' An empty FilePath never matches, so unsaved documents are not grouped
                        ' together.
                        If CType(childForm, frmDocument).FilePath = doc.FilePath AndAlso doc.FilePath <> String.Empty Then
                            myListSame.Add(CType(childForm, frmDocument))
                        End If
                    End If
                End If
            Next
            ' doc satisfies its own test in both branches, so it is removed here and only the
            ' other copies are returned.
            myListSame.Remove(doc)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return myListSame
    End Function
#End Region

#Region "Versioncontrols"
    ''' <summary>
    ''' After the user confirms, every other open copy of Doc's notebook takes the book returned by
    ''' Doc's Copy and has its filmstrip rebuilt. The copy is then moved to Doc's active page.
    ''' </summary>
    Friend Sub VersionControl(ByRef Doc As frmDocument)
        Dim sameDocs As List(Of frmDocument) = ReturnAllSameDocs(Doc)
        If sameDocs.Count >= 1 Then
            Dim response As System.Windows.Forms.DialogResult = MessageBox.Show(Me, String.Format(My.Resources.mwoodsmall.ReloadMultipleInstances, Doc.Text), My.Resources.Resources.Warning, MessageBoxButtons.YesNo)
            If response = System.Windows.Forms.DialogResult.Yes Then
                For Each sameDoc As frmDocument In sameDocs
                    sameDoc.Inboxes.dScroll.Book = CType(Doc.Inboxes.dScroll.Book.Copy, NoteBook)
                    Dim FS As FilmStrip50 = sameDoc.MyFilmStrip
                    FS.ClearViewer()
                    ' Pages are 1-based. Only the first 50 get a real thumbnail entry, a dirty
                    ' flag and a place in the image cache queue; later pages get a placeholder
                    ' entry that uses the refresh image.
                    For pageNumber As Integer = 1 To sameDoc.Inboxes.dScroll.Book.GetPages.Count
                        If pageNumber <= 50 Then
                            ' Redraw is suppressed around each addImage, and panel 1 is selected
                            ' once the first page is added.
                            FS.SupressRedraw = True
                            FS.addImage(sameDoc.Inboxes.dScroll.Book.GetPages(pageNumber).UniqueID, "", pageNumber)
                            If pageNumber = 1 Then
                                FS.SetCurrentPanel(1)
                            End If
                            FS.SupressRedraw = False
                            sameDoc.Inboxes.dScroll.Book.GetPages(pageNumber).IsDirty = True

                            Instance.imageCache.AddPageToQueue(sameDoc.Inboxes.dScroll.Book.GetPages(pageNumber), pageNumber, FS.ID, sameDoc.Tag, Not sameDoc.Inboxes.dScroll.InSession)
                        Else
                            FS.SupressRedraw = True
                            FS.addImage(sameDoc.Inboxes.dScroll.Book.GetPages(pageNumber).UniqueID, "Resources.Refresh", pageNumber)
                            FS.SupressRedraw = False
                        End If
                    Next
                    FS = Nothing
                    ' When the jump to Doc's active page returns False, the view is refreshed
                    ' instead. strPage then becomes, for example, "3/12" for page 3 of 12.
                    If sameDoc.Inboxes.dScroll.JumpToPanel(Doc.Inboxes.dScroll.activePage) = False Then sameDoc.Inboxes.dScroll.refresh()
                    sameDoc.strPage = (sameDoc.Inboxes.dScroll.activePage.ToString & "/" & sameDoc.Inboxes.dScroll.Book.GetPages.Count.ToString)
                Next
            End If
        End If
    End Sub
#End Region

#Region "ActiveDocChanged"
    ''' <summary>
    ''' Mirrors the active document's state onto the ribbon, menus, status bar and expandable panel.
    ''' Non-document children change nothing. The ribbon layout is suspended throughout and resumed
    ''' in Finally, even when an exception is logged.
    ''' </summary>
    Private Sub ActiveDocChanged()
        Try
            RibbonControl1.SuspendLayout()
            Dim d As frmDocument = Nothing
            If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
                d = CType(Me.ActiveMdiChild, frmDocument)
            End If

            If d IsNot Nothing Then
                Dim selectedTool As toolType = d.Inboxes.localTool.currentTool
                ' When PenWasInverted is set, the stored OldTool drives the ribbon instead of the
                ' current tool.
                If d.PenWasInverted Then
                    selectedTool = d.Inboxes.OldTool
                End If

                Select Case selectedTool
                    Case toolType.AnswerBoxTool : Call SelectAnswerBoxTool()
                    Case toolType.ArrowTool : Call SelectArrowTool()
                    Case toolType.CircleTool : Call SelectCircleTool()
                    Case toolType.EraserTool : Call SelectEraserTool()
                    Case toolType.LineTool : Call SelectLineTool()
                    Case toolType.PenTool : Call SelectPenTool()
                    Case toolType.HighlighterTool : Call SelectHighlighterTool(d.Inboxes.localTool.HighlightColor)
                    Case toolType.RectangleTool : Call SelectRectangleTool()
                    Case toolType.SelectionTool : Call SelectSelectionLassoTool()
                    Case toolType.SelectionBox : Call SelectSelectionBoxTool()
                    Case toolType.StraightLineTool : Call SelectStraightLineTool()
                    Case toolType.TableTool : Call SelectTableTool()
                    Case toolType.RichTextTool : Call SelectRichTextTool()
                    ' The palette tool opens a palette rather than just selecting a tool button.
                    Case toolType.PaletteTool : Call InsertPalette()
                    Case toolType.GPCircleTool : Call SelectGPCircleTool()
                    Case toolType.TextModeTool : Call SelectTextModeTool()
                End Select
                ' GPCircleTool is never kept as the remembered non-palette tool; the pen replaces
                ' it.
                If d.Inboxes.localTool.nonPaletteTool = toolType.GPCircleTool Then d.Inboxes.localTool.nonPaletteTool = toolType.PenTool

                Call SetColorButton(d.Inboxes.localTool.drawingColor)

                ' The student margin is given the same drawing colour as the document.
                StudentMargin.localTool.drawingColor = d.Inboxes.localTool.drawingColor
                setHighlightColor(d.Inboxes.localTool.HighlightColor)
                mnuViewBackObjs.Checked = d.DisplayBack
                mnuViewModObjs.Checked = d.DisplayMod
                mnuViewPartObjs.Checked = d.DisplayPart
                If d.Inboxes.dScroll.Book.isModified Then
                    sbpSave.Text = My.Resources.Resources.Modified
                Else
                    sbpSave.Text = String.Empty
                End If
                sbpPageInfo.Text = d.strPage   'this makes me sad for two reasons: (this sends a lot of messages and leaves a lot of string generation)
                UpdateCanChangeUserType(d)
                d.CheckGrouping()
                ' The filmstrip is bound only when the book has pages; an empty book leaves the
                ' panel's previous filmstrip in place.
                If d.Inboxes.dScroll.Book.GetPages.Count <> 0 Then
                    ExpandableNordeDorControls1.Filmstrip = d.MyFilmStrip
                End If


                With ExpandableNordeDorControls1
                    .SuspendLayout()

                    ' Filmstrip visibility: without a session it is always shown. In a session,
                    ' the session notebook's strip is hidden only while sync is locked. Any other
                    ' notebook's strip shows only when CanViewNonSessionNB is True and sync is not
                    ' locked.
                    If ServerCon.InSession Then
                        If d.Inboxes.dScroll.InSession Then
                            If d.MyFilmStrip IsNot Nothing Then
                                d.MyFilmStrip.Visible = (MySynchState <> SynchState.synchLocked)
                            End If
                        Else
                            If ServerCon.CanViewNonSessionNB AndAlso MySynchState <> SynchState.synchLocked Then
                                If d.MyFilmStrip IsNot Nothing Then
                                    d.MyFilmStrip.Visible = True
                                End If
                            Else
                                If d.MyFilmStrip IsNot Nothing Then
                                    d.MyFilmStrip.Visible = False
                                End If
                            End If
                        End If
                    Else
                        If d.MyFilmStrip IsNot Nothing Then
                            d.MyFilmStrip.Visible = True
                        End If
                    End If
                    If d.MyFilmStrip IsNot Nothing Then
                        d.MyFilmStrip.SetCurrentPanel(d.Inboxes.dScroll.activePage)
                    End If
                    .ResumeLayout(True)
                End With


                ExpandableNordeDorControls1.Chat = d.ChatControl
                If d.PreparedNotesFilmstrip IsNot Nothing Then
                    ExpandableNordeDorControls1.PreparedNotes = d.PreparedNotesFilmstrip
                End If
                d.ChatControl.Invalidate()
                ExpandableNordeDorControls1.UpdateButtonsAndText()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        Finally
            RibbonControl1.ResumeLayout()
            barStatus.Invalidate()
        End Try
    End Sub

    ''' <summary>
    ''' Both role menus are enabled only for notebooks with no class. Their checks mirror the
    ''' document's ObjectUserType. A Nothing doc is logged and ignored.
    ''' </summary>
    Private Sub UpdateCanChangeUserType(ByVal doc As frmDocument)

        If doc Is Nothing Then
            Log.WriteError("Unexpected input in UpdateCanChangeUserType: doc is nothing.")
            Exit Sub
        End If

        Try
            'we aren't allowed to change from moderatored to non-moderatored or vise-versa if the notebook is attached to a class
            mnuModerator.Enabled = doc.ClassID.Equals(Guid.Empty)
            mnuParticipant.Enabled = doc.ClassID.Equals(Guid.Empty)

            mnuModerator.Checked = (doc.ObjectUserType = ObjectUserType.Moderator)
            mnuParticipant.Checked = (doc.ObjectUserType = ObjectUserType.Participant)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for the instructor-type users of the current session's class. The result is
    ''' True only when the call returns status 0 and the "DEX" table is missing or empty, so one row
    ''' gives False and a failed call also gives False.
    ''' </summary>
    Public Function isLastModerator() As Boolean
        Dim dsUserList As New DataSet
        Dim UserList As DataTable
        Dim iUserCount As Integer
        Dim iErrStatus As Integer
        Dim iCount As Integer

        iCount = 0
        iErrStatus = ServerCon.Srv.GetSessionUsers(ServerCon.User.gNodeID, ServerCon.SessionX.ClassID, dsUserList, ElviLio.Enums.DUserType.Instructor)
        If iErrStatus = 0 Then
            UserList = dsUserList.Tables("DEX")
        Else
            Return False
        End If


        If UserList IsNot Nothing Then iCount = UserList.Rows.Count
        Return (iCount = 0)

    End Function

    ''' <summary>
    ''' The moderator's page is clamped to the book: 0 becomes 1, and 15 in a 12-page book becomes
    ''' 12. A participant's page is used as given and queued to the image cache at once. The jump
    ''' itself is deferred to AutoSynchTimer_Tick.
    ''' </summary>
    Public Sub Synchronize(ByVal page As Integer)
        Dim d As frmDocument = ServerCon.SessionDoc
        If d IsNot Nothing Then
            If d.Moderator Then
                If page < 1 Then
                    page = 1
                End If
                If page > d.Inboxes.dScroll.Book.Count Then
                    page = d.Inboxes.dScroll.Book.Count
                End If
                d.Inboxes.PageToChangeTo = page
            Else

                d.Inboxes.PageToChangeTo = page
                imageCache.AddPageToQueue(d.Inboxes.dScroll.Book.GetPages(page), page, d.MyFilmStrip.ID, d.Tag, Not d.Inboxes.dScroll.InSession)
            End If
            d.bSynchronizing = True
            AutoSynchTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' The button's position among the sync buttons plus one selects the 1-based BoardConfig item,
    ''' so the third button (index 2) reads item 3. The session document is activated first when it
    ''' is not the active child.
    ''' </summary>
    Public Sub Synchronize(ByVal btn As ButtonItem)
        Dim d As frmDocument = ServerCon.SessionDoc
        If d IsNot Nothing Then
            If d IsNot Me.ActiveMdiChild Then
                d.Activate()
            End If
            Dim b As Board = ServerCon.SessionX.BoardConfig.Item(SyncContainer.SubItems.IndexOf(btn) + 1)
            If b IsNot Nothing Then
                d.Inboxes.dScroll.JumpToPanel(b.PageNum)
            End If
            CheckSynched()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing outside a session. An offset zero of -1 throws; the exception is logged and
    ''' IsSynched is left unchanged, but the buttons are still refreshed.
    ''' </summary>
    Public Sub CheckSynched()
        If ServerCon.InSession Then
            Dim d As frmDocument = ServerCon.SessionDoc
            Try
                Dim offsetZero As Integer = ServerCon.SessionX.BoardConfig.ReturnOffsetZero
                If offsetZero = -1 Then
                    Throw New Exception(Errors.getMessage(900090000))
                End If
                ' The moderator is in sync when offset zero plus the board's SynchOffset equals
                ' the active page: offset zero 4 and SynchOffset 2 means page 6. A participant
                ' must be on offset zero itself.
                If d.Moderator Then
                    d.d_VerticalScroll.IsSynched = ServerCon.SessionX.BoardConfig.ReturnOffsetZero + ServerCon.SessionX.MyBoard.SynchOffset = d.Inboxes.ActivePage
                Else
                    d.d_VerticalScroll.IsSynched = ServerCon.SessionX.BoardConfig.ReturnOffsetZero = d.Inboxes.ActivePage
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
            Dim i As Integer = 1
            ' Buttons pair with BoardConfig items by 1-based position i. A position with no board
            ' disables its button; otherwise the image shows whether the active page is that
            ' board's page, at large size when there are two buttons or fewer.
            For Each b As ButtonItem In SyncContainer.SubItems
                If ServerCon.SessionX.BoardConfig.Item(i) Is Nothing Then
                    b.Enabled = False
                Else

                    b.Enabled = (MySynchState <> SynchState.synchLocked)
                    lblSync.Enabled = (MySynchState <> SynchState.synchLocked)

                    If d.Inboxes.dScroll.activePage = ServerCon.SessionX.BoardConfig.Item(i).PageNum Then
                        b.Image = IIf(Of Bitmap)(SyncContainer.SubItems.Count <= 2, My.Resources.Resources.synchronize24, My.Resources.Resources.synchronize16)
                        b.ImageSmall = My.Resources.Resources.synchronize16
                    Else
                        b.Image = IIf(Of Bitmap)(SyncContainer.SubItems.Count <= 2, My.Resources.Resources.synchronize_not24, My.Resources.Resources.synchronize_not161)
                        b.ImageSmall = My.Resources.Resources.synchronize_not161
                    End If
                End If
                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Polls until the deferred page change can happen. With no session document or no
    ''' StudentMargin, it stops and clears bSynchronizing.
    ''' </summary>
    Private Sub AutoSynchTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles AutoSynchTimer.Tick
        Try
            Dim d As frmDocument = ServerCon.SessionDoc

            If d Is Nothing Or StudentMargin Is Nothing Then
                AutoSynchTimer.Stop()
                If d IsNot Nothing Then
                    d.bSynchronizing = False
                End If
                Exit Sub
            End If

            ' The jump waits until neither the margin nor the inboxes are being drawn on. A
            ' participant under locked sync jumps at once. The timer stops only after the jump.
            If (MySynchState = SynchState.synchLocked And Not d.Moderator) Or (Not StudentMargin.Interacting And Not d.Inboxes.Interacting) Then
                d.Inboxes.dScroll.JumpToPanel(d.Inboxes.PageToChangeTo)

                AutoSynchTimer.Stop()
                d.bSynchronizing = False
            End If
            ' Participants have their sync state rechecked on every tick, including ticks where
            ' the jump is still pending.
            If Not d.Moderator Then
                CheckSynched()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
#End Region
End Class

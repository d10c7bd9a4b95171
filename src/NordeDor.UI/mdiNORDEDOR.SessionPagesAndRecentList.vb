' Handles the session side of the main MDI ribbon form: the per-board synchronization buttons,
' string cleansing, preparing pages by stripping unwanted or private objects and oversized RTF
' content, upgrading pages that arrive from a session, status bar updates, a timer-driven pointer
' queue, and the recently used notebooks menu. AddRemoveSynchButtons and ResetSyncButtons share
' SyncContainer, lblSync and the ribbon layout, and depend on
' ServerCon.SessionX.BoardConfig.MaxIndex and MySynchState. The recent list follows a fixed order:
' LoadRecentlyUsed starts a BackgroundWorker, RecentUsedListChanged fills icRecentDocs buttons
' with a path in each Tag and detaches the worker handlers, and btnRecent_Click later opens the
' path read back from that Tag.
Imports System.ComponentModel
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio

Partial Public Class mdiNORDEDOR : Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Prepare synchronization buttons and turn on/off controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddRemoveSynchButtons()
        ' Nothing happens unless MaxIndex is above zero and the user is not a TEACHER; otherwise
        ' the button count is brought into line with MaxIndex, one button per board.
        Dim i As Integer
        Dim synchButton As DevComponents.DotNetBar.ButtonItem
        'synch button for each of the boards
        If ServerCon.SessionX.BoardConfig.MaxIndex > 0 And Not ServerCon.SessionX.DClassUserTypeID = NordeDor.Common.UserType.TEACHER Then
            ' Growing rebuilds from scratch: with 2 buttons and MaxIndex 4 the container is
            ' cleared and 4 new buttons are created for indexes 1 to 4.
            If SyncContainer.SubItems.Count < ServerCon.SessionX.BoardConfig.MaxIndex Then
                SyncContainer.Visible = True
                SyncContainer.SubItems.Clear()
                For i = 1 To ServerCon.SessionX.BoardConfig.MaxIndex
                    synchButton = New DevComponents.DotNetBar.ButtonItem()
                    ' The count is read before the new button is added, so the first three buttons
                    ' get the 24 pixel image and any later ones the 16 pixel image; with MaxIndex
                    ' 5, buttons 1 to 3 are large and 4 to 5 small.
                    synchButton.Image = IIf(SyncContainer.SubItems.Count <= 2, My.Resources.synchronize24, My.Resources.synchronize16)
                    synchButton.ImageSmall = My.Resources.synchronize16
                    synchButton.Name = "bSynchronize"
                    synchButton.Tooltip = My.Resources.welleto.Synchronize
                    synchButton.Tag = "synchbutton"
                    synchButton.CanCustomize = False
                    synchButton.GlobalItem = False
                    SyncContainer.SubItems.Add(synchButton)
                    AddHandler synchButton.Click, AddressOf bSynchronize_Click

                    ' Bitwise And of two 0/1 values turned into a Boolean: the button is enabled
                    ' only when the session document is the active child, it is not a moderator in
                    ' single-moderator mode, and sync is not locked. For example, Moderator True
                    ' with bMultModerator False gives 0 And 1 = 0, so disabled.
                    synchButton.Enabled = (If(Me.ActiveMdiChild Is ServerCon.SessionDoc AndAlso Not (ServerCon.SessionDoc.Moderator = True And bMultModerator = False), 1, 0) And (If(MySynchState <> SynchState.synchLocked, 1, 0)))
                Next

                ' The ribbon must recalculate after items are added or it keeps the old layout.
                Me.rbNavigation.RecalcLayout()
                Me.rbNavigation.PerformLayout()

            ElseIf SyncContainer.SubItems.Count > ServerCon.SessionX.BoardConfig.MaxIndex Then
                Dim oldButton As DevComponents.DotNetBar.ButtonItem
                ' Buttons are taken from the front until the count matches MaxIndex; with 5
                ' buttons and MaxIndex 3 the first two go. The Click handler is detached first so
                ' a removed button no longer reaches bSynchronize_Click.
                While SyncContainer.SubItems.Count - ServerCon.SessionX.BoardConfig.MaxIndex <> 0
                    oldButton = CType(SyncContainer.SubItems.Item(0), DevComponents.DotNetBar.ButtonItem)
                    RemoveHandler oldButton.Click, AddressOf bSynchronize_Click
                    SyncContainer.SubItems.RemoveAt(0)
                End While

                Me.rbNavigation.RecalcLayout()
                Me.rbNavigation.PerformLayout()
            End If

            ' Label and container visibility follow whether any buttons remain; up to three
            ' buttons use one label text and more use the Many variant, and the label is disabled
            ' while sync is locked.
            If SyncContainer.SubItems.Count = 0 Then
                lblSync.Visible = False
                SyncContainer.Visible = False
            Else
                lblSync.Visible = True
                SyncContainer.Visible = True
                If SyncContainer.SubItems.Count <= 3 Then
                    lblSync.Text = My.Resources.eldemex.GoToModeratorPanelHTML
                Else
                    lblSync.Text = My.Resources.eldemex.GoToModeratorPanelHTMLMany
                End If
                lblSync.Enabled = (If(MySynchState <> SynchState.synchLocked, True, False))
            End If

            ' Runs after the ribbon changes so the rest of the view is laid out against the new
            ' ribbon size.
            RelayoutView()
        End If
    End Sub

    ''' <summary>
    ''' Used to reset the state of Synch Buttons
    ''' </summary>
    ''' <remarks></remarks>
    Sub ResetSyncButtons()
        ' Removes every button with its handler detached, so the next AddRemoveSynchButtons call
        ' finds a count of 0 and rebuilds from MaxIndex.
        Dim oldButton As DevComponents.DotNetBar.ButtonItem
        While SyncContainer.SubItems.Count > 0
            oldButton = CType(SyncContainer.SubItems.Item(0), DevComponents.DotNetBar.ButtonItem)
            RemoveHandler oldButton.Click, AddressOf bSynchronize_Click
            SyncContainer.SubItems.RemoveAt(0)
        End While

        lblSync.Visible = False
        SyncContainer.Visible = False

        Me.rbNavigation.RecalcLayout()
        Me.rbNavigation.PerformLayout()

        RelayoutView()

        MultModerator = False
    End Sub


    ''' <summary>
    ''' Synchronizes all of the followers to current page (sends a zero moderatorid)
    ''' </summary>
    ''' <remarks></remarks>
    Sub EndSessionSync()
        ' The command goes out through the session document before the local Follow Me controls
        ' are unchecked and their icon reset.
        Dim acmd As New ElviLio.Commands.AutoSync(False, False)
        ServerCon.SessionDoc.transmitCmd(acmd)
        btnFollowMe.Checked = False
        bFollowMeLock.Checked = False
        btnFollowMe.Image = My.Resources.followme32
    End Sub

    ''' <summary>
    ''' Returns a cleansed version of a filename
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetCleanAndSaveSafeString(ByVal filename As String) As String
        ' Invalid path characters are stripped first, then everything outside printable ASCII, so
        ' the result holds only characters 32 to 126.
        Return GetCleanString(NordeDor.ElviLio.Client.GlobalHelpers.StripInvalidPathChars(filename))
    End Function

    ''' <summary>
    ''' Cleanses a string, removes invalid characters
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetCleanString(ByVal str As String) As String
        ' Nothing comes back as Nothing; an empty string comes back empty without logging.
        If (str Is Nothing) Then
            Return str
        End If
        Dim charPos, j As Integer
        Dim strReturn As String = ""
        ' Characters 32 to 126 are kept, a carriage return (13) becomes a space, and everything
        ' else is dropped, including line feeds, tabs and non-ASCII letters; for example "a" CR LF
        ' "b" becomes "a b".
        For j = 0 To str.Length - 1
            charPos = AscW(str.Substring(j, 1))
            If charPos >= 32 And charPos <= 126 Then
                strReturn = strReturn & str.Substring(j, 1)
            ElseIf charPos = 13 Then
                strReturn = strReturn & " "
            End If
        Next
        ' An error is logged only when at least one character was changed or removed.
        If str <> strReturn Then
            NordeDor.Common.Log.WriteError("NordeDor had to cleanse the object before sending")
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Finds illegal characters in a string
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks>Returns -1 if not found, otherwise returns position</remarks>
    Public Shared Function IllegalCharPosition(ByVal str As String) As Integer
        ' Returns the index of the first character outside 32 to 126; unlike GetCleanString a
        ' carriage return counts as illegal here, so "ab" & Tab & "c" returns 2.
        Dim charPos, j As Integer
        For j = 0 To str.Length - 1
            charPos = AscW(str.Substring(j, 1))
            If charPos < 32 Or charPos > 126 Then
                Return j
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes private objects from a page
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Obsolete()>
    Public Sub RemovePrivateObjectsFromPage(ByRef p As ElviLio.Controls.Page)
        ' Works on the list from GetItems and writes it back with SetItems. Each delete object
        ' found after a private object was removed gets ignoreStartIndex set, since an item ahead
        ' of it in the list has gone.
        Dim removedPrivate As Boolean
        Dim obj As GraphicsObject
        Dim index As Integer
        Dim items As List(Of GraphicsObject) = p.GetItems()
        index = 0
        removedPrivate = False
        While index < items.Count
            obj = items(index)
            If obj.MyType = ElviLio.NordeDorType.rtDelete And removedPrivate Then
                CType(obj, DelObj).ignoreStartIndex = True
            End If
            If obj.isPrivate Then
                ' The index steps back after RemoveAt so the item that slid into this slot is not
                ' skipped.
                items.RemoveAt(index)
                index -= 1
                removedPrivate = True
            End If
            index += 1
        End While
        p.SetItems(items)
        ' Private text-mode content is cleared on both its RTF and XAML forms.
        If p.isTextModePrivate Then
            p.TextModeContentsMod = String.Empty
            p.TextModeContentsModXaml = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Removes unwanted (and optionally private) objects from a page and strips images from large texts
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="keepPrivateObjects"></param>
    ''' <remarks></remarks>
    Public Sub RemoveUnwantedObjectsFromPage(ByRef p As ElviLio.Controls.Page, ByVal keepPrivateObjects As Boolean)
        ' Walks the item list once, handling each object by type, and writes the list back with
        ' SetItems at the end. Audio and video are always dropped, and private objects are dropped
        ' only when keepPrivateObjects is False.
        Dim removedPrivate As Boolean
        Dim obj As GraphicsObject
        Dim index As Integer
        Dim items As List(Of GraphicsObject) = p.GetItems()
        index = 0
        removedPrivate = False
        While index < items.Count
            obj = items(index)
            ' Every animation whose ObjectID matches an object named in this delete's edit list is
            ' removed from the page.
            If obj.MyType = ElviLio.NordeDorType.rtDelete Then
                If removedPrivate Then
                    CType(obj, DelObj).ignoreStartIndex = True
                End If
                For Each ed As EditDet In CType(obj, DelObj).EditList
                    Try
                        ' The For bound is fixed at entry, so the k < AnimationCount guard stops
                        ' out-of-range reads after removals; k -= 1 rechecks the slot a removed
                        ' entry vacated. With 3 animations and a match at 0, k returns to 0 and
                        ' the loop ends when k reaches the new count of 2.
                        For k As Integer = 0 To p.AnimationCount - 1
                            If k < p.AnimationCount AndAlso ed.ObjectID = p.AnimationList(k).ObjectID Then
                                p.AnimationList.RemoveAt(k)
                                k -= 1
                            End If
                        Next
                    Catch ex As Exception
                        Log.WriteException(ex)
                    End Try
                Next
            ElseIf obj.MyType = ElviLio.NordeDorType.Image AndAlso CType(obj, ElviLio.Graphics.Image).slideText <> "" Then
                ' Assigns the property to itself so its setter runs on the current value.
                CType(obj, ElviLio.Graphics.Image).slideText = CType(obj, ElviLio.Graphics.Image).slideText
            ElseIf obj.MyType = ElviLio.NordeDorType.link Then
                ' Alias and Caption are each assigned to themselves so their setters run.
                CType(obj, Link).Alias = CType(obj, Link).Alias
                CType(obj, Link).Caption = CType(obj, Link).Caption
            ElseIf obj.MyType = ElviLio.NordeDorType.web Then
                ' URL is assigned to itself so its setter runs.
                CType(obj, WebPanel).URL = CType(obj, WebPanel).URL
            ElseIf obj.MyType = ElviLio.NordeDorType.rText Then
                Try
                    ' Only RTF over 20000 characters has its embedded objects removed; a failure
                    ' is logged per object so the loop carries on.
                    If CType(obj, RichText).RTF.Length > 20000 Then
                        RemoveImagesFromText(CType(obj, RichText).RTF, CType(obj, RichText).Xaml)
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            ElseIf obj.MyType = ElviLio.NordeDorType.rtEdit Then
                If CType(obj, EditObj).EditList.Count > 0 Then
                    For Each ed As EditDet In CType(obj, EditObj).EditList
                        Try
                            ' Each edit's RTF is checked on its own against the same 20000
                            ' character limit; a Nothing RTF is skipped.
                            If ed.Rtf IsNot Nothing AndAlso ed.Rtf.Length > 20000 Then
                                RemoveImagesFromText(ed.Rtf, ed.Xaml)
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try
                    Next
                End If
            ElseIf obj.MyType = ElviLio.NordeDorType.audio OrElse obj.MyType = ElviLio.NordeDorType.video Then
                ' Audio and video are removed whatever keepPrivateObjects says; they mark
                ' removedPrivate only when they are private and private objects are being dropped.
                items.RemoveAt(index)
                index -= 1
                If Not keepPrivateObjects And obj.isPrivate Then removedPrivate = True
            End If
            ' Audio and video are excluded here because they were already removed from this index
            ' above.
            If Not keepPrivateObjects And obj.isPrivate AndAlso Not (obj.MyType = ElviLio.NordeDorType.audio OrElse obj.MyType = ElviLio.NordeDorType.video) Then
                items.RemoveAt(index)
                index -= 1
                removedPrivate = True
            End If
            index += 1
        End While
        ' The page's own text-mode content is held to the same 20000 character limit.
        If p.TextModeContentsMod.Length > 20000 Then
            p.TextModeContentsMod = ElviLio.WPFUtilities.RichTextConverter.RemoveObjectsFromRTF(p.TextModeContentsMod)
        End If
        If p.TextModeContentsPart.Length > 20000 Then
            p.TextModeContentsPart = ElviLio.WPFUtilities.RichTextConverter.RemoveObjectsFromRTF(p.TextModeContentsPart)
        End If
        p.SetItems(items)
        ' Private text-mode content is cleared unless the preferences allow private ink import,
        ' independently of keepPrivateObjects.
        If Not ServerCon.Preferences.AllowPrivateInkImport And p.isTextModePrivate Then
            p.TextModeContentsMod = String.Empty
            p.TextModeContentsModXaml = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Remove images from inbox text during web prep
    ''' </summary>
    ''' <param name="RTF"></param>
    ''' <param name="XML"></param>
    ''' <remarks></remarks>
    Private Sub RemoveImagesFromText(ByRef RTF As String, ByRef XML As String)
        ' Both arguments are ByRef. When no XAML exists yet it is built from the RTF before
        ' objects are stripped, so the XAML keeps the full content while the RTF loses it. Any
        ' exception is logged, and the RTF stays as it was if the strip step fails.
        Try
            If String.IsNullOrEmpty(XML) Then
                'get a rich text box
                Dim rb As ElviLio.Controls.NordeDorRichTextBox = ElviLio.Controls.TextBoxCache.GetTextBox()
                'load rtf data into it
                rb.RTF = RTF
                'get the xml data
                XML = rb.Xaml
                ' The text box is cleaned up before it goes back to the shared cache, so the next
                ' user starts empty.
                rb.CleanUpForDisposal()
                'return the textbox to the cache
                ElviLio.Controls.TextBoxCache.ReturnTextBox(rb)
            End If
            'remove any objects in the rtf string
            RTF = ElviLio.WPFUtilities.RichTextConverter.RemoveObjectsFromRTF(RTF)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A page or object with an empty Version is treated as older content: its RTF goes through
    ''' stripTabs once and is then stamped with the product version, so later calls skip it. Images,
    ''' and captured web panels, fetch their image data from the session on every call.
    ''' </summary>
    Public Sub ProcessPageFromSession(ByVal p As ElviLio.Controls.Page)
        Dim needsRTFTransfer As Boolean = False
        If String.IsNullOrEmpty(p.Version) Then
            needsRTFTransfer = True
        End If

        If needsRTFTransfer = True Then
            ' Page text-mode content uses a fixed 1024 by 768 area and scale 1.
            p.TextModeContentsMod = RichText.stripTabs(p.TextModeContentsMod, 1024, 768, False, 1)
            p.TextModeContentsPart = RichText.stripTabs(p.TextModeContentsPart, 1024, 768, False, 1)

            p.Version = Application.ProductVersion
        End If

        Dim objList As List(Of GraphicsObject) = p.GetItems
        For Each obj As GraphicsObject In objList
            If obj.MyType = ElviLio.NordeDorType.Image Then
                CType(obj, ElviLio.Graphics.Image).SessionFetchImage(ServerCon.SessionX)
            ElseIf obj.MyType = ElviLio.NordeDorType.web Then
                If CType(obj, WebPanel).IsCapture = True Then
                    CType(obj, WebPanel).CapturedImage.SessionFetchImage(ServerCon.SessionX, obj)
                End If
            ElseIf obj.MyType = ElviLio.NordeDorType.rText AndAlso String.IsNullOrEmpty(CType(obj, RichText).Version) Then
                Dim rich_text As RichText = CType(obj, RichText)
                If String.IsNullOrEmpty(rich_text.Version) Then
                    ' Uses the object's own size and a scale of 1024 / pWidth; with pWidth 512 the
                    ' factor is 2.
                    rich_text.RTF = RichText.stripTabs(rich_text.RTF, rich_text.Width, rich_text.Height, True,
                                              1024 / rich_text.pWidth)

                    rich_text.Version = Application.ProductVersion
                End If
            ElseIf obj.MyType = ElviLio.NordeDorType.rtEdit Then
                Dim editObject As EditObj
                editObject = CType(obj, EditObj)
                For Each ed As EditDet In editObject.EditList
                    If String.IsNullOrEmpty(ed.Version) Then
                        ' Removable edit objects use the fixed 1024 by 768 area; others use their
                        ' box from ptStart to ptEnd, so a start of (100,50) and an end of
                        ' (400,250) gives 300 by 200, scaled by 1024 / pWidth.
                        If editObject.isRemovable Then
                            ed.Rtf = RichText.stripTabs(ed.Rtf, 1024, 768, False, 1)
                        Else
                            ed.Rtf = RichText.stripTabs(ed.Rtf, editObject.ptEnd.X - editObject.ptStart.X, editObject.ptEnd.Y - editObject.ptStart.Y, True, 1024 / editObject.pWidth)
                        End If

                        ed.Version = Application.ProductVersion
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepare raisevent calls for closing session (used when accessing through the instance only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RaiseCloseSessionWindows()
        ' With no handlers attached, RaiseEvent does nothing.
        RaiseEvent CloseSessionWindows()
    End Sub

    ''' <summary>
    ''' Used when a recording error occurs
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Private Sub RecordingError(ex As Exception)

    End Sub

    ''' <summary>
    ''' Used to handle the updating of information on conversions
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub ConversionStatusEvent(ByVal msg As String)
        ' Shows the conversion message in the save status panel.
        sbpSave.Text = msg
    End Sub

    ''' <summary>
    ''' Used to update the page information on pagechange
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="strPageInfo"></param>
    ''' <remarks></remarks>
    Sub pageChangedHandler(ByVal sender As Object, ByVal strPageInfo As String)
        ' Updates from documents other than the active child are ignored, and the grouping check
        ' is skipped while frmBasicPartPanelManagement is appending.
        If CType(sender, frmDocument) Is Me.ActiveMdiChild Then
            sbpPageInfo.Text = strPageInfo
            If Not frmBasicPartPanelManagement.isAppending Then
                CType(sender, frmDocument).CheckGrouping()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the NBSaveEvent to show progress
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Public Sub HandleNBSaveEvent(sender As Object, args As Common.NBSaveMsgEventArgs)
        ' Equal index and total means done, which also covers 0 of 0 without dividing. Otherwise
        ' the percentage is rounded on assignment to Integer: pIndex 3 of pTotal 8 gives 37.5,
        ' stored as 38.
        If args.pIndex = args.pTotal Then
            sbpSave.Text = My.Resources.eldemex.SaveComplete
            sbpSave.Tooltip = String.Empty
        Else
            Dim percentage As Integer = args.pIndex / args.pTotal * 100
            sbpSave.Text = String.Format(My.Resources.eldemex.SavingPercentage, percentage)
        End If
    End Sub

#End Region 'Methods

#Region "Events"

    ''' <summary>
    ''' Processes the delayed pointer commands
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timPointDelay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timPointDelay.Tick
        ' Handles one queued pointer command per tick. The pointer moves only when the command's
        ' panel is the page on screen, but the command is always stored as ActivePointerCMD. The
        ' timer stops once the queue is empty, and with no session document the queue is emptied
        ' and the timer stopped.
        Dim cmd As ElviLio.Commands.Pointer

        Dim currentDoc As frmDocument = ServerCon.SessionDoc
        If (currentDoc IsNot Nothing) Then
            If qPointer.Count > 0 Then

                cmd = qPointer.Dequeue
                If currentDoc.Inboxes.dScroll.activePage = cmd.Panel Then
                    currentDoc.Inboxes.movePointer(cmd)
                End If
                currentDoc.Inboxes.ActivePointerCMD = cmd
            Else
                timPointDelay.Enabled = False 'Turn off timer
            End If
        Else
            qPointer.Clear()
            timPointDelay.Enabled = False 'Turn off timer
        End If
    End Sub

    Private Sub mdiNORDEDOR_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Clears mInstance so the disposed form is no longer reachable through it.
            mInstance = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' handles the clicking of the recent files buttons
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRecent_Click(sender As Object, e As EventArgs)
        ' The path comes from the Tag set in RecentUsedListChanged. A missing file shows an error
        ' message, with the load error text when there is one. ProcessForServerNotebook gets the
        ' first chance at an existing file; only when it returns False is the file opened locally,
        ' and SignOn runs if that fails.
        Try
            Dim fileName As String = DirectCast(CType(sender, DevComponents.DotNetBar.ButtonItem).Tag, String)
            Dim lc As New LoadClass(fileName)
            If Not lc.hasFile Then
                If lc.isError Then
                    Log.WriteError(String.Format("Recent notebook returned error: {0} for path {1}", lc.errorMsg, fileName))
                    MessageBox.Show(Me, My.Resources.welleto.CannotOpenRecent & lc.errorMsg, My.Resources.Resources.NordeDor)
                    Return
                Else
                    Log.WriteError("The recent notebook was not available. " & fileName)
                    MessageBox.Show(Me, My.Resources.welleto.CannotOpenRecent, My.Resources.Resources.NordeDor)
                End If
            ElseIf Not ProcessForServerNotebook(lc) Then
                Dim doc = NotebookManager.OpenLocalNotebook(fileName)
                If doc Is Nothing Then
                    Log.WriteError("Could not open notebook: " & fileName)
                    SignOn()
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.welleto.CannotOpenRecent)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the when the recent used list has been computed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RecentUsedListChanged(sender As Object, e As RunWorkerCompletedEventArgs)
        ' Errors and cancellation are only logged. On success the result is passed on with
        ' TryCast, so a result that is not a List(Of String) arrives as Nothing and the overload
        ' logs and returns.
        Try
            If e.Error IsNot Nothing Then
                Log.WriteError(e.Error.Message)
            ElseIf e.Cancelled Then
                Log.WriteFormatted("RecentlyUsedList", "Recently used list changed cancelled")
            Else
                Log.WriteFormatted("RecentlyUsedList", "Recently Used List calculated, changing UI")
                Me.lblRecentNotebooks.Text = My.Resources.RecentNotebooks
                RecentUsedListChanged(TryCast(e.Result, List(Of String)))
            End If
            ' Both handlers are detached on every path so the finished worker keeps no references
            ' to this form or the manager.
            Dim worker As BackgroundWorker = TryCast(sender, BackgroundWorker)
            If worker IsNot Nothing Then
                RemoveHandler worker.DoWork, AddressOf RecentlyUsedManager.Instance.LoadRecentlyUsed
                RemoveHandler worker.RunWorkerCompleted, AddressOf RecentUsedListChanged
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' String list of recently used items
    ''' </summary>
    ''' <param name="FileList"></param>
    ''' <remarks></remarks>
    Private Sub RecentUsedListChanged(ByVal FileList As List(Of String))
        ' Fills the recent-document buttons from the list; SubItems index 0 is not a file button,
        ' so entries start at index 1.
        Try
            If FileList Is Nothing Then
                Log.WriteError("Empty FileList, exiting")
                Return
            End If
            ' FileList.Count + 1 items are needed; with 1 sub item and 3 files, buttons 1 to 3 are
            ' added. Buttons are never removed, so a shorter list leaves earlier extra buttons
            ' unchanged.
            If Me.icRecentDocs.SubItems.Count - 1 < FileList.Count Then
                For x As Integer = Me.icRecentDocs.SubItems.Count To FileList.Count
                    Dim newBtn As New DevComponents.DotNetBar.ButtonItem("btnRecent" & x)
                    AddHandler newBtn.Click, AddressOf Me.btnRecent_Click
                    Me.icRecentDocs.SubItems.Add(newBtn)
                Next
            End If
            Try
                Dim i As Integer = 1
                For Each docname As String In FileList
                    Dim strDocNamePath As String = docname
                    ' Only a ".lnk" suffix is trimmed from the path kept in Tag; a ".dlnk" name
                    ' ends in "dlnk", so it stays intact for the check below.
                    If strDocNamePath.EndsWith(".lnk") Then
                        strDocNamePath = strDocNamePath.Substring(0, strDocNamePath.Length - 4)
                    End If
                    ' The display name drops the last extension and the folder, so
                    ' "C:\Notes\Math.nb.lnk" shows as "Math.nb". A name with no "." makes
                    ' Substring throw, and the Catch below logs it and leaves the remaining
                    ' buttons unchanged.
                    Dim strDocNameActual As String = docname.Substring(0, docname.LastIndexOf(".")).Substring(docname.LastIndexOf("\") + 1)
                    Dim btn As DevComponents.DotNetBar.ButtonItem = CType(Me.icRecentDocs.SubItems.Item(i), DevComponents.DotNetBar.ButtonItem)
                    If btn IsNot Nothing Then
                        btn.Text = strDocNameActual
                        btn.Tag = strDocNamePath
                        btn.CanCustomize = False
                        ' Server links get a formatted tooltip naming the notebook; local files
                        ' show their full path.
                        If strDocNamePath.EndsWith(".dlnk") Then
                            btn.Tooltip = String.Format(My.Resources.welleto.FileOnNordeDorServer, strDocNameActual)
                        Else
                            btn.Tooltip = strDocNamePath
                        End If
                    End If
                    i += 1
                Next
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the loading of recently used files
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRecentlyUsed()
        ' LoadRecentlyUsed runs on a worker thread. RunWorkerCompleted is raised through the
        ' form's synchronization context, which lets RecentUsedListChanged update menu controls
        ' directly.
        Try
            Dim worker As New BackgroundWorker
            AddHandler worker.DoWork, AddressOf RecentlyUsedManager.Instance.LoadRecentlyUsed
            AddHandler worker.RunWorkerCompleted, AddressOf RecentUsedListChanged
            worker.RunWorkerAsync()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

#End Region 'Events

End Class

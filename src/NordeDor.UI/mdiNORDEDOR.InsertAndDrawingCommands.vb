' Partial main MDI form code that carries out the ribbon commands for full screen, inserting
' images, links, the palette, backgrounds and embedded web pages, grouping, screen grabs, and
' drawing color, highlight and selection settings. Most commands start with
' UpdatePreviewAnimation. Insert commands first leave text mode through SelectSelectionTool and
' then call CommitInboxChangesAndCloseOldTools, so pending edits are committed before new content
' arrives. Content goes to StudentMargin during replay or when private notes have focus, and to
' the active frmDocument's Inboxes otherwise. Tool and color state is also copied to the projector
' window's Inboxes whenever isProjectorMode is set.
Imports System.Printing
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Graphics

Imports System.Security.Permissions
Imports System.ComponentModel
Imports NordeDor.ZalvaTro.StudentUI
Imports NordeDor.Common
Imports NordeDor.Common.CommunicationDefaultValues
Imports NordeDor.ElviLio.Net
Imports NordeDor.ElviLio


Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Flips between full screen and normal view, with bIsFullScreen as the state switch. Entering
    ''' collapses the ribbon and the controls panel, maximizes the form, rearranges bars by screen
    ''' shape, hides the bottom dock site and opens the exit form. Leaving reverses these steps and
    ''' restores the controls panel for documents and monitors. In both directions the document is
    ''' locked while the layout changes and unlocked before its inboxes are resized. The button
    ''' check state, the log and the view-controls button are updated last.
    ''' </summary>
    Public Sub FullScreenToggleView()
        UpdatePreviewAnimation()

        '' Full screen is different for the white board and applications
        Dim inDoc As Boolean = TypeOf (Me.ActiveMdiChild) Is frmDocument
        ' Monitor windows count like documents only for restoring the controls panel and for
        ' enabling the view-controls button.
        Dim inMonitor As Boolean = TypeOf (Me.ActiveMdiChild) Is frmMonitor2
        ' Stays Nothing when the active child is not a document, so every document step below is
        ' skipped.
        Dim doc As frmDocument = Nothing
        If inDoc Then
            doc = DirectCast(Me.ActiveMdiChild, frmDocument)
        End If

        ' Dock-side work lists; the docking loops below act only on the bars that are in these
        ' lists.
        Dim leftBars As New List(Of DevComponents.DotNetBar.Bar)
        Dim TopBars As New List(Of DevComponents.DotNetBar.Bar)
        Dim RightBars As New List(Of DevComponents.DotNetBar.Bar)
        Dim visibleBars As New List(Of DevComponents.DotNetBar.Bar)

        If Not bIsFullScreen Then
            ' Bar layout is suspended here and resumed only after all docking and visibility
            ' changes are made, so the bars are laid out once.
            DotNetBarManager1.SuspendLayout = True
            Me.RibbonControl1.Expanded = False

            ' Collapsing the panel may change its visibility, so the current value is saved and
            ' put back right after.
            Dim controlsVisible As Boolean = Me.ExpandableNordeDorControls1.Visible
            Me.ExpandableNordeDorControls1.Expanded = False
            Me.ExpandableNordeDorControls1.Visible = controlsVisible
            Me.splitterControls.Visible = False
            ' we hide this just in case 

            If Not doc Is Nothing Then doc.Locked = True

            ' Form layout stays suspended until ResumeLayout further down, across the maximize and
            ' the docking changes.
            Me.SuspendLayout()

            ' this will prevent the window from hiding behind the start button (taskbar)
            ' http://www.codeproject.com/KB/window/WindowMaximise.aspx
            Me.WindowState = FormWindowState.Maximized

            ' Snapshot of the bars visible before full screen begins; it is used after the docking
            ' changes to decide which bars stay hidden.
            For Each uiBar As DevComponents.DotNetBar.Bar In DotNetBarManager1.Bars
                If uiBar.Visible Then visibleBars.Add(uiBar)
            Next

            ' Only one exit window is opened; if one is already open it is reused. Owning it to
            ' this form keeps it tied to the main window.
            If frmExitFullScreen.Instance Is Nothing Then
                Dim exitFullScreen As New frmExitFullScreen
                exitFullScreen.Owner = Me
                exitFullScreen.Show()
            End If

            ' Set size and location of full screen mode
            Dim bounds As System.Drawing.Rectangle = Screen.GetBounds(Me)
            ' Screens narrower than 4:3 count as portrait. For example, 1920/1080 = 1.78 is
            ' landscape, while 1280/1024 = 1.25 is treated as portrait.
            Dim isPortrait As Boolean = False

            ' Determine orientation of screen
            ' landscape if aspect ratio is large
            If bounds.Width / bounds.Height >= 4 / 3 Then
                isPortrait = False
            Else
                'portrait
                isPortrait = True
            End If

            ' Put toolbar at top if screen is portrait
            If isPortrait Then
                Dim line As Integer = 0
                Dim width As Integer = 0
                For i As Integer = 0 To RightBars.Count - 1
                    width += RightBars(i).Width
                    If width > bounds.Width - 20 Then
                        line += 1
                        width = RightBars(i).Width
                    End If
                    RightBars(i).DockOffset = i
                    RightBars(i).DockLine = line
                    RightBars(i).DockSide = DevComponents.DotNetBar.eDockSide.Top

                Next
                ' otherwise landscape: so put toolbar 
            Else

                For i As Integer = 0 To leftBars.Count - 1
                    leftBars(i).DockOffset = i
                    leftBars(i).DockLine = 0
                    leftBars(i).DockSide = DevComponents.DotNetBar.eDockSide.Left

                Next
                For i As Integer = 0 To TopBars.Count - 1
                    TopBars(i).DockOffset = i
                    TopBars(i).DockLine = 0
                    ' Bars from the TopBars list are docked on the right side, not the top.
                    TopBars(i).DockSide = DevComponents.DotNetBar.eDockSide.Right

                Next
            End If

            ' The bottom dock site stays hidden for all of full screen and is shown again on exit.
            Me.DotNetBarManager1.BottomDockSite.Hide()

            ' Bars that were not visible in the snapshot are forced hidden after the
            ' rearrangement.
            For Each uiBar As DevComponents.DotNetBar.Bar In DotNetBarManager1.Bars
                If Not visibleBars.Contains(uiBar) Then
                    uiBar.Visible = False
                End If
            Next

            Me.bIsFullScreen = True

            Me.ResumeLayout()

            DotNetBarManager1.SuspendLayout = False

            ' The document is unlocked before ResizeAndRepositionInboxes, so the inboxes are
            ' fitted to the final full-screen area.
            If Not doc Is Nothing Then doc.Locked = False
            If Not doc Is Nothing Then doc.ResizeAndRepositionInboxes()
        Else
            ' The document is locked again during the restore, mirroring the entry path.
            If Not doc Is Nothing Then doc.Locked = True

            DotNetBarManager1.SuspendLayout = True

            Me.RibbonControl1.Expanded = True

            ' The controls panel and splitter are brought back only when a document or monitor is
            ' active; other child types leave them as they are.
            If inDoc OrElse inMonitor Then

                Me.SuspendLayout()

                Me.ExpandableNordeDorControls1.Expanded = True
                ' change this back to the last NordeDorControl 
                Me.splitterControls.Visible = Me.ExpandableNordeDorControls1.Expanded

                ' The z-order calls run in this order so the controls panel, then the splitter,
                ' then the tab strip end up stacked in front of one another.
                Me.ExpandableNordeDorControls1.BringToFront()
                ' put the documentControlBar in front of the splitter
                Me.splitterControls.BringToFront()
                ' the splitter should be the front of the ribbon so it can be dragged
                Me.TabStrip1.BringToFront()

                Me.ResumeLayout()
            End If

            ' The active child is captured before the exit window is closed and the dock site
            ' reappears, so the same child can be reactivated at the end.
            Dim activeChild = Me.ActiveMdiChild
            If frmExitFullScreen.Instance IsNot Nothing Then frmExitFullScreen.Instance.Close()
            Me.DotNetBarManager1.BottomDockSite.Show()

            Me.bIsFullScreen = False

            DotNetBarManager1.SuspendLayout = False

            ' Runs after bIsFullScreen is cleared, so the panel refresh sees normal view.
            ExpandableNordeDorControls1.UpdateButtonsAndText()

            If Not doc Is Nothing Then doc.Locked = False
            If Not doc Is Nothing Then doc.ResizeAndRepositionInboxes()

            If activeChild IsNot Nothing Then
                Me.ActivateMdiChild(activeChild)
            End If

        End If

        'added this to make sure the fullscreen button is correctly checked 
        Me.bFullScreen.Checked = Me.bIsFullScreen
        Common.Log.WriteFormatted("Full Screen", Me.bIsFullScreen.ToString())
        ' The view-controls button is usable only outside full screen and only when a document or
        ' monitor window is active.
        Me.btnViewControls.Enabled = Not bIsFullScreen AndAlso (inDoc Or inMonitor)


    End Sub

    ''' <summary>
    ''' Opens the projector configuration window once, owned by this form; later calls just activate
    ''' the existing instance.
    ''' </summary>
    Private Sub startProjector()
        If frmConfigProjector.Instance Is Nothing Then
            Dim formProject As New frmConfigProjector
            formProject.Owner = Me
            formProject.Show()
        Else
            frmConfigProjector.Instance.Activate()
        End If
    End Sub

    '''
    ' Pastes an image file.
    '''
    Private Sub InsertImage()
        ' Filled from the bitmap before the bitmap is disposed, because only the size is needed
        ' after the paste.
        Dim theSize As SizeF
        Dim result As DialogResult = Nothing
        ' The dialog is shared, so its Multiselect and CheckFileExists values are saved here and
        ' restored in the outer Finally on every path.
        Dim multiOld = Me.OpenDlg.Multiselect
        Dim checkFileOld = Me.OpenDlg.CheckFileExists
        Try
            UpdatePreviewAnimation()
            If Me.bTextMode.Checked Then
                SelectSelectionTool()
            End If
            ' Pending inbox edits are committed and old tools closed before the dialog opens, so
            ' the image is not mixed into an unfinished edit.
            Me.CommitInboxChangesAndCloseOldTools()

            '    Dialog filter for picture(*.png; *.bmp*; *.jpg*; *.jpeg*; *.jpe*; *.gif*; *.tiff*; *.tif*)
            Me.OpenDlg.Filter = My.Resources.velravex.GraphicFileTypes
            Me.OpenDlg.Multiselect = False
            Me.OpenDlg.CheckFileExists = True

            result = Me.OpenDlg.ShowDialog()

            Dim bitmap As System.Drawing.Bitmap = Nothing
            If result = Windows.Forms.DialogResult.OK Then
                Dim theCursor As Cursor = System.Windows.Forms.Cursor.Current
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Dim imagePasted As Boolean = True
                Dim saveLocation As String = String.Empty
                Try
                    ' saveLocation starts empty and is passed to PasteImage; whatever it holds
                    ' afterwards is the path given to insertImageBox below.
                    bitmap = New Drawing.Bitmap(Me.OpenDlg.FileName)

                    ElviLio.Graphics.Image.PasteImage(bitmap, saveLocation)

                    theSize = bitmap.PhysicalDimension

                Catch ex As Exception
                    Common.Log.WriteException(ex)
                    ' A load or paste failure is logged and reported, and the flag stops any
                    ' insertion; the Finally still disposes the bitmap.
                    imagePasted = False
                    MessageBox.Show(Me, My.Resources.welleto.ImageUnsupported, My.Resources.Resources.NordeDor)
                Finally
                    If bitmap IsNot Nothing Then bitmap.Dispose() : bitmap = Nothing
                End Try

                If imagePasted Then
                    ' scale the image if necessary 
                    Dim scaleFactor As Single

                    ' Replay or focused private notes put the image in the student margin at a
                    ' fixed (10, 10) with no scaling.
                    If InReplay OrElse ExpandableNordeDorControls1.PrivateNotesHasFocus Then

                        Me.StudentMargin.localTool.activeGraphic = True
                        '    Insert into the displayed image into the page. 
                        Me.StudentMargin.insertImageBox(saveLocation, New System.Windows.Point(10, 10))
                    Else
                        ' DirectCast requires the active child to be a document; any other child
                        ' throws, and the outer Catch reports the insert error.
                        Dim inboxes As WPFInbox = DirectCast(Me.ActiveMdiChild, frmDocument).Inboxes
                        '    Insert into the displayed image into the page. 

                        '    scaled calculations 
                        ' scales for "NormalResolution" to sessionSize; then scales to the inbox; 
                        scaleFactor = CSng(inboxes.ActualWidth / inboxes.sessionSize.Width)

                        ' The image size is first converted from session scale to inbox scale. For
                        ' example, an 800x600 image with ActualWidth 1000 and sessionSize.Width
                        ' 2000 gets a factor of 0.5, giving 400x300.
                        theSize = New SizeF(CSng(theSize.Width * scaleFactor), CSng(theSize.Height * scaleFactor))
                        If theSize.Width > inboxes.ActualWidth Or theSize.Height > inboxes.ActualHeight Then
                            ' When the scaled image overflows, the dimension that overflows more
                            ' sets the fit factor. With a 1000x250 inbox and a 400x300 image, 0.4
                            ' < 1.2, so the factor is 250/300 = 0.833.
                            If theSize.Width / inboxes.ActualWidth > theSize.Height / inboxes.ActualHeight Then
                                scaleFactor = CSng(inboxes.ActualWidth / theSize.Width)
                            Else
                                scaleFactor = CSng(inboxes.ActualHeight / theSize.Height)
                            End If
                        Else
                            scaleFactor = 1
                        End If

                        ' center in middle of page
                        Dim pointNew As New System.Windows.Point(inboxes.ActualWidth / 2 - theSize.Width * scaleFactor * 0.9 / 2, inboxes.ActualHeight / 2 - theSize.Height * scaleFactor * 0.9 / 2)

                        inboxes.localTool.activeGraphic = True

                        inboxes.insertImageBox(saveLocation, pointNew)
                    End If
                End If
                ' The cursor saved before the wait cursor is put back once the insert path
                ' finishes.
                System.Windows.Forms.Cursor.Current = theCursor
                theCursor.Dispose()
            End If

        Catch ex As Exception
            Common.Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.rallevel.InsertImageError, My.Resources.Resources.NordeDor)
        Finally
            OpenDlg.Multiselect = multiOld
            OpenDlg.CheckFileExists = checkFileOld
        End Try
    End Sub

    ''' <summary>
    ''' Both panel inserts assume the active child is a frmDocument and pass the call straight to
    ''' it.
    ''' </summary>
    Private Sub InsertNewPanelBefore()
        CType(Me.ActiveMdiChild, frmDocument).insertNewPanelBefore()
    End Sub

    Private Sub InsertNewPanelAfter()
        CType(Me.ActiveMdiChild, frmDocument).insertNewPanelAfter()
    End Sub

    '''
    ' Inserts a hyperlink.
    '''
    Private Sub InsertLink()
        ' Same preparation as image insertion: leave text mode and commit pending inbox changes
        ' before the link dialog opens.
        UpdatePreviewAnimation()
        If Me.bTextMode.Checked Then
            SelectSelectionTool()
        End If
        Me.CommitInboxChangesAndCloseOldTools()

        ' Open dialog to get information about the link.
        Dim frmHyperlink As New frmSelectLink
        frmHyperlink.Owner = Me
        ' The dialog's alias, link, tooltip and color choices are read afterwards from shared
        ' members of frmSelectLink, not from this instance.
        Dim result As DialogResult = frmHyperlink.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            If InReplay OrElse ExpandableNordeDorControls1.PrivateNotesHasFocus Then
                Dim theColor As System.Drawing.Color
                ' The link color is blue when the dialog's default option is set. Otherwise it is
                ' the active document's drawing color, even when the link goes into the margin.
                If frmSelectLink.DefaultColor Then
                    theColor = System.Drawing.Color.Blue
                Else
                    theColor = CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.drawingColor
                End If

                Dim HScrolls = ExpandableNordeDorControls1.HScrollBar1
                Dim VScrolls = ExpandableNordeDorControls1.VScrollBar1

                StudentMargin.insertHyperLink( _
                    frmSelectLink.sAlias, _
                    frmSelectLink.sLink, _
                    frmSelectLink.UseTooltip, _
                    theColor, _
                    New System.Windows.Point(10, 10))

                ' After a margin insert, each visible scroll bar is centered at (Maximum -
                ' LargeChange) / 2. For example, Maximum 1000 and LargeChange 200 give 400,
                ' rounded by CInt.
                If HScrolls.Visible Then HScrolls.Value = CInt((HScrolls.Maximum - HScrolls.LargeChange) / 2)
                If VScrolls.Visible Then VScrolls.Value = CInt((VScrolls.Maximum - VScrolls.LargeChange) / 2)
            Else
                Dim theColor As System.Drawing.Color
                If frmSelectLink.DefaultColor Then
                    theColor = System.Drawing.Color.Blue
                Else
                    theColor = CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.drawingColor
                End If


                ' Document links are inserted without a position argument, unlike the margin path,
                ' which places them at (10, 10).
                CType(Me.ActiveMdiChild, frmDocument).Inboxes.insertHyperLink( _
                                frmSelectLink.sAlias, _
                                frmSelectLink.sLink, _
                                frmSelectLink.UseTooltip, _
                                theColor)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Switches to the palette tool and shows the palette window, creating it once if none exists.
    ''' </summary>
    Private Sub InsertPalette()
        CommitInboxChangesAndCloseOldTools()
        SetCurrentTool(toolType.PaletteTool)
        ' The status text from before the palette took over is saved and handed to the palette
        ' through statusBarHold after the window is shown.
        Dim statusBarTmp As String = sbpTool.Text
        sbpTool.Text = String.Format(My.Resources.Resources.CurrentTool, My.Resources.Resources.ImagePalette)


        If frmPalette.instance IsNot Nothing Then
            frmPalette.instance.Show()
        Else
            Dim formPalette As New frmPalette
            formPalette.Owner = Me
            formPalette.Show()
        End If
        frmPalette.instance.statusBarHold = statusBarTmp
    End Sub

    Public Sub CaptureEmbed()
        UpdatePreviewAnimation()

        ' A ribbon opened as a popup while collapsed is closed first, so it does not cover the
        ' page being captured.
        If RibbonControl1.Expanded = False AndAlso RibbonControl1.IsPopupMode Then
            RibbonControl1.CloseRibbonMenu()
        End If

        ' Implicit conversion to frmDocument; a non-document child fails here before any of the
        ' checks below.
        Dim wbPage As frmDocument = Me.ActiveMdiChild

        ' A browser shown in the student margin cannot be captured while private notes have focus.
        ' And evaluates both conditions before deciding.
        If StudentMargin.isBrowserShown And _
                                  ExpandableNordeDorControls1.PrivateNotesHasFocus Then
            MessageBox.Show(Me, My.Resources.welleto.CannotCaptureOnMargin, My.Resources.Resources.NordeDor)
        ElseIf wbPage.Inboxes.isBrowserShown Then

            ' The child window and then the main form are maximized before capture, so the
            ' embedded page is captured at full size.
            If Me.ActiveMdiChild.WindowState <> FormWindowState.Maximized Then
                Me.ActiveMdiChild.WindowState = FormWindowState.Maximized
            End If

            If Me.WindowState <> FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            End If

            ' The web browser is disabled and the form refreshed before capturing, so the embedded
            ' page has repainted when CaptureEmbeddedPage runs.
            Me.Enabled_WebBrowser(False)
            ' allows the embedded page to update itself 
            Me.Refresh()

            ' CaptureEmbeddedPage reports success as a Boolean; only a False result shows the
            ' failure message.
            If Not wbPage.Inboxes.CaptureEmbeddedPage() Then
                MessageBox.Show(Me, My.Resources.welleto.EmbeddedPageCaptureFail, My.Resources.Resources.NordeDor)
            End If

        Else
            MessageBox.Show(Me, My.Resources.welleto.FirstEmbedPage, My.Resources.Resources.NordeDor)
        End If
    End Sub

    ''' <summary>
    ''' Opens the embed dialog, prefilled from the document's current browser state, and on OK
    ''' inserts the chosen page into the active document.
    ''' </summary>
    Public Sub EmbedNew()
        UpdatePreviewAnimation()

        If Me.bTextMode.Checked Then
            SelectSelectionTool()
        End If

        Dim wbPage As frmDocument = TryCast(Me.ActiveMdiChild, frmDocument)
        ' Non-document children end the command quietly, with no message.
        If wbPage Is Nothing Then
            Exit Sub
        End If
        Dim fEmbedView As New frmEmbedPage
        fEmbedView.Owner = Me

        fEmbedView.URL = wbPage.Inboxes.BrowseURL
        fEmbedView.EmbeddedContent = wbPage.Inboxes.BrowseContent
        ' The target spot is copied from BrowserLocation only when a browser is already shown;
        ' otherwise the dialog keeps its own value.
        If wbPage.Inboxes.isBrowserShown Then
            fEmbedView.TargetSpot = CInt(wbPage.Inboxes.BrowserLocation)
        End If

        If (fEmbedView.ShowDialog() = DialogResult.OK) Then
            rtabBrowser.Checked = True
            ' Pending inbox edits are committed only after the user confirms, just before the
            ' embedded page is inserted.
            Me.CommitInboxChangesAndCloseOldTools()

            wbPage.Inboxes.insertEmbeddedPage(fEmbedView.URL, fEmbedView.SavedEmbed, fEmbedView.TargetSpot, True)
            Dim isEnabled As Boolean = True
            ' A target spot of 0 disables the link, image and palette commands; any other spot
            ' enables them again.
            If fEmbedView.TargetSpot = 0 Then
                isEnabled = False
            End If


            mnuInsertLink.Enabled = isEnabled
            mnuInsertImage.Enabled = isEnabled

            Me.bPalette.Enabled = isEnabled

        End If
    End Sub


    ''' <summary>
    ''' Commits the shown browser on the active document. Errors are logged only, with no message to
    ''' the user.
    ''' </summary>
    Private Sub CommitEmbed()
        UpdatePreviewAnimation()
        Try

            Dim wbPage As frmDocument = TryCast(Me.ActiveMdiChild, frmDocument)


            If wbPage IsNot Nothing Then
                If wbPage.Inboxes.isBrowserShown Then
                    wbPage.Inboxes.CommitBrowser()
                Else
                    MessageBox.Show(Me, My.Resources.welleto.FirstEmbedPage, My.Resources.Resources.NordeDor)
                End If
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Navigates the embedded browser back. Nothing happens unless the active child is a document.
    ''' </summary>
    Private Sub BrowseBackEmbed()

        UpdatePreviewAnimation()

        Dim wbPage As frmDocument = TryCast(Me.ActiveMdiChild, frmDocument)

        If wbPage IsNot Nothing Then

            wbPage.Inboxes.browseBackSafely()

        End If

    End Sub

    ''' <summary>
    ''' Toggles the part-browsing button, then syncs the session when one exists.
    ''' </summary>
    Private Sub TogglePartBrowsing()
        If Me.btnPartBrowsing.Checked Then
            Me.btnPartBrowsing.Checked = False
        Else
            Me.btnPartBrowsing.Checked = True
        End If

        If Not ServerCon.SessionX Is Nothing Then
            ' The command is sent only when the session flag differs from the new button state, so
            ' repeated toggles to the same value send nothing. The session flag is updated even
            ' when there is no session document to transmit through.
            If ServerCon.SessionX.bPartBrowse <> Me.btnPartBrowsing.Checked Then
                Dim partBrowse As New PartBrowse(Me.btnPartBrowsing.Checked)
                If Not ServerCon.SessionDoc Is Nothing Then
                    ServerCon.SessionDoc.transmitCmd(partBrowse)
                End If
                ServerCon.SessionX.bPartBrowse = Me.btnPartBrowsing.Checked
            End If
        End If
    End Sub


    ''' <summary>
    ''' The background dialog is modal and is disposed as soon as it closes. The projector window is
    ''' redrawn afterwards so it shows the new background.
    ''' </summary>
    Private Sub InsertBackground()
        UpdatePreviewAnimation()
        Dim frmBackground As New frmBackground
        frmBackground.Owner = Me
        frmBackground.ShowDialog()
        frmBackground.Dispose()
        If isProjectorMode Then
            frmProjectorMode.Instance.redraw()
        End If
    End Sub

    ''' <summary>
    ''' The document's GroupingOn state decides whether this click ends or starts a group.
    ''' </summary>
    Private Sub ToggleGrouping()
        UpdatePreviewAnimation()

        Dim frmDoc As frmDocument = Me.ActiveMdiChild

        If frmDoc.GroupingOn() Then
            StopGrouping()
        Else
            StartGrouping()
        End If
    End Sub


    ''' <summary>
    ''' Grouping is written as a groupBegin marker object added to the active page, after which the
    ''' document rechecks its grouping state.
    ''' </summary>
    Private Sub StartGrouping()
        Dim groupingObj As New Group(GroupType.groupBegin)

        'ObjectSelected and objectsSelected is not set to true or false at this point because it would require scanning the 
        'entire pages collection.  with Objects Selected being set in the Mouse Single Click events it should work okay. 

        DirectCast(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.addObject(groupingObj, _
                                               DirectCast(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.activePage)


        DirectCast(Me.ActiveMdiChild, frmDocument).CheckGrouping()

    End Sub

    ''' <summary>
    ''' Ends a group by adding a groupEnd marker to the active page instead of changing objects
    ''' directly. The document then rechecks its grouping state.
    ''' </summary>
    Private Sub StopGrouping()
        ' The user clicked on ungroup.
        ' we now have to use a grouping object so the ungrouping occurs at a proper time 
        Dim groupingObj As New Group(GroupType.groupEnd)

        DirectCast(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.addObject(groupingObj, _
                DirectCast(Me.ActiveMdiChild, frmDocument).Inboxes.dScroll.activePage)

        DirectCast(Me.ActiveMdiChild, frmDocument).CheckGrouping()
    End Sub

#Region "Screen Grab / Capture"

    ''' <summary>
    ''' Opens the screen-grab window with the active child as its target document. When a grab
    ''' window already exists, it is only retargeted and activated.
    ''' </summary>
    Private Sub InsertScreenGrab()
        Try

            UpdatePreviewAnimation()
            ' Perform any pending text box commits.
            If Me.bTextMode.Checked Then
                SelectSelectionTool()
            End If

            If frmEnhancedScreenGrab.Instance Is Nothing Then

                ' The main window is minimized only when a new grab window is created, so it is
                ' not on screen as grabbing starts; an existing grab window does not minimize it.
                Me.WindowState = FormWindowState.Minimized


                Dim grabForm As New frmEnhancedScreenGrab
                grabForm.CallingDoc = Me.ActiveMdiChild
                grabForm.Show()
                grabForm.Activate()
            Else
                frmEnhancedScreenGrab.Instance.CallingDoc = Me.ActiveMdiChild
                frmEnhancedScreenGrab.Instance.Activate()
            End If
        Catch ex As Exception
            Common.Log.WriteException(ex)
        End Try

    End Sub

#End Region


#Region " Document Window Changes "

#Region "Color"

    ''' <summary>
    ''' Applies a drawing color to the document, the student margin and, in projector mode, the
    ''' projector window. It then updates the color button and speed toolbar, switches to the pen
    ''' tool if the current tool ignores color, raises ColorChanged and returns focus to the
    ''' inboxes.
    ''' </summary>
    Public Sub setColor(ByVal theColor As System.Drawing.Color)

        UpdatePreviewAnimation()

        ' if the active child form is not a frmdocument or frmMonitor2 then return 
        If Not (TypeOf (Me.ActiveMdiChild) Is frmDocument) Then
            Log.WriteError("Error in SetColor: frmdocument is not activemdichild.  Not setting color: " & theColor.Name)
            Exit Sub
        End If

        ' Static local, so the private-ink warning is shown only on the first purple selection for
        ' this form instance.
        Static showColorWarning As Boolean = True
        Try

            Dim inboxOwner As BaseBox.BoxType

            inboxOwner = WPFInbox.ActiveInboxOwner

            Dim frmDoc As frmDocument = Me.ActiveMdiChild

            ' Purple marks private ink. If polling is selected, pending inbox changes are
            ' committed before the color switches.
            If theColor.Equals(Color.Purple) Then
                ' Post alert about private ink
                If showColorWarning Then
                    MessageBox.Show(Me, My.Resources.welleto.PrivateInkWarning, My.Resources.Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    showColorWarning = False
                End If

                If frmDoc.Inboxes.PollSelected Then
                    ' commit private ink
                    frmDoc.CommitInboxChanges()
                End If

            End If

            ' state the color change 

            frmDoc.Inboxes.localTool.drawingColor = theColor
            StudentMargin.localTool.drawingColor = theColor

            If isProjectorMode Then
                frmProjectorMode.Instance.Inboxes.localTool.drawingColor = theColor
            End If

            SetColorButton(theColor)
            setSpeedToolbar(Drawing.Color.FromName(theColor.Name))

            ' check if we should open to the default pentool after changing color
            If Not Me.CurrentToolUsesColor Then
                Me.SelectPenTool()
            End If

            RaiseEvent ColorChanged(theColor)

            ' set focus back to the document 
            DirectCast(Me.ActiveMdiChild, frmDocument).RefocusInboxes()


        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the highlight color on the document, the student margin and, in projector mode, the
    ''' projector window. It then checks the matching highlighter submenu button.
    ''' </summary>
    Public Sub setHighlightColor(ByVal theColor As System.Drawing.Color)
        ' save the current highlight color in documentvariables for saving color is tabs
        CType(Me.ActiveMdiChild, frmDocument).Inboxes.localTool.HighlightColor = theColor

        ' also change the Students's highlight color 

        StudentMargin.localTool.HighlightColor = theColor

        ' depress the button for the highlight state 

        For Each bP As DevComponents.DotNetBar.ButtonItem In bHighlighter.SubItems
            ' A submenu button is checked when its Description equals the color's Name. The
            ' checked button's images are copied to every ribbon item named "bHighlighter"; if no
            ' Description matches, nothing is checked and the images stay as they were.
            bP.Checked = (bP.Description = theColor.Name)
            If bP.Checked Then
                ' find all related buttons in the ribbon bar and update the image
                Dim items As ArrayList = RibbonControl1.RibbonStrip.GetItems("bHighlighter", bHighlighter.GetType(), True)

                For Each item As DevComponents.DotNetBar.ButtonItem In items
                    item.Image = bP.Image
                    item.ImageSmall = bP.ImageSmall
                Next
            End If
        Next

        If isProjectorMode Then
            frmProjectorMode.Instance.Inboxes.localTool.HighlightColor = theColor

        End If

    End Sub

#End Region


#Region "Selection Mode"
    ''' <summary>
    ''' Stores lasso or box selection on the document, if one is active. The selection buttons'
    ''' images are updated either way, and the matching default selection tool is then selected.
    ''' </summary>
    Public Sub setSelectionMode(ByVal isLasso As Boolean)
        Dim frmDoc As frmDocument = Nothing
        Try
            If TypeOf (Me.ActiveMdiChild) Is frmDocument Then
                frmDoc = Me.ActiveMdiChild
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        If isLasso Then
            If frmDoc IsNot Nothing Then
                frmDoc.SelectionModeIsSelectionBox = False
            End If
            ' GetItems finds every ribbon copy of the selection button, so all copies show the
            ' lasso image.
            For Each item As DevComponents.DotNetBar.ButtonItem In RibbonControl1.RibbonStrip.GetItems(bSelection.GlobalName, bSelection.GetType(), True)
                item.Image = bSelectionLasso.Image
                item.ImageSmall = bSelectionLasso.ImageSmall
            Next
        Else
            If frmDoc IsNot Nothing Then
                frmDoc.SelectionModeIsSelectionBox = True
            End If
            For Each item As DevComponents.DotNetBar.ButtonItem In RibbonControl1.RibbonStrip.GetItems(bSelection.GlobalName, bSelection.GetType(), True)
                item.Image = bSelectionBox.Image
                item.ImageSmall = bSelectionBox.ImageSmall
            Next
        End If

        ' Receives True for box selection and False for lasso.
        SelectDefaultSelectionTool(Not isLasso)
    End Sub

#End Region

#Region "Thickness"


    ''' <summary>
    ''' Opens the color picker modally with the document's current color and thickness. When a
    ''' picker already exists, it is only activated.
    ''' </summary>
    Public Sub DrawingColor()
        UpdatePreviewAnimation()

        If frmColorPicker.Instance Is Nothing Then
            If (TypeOf (Me.ActiveMdiChild) Is frmDocument) Then
                Dim frmDoc As frmDocument = Me.ActiveMdiChild

                ' The local variable shadows the frmColorPicker type name inside this branch; the
                ' Else branch below refers to the type's Instance.
                Dim frmColorPicker As New frmColorPicker(frmDoc.Inboxes.localTool.drawingColor, frmDoc.Inboxes.localTool.PixelThickness)
                frmColorPicker.Owner = Me
                AddHandler frmColorPicker.DrawingThickChanged, AddressOf Me.thicknessChanged
                Dim inboxOwner As BaseBox.BoxType
                ' The active inbox owner is read before the modal dialog opens and checked after
                ' it closes.
                inboxOwner = WPFInbox.ActiveInboxOwner

                frmColorPicker.ShowDialog()
                ' When the dialog was opened from undocked private notes, the private notes
                ' control is reactivated and the student margin refocused.
                If inboxOwner = BaseBox.BoxType.PrivateNotes AndAlso ExpandableNordeDorControls1 IsNot Nothing AndAlso ExpandableNordeDorControls1.PrivateNotesIsUndocked Then
                    ExpandableNordeDorControls1.ActivateControl(NordeDor.Common.NordeDorControlType.PrivateNotes)
                    If StudentMargin IsNot Nothing AndAlso Not StudentMargin.IsFocused Then
                        StudentMargin.Focus()
                    End If
                End If
            End If
        Else
            frmColorPicker.Instance.Activate()
        End If
    End Sub

#End Region


#End Region

End Class ' mdiNordedor 

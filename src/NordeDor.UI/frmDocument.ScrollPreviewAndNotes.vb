Imports System.IO
Imports System.Threading

Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls

Imports NordeDor.Common


Partial Public Class frmDocument
    Inherits Form

    'Form methods

    ' display updated work area for hierarchical teacher view
    ' canvas area is the scale factor multiplied by the length of the inbox and desktop, else the camera visible width
    ' rectangle. the view needs to be updated when either inboxes are moved for a new resolution, or desktop window
    ' changes resolution and aspect ratio
    Private Sub updateCanvasVisibleArea()

        Using imageClient As System.Drawing.Graphics = Me.CreateGraphics()

            Dim visibleLeft As Integer
            Dim visibleHeight As Integer
            Dim visibleWidth As Integer
            Dim visibleTop As Integer

            ' Nothing is updated while the visible client area has no width or height.
            If imageClient.VisibleClipBounds.Width > 0 Then
                If imageClient.VisibleClipBounds.Height > 0 Then

                    ' Zoom is a percentage, and dividing by Zoom / 100 turns client pixels into
                    ' canvas units. A panel at X = -200 with a zoom of 200 gives a left edge of
                    ' 100.
                    visibleLeft = -pnlInboxContainer.Location.X / (Inboxes.Zoom / 100)
                    visibleTop = -pnlInboxContainer.Location.Y / (Inboxes.Zoom / 100)
                    ' The width excludes the vertical scrollbar so the canvas is not counted under
                    ' it.
                    visibleWidth = imageClient.VisibleClipBounds.Width - d_VerticalScroll.Width
                    visibleHeight = imageClient.VisibleClipBounds.Height

                    visibleWidth = visibleWidth / (Inboxes.Zoom / 100)
                    visibleHeight = visibleHeight / (Inboxes.Zoom / 100)

                    ' The arguments are left, top, width, height.
                    Inboxes.setCanvasVisibleArea(visibleLeft, visibleTop, visibleWidth, visibleHeight)

                End If
            End If

        End Using

    End Sub

    Private Sub ResetInboxShadow()
    End Sub

    Private Sub HorizontalScroll_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        If Not e.Type = ScrollEventType.ThumbTrack Then
            ' The 16 px offset matches the handrail margin used for vertical placement. A value of
            ' 100 gives X = -84. Thumb drags do not move the panel; only the other scroll events
            ' do.
            Me.pnlInboxContainer.Location = New Point(-e.NewValue + 16, Me.pnlInboxContainer.Location.Y)
            Me.ResetInboxShadow()
            Me.updateCanvasVisibleArea()
        End If
        ' refresh private notes positions
        If e.Type = ScrollEventType.EndScroll Then
            ' Private notes are refreshed only when the OS version is 6.1 or later.
            If Environment.OSVersion.Version.Major >= 6 Then
                If Environment.OSVersion.Version.Major > 6 OrElse Environment.OSVersion.Version.Minor >= 1 Then
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.RefreshPrivateNotes()
                End If
            End If
        End If
    End Sub

    ' event handler for appending a new BLANK inbox to the end of the notebook
    Private Sub d_VerticalScroll_AppendBlank()

        ' create new page and move focus to it
        Dim NewPage As New Page

        ' append a new page meeting these parameters
        appendBlankPanel(NewPage)

        ' The new page is transmitted only by the moderator, only for the session document and
        ' only while in session.
        If ServerCon.InSession Then          ' if we're in session then replicate the intent to append the new page to the end of the notebook
            If Me Is ServerCon.SessionDoc Then
                If Moderator Then
                    Me.transmitObj(NewPage, TransmitInfo.AddPage)
                End If
            End If
        End If

        ' scroll to the last panel
        Me.Inboxes.dScroll.JumpToPanel(Me.Inboxes.dScroll.PageCount)

    End Sub

    ' event handler for appending a new PREPARED inbox to the end of the notebook

    Private Sub d_VerticalScroll_AppendPrepared()

        mdiNORDEDOR.Instance.AdvanceAndImport()

    End Sub

    ' toggles synchronization 

    Private Sub d_VerticalScroll_AutoSynchChanged(synchVal As Boolean)
        mdiNORDEDOR.Instance.ToggleSynchronization()
    End Sub

    ' scroll to first page and move focus to it
    Private Sub d_VerticalScroll_NavFirst()
        NavigateHome()
    End Sub

    ' scroll to last page and move focus to it
    Private Sub d_VerticalScroll_NavLast()
        NavigateEnd()
    End Sub

    ' scroll to next page and move focus to it
    Private Sub d_VerticalScroll_NavNext()
        NavigateNext()
    End Sub

    ' scroll to previous page and move focus to it
    Private Sub d_VerticalScroll_NavPrev()
        NavigatePrevious()
    End Sub

    ' sychronizes focus on all displays
    Private Sub d_VerticalScroll_Sync()
        ' Pending inbox changes are committed before Synchronize runs. Keep this order.
        Me.CommitInboxChanges()
        mdiNORDEDOR.Instance.Synchronize()

    End Sub

    ' event handler for revealing triggers on a page using right click context menu on inbox
    Public Sub AdvanceAnimation()
        Me.Inboxes.InsertAdvanceAnimation()
    End Sub

    ''' <summary>
    ''' After prepared notes are inserted we almost immediately know that we want to "show" all the animations at once.
    ''' </summary>
    ''' <param name="page">The page we are importing the animations into.</param>
    Public Sub AdvanceAllAnimations(ByVal page As Page)
        Me.Inboxes.AdvanceAllAnimations(page)
    End Sub

    ''' <summary>
    ''' event handler for vertical scroll functionality to implement thumb scrolling and page updates
    ''' </summary>
    Private Sub VerticalScroll_Scroll(sender As Object, e As ScrollEventArgs)

        ' persistent variables
        Static filmStripInProgress As Boolean = False
        ' PagePosition holds the page picked during ThumbTrack. Zero means no thumb track page is
        ' pending.
        Static PagePosition As Integer = 0
        Static lastScrollEvent As System.Windows.Forms.ScrollEventType

        ' local variables
        Dim newPanel As Integer
        Dim tempPage As Integer
        Dim cursorLoc As Point
        Dim scrollFractionOld As Single
        Const HandrailMargin As Integer = 16
        Dim previewFileLocation As String
        Dim oldPn As Integer

        ' getting page fraction of previous panel scroll value
        scrollFractionOld = (e.NewValue - ((Me.Inboxes.ActivePage - 1) * onePanel)) / (onePanel)

        Select Case e.Type
            Case ScrollEventType.EndScroll
                Me.lblNoPreview.Visible = False
                If Me.previewTimer.Enabled = True Then
                    Me.previewTimer.Stop()
                End If
                Me.previewBox.Visible = False
                Me.lblScrollInfo.Visible = False
                startThumbTrack = False

                ' Not binds tighter than Or. With zero pages the first part is False, so only
                ' filmStripInProgress can enter this block.
                If Not (Me.Inboxes.dScroll.PageCount = 0 OrElse CDec(Me.Inboxes.dScroll.activePage) = Decimal.Truncate(CDec(e.NewValue / (onePanel + 1))) + 1) Or filmStripInProgress Then
                    ' the scroll position no longer matches the active page, or a filmstrip change is in progress

                    If PagePosition <> 0 Then
                        ' When sync-locked the page is never changed here. The scroll value is put
                        ' back to the end of the active page.
                        If Not mdiNORDEDOR.MySynchState = SynchState.synchLocked Then
                            Me.Inboxes.dScroll.JumpToPanel(PagePosition)
                        Else
                            If PagePosition <> Me.Inboxes.dScroll.activePage Then
                                Me.d_VerticalScroll.Value = Me.Inboxes.dScroll.activePage * onePanel
                            End If
                        End If
                    End If

                    If Me.inboxIsVisible Then
                        Me.Inboxes.dScroll.JumpToPanel(Decimal.Truncate(CDec(e.NewValue / (onePanel + 1))) + 1)
                        ' The scroll value snaps to the start of the active page, measured in
                        ' LargeChange steps.
                        e.NewValue = ((Me.Inboxes.dScroll.activePage - 1) * Me.d_VerticalScroll.LargeChange)
                    End If

                End If
                ' Cleared so a later EndScroll without a thumb track does not jump to a stale
                ' page.
                PagePosition = 0

                ' scroll value of the pn scroll after page movement
                scrollFractionOld = (e.NewValue - ((Me.Inboxes.ActivePage - 1) * onePanel)) / (onePanel)

                ' The scroll value sits at or past an edge of the active page and the inbox does
                ' not fit. The panel is pinned to that edge instead of changing page.
                If (scrollFractionOld >= 1 Or scrollFractionOld <= 0) And Not filmStripInProgress And Not Me.inboxIsVisible Then

                    filmStripInProgress = True

                    If scrollFractionOld <= 0 Then
                        Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, 16)
                        Me.updateCanvasVisibleArea()
                    Else
                        ' This is the bottom edge. With a panel height of 1500 and a client height
                        ' of 900, Y is -(1500 - 900 + 16) = -616.
                        Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, -(Me.pnlInboxContainer.Height - Me.ClientSize.Height + HandrailMargin))
                        Me.updateCanvasVisibleArea()
                    End If

                    lastScrollEvent = e.Type

                    ' refresh private notes positions
                    If Environment.OSVersion.Version.Major >= 6 Then
                        If Environment.OSVersion.Version.Major > 6 OrElse Environment.OSVersion.Version.Minor >= 1 Then
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.RefreshPrivateNotes()
                        End If
                    End If
                    ' Exit Sub skips the reset at the end of this method, so filmStripInProgress
                    ' stays True into the next scroll event, and that next event does the actual
                    ' page change.
                    Exit Sub
                Else
                    ' refresh private notes positions
                    If Environment.OSVersion.Version.Major >= 6 Then
                        If Environment.OSVersion.Version.Major > 6 OrElse Environment.OSVersion.Version.Minor >= 1 Then
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.RefreshPrivateNotes()
                            pnlInboxContainer.Refresh()
                        End If
                    End If
                End If

            Case ScrollEventType.ThumbPosition
                Me.lblScrollInfo.Visible = False
                ' scroll value of the pn scroll after page movement
                scrollFractionOld = (e.NewValue - ((PagePosition - 1) * onePanel)) / (onePanel)
                oldPn = Me.Inboxes.dScroll.activePage
                ' The page number comes from dividing by onePanel + 1. With onePanel 1000, a value
                ' of 2000 (the end of page 2) gives 2000 / 1001 = 1.998, which is page 2. A value
                ' of 2002 gives page 3.
                newPanel = Decimal.Truncate(CDec(e.NewValue / (onePanel + 1))) + 1

                ' only change pages if a thumb track selected a page
                If PagePosition <> 0 Then

                    changePageIfAllowed(e, oldPn, newPanel)

                    If Me.inboxIsVisible Then
                        e.NewValue = ((Me.Inboxes.dScroll.activePage - 1) * Me.d_VerticalScroll.LargeChange)
                    End If
                End If

                If Not inboxIsVisible And Not ((scrollFractionOld > 1) Or (scrollFractionOld < 0)) Then
                    ' The pan is proportional to the fraction. With a height of 1500, a client
                    ' height of 900 and a fraction of 0.5, Y is -300 - 16 = -316.
                    Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, -CInt((Me.pnlInboxContainer.Height - Me.ClientSize.Height) * scrollFractionOld) - HandrailMargin)
                    Me.pnlInboxContainer.Refresh()
                    Me.updateCanvasVisibleArea()
                End If

            Case ScrollEventType.ThumbTrack
                tempPage = PagePosition

                PagePosition = GetPagePosition(e.NewValue)

                ' implementing thumb style scrolling through the document
                If PagePosition > 0 And PagePosition <= Me.Inboxes.dScroll.PageCount Then

                    Me.lblScrollInfo.Text = String.Format(My.Resources.eldemex.PanelXofY, PagePosition.ToString, Me.Inboxes.dScroll.PageCount.ToString)

                    ' The label and preview are placed once per drag. startThumbTrack is cleared
                    ' again on EndScroll.
                    If startThumbTrack = False Then
                        cursorLoc = Windows.Forms.Control.MousePosition
                        cursorLoc = Me.PointToClient(cursorLoc)

                        ' start thumb track only once
                        startThumbTrack = True

                        ' reset the location of the displayed textbox
                        Me.lblScrollInfo.Location = New Point(CInt(Me.Width - (Me.previewBox.Width / 2) - Me.lblScrollInfo.Width), CInt((Me.Height / 2) + (Me.previewBox.Height / 2) + 10))
                        ' The preview sits 350 px from the form's right edge, centred vertically.
                        ' The page label goes 10 px below it.
                        Me.previewBox.Location = New Point(Me.Width - 350, CInt((Me.Height / 2) - (Me.previewBox.Height / 2)))
                        Me.lblNoPreview.Location = New Point(Me.Width - 350, CInt((Me.Height / 2) - (Me.previewBox.Height / 2)))

                        Me.lblScrollInfo.Visible = True
                        Me.lblScrollInfo.BringToFront()
                    End If

                    ' new panel position is different from the older one and there is a previous position
                    If tempPage <> PagePosition And tempPage <> 0 Then

                        ' set the thumbnail preview of the page
                        ' if the page is dirty, queue an image render request in the image cache
                        If PagePosition = Me.Inboxes.dScroll.activePage Then
                            If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True And Active Then
                                previewFileLocation = PrintBox.GetImageLocationString(Me.Inboxes.dScroll.Book.GetPages(Me.Inboxes.dScroll.activePage).UniqueID, Me.Tag)

                                If File.Exists(previewFileLocation) Then
                                    ShowPreviewBox(previewFileLocation)
                                Else
                                    Me.previewBox.Visible = False
                                End If
                            Else
                                Me.previewBox.Visible = False
                            End If

                            ' if this page is dirty
                            If Me.Inboxes.dScroll.Book.GetPages(Me.Inboxes.dScroll.activePage).IsDirty Then

                                ' save this image in the image cache
                                Try
                                    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(Me.Inboxes.dScroll.activePage), Me.Inboxes.dScroll.activePage, MyFilmStrip.ID, Me.Tag, False)
                                Catch ex As Exception
                                    Log.WriteException(ex)
                                End Try

                            End If
                        End If

                        ' if target page is dirty
                        If Me.Inboxes.dScroll.Book.GetPages(PagePosition).IsDirty Then

                            Me.previewBox.Image = Nothing

                            ' queue the target page for rendering
                            mdiNORDEDOR.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(PagePosition), PagePosition, MyFilmStrip.ID, Me.Tag, False)

                            ' if the film strip is not activated
                            ' display a note saying the thumbnail preview is loading
                            If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True Then
                                If Active Then
                                    Me.previewBox.Visible = False
                                    Me.lblNoPreview.Visible = True
                                    Me.lblNoPreview.BringToFront()
                                    ' The timer is started only if it is stopped.
                                    If Me.previewTimer.Enabled = False Then Me.previewTimer.Start()
                                End If
                            End If
                        Else
                            If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True Then

                                ' if page is not dirty
                                ' show the stored page image
                                If Active Then
                                    Try
                                        ' file path
                                        previewFileLocation = PrintBox.GetImageLocationString(Me.Inboxes.dScroll.Book.GetPages(PagePosition).UniqueID, Me.Tag)

                                        ShowPreviewBox(previewFileLocation)
                                    Catch ex As Exception
                                        Log.WriteException(ex)
                                        Me.previewBox.Image = Nothing
                                        Me.previewBox.Visible = False
                                        Me.lblNoPreview.Visible = True
                                        Me.lblNoPreview.BringToFront()
                                        If Me.previewTimer.Enabled = False Then
                                            Me.previewTimer.Start()
                                        End If
                                    End Try
                                End If
                            End If

                        End If
                    End If

                    Me.lblScrollInfo.Text = String.Format(My.Resources.eldemex.PanelXofY, PagePosition.ToString, Me.Inboxes.dScroll.PageCount.ToString)

                End If

            Case ScrollEventType.SmallDecrement, ScrollEventType.SmallIncrement, ScrollEventType.LargeDecrement, ScrollEventType.LargeIncrement
                ' try moving one page at a time
                Dim old As Integer
                Dim neww As Integer

                old = Me.Inboxes.dScroll.activePage
                neww = Decimal.Truncate(CDec(e.NewValue / (onePanel + 1))) + 1

                If (scrollFractionOld >= 1 Or scrollFractionOld <= 0) And Not filmStripInProgress And Not Me.inboxIsVisible Then
                    ' The previous event was EndScroll, so the panel is only pinned to the edge
                    ' here and NewValue is snapped to the page boundary. The page does not change.
                    If lastScrollEvent <> ScrollEventType.EndScroll Then

                        changePageIfAllowed(e, old, neww)

                        RepositionInboxAfterPageChange(e, old)
                    Else
                        If scrollFractionOld <= 0 Then
                            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, 16)
                            Me.pnlInboxContainer.Refresh()
                            Me.updateCanvasVisibleArea()
                            e.NewValue = ((Me.Inboxes.activePage - 1) * onePanel)
                        Else
                            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, -(Me.pnlInboxContainer.Height - Me.ClientSize.Height + HandrailMargin))
                            Me.pnlInboxContainer.Refresh()
                            Me.updateCanvasVisibleArea()
                            e.NewValue = 1 * onePanel + ((Me.Inboxes.activePage - 1) * onePanel)
                        End If
                    End If

                    lastScrollEvent = e.Type
                    Exit Sub
                End If

                ' non-PPT style scrolling through the document
                If filmStripInProgress = True And Not neww = Me.Inboxes.dScroll.activePage Then

                    changePageIfAllowed(e, old, neww)

                    RepositionInboxAfterPageChange(e, old)


                Else
                    If Not inboxIsVisible And Not ((scrollFractionOld > 1) Or (scrollFractionOld < 0)) Then

                        ' pan as well as scroll, if the current inbox isn't visible fully
                        If scrollFractionOld = 0 Then
                            ' When the fraction is 0 the panel sits at the 16 px top margin. Any
                            ' other fraction is offset by -16 instead.
                            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, ((-1 * (Me.pnlInboxContainer.Height - Me.ClientSize.Height)) * scrollFractionOld) + 16)
                            Me.pnlInboxContainer.Refresh()
                            Me.updateCanvasVisibleArea()
                        Else
                            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, ((-1 * (Me.pnlInboxContainer.Height - Me.ClientSize.Height)) * scrollFractionOld) - 16)
                            Me.pnlInboxContainer.Refresh()
                            Me.updateCanvasVisibleArea()

                        End If

                    End If

                End If

        End Select
        lastScrollEvent = e.Type
        filmStripInProgress = False


    End Sub

    ' displays the preview box without the stale snapshot displayed for a small span of time
    Private Sub ShowPreviewBox(locString As String)
        Dim previewPage As System.Drawing.Bitmap = Nothing
        Dim keepTrying As Boolean = True
        Dim errCount As Integer = 0

        ' An IOException is retried once after 100 ms. The second failure ends the loop with
        ' errCount = 2 and shows the refresh image instead. Other exceptions go to the caller.
        While keepTrying
            Try
                previewPage = mdiNORDEDOR.Instance.imageCache.generateThumbnail(locString)
                keepTrying = False
            Catch ex As IOException
                ' if the zipped thumbnail is inaccessible for any reason then fail with the error
                keepTrying = True

                errCount = errCount + 1
                If errCount < 2 Then
                    Thread.Sleep(100)
                Else
                    keepTrying = False
                End If

            End Try
        End While

        If errCount < 2 Then
            previewBox.Image = ElviLio.Utilities.SquishSignature(previewBox.Width, previewBox.Height, previewPage)
            ' The thumbnail is disposed right after scaling, so the box relies on SquishSignature
            ' returning its own bitmap.
            previewPage.Dispose()
            previewPage = Nothing
        Else
            previewBox.Image = My.Resources.filmstrip_refresh
        End If

        Me.previewBox.Visible = True
        Me.previewBox.BringToFront()

    End Sub

    Private Sub RepositionInboxAfterPageChange(e As ScrollEventArgs, oldPage As Integer)
        If oldPage < Me.Inboxes.ActivePage Then ' Scroll came from below and moved up to test page
            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, 16)
            Me.pnlInboxContainer.Refresh()
            Me.updateCanvasVisibleArea()
            ' Moving forward puts the panel at the top and the scroll value at the start of the
            ' new page. For example, page 4 with onePanel 1000 gives 3000.
            e.NewValue = ((Inboxes.ActivePage - 1) * onePanel)
        ElseIf oldPage > Inboxes.ActivePage Then ' Scroll came from above and moved down to test page
            Me.pnlInboxContainer.Location = New Point(Me.pnlInboxContainer.Location.X, -(Me.pnlInboxContainer.Height - Me.ClientSize.Height + 16))
            Me.pnlInboxContainer.Refresh()
            Me.updateCanvasVisibleArea()
            ' Moving backward sets the scroll value to the end of the new page. Page 2 with
            ' onePanel 1000 gives 2000. If the page is unchanged nothing moves.
            e.NewValue = 1 * onePanel + ((Inboxes.ActivePage - 1) * onePanel)
        End If
    End Sub

    ' jumps to the new page if it's allowed
    Private Sub changePageIfAllowed(ByVal e As ScrollEventArgs, ByRef oldPage As Integer, ByRef newPage As Integer)

        ' Outside sync lock the page jumps straight to newPage.
        If Not mdiNORDEDOR.MySynchState = SynchState.synchLocked Then

            Me.Inboxes.dScroll.JumpToPanel(newPage)

        Else

            ' if OOR then only allow scrolling one panel in the allowed direction
            If newPage > oldPage Then
                ' Under sync lock the page stays and the scroll value is held at the boundary of
                ' the active page in the direction of travel. Equal pages leave it unchanged.
                e.NewValue = Me.Inboxes.dScroll.activePage * onePanel ' make sure scrolling in this direction is allowed if sync locked
            ElseIf oldPage > newPage Then
                e.NewValue = (Me.Inboxes.dScroll.activePage - 1) * onePanel ' make sure scrolling in this direction is allowed if sync locked
            End If

        End If

    End Sub

    ' shows the preview thumbnail once the page image is available
    Private Sub OnTimer(ByVal source As System.Object, ByVal e As System.EventArgs) Handles previewTimer.Tick

        Dim testPage As Integer = GetPagePosition(Me.d_VerticalScroll.Value)
        Dim canvasObj As Bitmap

        Dim errCount As Integer
        Dim keepTrying As Boolean

        ' if the page is refreshed then
        If Me.Inboxes.dScroll.Book.GetPages(testPage).IsDirty = False Then


            Try

                canvasObj = Nothing

                keepTrying = True
                errCount = 0

                While keepTrying
                    Try
                        canvasObj = mdiNORDEDOR.Instance.imageCache.generateThumbnail(PrintBox.GetImageLocationString(Me.Inboxes.dScroll.Book.GetPages(testPage).UniqueID, Me.Tag))
                        keepTrying = False
                    Catch ex As IOException
                        ' if the zipped thumbnail is inaccessible for any reason then fail with the error
                        keepTrying = True

                        errCount = errCount + 1
                        If errCount < 2 Then
                            Thread.Sleep(100)
                        Else
                            keepTrying = False
                        End If

                    End Try
                End While

                If errCount < 2 Then
                    previewBox.Image = ElviLio.Utilities.SquishSignature(previewBox.Width, previewBox.Height, canvasObj)
                    canvasObj.Dispose()
                    canvasObj = Nothing
                Else
                    previewBox.Image = My.Resources.filmstrip_refresh
                End If

                ' if the filmstrip is showing then don't refresh the preview with the latest
                ' page
                If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True Then
                    If Active Then
                        ' The preview is shown only if a thumb track is still in progress. A drag
                        ' that has already ended leaves it hidden.
                        Me.previewBox.Visible = startThumbTrack
                        Me.previewBox.BringToFront()
                    End If
                End If


                Me.lblNoPreview.Visible = False

                ' The timer is stopped only after a successful load. Any exception above leaves it
                ' running, so the next tick tries again.
                Me.previewTimer.Stop()

            Catch ex As Exception
                Log.WriteException(ex)
                If Not mdiNORDEDOR.Instance.imageCache Is Nothing Then
                    ' After a failure the page is queued again. The last argument is the inverse
                    ' of the session state.
                    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(testPage), testPage, MyFilmStrip.ID, Me.Tag, Not Me.Inboxes.dScroll.InSession)
                End If

                If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True Then
                    If Active Then
                        Me.lblNoPreview.Visible = True
                    End If
                End If
            End Try

        Else
            If mdiNORDEDOR.Instance.FilmStripVisible = False And mdiNORDEDOR.PreviewPanelVisible = True Then
                If Active Then
                    Me.lblNoPreview.Visible = True
                End If
            End If
        End If

    End Sub

    'PowerPoint importer Code

    Private Sub pnViewer_dClick(ByVal sender As System.Object, ByVal e As FilmStripViewerEventArgs2) Handles _pnViewer.raise_dClick

        mdiNORDEDOR.Instance.InsertFromPreparedFilmstrip(e.filmCell.PageNum)

    End Sub

    Private Sub pnViewer_sClick(ByVal sender As System.Object, ByVal e As FilmStripViewerEventArgs2) Handles _pnViewer.raise_sClick
        ' set the panel as the active panel in the prepared notes bar
        mdiNORDEDOR.Instance.SetPreparedNotesIndex(e.filmCell.PageNum)
    End Sub

    Private Sub pnViewer_PNInsertPanel(ByVal sender As System.Object, ByVal e As FilmStripViewerEventArgs2) Handles _pnViewer.raise_PNInsertPanel
        ' add page from prepared notes into the current notebook from a FilmstripViewer
        mdiNORDEDOR.Instance.InsertFromPreparedFilmstrip(e.filmCell.PageNum)

    End Sub

    Private Sub MeAsPreparedNotes()

        ' With no session document, a session is started from this notebook instead of loading
        ' prepared notes.
        If ServerCon.SessionDoc Is Nothing Then

            Dim nb As NoteBook
            Dim title As String

            nb = CType(Me.Inboxes.dScroll.Book.Copy, NoteBook)
            title = Me.Text

            nb.fileName = Me.Text

            If Me.Inboxes.dScroll.Book.IsShared Then
                ' check if sharedNotebook is in the end
                If title.Trim.EndsWith(My.Resources.rallevel.SharedNotebook, StringComparison.OrdinalIgnoreCase) Then
                    nb.PreparedNotesFileName = title
                Else
                    nb.PreparedNotesFileName = title + " " + My.Resources.rallevel.SharedNotebook
                End If
            Else
                nb.PreparedNotesFileName = title
            End If

            If ServerCon.Srv.bMonitor Then

                Dim frmVisionMon As frmVisionMonitorStart2
                frmVisionMon = New frmVisionMonitorStart2(nb, title, My.Resources.StartSession, False)
                ' The dialog is shown only for RetCode 0. RetCode 900000102 goes to ForcedOffline,
                ' and any other code shows its error message.
                If frmVisionMon.RetCode = 0 Then
                    frmVisionMon.ShowDialog()
                ElseIf frmVisionMon.RetCode = Errors.ERR_NO_NODE Then
                    mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
                Else
                    MessageBox.Show(Me, Errors.getMessage(frmVisionMon.RetCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                frmVisionMon.Dispose()

            Else

                Dim frmSession As frmSessionAdvanced2
                frmSession = New frmSessionAdvanced2(nb, title, My.Resources.StartSession, False)
                If frmSession.RetCode = 0 Then
                    frmSession.ShowDialog()
                ElseIf frmSession.RetCode = Errors.ERR_NO_NODE Then
                    mdiNORDEDOR.Instance.ForcedOffline(Errors.ERR_NO_NODE)
                Else
                    MessageBox.Show(Me, Errors.getMessage(frmSession.RetCode), My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                frmSession.Dispose()

            End If

            Return

        End If

        Dim result As DialogResult = DialogResult.OK

        ' Loading new prepared notes replaces any already loaded, so the user may cancel and keep
        ' them.
        If mdiNORDEDOR.boolPreparedNotes Then

            result = MessageBox.Show(My.Resources.welleto.UseNewNotesDialog, My.Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

            If result = DialogResult.Cancel Then
                Return
            End If

        End If

        If Not ServerCon.SessionDoc Is Nothing Then
            PreparedFilmStripFill.SetPreparedNotes(CType(Me.Inboxes.dScroll.Book.Copy, NoteBook))
        End If

    End Sub

    Private Sub PanelViewerGetPreparedNotes(ByVal sender As Object, ByVal e As EventArgs)
        '  Get prepared notes file
        If (mdiNORDEDOR.boolPreparedNotes) Then
            Dim result As DialogResult = MessageBox.Show(My.Resources.welleto.UseNewNotesDialog, My.Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            If (result = DialogResult.Cancel) Then
                Return
            End If
        End If


        Dim frmSave As New frmSave(frmSave.DLG_OPENTYPE.OPENTYPE)
        Dim dlgResult As DialogResult
        Dim nb As NoteBook

        frmSave.Text = My.Resources.SelectPreparedNotes

        frmSave.Owner = mdiNORDEDOR.Instance

        dlgResult = frmSave.ShowDialog()

        ' Prepared notes change only when the open dialog returns OK.
        If dlgResult = DialogResult.OK Then
            nb = frmSave.OpenedNotebook
            PreparedFilmStripFill.SetPreparedNotes(nb)
        End If
        frmSave.Dispose()

    End Sub

    ' the film strip is still being built while the image cache holds pages
    ' and the film strip has fewer cells than the notebook has pages
    Public Function BuildingFilmStrip() As Boolean

        BuildingFilmStrip = False

        ' Returns True only when the image cache still holds pages and the film strip has fewer
        ' cells than the notebook has pages. A missing cache gives False.
        If Not mdiNORDEDOR.Instance.imageCache Is Nothing Then
            BuildingFilmStrip = mdiNORDEDOR.Instance.imageCache.CountOfPages <> 0 AndAlso _
                   MyFilmStrip.Controls.Count < Me.Inboxes.dScroll.Book.GetPages.Count
        Else
            BuildingFilmStrip = False
        End If

    End Function


    Private Sub fsViewer_dClick(ByVal sender As Object, ByVal e As FilmStripViewerEventArgs2) Handles fsViewer.raise_dClick

    End Sub

End Class

' Replays a notebook page's graphics objects one at a time onto the document inbox, and mirrors
' every step to the projector inbox when projector mode is on. init loads the page's object list
' and clears the canvases. Each timer tick or Forward click then calls drawNextObj, which draws
' the object at currentObj and moves that index on. Pen strokes can be animated segment by
' segment, with the timer interval cut to an eighth while a stroke is in progress. In the two
' audio modes the tick instead draws every object whose sync position the audio track has reached,
' and page-navigation objects can move replay to another page by calling init again.
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio
Imports NordeDor.Common
Imports System.ComponentModel
Imports System.Windows.Ink
Imports System.IO
Imports System.Text
Imports System.Windows.Input

Public Class frmReplay2

    Dim docInbox As WPFInbox 'Holds the reference to Document Mode inbox
    Dim projectorInbox As WPFInbox 'Holds the reference to Projector Mode inbox
    ''' <summary>
    ''' Objects of the page being replayed, in replay order; currentObj indexes into this list.
    ''' </summary>
    Dim pageList As List(Of GraphicsObject)
    Dim currentPage As Page
    ''' <summary>
    ''' The first stroke decoded from the pen object being animated; each segment is cut from its
    ''' StylusPoints.
    ''' </summary>
    Dim theStroke As Stroke         'Used for replaying PenStrokes
    ''' <summary>
    ''' Starts as pageList.Count, but drawNextObj lowers it when it draws a removable
    ''' RemoveAllAnnotations object, and StopReplay sets it back, so it can be smaller than
    ''' pageList.Count.
    ''' </summary>
    Dim numObjs As Integer 'Holds the total number of graphics objects in the page
    Dim currentObj As Integer 'Holds the number of the current graphics object
    Dim isTextModeActive As Boolean 'Flag if text mode object is active
    Dim replayPen As Boolean  ' Variable to keep track if pen stroke object
    Dim numPenPts As Integer 'Variable to keep track of the number of pen points
    ''' <summary>
    ''' Start point of the next segment to draw; a segment joins points curIndexPenPt and
    ''' curIndexPenPt + 1, so the index runs from 0 up to numPenPts - 1.
    ''' </summary>
    Dim curIndexPenPt As Integer 'Variable to track the current index of the pen point
    Private lastPenPt As DPoint
    Dim thePen As Pen            'Used in tracking the pen stroke object
    Dim isProjecting As Boolean 'Flag to track if_the laptop is in projector mode
    ''' <summary>
    ''' Copies of the speed slider's range, used as Maximum + Minimum - Value so that moving the
    ''' slider up shortens the interval; with a range of 50 to 1000 and a value of 800 the interval
    ''' is 250 ms.
    ''' </summary>
    Dim iMaxMilSecs As Integer  'Holds the Max speed
    Dim iMinMilSecs As Integer  ' Hold the min speed
    Dim backgroundID As System.Guid
    ''' <summary>
    ''' Shared by all instances and written when the form closes; in primary projector mode it is
    ''' stored relative to the second screen's working area.
    ''' </summary>
    Private Shared _LastLoc As Point
    Dim currentNB As NoteBook
    ''' <summary>
    ''' Set by Inboxes_PageChanged just before init so that init resets the toolbar buttons; while
    ''' it is True, choosing no audio does not stop the audio.
    ''' </summary>
    Dim startUp As Boolean
    Dim audioReplay As Boolean
    ''' <summary>
    ''' While this is True, Play leaves the Forward button disabled.
    ''' </summary>
    Dim catchingUpNewPage As Boolean
    ''' <summary>
    ''' Sync position of the first object on the page that has one; returnAudioToBeginning seeks the
    ''' audio back here.
    ''' </summary>
    Dim initialSeek As Double
    Dim _allowUserNavigation As Boolean
    Dim canPlaybackWithAudio As Boolean
    ''' <summary>
    ''' Keys under which createPenData writes property data onto a stroke.
    ''' </summary>
    Protected g_UniqueID          As Guid
    Protected g_OTypeID           As Guid
    Protected g_UTypeID           As Guid
    Protected g_TextModeModID     As Guid
    Protected g_TextModePartID    As Guid
    Protected m_UserType          As ObjectUserType

    Dim audioHandlerAdded As Boolean      'Tracks whether the "No Audio Device Found" handler has been added

    Dim bAddedAdvanceAnimations As Boolean
    ''' <summary>
    ''' Shared, so the animation warning in frmReplay_Load is shown at most once across all replay
    ''' windows.
    ''' </summary>
    Private Shared bAnimationsWarningShown As Boolean = False

#Region "Initialization"

    ''' <summary>
    ''' Loads a page for replay and rewinds to its first object. It runs for the first page and
    ''' again whenever replay moves to another page (Inboxes_PageChanged, audioJumpPanel). It resets
    ''' currentObj but leaves replayPen and isTextModeActive unchanged.
    ''' </summary>
    Public Sub init(ByRef theInbox As WPFInbox, ByRef thePage As Page, ByVal audioPlayback As Boolean)
        ' The notebook is taken from the inbox here, so this replaces any value set through
        ' setBook.
        currentNB = theInbox.dScroll.Book
        docInbox = theInbox
        pageList = thePage.GetItems()
        currentPage = thePage
        backgroundID = thePage.Background
        numObjs = pageList.Count

        currentObj = 0

        canPlaybackWithAudio = audioPlayback
        'add this guy to know who is replaying
        m_UserType = theInbox.userType
        ' The toolbar goes back to its idle state only when a page change asked for it through
        ' startUp.
        If startUp Then
            tbPlay.Pushed = False
            tbPlay.Enabled = True
            tbPause.Pushed = False
            tbPause.Enabled = False
            tbStop.Enabled = False
            tbForward.Enabled = True
            startUp = False
        End If

        ' The audio choices stay enabled only if some object carries a sync position above -1; the
        ' first such object's position becomes initialSeek.
        If audioPlayback = True Then
            Try
                ' init runs once per page, so this flag keeps the handler from being added more
                ' than once; FormClosed removes it.
                If Not audioHandlerAdded Then
                    AddHandler mdiNORDEDOR.Instance.audioController.NoAudioDevice, AddressOf NoAudioDeviceFound
                    audioHandlerAdded = True
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            Dim disableAudioOptions As Boolean = True

            For Each curGraphic As GraphicsObject In pageList

                If curGraphic.syncAudioPosition > -1 Then
                    ' Kept disabled while replay is playing, the same rule the PlayingReplay
                    ' setter applies.
                    rbSingleAudio.Enabled = Not PlayingReplay
                    rbNotebookAudio.Enabled = Not PlayingReplay
                    lblNoAudio.Visible = False

                    initialSeek = curGraphic.syncAudioPosition
                    disableAudioOptions = False
                    Exit For
                End If
            Next

            ' No object on this page is synced to audio, so both audio modes are disabled, and a
            ' checked audio mode falls back to no audio, which fires rbNoAudio_CheckedChanged.
            If disableAudioOptions Then
                rbSingleAudio.Enabled = False
                rbNotebookAudio.Enabled = False

                If rbSingleAudio.Checked Or rbNotebookAudio.Checked Then
                    rbNoAudio.Checked = True
                End If
            End If
        End If

        ' Replay always starts from a blank page showing only its background, and the progress bar
        ' is reset to match.
        docInbox.cls()
        docInbox.DrawBackground(backgroundID)
        docInbox.MyInkCanvas.InvalidateVisual()
        SetProgressBar()

        ' Nothing in this form sets isProjecting back to False, so once projector mode has been
        ' seen it stays True for the form's lifetime.
        If mdiNORDEDOR.Instance.isProjectorMode Then
            isProjecting = True
            Dim theProjector As frmProjectorMode = frmProjectorMode.Instance
            projectorInbox = theProjector.Inboxes
            projectorInbox.cls()
            projectorInbox.DrawBackground(backgroundID)
            projectorInbox.MyInkCanvas.InvalidateVisual()
        End If
        ' Kept for the interval formula used in the tick, scroll and stop code.
        iMaxMilSecs = TrackBar1.Maximum
        iMinMilSecs = TrackBar1.Minimum
    End Sub

#End Region

    'Serializes a single ink stroke to bytes
    Private Function SerializeStroke(ByRef s As Stroke) As Byte()
        ' Wraps the stroke in a one-item StrokeCollection and saves it in ink serialized format.
        ' After a failure it logs and returns Nothing, and drawNextObj passes that result straight
        ' into a Pen constructor.
        Try
            Dim strokeBytes As Byte()
            Dim ms As New MemoryStream()
            Dim strokes As New StrokeCollection()

            strokes.Add(s)
            strokes.Save(ms)

            strokeBytes = ms.ToArray()
            ms.Dispose()

            Return strokeBytes
        Catch ex As Exception
            Log.WriteException(ex)
            Return Nothing
        Finally
        End Try
    End Function
    Private Function createPenData(ByVal s As Stroke) As String
        Dim strRet As String
        ' On a serialization failure the error is logged and the function returns Nothing.
        Dim buff As Byte() = SerializeStroke(s)
        If buff Is Nothing Then
            Log.WriteException(New Exception("There was an error while serializing the ink stroke"))
            Return Nothing
        End If
        Dim i As Integer = buff.Length - 1
        'Figure out how long the data really is
        s.AddPropertyData(g_OTypeID, 0)
        s.AddPropertyData(g_UniqueID, System.Guid.NewGuid.ToString) ' add the script gen string into the system
        s.AddPropertyData(g_UTypeID, CInt(m_UserType))


        While i >= 0
            If 0 <> buff(i) Then Exit While
            i = i - 1
        End While
        i = i + 1
        Dim strByteStream As String
        ' The whole buffer is encoded, and the result is the text after a "base64:" prefix.
        strByteStream = System.Convert.ToBase64String(buff)
        strRet = "base64:" & strByteStream
        buff = Nothing
        Return strRet
    End Function

    ''' <summary>
    ''' Performs one replay step. The branches are checked in this order: text mode contents, end of
    ''' list, a stroke already in progress, a new pen stroke, a group, a removable
    ''' RemoveAllAnnotations object, page navigation, and any other object. The step calls itself
    ''' again when a stroke finishes and after an UndoAnimation, so one tick can draw more than one
    ''' object.
    ''' </summary>
    Private Sub drawNextObj()
        ' Page text mode contents are applied before any object, as a step of their own that does
        ' not advance currentObj. A Text object or the Play button clears the flag, so the
        ' contents can be applied again later.
        If Not isTextModeActive And ((currentPage.TextModeContentsMod <> "") Or (currentPage.TextModeContentsPart <> "")) Then
            isTextModeActive = True
            docInbox.SetTextModeContents(currentPage)
            docInbox.SetTextModeReadOnly(True)

            If isProjecting Then
                projectorInbox.SetTextModeContents(currentPage)
            End If
            Exit Sub
        ElseIf currentObj >= numObjs Then
            If Not rbNotebookAudio.Checked Then
                ReplayClock.Stop()
            End If
            tbPlay.Pushed = False
            tbPlay.Enabled = False
            tbPause.Visible = False
            tbPause.Enabled = False
            tbPause.Pushed = False
            tbPause.Visible = True
            tbStop.Enabled = True
            tbForward.Visible = False
            tbForward.Enabled = False
            tbForward.Visible = True
        ElseIf replayPen And cbReplayPenStrokes.Checked And (pageList(currentObj).MyType <> NordeDorType.PageNav) Then
            ' Each step draws one two-point segment as its own Pen with thePen's UniqueID. A
            ' 5-point stroke draws segment 0-1 when it starts, then 1-2, 2-3 and 3-4 on the next
            ' ticks; on the tick after that, curIndexPenPt is 4, which is not below 4, so the else
            ' branch runs.
            If curIndexPenPt < numPenPts - 1 Then
                Try
                    Dim xPen As Pen
                    Dim xStylusPtCollection As New StylusPointCollection
                    xStylusPtCollection.Add(theStroke.StylusPoints(curIndexPenPt))
                    xStylusPtCollection.Add(theStroke.StylusPoints(curIndexPenPt + 1))
                    Dim xStroke As New Stroke(xStylusPtCollection)
                    xStroke.DrawingAttributes = theStroke.DrawingAttributes
                    xPen = New Pen(thePen.UniqueID, 1, thePen.pWidth, thePen.pHeight, SerializeStroke(xStroke), thePen.isPrivate, thePen.DPI)
                    curIndexPenPt += 1
                    docInbox.DrawObject(xPen)
                    If isProjecting Then projectorInbox.DrawObject(xPen)
                Catch ex As Exception
                    Log.WriteException(ex)
                End Try
            Else
                ' All segments share the stroke's guid, so this removes every one of them and
                ' draws the stored stroke once in their place. The normal interval is then
                ' restored, and the recursive call draws the next object in the same tick.
                docInbox.deleteStrokesWithGuid(thePen.UniqueID)
                docInbox.DrawObject(thePen)
                If isProjecting Then
                    projectorInbox.deleteStrokesWithGuid(thePen.UniqueID)
                    projectorInbox.DrawObject(thePen)
                End If
                replayPen = False
                ReplayClock.Interval = iMaxMilSecs + iMinMilSecs - TrackBar1.Value
                currentObj += 1
                drawNextObj()
            End If
        ElseIf pageList(currentObj).MyType = NordeDorType.Pen And cbReplayPenStrokes.Checked Then
            Try
                Dim inkcnvs As New System.Windows.Controls.InkCanvas
                thePen = pageList(currentObj)
                Dim textConverter As New UTF8Encoding
                Dim throwAway() As Byte
                throwAway = textConverter.GetBytes(thePen.Data)

                Dim str As MemoryStream

                'Convert the text data back to ink data
                Dim theStrokes As StrokeCollection
                str = New MemoryStream(throwAway)
                theStrokes = New StrokeCollection(str)
                str.Dispose()

                theStroke = theStrokes(0)
                numPenPts = theStroke.StylusPoints.Count

                curIndexPenPt = 0
                ' A single point has no segment to draw, so the pen is drawn whole and skipped;
                ' Exit Try leaves without entering segment mode.
                If numPenPts = 1 Then
                    docInbox.DrawObject(thePen)
                    If isProjecting Then projectorInbox.DrawObject(thePen)
                    currentObj += 1
                    Exit Try
                End If

                replayPen = True
                ' Segments tick eight times faster than whole objects, so 400 ms becomes 50 ms;
                ' TrackBar1_Scroll keeps this divide-by-8 while replayPen is True.
                ReplayClock.Interval = ReplayClock.Interval / 8 ' YUCK!

                Dim xPen As Pen
                Dim xStylusPtCollection As New StylusPointCollection
                xStylusPtCollection.Add(theStroke.StylusPoints(curIndexPenPt))
                xStylusPtCollection.Add(theStroke.StylusPoints(curIndexPenPt + 1))
                Dim xStroke As New Stroke(xStylusPtCollection)
                xStroke.DrawingAttributes = theStroke.DrawingAttributes
                xPen = New Pen(thePen.UniqueID, 1, thePen.pWidth, thePen.pHeight, SerializeStroke(xStroke), thePen.isPrivate, thePen.DPI)
                curIndexPenPt += 1
                docInbox.DrawObject(xPen)
                If isProjecting Then projectorInbox.DrawObject(xPen)


            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        ElseIf pageList(currentObj).MyType = NordeDorType.Group Then
            ' FindEndGroup collects the animation's objects and they are drawn in one call. Only
            ' animation groups draw anything; other group markers just advance the index.
            If (CType(pageList(currentObj), Group)).myGroupType = GroupType.Animation Then
                Dim pagesToDraw As New List(Of GraphicsObject)
                currentPage.FindEndGroup(currentObj, pagesToDraw)
                docInbox.DrawObject(pagesToDraw)
                Dim increment As Integer = 0
                ' pagesToDraw is walked from the front while canvas children are read from the
                ' end, at Count - 1, then Count - 2 and so on. For a group holding RTBText then
                ' Link, the text box check looks at the last child and the link check at the one
                ' before it. increment grows only when a matching child is found, or for types
                ' that add a child but need no change.
                For Each obj As GraphicsObject In pagesToDraw
                    If obj.MyType = NordeDorType.RTBText Then
                        If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)) Is NordeDorRichTextBox Then
                            CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)), NordeDorRichTextBox).IsReadOnly = True
                            increment += 1
                        End If
                    ElseIf obj.MyType = NordeDorType.Browser Then
                        docInbox.SetWebBrowserDisabled(True)
                        increment += 1
                    ElseIf obj.MyType = NordeDorType.Link Then
                        If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)) Is LinkLabel Then
                            CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)), LinkLabel).IsEnabled = False
                            increment += 1
                        End If
                    ElseIf obj.MyType = NordeDorType.Poll Then
                        If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)) Is EmbeddedPoll Then
                            CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - (increment + 1)), EmbeddedPoll).IsEnabled = False
                            increment += 1
                        End If
                    ElseIf obj.MyType = NordeDorType.KeyFrame Xor obj.MyType = NordeDorType.Video Xor obj.MyType = NordeDorType.Image Then
                        increment += 1
                    End If
                Next

                If isProjecting Then
                    projectorInbox.DrawObject(pagesToDraw)
                    increment = 0
                    For Each obj As GraphicsObject In pagesToDraw
                        If obj.MyType = NordeDorType.RTBText Then
                            If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)) Is NordeDorRichTextBox Then
                                CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)), NordeDorRichTextBox).IsReadOnly = True
                                increment += 1
                            End If
                        ElseIf obj.MyType = NordeDorType.Browser Then
                            projectorInbox.SetWebBrowserDisabled(True)
                            increment += 1
                        ElseIf obj.MyType = NordeDorType.Link Then
                            If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)) Is LinkLabel Then
                                CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)), LinkLabel).IsEnabled = False
                                increment += 1
                            End If
                        ElseIf obj.MyType = NordeDorType.Poll Then
                            If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)) Is EmbeddedPoll Then
                                CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - (increment + 1)), EmbeddedPoll).IsEnabled = False
                                increment += 1
                            End If
                        ElseIf obj.MyType = NordeDorType.KeyFrame Xor obj.MyType = NordeDorType.Video Xor obj.MyType = NordeDorType.Image Then
                            increment += 1
                        End If
                    Next
                End If
            End If

            currentObj += 1
        ElseIf pageList(currentObj).MyType = NordeDorType.RemoveAllAnnotations AndAlso DirectCast(pageList(currentObj), EditObj).isRemovable Then
            docInbox.DrawObject(pageList(currentObj))
            If isProjecting Then projectorInbox.DrawObject(pageList(currentObj))
            numObjs = numObjs - 1
        ElseIf pageList(currentObj).MyType = NordeDorType.PageNav Then
            If audioReplay = True Then
                Dim PageNavObj = CType(pageList(currentObj), PageNav)
                If rbSingleAudio.Checked Then
                    ' In single-audio mode, a navType 0 marker shows the fader form and seeks the
                    ' audio to the next object's sync position; if no object follows, the audio
                    ' stops instead.
                    If PageNavObj.navType = 0 Then 'Sample Audio
                        currentObj += 1
                        If currentObj < numObjs Then
                            Dim newFader As New frmReplayFader()
                            newFader.ShowInTaskbar = False
                            newFader.Show()
                            syncAudioToCurrObj()
                        Else
                            controlWMPlayer("Stop")
                        End If
                    Else
                        currentObj += 1
                    End If
                ElseIf rbNotebookAudio.Checked Then
                    ' In notebook audio mode, a navType 0 marker switches replay to the page it
                    ' names; audioJumpPanel reinitializes the form, so currentObj starts again on
                    ' that page.
                    If PageNavObj.navType = 0 Then 'Page
                        audioJumpPanel(PageNavObj.pageGUID)
                    Else
                        currentObj += 1
                    End If
                End If
            Else
                currentObj += 1
            End If

        Else
            ' Draws any other object. An RTB text box, link or poll is made read-only or disabled
            ' by checking the canvas's last child. This relies on DrawObject appending the new
            ' control at the end, and the TypeOf checks skip the change when the last child is
            ' something else.
            Dim nxtObj = pageList(currentObj)
            If nxtObj.MyType = NordeDorType.Text Then
                isTextModeActive = False
            End If

            docInbox.DrawObject(nxtObj)

            If nxtObj.MyType = NordeDorType.RTBText Then
                If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1) Is NordeDorRichTextBox Then
                    CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1), NordeDorRichTextBox).IsReadOnly = True
                End If
            ElseIf nxtObj.MyType = NordeDorType.Browser Then
                docInbox.SetWebBrowserDisabled(True)
            ElseIf nxtObj.MyType = NordeDorType.Link Then
                If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1) Is LinkLabel Then
                    CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1), LinkLabel).IsEnabled = False
                End If
            ElseIf nxtObj.MyType = NordeDorType.Poll Then
                If TypeOf docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1) Is EmbeddedPoll Then
                    CType(docInbox.MyInkCanvas.Children(docInbox.MyInkCanvas.Children.Count - 1), EmbeddedPoll).IsEnabled = False
                End If
            End If


            ' The same object is drawn on the projector, and its controls there are locked in the
            ' same way.
            If isProjecting Then
                projectorInbox.DrawObject(pageList(currentObj))
                If nxtObj.MyType = NordeDorType.RTBText Then
                    If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1) Is NordeDorRichTextBox Then
                        CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1), NordeDorRichTextBox).IsReadOnly = True
                    End If
                ElseIf pageList(currentObj).MyType = NordeDorType.Browser Then
                    projectorInbox.SetWebBrowserDisabled(True)
                ElseIf pageList(currentObj).MyType = NordeDorType.Link Then
                    If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1) Is LinkLabel Then
                        CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1), LinkLabel).IsEnabled = False
                    End If
                ElseIf pageList(currentObj).MyType = NordeDorType.Poll Then
                    If TypeOf projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1) Is EmbeddedPoll Then
                        CType(projectorInbox.MyInkCanvas.Children(projectorInbox.MyInkCanvas.Children.Count - 1), EmbeddedPoll).IsEnabled = False
                    End If
                End If
            End If

            currentObj += 1
            ' An UndoAnimation takes no step of its own; the next object is drawn right away in
            ' the same call.
            If TypeOf nxtObj Is UndoAnimation Then
                drawNextObj()
            End If
        End If
        ' The progress bar is refreshed after every step, including each recursive one.
        SetProgressBar()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' In audio mode the tick polls every 100 ms. Audio more than 1 before initialSeek is moved
    ''' forward to it, and every object whose sync position the track has reached is drawn; objects
    ''' at -1 always count as reached. With positions 2.0, 5.5 and 9.0 and the track at 6, the first
    ''' two are drawn in one tick. Without audio, each tick draws exactly one step.
    ''' </summary>
    Private Sub ReplayClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplayClock.Tick
        If audioReplay Then
            ReplayClock.Interval = 100
            If mdiNORDEDOR.Instance.audioController.trackPosition() < initialSeek - 1 Then
                returnAudioToBeginning()
            End If
            If currentObj < numObjs Then
                While currentObj < numObjs AndAlso (pageList(currentObj).syncAudioPosition <= mdiNORDEDOR.Instance.audioController.trackPosition())
                    drawNextObj()
                End While
            Else
                drawNextObj()
            End If

            SetProgressBar()
            ' The Maximum > 0 check keeps an empty page, where Maximum and Value are both 0, from
            ' stopping at once. In single-audio mode the bar reaches Maximum when all objects are
            ' drawn; in notebook mode, when the track ends.
            If ProgressBar1.Maximum > 0 AndAlso ProgressBar1.Maximum = ProgressBar1.Value Then
                ReplayClock.Stop()
                controlWMPlayer("Stop")
            End If
        Else
            drawNextObj()
        End If
    End Sub

    ''' <summary>
    ''' Moves currentObj past the objects already reached by the audio track and returns them
    ''' without drawing them, so the caller can draw them as one batch. It stops at the first object
    ''' that is still ahead, even if later objects have earlier positions.
    ''' </summary>
    Private Function GetAllPreviousObjects() As List(Of GraphicsObject)
        Dim objList As New List(Of GraphicsObject)
        While currentObj < numObjs AndAlso (pageList(currentObj).syncAudioPosition <= mdiNORDEDOR.Instance.audioController.trackPosition())
            objList.Add(pageList(currentObj))
            currentObj = currentObj + 1
        End While
        Return objList
    End Function

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        'Interperet the scroll bar to determine the speed
        If cbReplayPenStrokes.Checked AndAlso replayPen Then
            ' While a stroke is animating, the slider speed is divided by 8 to match the segment
            ' timing set in drawNextObj.
            ReplayClock.Interval = (iMaxMilSecs + iMinMilSecs - TrackBar1.Value) / 8
        Else
            ReplayClock.Interval = iMaxMilSecs + iMinMilSecs - TrackBar1.Value
        End If
    End Sub

    Private Sub ReplayToolbar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ReplayToolbar.ButtonClick

        ' Buttons are identified by their Tag text.
        Select Case CType(e.Button.Tag, String)
            Case "Play"
                ReplayClock.Start()
                controlWMPlayer("Play")
                tbPause.Enabled = True
                tbStop.Enabled = True
                tbForward.Enabled = Not catchingUpNewPage
                tbPlay.Enabled = False
                tbPause.Pushed = False
                ' Cleared so that the first step of the new play reapplies the page's text mode
                ' contents.
                isTextModeActive = False
                PlayingReplay = True

            Case "Pause"
                ' Pushed already shows the state after the click: pushed means pause, released
                ' means resume. PlayingReplay stays True while paused, so navigation remains
                ' locked.
                If tbPause.Pushed Then
                    ReplayClock.Stop()
                    controlWMPlayer("Pause")
                    tbStop.Enabled = True
                    tbPlay.Enabled = False
                    tbForward.Enabled = True
                    PlayingReplay = True
                Else
                    ReplayClock.Start()
                    controlWMPlayer("Resume")
                    PlayingReplay = True
                End If

            Case "Stop"
                StopReplay()
                PlayingReplay = False
            Case "Forward"
                ' Forward performs one step whether or not the clock is running; in an audio mode
                ' it first seeks the audio to the current object.
                controlWMPlayer("Forward")
                drawNextObj()
                PlayingReplay = True
                tbStop.Enabled = True

            Case "Exit"
                controlWMPlayer("Stop")
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Rewinds replay to a blank page: clock stopped, index and numObjs reset, stroke animation
    ''' dropped, normal interval restored. In an audio mode the audio is also stopped and sought
    ''' back to initialSeek. Callers change PlayingReplay themselves.
    ''' </summary>
    Private Sub StopReplay()
        ReplayClock.Stop()
        tbPlay.Pushed = False
        tbPlay.Enabled = True
        tbPause.Pushed = False
        tbPause.Enabled = False
        tbStop.Enabled = False
        tbForward.Enabled = True
        currentObj = 0
        controlWMPlayer("Stop")
        isTextModeActive = False
        numObjs = pageList.Count
        SetProgressBar()
        replayPen = False
        ReplayClock.Interval = iMaxMilSecs + iMinMilSecs - TrackBar1.Value

        docInbox.cls()
        docInbox.DrawBackground(backgroundID)

        If isProjecting Then
            projectorInbox.cls()
            projectorInbox.DrawBackground(backgroundID)
        End If
    End Sub

    Private Sub cbReplayPenStrokes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbReplayPenStrokes.CheckedChanged

        ' Turning the option on sets a fixed 500 ms interval, whatever the slider says.
        If cbReplayPenStrokes.Checked Then
            ReplayClock.Interval = 500
        End If
        ' Turning it off during a stroke finishes that stroke at once and moves past it, as in
        ' drawNextObj's end-of-stroke branch but without drawing the next object.
        If Not cbReplayPenStrokes.Checked And replayPen Then
            replayPen = False
            docInbox.deleteStrokesWithGuid(thePen.UniqueID)
            docInbox.DrawObject(thePen)
            If isProjecting Then
                projectorInbox.deleteStrokesWithGuid(thePen.UniqueID)
                projectorInbox.DrawObject(thePen)
            End If
            currentObj = currentObj + 1
            ReplayClock.Interval = iMaxMilSecs + iMinMilSecs - TrackBar1.Value
        End If
    End Sub

    Private Sub frmReplay_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        ' Stopping the clock here keeps ticks from drawing onto the inboxes once the form is
        ' closing.
        ReplayClock.Stop()
        Me.Owner = Nothing

    End Sub

    Private Sub frmReplay2_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Undoes the hooks set in frmReplay_Load, so later page changes in the document no longer
        ' reload the replay. Setting AllowUserNavigation to True unlocks the scroll bar and
        ' filmstrip if replay had locked them.
        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
            RemoveHandler CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.PageChanged, AddressOf Inboxes_PageChanged
            CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).InActiveReplay = False
        End If

        If audioHandlerAdded Then
            Try
                RemoveHandler mdiNORDEDOR.Instance.audioController.NoAudioDevice, AddressOf NoAudioDeviceFound
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
        AllowUserNavigation = True

        mdiNORDEDOR.Instance.InReplay = False
    End Sub


    Private Sub frmReplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hooks document page changes so that moving to another page reloads replay for that page.
        mdiNORDEDOR.Instance.InReplay = True

        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
            Dim myMdi As frmDocument = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
            AddHandler myMdi.Inboxes.PageChanged, AddressOf Inboxes_PageChanged

            If Not bAnimationsWarningShown Then
                ' The warning is shown only when replay has no audio and the notebook is not in a
                ' session. The first page with animations decides it: a warning appears only if
                ' that page holds no AdvanceAnimation object, and the outer loop stops after that
                ' page either way.
                If Not canPlaybackWithAudio AndAlso Not myMdi.Inboxes.dScroll.InSession Then
                    Dim myPages As List(Of Page) = myMdi.Inboxes.dScroll.Book.GetPages()
                    If myPages IsNot Nothing Then
                        For Each curPage As Page In myPages
                            If curPage.AnimationCount > 0 Then
                                Dim bShowReplayWarning As Boolean = True

                                ' The loop body runs only if at least one AdvanceAnimation exists,
                                ' so this tests whether any is present.
                                For Each obj As GraphicsObject In curPage.iList.OfType(Of AdvanceAnimation)()
                                    bShowReplayWarning = False
                                    Exit For
                                Next

                                If bShowReplayWarning Then
                                    MessageBox.Show(mdiNORDEDOR.Instance, My.Resources.velravex.AnimatedContentNotInSessionWillNotBeReplayedUsePreview, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                    bAnimationsWarningShown = True
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub frmReplay_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        ' The position is normally saved as it is; in primary projector mode it is stored relative
        ' to the working area of Screen.AllScreens(1).
        If Not mdiNORDEDOR.Instance.isProjectorMode Or Not frmProjectorMode.bPrimary Then
            _LastLoc = Me.Location
        Else
            _LastLoc.X = Me.Left - Screen.AllScreens(1).WorkingArea.Left
            _LastLoc.Y = Me.Top - Screen.AllScreens(1).WorkingArea.Top
        End If
    End Sub

    Private Sub Inboxes_PageChanged(ByVal newPageNo As Integer, ByVal totalPages As Integer)
        ' Page numbers are 1-based. A change is acted on only while navigation is allowed and the
        ' number lies between 1 and totalPages.
        If _allowUserNavigation And newPageNo <= totalPages And newPageNo >= 1 Then
            docInbox.PageNo = newPageNo
            docInbox.dScroll.JumpToPanel(newPageNo)
            startUp = True
            ' startUp was just set so that init resets the toolbar. This GetPages overload takes a
            ' page number and returns a Page, while audioJumpPanel uses one that maps a guid to an
            ' index.
            init(docInbox, currentNB.GetPages(newPageNo), canPlaybackWithAudio)
            ' Text mode contents are shown at once, so the new page displays its text layer before
            ' Play is pressed.
            docInbox.SetTextModeContents(currentPage)
            If isProjecting Then
                projectorInbox.SetTextModeContents(currentPage)
            End If
        End If

        With mdiNORDEDOR.Instance.StudentMargin
        End With
    End Sub
    Private Sub rbNoAudio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoAudio.CheckedChanged
        If rbNoAudio.Checked Then
            TrackBar1.Enabled = True
            cbReplayPenStrokes.Enabled = True
            audioReplay = False
            ' During a page-change startup the audio is left alone; otherwise choosing no audio
            ' stops it.
            If Not startUp Then
                mdiNORDEDOR.Instance.audioController.StopAudio()
            End If
            SetProgressBar()
        End If
    End Sub

    Private Sub rbSingleAudio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSingleAudio.CheckedChanged
        If rbSingleAudio.Checked Then
            ' Timing follows the audio in this mode, so the speed slider and pen stroke animation
            ' are disabled.
            TrackBar1.Enabled = False
            cbReplayPenStrokes.Checked = False
            cbReplayPenStrokes.Enabled = False
            TrackBar1.Value = 350

            ' When replay is not playing, the audio is moved to the current object's position
            ' right away.
            If Not tbPlay.Pushed Then
                syncAudioToCurrObj()
            End If

            SetProgressBar()
            audioReplay = True
        End If
    End Sub

    Private Sub rbNotebookAudio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNotebookAudio.CheckedChanged
        ' The body runs when this button becomes checked, and also on an uncheck while audioReplay
        ' is False.
        If Not rbNotebookAudio.Checked And audioReplay Then
            Return
        End If
        TrackBar1.Enabled = False
        cbReplayPenStrokes.Checked = False
        cbReplayPenStrokes.Enabled = False
        TrackBar1.Value = 350

        If Not tbPlay.Pushed Then
            syncAudioToCurrObj()
        End If
        audioReplay = True

        SetProgressBar()
    End Sub

    Public Sub setBook(ByRef ntbk As NoteBook)
        currentNB = ntbk
    End Sub

    ''' <summary>
    ''' Switches replay to the page a navigation marker names while notebook audio keeps playing. A
    ''' -1 index means the page was not found, so the marker is logged and skipped. Otherwise init
    ''' rewinds to the new page, and every object the track has already passed is drawn in one batch
    ''' so the page catches up with the audio.
    ''' </summary>
    Private Sub audioJumpPanel(ByVal pgGuid As System.Guid)

        docInbox.Commit()

        Dim newPageIndex As Integer = currentNB.GetPages(pgGuid)
        If newPageIndex <> -1 Then
            docInbox.PageNo = newPageIndex
            docInbox.dScroll.JumpToPanel(newPageIndex)
            init(docInbox, currentNB.GetPages(newPageIndex), True)
            docInbox.SetTextModeContents(currentPage)
            If isProjecting Then
                projectorInbox.SetTextModeContents(currentPage)
            End If
            Dim post As List(Of GraphicsObject) = GetAllPreviousObjects()

            docInbox.DrawObject(post)

            If isProjecting Then
                projectorInbox.DrawObject(post)
            End If
            SetProgressBar()

            ' If that batch drew the whole page, an extra step runs the end-of-list branch.
            If currentObj >= numObjs Then
                drawNextObj()
            End If
        Else
            Log.WriteError("Error in audioJumpPanel: page not found.")
            currentObj += 1
        End If
        With mdiNORDEDOR.Instance.StudentMargin
        End With
    End Sub

    Private Sub controlWMPlayer(ByVal cmd As String)
        ' Does nothing unless an audio mode is selected.
        If rbSingleAudio.Checked Or rbNotebookAudio.Checked Then
            Select Case cmd
                Case "Play"
                    mdiNORDEDOR.Instance.audioController.ResumeAudio()
                    returnAudioToBeginning()
                    ' Play rewinds the audio to initialSeek and then runs one tick right away, so
                    ' objects at the start appear without waiting 100 ms.
                    ReplayClock_Tick(Nothing, Nothing)
                Case "Resume"
                    mdiNORDEDOR.Instance.audioController.ResumeAudio()
                Case "Pause"
                    mdiNORDEDOR.Instance.audioController.PauseAudio()
                Case "Stop"
                    mdiNORDEDOR.Instance.audioController.StopAudio()
                    returnAudioToBeginning()
                Case "Forward"
                    syncAudioToCurrObj()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Seeks the audio to the current object's sync position. When that object has none (-1), the
    ''' next object that has one is used, and if none does the value stays -1. From Stopped or
    ''' Paused the player is paused again after seeking, so it waits at the new spot.
    ''' </summary>
    Private Sub syncAudioToCurrObj()
        If (rbSingleAudio.Checked Or rbNotebookAudio.Checked) AndAlso currentObj < numObjs Then
            Dim syncAudioPosition As Double = pageList.Item(currentObj).syncAudioPosition
            If syncAudioPosition = -1 Then
                For index = currentObj To pageList.Count - 1
                    If pageList.Item(index).syncAudioPosition <> -1 Then
                        syncAudioPosition = pageList.Item(index).syncAudioPosition
                        Exit For
                    End If
                Next
            End If

            If currentObj < numObjs Then
                If mdiNORDEDOR.Instance.audioController.playerStatus() = "Playing" Then
                    mdiNORDEDOR.Instance.audioController.SeekAudio(syncAudioPosition)
                ElseIf mdiNORDEDOR.Instance.audioController.playerStatus() = "Ready" Then
                    mdiNORDEDOR.Instance.audioController.SeekAudio(syncAudioPosition)
                ElseIf mdiNORDEDOR.Instance.audioController.playerStatus() = "Stopped" Or (mdiNORDEDOR.Instance.audioController.playerStatus() = "Paused") Then
                    mdiNORDEDOR.Instance.audioController.SeekAudio(syncAudioPosition)
                    mdiNORDEDOR.Instance.audioController.PauseAudio()
                End If
                SetProgressBar()
            End If
        End If
    End Sub

    'Sets the audio source's time back to the first synchronized position
    Private Sub returnAudioToBeginning()
        If rbSingleAudio.Checked Or rbNotebookAudio.Checked Then
            mdiNORDEDOR.Instance.audioController.SeekAudio(initialSeek)
        End If
    End Sub

    'Sets the values for the progress bar
    Private Sub SetProgressBar()
        ' Without notebook audio the bar counts objects: with 12 objects and 5 drawn it shows 5 of
        ' 12. With notebook audio it shows the track position, rounded down, against the track
        ' length.
        If rbNotebookAudio.Checked = False Then
            'No audio or single audio
            ProgressBar1.Maximum = numObjs
            ProgressBar1.Value = currentObj
        Else
            'Notebook audio
            Try
                ProgressBar1.Maximum = mdiNORDEDOR.Instance.audioController.trackLength()
                ProgressBar1.Value = Math.Floor(mdiNORDEDOR.Instance.audioController.trackPosition())
            Catch ex As Exception
                Log.WriteException(ex)
                ' ProgressBar throws when Value falls outside its range, and any failure here
                ' falls back to an empty 0-of-1 bar.
                ProgressBar1.Maximum = 1
                ProgressBar1.Value = 0
            End Try
        End If
    End Sub


    Private Property AllowUserNavigation() As Boolean
        Get
            Return Me._allowUserNavigation
        End Get
        Set(ByVal value As Boolean)
            ' Acts only on a real change. It locks or unlocks the active document's vertical
            ' scroll and filmstrip and sets that document's replay flag; all of this is skipped
            ' when the active child is not a frmDocument.
            If value <> Me._allowUserNavigation Then
                Me._allowUserNavigation = value

                If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                    CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).d_VerticalScroll.Enabled = Me._allowUserNavigation
                    CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).InActiveReplay = Not Me._allowUserNavigation
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ReplayBlockedFilmstrip = Not Me._allowUserNavigation
                End If
            End If
        End Set
    End Property

    Dim _playingReplay As Boolean
    Public Property PlayingReplay As Boolean
        Get
            Return Me._playingReplay
        End Get
        Set(ByVal value As Boolean)
            ' During replay the user cannot navigate or change the audio mode. When replay ends,
            ' no audio is always offered again, but the audio modes only if canPlaybackWithAudio
            ' is still True.
            If value <> PlayingReplay Then
                Me._playingReplay = value

                If Me._playingReplay Then
                    AllowUserNavigation = False
                    rbNoAudio.Enabled = False
                    rbNotebookAudio.Enabled = False
                    rbSingleAudio.Enabled = False
                Else
                    AllowUserNavigation = True
                    rbNoAudio.Enabled = True
                    rbNotebookAudio.Enabled = Me.canPlaybackWithAudio
                    rbSingleAudio.Enabled = Me.canPlaybackWithAudio
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised by the audio controller. It stops and rewinds replay, turns off audio playback for
    ''' this form and leaves only the no-audio option available; PlayingReplay is left unchanged.
    ''' </summary>
    Private Sub NoAudioDeviceFound()
        StopReplay()
        canPlaybackWithAudio = False
        rbNoAudio.Select()
        rbNoAudio.Enabled = True
        rbNotebookAudio.Enabled = False
        rbSingleAudio.Enabled = False
    End Sub
End Class

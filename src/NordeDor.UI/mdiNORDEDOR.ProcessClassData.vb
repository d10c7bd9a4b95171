' Handles each class-session message that reaches the main window. A message flagged inactive ends
' the local session. An object list is merged into the session notebook's pages. A single object
' is sent by its type to drawing, page, answer-submission, sync, pointer, group, chat, status,
' demonstration, audio or timer handling. Messages whose ID is below the ID recorded at join are
' replayed history, so several handlers only store the latest state in ServerCon fields. The first
' live message then runs a catch-up block that applies those stored states and re-enables what
' replay suspended.
Imports System.Threading
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Client
Imports NordeDor.common
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.DataObjects
Imports NordeDor.ElviLio.Socket
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ZalvaTro
Imports NordeDor.ZalvaTro.SharedUtilities
Imports NordeDor.ModernUITools
Imports DevComponents.DotNetBar
Imports NordeDor.common.Log

Partial Public Class mdiNORDEDOR
    Inherits Office2007RibbonForm
#Region "Private delegates / subs used in ProcessMessage"
    ''' <summary>
    ''' Callback used when calling processClassDataEvent while mainFrm is on a
    ''' different thread
    ''' </summary>
    Public Sub ProcessClassData(ByVal info As SessionDataInfo)
        ' The Try blocks nest three deep. Each case has its own handler, the block from here to
        ' the end of the catch-up code is wrapped again, and this outermost one catches whatever
        ' is left. So an exception from one message is logged and does not reach the caller.
        Try
            ' The session document is read once and used by most cases below. Among the cases,
            ' only MBSync tests it for Nothing before using it, and the catch-up block tests it
            ' before refreshing.
            Dim sessDoc As frmDocument = ServerCon.SessionDoc

            ' A message that says the session is no longer active is never processed further. If
            ' this client still thinks it is in a session, it ends the session locally with an
            ' empty Guid and False, then tells the user that the moderator ended it.
            If (Not info.IsSessionActive) Then
                Try
                    If ServerCon.InSession Then
                        SessionHandlers.Session_End(Guid.Empty, False)
                        Windows.Forms.MessageBox.Show(Me, My.Resources.eldemex.TheModeratorHasEndedTheSession, My.Resources.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    ' Failures while ending the session are logged with their own marker text, so
                    ' they can be told apart from the other handlers' log entries.
                    Log.WriteException(ex)
                    Log.WriteRaw("Error thrown in IsSessionActive handling." & Environment.NewLine)
                End Try

                Exit Sub
            End If

            ' An object-list message must carry DataList and a single-object message must carry
            ' Data. If the field its mode relies on is missing, the whole message is dropped
            ' before any state changes.
            If (Not info.IsObjectList And info.Data Is Nothing) Or (info.IsObjectList And info.DataList Is Nothing) Then Exit Sub

            If info.IsObjectList Then
                Try
                    ' The incoming objects are copied into a new List. That list is what is later
                    ' stored and drawn. The Page built from it is what filtering and page
                    ' processing act on.
                    Dim incomingObjects As List(Of GraphicsObject) = New List(Of GraphicsObject)(info.DataList)

                    Dim p As Page = New Page(incomingObjects)
                    ' Only participants, not the moderator, have the page filtered, and only while
                    ' the session's bFilterPI flag is on. The AllowPrivateInkImport preference is
                    ' passed through to RemoveUnwantedObjectsFromPage.
                    If (Not sessDoc.Moderator And ServerCon.SessionX.bFilterPI) Then
                        RemoveUnwantedObjectsFromPage(p, ServerCon.Preferences.AllowPrivateInkImport)
                    End If
                    ProcessPageFromSession(p)
                    ' Objects are stored against info.PanelNumber whether or not that panel is on
                    ' screen. They are drawn only when it is the active page, and drawn again on
                    ' the projector window when projector mode is on.
                    sessDoc.Inboxes.dScroll.addObject(incomingObjects, info.PanelNumber)

                    If info.PanelNumber = sessDoc.Inboxes.dScroll.activePage Then
                        sessDoc.Inboxes.DrawObject(incomingObjects)
                        If (isProjectorMode) Then
                            frmProjectorMode.Instance.Inboxes.DrawObject(incomingObjects)
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteException(ex)
                    Log.WriteRaw("Error thrown in IsObjectList handling." & Environment.NewLine)
                End Try
                Exit Sub
            End If



            Try
                Dim p As NordeDorObject = info.Data

                ' A message ID below MIDAtJoin marks history sent before this client joined.
                ' During replay the status and on-task windows stop updating. For the plain User
                ' class type, the active notebook's append-blank, append-prepared and
                ' next-animation commands are also turned off. The catch-up block turns the status
                ' window and those commands back on.
                If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                    StatusWindow.AllowUpdates = False
                    OnTaskWindow.AllowUpdates = False

                    If ServerCon.SessionX.DClassUserTypeID = common.UserType.User Then
                        Dim activeDoc As frmDocument
                        ' Only a frmDocument child has d_VerticalScroll. If some other kind of MDI
                        ' child is active, no command is disabled here.
                        If TypeOf ActiveMdiChild Is frmDocument Then
                            activeDoc = ActiveMdiChild
                            activeDoc.d_VerticalScroll.AppendBlankEnabled = False
                            activeDoc.d_VerticalScroll.AppendPreparedEnabled = False
                            activeDoc.d_VerticalScroll.NextAnimationEnabled = False
                        End If
                    End If
                Else
                    ' Live messages keep status updates on. The on-task window's late-join
                    ' handling runs once, guarded by its LateJoinHandled flag.
                    StatusWindow.AllowUpdates = True
                    If Not OnTaskWindow.LateJoinHandled Then
                        OnTaskWindow.HandleLateJoin()
                    End If
                End If

                ' Each case handles one message type. Cases that leave with Exit Sub also skip the
                ' catch-up block after the Select. Exit Select and Exit Try fall through to it.
                ' This matters when the message is the first live one after joining.
                Select Case p.MyType
                    ' These drawing and editing types share one path. Rich text is normalized
                    ' first, then the private-ink filter is applied for participants. Each object
                    ' is then stored on its panel and drawn only if that panel is showing and no
                    ' replay is running.
                    Case NordeDorType.WbObject, NordeDorType.WPObject, NordeDorType.WbObjectEXT, NordeDorType.WbObjectMT, NordeDorType.WbObjectEXTMT, NordeDorType.MultipleChoice, NordeDorType.KeyboardNav, NordeDorType.DistancePlot, NordeDorType.Line, NordeDorType.Circle, NordeDorType.AnswerChoice, NordeDorType.ArrowPlot, NordeDorType.RichTextBox, NordeDorType.TableText, NordeDorType.Pen, NordeDorType.Rectangle, NordeDorType.Link, NordeDorType.DelObj, NordeDorType.ClrObj, NordeDorType.EmbeddedPoll
                        Try
                            If p.MyType = NordeDorType.RichTextBox Then
                                Dim RT As RichText = CType(p, RichText)
                                'Ensure that this notebook was saved by an earlier version of DK.  Earlier versions messed with the RTF.  
                                If String.IsNullOrEmpty(RT.Version) Then
                                    ' An empty Version selects this conversion. stripTabs gets the
                                    ' box width and height and a scale of 1024 over pWidth; for
                                    ' example, a pWidth of 800 gives 1.28. Stamping the current
                                    ' product version afterwards makes any later pass over the
                                    ' same object skip it.
                                    RT.RTF = RichText.stripTabs(RT.RTF, RT.Width, RT.Height, True, CDbl(1024D / CDec(RT.pWidth)))
                                    RT.Version = Application.ProductVersion
                                End If
                            End If

                            ' For a participant with filtering on, a private object is dropped
                            ' with Exit Try, so it is neither stored nor drawn. Handling then
                            ' continues after the Select, including the catch-up block.
                            If (Not sessDoc.Moderator And ServerCon.SessionX.bFilterPI) Then

                                If CType(info.Data, GraphicsObject).isPrivate Then
                                    Exit Try
                                End If

                                sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)

                                If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                    ' The second argument says whether this object comes from
                                    ' replayed history. The projector copy is drawn without that
                                    ' argument.
                                    sessDoc.Inboxes.DrawObject(info.Data, (info.MyMID < ServerCon.SessionX.MIDAtJoin))
                                    If isProjectorMode Then
                                        frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                    End If

                                End If
                            Else
                                ' Moderators, and every client while filtering is off, store and
                                ' draw all objects, private ones included.
                                sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)

                                If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                    sessDoc.Inboxes.DrawObject(info.Data)
                                    If isProjectorMode Then
                                        frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in drawing object handling." & Environment.NewLine)
                        End Try

                    ' Timestamps are never filtered. They are stored on their panel and drawn
                    ' under the same active-page and replay test as drawing objects.
                    Case NordeDorType.TimeStamp
                        Try


                            sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)


                            If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                sessDoc.Inboxes.DrawObject(info.Data)
                                If isProjectorMode Then
                                    frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                End If

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in TimeStamp handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.EditObjList, NordeDorType.EditObj
                        Try

                            ' In an edit list each EditDet is normalized on its own. Removable
                            ' edits use a fixed 1024 by 768 box with scale 1.0. The others use the
                            ' edit's own span, ptEnd minus ptStart in each direction, and the
                            ' 1024-over-pWidth scale. Entries that already have a Version are left
                            ' alone.
                            If p.MyType = NordeDorType.EditObjList Then
                                For Each d As EditDet In CType(p, EditObj).EditList
                                    If String.IsNullOrEmpty(d.Version) Then
                                        If CType(p, EditObj).isRemovable Then
                                            d.Rtf = RichText.stripTabs(d.Rtf, 1024, 768, False, 1.0)
                                        Else
                                            d.Rtf = RichText.stripTabs(d.Rtf, CType(p, EditObj).ptEnd.X - CType(p, EditObj).ptStart.X, CType(p, EditObj).ptEnd.Y - CType(p, EditObj).ptStart.Y, True, CDbl(1024D / CDec(CType(p, EditObj).pWidth)))
                                        End If
                                        d.Version = Application.ProductVersion
                                    End If
                                Next
                            End If

                            ' This is the same private-ink rule as for drawing objects, written as
                            ' one test. The object is kept unless it is private, the receiver is
                            ' not the moderator and filtering is on. Here a filtered object is
                            ' simply skipped rather than leaving the Try early.
                            If (Not CType(info.Data, GraphicsObject).isPrivate Or sessDoc.Moderator Or Not ServerCon.SessionX.bFilterPI) Then
                                sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)

                                If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                    sessDoc.Inboxes.DrawObject(info.Data)
                                    If isProjectorMode Then
                                        frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                    End If

                                End If
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Del/Edit Object handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.Image
                        Try

                            ' The image's data is fetched through the session first. Only then is
                            ' the object stored and drawn, in that order.
                            CType(p, ElviLio.Graphics.Image).SessionFetchImage(ServerCon.SessionX)

                            sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)

                            If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                sessDoc.Inboxes.DrawObject(info.Data)
                                If isProjectorMode Then
                                    frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                End If

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Image object handling." & Environment.NewLine)
                        End Try
                    Case NordeDorType.AdvanceAnimation
                        Try
                            ' The draw test here compares the active page with the animation's own
                            ' PageNumber rather than info.PanelNumber. It makes no replay check,
                            ' so a step on the visible page is drawn even while a replay is
                            ' active.
                            Dim adv As AdvanceAnimation = p
                            sessDoc.Inboxes.dScroll.addObject(adv, info.PanelNumber)
                            If sessDoc.Inboxes.dScroll.activePage = adv.PageNumber Then
                                sessDoc.Inboxes.DrawObject(adv)
                                If isProjectorMode Then
                                    frmProjectorMode.Instance.Inboxes.DrawObject(adv)
                                End If
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try

                    Case NordeDorType.WebPanel
                        Try
                            ' Only captured web panels carry an image to fetch. It is fetched with
                            ' the panel passed along, before the panel is stored and drawn like
                            ' other objects.
                            If CType(p, WebPanel).IsCapture Then

                                CType(p, WebPanel).CapturedImage.SessionFetchImage(ServerCon.SessionX, p)


                            End If

                            sessDoc.Inboxes.dScroll.addObject(info.Data, info.PanelNumber)
                            If sessDoc.Inboxes.dScroll.activePage = info.PanelNumber And Not sessDoc.Inboxes.localTool.activeReplay Then
                                sessDoc.Inboxes.DrawObject(info.Data)

                                If isProjectorMode Then
                                    frmProjectorMode.Instance.Inboxes.DrawObject(info.Data)
                                End If
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in WebPanel object handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.Page
                        Try

                            ' A whole page arrives. For participants, private ink is filtered as
                            ' in the object-list path. The page then goes through
                            ' ProcessPageFromSession before it is placed in the notebook.
                            Dim sessionPage As Page = CType(p, Page)

                            If (Not sessDoc.Moderator And ServerCon.SessionX.bFilterPI) Then
                                RemoveUnwantedObjectsFromPage(sessionPage, ServerCon.Preferences.AllowPrivateInkImport)
                            End If
                            ProcessPageFromSession(sessionPage)

                            ' Participants receive the page with its owner fields blanked. Only
                            ' the moderator keeps Owner and OwnerName.
                            If Not sessDoc.Moderator Then
                                sessionPage.Owner = String.Empty
                                sessionPage.OwnerName = String.Empty
                            End If


                            ' PanelNumber 0 appends the page and adds a film strip cell with a new
                            ' Guid at the new page count; for example, a fifth page gets cell 5.
                            ' Any other number pastes the page at that index. That page's UniqueID
                            ' is then copied onto the matching film cell so the two stay paired.
                            If info.PanelNumber = 0 Then
                                sessDoc.Inboxes.dScroll.AddPage(CType(p, Page))
                                sessDoc.MyFilmStrip.addImage(Guid.NewGuid, "", sessDoc.Inboxes.dScroll.Book.GetPages.Count, True)
                            Else
                                sessDoc.Inboxes.dScroll.PastePage(CType(p, Page), info.PanelNumber, False)
                                ServerCon.SessionDoc.MyFilmStrip.GetFilmCell(info.PanelNumber).ID = sessDoc.Inboxes.dScroll.Book.GetPages(info.PanelNumber).UniqueID
                            End If


                            ' The view is refreshed only when the panel number equals the active
                            ' page. The film strip and the projector window are updated in every
                            ' case.
                            If info.PanelNumber = sessDoc.Inboxes.dScroll.activePage Then sessDoc.Inboxes.dScroll.refresh()


                            sessDoc.UpdateFilmStrip()

                            If (isProjectorMode) Then
                                frmProjectorMode.Instance.redraw()

                            End If


                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Page object handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.AnswerManagement
                        ' Answer-management messages from history are ignored completely. Requests
                        ' and submissions only act on live traffic.
                        If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                            Exit Sub
                        End If
                        Try

                            Dim AM As AManagement = CType(p, AManagement)
                            'handles when the teacher asks for all panels or a certain panel
                            If AM.AnswerType = AnsType.Request Then
                                ' A request lists the node IDs it is asking, and a client not in
                                ' UserList ignores it. CheckTextForAM runs on the requested pages
                                ' before they are copied. RequestedPages values are used directly
                                ' as page indexes.
                                If Not AM.UserList.Contains(ServerCon.User.gNodeID.ToString) Then
                                    Exit Try
                                End If
                                sessDoc.CheckTextForAM(AM.RequestedPages)
                                Dim pages As New List(Of Page)
                                For i As Integer = 0 To AM.RequestedPages.Count - 1
                                    ' Each requested page is copied and given a fresh UniqueID.
                                    ' Audio references, footnotes and margin are removed from the
                                    ' copy, so those changes apply to what is sent, not to the
                                    ' page in the notebook.
                                    Dim tempPage As Page = sessDoc.Inboxes.dScroll.Book.GetPages(AM.RequestedPages(i)).Copy
                                    tempPage.UniqueID = Guid.NewGuid
                                    tempPage.RemoveAudioReferences()
                                    ' For an anonymous request the owner is blanked and
                                    ' IsAnonymous is set on the page. Otherwise the participant's
                                    ' user ID is stamped on it.
                                    If Not AM.IsAnonymous Then
                                        tempPage.Owner = ServerCon.User.strUserID
                                    Else
                                        tempPage.Owner = String.Empty
                                        tempPage.IsAnonymous = True
                                    End If
                                    tempPage.FootNotes = Nothing
                                    tempPage.margin = Nothing
                                    pages.Add(tempPage)
                                Next

                                Dim ownerID As String = ServerCon.User.strUserID
                                ' The display name is "Last, First", or "None, None" when both
                                ' parts are empty. If only one part is empty they are still
                                ' joined; for example, an empty first name gives "Smith, ".
                                ' Anonymous submissions send both ID and name empty.
                                Dim ownerName As String = IIf(ServerCon.User.strLastName.Equals(String.Empty) And ServerCon.User.strFirstName.Equals(String.Empty), "None, None", ServerCon.User.strLastName + ", " + ServerCon.User.strFirstName)
                                If AM.IsAnonymous Then
                                    ownerName = String.Empty
                                    ownerID = String.Empty
                                End If

                                ' The reply goes out as a Submit carrying the copied pages. It
                                ' also carries the requesting moderator's ID and the destination
                                ' notebook name taken from the request, and keeps the request's
                                ' anonymity flag.
                                Dim cmd As New AManagement(AnsType.Submit, ownerID, ownerName, pages, AM.ModeratorID, AM.DestinationNbName, AM.IsAnonymous)
                                ServerCon.SessionDoc.transmitCmd(cmd)

                                'handle when a participant submits his/her notes
                            ElseIf AM.AnswerType = AnsType.Submit Then
                                ' isAppending is held True while the Submit branch runs and is set
                                ' back to False once the branch finishes.
                                frmBasicPartPanelManagement.isAppending = True
                                ' Only the moderator collects submissions. The open
                                ' panel-management form is reused when there is one; otherwise a
                                ' new one is created. The response is recorded on it before any
                                ' pages are placed.
                                If sessDoc.Moderator Then
                                    Dim bp As frmBasicPartPanelManagement = frmBasicPartPanelManagement.Instance
                                    If (bp Is Nothing) Then
                                        bp = New frmBasicPartPanelManagement
                                    End If
                                    bp.UpdateRespondIfGroupRetrieval(AM)
                                    ' DestinationNbName is parsed as a Guid to find the receiving
                                    ' notebook. If no open document matches, a new notebook is
                                    ' created, named with DocIndex, and tagged with that Guid.
                                    Dim destNb As frmDocument = Document(New Guid(AM.DestinationNbName))

                                    If destNb Is Nothing Then

                                        destNb = New frmDocument(String.Format(My.Resources.eldemex.NotebookWithFormat, DocIndex), ServerCon.SessionX.ClassID, ServerCon.SessionDoc.ClassName, CUserType.FullCommunication, False)
                                        destNb.Tag = New Guid(AM.DestinationNbName)

                                    End If


                                    For i As Integer = 0 To AM.ReceivedPages.Count - 1

                                        Dim incomingPage As Page = AM.ReceivedPages(i)

                                        ' Once 50 panels have been received in total, which
                                        ' frmBasicPartPanelManagement counts across submissions,
                                        ' further pages skip image caching. Their film strip cells
                                        ' get the "Resources.Refresh" image instead of the
                                        ' default.
                                        If frmBasicPartPanelManagement.totalPanelsReceived >= 50 Then

                                            AM.ReceivedPages(i).IgnoreImageCaching = True

                                        End If

                                        ' Animations are cleared and RemoveUnwantedObjectsFromPage
                                        ' is applied to every submitted page, whatever the
                                        ' session's filter setting is.
                                        incomingPage.AnimationList.Clear()
                                        RemoveUnwantedObjectsFromPage(incomingPage, ServerCon.Preferences.AllowPrivateInkImport)

                                        ' When the destination notebook is itself in session, the
                                        ' page is also transmitted from it with panel number 0.
                                        If destNb.Inboxes.dScroll.InSession Then
                                            destNb.transmitObj(incomingPage, 0)
                                        End If
                                        If incomingPage IsNot Nothing Then
                                            incomingPage.OwnerName = AM.UserName
                                        End If

                                        ProcessPageFromSession(incomingPage)

                                        If Not destNb Is Nothing Then

                                            ' When isVirginNotebook is true, the first submission
                                            ' replaces page 1 instead of being appended, and is
                                            ' marked dirty. It is then either queued for image
                                            ' caching or given the refresh image, after which its
                                            ' IgnoreImageCaching flag is cleared. Later pages are
                                            ' appended with a film cell at the new page count.
                                            If destNb.Inboxes.dScroll.isVirginNotebook AndAlso i = 0 Then


                                                destNb.Inboxes.dScroll.PastePage(incomingPage, 1, False)
                                                destNb.Inboxes.dScroll.Book.GetPages(1).IsDirty = True
                                                If Not destNb.Inboxes.dScroll.Book.GetPages(1).IgnoreImageCaching Then

                                                    imageCache.AddPageToQueue(destNb.Inboxes.dScroll.Book.GetPages(1), 1, destNb.MyFilmStrip.ID, CType(destNb.Tag, Guid), Not destNb.Inboxes.dScroll.InSession)

                                                Else
                                                    destNb.MyFilmStrip.addImage(destNb.Inboxes.dScroll.Book.GetPages(1).UniqueID, "Resources.Refresh", 1)
                                                    destNb.Inboxes.dScroll.Book.GetPages(1).IgnoreImageCaching = False

                                                End If

                                                frmBasicPartPanelManagement.totalPanelsReceived += 1
                                            Else

                                                destNb.Inboxes.dScroll.AddPage(incomingPage)
                                                If frmBasicPartPanelManagement.totalPanelsReceived < 50 Then
                                                    destNb.MyFilmStrip.addImage(incomingPage.UniqueID, "", destNb.Inboxes.dScroll.Book.GetPages.Count, True)
                                                Else
                                                    destNb.MyFilmStrip.addImage(incomingPage.UniqueID, "Resources.Refresh", destNb.Inboxes.dScroll.Book.GetPages.Count, True)
                                                End If
                                                frmBasicPartPanelManagement.totalPanelsReceived += 1
                                            End If

                                        End If
                                    Next

                                    If Not destNb Is Nothing Then

                                        destNb.Inboxes.dScroll.refresh()

                                    End If

                                    ' countReceived counts submissions, not pages. If more arrive
                                    ' than expected, countExpected is raised to match. So the
                                    ' status text reads, for example, 6 of 6 rather than 6 of 5.
                                    frmBasicPartPanelManagement.countReceived += 1
                                    If frmBasicPartPanelManagement.countReceived > frmBasicPartPanelManagement.countExpected Then
                                        frmBasicPartPanelManagement.countExpected = frmBasicPartPanelManagement.countReceived
                                    End If
                                    sbpAM.Text = String.Format(My.Resources.welleto.ReceivedPanelsFrom, frmBasicPartPanelManagement.countReceived, frmBasicPartPanelManagement.countExpected)
                                End If
                                frmBasicPartPanelManagement.isAppending = False
                            ElseIf AM.AnswerType = AnsType.Incentive Then
                                ' Incentive messages are passed to panel.pushed only on the
                                ' moderator's client.
                                If sessDoc.Moderator Then
                                    panel.pushed(p)
                                End If
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in AnswerManagement object handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.ParticipantOneWayControl

                    Case NordeDorType.ParticipantControl

                        Try


                            ' Participants first commit any selected strokes or elements and leave
                            ' text mode. They then take control only if their node ID is in the
                            ' control list, with a toast when ModernUIManager reports the launcher
                            ' is visible. Control changes from history are ignored.
                            If Not sessDoc.Moderator Then

                                If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                    Exit Sub
                                End If

                                Dim PC As ParticipantControl = CType(p, ParticipantControl)

                                If ServerCon.SessionDoc.Inboxes.MyInkCanvas.GetSelectedElements().Count > 0 Or ServerCon.SessionDoc.Inboxes.MyInkCanvas.GetSelectedStrokes().Count > 0 Then
                                    ServerCon.SessionDoc.Inboxes.Commit()
                                End If

                                If ServerCon.SessionDoc.Inboxes.localTool.activeTextMode Then
                                    SelectTool(toolType.PenTool)
                                End If

                                If PC.GetUCList.Contains(ServerCon.User.gNodeID.ToString) Then
                                    ServerCon.inControl = True
                                    If (ModernUIManager.IsWin8AndLauncherVisible()) Then
                                        ModernUIManager.sendToast(My.Resources.Resources.SharedControl)
                                    End If
                                Else
                                    ServerCon.inControl = False
                                End If

                            Else
                                ' On the moderator the control list is only passed to the status
                                ' window. Failures there are logged inside without the marker
                                ' text.
                                Try
                                    Dim PC As ParticipantControl = CType(p, ParticipantControl)

                                    StatusWindow.processControlList(PC.GetUCList)
                                Catch ex As Exception
                                    Log.WriteException(ex)
                                End Try

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in ParticipantControl handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.Pointer
                        Try
                            ' A pointer from history is only stored, replacing any earlier one, so
                            ' the catch-up block shows just the latest pointer state. Any live
                            ' pointer clears the stored one.
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                ServerCon.PointerAtJoin = CType(p, Pointer)
                                Exit Sub
                            End If
                            ServerCon.PointerAtJoin = Nothing
                            Dim DP As New Pointer
                            DP = CType(p, Pointer)
                            ' Pointer off stops the delay timer and drops the queued pointer moves
                            ' and the active pointer command. It hides the pointer only if the
                            ' pointer's panel is the active page.
                            If DP.theType = 1 Then 'remove pointer from canvas(Pointer off)
                                timPointDelay.Enabled = False
                                qPointer.Clear()
                                sessDoc.Inboxes.ActivePointerCMD = Nothing
                                If sessDoc.Inboxes.dScroll.activePage = DP.Panel Then
                                    sessDoc.Inboxes.hidePointer()
                                End If
                            ElseIf DP.theType = 2 Then 'Pointer on
                                ' Pointer-on positions are queued for the timPointDelay timer. If
                                ' this moderator is using the pointer tool, the local tool
                                ' switches to the pen. That happens through SelectPenTool when the
                                ' session notebook is the active child, or by setting the tool
                                ' state directly otherwise.
                                qPointer.Enqueue(DP)
                                timPointDelay.Enabled = True ' Start the clock
                                If sessDoc.Moderator And sessDoc.Inboxes.localTool.activePointer Then

                                    If sessDoc Is ActiveMdiChild Then
                                        SelectPenTool()
                                    Else
                                        sessDoc.Inboxes.localTool.currentTool = toolType.PenTool
                                        sessDoc.Inboxes.localTool.activePointer = False
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Pointer handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.AutoSync
                        Try

                            ' Auto-sync from history is only stored. The message whose ID equals
                            ' MIDAtJoin clears the stored value and is then applied live.
                            ' Participants apply a still-stored value in the catch-up block.
                            If (info.MyMID < ServerCon.SessionX.MIDAtJoin) Then
                                ServerCon.AutoSyncAtJoin = CType(p, AutoSync)
                                Exit Sub
                            End If
                            If info.MyMID = ServerCon.SessionX.MIDAtJoin Then
                                ServerCon.AutoSyncAtJoin = Nothing
                            End If
                            If Not sessDoc.Moderator Then


                                Dim syncCmd As AutoSync = CType(p, AutoSync)
                                ' Lock takes precedence over ASync: Lock means locked, otherwise
                                ' ASync means on, otherwise off. The same mapping is applied to
                                ' the Find window when it is open. SetSynchronization receives
                                ' only the ASync flag.
                                If syncCmd.Lock Then
                                    MySynchState = SynchState.synchLocked
                                ElseIf syncCmd.ASync Then
                                    MySynchState = SynchState.synchOn
                                Else
                                    MySynchState = SynchState.synchOff
                                End If
                                'We only care about setting the Find window's Synch state here
                                If frmFind3.Instance IsNot Nothing Then
                                    If syncCmd.Lock Then
                                        frmFind3.Instance.Synch = SynchState.synchLocked
                                    ElseIf syncCmd.ASync Then
                                        frmFind3.Instance.Synch = SynchState.synchOn
                                    Else
                                        frmFind3.Instance.Synch = SynchState.synchOff
                                    End If
                                End If
                                SetSynchronization(syncCmd.ASync)

                            Else
                                ' For the moderator the message only drives the follow-me buttons.
                                ' Lock checks both buttons and shows the lock icon; anything else
                                ' unchecks them and shows the plain icon.
                                Dim syncCmd As AutoSync = CType(p, AutoSync)
                                If syncCmd.Lock Then
                                    btnFollowMe.Checked = True
                                    bFollowMeLock.Checked = True
                                    btnFollowMe.Image = My.Resources.Resources.followmelock32
                                Else
                                    btnFollowMe.Checked = False
                                    bFollowMeLock.Checked = False
                                    btnFollowMe.Image = My.Resources.Resources.followme32
                                End If


                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in AutoSync handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.MediaClosed
                        Try
                            EnableMediaReLaunchButton(CType(p, MediaClosed).Running)
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in MediaClosed handling." & Environment.NewLine)
                        End Try

                    ' This and the next few settings cases copy a single value into shared state.
                    ' History and live messages are treated alike, so the last one replayed is in
                    ' force when catch-up ends.
                    Case NordeDorType.PartBrowse
                        Try
                            ServerCon.ParticipantBrowsing = CType(p, PartBrowse).theSetting
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in PartBrowse object handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.AnonSub
                        Try
                            ServerCon.SessionX.bAllowAnonAM = CType(p, AnonSub).ASub
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in AnonSub handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.BackgroundSetting
                        Try
                            ServerCon.SessionDoc.setBackground(CType(p, BackSet).Page, CType(p, BackSet).Type)
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in BackSet handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.FilterPIPermission
                        Try
                            ServerCon.SessionX.bFilterPI = CType(p, FilterPI).Filter
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in FilterPI handling." & Environment.NewLine)
                        End Try


                    Case NordeDorType.MBSync
                        'Determine if getting a device page so that we can determine is offset
                        Try
                            ' The board configuration is updated from every MBSync, even when the
                            ' session document is missing. In that case Exit Select skips only the
                            ' navigation handling and still reaches the catch-up block.
                            Dim mbs As MBSync = CType(p, MBSync)
                            ServerCon.SessionX.BoardConfig.update(mbs)
                            If sessDoc Is Nothing Then
                                Log.WriteError("MBSync", "SessDoc is null.  exiting early")
                                Exit Select
                            End If
                            ' During history replay each board sync is recorded as a page
                            ' navigation from m_lastPage to the new page, and m_lastPage follows
                            ' it. SynchReceivedAtJoin tells the catch-up block to synchronize
                            ' once.
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                sessDoc.Inboxes.dScroll.addPageNavigations(True, sessDoc.m_lastPage, mbs.pageNum, mbs.actualTime)
                                sessDoc.m_lastPage = mbs.pageNum
                                ServerCon.SynchReceivedAtJoin = True
                                Exit Sub
                            End If

                            ' With board sync and auto-sync both on and no replay running, the
                            ' moderator goes to the page plus MyBoard.SynchOffset; for example,
                            ' page 3 with offset 2 goes to page 5. A participant goes to the page
                            ' as sent. A participant that does not follow calls CheckSynched
                            ' instead.
                            If (sessDoc.Moderator) Then
                                If (mbs.boardSynch And ServerCon.SessionX.bAutoSync) Then
                                    If (sessDoc.Inboxes.localTool.activeReplay = False) Then
                                        Synchronize(CType(p, MBSync).pageNum + ServerCon.SessionX.MyBoard.SynchOffset)
                                    End If
                                End If
                            Else
                                If (mbs.boardSynch And ServerCon.SessionX.bAutoSync) AndAlso (sessDoc.Inboxes.localTool.activeReplay = False) Then
                                    Synchronize(CType(p, MBSync).pageNum)
                                Else
                                    CheckSynched()
                                End If

                                'Draw Page Navigation for the returning session
                                If (sessDoc.Inboxes.dScroll.currentlySyncingObjects And (mbs.pageNum <> sessDoc.m_lastPage)) Then
                                    ' For participants whose notebook is syncing objects, a change
                                    ' of page is recorded as a navigation. The first argument is
                                    ' True only for the message at exactly MIDAtJoin.
                                    If info.MyMID = ServerCon.SessionX.MIDAtJoin Then
                                        sessDoc.Inboxes.dScroll.addPageNavigations(True, sessDoc.m_lastPage, mbs.pageNum, mbs.actualTime)

                                    Else
                                        sessDoc.Inboxes.dScroll.addPageNavigations(False, sessDoc.m_lastPage, mbs.pageNum, mbs.actualTime)
                                    End If
                                    sessDoc.m_lastPage = mbs.pageNum
                                End If
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in MBSync handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.SessionConfig
                        Try

                            ' The board configuration is always updated. A moderator that already
                            ' has MultModerator set, or is not the last moderator, sets
                            ' MultModerator and skips the sync button refresh. This case only ever
                            ' sets MultModerator to True.
                            ServerCon.SessionX.BoardConfig.update(CType(p, SessionConfig))
                            If ServerCon.SessionDoc.Moderator Then

                                If MultModerator OrElse Not isLastModerator() Then
                                    MultModerator = True
                                    Exit Select
                                End If
                            End If

                            AddRemoveSynchButtons()
                            CheckSynched()
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in SessionConfig handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.ForceSave
                        ' doForcedSave is set even for history messages. Only live ones start the
                        ' save timer.
                        doForcedSave = True
                        If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                            Exit Sub
                        End If
                        doForcedSave = True
                        ' Random.Next excludes its upper bound, so the delay is 1 to 29999 ms.
                        timForceSave.Interval = New Random().Next(1, 30000) '30 second spread to stop each machine from saving at exactly the same time
                        timForceSave.Start()

                    Case NordeDorType.DefaultNotebookName
                        Try
                            SetNotebookName(CType(p, DefaultNotebookName))
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in DefaultNotebookName handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.ViewNonSessionNB
                        Try
                            ServerCon.CanViewNonSessionNB = CType(p, ViewNonSessionNB).CanViewNonSession
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in ViewNonSessionNB handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.InsertNewPageBefore
                        Try
                            ' PageNo is passed straight to insertSessionPanelAt, for history and
                            ' live messages alike.
                            ServerCon.SessionDoc.insertSessionPanelAt(CType(p, InsertNewPageBefore).PageNo)
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in InsertNewPanelBefore handling." & Environment.NewLine)
                        End Try
                    Case NordeDorType.RemoveSubmissions
                        Try
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                Exit Sub
                            End If
                            ' Live removal requests change only the moderator's submission
                            ' management. Those from history are ignored.
                            If (ServerCon.SessionDoc.Moderator = True) Then
                                frmBasicPartPanelManagement.RemoveSubmissions(CType(p, Commands.RemoveSubmissions))
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in RemoveSubmissions handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.SetupMC

                        Try


                            ' Participants close any open answer form before the new poll replaces
                            ' ServerCon.mcPoll. This happens for history and live messages alike.
                            If Not ServerCon.SessionDoc.Moderator Then
                                If frmSubmitMCAnswer.instance IsNot Nothing Then
                                    frmSubmitMCAnswer.instance.Close()
                                End If

                                ServerCon.mcPoll = CType(p, SetMCOptions).Poll
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in SetMCOptions handling." & Environment.NewLine)
                        End Try



                    Case NordeDorType.ShowMC
                        Try
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                Exit Sub
                            End If
                            If Not ServerCon.SessionDoc.Moderator Then
                                ' A live ShowMC either opens the answer form, owned by the main
                                ' window, or brings the existing instance to the front. Only one
                                ' instance is used at a time.
                                If frmSubmitMCAnswer.instance Is Nothing Then

                                    Dim submitForm As New frmSubmitMCAnswer
                                    submitForm.Owner = Me
                                    submitForm.Show()
                                Else
                                    frmSubmitMCAnswer.instance.Activate()
                                End If

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in ShowMC handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.Frame
                        Try
                            ' Demonstration frames are handled only when live and only when a
                            ' demonstration instance already exists.
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                Exit Sub
                            End If
                            If clsDemonstrationMode.Instance IsNot Nothing Then
                                clsDemonstrationMode.Instance.HandleFrame(CType(p, Frame))
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Frame handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.DemoMode
                        Try

                            Dim demo As DemoMode = CType(p, DemoMode)
                            ' Start disables the demonstration button, marks the demo as running
                            ' and closes the demo setup form. Stop re-enables the button only for
                            ' a moderator in session whose board offset is 0. These changes apply
                            ' to history messages too.
                            If demo.MyCmd = CmdType.CmdStart Then
                                bDemonstration.Enabled = False
                                ServerCon.SessionX.bDemonstrationRunning = True

                                If frmDMBasicInit.Instance IsNot Nothing Then
                                    frmDMBasicInit.Instance.Close()
                                End If

                            ElseIf demo.MyCmd = CmdType.CmdStop Then
                                bDemonstration.Enabled = ServerCon.InSession AndAlso (ServerCon.SessionDoc.Moderator AndAlso ServerCon.SessionX.MyBoard.SynchOffset = 0)
                                ServerCon.SessionX.bDemonstrationRunning = False
                            End If

                            ' This test uses <= rather than <, so the message at exactly MIDAtJoin
                            ' is also only stored. A Stop clears the stored command and a Start
                            ' keeps it. The catch-up block then sends a Stop if the current user
                            ' started that demonstration.
                            If info.MyMID <= ServerCon.SessionX.MIDAtJoin Then
                                If demo.MyCmd = CmdType.CmdStop Then
                                    ServerCon.DemoCommandAtJoin = Nothing
                                ElseIf demo.MyCmd = CmdType.CmdStart Then
                                    ServerCon.DemoCommandAtJoin = CType(p, DemoMode)
                                End If
                                Exit Sub
                            End If

                            ' Live commands run on participants, and on a moderator only when its
                            ' board offset is 0. A clsDemonstrationMode is created when Instance
                            ' is Nothing, and HandleDemoCommand is then called on Instance.
                            If (Not ServerCon.SessionDoc.Moderator) Or (ServerCon.SessionDoc.Moderator AndAlso (ServerCon.SessionX.MyBoard.SynchOffset = 0)) Then

                                If clsDemonstrationMode.Instance Is Nothing Then
                                    DemoControl = New clsDemonstrationMode
                                End If
                                clsDemonstrationMode.Instance.HandleDemoCommand(demo)
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in DemoMode handling." & Environment.NewLine)
                        End Try


                    Case NordeDorType.Chat
                        Try


                            ' Messages sent ToModerator appear only on the moderator. Every other
                            ' message goes to any client that has a chat control.
                            If CType(p, Chat).SendCode <> SCode.ToModerator Or ServerCon.SessionDoc.Moderator Then
                                If sessDoc.ChatControl IsNot Nothing Then
                                    sessDoc.SessionChatMessage(CType(p, Chat))
                                End If

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Chat handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.StatusUpdate

                        ' Moderators pass every status update to the status window. Participants
                        ' react only to SetStatusList, which fills the status combo boxes, and to
                        ' RequestUpdate, which prompts the user and clears the current choice.
                        If ServerCon.SessionDoc.Moderator Then

                            Try
                                StatusWindow.ProcessNewUpdate(CType(p, StatusUpdate))


                            Catch ex As Exception
                                Log.WriteException(ex)


                            End Try
                        Else

                            Try
                                If CType(p, StatusUpdate).UpType = UpdateType.SetStatusList Then
                                    LoadStatusesToComboBoxes(CType(p, StatusUpdate).AvailStat.Statuses)
                                ElseIf CType(p, StatusUpdate).UpType = UpdateType.RequestUpdate Then
                                    Try
                                        If (ActiveMdiChild Is sessDoc AndAlso Not InReplay) Then

                                            ' When the session notebook is active and no replay is
                                            ' running, a status box that is disabled, empty or
                                            ' without watermark text is repaired. Its state is
                                            ' logged and FixStatusBox runs before the prompt is
                                            ' shown.
                                            If (Not cbStatus.Enabled) OrElse cbStatus.Items.Count = 0 OrElse String.IsNullOrEmpty(cbStatus.WatermarkText) Then
                                                ' It looks like some sessions experience an indefinite disable of this control.  Often times, getting these variables to print stops the problem.  This was odd, so here's a bandaid for now.
                                                Log.WriteError(String.Format("Error in status box!  Trying to correct.  Enabled: {0} ItemCount: {1} Watermark: {2}", cbStatus.Enabled.ToString, cbStatus.Items.Count, cbStatus.WatermarkText))
                                                FixStatusBox()
                                            End If
                                        End If
                                        If (ModernUIManager.IsWin8AndLauncherVisible()) Then
                                            ModernUIManager.sendToast(My.Resources.Resources.StatusRequestedCaption)
                                        End If
                                        ' If the window is not minimized, a new balloon replaces
                                        ' the old one and handlers for mouse, move and resize
                                        ' events are attached. The balloon points at the status
                                        ' box when the session notebook is active and the status
                                        ' bar is visible. Otherwise it asks the user to return to
                                        ' the session notebook and is placed over that notebook's
                                        ' tab.
                                        If Me.WindowState <> FormWindowState.Minimized Then
                                            statusBalloon.Close()
                                            statusBalloon = New Balloon
                                            statusBalloon.AlertAnimationDuration = 100
                                            statusBalloon.CaptionFont = New Font(System.Drawing.FontFamily.GenericSansSerif, 16, FontStyle.Bold, GraphicsUnit.Pixel)
                                            statusBalloon.CaptionText = My.Resources.Resources.StatusRequestedCaption
                                            statusBalloon.Owner = Me
                                            AddHandler cbStatus.MouseMove, AddressOf checkStatusPopupOnMouse
                                            AddHandler Me.LocationChanged, AddressOf checkStatusPopup
                                            AddHandler Me.SizeChanged, AddressOf checkStatusPopup
                                            statusBalloon.ShowCloseButton = False
                                            If (Me.ActiveMdiChild Is ServerCon.SessionDoc AndAlso barStatus.Visible AndAlso Me.WindowState <> FormWindowState.Minimized) Then
                                                statusBalloon.Size = New Size(250, 65)
                                                statusBalloon.Text = My.Resources.Resources.SelectYourStatus
                                                statusBalloon.Show(cbStatus, False)
                                            ElseIf Me.WindowState <> FormWindowState.Minimized Then
                                                statusBalloon.Size = New Size(380, 65)
                                                statusBalloon.Text = My.Resources.eldemex.ReturnToSessionNotebookStatus
                                                statusBalloon.Show(TabStrip1, False)
                                                Dim rect As System.Drawing.Rectangle
                                                Dim locationInTabSpace As Integer
                                                ' The session tab is found by its caption containing
                                                ' the session text. Its left edge in screen terms is
                                                ' clamped between the form's left plus 5 and its
                                                ' right minus 280. For example, with the form
                                                ' spanning 100 to 900 and the tab at 750, 850 is cut
                                                ' to 620 before TabStrip1's X is added.
                                                For Each TAB As TabItem In TabStrip1.Tabs
                                                    If TAB.Text.Contains(My.Resources.Resources.SessionWithParens) Then
                                                        rect = TAB.DisplayRectangle
                                                        locationInTabSpace = rect.Left() + Me.Left()
                                                        If Me.Right() - 280 < locationInTabSpace Then
                                                            locationInTabSpace = Me.Right() - 280
                                                        ElseIf Me.Left() + 5 > locationInTabSpace Then
                                                            locationInTabSpace = Me.Left() + 5
                                                        End If
                                                        statusBalloon.Location = New Point(TabStrip1.Location.X + locationInTabSpace, statusBalloon.Location.Y)
                                                        statusBalloon.RecalcLayout()
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                        Else
                                            ' When minimized, a tray icon shows a five-second
                                            ' balloon, and hideStatusNotice is started with the
                                            ' same 5000 ms interval.
                                            Me.WindowState = FormWindowState.Minimized
                                            statusInfoIcon = New NotifyIcon
                                            statusInfoIcon.BalloonTipText = My.Resources.eldemex.BalloonTipStatusText
                                            statusInfoIcon.BalloonTipTitle = My.Resources.eldemex.BalloonTipStatusTitle
                                            statusInfoIcon.BalloonTipIcon = ToolTipIcon.Info
                                            statusInfoIcon.Icon = SystemIcons.Information
                                            statusInfoIcon.Visible = True
                                            hideStatusNotice.Interval = 5000
                                            hideStatusNotice.Start()
                                            statusInfoIcon.ShowBalloonTip(5000)
                                        End If
                                    Catch ex As Exception
                                        Log.WriteException(ex)
                                    End Try


                                    ' After the prompt, a participant that has a status selected
                                    ' has it cleared. It then sends a StatusUpdate with no status
                                    ' object, using "None" for an empty last or first name.
                                    ' cbStatus_Click is detached while SelectedIndex is reset and
                                    ' reattached afterwards.
                                    If cbStatus.SelectedIndex <> -1 Then
                                        RemoveHandler cbStatus.Click, AddressOf cbStatus_Click
                                        cbStatus.SelectedIndex = -1
                                        AddHandler cbStatus.Click, AddressOf cbStatus_Click
                                        Dim cmd As StatusUpdate = New StatusUpdate(ServerCon.User.strUserID, ServerCon.User.gNodeID, CType(Nothing, StatusObject), IIf(ServerCon.User.strLastName.Equals(String.Empty), "None", ServerCon.User.strLastName), IIf(ServerCon.User.strFirstName.Equals(String.Empty), "None", ServerCon.User.strFirstName))
                                        ServerCon.SessionDoc.transmitCmd(cmd)
                                    End If
                                End If

                            Catch ex As Exception
                                Log.WriteException(ex)
                                Log.WriteRaw("Error thrown in Status Update Participant handling." & Environment.NewLine)
                            End Try
                        End If

                    Case NordeDorType.ChatTypeUpdate

                        Try
                            ' Chat type changes from history update the chat control quietly and
                            ' set the title. Exit Select then skips the live notification below,
                            ' while the catch-up block still runs. All gets a to-all title, Mods a
                            ' to-moderator title, and anything else a disabled or read-only title,
                            ' each worded for moderator or participant.
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                ServerCon.SessionDoc.ChatControl.QuietUpdateChatType(CType(p, ChatTypeUpdate))
                                If CType(p, ChatTypeUpdate).ChatType = SCode.All Then
                                    If ServerCon.SessionDoc.Moderator Then
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartToAll
                                    Else
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatToAll
                                    End If
                                ElseIf CType(p, ChatTypeUpdate).ChatType = SCode.Mods Then
                                    If ServerCon.SessionDoc.Moderator Then
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartToMod
                                    Else
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatToModerator
                                    End If
                                Else
                                    If ServerCon.SessionDoc.Moderator Then
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartDisabled
                                    Else
                                        ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatReadOnly
                                    End If
                                End If
                                Exit Select
                            End If

                            'Chat Warning / Notification
                            If (Not bSeenChatWarning AndAlso frmMonitor2.Instance IsNot Nothing AndAlso frmMonitor2.Instance.FeatureManager.Chat()) Then


                                ' The flag is raised at most once, the first time the monitor's
                                ' feature manager reports chat. Nothing else happens in this
                                ' block.
                                bSeenChatWarning = True

                            End If

                            ' Status-change events from the chat control are suppressed while the
                            ' new type is applied. NotificationStateChangeHelper returning True
                            ' produces a chat-enabled toast when the launcher is visible.
                            sessDoc.ChatControl.SupressStatusChangeEvent = True
                            If sessDoc.ChatControl.NotificationStateChangeHelper(CType(p, ChatTypeUpdate).ChatType) Then
                                If (ModernUIManager.IsWin8AndLauncherVisible()) Then
                                    ModernUIManager.sendToast(My.Resources.Resources.ChatEnabled)
                                End If
                            End If
                            sessDoc.ChatControl.UpdateChatType(CType(p, ChatTypeUpdate))
                            If CType(p, ChatTypeUpdate).ChatType = SCode.All Then
                                If sessDoc.Moderator Then
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartToAll
                                Else
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatToAll
                                End If
                            ElseIf CType(p, ChatTypeUpdate).ChatType = SCode.Mods Then
                                If ServerCon.SessionDoc.Moderator Then
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartToMod
                                Else
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatToModerator
                                End If
                            Else
                                If ServerCon.SessionDoc.Moderator Then
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatPartDisabled
                                Else
                                    ExpandableNordeDorControls1.ChatTitleText = My.Resources.Resources.ChatReadOnly
                                End If
                            End If
                            ServerCon.SessionDoc.ChatControl.SupressStatusChangeEvent = False
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in ChatTypeUpdate handling." & Environment.NewLine)
                        End Try


                    Case NordeDorType.MediaLateStart
                        Try


                            ' A late media start is ignored on an auto-join client that is not the
                            ' master. It is also ignored for history messages.
                            If Loader.hasAutoJoin AndAlso Not Loader.IsMaster Then
                                Exit Sub
                            End If
                            If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                Exit Sub
                            End If
                            Dim recoveryPath As String = String.Empty
                            Dim audioCreationResult As Integer = 0
                            ' LateJoinMedia fills recoveryPath and returns a result code. 0 shows
                            ' the relaunch and broadcast controls, with relaunch disabled, and
                            ' lays out the ribbon panels again. One particular code opens the
                            ' restart-audio dialog with the recovery path. Any other code is
                            ' reported through Errors.getMessage.
                            audioCreationResult = ServerCon.SessionX.LateJoinMedia(recoveryPath)

                            If audioCreationResult = 0 Then
                                bRelaunchMedia.Visible = True
                                rbBroadcastAudio.Visible = True

                                bRelaunchMedia.Enabled = False
                                rbAudio.RecalcLayout()
                                rbAudio.PerformLayout()
                                rbParticipantVision.RecalcLayout()
                                rbParticipantVision.PerformLayout()
                                rpVision2.PerformLayout()
                            ElseIf audioCreationResult = 900020031 Then
                                Dim tempDlgAudio = New frmRestartAudioDialog(recoveryPath)
                                tempDlgAudio.ShowDialog(Me)
                            Else
                                MessageBox.Show(Me, Errors.getMessage(audioCreationResult), My.Resources.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in MediaLateStart handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.GroupMode

                        Try


                            Dim groupCmd As GroupMode = CType(p, GroupMode)

                            ' Moderators store group commands from history for the catch-up block.
                            ' A live command clears the stored one and rebuilds groupList from the
                            ' node lists. inGroup becomes True as soon as any inner list yields
                            ' one user; for example, lists empty and [a] give True.
                            If ServerCon.SessionDoc.Moderator Then


                                If info.MyMID < ServerCon.SessionX.MIDAtJoin Then
                                    ServerCon.GroupCommandAtJoin = CType(p, GroupMode)
                                    Exit Sub
                                End If

                                ServerCon.GroupCommandAtJoin = Nothing
                                ServerCon.groupList = frmGroupControl.nodesToUsers(groupCmd.GroupListAL)
                                Dim inGroup As Boolean = False
                                For Each lst As List(Of String) In ServerCon.groupList
                                    For Each usr As String In lst
                                        inGroup = True
                                        Exit For
                                    Next
                                    If inGroup Then Exit For
                                Next

                                ServerCon.inGroup = inGroup
                                setGroupControl()

                            Else
                                Dim counter As Integer = 0
                                ' A participant looks for its node ID in each group. grNum is the
                                ' zero-based group index and is passed to setGroupInfo as a
                                ' one-based number, so the third group is 3. The IDs and full
                                ' names at that index are used only when those lists are long
                                ' enough to hold it.
                                For Each gr As GroupList In groupCmd.GroupListAL
                                    For Each user As String In gr.userList
                                        If user = ServerCon.User.gNodeID.ToString() Then
                                            Dim grNum As Integer = groupCmd.GroupListAL.IndexOf(gr)
                                            Dim grListIDs As List(Of String) = Nothing
                                            Dim grListNames As List(Of String) = Nothing
                                            If groupCmd.UserIDs IsNot Nothing AndAlso groupCmd.UserIDs.Count > grNum Then
                                                grListIDs = groupCmd.UserIDs(grNum).userList
                                            End If
                                            If groupCmd.FullNames IsNot Nothing AndAlso groupCmd.FullNames.Count > grNum Then
                                                grListNames = groupCmd.FullNames(grNum).userList
                                            End If


                                            setGroupInfo(grNum + 1, grListIDs, grListNames, groupCmd.ParticipantsCanViewList)
                                            If TypeOf Instance.ActiveMdiChild Is frmDocument Then
                                                CType(Instance.ActiveMdiChild, frmDocument).handleGroupBar()
                                            End If

                                            If ServerCon.SessionDoc.Inboxes.localTool.activeTextMode Then
                                                SelectTool(toolType.PenTool)
                                            End If
                                            ' The message shows the group number and one less than
                                            ' the group's list size. It is shown only for live
                                            ' commands: as a balloon at the group button when
                                            ' participants may view the list, otherwise as a
                                            ' notify icon. The Exit Sub below also skips the
                                            ' catch-up block.
                                            Dim msg As String = String.Format(My.Resources.Resources.InWorkGroup, groupCmd.GroupListAL.IndexOf(gr) + 1, gr.userList.Count - 1)
                                            If (info.MyMID >= ServerCon.SessionX.MIDAtJoin) Then

                                                If groupCmd.ParticipantsCanViewList Then
                                                    msg += My.Resources.welleto.ViewGroup
                                                    btnGroupNum.RecalcSize()
                                                    barStatus.RecalcLayout()
                                                    ShowNotifyBalloon(msg, btnGroupNum)

                                                Else
                                                    ShowNotifyIcon(msg)
                                                End If
                                            End If
                                            Exit Sub
                                        End If
                                    Next
                                Next


                                'Not in a group
                                ExitGroupMode(False)

                                ' A participant found in no group leaves group mode, and the
                                ' active notebook's group bar is refreshed.
                                If TypeOf Instance.ActiveMdiChild Is frmDocument Then
                                    CType(Instance.ActiveMdiChild, frmDocument).handleGroupBar()
                                End If

                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in Work Group Mode handling." & Environment.NewLine)

                        End Try

                    Case NordeDorType.GroupPointerCircle

                        Try
                            ' A group pointer circle is drawn only for live messages, outside
                            ' replay, and on the active page. Its group number must equal this
                            ' notebook's GroupNumber or be 0, which matches any group.
                            If info.MyMID >= ServerCon.SessionX.MIDAtJoin Then
                                If (Not ServerCon.SessionDoc.Inboxes.localTool.activeReplay AndAlso CType(info.Data, GroupPointerCircle).myPNum = sessDoc.Inboxes.dScroll.activePage And (CType(info.Data, GroupPointerCircle).myGroupNum = ServerCon.SessionDoc.Inboxes.GroupNumber Or CType(info.Data, GroupPointerCircle).myGroupNum = 0)) Then
                                    sessDoc.Inboxes.InitGPCircle(CType(info.Data, GroupPointerCircle).myX, CType(info.Data, GroupPointerCircle).myY, CType(info.Data, GroupPointerCircle).ParentHeight, CType(info.Data, GroupPointerCircle).ParentWidth, CType(info.Data, GroupPointerCircle).DPI)
                                End If
                            End If
                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in GroupPointerCircle handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.GroupPanelManagement

                        Try


                            ' A lowerBound of 0 turns the panel limit off and sets both limits to
                            ' 1. Any other value turns it on with the given lower and upper
                            ' bounds. The active notebook then updates its tools and group bar.
                            If CType(p, GroupPanelManagement).lowerBound = 0 Then
                                ServerCon.SessionDoc.toLimit = False
                                ServerCon.SessionDoc.upperGroupLimit = 1
                                ServerCon.SessionDoc.lowerGroupLimit = 1
                            Else
                                ServerCon.SessionDoc.toLimit = True
                                ServerCon.SessionDoc.lowerGroupLimit = CType(p, GroupPanelManagement).lowerBound
                                ServerCon.SessionDoc.upperGroupLimit = CType(p, GroupPanelManagement).upperBound
                            End If

                            If TypeOf ActiveMdiChild Is frmDocument Then
                                CType(Instance.ActiveMdiChild, frmDocument).handlePageChangeInGroupModeTools()
                                CType(Instance.ActiveMdiChild, frmDocument).handleGroupBar()
                            End If

                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in GroupPanelManagement handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.SharedControl
                        'CHECK FOR FULL COMMUNICATIONS 
                        Try

                            ' VB evaluates And before Or. So the first branch means ClassUserType
                            ' is full communication, or ObjectUserType is full communication with
                            ' GroupType 0. Otherwise the second branch applies when GroupType
                            ' equals this session's group, except group 0 on a participant. Both
                            ' branches only switch text mode to the pen.
                            If ServerCon.SessionDoc.ClassUserType = CUserType.FullCommunication Or ServerCon.SessionDoc.ObjectUserType = ObjectUserType.FullCommunication And CType(p, SharedControl).GroupType = 0 Then
                                If ServerCon.SessionDoc.Inboxes.localTool.activeTextMode Then
                                    SelectTool(toolType.PenTool)
                                End If
                            ElseIf (CType(p, SharedControl).GroupType = ServerCon.SessionX.Group AndAlso Not (CType(p, SharedControl).GroupType = 0 And Not ServerCon.SessionDoc.Moderator)) Then
                                If ServerCon.SessionDoc.Inboxes.localTool.activeTextMode Then
                                    SelectTool(toolType.PenTool)
                                End If

                            End If


                        Catch ex As Exception
                            Log.WriteException(ex)
                            Log.WriteRaw("Error thrown in SharedControl handling." & Environment.NewLine)
                        End Try

                    Case NordeDorType.StartAudio
                        Try

                            ' When audio starts on a book that already has audio, the old audio is
                            ' cleared before object syncing starts under the new ID.
                            If ServerCon.SessionDoc.Inboxes.dScroll.Book.HasAudio And CType(p, StartAudio).Started = True Then 'turn off old audio
                                ServerCon.SessionDoc.Inboxes.ClearAudio()
                            End If

                            If CType(p, StartAudio).Started Then
                                sessDoc.Inboxes.StartSyncingObjects(CType(p, StartAudio).UniqueID)
                                Dim dur As String

                                ' Before catch-up, the audio start time is placed in the past by
                                ' subtracting the session duration minus the message's time into
                                ' the session. For example, a duration of 00:30:00 with 00:10:00
                                ' into the session puts the start 20 minutes before now.
                                If Not ServerCon.SessionX.bCaughtUp Then
                                    dur = ""
                                    ServerCon.SessionX.SessionGetDuration(dur)
                                    Dim intoSession As String = CType(p, StartAudio).intoSessionString
                                    Dim sessionDuration As TimeSpan = TimeSpan.Parse(dur)
                                    Dim intoSessionTS As TimeSpan = TimeSpan.Parse(CType(p, StartAudio).intoSessionString)
                                    Dim difference As TimeSpan = sessionDuration.Subtract(intoSessionTS)
                                    sessDoc.Inboxes.dScroll.audioStartTime = Date.Now.Subtract(difference)
                                End If


                                If ServerCon.SessionDoc.Moderator Then
                                    bStartAudio.Enabled = False
                                    bMuteAudio.Enabled = False
                                End If

                                ' A start navigation at audio position 0 is recorded on
                                ' m_lastPage, and Exit Select then goes on to the catch-up block.
                                ' While audio runs, the moderator's start and mute buttons are
                                ' disabled.
                                Dim startNav As New PageNav(Guid.NewGuid, sessDoc.Inboxes.dScroll.Book.GetPages(sessDoc.m_lastPage).UniqueID, 1)
                                startNav.syncAudioPosition = 0
                                sessDoc.Inboxes.dScroll.addObject(startNav, sessDoc.m_lastPage)
                                Exit Select
                            End If

                            If sessDoc.Moderator Then
                                bStartAudio.Enabled = True
                                bMuteAudio.Enabled = False
                            End If


                            ' On stop, the navigation records the stop time in seconds; for
                            ' example, 00:10:00 gives 600. useTheModeratorTime is set before the
                            ' navigation is added and object syncing ends. The catch-up block
                            ' clears useTheModeratorTime again.
                            Dim stopNav As New PageNav(Guid.NewGuid, sessDoc.Inboxes.dScroll.Book.GetPages(sessDoc.m_lastPage).UniqueID, 1)
                            stopNav.syncAudioPosition = TimeSpan.Parse(CType(p, StartAudio).intoSessionString).TotalSeconds
                            sessDoc.Inboxes.dScroll.useTheModeratorTime = True
                            sessDoc.Inboxes.dScroll.addObject(stopNav, sessDoc.m_lastPage)

                            sessDoc.Inboxes.StopSyncingObjects()

                        Catch ex As Exception
                            Log.WriteException(ex)
                        End Try

                    Case NordeDorType.ShowTimer

                        ' ShowTimer handling is delegated. The catch-up block calls the same
                        ' method for a timer stored during replay.
                        ProcessClassData_ShowTimer(info, p)

                End Select

                Try
                    ' Catch-up runs once, on the first message at or past MIDAtJoin while
                    ' bCaughtUp is False, and only if that message's case did not leave with Exit
                    ' Sub. It restores what replay suspended and applies the states stored during
                    ' history.
                    If info.MyMID >= ServerCon.SessionX.MIDAtJoin And (Not ServerCon.SessionX.bCaughtUp) Then
                        ServerCon.SessionX.bCaughtUp = True
                        If sessDoc IsNot Nothing Then
                            sessDoc.Inboxes.dScroll.useTheModeratorTime = False
                        End If


                        ' With the session document present, the film strip is rebuilt and the
                        ' chat control is forced to update and scrolled to its newest line.
                        If sessDoc IsNot Nothing Then
                            sessDoc.UpdateFilmStrip()

                            ServerCon.SessionDoc.ChatControl.ForceUpdate()
                            ServerCon.SessionDoc.ChatControl.ScrollToBottom()


                        End If

                        If ServerCon.SessionX.DClassUserTypeID = common.UserType.User Then
                            If TypeOf Instance.ActiveMdiChild Is frmDocument Then
                                Dim activeDoc As frmDocument = CType(ActiveMdiChild, frmDocument)
                                activeDoc.d_VerticalScroll.AppendBlankEnabled = True
                                ' AndAlso binds tighter than OrElse. So append-prepared is on when
                                ' the notebook is in session with prepared notes left
                                ' (PreparedNotesIndex not past their count), or when a moderator's
                                ' last panel has an animation.
                                activeDoc.d_VerticalScroll.AppendPreparedEnabled = activeDoc.Inboxes.dScroll.InSession AndAlso nbPreparedNotes IsNot Nothing AndAlso PreparedNotesIndex <= nbPreparedNotes.Count OrElse activeDoc.Moderator AndAlso LastPanelHasAnimation
                                activeDoc.d_VerticalScroll.NextAnimationEnabled = activeDoc.Moderator AndAlso LastPanelHasAnimation
                            End If

                        End If



                        StatusWindow.AllowUpdates = True
                        ' If a demonstration is still stored from history and the current user is
                        ' the moderator that started it, a Stop command is transmitted and the
                        ' running flag is cleared.
                        If ServerCon.DemoCommandAtJoin IsNot Nothing AndAlso ServerCon.User.strUserID = ServerCon.DemoCommandAtJoin.ModThatStarted Then
                            ServerCon.SessionDoc.transmitCmd(New DemoMode(CmdType.CmdStop))
                            ServerCon.SessionX.bDemonstrationRunning = False
                        End If

                        If ServerCon.SynchReceivedAtJoin Then
                            If ServerCon.SessionX.bAutoSync Then
                                Try
                                    ' A result of -1 from ReturnOffsetZero is raised as an
                                    ' exception and logged here, so the rest of catch-up
                                    ' continues. Otherwise the moderator synchronizes to that page
                                    ' plus its board offset and a participant to the page itself,
                                    ' as in live MBSync handling.
                                    Dim returnZero As Integer = ServerCon.SessionX.BoardConfig.ReturnOffsetZero()
                                    If returnZero = -1 Then
                                        Throw New Exception(Errors.getMessage(900090000))
                                    End If
                                    If sessDoc.Moderator Then

                                        Synchronize(returnZero + ServerCon.SessionX.MyBoard.SynchOffset)


                                    Else

                                        Synchronize(returnZero)


                                    End If

                                Catch ex As Exception
                                    Log.WriteException(ex)
                                End Try
                            Else
                                CheckSynched()
                            End If
                        End If

                        ' Participants apply the stored auto-sync with the same lock, on and off
                        ' mapping as the live case. Moderators skip it, and it is cleared further
                        ' below either way.
                        If ServerCon.AutoSyncAtJoin IsNot Nothing AndAlso Not sessDoc.Moderator Then
                            If ServerCon.AutoSyncAtJoin.Lock Then
                                MySynchState = SynchState.synchLocked
                            ElseIf ServerCon.AutoSyncAtJoin.ASync Then
                                MySynchState = SynchState.synchOn
                            Else
                                MySynchState = SynchState.synchOff
                            End If
                            'We only care about setting the Find window's Synch state here
                            If frmFind3.Instance IsNot Nothing Then
                                If ServerCon.AutoSyncAtJoin.Lock Then
                                    frmFind3.Instance.Synch = SynchState.synchLocked
                                ElseIf ServerCon.AutoSyncAtJoin.ASync Then
                                    frmFind3.Instance.Synch = SynchState.synchOn
                                Else
                                    frmFind3.Instance.Synch = SynchState.synchOff
                                End If
                            End If
                            SetSynchronization(ServerCon.AutoSyncAtJoin.ASync)

                        End If

                        If ServerCon.GroupCommandAtJoin IsNot Nothing Then
                            ServerCon.groupList = frmGroupControl.nodesToUsers(ServerCon.GroupCommandAtJoin.GroupListAL)

                            ' A remembered group command puts the moderator in group mode if any
                            ' group has at least one user.
                            Dim inGroupAtJoin As Boolean = False
                            For Each lst As List(Of String) In ServerCon.groupList
                                If lst.Count > 0 Then inGroupAtJoin = True
                            Next
                            ServerCon.inGroup = inGroupAtJoin
                            setGroupControl()
                            ServerCon.GroupCommandAtJoin = Nothing

                        End If

                        ' A stored pointer-off hides the pointer if its panel is the active page.
                        ' A stored pointer-on moves the pointer there when its panel is showing
                        ' and becomes the active pointer command in either case. The stored
                        ' pointer is then cleared.
                        If ServerCon.PointerAtJoin IsNot Nothing Then
                            If ServerCon.PointerAtJoin.theType = 1 Then
                                If sessDoc.Inboxes.dScroll.activePage = ServerCon.PointerAtJoin.Panel Then
                                    sessDoc.Inboxes.hidePointer()
                                End If
                            ElseIf ServerCon.PointerAtJoin.theType = 2 Then
                                If sessDoc.Inboxes.dScroll.activePage = ServerCon.PointerAtJoin.Panel Then
                                    sessDoc.Inboxes.movePointer(ServerCon.PointerAtJoin)
                                End If
                                sessDoc.Inboxes.ActivePointerCMD = ServerCon.PointerAtJoin
                            End If
                            ServerCon.PointerAtJoin = Nothing
                        End If

                        If ServerCon.ShowTimerAtJoin IsNot Nothing Then
                            If ServerCon.ShowTimerAtJoin.TimerEnabled Then
                                Dim result As String = String.Empty
                                ' The current session duration and the timer's recorded
                                ' SessionDuration are both split as h:m:s and subtracted part by
                                ' part. Parts may go negative, which the TimeSpan constructor
                                ' folds into one value. For example, 01:02:10 minus 00:58:50 gives
                                ' 1, -56, -40, which is 3 minutes 20 seconds.
                                Dim durationError As Integer = ServerCon.SessionX.SessionGetDuration(result)
                                Dim session() As String = result.Split(":"c)
                                Dim hour As Integer = System.Convert.ToInt32(session(0))
                                Dim min As Integer = System.Convert.ToInt32(session(1))
                                Dim sec As Integer = System.Convert.ToInt32(session(2))

                                Dim sessionDuration As String = ServerCon.ShowTimerAtJoin.SessionDuration
                                Dim sessionDurationSplit() As String = sessionDuration.Split(":"c)
                                Dim startHour As Integer = System.Convert.ToInt32(sessionDurationSplit(0))
                                Dim startMin As Integer = System.Convert.ToInt32(sessionDurationSplit(1))
                                Dim startSec As Integer = System.Convert.ToInt32(sessionDurationSplit(2))


                                hour = hour - startHour
                                min = min - startMin
                                sec = sec - startSec

                                ' The running timer is restored whenever the elapsed time is not
                                ' negative in hours.
                                If hour >= 0 Then
                                    Dim elapsed As TimeSpan = New TimeSpan(hour, min, sec)
                                    Dim timerLength As TimeSpan = New TimeSpan(0, ServerCon.ShowTimerAtJoin.Minutes, ServerCon.ShowTimerAtJoin.Seconds)
                                    ' The remaining time is the timer length minus the elapsed
                                    ' time. A 10:00 timer with 5:30 elapsed leaves 4:30, so
                                    ' Minutes 4 and Seconds 30 are written back before the timer
                                    ' is shown. A timer that has already run out is not shown.
                                    Dim remaining As TimeSpan = timerLength.Subtract(elapsed)
                                    If remaining.Ticks > 0 Then
                                        ServerCon.ShowTimerAtJoin.Minutes = remaining.Minutes
                                        ServerCon.ShowTimerAtJoin.Seconds = remaining.Seconds
                                        ProcessClassData_ShowTimer(info, ServerCon.ShowTimerAtJoin)
                                    End If
                                End If
                            ElseIf Not ServerCon.ShowTimerAtJoin.TimerEnabled And ServerCon.ShowTimerAtJoin.TimerVisible Then
                                ' A stopped but visible timer is shown again exactly as it was
                                ' stored.
                                ProcessClassData_ShowTimer(info, ServerCon.ShowTimerAtJoin)
                            End If
                        End If

                        ' The stored auto-sync is cleared here for every role. The group and
                        ' pointer values are cleared inside their own blocks above.
                        ServerCon.AutoSyncAtJoin = Nothing

                        If sessDoc IsNot Nothing Then
                            sessDoc.Inboxes.dScroll.refresh()

                        End If

                        ' A pending forced save is carried out only now, once the notebook has
                        ' caught up and been refreshed.
                        If forceSavePending Then
                            ForceSaveAction()
                        End If


                    End If
                Catch ex As Exception
                    ' Failures anywhere in catch-up are logged under the LateJoin marker.
                    ' bCaughtUp was already set, so the block does not run again.
                    Log.WriteException(ex)
                    Log.WriteRaw("Error thrown in LateJoin handling." & Environment.NewLine)

                End Try

            Catch ex As Exception
                Log.WriteException(ex)
                Log.WriteRaw("Error thrown in NordeDorObject handling." & Environment.NewLine)

            End Try

        Catch ex As Exception
            Log.WriteException(ex)
            Log.WriteRaw("Error thrown in ProcessClassData handling." & Environment.NewLine)

        End Try

    End Sub

#End Region

End Class

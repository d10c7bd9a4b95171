' Shows a full-screen second window that mirrors the active document's current page on another
' monitor, scaled into a letterboxed 1024x768 canvas. The constructor copies pen and tool settings
' from the document in use. Load records that document's title and hooks MDI colour changes and
' the inbox poll events. Drawing, commands and background changes made here are forwarded to the
' document, which draws and transmits them; the document is found by title for most events, but by
' the active MDI child for background changes. redraw pulls the document's current page back in. A
' timer and the move/resize handlers close the window when only one screen remains, and closing
' unhooks the handlers and can move the main window to a chosen screen.
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports DevComponents.DotNetBar
Public Class frmProjectorMode
   ''' <summary>
   ''' When True, closing puts the main window back on screen 0 or 1 and maximizes it there.
   ''' </summary>
   Public Shared returnNordeDor As Boolean = False
   ''' <summary>
   ''' Set in Load and cleared in Closing, so it is Nothing before the form loads and after it
   ''' closes.
   ''' </summary>
   Private Shared m_Instance As frmProjectorMode
   ''' <summary>
   ''' True pins the window to Screen.AllScreens(0), False to Screen.AllScreens(1); read by Resize,
   ''' LocationChanged and moveMe.
   ''' </summary>
   Public Shared bPrimary As Boolean
   ''' <summary>
   ''' Title of the document this window mirrors. Load fills it from the active MDI child if it is
   ''' still Nothing, and redraw overwrites it when the title lookup fails but the active child is a
   ''' frmDocument.
   ''' </summary>
   Public theActiveDocument As String
   ''' <summary>
   ''' Used only when returnNordeDor is set: True returns the main window to screen 0, False to
   ''' screen 1; with a single screen it goes to screen 0 either way.
   ''' </summary>
   Public Shared bReturnScreen As Boolean

#Region "Constructor"

   Public Sub New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      SetAutoScaleDimensions()
      ' The inbox is created with the ProjectorMode box type, which Closing and MDIColorChanged
      ' compare against WPFInbox.ActiveInboxOwner.
      Me.Inboxes = New ElviLio.Controls.WPFInbox(ElviLio.Controls.BaseBox.BoxType.ProjectorMode, False)
      Me.wpfHost.Child = Me.Inboxes

      ' Temporary size only; the Resize handler replaces it with the letterboxed 4:3 size.
      Me.wpfHost.Size = Me.Size
      Me.Controls.Add(wpfHost)
      Me.wpfHost.BringToFront()

      ' Source of the tool settings: the active MDI document first, then the live session
      ' document, and otherwise this window's own inbox, which leaves its defaults unchanged.
      Dim padown As WPFInbox
      'nasty
      If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
         'This mildly insane code is needed to reset the live session if need be
         padown = DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes
      ElseIf Not ServerCon.SessionDoc Is Nothing Then
         padown = ServerCon.SessionDoc.Inboxes
      Else
         padown = Me.Inboxes
      End If

      ' Copying highlight colour, thicknesses, drawing colour, user types and current tool makes
      ' the pen here behave like the one already in use.
      Me.Inboxes.localTool.HighlightColor = padown.localTool.HighlightColor
      Me.Inboxes.localTool.PixelThickness = padown.localTool.PixelThickness
      Me.Inboxes.localTool.PixelHighLighterThickness = padown.localTool.PixelHighLighterThickness
      Me.Inboxes.localTool.drawingColor = padown.localTool.drawingColor
      Me.Inboxes.userType = padown.userType
      Me.Inboxes.DClassUserType = padown.DClassUserType
      Me.Inboxes.eraserUserType = padown.eraserUserType
      Me.Inboxes.localTool.currentTool = padown.localTool.currentTool
   End Sub

   Private Sub SetAutoScaleDimensions()
      ' Can't mess with high DPI during runtime
   End Sub

#End Region

#Region "Properties"
   'Needed so we always know if a projector mode window is open!
   Friend Shared ReadOnly Property Instance() As frmProjectorMode
      Get
         ' Returns Nothing whenever no projector window is loaded.
         Return m_Instance
      End Get
   End Property

#End Region

#Region "Controls"

#Region "Form"

#Region "Form Methods"

   ''' <summary>
   ''' Pins the window to the chosen screen, then fits a 4:3 host into it. Example, 1920x1080: 1440
   ''' is not less than 1080, so height limits; zoom = 1080/768 = 1.40625, host 1440x1080, Left =
   ''' (1920-1440)/2 = 240, Inboxes.Zoom = 140.625. Example, 1280x1024: 960 &lt; 1024, so width
   ''' limits; zoom 1.25, host 1280x960, Top = 32, Inboxes.Zoom = 125.
   ''' </summary>
   Private Sub frmProjectorMode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      Try
         ' With one screen or fewer the window closes instead, since index 1 would not exist.
         If Screen.AllScreens.Length <= 1 Then
            CloseMe()
            Exit Sub
         End If
         If bPrimary Then
            Me.Location = Screen.AllScreens(0).WorkingArea.Location
            Me.Size = Screen.AllScreens(0).WorkingArea.Size
         Else
            Me.Location = Screen.AllScreens(1).WorkingArea.Location
            Me.Size = Screen.AllScreens(1).WorkingArea.Size
         End If
         ' Scaling is skipped when either client dimension is zero, which would otherwise give a
         ' zero zoom.
         If Not (Me.ClientSize.Width = 0) And Not (Me.ClientSize.Height = 0) Then
            ' Width * 0.75 below the height means the window is taller than 4:3, so width sets the
            ' scale and the host is centred vertically.
            If (Me.ClientSize.Width * 0.75 < Me.ClientSize.Height) Then
               Dim newZoom As Double = Me.ClientSize.Width / 1024
               Me.wpfHost.Width = (1024 * newZoom)
               Me.wpfHost.Height = (768 * newZoom)
               Me.wpfHost.Left = 0
               Me.wpfHost.Top = (Me.ClientSize.Height - Me.wpfHost.Height) / 2
               If Not Me.Inboxes Is Nothing Then
                  ' Zoom is a percentage: the same scale factor times 100.
                  Me.Inboxes.Zoom = (((Me.ClientSize.Width / 1024 * 100)))
               End If
            Else
               Dim newZoom As Double = Me.ClientSize.Height / 768
               Me.wpfHost.Width = (1024 * newZoom)
               Me.wpfHost.Height = (768 * newZoom)
               Me.wpfHost.Left = (Me.ClientSize.Width - Me.wpfHost.Width) / 2
               Me.wpfHost.Top = 0
               If Not Me.Inboxes Is Nothing Then
                  Me.Inboxes.Zoom = (((Me.ClientSize.Height / 768 * 100)))
               End If
            End If
         End If
         ' The page is re-pulled from the document after every resize.
         redraw()
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   Private Sub frmProjectorMode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      ' Instance must be set first so other code sees an open projector window from here on.
      m_Instance = Me

      ' redraw runs while theActiveDocument may still be Nothing; its fallback branch then records
      ' the active child's title, so the check below does nothing in that case.
      redraw()

      ' Documents are found later by this title through mdiNORDEDOR.Document, and a lookup that
      ' fails makes most events do nothing.
      If theActiveDocument Is Nothing AndAlso Not mdiNORDEDOR.Instance.ActiveMdiChild Is Nothing Then theActiveDocument = mdiNORDEDOR.Instance.ActiveMdiChild.Text

      'make sure the projector mode inbox updates
      AddHandler mdiNORDEDOR.Instance.ColorChanged, AddressOf MDIColorChanged
      ' Each handler added here is removed in Closing with an equal delegate (same method and
      ' target), so the pairs must change together.
      AddHandler Inboxes.LaunchPollRequested, New WPFInbox.LaunchPollDelegate(AddressOf InboxEmbeddedPoll_Launch)
      AddHandler Inboxes.EditPollRequested, AddressOf InboxEmbeddedPoll_Edit
      ' Starts polling the screen count so unplugging a monitor closes the window.
      tmrScreens.Start()
   End Sub

   Private Sub frmProjectorMode_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing
      ' If an earlier handler cancelled the close, nothing is torn down and the window stays fully
      ' wired.
      If e.Cancel Then Exit Sub
      Try
         tmrScreens.Stop()
         Dim mine As mdiNORDEDOR = mdiNORDEDOR.Instance

         ' Releases inbox input ownership only if this window holds it.
         If WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then WPFInbox.ResetActiveInboxOwner()
         ' A failure while moving the main window is logged and does not stop the handler removal
         ' below.
         Try
            If returnNordeDor Then
               Dim dykscreen As Integer = 0
               ' The main window is made Normal first so it can be moved, then maximized on the
               ' target screen.
               mine.WindowState = FormWindowState.Normal
               If bReturnScreen Or Screen.AllScreens.Length = 1 Then
                  mine.Location = Screen.AllScreens(0).WorkingArea.Location
                  dykscreen = 0
               Else
                  mine.Location = Screen.AllScreens(1).WorkingArea.Location
                  dykscreen = 1
               End If
               mine.WindowState = FormWindowState.Maximized
            End If
         Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
         End Try
         Try
            Me.Owner = Nothing
         Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
         End Try
         ' Clearing the instance lets other code see that no projector window is open.
         m_Instance = Nothing
         RemoveHandler mdiNORDEDOR.Instance.ColorChanged, AddressOf MDIColorChanged
         RemoveHandler Inboxes.LaunchPollRequested, New WPFInbox.LaunchPollDelegate(AddressOf InboxEmbeddedPoll_Launch)
         RemoveHandler Inboxes.EditPollRequested, AddressOf InboxEmbeddedPoll_Edit
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Keeps the window on the chosen screen when it is moved; unlike Resize it does not rescale or
   ''' redraw.
   ''' </summary>
   Private Sub frmProjectorMode_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
      Try
         If Screen.AllScreens.Length <= 1 Then
            CloseMe()
            Exit Sub
         End If
         If bPrimary Then
            Me.Location = Screen.AllScreens(0).WorkingArea.Location
            Me.Size = Screen.AllScreens(0).WorkingArea.Size
         Else
            Me.Location = Screen.AllScreens(1).WorkingArea.Location
            Me.Size = Screen.AllScreens(1).WorkingArea.Size
         End If
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

#End Region

#End Region

#Region "Inboxes"

   ''' <summary>
   ''' Keeps the mirrored document's animation timeline current; redraw detaches this handler while
   ''' it swaps pages.
   ''' </summary>
   Private Sub Inboxes_AnimationListChanged() Handles Inboxes.AnimationListChanged
      Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
      If Not active Is Nothing Then active.UpdateAnimationTimeline()
   End Sub

   ''' <summary>
   ''' Objects created here are applied to the mirrored document and transmitted from it; if the
   ''' title lookup fails, the object goes nowhere.
   ''' </summary>
   Private Sub Inboxes_NewObject(ByVal o As ElviLio.NordeDorObject, ByVal pNum As Integer) Handles Inboxes.NewObject
      Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
      Try
         Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
         If Not active Is Nothing Then
            'pNum is not needed here: the current page of the active document is used instead.
            Dim myFPNum As Integer = active.Inboxes.dScroll.activePage
            ' Pages are pasted into the active panel, an EditObject carrying a saved animation
            ' list triggers a full refresh instead of a single draw, and everything else is drawn
            ' directly.
            If TypeOf o Is Controls.Page Then
               active.Inboxes.dScroll.PastePageToActivePanel(o)
            ElseIf ((o.MyType = NordeDorType.EditObject)) AndAlso Not (DirectCast(o, ElviLio.Graphics.EditObj).SavedAnimationListForUndo Is Nothing) Then
               active.Inboxes.dScroll.refresh()
            Else
               active.Inboxes.DrawObject(o)
            End If
            active.transmitObj(o, myFPNum)

            ' For a moderator in session, importing a Page advances all animations on the
            ' previously imported panel when it is a different page, then remembers this one.
            If ((o.MyType = NordeDorType.Page) AndAlso _
                            (active.Inboxes.dScroll.InSession) AndAlso (active.Moderator)) Then
               Dim pg As ElviLio.Controls.Page = o
               If Not MyMDI.LastPanelImported Is Nothing AndAlso Not MyMDI.LastPanelImported.UniqueID = pg.UniqueID Then
                  active.AdvanceAllAnimations(MyMDI.LastPanelImported)
               End If
               MyMDI.LastPanelImported = o
            End If
         End If
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Batch counterpart of NewObject without page or animation handling; an exception here is not
   ''' caught.
   ''' </summary>
   Private Sub Inboxes_NewObjects(ByVal arrList As System.Collections.Generic.List(Of ElviLio.Graphics.GraphicsObject), ByVal pNum As Integer) Handles Inboxes.NewObjects
      Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
      Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
      If Not active Is Nothing Then
         'pNum is not needed here: the current page of the active document is used instead, just like in NewObject.
         Dim myFPNum As Integer = active.Inboxes.dScroll.activePage
         active.Inboxes.DrawObject(arrList)
         active.transmitObjs(arrList, myFPNum)
      End If
   End Sub

   ''' <summary>
   ''' Refreshes the mirrored document's inbox, not this one.
   ''' </summary>
   Private Sub Inboxes_cmRefreshClicked() Handles Inboxes.cmRefreshClicked
      Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
      Try
         Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
         If Not active Is Nothing Then active.Inboxes.CauseRefresh()
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   Private Sub Inboxes_NewCommand(ByVal cmd As ElviLio.Commands.CommandsObject) Handles Inboxes.NewCommand
      ' Group pointer circles are drawn on both the document and this window; pointer commands
      ' only go to the document.
      If TypeOf cmd Is ElviLio.Commands.GroupPointerCircle Then
         Dim s As ElviLio.Commands.GroupPointerCircle = cmd
         Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
         Try
            Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
            If Not active Is Nothing Then
               Dim myFPNum As Integer = active.Inboxes.dScroll.activePage
               ' The command is stamped with the document's active page before it is drawn and
               ' transmitted.
               s.myPNum = myFPNum
               'These lines should solve the group pointer problem
               active.Inboxes.InitGPCircle(s.myX, s.myY, s.ParentHeight, s.ParentWidth, s.DPI)
               active.transmitCmd(s)
            End If
         Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
         End Try

         ' Instance is this window once it has loaded, so the circle also appears in the projector
         ' view; this runs even if the document lookup failed.
         Instance.Inboxes.InitGPCircle(DirectCast(cmd, ElviLio.Commands.GroupPointerCircle).myX, DirectCast(cmd, ElviLio.Commands.GroupPointerCircle).myY, DirectCast(cmd, ElviLio.Commands.GroupPointerCircle).ParentHeight, DirectCast(cmd, ElviLio.Commands.GroupPointerCircle).ParentWidth, DirectCast(cmd, ElviLio.Commands.GroupPointerCircle).DPI)

      ElseIf cmd.MyType = ElviLio.NordeDorType.Pointer Then
         Try
            ' If the lookup returns Nothing, the next line throws and the catch logs it, so the
            ' pointer is not transmitted.
            Dim active As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
            DirectCast(cmd, ElviLio.Commands.Pointer).Panel = active.Inboxes.dScroll.activePage
            If mdiNORDEDOR.Instance.isProjectorMode Then
               ' theType 2 moves the pointer and any other value hides it; both only when the main
               ' window reports projector mode.
               If DirectCast(cmd, ElviLio.Commands.Pointer).theType = 2 Then
                  'full moves
                  active.Inboxes.movePointer(cmd)
               Else
                  'partial moves
                  active.Inboxes.hidePointer()
               End If
            End If
            active.transmitCmd(cmd)
         Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Uses the active MDI child rather than theActiveDocument. It marks the page and book modified,
   ''' sends a BackSet with this window's current background, and refreshes both views.
   ''' </summary>
   Private Sub Inboxes_BackgroundChanged() Handles Inboxes.InboxBackgroundChanged
      Try
         If Not mdiNORDEDOR.Instance Is Nothing AndAlso Not mdiNORDEDOR.Instance.ActiveMdiChild Is Nothing Then
            ' Implicit conversion: if the active child is not a frmDocument this throws and is
            ' logged.
            Dim mydoc As frmDocument = mdiNORDEDOR.Instance.ActiveMdiChild
            mydoc.CurrentPage.IsDirty = True
            mydoc.Inboxes.dScroll.Book.isModified = True
            mydoc.transmitCmd(New ElviLio.Commands.BackSet(DirectCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.activePage, Me.Inboxes.dScroll.CurrentPage.Background))
            mydoc.Inboxes.dScroll.refresh()
            redraw()
         End If
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub
   ''' <summary>
   ''' Modal dialog owned by this window; the redraw afterwards picks up the new background from the
   ''' document.
   ''' </summary>
   Private Sub Inboxes_RequestInsertBackground() Handles Inboxes.RequestInsertBackground
      Dim frm As frmBackground = New frmBackground()
      frm.Owner = Me
      frm.ShowDialog()
      frm.Dispose()
      redraw()
   End Sub

   ''' <summary>
   ''' Public entry to the same screen pinning used by the move and resize handlers.
   ''' </summary>
   Public Sub moveMe()
      Try
         If Screen.AllScreens.Length <= 1 Then
            CloseMe()
            Exit Sub
         End If
         If bPrimary Then
            Me.Location = Screen.AllScreens(0).WorkingArea.Location
            Me.Size = Screen.AllScreens(0).WorkingArea.Size
         Else
            Me.Location = Screen.AllScreens(1).WorkingArea.Location
            Me.Size = Screen.AllScreens(1).WorkingArea.Size
         End If
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Replaces the single page shown here with the mirrored document's current page and redraws it
   ''' at the document's page number.
   ''' </summary>
   Public Sub redraw()
      Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
      Dim ad As frmDocument = mdiNORDEDOR.Document(theActiveDocument)
      If Not Me.Inboxes Is Nothing Then
         ' Detached so the page swap does not fire AnimationListChanged; Finally reattaches it
         ' even after an error.
         RemoveHandler Me.Inboxes.AnimationListChanged, AddressOf Inboxes_AnimationListChanged
         Try
            Dim page As Controls.Page = Nothing
            ' Page number 1 is used for the blank fallback page.
            Dim i As Integer = 1
            If Not ad Is Nothing Then
               page = ad.Inboxes.dScroll.CurrentPage
               i = ad.Inboxes.dScroll.activePage
               Me.Inboxes.dScroll.InSession = ad.Inboxes.dScroll.InSession
            ElseIf TypeOf MyMDI.ActiveMdiChild Is frmDocument Then
               ad = MyMDI.ActiveMdiChild
               theActiveDocument = ad.Text
               page = ad.Inboxes.dScroll.CurrentPage
               i = ad.Inboxes.dScroll.activePage
               Me.Inboxes.dScroll.InSession = ad.Inboxes.dScroll.InSession
            Else
               ' With no document at all, a fresh blank page is shown out of session.
               page = New ElviLio.Controls.Page()
               page.setVersion()
               Me.Inboxes.dScroll.InSession = False
            End If
            If Not page Is Nothing Then
               ' Removing the current page before adding the new one leaves the book with the new
               ' page in its place.
               Me.Inboxes.dScroll.Book.NBData.Remove(Me.Inboxes.dScroll.CurrentPage)
               Me.Inboxes.dScroll.Book.NBData.Add(page)
               Me.Inboxes.dScroll.redrawbox(i)
            Else
               NordeDor.Common.Log.WriteError("Page was nothing when drawing ProjectorMode")
            End If
         Catch ex As Exception
            NordeDor.Common.Log.WriteException(ex)
         Finally
            AddHandler Me.Inboxes.AnimationListChanged, AddressOf Inboxes_AnimationListChanged
         End Try
      End If
   End Sub

   ''' <summary>
   ''' The timer is stopped first so a later tick cannot call Close again.
   ''' </summary>
   Public Sub CloseMe()
      tmrScreens.Stop()
      Me.Close()
   End Sub

   ''' <summary>
   ''' New MDI colours become the drawing colour; with the highlighter active and this window owning
   ''' input, the inbox also takes focus.
   ''' </summary>
   Private Sub MDIColorChanged(ByVal theColor As System.Drawing.Color)
      If Inboxes.localTool.currentTool = toolType.HighlighterTool And WPFInbox.ActiveInboxOwner = BaseBox.BoxType.ProjectorMode Then
         Inboxes.Focus()
      End If
      Inboxes.localTool.drawingColor = theColor
   End Sub

   Private Sub tmrScreens_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScreens.Tick
      ' Closes only at exactly one screen; Resize, LocationChanged and moveMe close at one or
      ' fewer.
      If Screen.AllScreens.Length = 1 Then
         Me.CloseMe()
      End If
   End Sub

   Private Sub Inboxes_RichTextBox_GotFocus() Handles Inboxes.RichTextBox_GotFocus
      ' Sends keyboard focus in the main window to its ribbon.
      If Not mdiNORDEDOR.Instance Is Nothing Then mdiNORDEDOR.Instance.ActiveControl = mdiNORDEDOR.Instance.RibbonControl1
   End Sub
   Private Sub SetTextBarVis(ByVal one As Boolean, ByVal two As Boolean) Handles Inboxes.SetTextBarVisible
      mdiNORDEDOR.Instance.Enable_Textbar(one, two)
   End Sub

   Private Sub Inboxes_RichTextFontChanged(ByVal ftFamily As String, ByVal c As System.Drawing.Color, ByVal isBold As Boolean, ByVal isItalic As Boolean, ByVal isUnderline As Boolean, ByVal ftSize As Single, ByVal jStyle As Integer, ByVal bulletStyle As Integer, ByVal lineNumbering As Integer) Handles Inboxes.RichTextFontChanged
      mdiNORDEDOR.Instance.UpdateTextEditingButtons(ftFamily, c, isBold, isItalic, isUnderline, ftSize, jStyle, bulletStyle, lineNumbering)
   End Sub

   ''' <summary>
   ''' Maps ribbon button names to formatting on the focused rich text box; unknown names do
   ''' nothing.
   ''' </summary>
   Public Sub ExecuteCommand(ByVal command As String)
      Try

         Dim MyMDI As mdiNORDEDOR = mdiNORDEDOR.Instance
         'include the active text box if need be
         Dim st As ElviLio.Controls.NordeDorRichTextBox = Nothing
         ' Formatting applies only while the text box actually has focus; otherwise st stays
         ' Nothing and most cases do nothing.
         If Not Inboxes.activeRichTextBox Is Nothing AndAlso Inboxes.activeRichTextBox.IsFocused Then st = Inboxes.activeRichTextBox
         Select Case command
            Case "bLeftJustify"
               If Not st Is Nothing Then
                  st.SelectionAlignment = System.Windows.HorizontalAlignment.Left
               End If
            Case "bRightJustify"
               If Not st Is Nothing Then
                  st.SelectionAlignment = System.Windows.HorizontalAlignment.Right
               End If
            Case "bCenterJustify"
               If Not st Is Nothing Then
                  st.SelectionAlignment = System.Windows.HorizontalAlignment.Center
               End If
            Case "bBold"
               If Not st Is Nothing Then
                  st.SetBold()
               End If
            Case "bItalic"
               If Not st Is Nothing Then
                  st.SetItalic()
               End If
            Case "bUnderline"
               If Not st Is Nothing Then
                  st.SetUnderline()
               End If
            Case "bFontSize"
               If Not st Is Nothing Then
                  ' Font size and face come from the main window's ribbon combo boxes and are
                  ' applied only when an item is selected and its text is not empty.
                  If Not MyMDI.bFontSize.SelectedItem Is Nothing Then
                     If MyMDI.bFontSize.SelectedItem.ToString <> String.Empty Then
                        st.SetFontSize(MyMDI.bFontSize.SelectedItem.ToString, True)
                     End If
                  End If
               End If
            Case "bFontFamily"
               If Not st Is Nothing Then
                  If Not MyMDI.bFontFamily.SelectedItem Is Nothing Then
                     If MyMDI.bFontFamily.SelectedItem.ToString <> String.Empty Then
                        st.SetFontFace(MyMDI.bFontFamily.SelectedItem.ToString())
                     End If
                  End If
               End If
            Case "bNumberedList"
               If Not st Is Nothing Then
                  st.SetBullets(2)
                  st.FindSelectionFontDetails()
               End If
            Case "bStdBullet"
               If Not st Is Nothing Then
                  st.SetBullets(1)
                  st.FindSelectionFontDetails()
               End If
            Case "bOutdent"
               If Not st Is Nothing Then
                  st.Outdent()
               End If
            Case "bIndent"
               If Not st Is Nothing Then
                  st.Indent()
               End If
            Case "bLine1"
               ' The three spacing buttons are kept mutually exclusive, and their checks update
               ' even when no text box is focused; they pass 0, 1 or 2 to SetLineSpacing.
               mdiNORDEDOR.Instance.bLine1.Checked = True
               mdiNORDEDOR.Instance.bLine15.Checked = False
               mdiNORDEDOR.Instance.bLine2.Checked = False
               If Not st Is Nothing Then
                  st.SetLineSpacing(0)
               End If
            Case "bLine15"
               mdiNORDEDOR.Instance.bLine1.Checked = False
               mdiNORDEDOR.Instance.bLine15.Checked = True
               mdiNORDEDOR.Instance.bLine2.Checked = False
               If Not st Is Nothing Then
                  st.SetLineSpacing(1)
               End If
            Case "bLine2"
               mdiNORDEDOR.Instance.bLine1.Checked = False
               mdiNORDEDOR.Instance.bLine15.Checked = False
               mdiNORDEDOR.Instance.bLine2.Checked = True
               If Not st Is Nothing Then
                  st.SetLineSpacing(2)
               End If
         End Select
      Catch ex As Exception
         NordeDor.Common.Log.WriteException(ex)
      End Try
   End Sub

   Private Sub SetEmbeddedPollBarVisible(ByVal showBar As Boolean, ByVal color As System.Drawing.Color, ByVal fontSize As Integer) Handles Inboxes.SetEmbeddedPollBarVisible
      mdiNORDEDOR.Instance.Enable_EmbeddedPollbar(showBar, color, fontSize)
   End Sub
   ''' <summary>
   ''' cancelled is only ever set to True, never reset, so the caller's starting value matters.
   ''' </summary>
   Private Sub InboxEmbeddedPoll_Edit(ByRef d As ElviLio.DPoll, ByRef cancelled As Boolean)
      Dim ed As frmInsertPoll = New frmInsertPoll()
      ed.EmbeddedPoll_Edit(d)
      If ed.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
         cancelled = True
      Else
         ' d is replaced with the dialog's Poll unless the dialog was cancelled.
         d = ed.Poll
      End If
      ed.Dispose()
   End Sub
   'know that people who aren't moderators can create polls!
   Private Sub InboxEmbeddedPoll_Launch(ByVal poll As ElviLio.DPoll)
      ' An open polling window blocks a new poll: the user is warned, the window is restored if
      ' minimized, and nothing is sent.
      If frmPolling.Instance IsNot Nothing Then
         System.Windows.Forms.MessageBox.Show(My.Resources.welleto.PollParticipantsWarning, My.Resources.welleto.PollParticipants, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
         If frmPolling.Instance.WindowState = FormWindowState.Minimized Then
            frmPolling.Instance.WindowState = FormWindowState.Normal
         End If
         Exit Sub
      End If
      ' Only the moderator of the live session launches polls; anyone else gets no response.
      If Not ServerCon.SessionDoc Is Nothing AndAlso ServerCon.SessionDoc.Moderator Then
         If frmPolling.Instance Is Nothing Then
            ' The new polling window is owned by this form, hides its start-over button and sends
            ' the poll at once.
            Dim x As frmPolling = New frmPolling
            x.btnStartOver.Visible = False
            x.Owner = Me
            x.SendPoll(poll)
         Else
            If frmPolling.Instance.WindowState = FormWindowState.Minimized Then
               frmPolling.Instance.WindowState = FormWindowState.Normal
            End If
            frmPolling.Instance.Activate()
            frmPolling.Instance.SendPoll(poll)
         End If
      End If
   End Sub

#End Region

   Private Sub Inboxes_RequestExitPreviewAnimation() Handles Inboxes.RequestExitPreviewAnimation
      ' Exiting preview is handled entirely by the main window.
      mdiNORDEDOR.Instance.UpdatePreviewAnimation()
   End Sub

#End Region
End Class

Option Strict On

Imports System.ComponentModel
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.Client
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports NordeDor.ElviLio.Controls.PowerPoint.Animations
Imports NordeDor.Common
Imports NordeDor.Interop

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form


#Region " Class Data "

#End Region

#Region "Component Loading/Unloading and closing"

    ''' <summary>
    ''' Helper method that transmits the page change command to the .dform file & to the students.
    ''' </summary>
    ''' <param name="currentPage">The current page.</param>
    ''' <param name="totalPages">The total number of pages.</param>
    Private Sub Inboxes_PageChanged(ByVal currentPage As Integer, ByVal totalPages As Integer)

        ' INMC-744 log when page is changed because synch should translate into a page change.
        Log.WriteFormatted("Inboxes Changed Page", $"Currently on page {currentPage} of {totalPages}")

        Dim mainForm = mdiNORDEDOR.Instance

        ' The main form's menus, margins and ribbon are shared by all documents, so only the
        ' active document may update them. The pointer, synch, scroll and group steps below run
        ' for every document.
        If mainForm.ActiveMdiChild Is Me Then

            ' Set the page number slideshow for other components to use
            strPage = currentPage.ToString & "/" & totalPages.ToString

            ' Update the private notes show fresh page margins
            If Inboxes.dScroll.Book.GetPages(currentPage).margin Is Nothing Then
                ' A page without its own margin gets a fresh Margin on the private notes
                ' background, so the previous page's margin is never left showing.
                mainForm.StudentMargin.dScroll.Margin = New Margin(mainForm.StudentMargin.dScroll.PrivateNotesBG)

            Else
                mainForm.StudentMargin.dScroll.Margin = Inboxes.dScroll.Book.GetPages(currentPage).margin
            End If
            mainForm.ExpandableNordeDorControls1.ScrollPrivateNotesToTop()

            'IF we are on first or last page, hide the arrows
            SetNavButtonEnabledState(currentPage, totalPages)

            'disable ability to insert if the page is not displayed in edit mode
            Dim canEdit = Inboxes.canInsert
            ' disable the menu item when the "Insert" menu is pulled down
            mainForm.mnuInsertLink.Enabled = canEdit
            mainForm.mnuInsertImage.Enabled = canEdit
            mainForm.bPalette.Enabled = canEdit
            mainForm.mnuInsertScreenGrab.Enabled = canEdit
            ' Backgrounds can never be inserted during replay or on a page that cannot be edited.
            ' Otherwise they are allowed outside a session, and inside one only for the moderator.
            mainForm.mnuInsertBackground.Enabled = Not mainForm.InReplay AndAlso canEdit AndAlso (Not Inboxes.dScroll.InSession Or Moderator)
            ' INMC-1779 enable insert embedded poll
            mainForm.btnInsertEmbeddedPoll.Enabled = Not mainForm.InReplay AndAlso canEdit AndAlso Not Inboxes.dScroll.InSession

            ' Pageno changed, so update the ribbon to reflect current page and other stuff
            mainForm.pageChangedHandler(Me, strPage)

            ' Are we in the text editing mode? if we are, then we need to refocus the inboxes
            If ChatControl.TextInputHasFocus = False Then
                ResumeTextModes()
                RefocusInboxes()
            End If

            If mainForm.isProjectorMode Then
                frmProjectorMode.Instance.redraw()
            End If

            ' The filmstrip may not exist yet, so it is only moved when present.
            If MyFilmStrip IsNot Nothing Then
                MyFilmStrip.SetCurrentPanel(Inboxes.dScroll.activePage)
            End If

        End If


        'Refresh the Pointer View Menu 

        If Inboxes.ActivePointerCMD IsNot Nothing Then
            ' A pointer panel of 0 is never re-shown. Otherwise the pointer is moved back only
            ' when its panel is the page just reached.
            If Not Inboxes.ActivePointerCMD.Panel = 0 And currentPage = Inboxes.ActivePointerCMD.Panel Then
                Inboxes.movePointer(Inboxes.ActivePointerCMD)
            End If
        End If

        'Changing pages should also stop pausing.
        If Moderator Then
            ' During a replay the moderator neither records navigations nor sends a synch command.
            ' Otherwise a synch command is sent on every page change, and the navigation is
            ' recorded first only while objects are being synced.
            If Not Inboxes.localTool.activeReplay Then
                If Inboxes.dScroll.currentlySyncingObjects Then
                    Inboxes.dScroll.addPageNavigations(False, m_lastPage, currentPage, 0)
                End If
                TransmitSynchCmd(False)
            End If
        Else
            ' Students only re-check synch state for the document that is the active MDI child.
            If mainForm.ActiveMdiChild Is Me Then
                mainForm.CheckSynched()
            End If
        End If

        ' Page size is the 1024 x 768 base scaled by the zoom percentage. For example, Zoom 150
        ' gives 1536 x 1152 and Zoom 50 gives 512 x 384.
        Dim width As Integer = CInt(1024 * Inboxes.Zoom / 100)
        Dim height As Integer = CInt(768 * Inboxes.Zoom / 100)

        ' update the scrollbar sizes to reflect possible size change 
        setScrollBarValues(width, height)

        'Synch the group mode numbers on page change
        ' INMC-193 Always handle group bar on page change if in group mode
        If Inboxes.GroupNumber <> 0 OrElse Moderator And ServerCon.inGroup Then
            handlePageChangeInGroupModeTools()
            handleGroupBar()
        End If

        'uodate the palette
        If mdiNORDEDOR.Instance.ExpandableNordeDorControls1 IsNot Nothing Then
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.UpdateButtonsAndText()
        End If

        ' Update the animation timeline controls
        UpdateAnimationTimeline()

    End Sub

#End Region
#Region "Properties"


    ''' <remarks>The property used to set whether or not the selection mode is selection box or lasso</remarks>
    Private Property bSelectModeIsSelectionBox() As Boolean
        Get
            ' Reads true only for the selection box tool. Any other preferred tool reads as false.
            Return Inboxes.localTool.PreferredSelectionTool = toolType.SelectionBox
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Inboxes.localTool.PreferredSelectionTool = toolType.SelectionBox
            Else
                ' False always selects the lasso, whatever tool was preferred before.
                Inboxes.localTool.PreferredSelectionTool = toolType.SelectionTool
            End If

        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return _bLocked
        End Get
        Set(ByVal value As Boolean)
            ' WinForms counts SuspendLayout calls, so each True must be matched by a False before
            ' layout runs again. Setting True twice and then False once leaves layout suspended.
            If (value = True) Then
                SuspendLayout()
                wpfHost.SuspendLayout()
            Else
                ResumeLayout()
                wpfHost.ResumeLayout()
            End If
            _bLocked = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _Filepath
        End Get
        Set(ByVal value As String)
            ' Once the stored path ends in .ppt or .pptx (in any case), later assignments are
            ' ignored and the path stays as it is.
            If Not (_Filepath.ToLower.EndsWith(".ppt") Or _Filepath.ToLower.EndsWith(".pptx")) Then
                _Filepath = value
            End If
        End Set
    End Property

    Public Property ObjectUserType() As ObjectUserType
        Get
            Return Inboxes.userType
        End Get
        Set(ByVal value As ObjectUserType)
            ' The eraser always gets the same user type as the inbox, so erasing follows the same
            ' ownership as drawing.
            Inboxes.userType = value
            Inboxes.eraserUserType = value
        End Set
    End Property

    Public Property ClassUserType() As CUserType
        Get
            Return m_classUserType
        End Get
        Set(value As CUserType)
            m_classUserType = value
            ' The value is kept here and pushed to the inbox, so the two copies stay equal only
            ' when they are set through this property.
            Inboxes.DClassUserType = value
        End Set
    End Property

    ''' <summary>
    ''' Easy way to see whether or not this is the Moderator's inbox
    ''' </summary>
    ''' <returns>Returns true if this is the Moderator's document</returns>
    Public ReadOnly Property Moderator() As Boolean
        Get
            ' Moderator status comes only from ClassUserType. Setting ObjectUserType does not
            ' change it.
            Return Me.ClassUserType = Enums.CUserType.TYPE_MODERATOR
        End Get
    End Property

    Public Property Active() As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal value As Boolean)
            Try
                ' The flag is stored before the inbox and chat are updated, so it keeps the new
                ' value even if either of those throws. Exceptions are logged, not rethrown.
                m_Active = value
                Inboxes.Active = value
                ChatControl.IsActive = value
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns if the form is closed or not. It is different from Form.IsDisposed because when it is disposed
    ''' is it destroyed and cannot be used again. IsClosed is different from IsDisposed in that when IsClosed is true
    ''' the form still exists, it just does not have valid data to display in it.
    ''' 
    ''' The reason this was added was because it needed to be a public method in order for frmDocument to be used as an 
    ''' Interface for the HtmlInbox. Looking at Form.Closed one sees that you cannot change that from within the method
    ''' (i.e. Closed cannot be false) so this draws a distinction between IsClosed and IsDisposed.
    ''' </summary>
    Friend ReadOnly Property IsClosed() As Boolean
        Get
            Return mIsClosed
        End Get
    End Property


    ''' <summary>
    ''' Returns the ClassID from the book to make clear what class this document is associated with.
    ''' </summary>
    ''' <value>The Document's VNCSessionId</value>
    ''' <remarks>Use this instead of VNCSessionId</remarks>
    Friend ReadOnly Property ClassID() As Guid
        Get
            Return Inboxes.dScroll.Book.ClassID
        End Get
    End Property


    Public Property DisplayMod() As Boolean
        Get
            Return Inboxes.DispMod
        End Get
        Set(ByVal Value As Boolean)
            Inboxes.DispMod = Value
        End Set
    End Property

    Public Property DisplayPart() As Boolean
        Get
            Return Inboxes.DispPart
        End Get
        Set(ByVal Value As Boolean)
            Inboxes.DispPart = Value
        End Set
    End Property

    Public Property DisplayBack() As Boolean
        Get
            Return Inboxes.DispBack
        End Get
        Set(ByVal Value As Boolean)
            Inboxes.DispBack = Value
        End Set
    End Property


    Public ReadOnly Property CurrentPage() As Page
        Get
            Return Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage)
        End Get
    End Property


    Public ReadOnly Property MyFilmStrip() As FilmStrip50
        Get
            Return fsViewer
        End Get
    End Property

    Public Property PreparedNotesFilmstrip() As FilmStrip50
        Get
            Return _pnViewer
        End Get
        Set(ByVal value As FilmStrip50)
            _pnViewer = value
        End Set
    End Property

    Public Property AnimationTimeline() As NordeDorAnimationTimeline
        Get
            Return aniTimeline
        End Get
        Set(ByVal value As NordeDorAnimationTimeline)
            aniTimeline = value
        End Set
    End Property


    Public ReadOnly Property FilmTab() As Integer
        Get
            Return _filmTab
        End Get
    End Property

    Public Property pollCount() As Integer
        Get
            Return m_pollCount
        End Get
        Set(ByVal value As Integer)
            m_pollCount = value
        End Set
    End Property

    Public Property pollAnonymous() As Boolean
        Get
            Return m_pollAnonymous
        End Get
        Set(ByVal value As Boolean)
            m_pollAnonymous = value
        End Set
    End Property

    Public ReadOnly Property PenWasInverted() As Boolean
        Get
            Return bPenWasInverted
        End Get

    End Property


    Public Property SelectionModeIsSelectionBox() As Boolean
        Get
            Return bSelectModeIsSelectionBox
        End Get
        Set(ByVal value As Boolean)
            bSelectModeIsSelectionBox = value
        End Set

    End Property

    Public Property InActiveReplay() As Boolean
        Get
            Return _bActiveReplay
        End Get
        Set(ByVal value As Boolean)
            _bActiveReplay = value
        End Set
    End Property


    Private Sub Inboxes_AddPageToSession(p As Page)
        ' Pages are only appended to the class while connected to a session. Otherwise the page
        ' stays local.
        If ServerCon.InSession Then
            ' send this page to the class teaching enviroment
            mdiNORDEDOR.Instance.AppendPageToSession(p)
        End If
    End Sub

    Private Sub Inboxes_RequestInsertBackground()

        Using frmBackground As New frmBackground()
            frmBackground.Owner = Me
            ' ShowDialog blocks until the dialog closes, so the projector redraw below shows the
            ' background as chosen.
            frmBackground.ShowDialog()
        End Using

        If mdiNORDEDOR.Instance.isProjectorMode Then
            frmProjectorMode.Instance.redraw()
        End If

    End Sub


    ''' <summary>
    ''' Reset color scheme if inbox gets the focus.  colorschemes can be off easily.
    ''' </summary>
    Private Sub Inboxes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If mdiNORDEDOR.Instance IsNot Nothing Then

                'INMC-3003 need to reset the tabs back when focus is regained.
                mdiNORDEDOR.Instance.TabStrip1.ColorScheme.TabItemSelectedBackground = Color.FromArgb(158, 190, 245)
                mdiNORDEDOR.Instance.TabStrip1.ColorScheme.TabItemSelectedBackground2 = Color.FromArgb(89, 135, 214)
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ColorScheme.BarCaptionInactiveBackground = Color.FromArgb(223, 237, 254)
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ColorScheme.BarCaptionInactiveText = Color.Black
                mdiNORDEDOR.Instance.TabStrip1.Refresh()

            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    '-----------------------------------------------
    ' ******** Raw Data Send ******
    '-----------------------------------------------

#Region " Inboxes Change Events "

    Public Sub Inboxes_NewObject(ByVal o As NordeDorObject, ByVal pageno As Integer)
        transmitObj(o, pageno)

        If mdiNORDEDOR.Instance.isProjectorMode Then
            If (o.MyType <> NordeDorType.dtPage) Then

                ' An EditObj carrying a saved animation list for undo needs a full projector
                ' refresh rather than a single draw.
                If ((o.MyType = NordeDorType.dtEditObj) AndAlso (DirectCast(o, EditObj).SavedAnimationListForUndo IsNot Nothing)) Then
                    frmProjectorMode.Instance.Inboxes.dScroll.refresh()
                Else
                    ' Every non-page object reaching this point is cast to GraphicsObject, so the
                    ' cast throws for any other type.
                    frmProjectorMode.Instance.Inboxes.DrawObject(DirectCast(o, GraphicsObject))
                End If
            Else
                ' A new page redraws the whole projector view.
                frmProjectorMode.Instance.redraw()
            End If
        End If


        ' Determine if we're adding another panel (prepared notes) Only the moderator may do this
        If o.MyType = NordeDorType.dtPage AndAlso Inboxes.dScroll.InSession AndAlso Moderator Then

            With mdiNORDEDOR.Instance

                Dim newPanel = DirectCast(o, Page)

                ' Advance all animations on the last panel imported before we begin importing a new panel.
                If .LastPanelImported IsNot Nothing AndAlso .LastPanelImported.UniqueID <> newPanel.UniqueID Then
                    AdvanceAllAnimations(.LastPanelImported)
                End If

                .LastPanelImported = DirectCast(o, Page)

            End With

        End If

    End Sub

    Public Sub Inboxes_NewObjects(ByVal alst As List(Of GraphicsObject), ByVal pageno As Integer)
        transmitObjs(alst, pageno)

        If mdiNORDEDOR.Instance.isProjectorMode Then
            frmProjectorMode.Instance.Inboxes.DrawObject(alst)
        End If
    End Sub

    Private Sub Inboxes_NewCommand(ByVal cmd As CommandsObject)
        transmitCmd(cmd)

        ' Check if its a pointer command. If it is, use the normal local tool method for assigning a pointer
        ' to a color.
        If (cmd.MyType = NordeDorType.dtPointerCommand) Then
            If mdiNORDEDOR.Instance.isProjectorMode Then
                ' A pointer of type 2 is moved on the projector, and any other type hides it
                ' there.
                If (DirectCast(cmd, ElviLio.Commands.Pointer).theType <> 2) Then
                    frmProjectorMode.Instance.Inboxes.hidePointer()
                Else
                    frmProjectorMode.Instance.Inboxes.movePointer(DirectCast(cmd, ElviLio.Commands.Pointer))
                End If
            End If

        ElseIf (cmd.MyType = NordeDorType.dtGroupPointerCircle) Then
            If (mdiNORDEDOR.Instance.isProjectorMode) Then
                frmProjectorMode.Instance.Inboxes.InitGPCircle(DirectCast(cmd, GroupPointerCircle).myX, DirectCast(cmd, GroupPointerCircle).myY, CInt(DirectCast(cmd, GroupPointerCircle).ParentHeight), CInt(DirectCast(cmd, GroupPointerCircle).ParentWidth), DirectCast(cmd, GroupPointerCircle).DPI)
            End If
        End If

    End Sub

    Private Sub Inboxes_cmRefreshClicked()
        ' The projector redraws whenever one exists, even outside projector mode.
        If frmProjectorMode.Instance IsNot Nothing Then
            frmProjectorMode.Instance.redraw()
        End If

        ' Only a dirty active page is queued for a thumbnail re-render. Me.Tag must hold a Guid or
        ' the CType conversion throws.
        If Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage).IsDirty Then
            mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(Inboxes.dScroll.activePage), Inboxes.dScroll.activePage, Me.MyFilmStrip.ID, CType(Me.Tag, Guid), Not Inboxes.dScroll.InSession)
        End If
    End Sub


    Private Sub Inboxes_RichTextFontChanged(ByVal ftFamily As String, ByVal c As Drawing.Color, ByVal isBold As Boolean, ByVal isItalic As Boolean, ByVal isUnderline As Boolean, ByVal ftSize As Single, ByVal jStyle As Integer, ByVal bulletStyle As Integer, ByVal lineNumbering As Integer)
        mdiNORDEDOR.Instance.UpdateTextEditingButtons(ftFamily, c, isBold, isItalic, isUnderline, ftSize, jStyle, bulletStyle, lineNumbering)
    End Sub


#End Region

#Region "Inboxes Synch Logic/Courser Warp Logic"

    Private Sub Inboxes_PageChanging(ByVal currentPage As Integer)
        Try
            If mdiNORDEDOR.Instance.ActiveMdiChild Is Me Then
                If currentPage >= 1 AndAlso currentPage <= Inboxes.dScroll.Book.GetPages().Count AndAlso Inboxes.dScroll.Book.GetPages(currentPage).IsDirty Then
                    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Inboxes.dScroll.Book.GetPages(currentPage), currentPage, Me.MyFilmStrip.ID, CType(Me.Tag, Guid), Not Inboxes.dScroll.InSession)
                End If

                If Moderator Then
                    ' Only the moderator records the page being left. PageChanged later passes it
                    ' as the origin of the page navigation it records.
                    m_lastPage = currentPage
                End If

                ' Text modes are suspended and inbox changes committed while the old page is still
                ' active. PageChanged resumes text modes once the new page is shown, unless chat
                ' input has focus.
                SuspendTextModes()
                CommitInboxChanges()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub SetNavButtonEnabledState(ByVal currentPage As Integer, ByVal totalPages As Integer)
        ' On page 1 First and Prev are disabled, and on the last page Next and Last are disabled.
        ' Elsewhere they are enabled unless synch is locked. A single-page book has all four
        ' disabled.
        If currentPage = 1 Then
            d_VerticalScroll.FirstEnabled = False
            d_VerticalScroll.PrevEnabled = False
        Else
            d_VerticalScroll.FirstEnabled = Not (mdiNORDEDOR.MySynchState = SynchState.synchLocked)
            d_VerticalScroll.PrevEnabled = Not (mdiNORDEDOR.MySynchState = SynchState.synchLocked)
        End If

        If currentPage = totalPages Then
            d_VerticalScroll.NextEnabled = False
            d_VerticalScroll.LastEnabled = False
        Else
            d_VerticalScroll.NextEnabled = Not (mdiNORDEDOR.MySynchState = SynchState.synchLocked)
            d_VerticalScroll.LastEnabled = Not (mdiNORDEDOR.MySynchState = SynchState.synchLocked)
        End If
    End Sub

#End Region

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocument))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.previewBox = New System.Windows.Forms.PictureBox()
        Me.lblNoPreview = New System.Windows.Forms.Label()
        Me.InboxShadow = New System.Windows.Forms.Panel()
        Me.wpfHost = New NordeDor.ElviLio.Controls.NordeDorElementHost()
        Me.lblScrollInfo = New System.Windows.Forms.Label()
        Me.d_HorizontalScroll = New System.Windows.Forms.HScrollBar()
        Me.pnlInboxContainer = New System.Windows.Forms.Panel()
        Me.d_VerticalScroll = New NordeDor.UI.NordeDorVScrollbar()
        Me.previewTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.previewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InboxShadow.SuspendLayout()
        Me.pnlInboxContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'previewBox
        '
        resources.ApplyResources(Me.previewBox, "previewBox")
        Me.previewBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.previewBox.Name = "previewBox"
        Me.previewBox.TabStop = False
        Me.previewBox.Tag = New System.Guid("71a819d4-98af-4a6e-844c-65aa6cea1bd2")
        Me.ToolTip1.SetToolTip(Me.previewBox, resources.GetString("previewBox.ToolTip"))
        '
        'lblNoPreview
        '
        resources.ApplyResources(Me.lblNoPreview, "lblNoPreview")
        Me.lblNoPreview.Name = "lblNoPreview"
        Me.ToolTip1.SetToolTip(Me.lblNoPreview, resources.GetString("lblNoPreview.ToolTip"))
        '
        'InboxShadow
        '
        resources.ApplyResources(Me.InboxShadow, "InboxShadow")
        Me.InboxShadow.BackColor = System.Drawing.Color.Black
        Me.InboxShadow.Controls.Add(Me.wpfHost)
        Me.InboxShadow.Name = "InboxShadow"
        Me.ToolTip1.SetToolTip(Me.InboxShadow, resources.GetString("InboxShadow.ToolTip"))
        '
        'wpfHost
        '
        resources.ApplyResources(Me.wpfHost, "wpfHost")
        Me.wpfHost.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.wpfHost.Inbox = Nothing
        Me.wpfHost.Name = "wpfHost"
        Me.ToolTip1.SetToolTip(Me.wpfHost, resources.GetString("wpfHost.ToolTip"))
        Me.wpfHost.Child = Nothing
        '
        'lblScrollInfo
        '
        resources.ApplyResources(Me.lblScrollInfo, "lblScrollInfo")
        Me.lblScrollInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblScrollInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblScrollInfo.Name = "lblScrollInfo"
        Me.ToolTip1.SetToolTip(Me.lblScrollInfo, resources.GetString("lblScrollInfo.ToolTip"))
        '
        'd_HorizontalScroll
        '
        resources.ApplyResources(Me.d_HorizontalScroll, "d_HorizontalScroll")
        Me.d_HorizontalScroll.Name = "d_HorizontalScroll"
        Me.ToolTip1.SetToolTip(Me.d_HorizontalScroll, resources.GetString("d_HorizontalScroll.ToolTip"))
        '
        'pnlInboxContainer
        '
        resources.ApplyResources(Me.pnlInboxContainer, "pnlInboxContainer")
        Me.pnlInboxContainer.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlInboxContainer.Controls.Add(Me.InboxShadow)
        Me.pnlInboxContainer.Name = "pnlInboxContainer"
        Me.ToolTip1.SetToolTip(Me.pnlInboxContainer, resources.GetString("pnlInboxContainer.ToolTip"))
        '
        'd_VerticalScroll
        '
        resources.ApplyResources(Me.d_VerticalScroll, "d_VerticalScroll")
        Me.d_VerticalScroll.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.d_VerticalScroll.Name = "d_VerticalScroll"
        Me.d_VerticalScroll.NextAnimationEnabled = False
        Me.ToolTip1.SetToolTip(Me.d_VerticalScroll, resources.GetString("d_VerticalScroll.ToolTip"))
        '
        'frmDocument
        '
        resources.ApplyResources(Me, "$this")
        Me.ClientSize = New System.Drawing.Size(992, 616)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Controls.Add(Me.previewBox)
        Me.Controls.Add(Me.lblNoPreview)
        Me.Controls.Add(Me.lblScrollInfo)
        Me.Controls.Add(Me.d_VerticalScroll)
        Me.Controls.Add(Me.d_HorizontalScroll)
        Me.Controls.Add(Me.pnlInboxContainer)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "frmDocument"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.previewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InboxShadow.ResumeLayout(False)
        Me.pnlInboxContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

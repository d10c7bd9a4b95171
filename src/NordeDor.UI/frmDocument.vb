' Hosts one notebook inside the main MDI window: a WPF inbox shown through a Windows Forms element
' host, a filmstrip of page thumbnails, an animation timeline and a chat control. One constructor
' wraps a notebook object that is already loaded and adds a thumbnail for each of its pages. The
' other builds a new or session notebook that starts with only page 1. Both constructors hand the
' filmstrip and timeline to the main window's shared expandable panels. Dispose takes them back
' only if those panels still point at this form's own instances. If construction fails, the error
' is logged, shown to the user, and the form closes.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.SharedMemory
Imports NordeDor.Common.NordeDor_Native
Imports System.IO
Imports System.Threading
Imports NordeDor.Common.TraceLogging
Imports System.Text
Imports System.Net.Sockets
Imports NordeDor.ElviLio.Enums
Imports NordeDor.ElviLio.Modules
Imports NordeDor.UI.Sounds
Imports NordeDor.ElviLio.Controls
Imports System.ComponentModel
Imports System.Security.Permissions
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports NordeDor.Audio
Imports Newtonsoft.Json

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Built in both constructors after Me.Show(), using this form's window handle; the second
    ''' argument is True only when this form is the session document.
    ''' </summary>
    Private WithEvents fsViewer As NordeDor.ElviLio.Client.FilmStrip50
    ''' <summary>
    ''' Released in Dispose, which clears the main window's PreparedNotes slot only while it still
    ''' refers to this instance.
    ''' </summary>
    Private WithEvents _pnViewer As NordeDor.ElviLio.Client.FilmStrip50
    Private WithEvents aniTimeline As NordeDor.ElviLio.Controls.PowerPoint.NordeDorAnimationTimeline
    Private bPenWasInverted As Boolean = False
    Private _filmTab As Integer = 0
    Public attendanceStart As Date
    Public WithEvents ChatControl As NordeDorChatWindow2 = New NordeDorChatWindow2()
    Private _bChatIsModified As Boolean = False
    ''' <summary>
    ''' Shared, so one flag is seen by every document form rather than one per window.
    ''' </summary>
    Private Shared SliderThicknessHandled As Boolean = False
    Public toLimit As Boolean = False
    Public upperGroupLimit As Integer = 0
    Public lowerGroupLimit As Integer = 0
    Private m_pollCount As Integer = 0
    Private m_pollAnonymous As Boolean = False
    Private _bActiveReplay As Boolean = False

    Private _bLocked As Boolean = False
    Public bSynchronizing As Boolean = False
    Public mIsClosed As Boolean = False

    Public ClassName As String
    Public m_lastPage As Integer = 1
    Private m_classUserType As CUserType = CUserType.Student
    Public bZoomToFit As Boolean = True

#Region "New Controls"

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Inboxes As ElviLio.Controls.WPFInbox
    Friend WithEvents d_HorizontalScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents lblScrollInfo As System.Windows.Forms.Label
    Friend WithEvents InboxShadow As System.Windows.Forms.Panel
    Friend WithEvents previewTimer As System.Windows.Forms.Timer
    Friend WithEvents lblNoPreview As System.Windows.Forms.Label
    Friend WithEvents d_VerticalScroll As NordeDorVScrollbar
    Friend WithEvents wpfHost As NordeDor.ElviLio.Controls.NordeDorElementHost
    Friend WithEvents pnlInboxContainer As System.Windows.Forms.Panel
    Friend WithEvents previewBox As System.Windows.Forms.PictureBox
#End Region


    ''' <summary>
    ''' Wraps an already-loaded notebook; pNB becomes the inbox scroll's Book, and its chat messages
    ''' fill the chat control.
    ''' </summary>
    Public Sub New(ByVal pFilename As String, ByVal pClassID As Guid, ByVal pClassName As String, ByVal pUserType As CUserType, ByRef pNB As NordeDor.ElviLio.Controls.NoteBook)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Any exception during setup is logged, reported with a message box, and the half-built
        ' form is closed.
        Try
            SetAutoScaleDimensions()

            Log.WriteFormatted("Opening notebook", pFilename)

            Inboxes = New WPFInbox(NordeDor.ElviLio.Controls.BaseBox.BoxType.Document)
            Inboxes.TabIndex = 3

            ' The inbox lives inside wpfHost, starting at 1024x768; ResizeAndRepositionInboxes at
            ' the end fits it to the window.
            pnlInboxContainer.Controls.Add(wpfHost)
            wpfHost.Location = New Point(0, 0)
            wpfHost.BringToFront()
            wpfHost.Child = Inboxes
            wpfHost.Size = New Size(1024, 768)
            pnlInboxContainer.Location = New Point(0, 0)
            pnlInboxContainer.Height = Me.ClientSize.Height

            'set properties of the inbox scroll to pick the correct values.
            Me.Inboxes.dScroll.Book = pNB

            ' Must follow the Book assignment above, because ClassID is written through
            ' dScroll.Book.
            Me.Inboxes.dScroll.Book.ClassID = pClassID
            Owner = mdiNORDEDOR.Instance
            ' Called before MdiParent is set, so the main window handles the previously active
            ' child before this form joins it.
            mdiNORDEDOR.Instance.DisableActiveChildItems(Me)
            Me.MdiParent = mdiNORDEDOR.Instance

            Me.Name = "frmDocument"
            Me.Text = pFilename
            ' A fresh Guid per form; the image cache receives it with each queued page, so cached
            ' pages are tied to this particular window.
            Me.Tag = Guid.NewGuid
            Me.ClassName = pClassName
            Me.ClassUserType = pUserType
            Me.ObjectUserType = ElviLio.Enums.Convert.toObjectUserType(pUserType)
            If ObjectUserType = ElviLio.Enums.ObjectUserType.Instructor Then
                Me.Inboxes.localTool.drawingColor = Color.Blue
            End If
            ' A non-moderator in a live session can use a notebook outside the session only if
            ' viewing such notebooks is allowed and the sync state is not locked.
            If InSession Then
                If Not SessionDoc.Moderator Then
                    If Not Me.Inboxes.dScroll.InSession Then
                        Me.Active = If(CanViewNonSessionNB AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked, True, False)
                    End If
                End If
            End If

            ' Runs after the instructor's blue above, so a saved drawing-colour preference
            ' replaces it.
            SetDefaultsFromPrefs()
            setSpeedToolbar()

            Dim bFullScreen As Boolean = mdiNORDEDOR.bIsFullScreen

            ' A failed chart refresh is logged but does not stop the notebook from opening.
            Try
                mdiNORDEDOR.Instance.StatusWindow.RefreshChartData()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            aniTimeline = New NordeDorAnimationTimeline
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline = aniTimeline

            AddHandlers()
            Me.Show()

            Me.Inboxes.dScroll.init()

            Me.fsViewer = New NordeDor.ElviLio.Client.FilmStrip50(Me.Handle, (SessionDoc IsNot Nothing AndAlso Me Is SessionDoc), Moderator)
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip = fsViewer
            ' Pages are read with 1-based indexes. With 60 pages, pages 1–50 get a thumbnail and
            ' are queued for caching, while pages 51–60 get the "Resources.Refresh" placeholder
            ' and are not queued. An empty book adds nothing and selects no panel.
            For i As Integer = 1 To Me.Inboxes.dScroll.Book.GetPages.Count
                If i <= 50 Then

                    ' Redraw is suppressed only around each single addImage call and turned back
                    ' on right after it.
                    fsViewer.SupressRedraw = True

                    'get image sync
                    fsViewer.addImage(Me.Inboxes.dScroll.Book.GetPages(i).UniqueID, "", i)

                    If i = 1 Then
                        fsViewer.SetCurrentPanel(1)
                    End If

                    fsViewer.SupressRedraw = False
                    'then send it to the queue for the cache. The queue will
                    'clear out anything not referenced by the end of the
                    'queue.
                    mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(i), i, fsViewer.ID, Me.Tag, Not Me.Inboxes.dScroll.InSession)
                Else
                    fsViewer.SupressRedraw = True

                    'get image sync
                    fsViewer.addImage(Me.Inboxes.dScroll.Book.GetPages(i).UniqueID, "Resources.Refresh", i)

                    fsViewer.SupressRedraw = False
                End If
            Next
            ' Students follow the same visibility rule that sets Active above; moderators always
            ' see the filmstrip.
            If Not Moderator Then    ' hide filmstrip for students
                fsViewer.Visible = If(CanViewNonSessionNB AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked, True, False)
            Else
                fsViewer.Visible = True
            End If

            ' A moderator opening the session document starts with empty prepared-notes, status
            ' and on-task panels.
            If InSession AndAlso Me Is SessionDoc AndAlso Moderator Then
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes = Nothing
                mdiNORDEDOR.Instance.StatusWindow.ClearControl()
                mdiNORDEDOR.Instance.OnTaskWindow.ClearControl()
            End If

            ' A notebook opened from an object always shows the read-only chat title; this
            ' constructor never enables chat.
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatReadOnly

            'lets paint that damn chat window
            Me.ChatControl.ChatMessages = pNB.ChatMessages
            Me.ChatControl.InvalidateChatWindow()

            Me.d_VerticalScroll.BringToFront()
            ' Marked as saved because the content was just loaded and has no unsaved edits yet.
            Me.Inboxes.dScroll.Book.hasBeenSaved = True

            ResizeAndRepositionInboxes()

        Catch vException As Exception
            Log.WriteException(vException)
            MessageBox.Show(My.Resources.welleto.ErrorWhileCreatingNB, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Creates a notebook with a single page; isSession marks it as the live session copy, which
    ''' changes its title, chat and user-ID display.
    ''' </summary>
    Public Sub New(ByVal pFilename As String, ByVal pClassID As Guid, ByVal pClassName As String, ByVal pUserType As CUserType, ByVal isSession As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            SetAutoScaleDimensions()

            Log.WriteFormatted("Opening notebook", pFilename)
            ' Layout stays suspended until ResumeLayout near the end, so the many size and
            ' position changes are applied together.
            Me.SuspendLayout()

            ' User IDs appear on panels only outside a session and when the main window's
            ' ViewUserIDOnPanel setting is on.
            Inboxes = New WPFInbox(NordeDor.ElviLio.Controls.BaseBox.BoxType.Document, Not isSession AndAlso My.Forms.mdiNORDEDOR.ViewUserIDOnPanel)
            Inboxes.TabIndex = 3

            pnlInboxContainer.Controls.Add(wpfHost)
            wpfHost.Location = New Point(0, 0)
            wpfHost.BringToFront()
            wpfHost.Child = Inboxes
            wpfHost.Size = New Size(1024, 768)
            pnlInboxContainer.Location = New Point(0, 0)
            pnlInboxContainer.Height = Me.ClientSize.Height
            d_VerticalScroll.BringToFront()
            'set properties of the inbox scroll to pick the correct values.
            Me.Inboxes.dScroll.Book.ClassID = pClassID
            ' This flag drives the Active check below and the caching flag passed with page 1.
            Me.Inboxes.dScroll.InSession = isSession
            If Me.Inboxes.dScroll.InSession Then
                Me.Inboxes.ShowUserIDs = False
            End If


            Owner = mdiNORDEDOR.Instance
            mdiNORDEDOR.Instance.DisableActiveChildItems(Me)
            Me.MdiParent = mdiNORDEDOR.Instance

            Me.Name = "frmDocument"
            Me.Text = pFilename
            If isSession Then
                Me.Text = String.Format(My.Resources.eldemex.SessionFileNameFormat, Me.Text)
            End If

            Me.Tag = Guid.NewGuid

            Me.ClassName = pClassName
            Me.ClassUserType = pUserType
            Me.ObjectUserType = ElviLio.Enums.Convert.toObjectUserType(pUserType)
            ' Instructors get blue in both the inbox and the student margin; SetDefaultsFromPrefs
            ' can replace it with the saved preference colour.
            If Me.ObjectUserType = ElviLio.Enums.ObjectUserType.Instructor Then
                Me.Inboxes.SetInitialDefaultColor(Color.Blue)
                mdiNORDEDOR.Instance.StudentMargin.SetInitialDefaultColor(Color.Blue)
            End If
            ' Panel-management state is reset only when the server is in a session and this
            ' moderator is opening the session copy.
            If ServerCon.InSession Then
                If isSession AndAlso Me.Moderator Then
                    frmBasicPartPanelManagement.ResetVariables()
                End If
            End If
            If InSession Then
                If Not SessionDoc.Moderator Then
                    If Not Me.Inboxes.dScroll.InSession Then
                        Me.Active = If(CanViewNonSessionNB AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked, True, False)
                    End If
                End If
            End If
            SetDefaultsFromPrefs()
            setSpeedToolbar()

            Dim bFullScreen As Boolean = mdiNORDEDOR.bIsFullScreen

            Dim dyMainInstance As mdiNORDEDOR = mdiNORDEDOR.Instance

            ' A student joining a session is shown the filmstrip panel; otherwise, if a session
            ' moderated by this user exists, the prepared-notes panel is shown.
            If isSession AndAlso pUserType = CUserType.Student Then
                dyMainInstance.ExpandableNordeDorControls1.ActivateControl(NordeDor.Common.NordeDorControlType.Filmstrip)
            ElseIf SessionDoc IsNot Nothing AndAlso SessionDoc.Moderator Then
                dyMainInstance.ExpandableNordeDorControls1.ActivateControl(NordeDor.Common.NordeDorControlType.PreparedNotes)

            End If

            Try
                mdiNORDEDOR.Instance.StatusWindow.RefreshChartData()
            Catch ex As Exception
                Log.WriteException(ex)
            End Try

            ' The inbox scroll is refreshed before the form is shown and before the filmstrip
            ' exists.
            Me.Inboxes.dScroll.refresh()

            Me.Show()
            Me.fsViewer = New NordeDor.ElviLio.Client.FilmStrip50(Me.Handle, (SessionDoc IsNot Nothing AndAlso Me Is SessionDoc), Moderator)

            dyMainInstance.ExpandableNordeDorControls1.Filmstrip = fsViewer

            ' Unlike the other constructor, the timeline receives the session flag and is created
            ' after the form is shown.
            aniTimeline = New NordeDorAnimationTimeline(isSession)
            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline = aniTimeline

            fsViewer.SupressRedraw = True

            'get image sync
            fsViewer.addImage(Me.Inboxes.dScroll.Book.GetPages(1).UniqueID, "", 1)
            fsViewer.SetCurrentPanel(1)
            fsViewer.SupressRedraw = False

            If Not Moderator Then    ' hide filmstrip for students
                fsViewer.Visible = If(CanViewNonSessionNB AndAlso mdiNORDEDOR.MySynchState <> SynchState.synchLocked, True, False)
            Else
                fsViewer.Visible = True
            End If

            AddHandlers()

            'Because we created the fsViewer when we create a page we need
            'to set it to be cached. Set the proper values to cache it in
            'our cache system.

            'add a page to the queue to be cached.
            mdiNORDEDOR.Instance.imageCache.AddPageToQueue(Me.Inboxes.dScroll.Book.GetPages(1), 1, Me.MyFilmStrip.ID, Me.Tag, Not isSession)

            ' Me Is SessionDoc holds here, so SessionDoc.Moderator is the same object's Moderator
            ' value that the other constructor tests.
            If InSession AndAlso Me Is SessionDoc AndAlso SessionDoc.Moderator Then
                dyMainInstance.ExpandableNordeDorControls1.PreparedNotes = Nothing
                mdiNORDEDOR.Instance.StatusWindow.ClearControl()
                mdiNORDEDOR.Instance.OnTaskWindow.ClearControl()
            End If
            ' A session chat is tied to the signed-in user; FullName is built as last name, a
            ' comma and space, then first name.
            If isSession Then
                'lets set up a chat window
                Me.ChatControl.UserName = User.strUserID
                Me.ChatControl.FullName = User.strLastName + ", " + User.strFirstName
                Me.ChatControl.gNodeID = User.gNodeID
                Me.ChatControl.Moderator = Moderator
                Me.ChatControl.ChatEnabled = True
                Me.ChatControl.InSession(True)
                Me.ChatControl.useFullName = Preferences.StatusUseNames
            Else
                dyMainInstance.ExpandableNordeDorControls1.ChatTitleText = My.Resources.ChatReadOnly
            End If

            Me.d_VerticalScroll.BringToFront()
            ResizeAndRepositionInboxes()

            Me.ResumeLayout()
        Catch vException As Exception
            Log.WriteException(vException)
            MessageBox.Show(My.Resources.welleto.ErrorWhileCreatingNB, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

#End Region


#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Handlers come off first so no events reach controls that are being torn down.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandlers()

        'Added to help in clean up of old forms
        ASynchDelegateObj = Nothing
        ASynchDelegateObjs = Nothing
        ASynchDelegateCmd = Nothing

        ChatControl.Dispose()
        ChatControl = Nothing

        d_VerticalScroll.Dispose()
        d_VerticalScroll = Nothing

        d_HorizontalScroll.Dispose()
        d_HorizontalScroll = Nothing

        ' Another document may have taken over the shared timeline, filmstrip or notes panel, so
        ' each slot is cleared only if it still holds this form's instance.
        If aniTimeline IsNot Nothing Then
            If mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline Is aniTimeline Then
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.AnimationTimeline = Nothing
            End If
            aniTimeline.Dispose()
            aniTimeline = Nothing
        End If

        If fsViewer IsNot Nothing Then
            If mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip Is fsViewer Then
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip = Nothing
            End If
            fsViewer.Dispose()
            fsViewer = Nothing
        End If
        If _pnViewer IsNot Nothing Then
            If mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes Is _pnViewer Then
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.PreparedNotes = Nothing
            End If

            _pnViewer.Dispose()
            _pnViewer = Nothing
        End If

        ' The inbox is cleaned up while it is still the host's child, and only then detached from
        ' wpfHost.
        Inboxes.CleanUpForDisposal()

        If wpfHost IsNot Nothing Then
            wpfHost.Child = Nothing
            wpfHost = Nothing
        End If

        ' The designer container is disposed only on an explicit Dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
        ' Forces a garbage collection right after the form's resources are released.
        GC.Collect()

    End Sub

    Private Sub SetAutoScaleDimensions()

    End Sub

#End Region


#Region "Setup Methods"
    ''' <summary>
    ''' Runs only when signed on with preferences loaded; each colour or thickness is applied only
    ''' if its has-flag is set.
    ''' </summary>
    Private Sub SetDefaultsFromPrefs()
        If ServerCon.SignedOn AndAlso Preferences IsNot Nothing Then
            If Preferences.hasDrawingColor Then
                Me.Inboxes.SetInitialDefaultColor(Color.FromName(Preferences.DrawingColor))
                ' The drawing colour goes to both the inbox and the main window's student margin,
                ' so the two start out matching.
                mdiNORDEDOR.Instance.StudentMargin.SetInitialDefaultColor(Color.FromName(Preferences.DrawingColor))
            End If
            If Preferences.hasDrawingThickness Then
                Me.Inboxes.localTool.PixelThickness = Preferences.DrawingThickness
                ' The main window's thickness slider is updated too, so its text matches the
                ' thickness this inbox uses.
                mdiNORDEDOR.Instance.sliderThickness.Text = Preferences.DrawingThickness.ToString
            End If
            If Preferences.hasHighlighterColor Then
                Me.Inboxes.localTool.HighlightColor = Color.FromName(Preferences.HighlighterColor)
            End If
            If Preferences.hasHighlighterThickness Then
                Me.Inboxes.localTool.PixelHighLighterThickness = Preferences.HighlighterThickness
            End If

            ' The selection-box mode is applied whenever the outer check passes, because it has no
            ' has-flag of its own.
            Me.SelectionModeIsSelectionBox = Preferences.SelectionBoxDefault

        End If
    End Sub
#End Region

    Private m_Active As Boolean = True

    Private inboxIsVisible As Boolean = False

    Private onePanel As Integer
    Const borderSize As Integer = 16

    'Added to help in cleaning up old dForm form instances
    Public IsClosing As Boolean = False

    ''' <summary>
    ''' Each of the three delegates is bound to this form's DoRealWork method of the matching kind,
    ''' and Dispose sets each one to Nothing.
    ''' </summary>
    Public ASynchDelegateObj As TransmitDelegateObj = AddressOf DoRealWorkObj

    Public ASynchDelegateObjs As TransmitDelegateObjs = AddressOf DoRealWorkObjs

    Public ASynchDelegateCmd As TransmitDelegateCmd = AddressOf DoRealWorkCmd

    Private startThumbTrack As Boolean = False

    Private _Filepath As String = String.Empty

    ''' Name of file in notebook folder
    Public strPage As String

End Class

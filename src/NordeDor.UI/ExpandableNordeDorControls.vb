Imports System.Windows.Forms.Integration
Imports DevComponents.DotNetBar
Imports NordeDor.Common
Imports NordeDor.ElviLio.Client
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Controls.PowerPoint

''' <summary>
''' The collapsible task pane of the main window. It holds one NordeDorControls (the button strip
''' with one panel per pane) and puts each pane's content (private notes, chat, filmstrip, prepared
''' notes, participant list, workstation list, animation timeline, OnTask) into its panel as the
''' main window hands it over; a pane's button shows only while it has content.
''' </summary>
Public Class ExpandableNordeDorControls
    Inherits ExpandablePanel

    ''' <summary>
    ''' The open pane changed (also when it closes to None).
    ''' </summary>
    Public Event ActiveControlChanged(ByVal newControl As NordeDorControlType)

    Private WithEvents m_Controls As NordeDorControls
    Friend WithEvents HScrollBar1 As HScrollBar
    Friend WithEvents VScrollBar1 As VScrollBar

    Private m_PrivateNotes As ElementHost
    Private m_Chat As NordeDorChatWindow2
    Private m_Filmstrip As FilmStrip50
    Private m_PreparedNotes As FilmStrip50
    Private m_ParticipantList As NordeDorClassStatus2
    Private m_WorkstationList As NordeDorMonitorWksStatus
    Private m_AnimationTimeline As NordeDorAnimationTimeline
    Private m_OnTask As NordeDorOnTaskStatus
    Private m_PrivateNotesText As String = String.Empty
    Private m_ReplayBlockedFilmstrip As Boolean = False
    Private m_HorizontalDockHeight As Integer = UserPreferences.DefaultNordeDorControlsSize
    Private m_VerticalDockWidth As Integer = UserPreferences.DefaultNordeDorControlsSize

    Public Sub New()
        MyBase.New()
        m_Controls = New NordeDorControls()
        m_Controls.Dock = DockStyle.Fill
        HScrollBar1 = New HScrollBar() With {.Dock = DockStyle.Bottom, .Visible = False}
        VScrollBar1 = New VScrollBar() With {.Dock = DockStyle.Right, .Visible = False}
        m_Controls.pnlPrivateNotes.Controls.Add(HScrollBar1)
        m_Controls.pnlPrivateNotes.Controls.Add(VScrollBar1)
        Me.Controls.Add(m_Controls)
    End Sub

#Region "Pane contents"
    ''' <summary>
    ''' Puts content into a pane's panel, replacing what was there.
    ''' </summary>
    Private Sub SetContent(ByVal pnl As Control, ByVal oldContent As Control, ByVal newContent As Control)
        If oldContent IsNot Nothing AndAlso pnl.Controls.Contains(oldContent) Then pnl.Controls.Remove(oldContent)
        If newContent IsNot Nothing Then
            newContent.Dock = DockStyle.Fill
            pnl.Controls.Add(newContent)
            newContent.BringToFront()
        End If
        UpdateButtonsAndText()
    End Sub

    Public Property PrivateNotes As ElementHost
        Get
            Return m_PrivateNotes
        End Get
        Set(ByVal value As ElementHost)
            Dim old As Control = m_PrivateNotes
            m_PrivateNotes = value
            SetContent(m_Controls.pnlPrivateNotes, old, value)
        End Set
    End Property

    Public Property Chat As NordeDorChatWindow2
        Get
            Return m_Chat
        End Get
        Set(ByVal value As NordeDorChatWindow2)
            If value Is m_Chat Then Return
            Dim old As Control = m_Chat
            m_Chat = value
            SetContent(m_Controls.pnlChat, old, value)
        End Set
    End Property

    Public Property Filmstrip As FilmStrip50
        Get
            Return m_Filmstrip
        End Get
        Set(ByVal value As FilmStrip50)
            If value Is m_Filmstrip Then Return
            Dim old As Control = m_Filmstrip
            m_Filmstrip = value
            If value IsNot Nothing Then value.Enabled = Not m_ReplayBlockedFilmstrip
            SetContent(m_Controls.pnlFilmstrip, old, value)
        End Set
    End Property

    Public Property PreparedNotes As FilmStrip50
        Get
            Return m_PreparedNotes
        End Get
        Set(ByVal value As FilmStrip50)
            If value Is m_PreparedNotes Then Return
            Dim old As Control = m_PreparedNotes
            m_PreparedNotes = value
            SetContent(m_Controls.pnlPreparedNotes, old, value)
        End Set
    End Property

    Public Property ParticipantList As NordeDorClassStatus2
        Get
            Return m_ParticipantList
        End Get
        Set(ByVal value As NordeDorClassStatus2)
            Dim old As Control = m_ParticipantList
            m_ParticipantList = value
            SetContent(m_Controls.pnlParticipantList, old, value)
        End Set
    End Property

    Public Property WorkstationList As NordeDorMonitorWksStatus
        Get
            Return m_WorkstationList
        End Get
        Set(ByVal value As NordeDorMonitorWksStatus)
            Dim old As Control = m_WorkstationList
            m_WorkstationList = value
            SetContent(m_Controls.pnlWorkstationList, old, value)
        End Set
    End Property

    Public Property AnimationTimeline As NordeDorAnimationTimeline
        Get
            Return m_AnimationTimeline
        End Get
        Set(ByVal value As NordeDorAnimationTimeline)
            If value Is m_AnimationTimeline Then Return
            Dim old As Control = m_AnimationTimeline
            m_AnimationTimeline = value
            SetContent(m_Controls.pnlAnimationTimeline, old, value)
        End Set
    End Property

    Public Property OnTask As NordeDorOnTaskStatus
        Get
            Return m_OnTask
        End Get
        Set(ByVal value As NordeDorOnTaskStatus)
            Dim old As Control = m_OnTask
            m_OnTask = value
            SetContent(m_Controls.pnlOnTask, old, value)
        End Set
    End Property
#End Region

#Region "Titles"
    Public Property PrivateNotesText As String
        Get
            Return m_PrivateNotesText
        End Get
        Set(ByVal value As String)
            m_PrivateNotesText = value
            UpdateTitle()
        End Set
    End Property

    ''' <summary>
    ''' The chat pane's title (who the chat goes to); also the caption of the floating chat.
    ''' </summary>
    Public Property ChatTitleText As String
        Get
            Return m_Controls.ChatText
        End Get
        Set(ByVal value As String)
            m_Controls.ChatText = value
            UpdateTitle()
        End Set
    End Property

    Private Sub UpdateTitle()
        Select Case m_Controls.OpenControl
            Case NordeDorControlType.PrivateNotes
                TitleText = m_PrivateNotesText
            Case NordeDorControlType.Chat
                TitleText = m_Controls.ChatText
            Case NordeDorControlType.None
                TitleText = String.Empty
            Case Else
                TitleText = m_Controls.OpenControl.ToString()
        End Select
    End Sub
#End Region

#Region "State"
    ''' <summary>
    ''' The open pane. Shadows Control.ActiveControl, which callers of this type never mean.
    ''' </summary>
    Public Shadows ReadOnly Property ActiveControl As NordeDorControlType
        Get
            Return m_Controls.OpenControl
        End Get
    End Property

    Public Sub ActivateControl(ByVal ctrl As NordeDorControlType)
        m_Controls.ActivateControl(ctrl)
    End Sub

    Public ReadOnly Property ChatVisible As Boolean
        Get
            Return m_Controls.ChatIsUndocked OrElse (Expanded AndAlso ActiveControl = NordeDorControlType.Chat)
        End Get
    End Property

    Public ReadOnly Property NotesVisible As Boolean
        Get
            Return m_Controls.PrivateNotesIsUndocked OrElse (Expanded AndAlso ActiveControl = NordeDorControlType.PrivateNotes)
        End Get
    End Property

    Public ReadOnly Property ChatHasFocus As Boolean
        Get
            Return m_Chat IsNot Nothing AndAlso m_Chat.ContainsFocus
        End Get
    End Property

    Public ReadOnly Property PrivateNotesHasFocus As Boolean
        Get
            Return m_PrivateNotes IsNot Nothing AndAlso m_PrivateNotes.ContainsFocus
        End Get
    End Property

    Public ReadOnly Property PrivateNotesIsUndocked As Boolean
        Get
            Return m_Controls.PrivateNotesIsUndocked
        End Get
    End Property

    Public ReadOnly Property PrivateNotesIsMinimized As Boolean
        Get
            Return m_Controls.PrivateNotesMinimized
        End Get
    End Property

    ''' <summary>
    ''' While a replay does not let the user move between panels, the filmstrip is disabled.
    ''' </summary>
    Public Property ReplayBlockedFilmstrip As Boolean
        Get
            Return m_ReplayBlockedFilmstrip
        End Get
        Set(ByVal value As Boolean)
            m_ReplayBlockedFilmstrip = value
            If m_Filmstrip IsNot Nothing Then m_Filmstrip.Enabled = Not value
        End Set
    End Property
#End Region

#Region "Size and docking"
    ''' <summary>
    ''' Height while docked at the top or bottom.
    ''' </summary>
    Public Property HorizontalDockHeight As Integer
        Get
            Return m_HorizontalDockHeight
        End Get
        Set(ByVal value As Integer)
            m_HorizontalDockHeight = value
            If Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom Then Height = value
        End Set
    End Property

    ''' <summary>
    ''' Width while docked at the left or right.
    ''' </summary>
    Public Property VerticalDockWidth As Integer
        Get
            Return m_VerticalDockWidth
        End Get
        Set(ByVal value As Integer)
            m_VerticalDockWidth = value
            If Dock = DockStyle.Left OrElse Dock = DockStyle.Right Then Width = value
        End Set
    End Property

    ''' <summary>
    ''' Docked at a side the pane is tall, so the button strip runs along its bottom; docked at the
    ''' top or bottom the strip stands on its right.
    ''' </summary>
    Protected Overrides Sub OnDockChanged(ByVal e As EventArgs)
        MyBase.OnDockChanged(e)
        Select Case Dock
            Case DockStyle.Left, DockStyle.Right
                m_Controls.IsVertical = True
                Width = m_VerticalDockWidth
            Case DockStyle.Top, DockStyle.Bottom
                m_Controls.IsVertical = False
                Height = m_HorizontalDockHeight
        End Select
    End Sub

    Public Sub DockAll()
        m_Controls.DockAll()
    End Sub

    Public Sub TogglePrivateNotesDocked()
        If m_Controls.PrivateNotesIsUndocked Then
            m_Controls.DockPrivateNotes()
        Else
            m_Controls.UndockControl(NordeDorControlType.PrivateNotes)
        End If
    End Sub

    Public Sub ToggleChatDocked()
        If m_Controls.ChatIsUndocked Then
            m_Controls.DockChat()
        Else
            m_Controls.UndockControl(NordeDorControlType.Chat)
        End If
    End Sub
#End Region

#Region "Private notes"
    ''' <summary>
    ''' The WPF private notes leave their host while the main window's handle is rebuilt and come
    ''' back afterwards.
    ''' </summary>
    Public Sub ToggleElementHostChild(ByVal attach As Boolean)
        If m_PrivateNotes Is Nothing Then Return
        If attach Then
            m_PrivateNotes.Child = mdiNORDEDOR.Instance.StudentMargin
        Else
            m_PrivateNotes.Child = Nothing
        End If
    End Sub

    Public Sub RefreshPrivateNotes()
        If m_PrivateNotes IsNot Nothing Then m_PrivateNotes.Refresh()
    End Sub

    Public Sub ScrollPrivateNotesToTop()
        If VScrollBar1.Visible Then VScrollBar1.Value = VScrollBar1.Minimum
        RefreshPrivateNotes()
    End Sub
#End Region

    ''' <summary>
    ''' Shows the buttons of the panes that have content, moves off a pane that lost it, and sets
    ''' the title.
    ''' </summary>
    Public Sub UpdateButtonsAndText()
        m_Controls.btnPrivateNotes.Visible = m_PrivateNotes IsNot Nothing
        m_Controls.btnChat.Visible = m_Chat IsNot Nothing
        m_Controls.btnFilmstrip.Visible = m_Filmstrip IsNot Nothing
        m_Controls.btnPreparedNotes.Visible = m_PreparedNotes IsNot Nothing
        m_Controls.btnParticipantList.Visible = m_ParticipantList IsNot Nothing
        m_Controls.btnWorkstationList.Visible = m_WorkstationList IsNot Nothing
        m_Controls.btnAnimationTimeline.Visible = m_AnimationTimeline IsNot Nothing
        m_Controls.btnOnTask.Visible = m_OnTask IsNot Nothing
        m_Controls.ReCalcButtonsSize()
        If m_Controls.ShouldSelectNext() Then m_Controls.SelectNextTaskPane()
        UpdateTitle()
    End Sub

    ''' <summary>
    ''' A chat message arrived for the session or the monitor: the chat button then opens that
    ''' chat.
    ''' </summary>
    Public Sub chatReceived(ByVal type As ChatType)
        Dim toggle As ChatToggle
        toggle.session = (type = ChatType.SESSION)
        toggle.monitor = (type = ChatType.MONITOR)
        m_Controls.btnChat.Tag = toggle
    End Sub

    Private Sub m_Controls_ControlChanged(ByVal newControl As NordeDorControlType) Handles m_Controls.ControlChanged
        UpdateTitle()
        RaiseEvent ActiveControlChanged(newControl)
    End Sub

End Class

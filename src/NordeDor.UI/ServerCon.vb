' Holds the client's connection state in Shared members: the message channel, settings, user,
' preferences and current session object, plus sign-on and shared-control flags. Whether the
' client is in session is not stored. It is read from the open notebook windows, and the first one
' whose scroll view is marked in session counts as the session notebook. Most session-dependent
' properties forward to the current SessionClass and fall back to fixed defaults when there is
' none, so they only take effect once SessionX is set. Setting InSession to False removes the
' session state from every notebook and from the main window's panes, and several setters refresh
' menus and toolbars afterwards.
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports NordeDor.Communication
Imports System.Guid
Imports System.Windows.Forms
Imports NordeDor.Interop
Imports NordeDor.ElviLio.Client


''' <summary>
''' Every member is Shared; the public constructor creates an instance that carries no state of its
''' own.
''' </summary>
Public Class ServerCon

    'Connection and communication to the server object variables
    Private Shared m_Srv As MessageClass
    Private Shared m_NordeDorSettings As NordeDorSettings
    Private Shared m_preferences As UserPreferences
    Private Shared m_User As UserInfo
    Private Shared WithEvents m_SessionX As SessionClass

    'nordedor status variables
    Private Shared m_SignedOn As Boolean = False
    ''' <summary>
    ''' Always stored as set, but the InControl setter only shows it in the UI while a participant
    ''' is in session.
    ''' </summary>
    Private Shared m_InControl As Boolean = False

    'nordedor session variables 
    Public Sub New()
    End Sub


    ''' <summary>
    ''' The *AtJoin properties forward to the current session object. With no session the getter
    ''' returns Nothing and the setter discards the value.
    ''' </summary>
    Friend Shared Property AutoSyncAtJoin() As ElviLio.Commands.AutoSync
        Get
            If (m_SessionX IsNot Nothing) Then
                Return m_SessionX.AutoSyncAtJoin
            End If
            Return Nothing
        End Get
        Set(value As ElviLio.Commands.AutoSync)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.AutoSyncAtJoin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' False both when there is no session object and when the session's flag is unset.
    ''' </summary>
    Friend Shared Property SynchReceivedAtJoin() As Boolean
        Get
            If (m_SessionX IsNot Nothing) AndAlso (m_SessionX.SynchReceivedAtJoin) Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.SynchReceivedAtJoin = value
            End If
        End Set
    End Property

    Friend Shared Property PointerAtJoin() As ElviLio.Commands.Pointer
        Get
            If (m_SessionX IsNot Nothing) Then
                Return m_SessionX.PointerAtJoin
            End If
            Return Nothing
        End Get
        Set(value As ElviLio.Commands.Pointer)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.PointerAtJoin = value
            End If
        End Set
    End Property

    Friend Shared Property DemoCommandAtJoin() As ElviLio.Commands.DemoMode
        Get
            If (m_SessionX IsNot Nothing) Then
                Return m_SessionX.DemoCommandAtJoin
            End If
            Return Nothing
        End Get
        Set(value As ElviLio.Commands.DemoMode)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.DemoCommandAtJoin = value
            End If
        End Set
    End Property

    Friend Shared Property GroupCommandAtJoin() As ElviLio.Commands.GroupMode
        Get
            If (m_SessionX IsNot Nothing) Then
                Return m_SessionX.GroupCommandAtJoin
            End If
            Return Nothing
        End Get
        Set(value As ElviLio.Commands.GroupMode)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.GroupCommandAtJoin = value
            End If
        End Set
    End Property

    Friend Shared Property ShowTimerAtJoin() As ElviLio.Commands.ShowTimer
        Get
            If (m_SessionX IsNot Nothing) Then
                Return m_SessionX.ShowTimerAtJoin
            End If
            Return Nothing
        End Get
        Set(value As ElviLio.Commands.ShowTimer)
            If (m_SessionX IsNot Nothing) Then
                m_SessionX.ShowTimerAtJoin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Created on first read. Assigning Nothing makes the next read create a fresh instance, so the
    ''' getter never returns Nothing.
    ''' </summary>
    Public Shared Property Preferences() As UserPreferences
        Get
            If (m_preferences Is Nothing) Then
                m_preferences = New UserPreferences()
            End If
            Return m_preferences
        End Get
        Set(ByVal value As UserPreferences)
            m_preferences = value
        End Set
    End Property
    ''' <summary>
    ''' Scans the main window's MDI children in order and returns the first notebook whose scroll
    ''' view is in session, or Nothing if there is none. Callers therefore guard it with InSession
    ''' or a Nothing check before reading Moderator.
    ''' </summary>
    Friend Shared ReadOnly Property SessionDoc() As frmDocument
        Get

            For Each child As Form In NordeDor.UI.mdiNORDEDOR.Instance.MdiChildren
                If TypeOf child Is frmDocument AndAlso CType(child, frmDocument).Inboxes.dScroll IsNot Nothing Then
                    If CType(child, frmDocument).Inboxes.dScroll.InSession Then
                        Return CType(child, frmDocument)
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property
    Friend Shared Property SessionX() As SessionClass
        Get
            Return m_SessionX
        End Get
        Set(ByVal Value As SessionClass)
            m_SessionX = Value
        End Set
    End Property
    Friend Shared Property User() As UserInfo
        Get
            Return m_User
        End Get
        Set(ByVal Value As UserInfo)
            m_User = Value
            ' Also copied into BaseBox's shared field so the ElviLio controls work with the same
            ' user.
            NordeDor.ElviLio.Controls.BaseBox.m_User = value
        End Set
    End Property
    Friend Shared Property Settings() As NordeDorSettings
        Get
            Return m_NordeDorSettings
        End Get
        Set(ByVal Value As NordeDorSettings)
            m_NordeDorSettings = Value
        End Set
    End Property
    Friend Shared Property Srv() As MessageClass
        Get
            Return m_Srv
        End Get
        Set(ByVal Value As MessageClass)
            m_Srv = Value
        End Set
    End Property

    Friend Shared Property SignedOn() As Boolean
        Get
            Return m_SignedOn
        End Get
        Set(ByVal Value As Boolean)
            m_SignedOn = Value

            ' Every assignment, even of the same value, refreshes the main window's menus and
            ' toolbar.
            mdiNORDEDOR.Instance.SetMenusAndToolbarState()
        End Set
    End Property

    Friend Shared mcPoll As New ElviLio.DPoll

    ''' <summary>
    ''' Setting True only refreshes menus; setting False ends the session in every notebook that is
    ''' marked in session.
    ''' </summary>
    Friend Shared Property InSession() As Boolean
        'retrieve if in session
        Get
            'Get value by going over all base documents of this client
            If Not mdiNORDEDOR.Instance Is Nothing Then
                For Each child As Form In mdiNORDEDOR.Instance.MdiChildren
                    If TypeOf child Is frmDocument AndAlso child IsNot Nothing AndAlso CType(child, frmDocument).Inboxes.dScroll IsNot Nothing AndAlso CType(child, frmDocument).Inboxes.dScroll.InSession Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'kill menu items
            If Value = False Then
                mdiNORDEDOR.Instance.RaiseCloseSessionWindows()
                ' This check runs before the loop below clears the in-session marks, because
                ' afterwards InSession reads False and SessionDoc returns Nothing. A participant
                ' gets browsing and non-session notebooks back here, and CanViewNonSessionNB only
                ' re-activates those notebooks while SessionDoc can still be found.
                If (InSession AndAlso Not (SessionDoc.Moderator)) Then
                    ParticipantBrowsing = True
                    CanViewNonSessionNB = True
                End If
                For Each child As Form In mdiNORDEDOR.Instance.MdiChildren
                    If TypeOf child Is frmDocument Then
                        Dim mdiChild As frmDocument = CType(child, frmDocument)
                        If mdiChild.Inboxes.dScroll IsNot Nothing AndAlso mdiChild.Inboxes.dScroll.InSession Then
                            ' If the last imported panel still has animations, they are advanced
                            ' to their end in the notebook before it leaves the session, and this
                            ' is logged.
                            If My.Forms.mdiNORDEDOR.LastPanelHasAnimation Then
                                mdiChild.AdvanceAllAnimations(mdiNORDEDOR.Instance.LastPanelImported)
                                Log.WriteError("Session ending before animations completed: unfinished animations dumped into notebook")
                            End If
                            mdiChild.Inboxes.dScroll.InSession = False
                            If mdiChild.AnimationTimeline IsNot Nothing Then
                                mdiChild.AnimationTimeline.InSession = False
                            End If
                            ' Only the active child has its document items re-enabled immediately.
                            If mdiNORDEDOR.Instance.ActiveMdiChild Is mdiChild Then
                                mdiChild.EnableDocumentItems()
                            End If
                        End If
                    End If
                Next
                ' Group membership and lists are reset, and the status window returns to its
                ' non-group menus; the participant list and OnTask panes leave the main window.
                inGroup = False
                groupList = New List(Of List(Of String))
                If Not mdiNORDEDOR.Instance.StatusWindow Is Nothing Then
                    mdiNORDEDOR.Instance.StatusWindow.inPartControl = 0
                    mdiNORDEDOR.Instance.setStatusWindowGroupPartMenus(1)
                End If
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ParticipantList = Nothing
                mdiNORDEDOR.Instance.ExpandableNordeDorControls1.OnTask = Nothing
            End If
            mdiNORDEDOR.Instance.SetMenusAndToolbarState()

        End Set
    End Property

    Friend Shared NordeDorClosingCanceled As Boolean = False

    Friend Shared inGroup As Boolean

    Friend Shared groupList As New List(Of List(Of String))

    ''' <summary>
    ''' Shown only for a participant in session: True puts Shared in the status pane and on the
    ''' session notebook's object user type, False puts Private. For a moderator, or with no
    ''' session, the pane text is blanked and the value is only stored.
    ''' </summary>
    Friend Shared Property InControl() As Boolean
        Get
            Return m_InControl
        End Get
        Set(ByVal Value As Boolean)
            m_InControl = Value
            If (InSession AndAlso (Not SessionDoc.Moderator)) Then
                If m_InControl Then
                    mdiNORDEDOR.Instance.sbpSharedControl.Text = My.Resources.SharedControlOn

                    SessionDoc.ObjectUserType = ElviLio.Enums.ObjectUserType.Shared

                Else
                    mdiNORDEDOR.Instance.sbpSharedControl.Text = My.Resources.SharedControlOff
                    SessionDoc.ObjectUserType = ElviLio.Enums.ObjectUserType.Private
                End If
            Else
                mdiNORDEDOR.Instance.sbpSharedControl.Text = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' False when there is no session object.
    ''' </summary>
    Friend Shared Property ParticipantBrowsing() As Boolean
        Get
            If (SessionX Is Nothing) OrElse (Not (SessionX.bPartBrowse)) Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' With no session object the value is forced to True for the inbox flag below, so a
            ' participant's inbox is left in browsing mode.
            If SessionX IsNot Nothing Then
                SessionX.bPartBrowse = Value
            Else
                Value = True
            End If
            Dim sdoc As frmDocument = SessionDoc
            If (sdoc IsNot Nothing) AndAlso (Not (sdoc.Moderator)) Then
                ' Only a participant's inbox flag changes; a moderator's session notebook is not
                ' touched.
                If (Value) Then
                    Controls.WPFInbox.BrowserFlag = ElviLio.Enums.BrowserFlag.true
                Else
                    Controls.WPFInbox.BrowserFlag = ElviLio.Enums.BrowserFlag.false
                End If
            End If
            mdiNORDEDOR.Instance.SetMenusAndToolbarState()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True when there is no session object, whereas ParticipantBrowsing defaults to
    ''' False.
    ''' </summary>
    Friend Shared Property CanViewNonSessionNB() As Boolean
        Get
            If SessionX IsNot Nothing AndAlso Not SessionX.bCanViewNonSession Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal Value As Boolean)
            If SessionX IsNot Nothing Then
                SessionX.bCanViewNonSession = Value
            Else
                Value = True
            End If
            ' For a participant, each notebook that is not in session is activated or deactivated.
            ' It stays inactive while the synch state is synchLocked; for example, Value True with
            ' synchLocked gives Active False.
            If (Not SessionDoc Is Nothing) AndAlso (SessionDoc.Moderator = False) Then
                For Each child As Form In mdiNORDEDOR.Instance.MdiChildren
                    If TypeOf child Is frmDocument AndAlso (CType(child, frmDocument).Inboxes.dScroll Is Nothing OrElse Not CType(child, frmDocument).Inboxes.dScroll.InSession) Then

                        CType(child, frmDocument).Active = Value AndAlso NordeDor.UI.mdiNORDEDOR.MySynchState <> SynchState.synchLocked
                        ' Only the active child needs its menus and document items refreshed
                        ' straight away.
                        If child Is mdiNORDEDOR.Instance.ActiveMdiChild Then
                            mdiNORDEDOR.Instance.SetMenusAndToolbarState()
                            If TypeOf child Is frmDocument Then
                                CType(child, frmDocument).EnableDocumentItems()
                            End If

                        End If
                    End If
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' A moderator sees the group list unless HideGroupListFromParts is set and the session's own
    ''' flag is off. Anyone else, including a client with no session notebook, follows the session's
    ''' flag alone.
    ''' </summary>
    Friend Shared Property CanViewGroupList() As Boolean
        Get
            If SessionDoc IsNot Nothing Then
                If SessionDoc.Moderator Then
                    If Preferences.HideGroupListFromParts Then
                        If Not (SessionX isnot Nothing AndAlso SessionX.CanViewGroupList) Then
                            Return False
                        End If
                    End If
                    Return True
                End If
            End If
            If SessionX isnot nothing AndAlso SessionX.CanViewGroupList Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If SessionX IsNot Nothing Then
                SessionX.CanViewGroupList = Value
            End If
            If SessionDoc IsNot Nothing Then
                If SessionDoc.Moderator Then
                    ' A moderator's choice is also kept in preferences as its inverse. Setting
                    ' False stores HideGroupListFromParts True and clears the session flag, so the
                    ' getter returns False until the flag is set again.
                    Preferences.HideGroupListFromParts = Not Value
                End If
            End If
        End Set
    End Property
End Class ' ServerCon

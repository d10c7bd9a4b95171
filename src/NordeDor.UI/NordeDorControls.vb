' Keeps a strip of toggle buttons (ipButtons) that decides which of several panels fills the
' docked area, adds scroll arrows when the strip is longer than the space it has, and lets the
' private notes and chat panels float in their own FloatingTaskPane windows and come back. A
' button click goes to an Activate method, which either brings a floating window forward or calls
' the matching Select method. Each Select method first checks its CanSelect function, then brings
' its panel to the front, updates the button checks and raises ControlChanged; if the check fails
' it falls back to SelectNextTaskPane's fixed priority order. Layout work flows from UpdateLayout
' to ReCalcButtonsSize to CheckAutoScrollForButtons. While SuppressLayoutChanges is set, those
' changes are only recorded and are replayed when it is cleared. Whether a panel is undocked is
' never stored; it is read each time from whether the panel is still in Me.Controls.
Imports DevComponents.DotNetBar
Imports NordeDor.Common

Partial Public Class NordeDorControls
#Region "Events"

    ''' <summary>
    ''' Notification that the current active docking control has changed
    ''' </summary>
    ''' <param name="newControl"></param>
    ''' <remarks></remarks>
    Friend Event ControlChanged(ByVal newControl As NordeDorControlType)

    ''' <summary>
    ''' Notification that the current TaskPane is about to be redocked
    ''' </summary>
    ''' <param name="e"></param>
    Friend Event TaskPaneRedocking(ByRef e As UI.TaskPaneRedockingEventArgs)

    ''' <summary>
    ''' Notification that the task pane has redocked
    ''' </summary>
    Friend Event TaskPaneRedocked(ByRef e As TaskPaneRedockedEventArgs)


    ''' <summary>
    ''' Notification that the scroll buttons are about to do something
    ''' </summary>
    Friend Event ButtonsScrolling()

    ''' <summary>
    ''' Notification that the scroll buttons have completed whatever they were doing
    ''' </summary>
    Friend Event ButtonsScrolled()

#End Region
#Region "Enums"
    ''' <summary>
    ''' Identifies which scroll arrow is being held down. MouseDown sets it, MouseUp and the Do
    ''' methods reset it to None, and tmrHoldOver_Tick reads it to repeat the slide or to stop.
    ''' </summary>
    Private Enum ScrollButton
        None
        Left
        Right
        Top
        Bottom
    End Enum
#End Region
#Region "Public Methods"


    ''' <summary>
    ''' Sets SuppressLayoutChanges before suspending the base layout. Between this call and
    ''' ResumeLayout, CheckAutoScrollForButtons and IsVertical only record that work is pending.
    ''' </summary>
    Public Sub SuspendLayout()
        SuppressLayoutChanges = True
        MyBase.SuspendLayout()
    End Sub
    ''' <summary>
    ''' The base layout resumes first. Clearing SuppressLayoutChanges then goes through its setter,
    ''' which runs UpdateLayout once if anything was recorded while suppressed.
    ''' </summary>
    Public Overloads Sub ResumeLayout(Optional ByVal PerformLogic As Boolean = True)
        MyBase.ResumeLayout(PerformLogic)
        SuppressLayoutChanges = False

    End Sub

    ''' <summary>
    ''' When True, CheckAutoScrollForButtons and the IsVertical setter defer their layout work
    ''' instead of doing it.
    ''' </summary>
    Private m_suppressLayoutChanges As Boolean = False
    ''' <summary>
    ''' Set by CheckAutoScrollForButtons when it is skipped during suppression, so the skipped work
    ''' is redone when suppression ends.
    ''' </summary>
    Private m_hasChanged As Boolean = False
    ''' <summary>
    ''' Set when the orientation has changed and has not yet been applied. UpdateLayout re-docks the
    ''' strip and re-anchors the panels only while this is True.
    ''' </summary>
    Private m_IsVerticalChanged As Boolean = False
    Public Property SuppressLayoutChanges As Boolean
        Get
            Return m_suppressLayoutChanges
        End Get
        Set(value As Boolean)
            m_suppressLayoutChanges = value
            ' The flags are cleared only after UpdateLayout has run, because UpdateLayout needs
            ' m_IsVerticalChanged to still be True to take its re-dock branch. For example, if
            ' IsVertical is set to False while suppressed and SuppressLayoutChanges is later set
            ' to False, the strip is re-docked to the right at that point. Setting the property
            ' with nothing pending just stores the value.
            If Not m_suppressLayoutChanges And (m_hasChanged Or m_IsVerticalChanged) Then
                UpdateLayout()
                m_hasChanged = False
                m_IsVerticalChanged = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Records the pane the docked area last showed. Only the Select methods and SelectNone change
    ''' it, and each raises ControlChanged only when the value actually changes.
    ''' </summary>
    Private m_openControl As NordeDorControlType = NordeDorControlType.PrivateNotes
    ''' <summary>
    ''' The currently open control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OpenControl() As NordeDorControlType
        Get
            Return m_openControl
        End Get
        Set(ByVal value As NordeDorControlType)
            ' The setter never assigns the field directly; it routes to the matching Select
            ' method. If that pane cannot be shown docked, the value read back afterwards is
            ' whatever SelectNextTaskPane chose, which may be None. Asking for None, or for an
            ' unknown type, throws instead.
            Select Case value
                Case NordeDorControlType.Chat
                    SelectChat()
                Case NordeDorControlType.Filmstrip
                    SelectFilmstrip()
                Case NordeDorControlType.ParticipantList
                    SelectParticipantList()
                Case NordeDorControlType.PreparedNotes
                    SelectPreparedNotes()
                Case NordeDorControlType.PrivateNotes
                    SelectPrivateNotes()
                Case NordeDorControlType.WorkstationList
                    SelectWorkstationList()
                Case NordeDorControlType.AnimationTimeline
                    SelectAnimationTimeline()
                Case NordeDorControlType.OnTask
                    SelectOnTask()
                Case NordeDorControlType.None
                    Throw New Exception("Set ActiveControl failed: ActiveControl should never be set to None")
                Case Else
                    Throw New Exception("Set ActiveControl Failed: Cannot Set to Unrecognized NordeDorControlType:" & value.ToString)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' True means the strip lies horizontally, docked along the bottom, with left/right scroll
    ''' arrows. False means it stands vertically, docked on the right, with top/bottom arrows.
    ''' </summary>
    Private m_IsVertical As Boolean = True
    ''' <summary>
    ''' Indicates whether the buttons are vertically or horizontally oriented
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsVertical() As Boolean
        Get
            Return m_IsVertical
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change does anything. Without suppression, the change flag is raised
            ' just for the duration of UpdateLayout so the re-dock branch runs. With suppression,
            ' only the flag is left set, for the SuppressLayoutChanges setter to replay.
            If Not m_IsVertical = value Then
                m_IsVertical = value
                If Not m_suppressLayoutChanges Then
                    m_IsVerticalChanged = True
                    UpdateLayout()
                    m_IsVerticalChanged = False
                Else
                    m_IsVerticalChanged = True
                End If
            End If

        End Set
    End Property
#Region "Resizing"
    ''' <summary>
    ''' On Resize, Calculate the sizes of the scroll buttons if necessary. Also, selectively choose whether to show these buttons
    ''' and on which sides they should show
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The base handler runs first so that Width and Height are current when the method checks
        ' whether the strip still fits.
        MyBase.OnResize(e)
        CheckAutoScrollForButtons()
    End Sub

    ''' <summary>
    ''' Sizes the panel to the area the strip does not cover: the full width minus the strip height
    ''' in vertical mode, or the full height minus the strip width otherwise. For example, a 300x400
    ''' control with a 62-pixel strip at the bottom gives a 300x338 panel at (0,0). Anchor is
    ''' cleared before the bounds are set and reapplied afterwards, so the four-side anchoring keeps
    ''' these new margins on later resizes.
    ''' </summary>
    Private Sub ReAnchorPanel(ByRef pnl As PanelEx)
        If m_IsVertical Then
            pnl.Anchor = AnchorStyles.None
            pnl.Location = New Point(0, 0)
            pnl.Width = Me.Width
            pnl.Height = Me.Height - Me.ipButtons.Height
            pnl.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or _
                AnchorStyles.Right Or AnchorStyles.Bottom)
        Else
            pnl.Anchor = AnchorStyles.None
            pnl.Location = New Point(0, 0)
            pnl.Height = Me.Height
            pnl.Width = Me.Width - Me.ipButtons.Width
            pnl.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or _
                           AnchorStyles.Right Or AnchorStyles.Bottom)
        End If
    End Sub

    ''' <summary>
    ''' Uses the base SuspendLayout and ResumeLayout rather than this class's overloads. Those
    ''' overloads would toggle SuppressLayoutChanges, and clearing it while flags are still set
    ''' would call back into this method.
    ''' </summary>
    Private Sub UpdateLayout()
        MyBase.SuspendLayout()
        ' When the orientation has not changed, only the size recalculation at the end runs.
        If m_IsVerticalChanged Then
            If m_IsVertical Then
                'width is 62 because each control is being dynamically resized according to some automatic algorithm
                'This algorithm does not consider borders, whereas the fixed width formerly allowed detailed modifcation
                'which kept the width 62 despite borders. It is undetermined how to modify width while accounting for
                'borders, so currently the buttons are cut off on windows set to a 125% DPI.
                Me.ipButtons.Height = 62
                ' Lays the strip out horizontally along the bottom and hides the arrows of the
                ' other orientation. Whether the left/right arrows appear is left to
                ' CheckAutoScrollForButtons.
                Me.ipButtons.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal
                Me.ipButtons.Dock = DockStyle.Bottom
                Me.btnTopScroll.Visible = False
                Me.btnBottomScroll.Visible = False

            Else
                'refer to comment in above if/else branch
                Me.ipButtons.Width = 62
                Me.ipButtons.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
                Me.ipButtons.Dock = DockStyle.Right
                Me.btnLeftScroll.Visible = False
                Me.btnRightScroll.Visible = False
            End If
            ' Only PanelEx children that are still in Me.Controls are re-anchored. A panel
            ' floating in its own window is skipped here and is re-anchored by its redock handler
            ' when it returns.
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is PanelEx Then
                    ReAnchorPanel(CType(ctl, PanelEx))
                End If
            Next
        End If
        ' Layout is resumed before the recalculation so that the strip's new dock and size are in
        ' place when CheckAutoScrollForButtons compares it with the control's size.
        MyBase.ResumeLayout()
        Me.ReCalcButtonsSize() 'better to do size calculations even if size hasn't changed because container size could change
    End Sub
    'The size of all the buttons
    Private ButtonsSize As Integer = NordeDor.Common.UserPreferences.DefaultNordeDorControlsSize
    ''' <summary>
    ''' Adds up the widths (horizontal strip) or heights (vertical strip) of the visible items,
    ''' which gives the length the strip needs along its layout direction. Hidden buttons add
    ''' nothing. For example, three visible 60-pixel buttons and one hidden button give 180. Each
    ''' item is cast to ButtonItem. The sum is then used by CheckAutoScrollForButtons, so callers
    ''' that change button visibility can call this method to refresh the arrows.
    ''' </summary>
    Public Sub ReCalcButtonsSize()
        ButtonsSize = 0
        If m_IsVertical Then
            For Each i In ipButtons.Items

                Dim newbutton As ButtonItem = CType(i, ButtonItem)
                If newbutton.Visible Then
                    ButtonsSize += newbutton.Size.Width
                End If

            Next
            CheckAutoScrollForButtons()
        Else
            For Each i In ipButtons.Items
                Dim newbutton As ButtonItem = CType(i, ButtonItem)
                If newbutton.Visible Then
                    ButtonsSize += newbutton.Size.Height
                End If
            Next
            CheckAutoScrollForButtons()
            'The resize will cause recalculations of the controls, thus setting visibilities
        End If
    End Sub

    ''' <summary>
    ''' Pixels moved per step. Each MouseDown moves one step at once, and each tmrHoldOver tick
    ''' moves another step while the arrow is held.
    ''' </summary>
    Private Const SlideDistance = 25 'the slide distance in pixles
    ''' <summary>
    ''' Shared between the MouseDown and MouseUp handlers, the four Do methods and the timer tick.
    ''' None means no hold is in progress.
    ''' </summary>
    Private HeldButton As ScrollButton = ScrollButton.None

    ''' <summary>
    ''' In horizontal-strip mode it compares Width with ButtonsSize and handles three cases. If the
    ''' strip fits, an undocked strip is re-docked to the bottom and the arrows are hidden. On the
    ''' first overflow, the arrows are shown, the strip is undocked, made ButtonsSize plus one arrow
    ''' width long, and placed just after the left arrow, with the left arrow disabled. On a later
    ''' overflow, the strip is resized and repositioned and the arrow states are refreshed. For
    ''' example, Width 200, ButtonsSize 300 and a 20-pixel arrow give a 320-pixel strip starting at
    ''' x=20.
    ''' </summary>
    Private Sub CheckAutoScrollForButtons()
        If Not m_suppressLayoutChanges Then
            If m_IsVertical Then

                If Me.Width < ButtonsSize Then
                    If Me.ipButtons.Dock = DockStyle.None Then
                        Me.ipButtons.Width = ButtonsSize + Me.btnLeftScroll.Width
                        ' If the strip still runs past the right arrow, it is put back at its
                        ' starting spot after the left arrow. If there is a gap before the right
                        ' arrow, for instance after the control grew, the strip's right edge is
                        ' pulled against the right arrow. In both cases the top edge is kept at
                        ' Height minus the strip height.
                        If Me.ipButtons.Right > Me.btnRightScroll.Left Then
                            Me.ipButtons.Location = New Point(Me.btnLeftScroll.Right, Me.Height - Me.ipButtons.Height)
                        Else
                            Me.ipButtons.Location = New Point(Me.btnRightScroll.Left - Me.ipButtons.Width, Me.Height - Me.ipButtons.Height)
                        End If
                        'enable Scroll buttons
                        Me.btnRightScroll.Enabled = Me.ipButtons.Right > Me.btnRightScroll.Left
                        Me.btnLeftScroll.Enabled = Me.ipButtons.Left < Me.btnLeftScroll.Right

                    Else
                        Me.btnRightScroll.Visible = True
                        Me.btnRightScroll.Enabled = True
                        Me.btnLeftScroll.Visible = True
                        Me.btnLeftScroll.Enabled = False
                        Me.ipButtons.Dock = DockStyle.None
                        Me.ipButtons.Width = ButtonsSize + Me.btnLeftScroll.Width()
                        Me.ipButtons.Location = New Point(0 + Me.btnLeftScroll.Width, Me.Height - Me.ipButtons.Height)
                    End If
                Else
                    'hide scroll buttons
                    If Me.ipButtons.Dock = DockStyle.None Then
                        Me.btnRightScroll.Visible = False
                        Me.btnLeftScroll.Visible = False
                        Me.ipButtons.Dock = DockStyle.Bottom
                    End If

                End If

            Else
                'Vertical buttons
                If Me.Height < ButtonsSize Then
                    If Me.ipButtons.Dock = DockStyle.None Then
                        Me.ipButtons.Height = ButtonsSize + Me.btnTopScroll.Height
                        If Me.ipButtons.Bottom > Me.btnBottomScroll.Top Then
                            Me.ipButtons.Location = New Point(Me.Width - Me.ipButtons.Width, Me.btnTopScroll.Bottom)
                        Else
                            Me.ipButtons.Location = New Point(Me.Width - Me.ipButtons.Width, Me.btnBottomScroll.Top - Me.ipButtons.Height)
                        End If
                        'enable Scroll buttons
                        Me.btnBottomScroll.Enabled = Me.ipButtons.Bottom > Me.btnBottomScroll.Top
                        Me.btnTopScroll.Enabled = Me.ipButtons.Top < Me.btnTopScroll.Bottom

                    Else
                        Me.btnBottomScroll.Visible = True
                        Me.btnBottomScroll.Enabled = True
                        Me.btnTopScroll.Visible = True
                        Me.btnTopScroll.Enabled = False
                        Me.ipButtons.Dock = DockStyle.None
                        Me.ipButtons.Height = ButtonsSize + Me.btnTopScroll.Height
                        Me.ipButtons.Location = New Point(Me.Width - Me.ipButtons.Width, 0 + Me.btnTopScroll.Height)
                    End If
                Else
                    'hide scroll 
                    If Me.ipButtons.Dock = DockStyle.None Then
                        Me.btnBottomScroll.Visible = False
                        Me.btnTopScroll.Visible = False
                        Me.ipButtons.Dock = DockStyle.Right
                    End If
                End If
            End If

        Else
            ' Only records the pending work. Clearing SuppressLayoutChanges later runs
            ' UpdateLayout, whose final ReCalcButtonsSize call comes back here.
            m_hasChanged = True
        End If
    End Sub
#End Region

#End Region


#Region "Buttons"



#Region "Scroll Buttons"
    'Handles the scrolling buttons and manual scrolling
    ''' <summary>
    ''' Moves the left button MoveLeftDistance to the left if it can
    ''' moveleft/moveright
    ''' </summary>

    Private Sub btnLeftScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeftScroll.MouseDown
        ' The order matters. Listeners hear ButtonsScrolling before anything moves. HeldButton is
        ' set before the first step, so that step can end the hold if the strip is already at its
        ' limit. The timer starts last so that holding the button repeats the step.
        RaiseEvent ButtonsScrolling()
        HeldButton = ScrollButton.Left
        DoMoveLeft()
        tmrHoldOver.Enabled = True
    End Sub

    ''' <summary>
    ''' Ends the hold and stops the repeat. If a tick already ended the hold because the strip
    ''' reached its limit, that tick has also raised ButtonsScrolled, so listeners can get it from
    ''' both places for a single press.
    ''' </summary>
    Private Sub btnLeftScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeftScroll.MouseUp
        HeldButton = ScrollButton.None
        tmrHoldOver.Enabled = False
        RaiseEvent ButtonsScrolled()
    End Sub

    ''' <summary>
    ''' Same sequence as the left arrow, sliding the strip the other way through DoMoveRight.
    ''' </summary>
    Private Sub btnRightScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRightScroll.MouseDown
        RaiseEvent ButtonsScrolling()
        HeldButton = ScrollButton.Right
        DoMoveRight()
        tmrHoldOver.Enabled = True
    End Sub

    ''' <summary>
    ''' Ends the right-arrow hold the same way as the left arrow's MouseUp.
    ''' </summary>
    Private Sub btnRightScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRightScroll.MouseUp
        HeldButton = ScrollButton.None
        tmrHoldOver.Enabled = False
        RaiseEvent ButtonsScrolled()
    End Sub

    ''' <summary>
    ''' Vertical-strip counterpart of the left arrow, sliding the strip downward through DoMovetop.
    ''' </summary>
    Private Sub btnTopScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnTopScroll.MouseDown
        RaiseEvent ButtonsScrolling()
        HeldButton = ScrollButton.Top
        DoMovetop()
        tmrHoldOver.Enabled = True
    End Sub

    ''' <summary>
    ''' Ends the top-arrow hold.
    ''' </summary>
    Private Sub btnTopScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnTopScroll.MouseUp
        HeldButton = ScrollButton.None
        tmrHoldOver.Enabled = False
        RaiseEvent ButtonsScrolled()
    End Sub

    ''' <summary>
    ''' Vertical-strip counterpart of the right arrow, sliding the strip upward through
    ''' DoMovebottom.
    ''' </summary>
    Private Sub btnBottomScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBottomScroll.MouseDown
        RaiseEvent ButtonsScrolling()
        HeldButton = ScrollButton.Bottom
        DoMovebottom()
        tmrHoldOver.Enabled = True
    End Sub

    ''' <summary>
    ''' Ends the bottom-arrow hold.
    ''' </summary>
    Private Sub btnBottomScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBottomScroll.MouseUp
        HeldButton = ScrollButton.None
        tmrHoldOver.Enabled = False
        RaiseEvent ButtonsScrolled()
    End Sub

    ''' <summary>
    ''' Moves the buttons left/right/up/down
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoMoveLeft()
        ' Moves the strip right by SlideDistance to reveal buttons on its left, but never past the
        ' left arrow's right edge. For example, with that edge at 20 and the strip's Left at -10,
        ' the first step gives 15 and the next gives 20 instead of 40. At 20 the left arrow
        ' becomes disabled and a held press stops.
        Me.ipButtons.Left = IIf(Me.ipButtons.Left + SlideDistance > btnLeftScroll.Right, Me.btnLeftScroll.Right, Me.ipButtons.Left + SlideDistance)
        Me.btnRightScroll.Enabled = Me.ipButtons.Right > Me.btnRightScroll.Left
        Me.btnLeftScroll.Enabled = Me.ipButtons.Left < Me.btnLeftScroll.Right
        'if we are doing this by holding the mouse down and we have slid all the way, make sure we can't slide past it
        If HeldButton = ScrollButton.Left And btnLeftScroll.Enabled = False Then
            HeldButton = ScrollButton.None
        End If
    End Sub
    Private Sub DoMoveRight()
        ' Moves the strip left by SlideDistance, but never far enough that its right edge passes
        ' the right arrow's left edge. For example, with that edge at 180 and a 320-pixel strip,
        ' the last step sets Left to 180 - 320 = -140. The strip's right edge then sits exactly at
        ' 180 and the right arrow is disabled.
        Me.ipButtons.Left = IIf(Me.ipButtons.Right - SlideDistance < btnRightScroll.Left, Me.btnRightScroll.Left - Me.ipButtons.Width, Me.ipButtons.Left - SlideDistance)
        Me.btnRightScroll.Enabled = Me.ipButtons.Right > Me.btnRightScroll.Left
        Me.btnLeftScroll.Enabled = Me.ipButtons.Left < Me.btnLeftScroll.Right
        'if we are doing this by holding the mouse down and we have slid all the way, make sure we can't slide past it
        If HeldButton = ScrollButton.Right And btnRightScroll.Enabled = False Then
            HeldButton = ScrollButton.None
        End If
    End Sub
    Private Sub DoMovetop()
        ' Vertical form of DoMoveLeft. The strip moves down but its Top stays no greater than the
        ' top arrow's bottom edge.
        Me.ipButtons.Top = IIf(Me.ipButtons.Top + SlideDistance > btnTopScroll.Bottom, Me.btnTopScroll.Bottom, Me.ipButtons.Top + SlideDistance)
        Me.btnBottomScroll.Enabled = Me.ipButtons.Bottom > Me.btnBottomScroll.Top
        Me.btnTopScroll.Enabled = Me.ipButtons.Top < Me.btnTopScroll.Bottom
        'if we are doing this by holding the mouse down and we have slid all the way, make sure we can't slide past it
        If HeldButton = ScrollButton.Top And btnTopScroll.Enabled = False Then
            HeldButton = ScrollButton.None
        End If
    End Sub
    Private Sub DoMovebottom()
        ' Vertical form of DoMoveRight. The strip moves up but its bottom edge stays at or below
        ' the bottom arrow's top edge.
        Me.ipButtons.Top = IIf(Me.ipButtons.Bottom - SlideDistance < btnBottomScroll.Top, Me.btnBottomScroll.Top - Me.ipButtons.Height, Me.ipButtons.Top - SlideDistance)
        Me.btnBottomScroll.Enabled = Me.ipButtons.Bottom > Me.btnBottomScroll.Top
        Me.btnTopScroll.Enabled = Me.ipButtons.Top < Me.btnTopScroll.Bottom
        'if we are doing this by holding the mouse down and we have slid all the way, make sure we can't slide past it
        If HeldButton = ScrollButton.Bottom And btnBottomScroll.Enabled = False Then
            HeldButton = ScrollButton.None
        End If
    End Sub

    ''' <summary>
    ''' Repeats the held direction on every tick. Once a Do method has reset HeldButton to None at a
    ''' limit, the next tick stops the timer and raises ButtonsScrolled, which is how a hold ends
    ''' without a MouseUp.
    ''' </summary>
    Private Sub tmrHoldOver_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrHoldOver.Tick
        Select Case HeldButton
            Case ScrollButton.None
                tmrHoldOver.Enabled = False
                RaiseEvent ButtonsScrolled()
            Case ScrollButton.Left
                DoMoveLeft()
            Case ScrollButton.Right
                DoMoveRight()
            Case ScrollButton.Top
                DoMovetop()
            Case ScrollButton.Bottom
                DoMovebottom()
            Case Else
                Throw New Exception("Error with NordedorControlsButtonAutoScroll: Unrecognized Scrollbutton" & HeldButton)
        End Select
    End Sub

#End Region
#End Region

#Region "Control Selection"
    ''' <summary>
    ''' Checks if current control is able to be opened, and if not chooses another control using some priority algorithm
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SelectNextTaskPane()
        ' Picks the first pane, in this fixed order, that its CanSelect check allows. The
        ' participant list is gated by CanSelectSessionList and the workstation list by
        ' CanSelectMonitorList. This cannot loop: a Select method falls back here only when its
        ' own check fails, and this method only calls a Select method whose check has just passed.
        ' If every pane is hidden, disabled or floating, the result is SelectNone.
        If CanSelectPrivateNotes() Then
            SelectPrivateNotes()
        ElseIf CanSelectChat() Then
            SelectChat()
        ElseIf CanSelectFilmstrip() Then
            SelectFilmstrip()
        ElseIf CanSelectPreparedNotes() Then
            SelectPreparedNotes()
        ElseIf CanSelectSessionList() Then
            SelectParticipantList()
        ElseIf CanSelectMonitorList() Then
            SelectWorkstationList()
        ElseIf CanSelectAnimationTimeline() Then
            SelectAnimationTimeline()
        ElseIf CanSelectOnTask() Then
            SelectOnTask()
        Else : SelectNone()
        End If
    End Sub

#Region "Select Control"

    ''' <summary>
    ''' Shows the blank pnlNone and unchecks every item in the strip, each of which is cast to
    ''' ButtonItem. This is the only place m_openControl becomes None, and ControlChanged is raised
    ''' only if it was not None already.
    ''' </summary>
    Private Sub SelectNone()
        pnlNone.BringToFront()
        For Each btn As ButtonItem In Me.ipButtons.Items
            btn.Checked = False
        Next
        If Not m_openControl = NordeDorControlType.None Then
            m_openControl = NordeDorControlType.None
            RaiseEvent ControlChanged(NordeDorControlType.None)
        End If
    End Sub

    ''' <summary>
    ''' Unchecks the eight pane buttons by name. The Select methods call it before checking their
    ''' own button, so only one button is ever left checked.
    ''' </summary>
    Private Sub UncheckAllButtons()
        btnPrivateNotes.Checked = False
        btnParticipantList.Checked = False
        btnChat.Checked = False
        btnFilmstrip.Checked = False
        btnPreparedNotes.Checked = False
        btnWorkstationList.Checked = False
        btnAnimationTimeline.Checked = False
        btnOnTask.Checked = False

    End Sub
    ''' <summary>
    ''' This is the pattern all the Select methods follow: check, bring the panel forward, leave
    ''' only this button checked, then raise ControlChanged on a change. It also unchecks this
    ''' pane's main-window menu item, which UndockControl checks while the pane is floating.
    ''' </summary>
    Private Sub SelectPrivateNotes()
        If CanSelectPrivateNotes() Then
            pnlPrivateNotes.BringToFront()
            UncheckAllButtons()
            btnPrivateNotes.Checked = True
            If mdiNORDEDOR.Instance IsNot Nothing Then mdiNORDEDOR.Instance.mnuPrivateNotes.Checked = False
            If Not m_openControl = NordeDorControlType.PrivateNotes Then
                m_openControl = NordeDorControlType.PrivateNotes
                RaiseEvent ControlChanged(NordeDorControlType.PrivateNotes)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub
    ''' <summary>
    ''' Gated by CanSelectSessionList, the same check SelectNextTaskPane uses for this pane.
    ''' </summary>
    Private Sub SelectParticipantList()
        If CanSelectSessionList() Then
            pnlParticipantList.BringToFront()
            UncheckAllButtons()
            btnParticipantList.Checked = True
            If Not m_openControl = NordeDorControlType.ParticipantList Then
                m_openControl = NordeDorControlType.ParticipantList
                RaiseEvent ControlChanged(NordeDorControlType.ParticipantList)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub
    Private Sub SelectChat()
        If CanSelectChat() Then
            Dim thisType As Integer = 0
            'Lets make sure that the special boolean options that control how these controls operate (depending on context )
            'are set correctly now that we're activating this control

            Dim toggle As ChatToggle = Me.btnChat.Tag 'if this is never initialized, everything will be false
            ' The ChatToggle flags in btnChat.Tag decide which chat control is handed to the main
            ' window's ExpandableNordeDorControls1.Chat. With the session flag, the session
            ' document's control is used, but only while in a session that has a document. The
            ' monitor flag is looked at only when the session flag is False. With neither flag,
            ' only the docked panel is shown.
            If toggle.session Then
                If ServerCon.InSession AndAlso ServerCon.SessionDoc IsNot Nothing Then
                    ServerCon.SessionDoc.Activate()
                    mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Chat = ServerCon.SessionDoc.ChatControl
                    ServerCon.SessionDoc.ChatControl.Invalidate()
                End If

            ElseIf toggle.monitor Then
                ' Activates the frmMonitor2 instance and takes its chat control only when that
                ' form exists and is not already the active MDI child. The chat control is passed
                ' on only if it is not Nothing.
                If Not (TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmMonitor2) AndAlso (Not frmMonitor2.Instance Is Nothing) Then
                    frmMonitor2.Instance.Activate()

                    If Not frmMonitor2.Instance.ChatControl Is Nothing Then
                        mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Chat = frmMonitor2.Instance.ChatControl
                        frmMonitor2.Instance.ChatControl.Invalidate()
                    End If
                End If
            End If
            pnlChat.BringToFront()
            UncheckAllButtons()
            btnChat.Checked = True
            ' Unchecks the chat menu item, mirroring UndockControl, which checks it while chat is
            ' floating.
            If mdiNORDEDOR.Instance IsNot Nothing Then mdiNORDEDOR.Instance.mnuChat.Checked = False

            If Not m_openControl = NordeDorControlType.Chat Then
                m_openControl = NordeDorControlType.Chat
                RaiseEvent ControlChanged(NordeDorControlType.Chat)
            End If

        Else : SelectNextTaskPane()
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as SelectPrivateNotes, without a menu item to update.
    ''' </summary>
    Private Sub SelectFilmstrip()
        If CanSelectFilmstrip() Then
            pnlFilmstrip.BringToFront()
            UncheckAllButtons()
            btnFilmstrip.Checked = True
            If Not m_openControl = NordeDorControlType.Filmstrip Then
                m_openControl = NordeDorControlType.Filmstrip
                RaiseEvent ControlChanged(NordeDorControlType.Filmstrip)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub
    ''' <summary>
    ''' Same pattern, for prepared notes.
    ''' </summary>
    Private Sub SelectPreparedNotes()
        If CanSelectPreparedNotes() Then
            pnlPreparedNotes.BringToFront()
            UncheckAllButtons()
            btnPreparedNotes.Checked = True
            If Not m_openControl = NordeDorControlType.PreparedNotes Then
                m_openControl = NordeDorControlType.PreparedNotes
                RaiseEvent ControlChanged(NordeDorControlType.PreparedNotes)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub

    ''' <summary>
    ''' Gated by CanSelectMonitorList, matching the order used in SelectNextTaskPane.
    ''' </summary>
    Private Sub SelectWorkstationList()
        If CanSelectMonitorList() Then
            pnlWorkstationList.BringToFront()
            UncheckAllButtons()
            btnWorkstationList.Checked = True
            If Not m_openControl = NordeDorControlType.WorkstationList Then
                m_openControl = NordeDorControlType.WorkstationList
                RaiseEvent ControlChanged(NordeDorControlType.WorkstationList)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the animation timeline.
    ''' </summary>
    Private Sub SelectAnimationTimeline()
        If CanSelectAnimationTimeline() Then
            pnlAnimationTimeline.BringToFront()
            UncheckAllButtons()
            btnAnimationTimeline.Checked = True
            If Not m_openControl = NordeDorControlType.AnimationTimeline Then
                m_openControl = NordeDorControlType.AnimationTimeline
                RaiseEvent ControlChanged(NordeDorControlType.AnimationTimeline)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the on-task pane.
    ''' </summary>
    Private Sub SelectOnTask()
        If CanSelectOnTask() Then
            pnlOnTask.BringToFront()
            UncheckAllButtons()
            btnOnTask.Checked = True
            If Not m_openControl = NordeDorControlType.OnTask Then
                m_openControl = NordeDorControlType.OnTask
                RaiseEvent ControlChanged(NordeDorControlType.OnTask)
            End If
        Else : SelectNextTaskPane()
        End If
    End Sub
#End Region
#Region "Wire-up Clicks"

    ''' <summary>
    ''' All the strip button clicks go through the Activate methods rather than the Select methods,
    ''' so clicking the button of a floating pane brings that window forward instead of trying to
    ''' show it docked.
    ''' </summary>
    Private Sub btnPrivateNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrivateNotes.Click
        ActivatePrivateNotes()
    End Sub
    Private Sub btnParticipantList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParticipantList.Click
        ActivateSessionList()
    End Sub
    Private Sub btnChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChat.Click
        ActivateChat()
    End Sub
    Private Sub btnFilmstrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilmstrip.Click
        ActivateFilmstrip()
    End Sub
    Private Sub btnPreparedNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreparedNotes.Click
        ActivatePreparedNotes()
    End Sub

    Private Sub btnWorkstationList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWorkstationList.Click
        ActivateMonitorList()
    End Sub

    Private Sub btnAnimationTimeline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnimationTimeline.Click
        ActivateAnimationTimeline()
    End Sub

    Private Sub btnOnTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOnTask.Click
        ActivateOnTask()
    End Sub

    ''' <summary>
    ''' The public entry point for showing a pane by type. Unlike the OpenControl setter, it does
    ''' not throw for None or an unknown type: it logs the call with a stack trace and falls back to
    ''' SelectNextTaskPane.
    ''' </summary>
    Public Sub ActivateControl(ByVal ctrl As NordeDorControlType)
        Select Case ctrl
            Case NordeDorControlType.Chat
                ActivateChat()
            Case NordeDorControlType.Filmstrip
                ActivateFilmstrip()
            Case NordeDorControlType.ParticipantList
                ActivateSessionList()
            Case NordeDorControlType.PreparedNotes
                ActivatePreparedNotes()
            Case NordeDorControlType.PrivateNotes
                ActivatePrivateNotes()
            Case NordeDorControlType.WorkstationList
                ActivateMonitorList()
            Case NordeDorControlType.AnimationTimeline
                ActivateAnimationTimeline()
            Case NordeDorControlType.OnTask
                ActivateOnTask()
            Case Else
                Log.WriteError("Cannot Activate Control " & ctrl.ToString & " at " & New StackTrace().ToString)
                SelectNextTaskPane()
        End Select
    End Sub
    ''' <summary>
    ''' bring to front if undocked; redock if docked
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActivatePrivateNotes()
        ' While floating, the panel's parent is its FloatingTaskPane. The window is restored first
        ' if it is minimized, because Activate alone does not un-minimize it. Only private notes
        ' and chat get this restore step.
        If PrivateNotesIsUndocked Then
            Dim floatingPane As FloatingTaskPane = pnlPrivateNotes.Parent
            If floatingPane.WindowState = Windows.Forms.FormWindowState.Minimized Then
                floatingPane.WindowState = Windows.Forms.FormWindowState.Normal
            End If
            floatingPane.Activate()
        Else
            SelectPrivateNotes()
        End If
    End Sub
    ''' <summary>
    ''' Floating panes are only activated here. If the window is minimized, it stays minimized.
    ''' </summary>
    Private Sub ActivateSessionList()
        If ParticipantListIsUndocked Then
            CType(pnlParticipantList.Parent, FloatingTaskPane).Activate()
        Else
            SelectParticipantList()
        End If
    End Sub

    ''' <summary>
    ''' Same restore-then-activate handling as private notes.
    ''' </summary>
    Private Sub ActivateChat()
        If ChatIsUndocked Then
            Dim floatingPane As FloatingTaskPane = pnlChat.Parent
            If floatingPane.WindowState = Windows.Forms.FormWindowState.Minimized Then
                floatingPane.WindowState = Windows.Forms.FormWindowState.Normal
            End If
            floatingPane.Activate()
        Else
            SelectChat()
        End If
    End Sub
    ''' <summary>
    ''' Same handling as the participant list.
    ''' </summary>
    Private Sub ActivateFilmstrip()
        If FilmstripIsUndocked Then
            CType(pnlFilmstrip.Parent, FloatingTaskPane).Activate()
        Else
            SelectFilmstrip()
        End If
    End Sub
    ''' <summary>
    ''' Same handling as the participant list.
    ''' </summary>
    Private Sub ActivatePreparedNotes()
        If PreparedNotesIsUndocked Then
            CType(pnlPreparedNotes.Parent, FloatingTaskPane).Activate()
        Else
            SelectPreparedNotes()
        End If
    End Sub

    ''' <summary>
    ''' Same handling, for the workstation list.
    ''' </summary>
    Private Sub ActivateMonitorList()
        If WorkstationListIsUndocked Then
            CType(pnlWorkstationList.Parent, FloatingTaskPane).Activate()
        Else
            SelectWorkstationList()
        End If
    End Sub

    ''' <summary>
    ''' Same handling, for the animation timeline.
    ''' </summary>
    Private Sub ActivateAnimationTimeline()
        If AnimationTimelineIsUndocked Then
            CType(pnlAnimationTimeline.Parent, FloatingTaskPane).Activate()
        Else
            SelectAnimationTimeline()
        End If
    End Sub

    ''' <summary>
    ''' Same handling, for the on-task pane.
    ''' </summary>
    Private Sub ActivateOnTask()
        If OnTaskIsUndocked Then
            CType(pnlOnTask.Parent, FloatingTaskPane).Activate()
        Else
            SelectOnTask()
        End If
    End Sub

    ''' <summary>
    ''' A pane can be shown in the docked area only when its button is visible and enabled and its
    ''' panel is still a child of this control. A floating pane therefore always counts as not
    ''' selectable.
    ''' </summary>
    Public Function CanSelectPrivateNotes() As Boolean
        If btnPrivateNotes.Visible AndAlso btnPrivateNotes.Enabled AndAlso Not PrivateNotesIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, for chat.
    ''' </summary>
    Public Function CanSelectChat() As Boolean
        If btnChat.Visible AndAlso btnChat.Enabled AndAlso Not ChatIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, for the filmstrip.
    ''' </summary>
    Public Function CanSelectFilmstrip() As Boolean
        If btnFilmstrip.Visible AndAlso btnFilmstrip.Enabled AndAlso Not FilmstripIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, for prepared notes.
    ''' </summary>
    Public Function CanSelectPreparedNotes() As Boolean
        If btnPreparedNotes.Visible AndAlso btnPreparedNotes.Enabled AndAlso Not PreparedNotesIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, checked against the participant list button and panel.
    ''' </summary>
    Public Function CanSelectSessionList() As Boolean
        If btnParticipantList.Visible AndAlso btnParticipantList.Enabled AndAlso Not ParticipantListIsUndocked Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same three conditions, checked against the workstation list button and panel.
    ''' </summary>
    Public Function CanSelectMonitorList() As Boolean
        If btnWorkstationList.Visible AndAlso btnWorkstationList.Enabled AndAlso Not WorkstationListIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, for the animation timeline.
    ''' </summary>
    Public Function CanSelectAnimationTimeline() As Boolean
        If btnAnimationTimeline.Visible AndAlso btnAnimationTimeline.Enabled AndAlso Not AnimationTimelineIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three conditions, for the on-task pane.
    ''' </summary>
    Public Function CanSelectOnTask() As Boolean
        If btnOnTask.Visible AndAlso btnOnTask.Enabled AndAlso Not OnTaskIsUndocked Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True unconditionally, because the blank panel is always available.
    ''' </summary>
    Public Function CanSelectNone() As Boolean
        Return True
    End Function


#End Region
#End Region

#Region "Docking/Undocking"
    ''' <summary>
    ''' DOCKING AND UNDOCKING SECTION
    ''' </summary>
    ''' <remarks></remarks>

#Region "Helpers"

    ''' <summary>
    ''' Returns True when the pane that is currently open can no longer be shown docked, for example
    ''' just after it has been floated or its button disabled. None always returns True, so any pane
    ''' that has become available will be picked. An unrecognized type is logged and also returns
    ''' True.
    ''' </summary>
    Public Function ShouldSelectNext() As Boolean
        Select Case m_openControl
            Case NordeDorControlType.Chat
                Return Not CanSelectChat()
            Case NordeDorControlType.Filmstrip
                Return Not CanSelectFilmstrip()
            Case NordeDorControlType.ParticipantList
                Return Not CanSelectSessionList()
            Case NordeDorControlType.PreparedNotes
                Return Not CanSelectPreparedNotes()
            Case NordeDorControlType.PrivateNotes
                Return Not CanSelectPrivateNotes()
            Case NordeDorControlType.WorkstationList
                Return Not CanSelectMonitorList()
            Case NordeDorControlType.AnimationTimeline
                Return Not CanSelectAnimationTimeline()
            Case NordeDorControlType.OnTask
                Return Not CanSelectOnTask()
            Case NordeDorControlType.None
                Return True
            Case Else
                Log.WriteError("Functionality not implemented for this NordeDorControlType:" & OpenControl.ToString)
                Return True
        End Select
    End Function

#End Region
#Region "Redock"
    ''' <summary>
    ''' Runs as the FormClosed handler of the floating window. TaskPaneRedocking is raised first so
    ''' listeners can set DontCollapse. The panel is then re-anchored to fill the docked area and
    ''' selected, and the handler is detached from the closed form. TaskPaneRedocked is raised last
    ''' with Collapse set to the opposite of DontCollapse; for example, a listener that sets
    ''' DontCollapse to True gets Collapse False.
    ''' </summary>
    Private Sub OnRedockPrivateNotes(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Dim EvtArgs As New TaskPaneRedockingEventArgs(NordeDorControlType.PrivateNotes)
        RaiseEvent TaskPaneRedocking(EvtArgs)
        ReAnchorPanel(pnlPrivateNotes)
        SelectPrivateNotes()
        RemoveHandler CType(sender, FloatingTaskPane).FormClosed, AddressOf OnRedockPrivateNotes
        RaiseEvent TaskPaneRedocked(New TaskPaneRedockedEventArgs(NordeDorControlType.PrivateNotes, Not EvtArgs.DontCollapse) With {.Collapse = Not EvtArgs.DontCollapse})
    End Sub


    ''' <summary>
    ''' Same redock sequence, for the chat panel. Selecting chat here also reapplies the ChatToggle
    ''' handling in SelectChat.
    ''' </summary>
    Private Sub OnRedockChat(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Dim EvtArgs As New TaskPaneRedockingEventArgs(NordeDorControlType.Chat)
        RaiseEvent TaskPaneRedocking(EvtArgs)
        ReAnchorPanel(pnlChat)
        SelectChat()
        RemoveHandler CType(sender, FloatingTaskPane).FormClosed, AddressOf OnRedockChat
        RaiseEvent TaskPaneRedocked(New TaskPaneRedockedEventArgs(NordeDorControlType.Chat, Not EvtArgs.DontCollapse) With {.Collapse = Not EvtArgs.DontCollapse})
    End Sub

    ''' <summary>
    ''' Closes the FloatingTaskPane, which redocks the Task Pane
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DockPrivateNotes()
        ' Closing the floating window raises FormClosed, and the OnRedock handler attached in
        ' UndockPane does the actual redocking. The panel's parent is cast to FloatingTaskPane, so
        ' callers check PrivateNotesIsUndocked first, as DockAll and btnPrivateNotes_change do.
        Dim tp As FloatingTaskPane = pnlPrivateNotes.Parent
        tp.Close()
    End Sub
    ''' <summary>
    ''' Same close-to-redock path, for chat, guarded by ChatIsUndocked in its callers.
    ''' </summary>
    Public Sub DockChat()
        Dim tp As FloatingTaskPane = pnlChat.Parent
        tp.Close()
    End Sub

#End Region

#Region "Undock"

    ''' <summary>
    ''' Wraps the panel in a new FloatingTaskPane with a minimum size of 350x175 and sets the border
    ''' text after the window is shown. It attaches the given redock handler to FormClosed, so
    ''' closing the window brings the panel back. ShouldSelectNext then decides whether the docked
    ''' area must switch to another pane, and the pane's button is unchecked.
    ''' </summary>
    Private Sub UndockPane(ByRef btn As ButtonItem, ByRef pnl As PanelEx, ByRef del As System.Windows.Forms.FormClosedEventHandler, ByRef theText As String)

        Dim newForm As New FloatingTaskPane(pnl)
        newForm.MinimumSize = New Size(350, 175)
        newForm.Show()
        newForm.BorderText = theText
        AddHandler newForm.FormClosed, del

        If Me.ShouldSelectNext Then
            Me.SelectNextTaskPane()
        End If
        btn.Checked = False
    End Sub
    ''' <summary>
    ''' Only private notes and chat can float; any other type throws. Nothing happens if the pane's
    ''' button is disabled. After undocking, the matching main-window menu item is checked; the
    ''' Select methods clear it again when the pane is shown docked.
    ''' </summary>
    Friend Sub UndockControl(ByVal Ctrl As NordeDorControlType)
        Select Case Ctrl
            Case NordeDorControlType.PrivateNotes
                If btnPrivateNotes.Enabled Then
                    UndockPane(btnPrivateNotes, pnlPrivateNotes, AddressOf OnRedockPrivateNotes, My.Resources.PrivateNotes)
                    If mdiNORDEDOR.Instance IsNot Nothing Then mdiNORDEDOR.Instance.mnuPrivateNotes.Checked = True
                End If
            Case NordeDorControlType.Chat
                If btnChat.Enabled Then
                    UndockPane(btnChat, pnlChat, AddressOf OnRedockChat, Me.ChatText)
                    If mdiNORDEDOR.Instance IsNot Nothing Then mdiNORDEDOR.Instance.mnuChat.Checked = True
                End If
            Case Else
                Throw New Exception("Functionality not implemented for undocking this ControlType")
        End Select

    End Sub

    ''' <summary>
    ''' Holds the caption used for the floating chat window. Setting ChatText while chat is floating
    ''' updates the open window's border text straight away.
    ''' </summary>
    Private m_ChatText As String = My.Resources.Chat
    Public Property ChatText As String
        Get
            Return m_ChatText
        End Get
        Set(value As String)
            m_ChatText = value
            If ChatIsUndocked Then
                CType(pnlChat.Parent, FloatingTaskPane).BorderText = value
            End If
        End Set
    End Property

#End Region
#End Region

#Region "IsUndocked Queries"
    ''' <summary>
    ''' Dispatches to the per-pane IsUndocked properties. For None or an unknown type it logs with a
    ''' stack trace and returns False.
    ''' </summary>
    Public Function ControlIsUndocked(ByVal type As NordeDorControlType) As Boolean

        Select Case type
            Case NordeDorControlType.Chat
                Return Me.ChatIsUndocked
            Case NordeDorControlType.Filmstrip
                Return Me.FilmstripIsUndocked
            Case NordeDorControlType.ParticipantList
                Return Me.ParticipantListIsUndocked
            Case NordeDorControlType.PreparedNotes
                Return Me.PreparedNotesIsUndocked
            Case NordeDorControlType.PrivateNotes
                Return Me.PrivateNotesIsUndocked
            Case NordeDorControlType.WorkstationList
                Return Me.WorkstationListIsUndocked
            Case NordeDorControlType.AnimationTimeline
                Return Me.AnimationTimelineIsUndocked
            Case NordeDorControlType.OnTask
                Return Me.OnTaskIsUndocked
            Case Else
                Log.WriteError("Cannot determine undocked-ness of control " & type.ToString & " at " & New StackTrace().ToString)
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Undocked is derived rather than stored: it is True whenever the panel is not a direct child
    ''' of this control, so there is no flag to keep in step with the floating windows.
    ''' </summary>
    Public ReadOnly Property PrivateNotesIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlPrivateNotes)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for chat.
    ''' </summary>
    Public ReadOnly Property ChatIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlChat)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for the filmstrip.
    ''' </summary>
    Public ReadOnly Property FilmstripIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlFilmstrip)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for prepared notes.
    ''' </summary>
    Public ReadOnly Property PreparedNotesIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlPreparedNotes)
        End Get
    End Property


    ''' <summary>
    ''' Same derivation, for the participant list.
    ''' </summary>
    Public ReadOnly Property ParticipantListIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlParticipantList)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for the workstation list.
    ''' </summary>
    Public ReadOnly Property WorkstationListIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlWorkstationList)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for the animation timeline.
    ''' </summary>
    Public ReadOnly Property AnimationTimelineIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlAnimationTimeline)
        End Get
    End Property

    ''' <summary>
    ''' Same derivation, for the on-task pane.
    ''' </summary>
    Public ReadOnly Property OnTaskIsUndocked() As Boolean
        Get
            Return Not Me.Controls.Contains(Me.pnlOnTask)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Closes the floating chat and private notes windows when they are open, and each one redocks
    ''' through its FormClosed handler.
    ''' </summary>
    Public Sub DockAll()
        If ParticipantListIsUndocked Then
        End If
        If ChatIsUndocked Then
            DockChat()
        End If
        If PrivateNotesIsUndocked Then
            DockPrivateNotes()
        End If
        If PreparedNotesIsUndocked Then
        End If
        If FilmstripIsUndocked Then
        End If
        If WorkstationListIsUndocked Then
        End If
        If AnimationTimelineIsUndocked Then
        End If
    End Sub


    ''' <summary>
    ''' Runs when the button's Enabled or Visible changes. Only a disabled button has an effect: a
    ''' floating private notes window is then closed so the panel returns. A visibility change while
    ''' the button stays enabled does nothing.
    ''' </summary>
    Private Sub btnPrivateNotes_change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrivateNotes.EnabledChanged, btnPrivateNotes.VisibleChanged
        If Not btnPrivateNotes.Enabled Then
            If PrivateNotesIsUndocked Then DockPrivateNotes()
        End If
    End Sub

    ''' <summary>
    ''' Same rule for chat: disabling the button closes a floating chat window so the panel redocks.
    ''' </summary>
    Private Sub btnChat_change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChat.EnabledChanged, btnChat.VisibleChanged
        If Not btnChat.Enabled Then
            If ChatIsUndocked Then DockChat()
        End If
    End Sub

    ''' <summary>
    ''' TryCast is used because while the pane is docked its parent is not a FloatingTaskPane. In
    ''' that case the property returns False rather than failing.
    ''' </summary>
    Public ReadOnly Property PrivateNotesMinimized As Boolean
        Get
            Dim pnFrameWrap As FloatingTaskPane = TryCast(pnlPrivateNotes.Parent, FloatingTaskPane)
            If pnFrameWrap IsNot Nothing AndAlso pnFrameWrap.WindowState = FormWindowState.Minimized Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Puts a ChatToggle in btnChat.Tag, because SelectChat reads its session and monitor flags
    ''' from that Tag every time chat is selected.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        btnChat.Tag = New ChatToggle
    End Sub
End Class

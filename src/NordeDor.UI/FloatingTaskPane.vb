' A form that temporarily hosts a PanelEx taken from another container and hands it back to that
' container when the form closes. The constructor records the panel's original parent, restores a
' size saved in the panel's Tag, and fills the form with the panel. FormClosing writes the form
' size back into Tag and re-adds the panel to the recorded parent. ProcessCmdKey first offers each
' command key to the main window's handler. If that leaves the key unhandled, it maps function
' keys and Ctrl, Ctrl+Shift and Shift+Alt combinations to clicks on the main window's buttons and
' menu items, and otherwise falls back to base key processing.
Imports DevComponents.DotNetBar
Imports NordeDor.Common

Public Class FloatingTaskPane

    ''' <summary>
    ''' The hosted panel, set once in the constructor and used again in FormClosing.
    ''' </summary>
    Dim thePanel As PanelEx

    Public Sub New(ByRef newPanel As PanelEx)
        InitializeComponent()

        thePanel = newPanel
        ' Tag carries this form's last size between floating sessions, since FormClosing writes
        ' it. A Tag of any other type is ignored and the designer size is kept.
        If thePanel.Tag IsNot Nothing AndAlso TypeOf (thePanel.Tag) Is Size Then
            Me.Size = CType(thePanel.Tag, Size)
        End If
        ' Anchor None with Dock Fill makes the panel fill this form, whatever anchoring it had in
        ' its original container.
        thePanel.Anchor = AnchorStyles.None
        thePanel.Dock = DockStyle.Fill
        ' This check comes after the Anchor and Dock changes, so a panel rejected here keeps Fill
        ' docking.
        If TypeOf (thePanel.Parent) Is FloatingTaskPane Then
            Throw New Exception("Invalid Parent Type: FloatingTaskPane cannot accept a control from another FloatingTaskPane")
        End If
        ' The parent must be captured before Controls.Add below, because adding the panel to this
        ' form changes its Parent.
        OwnerControl = thePanel.Parent

        ' Adding the panel here removes it from its original parent's Controls collection, since a
        ' control has only one parent.
        Me.Controls.Add(thePanel)
    End Sub

    ' Subscribes to forms FormClosing event to place pane back into its tab 
    Private Sub FloatingTaskPane_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Storing the size in Tag lets the next FloatingTaskPane built for this panel reopen at
        ' the same size through the check in the constructor.
        thePanel.Tag = Me.Size
        ' Docking is cleared for the original container, but Anchor stays None as the constructor
        ' left it.
        thePanel.Dock = DockStyle.None

        ' This moves the panel out of this form and back to the parent recorded at construction,
        ' so the panel needs to have had a parent then.
        OwnerControl.Controls.Add(thePanel)
    End Sub

    ''' <summary>
    ''' A VB field is class-scoped, so declaring it after the constructor and FormClosing still
    ''' works.
    ''' </summary>
    Dim OwnerControl As Control

    ''' <summary>
    ''' An alias for the form's caption.
    ''' </summary>
    Public Property BorderText As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    ' Handles FloatingTaskPanes KeyPressEvents, calling mdiNordeDor's public KeyPressEventHandler.
    ' If MdiNordedor doesn't handle the event, then we handle it here.
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' keyData is split into KeyCode and modifier flags. For example, Ctrl+Shift+Q gives
        ' Control and Shift True, Alt False and KeyCode Q, which selects the pen branch below.
        Dim e As New KeyEventArgs(keyData)
        ' The main window's handler gets first chance. If it sets Handled, none of the mappings
        ' below run.
        mdiNORDEDOR.Instance.KeyPressEventHandler(Me, e)
        Try
            If e.Handled = False Then
                ' Each modifier branch sets Handled True up front and Case Else resets it, so only
                ' listed keys are consumed.
                If e.Control = False And e.Shift = False And e.Alt = False Then
                    e.Handled = True
                    Select Case e.KeyCode
                        Case Keys.F2
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.Navigation)
                        Case Keys.F3
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.Roster)

                        Case Keys.F5
                            mdiNORDEDOR.Instance.bRefresh.RaiseClick()
                            ' After the refresh click, focus is returned to this floating form.
                            Me.Activate()
                        Case Keys.F6
                            mdiNORDEDOR.Instance.mnuStartPage.RaiseClick()
                        Case Keys.F7
                            ' F7 starts a session when none is active and otherwise goes to the
                            ' session home.
                            If Not ServerCon.InSession Then
                                mdiNORDEDOR.Instance.bStartSession.RaiseClick()
                            Else
                                mdiNORDEDOR.Instance.btnGoToSessionHome.RaiseClick()
                            End If
                        Case Keys.F8

                            ' F8 starts the monitor only while frmMonitor2.Instance is Nothing,
                            ' and otherwise goes to the monitor home.
                            If frmMonitor2.Instance Is Nothing Then
                                mdiNORDEDOR.Instance.bStartMCR.RaiseClick()
                            Else
                                mdiNORDEDOR.Instance.btnGoToMonitorHome.RaiseClick()
                            End If

                        Case Keys.F9
                            If ServerCon.SignedOn Then
                                mdiNORDEDOR.Instance.mnuSignOff.RaiseClick()
                            Else
                                mdiNORDEDOR.Instance.mnuSignOn.RaiseClick()
                            End If
                        Case Keys.F11
                            mdiNORDEDOR.Instance.bFullScreen.RaiseClick()
                        Case Keys.F12
                            mdiNORDEDOR.Instance.mnuSaveAs.RaiseClick()
                        Case Else
                            e.Handled = False
                    End Select
                ElseIf e.Control = True And e.Shift = False And e.Alt = False Then
                    e.Handled = True
                    Select Case e.KeyCode
                        Case Keys.X 'cut
                            mdiNORDEDOR.Instance.bCut.RaiseClick()

                        Case Keys.C 'copy
                            mdiNORDEDOR.Instance.bCopy.RaiseClick()

                        Case Keys.V 'paste
                            mdiNORDEDOR.Instance.bPaste.RaiseClick()
                        Case Keys.S 'save tablet notebook
                            mdiNORDEDOR.Instance.bSave.RaiseClick()
                        Case Keys.O 'open tabletnotebook
                            mdiNORDEDOR.Instance.bOpen.RaiseClick()
                        Case Keys.N 'new
                            mdiNORDEDOR.Instance.bNewNotebook.RaiseClick()
                        Case Keys.F  'search
                            mdiNORDEDOR.Instance.mnuFindText.RaiseClick()
                        Case Keys.R 'replay
                            mdiNORDEDOR.Instance.mnuReplay.RaiseClick()
                        Case Keys.P  'print
                            mdiNORDEDOR.Instance.mnuPrint.RaiseClick() 'current tablet notebook
                        Case Keys.J
                            mdiNORDEDOR.Instance.mnuJumpToPanel.RaiseClick()
                            'Past Changes
                        Case Keys.Z
                            ' Ctrl+Z clicks undo only when the active MDI child is an frmDocument
                            ' and no student margin rich text box is active. In every other case
                            ' the key is still consumed, because Handled is already True.
                            Dim activeDoc = TryCast(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
                            If activeDoc Is Nothing Then Exit Select
                            If mdiNORDEDOR.Instance.StudentMargin.activeRichTextBox Is Nothing Then
                                mdiNORDEDOR.Instance.bUndo.RaiseClick()
                            End If
                            'F2: Private Notes
                        Case Keys.F2
                            mdiNORDEDOR.Instance.mnuPrivateNotes.RaiseClick()
                            'F3: Chat
                        Case Keys.F3
                            mdiNORDEDOR.Instance.mnuChat.RaiseClick()
                        Case Keys.F7
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.DocumentLock)
                        Case Keys.F8
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.InPlaceGradingContainer)
                        Case Keys.F12
                            ' Outside a session, Ctrl+F12 does nothing but is still consumed.
                            If ServerCon.InSession Then
                                mdiNORDEDOR.Instance.Synchronize()
                            End If


                        Case Else
                            e.Handled = False
                    End Select
                ElseIf e.Control = True And e.Shift = True And e.Alt = False Then
                    'Special Keys
                    e.Handled = True
                    Select Case e.KeyCode
                        'Pen (CTRL+SHIFT+Q): pen
                        Case Keys.Q
                            mdiNORDEDOR.Instance.bPen.RaiseClick()
                        Case Keys.E
                            mdiNORDEDOR.Instance.bEraser.RaiseClick()
                        Case Keys.R
                            mdiNORDEDOR.Instance.bHighlighter.RaiseClick()
                        Case Keys.W
                            mdiNORDEDOR.Instance.bTextMode.RaiseClick()
                        Case Keys.P
                            mdiNORDEDOR.Instance.mnuProjectorMode.RaiseClick()
                        Case Keys.D
                            mdiNORDEDOR.Instance.mnuDeletePanel.RaiseClick()
                        Case Keys.A
                            mdiNORDEDOR.Instance.mnuSelectPanel.RaiseClick()
                        Case Keys.O
                            mdiNORDEDOR.Instance.mnuOpenPreparedNotes.RaiseClick()
                        Case Keys.S
                            mdiNORDEDOR.Instance.mnuSaveAll.RaiseClick()
                        Case Keys.F
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.Filters)
                        Case Keys.F7
                            mdiNORDEDOR.Instance.ExpandableNordeDorControls1.ActivateControl(NordeDorControlType.DocumentHistory)
                        Case Else
                            e.Handled = False
                    End Select
                ElseIf e.Control = False AndAlso e.Shift = True AndAlso e.Alt = True Then
                    ' This branch never sets Handled, so Shift+Alt+N runs the import and then
                    ' still reaches the base ProcessCmdKey.
                    Select Case e.KeyCode
                        Case Keys.N ' Sequential Import
                            Dim doc = ServerCon.SessionDoc
                            ' The import needs a session document whose vertical scroll is enabled
                            ' and allows appending prepared notes.
                            If doc IsNot Nothing AndAlso doc.d_VerticalScroll.Enabled = True AndAlso doc.d_VerticalScroll.AppendPreparedEnabled = True Then
                                mdiNORDEDOR.Instance.AdvanceAndImport()
                            End If
                    End Select
                End If
            End If

        Catch ex As Exception
            ' Exceptions from the triggered clicks are logged, not rethrown. Handled keeps the
            ' value it had when the exception occurred, so a key that failed after being marked
            ' Handled is still consumed.
            Log.WriteException(ex)
        End Try
        ' Returning True stops further routing of the key. Otherwise the base form processes it
        ' normally.
        If e.Handled = True Then Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class

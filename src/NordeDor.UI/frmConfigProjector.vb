' Lets the user choose which of two extended displays shows the projector window and which shows
' the main MDI client, then starts, stops or swaps projector mode. Load rejects single or mirrored
' displays, enables buttons by whether a projector window already exists, and records whether the
' second screen lies left of the first (varChanged) and whether it is primary (primaryChanged).
' Clicking a monitor picture stores the choice in the shared pMonitor and highlights it through
' pictureSwap. Start combines pMonitor, varChanged, primaryChanged and the client's current screen
' to place the client and create or reposition frmProjectorMode.
Imports System.Windows.Forms
Imports NordeDor.Common
Imports System.Runtime.InteropServices
Imports NordeDor.Demonstration

Public Class frmConfigProjector
    ''' <summary>
    ''' Set in Load and cleared in Closing, so Instance returns Nothing once the dialog has closed.
    ''' </summary>
    Private Shared m_Instance As frmConfigProjector
    Private Shared oldSwitchValue As Boolean = True
    ''' <summary>
    ''' True when AllScreens(1) lies left of AllScreens(0); the monitor labels and picture-to-number
    ''' mapping are then reversed.
    ''' </summary>
    Private varChanged As Boolean = False
    ''' <summary>
    ''' True when the primary display is AllScreens(1) rather than AllScreens(0); set in Load.
    ''' </summary>
    Private primaryChanged As Boolean = False
    Private resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigProjector))
    ''' <summary>
    ''' The field named screenImage is loaded from resource key "projector" and projImage from
    ''' "screen"; pictureSwap gives screenImage to the selected picture.
    ''' </summary>
    Private screenImage As Image = CType(resources.GetObject("projector"), Image)
    Private projImage As Image = CType(resources.GetObject("screen"), Image)
    ''' <summary>
    ''' Shared, so the chosen monitor number (1 or 2) survives closing and reopening this dialog;
    ''' Start and monitorSwap toggle it.
    ''' </summary>
    Private Shared pMonitor As Integer = 1


    Structure floatBar
        Dim Name As String
        Dim x As Integer
        Dim y As Integer
    End Structure

    Friend Shared ReadOnly Property Instance() As frmConfigProjector
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Me.Close()
    End Sub

    Private Sub bStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStart.Click

        ' Ends up deciding the screen order, the value handed to frmProjectorMode.bPrimary and
        ' bReturnScreen, and whether pMonitor is flipped back at the end.
        Dim chgHold As Boolean = False
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim projScreen As Screen
            Dim normalScreen As Screen
            Dim allDefn As Object


            If Screen.AllScreens.Length <= 1 Then
                MessageBox.Show(Me, My.Resources.velravex.MustHaveAtLeastTwoDisplaysForProjectorMode, My.Resources.velravex.ProjectorMode, MessageBoxButtons.OK)
                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.CloseMe()
                End If

            Else

                Dim tmpBound As Rectangle
                tmpBound = Screen.PrimaryScreen.WorkingArea

                ' True when the main client window currently sits on the primary display.
                Dim bPrimary As Boolean = Screen.PrimaryScreen.Equals(Screen.FromControl(mdiNORDEDOR.Instance))

                ' chgHold is set when bPrimary and primaryChanged differ. Example: client on the
                ' primary display and primary is AllScreens(0) gives chgHold True. When they
                ' match, pMonitor is flipped here and, if chgHold is still False at the end,
                ' flipped back, so the branch below runs with the opposite monitor number.
                If ((Not primaryChanged And bPrimary) Or (primaryChanged And Not bPrimary)) Then
                    chgHold = True
                Else
                    If pMonitor = 1 Then
                        pMonitor = 2
                    Else
                        pMonitor = 1
                    End If
                End If


                If chgHold Then
                    ' With chgHold the projector side is taken as AllScreens(0) and the client
                    ' goes to AllScreens(1).
                    projScreen = Screen.AllScreens(0)
                    normalScreen = Screen.AllScreens(1)
                Else
                    If (varChanged And bPrimary) And (Not primaryChanged) Then
                        projScreen = Screen.AllScreens(0)
                        normalScreen = Screen.AllScreens(1)
                        chgHold = True
                    ElseIf (varChanged And Not bPrimary) Then
                        projScreen = Screen.AllScreens(1)
                        normalScreen = Screen.AllScreens(0)

                    Else
                        projScreen = Screen.AllScreens(1)
                        normalScreen = Screen.AllScreens(0)


                    End If
                End If

                If (pMonitor = 1) Then
                    ' The client is restored to Normal before moving so the new Location applies,
                    ' then maximized on the target screen; the 8-pixel offset keeps it inside that
                    ' screen's working area.
                    mdiNORDEDOR.Instance.WindowState = FormWindowState.Normal
                    Dim bnds As Point = normalScreen.WorkingArea.Location
                    bnds.X = bnds.X + 8
                    bnds.Y = bnds.Y + 8
                    mdiNORDEDOR.Instance.Location = bnds
                    ' If the window did not land where requested, the error is logged and chgHold
                    ' is inverted, which changes frmProjectorMode.bPrimary, bReturnScreen and the
                    ' final pMonitor flip.
                    If mdiNORDEDOR.Instance.Location <> bnds Then
                        Log.WriteError("Moving of the Client to make room for projector mode failed")
                        chgHold = Not chgHold
                    End If
                    mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized

                    If frmProjectorMode.Instance Is Nothing Then
                        Dim originalDocument As frmDocument = Nothing
                        ' Pending inbox edits are committed and text modes suspended while the
                        ' projector form is created, then resumed and the inboxes refocused after
                        ' it is shown.
                        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                            originalDocument = mdiNORDEDOR.Instance.ActiveMdiChild
                            originalDocument.CommitInboxChanges()
                            originalDocument.SuspendTextModes()
                        End If
                        Dim newForm As frmProjectorMode = New frmProjectorMode()
                        newForm.Owner = mdiNORDEDOR.Instance
                        ' For monitor 1 the projector's bPrimary equals chgHold; the monitor 2
                        ' branch passes the inverse.
                        frmProjectorMode.bPrimary = chgHold


                        newForm.moveMe()
                        ' The active document name is passed only when an MDI child is open.
                        If mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing Then
                            newForm.theActiveDocument = mdiNORDEDOR.Instance.ActiveMdiChild.Text
                        End If
                        newForm.Show()
                        frmProjectorMode.returnNordeDor = True
                        frmProjectorMode.bReturnScreen = chgHold

                        If originalDocument IsNot Nothing Then
                            originalDocument.ResumeTextModes()
                            originalDocument.RefocusInboxes()
                        End If
                    Else
                        ' An existing projector window is only activated and moved to the primary
                        ' working area; no new form is created.
                        frmProjectorMode.Instance.Activate()
                        frmProjectorMode.Instance.Location = Screen.PrimaryScreen.WorkingArea.Location

                    End If

                ElseIf (pMonitor = 2) Then
                    If frmProjectorMode.Instance Is Nothing Then
                        Dim originalDocument As frmDocument = Nothing
                        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
                            originalDocument = mdiNORDEDOR.Instance.ActiveMdiChild
                            originalDocument.CommitInboxChanges()
                            originalDocument.SuspendTextModes()
                        End If
                        Dim newForm As frmProjectorMode = New frmProjectorMode()
                        newForm.Owner = mdiNORDEDOR.Instance
                        ' Inverse of the monitor 1 branch; returnNordeDor is not set on this path.
                        frmProjectorMode.bPrimary = Not (chgHold)

                        newForm.moveMe()
                        If mdiNORDEDOR.Instance.ActiveMdiChild IsNot Nothing Then
                            newForm.theActiveDocument = mdiNORDEDOR.Instance.ActiveMdiChild.Text
                        End If
                        newForm.Show()
                        frmProjectorMode.bReturnScreen = chgHold

                        If originalDocument IsNot Nothing Then
                            originalDocument.ResumeTextModes()
                            originalDocument.RefocusInboxes()
                        End If

                    Else
                        frmProjectorMode.Instance.Activate()
                        ' Reuses the open projector window, giving it the active child's title and
                        ' maximizing it on the normal screen's bounds.
                        frmProjectorMode.Instance.theActiveDocument = mdiNORDEDOR.Instance.ActiveMdiChild.Text
                        frmProjectorMode.Instance.Location = normalScreen.Bounds.Location
                        frmProjectorMode.Instance.WindowState = FormWindowState.Maximized
                    End If


                End If
            End If
            ' Undoes the temporary flip made above when chgHold stayed False, leaving pMonitor as
            ' the user last chose.
            If chgHold = False Then
                If pMonitor = 1 Then
                    pMonitor = 2
                Else
                    pMonitor = 1
                End If
            End If
        Catch ex As Exception
            ' Any exception is logged and the dialog still resets the cursor, applies the
            ' broadcast check and closes.
            Log.WriteException(ex)
        End Try
        Cursor.Current = Cursors.Default

        ' While a demonstration is running, the projector window is hidden and the user is told
        ' through the notify icon.
        If (clsDemonstrationMode.Instance IsNot Nothing AndAlso clsDemonstrationMode.Instance.IsRunning AndAlso frmProjectorMode.Instance IsNot Nothing) Then
            frmProjectorMode.Instance.Visible = False
            mdiNORDEDOR.Instance.ShowNotifyIcon(My.Resources.velravex.ProjectorHiddenWhileBroadcasting)
        End If

        Me.Close()
    End Sub

    Private Sub bStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStop.Click
        Cursor.Current = Cursors.WaitCursor
        ' CloseMe on the projector form ends projector mode; the dialog closes whether or not one
        ' was open.
        If Not frmProjectorMode.Instance Is Nothing Then
            frmProjectorMode.Instance.CloseMe()
        End If
        Cursor.Current = Cursors.Default
        Me.Close()
    End Sub


    Private Sub bSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSwap.Click
        monitorSwap()
        Cursor.Current = Cursors.Default
        Me.Close()
    End Sub

    Private Sub pMonitor1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pMonitor1.Click

        ' When varChanged, picture 1 maps to monitor number 2, while picture 1 is still the one
        ' highlighted.
        If varChanged Then
            pMonitor = 2
            pictureSwap(1)
        Else
            pMonitor = 1
            pictureSwap(1)
        End If

    End Sub

    Private Sub pMonitor2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pMonitor2.Click
        If varChanged Then
            pMonitor = 1
            pictureSwap(2)
        Else
            pMonitor = 2
            pictureSwap(2)
        End If
    End Sub

    Private Sub frmConfigProjector_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Undoes the handler added in Load so the main window no longer holds a reference to this
        ' closed dialog.
        RemoveHandler NordeDor.UI.mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub closewindow()
        Me.Close()
    End Sub

    Private Sub frmConfigProjector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'closing added for multiscreen use
        AddHandler NordeDor.UI.mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
        m_Instance = Me

        If Screen.AllScreens.Length = 1 Then
            MessageBox.Show(My.Resources.Resources.ProjectorModeCaption, My.Resources.Resources.NordeDor)
            Log.WriteFormatted("Projector Mode Config", "Only one screen available")
            Me.Close()
            Exit Sub
        ElseIf Screen.AllScreens.Length > 1 Then
            'check if screens are extended or mirrored
            If Screen.AllScreens(0).Bounds.Location.Equals(Screen.AllScreens(1).Bounds.Location) Then
                MessageBox.Show(My.Resources.velravex.ProjectorModeRequiresExtendedDesktopMode, My.Resources.Resources.NordeDor)
                Log.WriteFormatted("Projector Mode Config", " Mirrored Displays")
                Close()
                Exit Sub

            End If

        End If
        'not one monitor
        If Screen.AllScreens.Length > 1 Then
            primaryChanged = Screen.PrimaryScreen.Equals(Screen.AllScreens(1))

        End If

        If frmProjectorMode.Instance Is Nothing Then
            Me.bStop.Enabled = False
            ' Start needs at least two screens whose bounds do not share a location, matching the
            ' checks above.
            Me.bStart.Enabled = (Screen.AllScreens.Length > 1) AndAlso Not Screen.AllScreens(0).Bounds.Location.Equals(Screen.AllScreens(1).Bounds.Location)
            Me.bSwap.Enabled = False
            Me.pMonitor1.Enabled = True
            Me.pMonitor2.Enabled = True
        Else
            Me.bSwap.Enabled = True
            Me.bStop.Enabled = True
            Me.bStart.Enabled = False
            ' With projector mode active only Swap and Stop are usable; the monitor selection is
            ' locked.
            Me.GroupBox1.Enabled = False
            Me.pMonitor1.Enabled = False
            Me.pMonitor2.Enabled = False
        End If


        Try
            If Not varChanged Then
                ' Example: AllScreens(1) at X = -1920 and AllScreens(0) at X = 0 sets varChanged,
                ' swaps the Primary and Secondary labels and inverts the highlight, so pMonitor 1
                ' shows picture 2.
                If Screen.AllScreens(1).Bounds.X < Screen.AllScreens(0).Bounds.X Then
                    varChanged = True
                    Me.pMonitor1.Text = My.Resources.velravex.Number1
                    Me.pMonitor2.Text = My.Resources.velravex.Number2
                    Me.lbPrimary.Text = My.Resources.velravex.SecondaryMonitor
                    Me.lbMonitor2.Text = My.Resources.velravex.PrimaryMonitor
                    If pMonitor = 1 Then
                        pictureSwap(2)
                    Else
                        pictureSwap(1)
                    End If
                    ' Leaves before the default labelling below, which would otherwise undo the
                    ' reversed labels.
                    Exit Sub
                End If
            End If
            varChanged = False
            Me.pMonitor1.Text = My.Resources.velravex.Number1
            Me.pMonitor2.Text = My.Resources.velravex.Number2
            Me.lbPrimary.Text = My.Resources.velravex.PrimaryMonitor
            Me.lbMonitor2.Text = My.Resources.velravex.SecondaryMonitor
            If pMonitor = 1 Then
                pictureSwap(1)
            Else
                pictureSwap(2)
            End If

        Catch ex As Exception
            ' A failure while reading screen bounds is logged with the primary bounds and the
            ' monitor group is disabled, so the dialog stays open without selection.
            Log.WriteException(ex)
            Try
                Log.WriteError("Error in projector config with screen bounds:" + Screen.PrimaryScreen.Bounds.ToString())
            Catch ex2 As Exception
                Log.WriteException(ex2)
            End Try
            Me.GroupBox1.Enabled = False
        End Try


    End Sub

    ''' <summary>
    ''' The given picture (1 or 2) gets screenImage and RoyalBlue text, the other gets projImage and
    ''' normal text; any other number changes nothing.
    ''' </summary>
    Public Sub pictureSwap(ByVal pMonitorNum As Integer)
        Try
            If pMonitorNum = 1 Then

                Me.pMonitor2.Image = projImage
                Me.pMonitor1.Image = screenImage
                Me.pMonitor1.ForeColor = Color.RoyalBlue
                Me.pMonitor2.ForeColor = SystemColors.ControlText

            ElseIf pMonitorNum = 2 Then

                Me.pMonitor1.Image = projImage
                Me.pMonitor2.Image = screenImage
                Me.pMonitor2.ForeColor = Color.RoyalBlue
                Me.pMonitor1.ForeColor = SystemColors.ControlText

            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the projector and client to opposite screens by flipping frmProjectorMode.bPrimary,
    ''' then updates pMonitor and the pictures to match.
    ''' </summary>
    Public Sub monitorSwap()
        Dim iFormWindowNum As Integer

        Try
            Cursor.Current = Cursors.WaitCursor

            If Screen.AllScreens.Length <= 1 Then
                MessageBox.Show(Me, My.Resources.velravex.MustHaveAtLeastTwoDisplaysForProjectorMode, My.Resources.velravex.ProjectorMode, MessageBoxButtons.OK)
                If frmProjectorMode.Instance IsNot Nothing Then
                    frmProjectorMode.Instance.CloseMe()
                End If

            Else

                Dim thisFrmProj As frmProjectorMode = frmProjectorMode.Instance

                Dim thisClient As mdiNORDEDOR = mdiNORDEDOR.Instance
                ' If the projector was on the primary side, the client moves to AllScreens(0);
                ' otherwise to AllScreens(1). bPrimary is flipped before moveMe is called.
                If frmProjectorMode.bPrimary Then
                    iFormWindowNum = 0
                    frmProjectorMode.bPrimary = False
                Else
                    iFormWindowNum = 1
                    frmProjectorMode.bPrimary = True
                End If
                thisFrmProj.moveMe()
                ' Restored to Normal first so the location change applies, then maximized on the
                ' new screen.
                thisClient.WindowState = FormWindowState.Normal
                thisClient.Location = Screen.AllScreens(iFormWindowNum).WorkingArea.Location

                thisClient.WindowState = FormWindowState.Maximized

            End If

            ' pMonitor is toggled while the highlight is given to its previous number, e.g. 1
            ' becomes 2 and picture 1 is highlighted.
            If pMonitor = 1 Then
                pMonitor = 2
                pictureSwap(1)
            ElseIf pMonitor = 2 Then
                pMonitor = 1
                pictureSwap(2)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Sub SwapBars(ByVal mdiScreen As Integer)

    End Sub

    ''' <summary>
    ''' Reads an x,y pair following the "fpos" marker in a definition string; every value after the
    ''' first comma must itself end in a comma.
    ''' </summary>
    Public Function FloatingBarPosition(ByVal tmpDef As String) As Point
        Dim xval, yval As Integer
        Dim stmp As String
        Dim pHold As Point
        ' Starts at "fpos" and drops the last character of the string. Example: "fpos:[120,45,0]"
        ' becomes "fpos:[120,45,0". Without "fpos", IndexOf returns -1 and Substring throws.
        stmp = tmpDef.Substring(tmpDef.IndexOf("fpos"), tmpDef.Length - (tmpDef.IndexOf("fpos") + 1))
        ' Skips the four marker letters plus two separator characters, giving "120,45,0" in the
        ' example.
        stmp = stmp.Substring(6)
        ' Text before the first comma is x (120); the rest is cut after that comma, and y is read
        ' up to the next comma (45). A missing comma makes IndexOf return -1 and Substring throw,
        ' and non-numeric text makes Convert.ToInt32 throw.
        xval = Convert.ToInt32(stmp.Substring(0, stmp.IndexOf(",")))
        stmp = stmp.Substring(stmp.IndexOf(",") + 1)
        yval = Convert.ToInt32(stmp.Substring(0, stmp.IndexOf(",")))

        pHold = New Point(xval, yval)

        Return pHold
    End Function
    
End Class

' Handles window-level events and ribbon helpers for a document form that is a child of the main
' MDI window. Mouse-wheel input turns pages, and a click gives focus to the ink canvas. Window
' message &H82 is reported to the parent before the base handler runs. Other members update ribbon
' colour icons, fetch images from the server session, select animated objects, and re-apply layout
' and navigation state when the synchronisation lock changes. Both event handlers and WndProc log
' exceptions and swallow them rather than letting them propagate.
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.ElviLio.Utilities
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Common

Partial Public Class frmDocument
    Inherits System.Windows.Forms.Form

    Public Delegate Sub TransmitDelegateCmd(ByVal cmd As NordeDor.ElviLio.Commands.CommandsObject)
    Public Delegate Sub TransmitDelegateObj(ByVal obj As NordeDor.ElviLio.NordeDorObject, ByVal pNum As Integer)
    Public Delegate Sub TransmitDelegateObjs(ByVal arl As List(Of NordeDor.ElviLio.Graphics.GraphicsObject), ByVal pNum As Integer)
    Public Delegate Sub PasteDemoDel(ByVal img As System.Drawing.Bitmap)

    ''' <summary>
    ''' Finds the ribbon item named n and sets its icon to the 24-pixel resource for colour name c.
    ''' A colour name that matches no case leaves the icon unchanged, and DirectCast throws if the
    ''' item is not a ButtonItem.
    ''' </summary>
    Private Sub getColorImage(ByVal c As String, ByVal n As String)
        Dim itm As DevComponents.DotNetBar.ButtonItem = DirectCast(mdiNORDEDOR.Instance.RibbonControl1.RibbonStrip.GetItem(n), DevComponents.DotNetBar.ButtonItem)
        Select Case c
            Case "Aqua"
                itm.Image = My.Resources.Resources.aqua24
            Case "Black"
                itm.Image = My.Resources.Resources.black24
            Case "Blue"
                itm.Image = My.Resources.Resources.blue24
            Case "Fuchsia"
                itm.Image = My.Resources.Resources.fuchsia24
            Case "Gray"
                itm.Image = My.Resources.Resources.gray24
            Case "Green"
                itm.Image = My.Resources.Resources.green24
            Case "Lime"
                itm.Image = My.Resources.Resources.lime24
            Case "Maroon"
                itm.Image = My.Resources.Resources.maroon24
            Case "Navy"
                itm.Image = My.Resources.Resources.navy24
            Case "Olive"
                itm.Image = My.Resources.Resources.olive24
            Case "Purple"
                itm.Image = My.Resources.Resources.purple24
            Case "Red"
                itm.Image = My.Resources.Resources.red24
            Case "Silver"
                itm.Image = My.Resources.Resources.silver24
            Case "Teal"
                itm.Image = My.Resources.Resources.teal24
            Case "White"
                itm.Image = My.Resources.Resources.white24
            Case "Yellow"
                itm.Image = My.Resources.Resources.yellow24
            Case "Gold"
                itm.Image = My.Resources.Resources.gold24
            Case "Orange"
                itm.Image = My.Resources.Resources.orange24
            Case "SaddleBrown"
                ' The resource name differs from the colour name here: SaddleBrown uses the
                ' brown24 image.
                itm.Image = My.Resources.Resources.brown24
            Case "SeaGreen"
                itm.Image = My.Resources.Resources.seagreen24
        End Select
    End Sub

    ''' <summary>
    ''' Wheel input only counts when the pointer lies inside the client area, and each event moves
    ''' at most one page.
    ''' </summary>
    Private Sub frmDocument_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If (Me.ClientRectangle.Contains(e.Location)) Then
            Dim click As Integer = 120
            ' The total restarts at zero on every event, so only this event's delta decides
            ' the direction.
            Dim total As Integer = 0
            total += e.Delta
            Try
                ' Page turning is suppressed while a replay is active or while the session is
                ' synch-locked.
                If (Not (InActiveReplay)) And mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then
                    ' Any positive delta, including small ones, turns back a page. Any other delta
                    ' turns forward.
                    If total > 0 Then
                        NavigatePrevious()
                    Else
                        NavigateNext()
                    End If
                End If
            Catch ex As Exception
                Log.WriteException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Notifies the MDI parent through childDestroyed before base processing, only when the parent
    ''' instance exists; the message itself always reaches the base handler unless an exception
    ''' occurs first.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            If m.Msg = &H82 AndAlso mdiNORDEDOR.Instance IsNot Nothing Then
                mdiNORDEDOR.Instance.childDestroyed()
            End If
            MyBase.WndProc(m)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when there is no server session, so the image stays unfetched.
    ''' </summary>
    Private Sub Inboxes_RequestImageFromServer(ByVal img As ElviLio.Graphics.Image)
        If ServerCon.SessionX IsNot Nothing Then
            img.SessionFetchImage(ServerCon.SessionX)
        End If
    End Sub

    ''' <summary>
    ''' Moves keyboard focus to the ink canvas, but only when both the inboxes and their canvas
    ''' exist.
    ''' </summary>
    Protected Sub frmDocument_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        If Inboxes IsNot Nothing Then
            If Inboxes.MyInkCanvas IsNot Nothing Then
                Inboxes.MyInkCanvas.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives a 1-based page number from a position, where each page spans onePanel + 1 units. For
    ''' example, with onePanel = 99 and valIn = 250, 250 / 100 = 2.5 truncates to 2, and adding 1
    ''' gives page 3.
    ''' </summary>
    Protected Function GetPagePosition(ByVal valIn As Integer) As Integer
        Return Decimal.Add(Decimal.Truncate(valIn / (onePanel + 1)), 1)
    End Function

    ''' <summary>
    ''' Turns off animation preview in the inboxes and the student margin, then commits pending
    ''' inbox edits before selecting, so the selection works on committed content.
    ''' </summary>
    Public Sub AnimationTimeLine_AnimationSelected(ByVal index As Integer) Handles aniTimeline.AnimationSelected
        If Inboxes.PreviewAnimations Then
            Inboxes.PreviewAnimations = False
        End If
        If mdiNORDEDOR.Instance.StudentMargin IsNot Nothing Then
            If mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations Then mdiNORDEDOR.Instance.StudentMargin.PreviewAnimations = False
        End If
        CommitInboxChanges()
        Inboxes.SelectAnimatedObjectAtIndex(index)
    End Sub

    ''' <summary>
    ''' Re-applies the lock-dependent state. A non-session document under a non-moderator session
    ''' becomes active only if non-session notebooks may be viewed and the lock is off. The session
    ''' document's filmstrip is shown again when unlocked, but it is never hidden here.
    ''' </summary>
    Public Sub SynchLockChange()
        If Not Me Is ServerCon.SessionDoc Then
            If Not (ServerCon.SessionDoc.Moderator) Then
                Active = ServerCon.CanViewNonSessionNB AndAlso Not mdiNORDEDOR.MySynchState = SynchState.synchLocked
            End If
        Else 'if im the server resume showing my pages
            If mdiNORDEDOR.MySynchState <> SynchState.synchLocked Then mdiNORDEDOR.Instance.ExpandableNordeDorControls1.Filmstrip.Visible = True
        End If


        SetZoomToFitForSync()
        'Centers and resizes all the boxes
        ResizeAndRepositionInboxes()

        ' Runs after resizing, so the navigation buttons reflect the current active page and the
        ' book's page count.
        SetNavButtonEnabledState(Inboxes.dScroll.activePage, Inboxes.dScroll.Book.GetPages().Count)

        ' Only the active MDI child repaints its vertical scroll control.
        If Me Is mdiNORDEDOR.Instance.ActiveMdiChild Then d_VerticalScroll.Refresh()
    End Sub

End Class

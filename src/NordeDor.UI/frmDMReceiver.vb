' Shows broadcast screen frames in a single picture box, scaled to fit or to a fixed zoom and
' centred in the window. InitScreen records the frame size, ResizeAndReposition turns it into a
' zoom percentage and placement, and Paint uses that same zoom to draw the cursor that MoveCursor
' stored. The shared Instance is set on Load and cleared on Closing. m_IsClosing tells closes made
' by code apart from closes by the user, which must be confirmed. While active as an MDI child,
' the form enables the main window's refresh button and zoom box.
Imports NordeDor.ElviLio.Controls.PowerPoint
Imports DevComponents.DotNetBar

Public Class frmDMReceiver
    ''' <summary>
    ''' Set in Load and cleared in Closing; InitScreen draws from Instance's picture, so it expects
    ''' the form to be loaded.
    ''' </summary>
    Private Shared m_Instance As frmDMReceiver = Nothing
    Private m_IsClosing As Boolean = False
    Public bZoomToFit As Boolean = True
    Private _nDemoHeight As Integer = 768
    Private _nDemoWidth As Integer = 1024
    Private _Zoom As Integer = 1
    Private cursorLoc As Point
    Private theCur As Cursor
    Friend Shared ReadOnly Property Instance() As frmDMReceiver
        Get
            Return m_Instance
        End Get
    End Property

    Public Sub CloseDemonstrationReceiver()
        m_IsClosing = True
        Me.Close()
    End Sub

    Public Sub InitScreen(ByVal wdth As Integer, ByVal ht As Integer)
        _nDemoWidth = wdth
        _nDemoHeight = ht
        theOnePic.Width = wdth
        theOnePic.Height = ht
        If theOnePic.Image IsNot Nothing Then
            ' Rescales the current frame to the new size. The old image is disposed only after the
            ' swap, so the picture box never holds a disposed image.
            Dim bmap As Bitmap = New Bitmap(wdth, ht)
            Using g As Graphics = Graphics.FromImage(bmap)
                g.DrawImage(Instance.theOnePic.Image, 0, 0, wdth, ht)
            End Using
            Dim oldImage As Image = theOnePic.Image
            theOnePic.Image = bmap
            oldImage.Dispose()
        End If

        ResizeAndReposition()
    End Sub

    Public Sub ResizeAndReposition()
        Try
            If bZoomToFit Then
                ' Fits by whichever side limits. For example, a panel of 800x700 and a frame of
                ' 1024x768 gives 800*0.75=600, which is less than 700, so width governs:
                ' 800/1024*100-1 rounds to 77, and the picture becomes 788x591.
                If pnlMsoftAutoScrollBug.Width * (_nDemoHeight / _nDemoWidth) < pnlMsoftAutoScrollBug.Height Then
                    Zoom = (pnlMsoftAutoScrollBug.Width / _nDemoWidth) * 100 - 1
                Else
                    Zoom = (pnlMsoftAutoScrollBug.Height / _nDemoHeight) * 100 - 1
                End If
            End If
            ' Zoom is a percentage, so it is divided by 100 in floating point before scaling the
            ' frame size.
            theOnePic.Width = _nDemoWidth * (Zoom / 100)
            theOnePic.Height = _nDemoHeight * (Zoom / 100)
            ' An oversized picture is pinned to the edge so scrolling starts at its origin; a
            ' smaller one is centred in the client area.
            If theOnePic.Width > Me.ClientSize.Width Then
                theOnePic.Left = 0
            Else
                theOnePic.Left = (Me.ClientSize.Width - theOnePic.Width) / 2
            End If
            If theOnePic.Height > Me.ClientSize.Height Then
                theOnePic.Top = 0
            Else
                theOnePic.Top = (Me.ClientSize.Height - theOnePic.Height) / 2
            End If
        Catch
        End Try
    End Sub

    Public Property Zoom() As Integer
        Get
            Return _Zoom
        End Get
        Set(ByVal value As Integer)
            Try
                ' A value of -1 is never stored, and nothing is stored while the form's Size is
                ' 0x0.
                If Me.Size <> New Size(0, 0) And value <> -1 Then
                    _Zoom = value
                End If
            Catch ex As Exception
                Common.Log.WriteException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Handler for the main window's CloseSessionWindows event. It sets the flag first so Closing
    ''' skips the confirmation prompt.
    ''' </summary>
    Private Sub closewindow()
        m_IsClosing = True
        Me.Close()
    End Sub

    Private Sub frmDMReceiver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me

        'Add event listener for close session from mdi
        AddHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        AddHandler mdiNORDEDOR.Instance.Resize, AddressOf mdidyknow_resize
    End Sub

    Private Sub frmDMReceiver_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only user-started closes ask. Answering No cancels the close and flags ServerCon; Yes
        ' ends the demonstration before the handlers are detached.
        If m_IsClosing = False Then
            If MessageBox.Show(Me, My.Resources.velravex.AreYouSureYouWantToStopScreenBroadcast, My.Resources.Resources.Warning, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                ServerCon.NordeDorClosingCanceled = True
                Exit Sub
            End If
            NordeDor.UI.clsDemonstrationMode.CloseDemonstration()
        End If

        'Remove event listener
        RemoveHandler mdiNORDEDOR.Instance.CloseSessionWindows, AddressOf closewindow
        RemoveHandler mdiNORDEDOR.Instance.Resize, AddressOf mdidyknow_resize
        MyBase.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Private Sub frmDMReceiver_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' A standalone receiver is forced back to maximized and topmost on every resize.
        If Me.MdiParent Is Nothing Then
            Me.WindowState = FormWindowState.Maximized
            Me.Show()
            Me.TopMost = True
        End If

        ResizeAndReposition()
    End Sub

    Private Sub mdidyknow_resize(ByVal sender As Object, ByVal e As EventArgs)
        'if demonstration not an mdi child then we must resize the nordedor window
        If Me.MdiParent Is Nothing Then
            ' Restores the main window from minimized while this form is standalone.
            If mdiNORDEDOR.Instance.WindowState = FormWindowState.Minimized Then
                mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub

    Private Sub frmDMReceiver_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If IsMdiChild Then
            With mdiNORDEDOR.Instance
                .bRefresh.Enabled = True
                .cbZoom.Enabled = True
                ' Passes -1 when fitting, otherwise the stored percentage.
                If bZoomToFit Then
                    mdiNORDEDOR.Instance.UpdateZoom(-1)
                Else
                    mdiNORDEDOR.Instance.UpdateZoom(_Zoom)
                End If

            End With
        End If
    End Sub

    Private Sub frmDMReceiver_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If IsMdiChild Then
            mdiNORDEDOR.Instance.bRefresh.Enabled = False
            mdiNORDEDOR.Instance.cbZoom.Enabled = False
        End If
    End Sub

    Private Sub theOnePic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles theOnePic.Paint
        If theCur IsNot Nothing Then
            ' The cursor position and size are in frame pixels and are scaled like the picture. At
            ' zoom 50, a cursor at (200,100) is drawn at (100,50).
            theCur.Draw(e.Graphics, New Rectangle(cursorLoc.X * (Zoom / 100), cursorLoc.Y * (Zoom / 100), theCur.Size.Width * (Zoom / 100), theCur.Size.Height * (Zoom / 100)))
        End If
    End Sub

    ''' <summary>
    ''' Shows the broadcaster's cursor at its screen position on the frame; Paint draws it.
    ''' </summary>
    Public Sub MoveCursor(ByVal cur As Cursor, ByVal x As Integer, ByVal y As Integer)
        theCur = cur
        cursorLoc = New Point(x, y)
        theOnePic.Invalidate()
    End Sub

    Private Const WM_NCDESTROY As Integer = &H82

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' On the window's final native message, tells the main window before default handling
        ' runs.
        If m.Msg = WM_NCDESTROY Then
            If mdiNORDEDOR.Instance IsNot Nothing Then mdiNORDEDOR.Instance.childDestroyed()
        End If
        MyBase.WndProc(m)
    End Sub
End Class

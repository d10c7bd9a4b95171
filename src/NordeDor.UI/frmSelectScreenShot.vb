' Shows a full-desktop bitmap across all monitors and lets the user drag out a rectangle to crop
' from it. Mouse down, move and up track the selection in rect, drawing a temporary frame and then
' showing the Bar1 toolbar beside the release point. Clicking bSendToNordeDor crops the bitmap,
' scales it to the target whiteboard and inserts it there, then closes both this overlay and
' frmEnhancedScreenGrab. The caller must set screenshot and CallingDoc before the form loads, and
' must make a frmEnhancedScreenGrab its Owner so that Escape can cancel.
Imports System.ComponentModel
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Graphics
Imports NordeDor.Common

Partial Public Class frmSelectScreenShot

    'Singleton instance
    Friend Shared ReadOnly Property Instance() As frmSelectScreenShot
        Get
            Return m_Instance
        End Get
    End Property
    ''' <summary>
    ''' Must be assigned before Load, which sizes the window from its Width and Height;
    ''' InsertScreenGrab later replaces it with the cropped copy.
    ''' </summary>
    Public screenshot As System.Drawing.Bitmap
    ''' <summary>
    ''' Selection in client coordinates; while dragging up or left its Width or Height is negative
    ''' until MouseUp normalizes it.
    ''' </summary>
    Private rect As System.Drawing.Rectangle
    ''' <summary>
    ''' Document whose Inboxes receive the image, except in replay or when private notes have focus.
    ''' </summary>
    Private calling_Doc As frmDocument
    ''' <summary>
    ''' Set in Load and cleared in both closing handlers, so Instance is Nothing whenever no overlay
    ''' is open.
    ''' </summary>
    Private Shared m_Instance As frmSelectScreenShot = Nothing
    Public Property CallingDoc() As frmDocument
        Get
            Return calling_Doc
        End Get
        Set(ByVal value As frmDocument)
            calling_Doc = value
        End Set
    End Property

    Private Sub frmSelectScreenShot_Deactivate(sender As Object, e As System.EventArgs) Handles Me.Deactivate
        ' Pulls the overlay back on top whenever another window takes focus, so the selection
        ' surface stays reachable.
        Me.BringToFront()
    End Sub

    Private Sub frmSelectScreenshot_KeyDown(sender As Object, _
            e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            'if escape key is pressed, cancel the grab
            If e.KeyCode = Keys.Escape Then
                ' CancelScreenGrab casts Owner to frmEnhancedScreenGrab, so the Owner must be of
                ' that type for Escape to close the overlay.
                CancelScreenGrab()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmSelectScreenShot_FormClosing(ByVal sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_Instance = Nothing
    End Sub

    Private Sub frmSelectScreenshot_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Instance = Me
        Try

            Dim myPoint As New Point

            myPoint.Y = 0
            myPoint.X = 0

            ' Get lowest corner of the monitors
            For intLoopIndex As Integer = 0 To Screen.AllScreens.GetUpperBound(0)
                ' myPoint starts at (0,0) and only moves to smaller values, so it ends at the
                ' lowest Left and Top of any monitor; e.g. a monitor placed left of the primary at
                ' Left -1920 gives X = -1920.
                If Screen.AllScreens(intLoopIndex).Bounds.Left < myPoint.X Then
                    myPoint.X = Screen.AllScreens(intLoopIndex).Bounds.Left
                End If
                If Screen.AllScreens(intLoopIndex).Bounds.Top < myPoint.Y Then
                    myPoint.Y = Screen.AllScreens(intLoopIndex).Bounds.Top
                End If
            Next

            ' The window is then placed at that corner and sized to the bitmap; InsertScreenGrab
            ' crops with rect taken straight from client coordinates, so this placement is what
            ' lines the two up.
            Me.Cursor = Cursors.Cross

            ' Position and resize window
            ' If more than one monitor than just grab the whole thing.
            Me.SetBounds(myPoint.X, myPoint.Y, screenshot.Width, screenshot.Height)

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmSelectScreenshot_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Try
            m_Instance = Nothing
            ' Remove reference to parent
            Me.Owner = Nothing
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmSelectScreenshot_MouseDown(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            ' A new press hides the toolbar from any earlier selection, and Refresh repaints over
            ' the old frame.
            Bar1.Visible = False
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Me.Refresh()

                ' Define the start point of the frame
                rect.Width = 0
                ' The selection starts as a zero-size rectangle at the press point.
                rect.Height = 0
                rect.X = e.X
                rect.Y = e.Y
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


    Private Sub frmSelectScreenshot_MouseMove(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            ' DrawReversibleFrame inverts the screen, so drawing the previous rectangle again
            ' erases it before the new one is drawn.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Remove old frame
                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(rect), Color.Black, FrameStyle.Thick)
                ' Calculate frame dimensions
                rect.Width = e.X - rect.X
                ' Goes negative when the cursor is above or left of the press point.
                rect.Height = e.Y - rect.Y
                ' Draw the new frame
                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(rect), Color.Black, FrameStyle.Thick)
            End If

        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub frmSelectScreenshot_MouseUp(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Try
            ' Remove the frame from the workspace 
            If e.Button = Windows.Forms.MouseButtons.Left Then

                ' Normalizes a backward drag; e.g. press at (300,200) and release at (100,50)
                ' gives Height -150, so Y = 50 and Height = 150, and likewise X = 100 and Width =
                ' 200.
                If rect.Height < 0 Then
                    rect.Y = rect.Y + rect.Height
                    rect.Height = Math.Abs(rect.Height)
                End If

                If rect.Width < 0 Then
                    rect.X = rect.X + rect.Width
                    rect.Width = Math.Abs(rect.Width)
                End If
                ' A click without a drag leaves a zero-size rectangle; the toolbar stays hidden
                ' and nothing can be inserted.
                If rect.Height = 0 Or rect.Width = 0 Then
                    Exit Sub
                End If

                ' The toolbar is proposed 2 pixels below and right of the release point, in screen
                ' coordinates.
                Dim myPoint As Point = PointToScreen(New Point(e.X + 2, e.Y + 2))

                ' Find the screen (if there are more than one) so that we get 
                ' the shadows (if such exists) on the active screen
                Dim screenShotBounds As System.Drawing.Rectangle
                ' Takes the monitor containing the release point so the toolbar is kept on that
                ' monitor.
                For Each screen As Screen In System.Windows.Forms.Screen.AllScreens
                    If screen.Bounds.Contains(PointToScreen(e.Location)) Then
                        screenShotBounds = screen.Bounds
                        Exit For
                    End If
                Next

                Dim p As Point = PointToScreen(e.Location)
                ' Clamps the toolbar inside that monitor; e.g. Right 1920, Bar1 width 200 and a
                ' release at X 1800 gives 2002 > 1920, so X becomes 1718.
                If (p.X + 2 + Bar1.Width) > screenShotBounds.Right Then
                    myPoint.X = screenShotBounds.Right - Bar1.Width - 2
                End If
                If (p.Y + 2 + Bar1.Height) > screenShotBounds.Bottom Then
                    myPoint.Y = screenShotBounds.Bottom - Bar1.Height - 2
                End If

                ' Bar1 is a child control, so its Location needs client coordinates.
                Bar1.Location = Me.PointToClient(myPoint)
                Bar1.Visible = True
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ftsCapture_MouseEnter(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Arrow
        Me.Activate()
    End Sub

    Private Sub ftsCapture_MouseLeave(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Cross
    End Sub

    Private Sub tsBtnImport_Click(sender As Object, e As EventArgs)
        InsertScreenGrab()
    End Sub

    ' Cancels the screen grab
    Public Sub CancelScreenGrab()
        ' If Owner is not a frmEnhancedScreenGrab the cast throws, the exception is logged and the
        ' overlay stays open.
        Try
            'also un-checks the button in forms.ribbontoolcollection
            CType(Owner, frmEnhancedScreenGrab).UnCheck_bCrop()
            Me.Close()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub InsertScreenGrab()
        Try
            ' Restores the main window so that the calling document can be activated.
            If mdiNORDEDOR.Instance.WindowState = FormWindowState.Minimized Then
                mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
            End If

            If Not mdiNORDEDOR.Instance.ActiveMdiChild Is CallingDoc Then
                CallingDoc.Activate()
            End If

            ' Keeps the full-desktop bitmap, because screenshot is reassigned to the cropped clone
            ' on the next line.
            Dim fullScreen As System.Drawing.Bitmap = screenshot
            screenshot = screenshot.Clone(rect, screenshot.PixelFormat)
            Try
                ' A clipboard failure is only logged; the insertion goes on.
                System.Windows.Forms.Clipboard.SetImage(screenshot)
            Catch ex As Exception
                Log.WriteError("Unable to send screenshot to Windows Clipboard - Screen Grab will still work")
                Log.WriteException(ex)
            End Try

            Dim imageString As String = ""
            ' imageString is handed to PasteImage with the cropped bitmap and then passed to
            ' insertImageBox.
            ElviLio.Graphics.Image.PasteImage(screenshot, imageString)

            Dim mainWindow As mdiNORDEDOR = mdiNORDEDOR.Instance
            Dim currentSlideWhiteboard As WPFInbox

            ' In replay or while private notes have focus the image goes to StudentMargin,
            ' otherwise to the calling document's Inboxes.
            If (mainWindow.InReplay OrElse mainWindow.ExpandableNordeDorControls1.PrivateNotesHasFocus) Then
                currentSlideWhiteboard = mainWindow.StudentMargin
            Else
                currentSlideWhiteboard = CallingDoc.Inboxes
            End If

            'need to save changes to the whiteboard before selecting a tool
            currentSlideWhiteboard.Commit()

            'get scaling factor
            Dim scale As Single = CSng(currentSlideWhiteboard.Width / currentSlideWhiteboard.sessionSize.Width)

            'world coordinates are value of physical dimension in pixels
            Dim worldDim As SizeF = screenshot.PhysicalDimension

            'get dimensions in dotPitch
            worldDim = New SizeF(worldDim.Width * scale, worldDim.Height * scale)

            'calculate scaling factor
            If worldDim.Width > currentSlideWhiteboard.Width Or worldDim.Height > currentSlideWhiteboard.Height Then
                'the image is too big, so scale to a smaller size that fits in the box
                If ((worldDim.Width / currentSlideWhiteboard.Width) > (worldDim.Height / currentSlideWhiteboard.Height)) Then
                    'scale to fit the width
                    scale = CSng(currentSlideWhiteboard.Width / worldDim.Width)
                Else
                    'scale to fit the height
                    scale = CSng(currentSlideWhiteboard.Height / worldDim.Height)
                End If
            Else
                'current image size is smaller than available space, so go with 100% scaling
                scale = 1.0F
            End If

            ' Add to the active slide
            Dim myPoint As System.Windows.Point
            ' By here scale is 1 unless the scaled size overflows the whiteboard; e.g. Width 800
            ' over sessionSize.Width 1600 gives 0.5, and a 2400x1200 image becomes 1200x600; on an
            ' 800x600 board the width ratio 1.5 beats 1.0, so scale = 800/1200.
            If mainWindow.InReplay OrElse mainWindow.ExpandableNordeDorControls1.PrivateNotesHasFocus Then
                'mimic PowerPoint layout selection
                myPoint = New System.Windows.Point(10, 10)  'upper left
            Else
                ' Centers the image reduced to 92%; e.g. board 800 wide, worldDim.Width 500 and
                ' scale 1 gives X = 400 - 230 = 170.
                myPoint = New System.Windows.Point(currentSlideWhiteboard.Width / 2.0 - worldDim.Width * scale * (0.92) / 2.0, currentSlideWhiteboard.Height / 2.0 - worldDim.Height * scale * (0.92) / 2.0)  'center of screen
            End If
            currentSlideWhiteboard.localTool.activeGraphic = True
            currentSlideWhiteboard.insertImageBox(imageString, myPoint)
            ' The cropped bitmap is disposed once inserted, then the grab tool and this overlay
            ' are closed.
            screenshot.Dispose()
            frmEnhancedScreenGrab.Instance.Close()
            Me.Close()
            ' The full-desktop bitmap is the overlay's BackgroundImage, so it is disposed only once
            ' the overlay has closed and can no longer paint it.
            fullScreen.Dispose()

        Catch ex As Exception
            ' On any failure the overlay stops being topmost and closes, so the application is not
            ' left covered.
            Me.TopMost = False
            Me.Close()
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub bSendToNordeDor_Click(sender As Object, e As EventArgs) Handles bSendToNordeDor.Click
        InsertScreenGrab()
    End Sub

    Private Sub Bar1_MouseEnter(sender As Object, e As EventArgs) Handles Bar1.MouseEnter
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub Bar1_MouseLeave(sender As Object, e As EventArgs) Handles Bar1.MouseLeave
        Me.Cursor = Cursors.Cross
    End Sub

End Class

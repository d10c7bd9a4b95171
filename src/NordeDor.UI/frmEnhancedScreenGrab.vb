' Hides this toolbar form, captures the whole desktop on a background thread, and then opens a
' frmSelectScreenShot over that image so a region can be picked for the calling document.
' bCrop_Click starts a capture: it hides this form, creates the selection form and starts
' GetScreenshot on a new thread. GetScreenshot captures the union of all screen bounds into
' theBackground and uses Invoke to run ActivatefrmSelectScreenShot on the UI thread. That method
' hands the bitmap to the selection form, starts a timer that keeps it in front, and shows this
' form again. Closing stops the timer, closes any selection form, reactivates the calling document
' and clears the shared Instance.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Threading
Imports NordeDor.Common
Imports NordeDor.ElviLio

Public Class frmEnhancedScreenGrab

#Region "Variables"

    ''' <summary>
    ''' Set in Load and cleared in Closing, so Instance is Nothing whenever no grab toolbar is open.
    ''' </summary>
    Private Shared m_Instance As frmEnhancedScreenGrab = Nothing
    Friend Shared ReadOnly Property Instance() As frmEnhancedScreenGrab
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' Written by the capture thread before it calls Invoke, and read only inside the invoked
    ''' method, so the UI thread reads it after it has been set.
    ''' </summary>
    Private theBackground As Bitmap
    Private selectScreenshot As frmSelectScreenShot
    ''' <summary>
    ''' Started once the selection form is shown; each 100 ms tick brings that form to the front;
    ''' stopped by Cancel and by Closing.
    ''' </summary>
    Private WithEvents showTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' The document that receives the grab; it is passed to each new selection form and reactivated
    ''' on close if it is not the active child.
    ''' </summary>
    Private calling_Doc As frmDocument

#End Region

#Region "Properties"

    Public Property CallingDoc() As frmDocument  'To be set from call for screengrabbing
        Get
            Return calling_Doc
        End Get
        Set(ByVal Value As frmDocument)
            calling_Doc = Value
        End Set
    End Property

#End Region

#Region "Events"

    Delegate Sub ActivateFormDelegate()

#End Region

#Region "Event Handlers"

    Private Sub frmEnhancedScreenGrab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Scales the designer size by the main window's ScaleFactor; e.g. a factor of 1.5
            ' turns a 200-pixel-wide form into 300.
            Me.Height = Me.Height * mdiNORDEDOR.Instance.ScaleFactor
            Me.Width = Me.Width * mdiNORDEDOR.Instance.ScaleFactor

            ' Starts in pointer mode, so the first bCrop click takes the first-grab branch in
            ' bCrop_Click.
            bPointer.Checked = True
            bCrop.Checked = False

            m_Instance = Me

            Me.WindowState = FormWindowState.Normal
            Me.TopMost = True
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub frmEnhancedScreenGrab_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If mdiNORDEDOR.Instance.ActiveMdiChild IsNot CallingDoc Then
                CallingDoc.Activate()
            End If
            If mdiNORDEDOR.Instance.WindowState = FormWindowState.Minimized Then mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
            mdiNORDEDOR.Instance.BringToFront()

            ' Stops the keep-in-front timer before the selection form is closed, so no later tick
            ' reaches it.
            showTimer.Stop()

            If selectScreenshot IsNot Nothing Then
                selectScreenshot.Close()
            End If

            m_Instance = Nothing
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub
    Private Sub frmEnhancedScreenGrab_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                Me.Close()
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub


#End Region

#Region "Methods"

    ''' <summary>
    ''' Runs on the UI thread through Invoke from GetScreenshot. The captured bitmap becomes both
    ''' the backdrop and the screenshot of the selection form, and this form is shown again only
    ''' after that form is up.
    ''' </summary>
    Private Sub ActivatefrmSelectScreenShot() 'Dispatched to Main GUI thread, activated from background thread
        selectScreenshot.BackgroundImage = theBackground
        selectScreenshot.screenshot = theBackground
        selectScreenshot.Owner = Me
        showTimer.Interval = 100
        showTimer.Start()
        selectScreenshot.Show()
        selectScreenshot.Activate()

        'Cursor stuff
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Me.Show()
    End Sub

    Private Sub GetScreenshot() 'Dispatched to Background thread, calls Main GUI thread

        System.Threading.Thread.Sleep(150) 'Wait 150ms to screengrab so this form can be completely hidden!!
        Dim bmp As Bitmap
        ' Starts as an empty rectangle at the origin, so the union always spans (0,0); e.g.
        ' screens at (0,0,1920,1080) and (1920,0,1280,1024) give (0,0,3200,1080).
        Dim rect As Rectangle = New Rectangle
        For Each screen As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            rect = Rectangle.Union(rect, screen.Bounds)
        Next

        ' Passes the edges in top, left, bottom, right order rather than Rectangle's X, Y, width,
        ' height.
        bmp = Utilities.getScreenShot(rect.Top, rect.Left, rect.Bottom, rect.Right, 13369376)

        theBackground = bmp
        ' Invoke blocks this thread until the UI thread has run ActivatefrmSelectScreenShot,
        ' because forms may only be touched on the thread that created them.
        Me.Invoke(New ActivateFormDelegate(AddressOf ActivatefrmSelectScreenShot))
    End Sub

    Private Sub bCrop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCrop.Click
        Try
            ' Unchecked crop means a first grab, so the modes are switched. Checked means a grab
            ' is already active, so any open selection form is closed before a fresh capture.
            If (Not bCrop.Checked) Then
                bPointer.Checked = False
                bCrop.Checked = True

                ' Hidden before the capture thread starts so this toolbar is left out of the
                ' image; the thread's sleep gives the hide time to take effect.
                Me.Hide()

                'Cursor stuff
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                ' Only one selection form exists at a time; if one is still open, no new capture
                ' starts.
                If frmSelectScreenShot.Instance Is Nothing Then
                    selectScreenshot = New frmSelectScreenShot()
                    selectScreenshot.Owner = Me
                    selectScreenshot.CallingDoc = CallingDoc

                    'Background Thread to run off GUI thread and calls Main GUI thread
                    Dim aThread As Thread = New Thread(New ThreadStart(AddressOf GetScreenshot))
                    aThread.Name = "Screen Shot Thread"
                    aThread.Start()
                End If

            Else
                Me.Hide()

                ' If Instance is still set after Close, the check below skips the new capture.
                If frmSelectScreenShot.Instance IsNot Nothing Then
                    frmSelectScreenShot.Instance.Close()
                End If

                'Cursor stuff
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                If frmSelectScreenShot.Instance Is Nothing Then
                    selectScreenshot = New frmSelectScreenShot()
                    selectScreenshot.Owner = Me
                    selectScreenshot.CallingDoc = CallingDoc

                    'Background Thread to run off GUI thread and calls Main GUI thread
                    Dim aThread As Thread = New Thread(New ThreadStart(AddressOf GetScreenshot))
                    aThread.Name = "Screen Shot Thread"
                    aThread.Start()
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With a selection in progress, Cancel abandons only that grab and keeps this toolbar open;
    ''' with none, it restores a minimized main window and closes the toolbar.
    ''' </summary>
    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        If Not selectScreenshot Is Nothing Then
            selectScreenshot.CancelScreenGrab()
            showTimer.Stop()
            selectScreenshot = Nothing
        Else
            If mdiNORDEDOR.Instance.WindowState = FormWindowState.Minimized Then mdiNORDEDOR.Instance.WindowState = FormWindowState.Maximized
            Me.Cursor = Cursors.Default
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Switching back to pointer mode closes any open selection form but leaves this toolbar open.
    ''' </summary>
    Private Sub bPointer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPointer.Click
        bPointer.Checked = True
        bCrop.Checked = False

        If Not frmSelectScreenShot.Instance Is Nothing Then
            frmSelectScreenShot.Instance.Close()
        End If
    End Sub

    Private Sub showTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showTimer.Tick
        selectScreenshot.BringToFront()
    End Sub

    ''' <summary>
    ''' Resets the crop button without raising a click, so the next bCrop click takes the first-grab
    ''' branch.
    ''' </summary>
    Friend Sub UnCheck_bCrop()
        Me.bCrop.Checked = False
    End Sub

#End Region

End Class

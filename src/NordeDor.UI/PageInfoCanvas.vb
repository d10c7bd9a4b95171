Imports NordeDor.Common
Imports NordeDor.Common.Graphics
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls

''' <summary>
''' Owns a background STA thread that runs its own message loop around a PrintBox, so page
''' rendering does not block the main UI thread.
''' </summary>
Public Class imageCaching
    Private imageCacheContext As imageCachingAppContext

    Private updateThread As System.Threading.Thread
    Private queueDic As New Dictionary(Of String, Boolean)
    Private ReadOnly contextReady As New System.Threading.ManualResetEvent(False)

    Private Delegate Function delDrawPage(ByRef p As Page, pnum As Integer, fsID As Guid, docID As Guid, drawAllAnimations As Boolean) As String

    Public Sub New()
        updateThread = New System.Threading.Thread(AddressOf ImageLoop)
        updateThread.Name = "NordeDor Image Caching Thread"
        updateThread.Priority = System.Threading.ThreadPriority.BelowNormal
        ' Must be set before Start; the PrintBox and its Dispatcher need a single-threaded
        ' apartment.
        updateThread.SetApartmentState(System.Threading.ApartmentState.STA)
        updateThread.IsBackground = True 'prevents the thread from keeping the host app running if the main ui thread is closed

        updateThread.Start()
    End Sub

    Public Sub Close()
        ' ClearPageFromImageQueue must not be called after this, because the dictionary is
        ' released here.
        queueDic = Nothing
        If imageCacheContext IsNot Nothing Then

            imageCacheContext.Dispose()

        End If
    End Sub

    Private Sub ImageLoop()
        ' The context is created on the worker thread, so it stays Nothing until that thread
        ' has run this line; CountOfPages and IgnoreFilmstrip depend on it.
        imageCacheContext = New imageCachingAppContext()
        contextReady.Set()
        ' Blocks and pumps messages for this thread until the context exits, which is what
        ' lets BeginInvoke on thePrintBox reach it.
        System.Windows.Forms.Application.Run(imageCacheContext)
    End Sub

    Public ReadOnly Property CountOfPages As Integer
        Get
            Return imageCacheContext.thePrintBox.pageCount
        End Get
    End Property
    Public Sub IgnoreFilmstrip(fsID As Guid)
        Try
            imageCacheContext.thePrintBox.pagesToIgnore.Add(fsID)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Public Sub ClearPageFromImageQueue(pageQueueKey As String)
        SyncLock queueDic
            queueDic.Remove(pageQueueKey)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a page to be drawn into a filmstrip thumbnail on the rendering thread. A page already
    ''' waiting (same document and page) is not queued twice; the key is the document id followed
    ''' by the page id, the key AddOrUpdateFilmstripImage clears when the image is done.
    ''' </summary>
    Public Sub AddPageToQueue(ByVal p As Page, ByVal pnum As Integer, ByVal fsID As Guid, ByVal docID As Guid, ByVal drawAllAnimations As Boolean)
        Try
            If p Is Nothing OrElse queueDic Is Nothing OrElse Not contextReady.WaitOne(5000) Then Return
            Dim key As String = docID.ToString() & p.UniqueID.ToString()
            SyncLock queueDic
                If queueDic.ContainsKey(key) Then Return
                queueDic(key) = True
            End SyncLock
            Dim box As PrintBox = imageCacheContext.thePrintBox
            box.pageCount += 1
            box.Dispatcher.BeginInvoke(New delDrawPage(AddressOf box.createImageFromPage), p, pnum, fsID, docID, drawAllAnimations)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies into a new 32bpp ARGB bitmap at full size so the source bitmap can be disposed
    ''' and its file released. Returns Nothing if loading fails.
    ''' </summary>
    Public Function generateThumbnail(ByRef strPath As String) As Bitmap
        Dim retImage As Bitmap = Nothing
        Try
            Dim bm = New Bitmap(strPath)
            retImage = New Bitmap(bm.Width, bm.Height, Imaging.PixelFormat.Format32bppArgb)
            Dim grp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(retImage)
            grp.DrawImage(bm, 0, 0)
            grp.Dispose()
            bm.Dispose()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return retImage
    End Function

End Class

Public Class imageCachingAppContext
    Inherits Windows.Forms.ApplicationContext
    Public thePrintBox As PrintBox
    Public Sub New()
        Try
            thePrintBox = New PrintBox(False, 35)
            thePrintBox.MyInkCanvas.Name = "PrintBox"
            AddHandler thePrintBox.PageComplete, AddressOf thePrintBox_PageComplete
            AddHandler thePrintBox.Dispatcher.UnhandledException, AddressOf exceptionHandling.OnDispatcherException
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

    End Sub

    Private Delegate Sub AddOrUpdateFilmstripDelegate(imagePath As String, fsGUID As Guid, pID As String, pNum As Integer)

    Private Sub thePrintBox_PageComplete(ByVal theAutoSaveName As String, ByVal theFSID As System.Guid, ByVal thePID As Guid, ByVal pageNumber As Integer)
        If theAutoSaveName <> String.Empty Then
            ' An empty autosave name means no image was saved, so nothing is added.
            ' BeginInvoke queues the filmstrip update on the main window's thread without waiting for it.
            mdiNORDEDOR.Instance.BeginInvoke(New AddOrUpdateFilmstripDelegate(AddressOf mdiNORDEDOR.Instance.AddOrUpdateFilmstripImage), theAutoSaveName, theFSID, thePID.ToString(), pageNumber)
        End If

    End Sub

End Class

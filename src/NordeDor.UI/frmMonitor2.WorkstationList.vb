' Moves workstation-list and image-viewer work onto the threads that own the controls, and keeps
' the image viewer in step with workstation data. Each Invoke wrapper builds a delegate and an
' argument array, then calls Invoke on this form, the MDI parent, its WksStatusWindow or the
' viewer. Any exception is logged and swallowed, and the wrapper falls back to an empty list or
' zero. The wrapped targets forward to the status window inside their own try/catch. The remaining
' routines add, caption and purge viewer items from a DataTable of workstations, and end RS mode
' when the workstation it targets leaves the list.
Imports NordeDor.ElviLio.Shared.lib
Imports NordeDor.ElviLio.Interfaces
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.ElviLio.Shared
Imports NordeDor.ElviLio.Controls.Window
Imports NordeDor.ElviLio.Shared.DKEventArgs
Imports NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus
Imports NordeDor.Common
Imports NordeDor.ElviLio
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Threading
Imports System.Drawing
Imports System.Data
Imports System.Net.Sockets
Imports WPFUtilities
Imports System.Xml
Imports System.Collections.Generic
Imports NordeDor.Interop
Imports NordeDor.DotNetBar
Imports System.Runtime.InteropServices
Imports IWshRuntimeLibrary
Imports System.Diagnostics
Imports NordeDor.ElviLio.Printing
Imports NordeDor.ZalvaTro

Partial Public Class frmMonitor2
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Runs evaluateSelectedUsers synchronously on this form's thread, and the caller blocks until
    ''' it finishes. If Invoke throws, for example while the form handle is missing or being
    ''' disposed, the error is logged and the empty ArrayList created beforehand is returned.
    ''' </summary>
    Public Function InvokeEvaluateSelectedUsers() As ArrayList
        Dim arr As New ArrayList
        Dim d As New _EvaluateSelectedUsers(AddressOf evaluateSelectedUsers)
        Try
            arr = CType(Me.Invoke(d), ArrayList)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
        Return arr
    End Function

    ''' <summary>
    ''' Control.Invoke matches the Object array to the delegate's parameters by position, so the
    ''' message goes into a one-element array.
    ''' </summary>
    Private Sub invokeNotifyIcon(ByVal message As String)
        Dim d As New _NotifyIcon(AddressOf showNotifyIcon)
        Dim args(0) As Object
        args(0) = message
        Try
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The target is the MDI parent's WksStatusWindow, not Me, so ClearWksList runs on the thread
    ''' that owns the status list.
    ''' </summary>
    Private Sub InvokeClearWksList()
        Dim d As New _ClearWksListDelegate(AddressOf ClearWksList)
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals onto the viewer control's own thread through the shared Instance rather than
    ''' through this form.
    ''' </summary>
    Private Sub InvokeClearViewer()
        Dim d As New _ClearWksViewerDelegate(AddressOf ClearWksViewerList)
        Try
            Instance.viewer.Invoke(d)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub InvokeResetWksList()
        Dim d As New _ResetWksListDelegate(AddressOf ResetWksList)
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub InvokeShowWorkstationName()
        Dim d As New _ShowWorkstationName(AddressOf ShowWorkstationName)
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub InvokeShowTakenUsers(ByVal myData As DataSet)
        Dim d As New _ShowTakenUsersDelegate(AddressOf ShowTakenUsers)
        Dim args(0) As Object
        args(0) = myData
        Try
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Invoke returns Object, and the TypeOf guard turns Nothing or any other type into a fresh
    ''' empty list instead of a cast failure.
    ''' </summary>
    Private Function InvokeGetWksSelectionArr() As ArrayList
        Dim d As New _GetWksSelectionArrDelegate(AddressOf GetWksSelectionArr)
        Try
            Dim result As Object = mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d)
            If TypeOf result Is ArrayList Then
                Return CType(result, ArrayList)
            End If
            Return New ArrayList
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
            Return New ArrayList
        End Try
    End Function

    ''' <summary>
    ''' Gives 0 when the result is not an Integer or when Invoke throws, so callers cannot tell a
    ''' failed call from an empty list.
    ''' </summary>
    Private Function InvokeConnectedWksCount() As Integer
        Dim d As New _ConnectedWksCount(AddressOf GetConnectedWksCount)
        Try
            Dim result As Object = mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d)
            If TypeOf result Is Integer Then
                Return CInt(result)
            End If
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Casts the Invoke result directly, so the empty default is returned only when an exception
    ''' occurs.
    ''' </summary>
    Private Function InvokeGetWksSelections() As ArrayList
        Dim d As New _GetWksSelectionsDelegate(AddressOf GetWksSelections)
        Dim arr As New ArrayList
        Try
            arr = CType(mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d), ArrayList)
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
        Return arr
    End Function

    Private Function InvokeGetConnectedWks() As List(Of WksStatus)
        Dim d As New _GetWksListWks(AddressOf GetConnectedWks)
        Dim lst As New List(Of WksStatus)
        Try
            lst = CType(mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d), List(Of WksStatus))
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' GetWksDetail returns a typed List(Of WksStatus), which is copied into an ArrayList. Nothing
    ''' or an empty list leaves the result empty; for example, two matches give a two-element
    ''' ArrayList.
    ''' </summary>
    Private Function InvokeGetWksDetail(ByVal arrWho As ArrayList) As ArrayList
        Dim d As New _GetWksDetailDelegate(AddressOf GetWksDetail)
        Dim args(0) As Object
        args(0) = arrWho
        Dim arr As New ArrayList
        Try
            Dim lst As List(Of WksStatus) = Nothing
            lst = CType(mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d, args), List(Of WksStatus))
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                arr.AddRange(lst.ToArray())
            End If
        Catch ex As Exception
            Log.WriteFormatted("MCR INTIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
        Return arr
    End Function

    ''' <summary>
    ''' Sends the list of workstation Guids to the status window thread, which applies them as its
    ''' selection.
    ''' </summary>
    Private Sub InvokeSetWksSelection(ByVal arr As List(Of Guid))
        Dim d As New _SetWksSelectionDelegate(AddressOf SetWksSelection)
        Dim args(0) As Object
        args(0) = arr
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR INITIALIZATION", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the MDI parent's thread so the message box is created by the thread that owns the
    ''' main window.
    ''' </summary>
    Private Sub InvokeShowMessageBox(ByRef owner As IWin32Window, ByVal sMessage As String, ByVal sCaption As String, ByVal icon As MessageBoxIcon)
        Dim d As New _ShowMessageBox(AddressOf ShowMessageBox)
        Dim args(3) As Object
        args(0) = owner
        args(1) = sMessage
        args(2) = sCaption
        args(3) = icon
        Try
            mdiNORDEDOR.Instance.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR PROCESS", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' IIf evaluates both branches and returns Object, so the CType is needed. The owner is used
    ''' when supplied, otherwise this form.
    ''' </summary>
    Private Sub ShowMessageBox(ByRef owner As IWin32Window, ByVal sMessage As String, ByVal sCaption As String, ByVal icon As MessageBoxIcon)
        MessageBox.Show(CType(IIf(Not owner Is Nothing, owner, Me), IWin32Window), sMessage, sCaption, MessageBoxButtons.OK, icon)
    End Sub

    Private Sub InvokeDetailReturnedMDI()
        Dim d As New _DetailReturnedMdi(AddressOf DetailReturnedMDI)
        Try
            mdiNORDEDOR.Instance.Invoke(d)
        Catch ex As Exception
            Log.WriteFormatted("MCR PROCESS", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the thumbnail and the Guid of the workstation it belongs to to ThumbnailReturned on
    ''' this form's thread.
    ''' </summary>
    Private Sub InvokeThumbnailReturned(ByVal gwho As Guid, ByRef img As MonitorEventImage)
        Dim d As New _ThumbnailReturned(AddressOf ThumbnailReturned)
        Dim args(1) As Object
        args(0) = gwho
        args(1) = img
        Try
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR PROCESS", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Caption changes must happen on this form's thread, because the viewer item belongs to a
    ''' control created there.
    ''' </summary>
    Private Sub InvokeUpdateImageViewerItemCaption(ByRef vi As ImageViewerItem, ByVal cap As String)
        Dim d As New _UpdateImageViewerItemCaptionDelgate(AddressOf UpdateImageViewerItemCaption)
        Dim args(1) As Object
        args(0) = vi
        args(1) = cap
        Try
            Me.Invoke(d, args)
        Catch ex As Exception
            Log.WriteFormatted("MCR PROCESS", "A Timing error occurred, everything is going to be OK!")
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Queues the nag at most once a minute. With the last nag at 10:00:00, a call at 10:00:45
    ''' compares against 9:59:45, the result is above 0 and nothing happens. At 10:01:30 it compares
    ''' against 10:00:30, the result is below 0 and the nag is queued. BeginInvoke does not wait, so
    ''' the caller is not held by the modal box.
    ''' </summary>
    Private Sub InvokeHighSpeedNag()
        If DateTime.Compare(dt_LastNag, DateTime.Now.AddMinutes(-1)) < 0 Then
            Me.BeginInvoke(New _NoArgumentsDelegate(AddressOf HighSpeedNag))
            dt_LastNag = DateTime.Now
        End If
    End Sub

    ''' <summary>
    ''' b_NagShown stops a second queued nag, dispatched while the modal box pumps messages, from
    ''' stacking another box. The demonstration mode is paused while the box is open and resumed
    ''' after it closes.
    ''' </summary>
    Private Sub HighSpeedNag()
        If Not b_NagShown Then
            b_NagShown = True
            Dim demo As clsDemonstrationModeMonitor = clsDemonstrationModeMonitor.Instance
            If demo IsNot Nothing Then
                demo.DemoPaused = True
            End If
            MessageBox.Show(Me, My.Resources.rallevel.BroadcastingNoWorkstations, My.Resources.rallevel.ScreenBroadcaster, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If demo IsNot Nothing Then
                demo.DemoPaused = False
            End If
            b_NagShown = False
        End If
    End Sub

    ''' <summary>
    ''' Compares the connected workstations with the rows of myData. A workstation whose UniqueID
    ''' matches no row's whoid is treated as removed.
    ''' </summary>
    Private Sub PurgeDeletedItems(ByVal myData As DataTable)
        Dim lstWks As List(Of WksStatus)
        Dim wks As WksStatus
        Try
            If NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.Instance IsNot Nothing Then
                ' Reads from the control's shared Instance directly, not through the
                ' WksStatusWindow wrappers.
                lstWks = NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus.Instance.getConnectedWorkstations()
                If lstWks.Count > 0 Then
                    For Each wks In lstWks
                        ' DataTable.Select with a filter returns the matching rows, and a length
                        ' of 0 means the workstation is gone from the new data.
                        If myData.Select(String.Format("whoid='{0}'", wks.UniqueID.ToString())).Length = 0 Then
                            RemoveItemFromImageViewer(wks.UniqueID.ToString())
                            ' Remote mode is ended only when the removed workstation is the active
                            ' RS target or the last one requested. Other removals leave it
                            ' running.
                            If isRSModeActive Or isRSPending Then
                                If RSModeWksId.ToString() = wks.UniqueID.ToString() Or RSLastRequestId.ToString() = wks.UniqueID.ToString() Then
                                    KillRSMode(True)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the whole table to the status window, which rebuilds its list from it.
    ''' </summary>
    Private Sub LoadWksList(ByVal myData As DataTable)
        Try
            My.Forms.mdiNORDEDOR.WksStatusWindow.LoadWksList(myData)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes one workstation's new state, keyed by its Guid, to the status window.
    ''' </summary>
    Private Sub ProcessWks(ByVal gWho As Guid, ByVal wksState As MonitorEventWksState)
        Try
            My.Forms.mdiNORDEDOR.WksStatusWindow.ProcessWks(gWho, wksState)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the list also ends any active or pending RS session, because its target workstation
    ''' no longer appears in the list.
    ''' </summary>
    Private Sub ClearWksList()
        Try
            My.Forms.mdiNORDEDOR.WksStatusWindow.ClearWks()
            If isRSModeActive Or isRSPending Then
                KillRSMode(True)
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ClearWksViewerList()
        Try
            Instance.viewer.clearViewer()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ResetWksList()
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.Reset()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    Private Sub ShowWorkstationName()
        Try
            mdiNORDEDOR.Instance.WksStatusWindow.ShowWorkstationName = True
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the DataSet of expected workstations to the status window. Errors are only logged.
    ''' </summary>
    Private Sub LoadExpectedWksList(ByVal ds As DataSet)
        Try
            My.Forms.mdiNORDEDOR.WksStatusWindow.LoadExpectedWksList(ds)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Get targets below run on the status window's thread through the Invoke wrappers. Each
    ''' returns its preset default when the status window call throws.
    ''' </summary>
    Private Function GetWksSelectionArr() As ArrayList
        Dim arr As New ArrayList
        Try
            arr = My.Forms.mdiNORDEDOR.WksStatusWindow.getSelectedUsersArr()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return arr
    End Function

    Private Function GetConnectedWksCount() As Integer
        Dim count As Integer = 0
        Try
            count = My.Forms.mdiNORDEDOR.WksStatusWindow.Count
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return count
    End Function

    Private Function GetWksSelections() As ArrayList
        Dim arr As New ArrayList
        Try
            arr = My.Forms.mdiNORDEDOR.WksStatusWindow.getSelections()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return arr
    End Function

    Private Function GetConnectedWks() As List(Of WksStatus)
        Dim lst As New List(Of WksStatus)
        Try
            lst = My.Forms.mdiNORDEDOR.WksStatusWindow.getConnectedWorkstations()
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Looks up the status entries for the workstation identifiers in arrWho and returns them
    ''' typed. InvokeGetWksDetail converts the result to an ArrayList.
    ''' </summary>
    Private Function GetWksDetail(ByVal arrWho As ArrayList) As List(Of WksStatus)
        Dim lst As New List(Of WksStatus)
        Try
            lst = My.Forms.mdiNORDEDOR.WksStatusWindow.getUserDetailArr(arrWho)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
        Return lst
    End Function

    Private Sub SetWksSelection(ByVal arr As List(Of Guid))
        Try
            My.Forms.mdiNORDEDOR.WksStatusWindow.setSelectedUsers(arr)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first three columns are the name, the status text from genDetailStatus and the
    ''' description. The raw attention flags, app plan and URL plan follow as subitems 3 to 5. For
    ''' example, attnFlags 5 puts "5" in subitem 3 beside the status text built from it.
    ''' </summary>
    Private Function CreateNewLVI(ByVal name As String, ByVal attnFlags As Integer, ByVal appPlanName As String, ByVal urlPlanName As String, ByVal wksDescription As String) As ListViewItem
        Dim cols(2) As String
        cols(0) = name
        Dim lvi As ListViewItem
        Dim status As String = genDetailStatus(attnFlags, appPlanName, urlPlanName)
        cols(1) = status
        cols(2) = wksDescription
        lvi = New ListViewItem(cols)
        lvi.SubItems.Add(CStr(attnFlags))
        lvi.SubItems.Add(appPlanName)
        lvi.SubItems.Add(urlPlanName)
        Return lvi
    End Function

    ''' <summary>
    ''' Refreshes captions for workstations already shown in the viewer. Rows without a viewer item
    ''' are skipped, so this never adds items.
    ''' </summary>
    Private Sub UpdateImageViewer(ByVal myData As DataTable)
        Dim found As Boolean
        Dim caption, userName As String
        Dim item As ImageViewerItem = Nothing
        caption = String.Empty
        userName = String.Empty
        found = False
        Try
            For Each row As DataRow In myData.Rows
                ' A WHOID that is not a valid Guid throws here, and the catch ends the loop, so
                ' later rows keep their old captions.
                found = viewer.getImageViewerItem(New Guid(row("WHOID").ToString()), item)
                If found Then
                    ' The preference chooses whether captions show the full name or the user ID.
                    ' The same choice is made in AddItemToImageViewer.
                    If ServerCon.Preferences.StatusUseNames Then
                        userName = CStr(row("FULLNAME"))
                    Else
                        userName = CStr(row("DUSERID"))
                    End If
                    caption = buildCaption(userName, CStr(row("WKSDESCRIPTION")))
                    If item IsNot Nothing Then
                        InvokeUpdateImageViewerItemCaption(item, caption)
                    End If
                End If
                ' Reset for each row so one row's match cannot carry over to the next.
                found = False
            Next
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the image only when the viewer already holds an item for the Guid. Unknown Guids are
    ''' ignored.
    ''' </summary>
    Private Sub UpdateImageViewerItem(ByVal gGuid As Guid, ByVal img As Image)
        Dim item As ImageViewerItem = Nothing
        Try
            If viewer.getImageViewerItem(gGuid, item) Then
                item.Image = img
            End If
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The caption is built from the workstation state before the try block. An existing item only
    ''' gets its caption refreshed, which keeps one viewer item per whoid.
    ''' </summary>
    Private Sub AddItemToImageViewer(ByVal whoid As Guid, ByRef item As MonitorEventWksState)
        Dim caption, userName As String
        Dim viewerItem As ImageViewerItem = Nothing
        userName = String.Empty
        caption = String.Empty
        If ServerCon.Preferences.StatusUseNames Then
            userName = item.sFName
        Else
            userName = item.sDuserId
        End If
        caption = buildCaption(userName, item.sDescription)
        Try
            If viewer.getImageViewerItem(whoid, viewerItem) Then
                viewerItem.Caption = caption
                Return
            End If
            ' New items start with no image and carry the ctxMnuItem context menu. Thumbnails are
            ' filled in later through UpdateImageViewerItem.
            viewer.add(Nothing, caption, whoid, ctxMnuItem)
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The message payload must be a MonitorEventWksState. A failed cast or any later error is
    ''' logged, and an error box is shown on the MDI parent's thread.
    ''' </summary>
    Private Sub AddWks(ByVal msg As MCRMessageData)
        Try
            Dim wksState As MonitorEventWksState = CType(msg.oData, MonitorEventWksState)
            ' The viewer item is added before the status list is updated for the same workstation.
            AddItemToImageViewer(msg.gFromWho, wksState)
            InvokeProcessWks(msg.gFromWho, wksState)
        Catch ex As Exception
            Log.WriteException(ex)
            InvokeShowMessageBox(mdiNORDEDOR.Instance, My.Resources.rallevel.AddWorkstationException, My.Resources.Resources.ErrorMsg, MessageBoxIcon.Hand)
        End Try
    End Sub

End Class

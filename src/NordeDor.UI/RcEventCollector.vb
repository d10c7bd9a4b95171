Imports NordeDor.Interop

''' <summary>
''' Collects the remote-control input (mouse and keys) the receiver window captures and hands it
''' on in batches: SendCheck, called on a timer, closes the batch gathered so far and raises
''' RCListReady, whose handler takes it with GetNextSendList. Input may be added from any thread.
''' </summary>
Public Class RcEventCollector

    Public Event RCListReady()

    Private ReadOnly m_Lock As New Object
    Private m_Current As New List(Of RCINPUT)
    Private ReadOnly m_Ready As New Queue(Of List(Of RCINPUT))

    Public Sub AddInput(ByVal input As RCINPUT)
        SyncLock m_Lock
            m_Current.Add(input)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closes the current batch, if it holds any input, and announces it.
    ''' </summary>
    Public Sub SendCheck()
        SyncLock m_Lock
            If m_Current.Count = 0 Then Return
            m_Ready.Enqueue(m_Current)
            m_Current = New List(Of RCINPUT)
        End SyncLock
        RaiseEvent RCListReady()
    End Sub

    ''' <summary>
    ''' The oldest closed batch, or an empty list when none is waiting.
    ''' </summary>
    Public Function GetNextSendList() As List(Of RCINPUT)
        SyncLock m_Lock
            If m_Ready.Count = 0 Then Return New List(Of RCINPUT)
            Return m_Ready.Dequeue()
        End SyncLock
    End Function

    Public Sub ClearLists()
        SyncLock m_Lock
            m_Current.Clear()
            m_Ready.Clear()
        End SyncLock
    End Sub

End Class

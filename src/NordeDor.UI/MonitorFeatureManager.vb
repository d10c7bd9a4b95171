''' <summary>
''' This class is intended to keep track of the permissions that the monitor currently has.
''' </summary>
''' <remarks></remarks>
Public Class MonitorFeatureManager

    ''' <summary>
    ''' Raised on every setter call, even when the value does not change, so handlers should re-read
    ''' all four properties.
    ''' </summary>
    Public Event InvalidateFeatureUse()

    ''' <summary>
    ''' Each member is a single bit, so the permissions combine in one value; ScreenBroadcaster and
    ''' ReceiveFiles together give 1 + 4 = 5.
    ''' </summary>
    <Flags()>
    Private Enum Features As Integer
        ScreenBroadcaster = 1 << 0      'Allows monitor to create screen broadcasts.
        Chat = 1 << 1                   'Allows monitor to send chat messages.
        ReceiveFiles = 1 << 2           'Allows monitor to send files to the session file cache.
        FileTranfer = 1 << 3            'Allows monitor to perform file content transer actions.
    End Enum

    ''' <summary>
    ''' Starts at 0, so every permission is off until a setter turns it on.
    ''' </summary>
    Private m_Flags As UInteger = 0

    Public Property ScreenBroadcaster As Boolean
        Get
            Return ((m_Flags And Features.ScreenBroadcaster) = Features.ScreenBroadcaster)
        End Get
        Set(value As Boolean)
            If value Then
                m_Flags = m_Flags Or Features.ScreenBroadcaster
                RaiseEvent InvalidateFeatureUse()
            Else
                ' Not clears only this bit; the other permissions keep their values.
                m_Flags = m_Flags And (Not Features.ScreenBroadcaster)
                RaiseEvent InvalidateFeatureUse()
            End If
        End Set
    End Property

    Public Property Chat As Boolean
        Get
            Return ((m_Flags And Features.Chat) = Features.Chat)
        End Get
        Set(value As Boolean)
            If value Then
                m_Flags = m_Flags Or Features.Chat
                RaiseEvent InvalidateFeatureUse()
            Else
                m_Flags = m_Flags And (Not Features.Chat)
                RaiseEvent InvalidateFeatureUse()
            End If
        End Set
    End Property

    Public Property ReceiveFiles As Boolean
        Get
            Return ((m_Flags And Features.ReceiveFiles) = Features.ReceiveFiles)
        End Get
        Set(value As Boolean)
            If value Then
                m_Flags = m_Flags Or Features.ReceiveFiles
                RaiseEvent InvalidateFeatureUse()
            Else
                m_Flags = m_Flags And (Not Features.ReceiveFiles)
                RaiseEvent InvalidateFeatureUse()
            End If
        End Set
    End Property

    Public Property TransferFiles As Boolean
        Get
            ' This property reads and writes the FileTranfer bit, value 8.
            Return ((m_Flags And Features.FileTranfer) = Features.FileTranfer)
        End Get
        Set(value As Boolean)
            If value Then
                m_Flags = m_Flags Or Features.FileTranfer
                RaiseEvent InvalidateFeatureUse()
            Else
                m_Flags = m_Flags And (Not Features.FileTranfer)
                RaiseEvent InvalidateFeatureUse()
            End If
        End Set
    End Property

End Class

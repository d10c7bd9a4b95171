Imports System.IO
Imports NordeDor.ElviLio.Monitor

Partial Public Class frmFileReceive

    ''' <summary>
    ''' The file collection window of the monitor: mcr sends the request; directed means only the
    ''' workstations in selected (their ids) are asked. The received-files group stays hidden (and
    ''' the window short) until the request has gone out.
    ''' </summary>
    Public Sub New(ByVal mcr As MCRClass, ByVal directed As Boolean, ByVal selected As ArrayList)
        InitializeComponent()
        instance = Me
        _MCR = mcr
        bIsDirected = directed
        arrSelected = If(selected, New ArrayList)
        NMAXLOCKWAIT = 5000
        _lockObj = New Object
        _lockQueueObject = New Object
        inQueue = New Queue
        dictWorkstations = New Dictionary(Of Guid, WorkstationName)
        dictWorkstationsQueuedForDownload = New Dictionary(Of Guid, String)
        dictDownloadedFiles = New Dictionary(Of Guid, String)
        arrFilePrefix = New ArrayList
        sNordeDorDocDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "NordeDor")
        sTempDirectory = Path.Combine(Path.GetTempPath(), "NordeDor", "FileRequests")
        Directory.CreateDirectory(sTempDirectory)
        sRecievAll = "Files will be requested from all connected workstations."
        sRecieveDir = "Files will be requested from {0} of {1} workstations."
        sMsgFmtgSent = "The file request was sent to all connected workstations."
        sMsgFmtgSent_Directed_Pre = "The file request was sent to {0} workstations."
        sMsgFmtgSent_Directed = "The file request was sent to {0} of {1} workstations."
        sMsgFmtReceived = "Files received from {0} of {1} workstations."
        bUseName = ServerCon.Preferences.StatusUseNames
        szReceivedFiles = gbReceivedFiles.Size
        gbReceivedFiles.Visible = False
        Size = New System.Drawing.Size(Size.Width, Size.Height - szReceivedFiles.Height)
        AddHandler Me.FormClosed, AddressOf frmFileReceive_FormClosed
        AddHandler mdiNORDEDOR.UserNamePreferenceChanged, AddressOf UserNamePrefChangedHandler
        If frmMonitor2.Instance IsNot Nothing Then AddHandler frmMonitor2.Instance.MonitorWindowNeedsClosing, AddressOf ForceCloseWindow
    End Sub

End Class

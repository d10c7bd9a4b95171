''' <summary>
''' Small value sets that the client reads under its own names. Where a value travels to another
''' part, the member takes that part's number.
''' </summary>
Public Module NordeDorConst

    ''' <summary>
    ''' The return code of a monitor command that went through.
    ''' </summary>
    Public Const errNONE As Integer = 0

    ''' <summary>
    ''' Return code of audioManager.SupportsRecording and StartRecording: 0 means it worked,
    ''' anything else is an error number.
    ''' </summary>
    Public Enum ErrorTypes
        Success = 0
    End Enum

    ''' <summary>
    ''' dwMask values of SessionDataInfo.SessionDataArgs: to a work group (ToGroupID) or to a user
    ''' type in the class (ToUserType).
    ''' </summary>
    Public Enum SessionDataMask
        SessionToClass = ElviLio.SessionDataInfo.USE_USERTYPE
        SessionToGroup = ElviLio.SessionDataInfo.USE_GROUPTYPE
    End Enum

    ''' <summary>
    ''' Page number handed to frmDocument.transmitObj for a page just added (as clsDemonstrationMode
    ''' does).
    ''' </summary>
    Public Enum TransmitInfo
        AddPage = 0
    End Enum

    ''' <summary>
    ''' ServerCon.User.nMediaType; SessionClass starts session media only for type 2.
    ''' </summary>
    Public Enum CMediaUserType
        MEDIAUSER_NONE = 0
    End Enum

    ''' <summary>
    ''' ServerCon.User.nDUserTypeID: 0 student, 1 faculty, 2 admin (ElviLio.Enums.DUserType), 3 an
    ''' account that may only monitor.
    ''' </summary>
    Public Enum NordeDorUserType
        MONITOR = 3
    End Enum

End Module

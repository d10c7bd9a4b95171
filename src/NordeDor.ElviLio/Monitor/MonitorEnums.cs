namespace NordeDor.ElviLio.Monitor
{
    using System;
    using NordeDor.Common;
    using NordeDor.Common.MonitorTypes;

    /// <summary>
    /// Return codes of the monitor (MCR) calls. OK is 0, as the server's RET for success. Codes the
    /// server also reports carry the number Errors gives them; the others lie in 9000067xx.
    /// </summary>
    public enum NordeDor_Error
    {
        OK = 0,
        FAIL = 900006700,
        INVALID_TYPE = 900006701,
        NOTCONNECTED = 900006702,
        INVALID_MCRID = 900006703,
        MCR_NOT_ACTIVE = Errors.ERR_MCR_NOTACTIVE,
        MCR_START_FAILED = 900006704,
        MCR_STOP_FAILED = 900006705,
        MCR_START_RC = 900006706,
        MCR_STOP_RC = 900006707,
        MCR_SEND_MESSAGE = Errors.ERR_MCR_SEND_MSG,
        MCR_SEND_FILEGROUP = 900006708,
        MCR_SEND_FILE = 900006709,
        MCR_GET_FILE = 900006710,
        MCR_SEND_SHUTDOWN = 900006711,
        MCR_SEND_OPENAPP = 900006712,
        MCR_SEND_CLOSEAPP = 900006713,
        MCR_SEND_OPENURL = 900006714,
        MCR_PENDING = Errors.ERR_EVENT_MCR_PENDING,
        MCR_INVALID_CONTROLTYPE = Errors.ERR_INVALID_MCRPULL_MONITORTYPE,
        FILE_ACCESS_DENIED = 900006715,
        FILE_REQUEST_ERROR = 900006716,
        NOT_EXIST = Errors.ERR_NO_MCR_FILE,
        WKS_NO_ACTIVEHOST = 900006723,
        WKS_NOT_LOGEDIN = 900006717,
        SVR_INVALID_CLIENT = 900006718,
        SVR_INFO_EMPTY = 900006719,
        TIMEOUT = Errors.ERR_WEB_TIMEOUT,
        RESTRICTED_IP = Errors.WARN_MCR_IPADDR_NOT_ALLOWED,
        WKS_DUP_DLABWKS = Errors.ERR_DLAB_WKS_HAS_DUPLICATES,
        WKS_LABWKS_INSTRUCTOR = Errors.ERR_DLAB_WKS_IS_FACULTY,
        NOT_ALLOWEDLICENSE = Errors.ERR_MCR_FATAL_LICENSE_KEY,
        INVALID_LABID = Errors.ERR_MCR_LAB_TAKEN,
        VERSION_MISMATCH_OLDCLIENT_NEWSERVER = 900006720,
        VERSION_MISMATCH_NEWCLIENT_OLDSERVER = 900006721,
        VERSION_MISMATCH_OLDCLIENT_SIX_SERVER = 900006722
    }

    /// <summary>
    /// Monitor command numbers carried in MCRMessageData.nMCRCommand and returned by MCRControl,
    /// plus the server's file and workstation return codes. A command the instructor's window
    /// also knows as an MCR_COMMAND_TYPE takes that number (the state update is 1, as the MCR
    /// calls send it literally; keepalive 15, as MCRClass notes); the others stay below 100.
    /// </summary>
    public static class MonitorCommand
    {
        public const int SAFE = 0;
        public const int WKS_UPDATE_STATE = (int)MCR_COMMAND_TYPE.MCR_PR_WKS_ON;
        public const int WKS_ATTACH = 2;
        public const int WKS_DETACH = 3;
        public const int WKS_PENDING = 4;
        public const int SEND_FILEGROUP = (int)MCR_COMMAND_TYPE.MCR_SUBMIT;
        public const int REC_FILEGROUP = 6;
        public const int SEND_SHUTDOWN = 7;
        public const int SEND_OPENAPP = 8;
        public const int GET_REMOTE_DESKTOP = 9;
        public const int STOP_REMOTE_DESKTOP = 10;
        public const int SEND_CLOSEAPP = 11;
        public const int SEND_OPENURL = 12;
        public const int WKS_CHAT = (int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE;
        public const int WKS_CHATMULTI = (int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE_MULT;
        public const int WKS_KEEPALIVE = (int)MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE;
        public const int WKS_CHATINVITE = 16;

        // server return codes
        public const int MISSING_FILEGROUP = Errors.ERR_MCRFILEGROUP_UPDATE;
        public const int DUPLICATE_FILEGROUP = Errors.ERR_MCRFILEGROUP_INSERT;
        public const int DUPLICATE_FILE = Errors.ERR_MCRFILE_INSERT;
        public const int DUPLICATE_CHUNK = Errors.ERR_MCRFILE_DUPLICATE_CHUNK;
        public const int SVR_USER_WKS_DELETED = 900006730;
        public const int SVR_FREE_WKS_DELETED = 900006731;
        public const int SVR_LAB_WKS_DELETED = 900006732;
        public const int SVR_NEW_AHWKS_DISABLED = 900006733;
        public const int SVR_USER_WKS_ALREADY_EXISTS = 900006734;

        /// <summary>
        /// Servers above 5.4 (ServerVersionNumber form, major*1000000 + minor*10000 + build*100)
        /// hand out the expected workstations.
        /// </summary>
        public const int VersionSupportsExpWks = 5040000;
    }

    /// <summary>
    /// Who a monitor party is (nWhoType / nToWhoType / nMonitorType). 1 is the instructor that
    /// runs frmMonitor2; 2 addresses the lab workstations.
    /// </summary>
    public enum MonitorType
    {
        FLIP_LAB_MACHINE = 2,
        SET_IT = 3,
        USER_WORKSTATION = 4
    }

    /// <summary>
    /// Kinds of MonitorEventData raised by MCRClass. The RS_* values travel as remote-screen
    /// command numbers, so they stay clear of MonitorCommand and of MonitorTypes.MCR_COMMAND_TYPE.
    /// </summary>
    public enum MonitorEventType
    {
        WKS_UPDATE_ALL = 1,
        WKS_ATTACH,
        WKS_ATTACH_ASK,
        WKS_DETACH,
        WKS_DETACH_USER,
        MESSAGE_FROM_SERVER,
        SAFE_STOP_SVC,
        EXPECTEDWKSDATA,
        SEND_URL_PORTLIST,
        SEND_WHITE_LIST,
        SEND_WHITE_LIST_APPS,
        FILE_TRANSFER_UPLOAD,
        FILE_TRANSFER_DOWNLOAD,
        FILE_TRANSFER_WKS_FILE,
        FILE_TRANSFER_FILE_DUPLICATE,
        RS_RC_INIT = 301,
        RS_RC_INPUT,
        RS_RC_END,
        RS_END,
        RS_RESTART
    }

    /// <summary>
    /// What runs the monitor on this machine.
    /// </summary>
    public enum ControlType
    {
        DLAB_CLIENT_OR_SERVICE = 1
    }

    /// <summary>
    /// Attention (lock) levels, as ComputerLockFlags bits.
    /// </summary>
    public enum AttentionFlags
    {
        Release = ComputerLockFlags.CLEAR,
        LockInput = ComputerLockFlags.MOUSE | ComputerLockFlags.KEYBOARD,
        All = ComputerLockFlags.SCREEN | ComputerLockFlags.MOUSE | ComputerLockFlags.KEYBOARD
    }
}

using NordeDor.Common;

// The wire constants of the NordeDor protocol, all in one place: element and attribute names,
// transaction numbers (the TRN of a REQ="SRV" request) and result codes. The central server
// stand-in uses these very constants. Transaction numbers written as literals in MessageClass
// (16-19, 21, 27-35, 45-49, 51, 54-61, 63-65, 100, 101, 1009, 1010, 4503-4531, 5632, 5633,
// 5639, 6100-6106, 7001, 8000) are not used again here.
namespace NordeDor.Communication
{
    /// <summary>
    /// Element and attribute names; each is its own name without _STR.
    /// </summary>
    public static class Config
    {
        public const string NORDEDOR_STR = "NORDEDOR";
        public const string REQ_STR = "REQ";
        public const string SRV_STR = "SRV";
        public const string SES_STR = "SES";
        public const string TRN_STR = "TRN";
        public const string RET_STR = "RET";
        public const string MSG_STR = "MSG";
        public const string STS_STR = "STS";
        public const string DAT_STR = "DAT";
        public const string DATA_STR = "DATA";
        public const string OBJ_STR = "OBJ";
        public const string GRP_STR = "GRP";
        public const string PTC_STR = "PTC";
        public const string NID_STR = "NID";
        public const string CID_STR = "CID";
        public const string MID_STR = "MID";
        public const string NUM_STR = "NUM";
        public const string MYG_STR = "MYG";
        public const string GNO_STR = "GNO";
        public const string UFS_STR = "UFS";
        public const string MED_STR = "MED";
        public const string DCT_STR = "DCT";
        public const string RCI_STR = "RCI";
        public const string SWT_STR = "SWT";
        public const string RWT_STR = "RWT";
        public const string DML_STR = "DML";
        public const string STA_STR = "STA";
        public const string NOW_STR = "NOW";
        public const string UM_STR = "UM";
        public const string CDET_STR = "CDET";
        public const string IDET_STR = "IDET";
        public const string DET_STR = "DET";
        public const string IOVR_STR = "IOVR";
        public const string DT_STR = "DT";
        public const string MS_STR = "MS";
        public const string ST_STR = "ST";
        public const string TICK_STR = "TICK";
        public const string HID_STR = "HID";
        public const string EID_STR = "EID";
    }

    /// <summary>
    /// Names in the monitor (MCR) replies.
    /// </summary>
    public static class NordeDorTags
    {
        public const string DATA_COMPONENT = Config.DAT_STR;
        public const string VERSION_COMPONENT = "VRS";
        public const string INSTRUCTOR_ID = "IID";
        public const string LOGGING_COMPONENT = "LGX";
        public const string LAB_ID = "LID";
        public const string LAB_ALLOW_DCLASS = "LAD";
        public const string URL_LIST_ALLOW = "UAL";
        public const string URL_APP_LIST_ALLOW = "UAAL";
    }

    /// <summary>
    /// Sign-on, account and poll transactions. The poll numbers are the codes SessionClass
    /// queues its poll calls under (0x16, 0x17, 0x18, 0x44).
    /// </summary>
    public enum NordeDorReqSRV
    {
        SignOn = 1,
        SignOff = 2,
        ChangePassword = 3,
        ComCheck = 4,
        GetDUserFieldInfo = 5,
        SignUpUser = 6,
        SignUpClass = 7,
        RemoteAuthenticate = 8,
        RemoteAttach = 9,
        ClassUserRemoteVerifyAdd = 10,
        MultipleChoiceClear = 0x16,
        MultipleChoiceVote = 0x17,
        MultipleChoiceTally = 0x18,
        MultipleChoiceIndividual = 0x44
    }

    /// <summary>
    /// Notebook and image transactions. ImageGet and ImageSaveOne are the codes SessionClass
    /// queues image fetches (14) and saves (0x35) under.
    /// </summary>
    public enum DataTransaction
    {
        NotebookList = 11,
        NotebookGet = 12,
        NotebookGet_Description = 13,
        ImageGet = 14,
        ImageExists = 15,
        ImageExistsByChecksum = 20,
        NotebookPut_Description = 25,
        TutorAMPut_Description = 26,
        NotebookExist = 36,
        NotebookExistInClass = 37,
        ClassInfo = 38,
        ImageSaveOne = 0x35
    }

    /// <summary>
    /// Audio, image upload and monitor start/stop transactions. FIND_SET_WKS_4_DEMO_MODE (4523)
    /// and MCR_GET_TAKEN_USER_WKS (4505) are the numbers MessageClass.AudioAndWorkstations.cs notes beside them.
    /// </summary>
    public enum MsgId
    {
        START_AUDIO_SAVE = 39,
        SEND_AUDIO = 40,
        GET_AUDIO = 41,
        AUDIO_EXISTS = 42,
        DELETE_AUDIO = 43,
        PUT_IMAGE = 44,
        START_MCR_PULL = 4500,
        STOP_MCR_PULL = 4501,
        MCR_CONTROL = 4502,
        MCR_GET_ACTIVE_WKS = 4504,
        MCR_GET_TAKEN_USER_WKS = 4505,
        MCR_GET_EXPECTED_WKS = 4506,
        FIND_SET_WKS_4_DEMO_MODE = 4523
    }

    /// <summary>
    /// Monitor state and lab transactions.
    /// </summary>
    public enum NordeDorTrans
    {
        MCR_INITMESSUP = 4511,
        MCR_SETLOCKINGSTATE = 4513,
        MCR_SETURLBLOCKINGSTATE = 4514,
        MCR_SETPOLLSTATE = 4515,
        MCR_SETPOLLANSWER = 4516,
        MCR_SETFILEUPLOADPERCENT = 4517,
        MCR_SETFILERECEIVESTATE = 4518,
        MCR_ANSWERPENDING = 4519,
        MCR_ANSWERTAKEN = 4520,
        MCR_GETDYKNOWLABS = 4521,
        MCR_GETDCLASSES = 4522,
        MCR_GETGLOBALBLOCKINGRULES = 4507,
        MCR_GETGLOBALURLBLOCKINGRULES = 4525,
        MCR_GETMODCOMBCLASSES = 4526,
        MCR_SETCHATSTATE = 4532,
        NA_GETLABLAYOUT = 4533
    }

    /// <summary>
    /// Result codes of the monitor start and workstation calls. The warnings are what the server
    /// returns when a start takes over (or keeps) a lab or class another monitor, or this user,
    /// already had; they still count as a successful start.
    /// </summary>
    public static class ReturnCodes
    {
        public const int SUCCESS = Errors.SUCCESS;
        public const int ERROR_MESSAGE_RD = Errors.ERR_XML_READ;
        public const int ERROR_MESSAGE_RD_NO_DAT = Errors.ERR_NOREAD_DATA;
        public const int ERROR_HTTP_GETADDR_RD = Errors.ERR_MCR_GET_HOSTNAME;
        public const int ERROR_DUSER_ID_NOT_VALID = Errors.WARN_INVALID_INPUT;
        public const int ERROR_MACADDRESS_NOT_VALID = Errors.ERR_NO_MACADDR_FREE_WKS;
        public const int WARNING_OVERRIDING_EXISTING_MCR = 800002000;
        public const int WARNING_OVERRIDING_EXISTING_LAB_MCR = 800002001;
        public const int WARNING_BECOMING_MCR_ALREADY_OWNED_BY_SELF = 800002002;
        public const int WARNING_MCR_ALREADY_OWNED_BY_SELF = 800002003;
    }

    /// <summary>
    /// Outcome of reading a notebook or image reply.
    /// </summary>
    public enum StatusCode
    {
        OK = Errors.SUCCESS,
        MallformedXmlRecieved = Errors.ERR_NOREAD_DATA,
        MallformedXmlException = Errors.ERR_XML_READ
    }

    /// <summary>
    /// Outcome of reading a monitor (MCR) reply.
    /// </summary>
    public enum ErrorCodes
    {
        ERROR_NORDEDOR_XMLERROR = Errors.ERR_XML_READ,
        ERROR_NORDEDOR_XML_EXPECTED_DAT = Errors.ERR_NOREAD_DATA,
        ERROR_NORDEDOR_COULD_NOT_GETHOSTINFO = Errors.ERR_MCR_HOST_INFO,
        ERROR_NORDEDOR_NA_COULD_NOT_GETHOSTINFO = Errors.ERR_MB_HOST_INFO,
        ERROR_NORDEDOR_VERSION_CHECK_FAIL = Errors.ERR_54_OLD_VER_MCR_INIT
    }

    public static class NordeDorError
    {
        public const int ERR_SUCCESS = Errors.SUCCESS;
    }

    public static class TranConsts
    {
        public const int RC_SUCCESS = Errors.SUCCESS;
    }

    /// <summary>
    /// Timeouts, in milliseconds, of calls that move large data.
    /// </summary>
    public enum HttpTimeouts
    {
        AUDIO_DATA_CLT_SVR_COM_TIME_OUT = 120000
    }

    /// <summary>
    /// The logging value of the monitor start reply (LGX) when the server sends none: -1, keep the
    /// local setting.
    /// </summary>
    public enum NordeDorLogging
    {
        CONNECT_LISTEN = -1
    }

    public static class HelperTools
    {
        /// <summary>
        /// A dotted version as one number, two decimal digits per part after the first, as
        /// MessageClass.ServerVersionNumber counts: "5.3.0.0" gives 5030000, "5.5.21" 5052100.
        /// Missing parts count as 0; text that is not a version gives 0.
        /// </summary>
        public static int GetVersionNumber(string version)
        {
            string[] parts = (version ?? string.Empty).Split('.');
            int number = 0;
            for (int n = 0; n < 4; n++)
            {
                int part = 0;
                if (n < parts.Length && !int.TryParse(parts[n], out part))
                    return 0;
                number = number * 100 + part;
            }
            return number;
        }
    }
}

using System;
using System.IO;
using System.Data;
using System.Net;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using NordeDor.Common;
using NordeDor.Communication;
using System.Net.Sockets;
using System.Diagnostics;
using NordeDor.ElviLio.Properties;

namespace NordeDor.ElviLio.Monitor
{
    public class MCRClass
    {
        #region Constants
        private const int CommErrorSleepEx = 100;
        private const int CommErrorSleepExTotal = 10000;
        private const string localHost = "127.0.0.1";
        public const int svcRCSpeed = 600; //milliseconds
        public const int HIGH_SPEED = 1000; //milliseconds 
        public const int LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT = 10;
        //*********NOTE*NOTE***************
        //in case these get changed due to intragration of new opcodes
        //in MonitorCommand.cs
        //get remote desktop - 9,
        //end remote desktop - 10
        //keepalive - 15
        #endregion

        #region Events 

        private const string TERM_SERVICE = "TermService";
        public event NordeDorMonitorEvent MonitorEvent;

        public void RaiseMonitorEvent(MonitorEventData o)
        {
            if (MonitorEvent != null)
            {
                MonitorEvent(o);
            }
        }

        public event MonitorFileRequestRetryEvent FileRequestRetryEvent;

        public void RaiseFileRequestRetryEvent(ref bool bRetry, int InRetCode)
        {
            if (FileRequestRetryEvent != null)
            {
                FileRequestRetryEvent(ref bRetry, InRetCode);
            }
        }
        #endregion

        #region Members
        // Threads....
        private Thread _comloopThread;
        private Thread _dataloopThread;
        private Thread _messageloopThread;
        private Thread _desktopswitcherThread;
        private NordeDorSettings dkSettings;

        private string str_LastIPAddress;
        private bool WindowsAuthentication;
        private int nMilliSecIntervalNoMCR = 60000;
        private int nMilliSecLoggedOnCheck = 5000;
        private int nMilliSecDataCheck = 15000;
        private int _MonitorIntervalTime = 2500;
        
        public int MonitorIntervalTime
        {
            get
            {
                if (_SvcRcMode && WHOTYPE == 1)
                    return RCSpeed;
                else if (HighSpeedMode)
                    return HIGH_SPEED;
                return _MonitorIntervalTime;
            }
            set
            {
                if (value >= HIGH_SPEED && value <= 15000)
                {
                    _MonitorIntervalTime = value;
                }
                else
                {
                    _MonitorIntervalTime = 2500;
                }
            }
        }

        private string MACAddress
        {
            get
            {
                return MacAddr.GetMacAddrs();
            }
        }

        public string IPAddress
        {
            get
            {
                // Get Host info...
                string strReturn = string.Empty;
                try
                {
                    IPHostEntry _hostEntry = Dns.GetHostEntry(Dns.GetHostName());

                    // Grab the first IP Addr...
                    foreach (IPAddress ip in _hostEntry.AddressList)
                    {
                        if (ip.AddressFamily == AddressFamily.InterNetwork)
                        {
                            strReturn = ip.ToString();
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    strReturn = string.Empty;
                }

                return strReturn;
            }
        }

        private string IPV6Address
        {
            get
            {
                // Get Host info...
                string strReturn = string.Empty;
                try
                {
                    IPHostEntry _hostEntry = Dns.GetHostEntry(Dns.GetHostName());

                    // Grab the first IP Addr...
                    foreach (IPAddress ip in _hostEntry.AddressList)
                    {
                        if (ip.AddressFamily == AddressFamily.InterNetworkV6)
                        {
                            strReturn = ip.ToString();
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    strReturn = string.Empty;
                }

                return strReturn;
            }
        }

        private string HostName
        {
            get
            {
                // Get Host info...
                string strReturn = string.Empty;
                try
                {
                    strReturn = Dns.GetHostName();
                }
                catch (Exception ex)
                {
                    string err = ex.Message;
                    strReturn = string.Empty;
                }

                return strReturn;
            }
        }

        private string LastIPAddress
        {
            get
            {
                return str_LastIPAddress;
            }
            set
            {
                str_LastIPAddress = value;
            }
        }

        private int _nWhoType;
        public int WHOTYPE
        {
            get
            {
                return _nWhoType;
            }
        }

        public int RCSpeed
        {
            get
            {
                if (_RcSpeed > 0)
                    return _RcSpeed;

                return svcRCSpeed;
            }
        }

        // public members...
        public MessageClass MSG;
        private bool Running; // start-stop flag

        // MCR members....
        bool _bDoMCRControl;
        bool _bDoDataUpdate;
        bool _SvcRcMode;
        int _RcSpeed = 0;
        private bool b_HighBandWidthDemo = false;
        private bool b_ChatOn = false;
        private bool b_RampDown = false;
        public bool HighBandWidthDemo
        {
            get
            {
                return b_HighBandWidthDemo;
            }
            set
            {
                b_HighBandWidthDemo = value;
            }
        }
        public bool ChatOn
        {
            get
            {
                return b_ChatOn;
            }
            set
            {
                b_ChatOn = value;
            }
        }
        public bool RampDown
        {
            get
            {
                return b_RampDown;
            }

            set
            {
                if (b_RampDown != value)
                {
                    b_RampDown = value; 
                    if (value)
                    {
                        //Showing that we are clearing a change to ramp down this indicates that
                        // something caused the ramp down from high speed mode to be stopped.
                        Log.WriteFormatted("HighSpeedMode", "Returning to normal polling rate in MessageComLoop");
                    }
                    else
                    {
                        Log.WriteFormatted("HighSpeedMode", "Removing restriction for high speed mode in MessageComLoop");
                    }
                }
            }
        }
        private bool b_ParticipantFileRequestActive = false;
        public bool ParticipantFileRequestActive
        {
            get
            {
                return b_ParticipantFileRequestActive ;
            }
            set
            {
                b_ParticipantFileRequestActive = value;
                if (value)
                {
                    Log.WriteFormatted("FileRequest", "Participant File Request: ACTIVE.");
                }
                else
                {
                    Log.WriteFormatted("FileRequest", "Participant File Request: INACTIVE");
                }
            }
        }
        private int i_LoopsWithoutInteractiveElement = 0;

        public bool HighSpeedMode
        {
            get{ return !RampDown && (ChatOn || HighBandWidthDemo);}
        }
        // public members....
        private string _WindowsUser = "";

        public string WINDOWSUSER
        {
            get
            {
                return _WindowsUser;
            }
        }

        private string _WindowsDomain = "";
        public int nMonitorType = (int)MonitorType.SET_IT;
        public int nControlType = (int)ControlType.DLAB_CLIENT_OR_SERVICE;

        public bool WindowsIsLoggedIn { get { return (!string.IsNullOrEmpty(_WindowsUser) && !string.IsNullOrEmpty(_WindowsDomain)); } }

        private string _oldWindowsUser = "";
        private string _oldWindowsDomain = "";
        public bool WindowsWasLoggedIn { get { return (_oldWindowsUser != string.Empty || _oldWindowsDomain != string.Empty);}}

        private Guid _gWho = Guid.Empty;
        public Guid WHO
        {
            get
            {
                return _gWho;
            }
        }

        public Guid NodeID { get; set; }
        private int MID;
        public Guid AuthToken { get; set; }
        bool _FindReset = false;
        private int _nInstID = 0;
        private int _nLabID = 0;
        public int LABID
        {
            get
            {
                return _nLabID;
            }
        }

        private Guid _gDClassID = Guid.Empty;
        public Guid DCLASSID
        {
            get
            {
                return _gDClassID;
            }
        }

        private Guid _gMCRID = Guid.Empty;
        public Guid MCRID
        {
            get
            {
                return _gMCRID;
            }
        }

        public bool ACTIVE
        {
            get
            {
                return (_gMCRID != Guid.Empty);
            }
        }

        private Queue _qSyncOutQue;
        public int OutCount
        {
            get
            {
                int nRet = 0;
                Queue sync = default(Queue);
                try
                {
                    System.Threading.Monitor.Enter(sync = _qSyncOutQue);
                    nRet = _qSyncOutQue.Count;
                }
                finally
                {
                    if (sync != default(Queue))
                        System.Threading.Monitor.Exit(sync);
                }
                return nRet;
            }
        }
        private int i_DemoModeLimit = 30; // default demo mode of 30 minutes
        public int DemoModeLimit
        {
            get
            {
                return i_DemoModeLimit;
            }
            set
            {
                i_DemoModeLimit = value;
            }
        }

        private int i_ParticipantFileTransferSizeLimit = 6291456; // default file transfer size limit of 6MB
        public int ParticipantFileTransferSizeLimit
        {
            get
            {
                return i_ParticipantFileTransferSizeLimit;
            }
            set
            {
                if (value > 0)
                {
                    i_ParticipantFileTransferSizeLimit = value;
                }
            }
        }

        private int i_ExpectedWorkstationCount = -1;
        public int ExpectedWorkstationCount
        {
            get
            {
                return i_ExpectedWorkstationCount;
            }
            set
            {
                i_ExpectedWorkstationCount = value;
            }
        }

        private NordeDorUser NordeDorClientUser;
        private string _userwksDUserID = string.Empty;
        public string DUSERID
        {
            get
            {
                string strChosenUser = string.Empty;
                if (nMonitorType == (int)MonitorType.FLIP_LAB_MACHINE)
                {
                    strChosenUser = NordeDorClientUser.User;
                    if (strChosenUser == string.Empty)
                    {
                        strChosenUser = WINDOWSUSER;
                    }
                }
                else if (nMonitorType == (int)MonitorType.USER_WORKSTATION)
                {
                    strChosenUser = _userwksDUserID;     
                }
                else
                {
                    strChosenUser = NordeDorClientUser.User;
                    if (strChosenUser == string.Empty && WindowsAuthentication)
                    {
                        strChosenUser = WINDOWSUSER;
                    }
                    if (strChosenUser == string.Empty)
                    {
                        strChosenUser = NordeDorUser.LastUser();
                    }
                    if (strChosenUser == string.Empty)
                    {
                        strChosenUser = WINDOWSUSER;
                    }
                }
                return strChosenUser;
            }
        }

        private string _oldDUSERID = string.Empty;
        public string FULLNAME { get { return _fullName; } }
        private string _fullName = string.Empty;

        public bool DIFFUSER
        {
            get
            {
                bool bRet = (_oldDUSERID != DUSERID);
                _oldDUSERID = DUSERID;
                return bRet;
            }
        }

        #endregion

        #region Construction and Destruction

        public MCRClass(Guid gWhoIn, int nWhoType, MessageClass msgClass) 
            : this(gWhoIn, Guid.Empty, Guid.Empty, nWhoType, msgClass)
        {
        }
        public MCRClass(Guid gWhoIn, Guid gNodeIn, Guid gAuthToken, int nWhoType, MessageClass msgClass)
        {
            _gWho = gWhoIn;
            NodeID = gNodeIn;
            _nWhoType = nWhoType;
            AuthToken = gAuthToken;
            MonitorStateSnapshotHandler.CreateSnaphsot();
            MonitorStateSnapshotHandler.ServiceStarted(DateTime.Now);

            Running = true;

            if (msgClass == null)
            {
                dkSettings = NordeDorSettings.Load();
                MSG = new MessageClass(dkSettings);
                MonitorStateSnapshotHandler.SetServer(dkSettings);
            }
            else
            {
                MSG = msgClass;
            }

            if (WHOTYPE == (int)MonitorType.SET_IT)
            {
                StartUpFindLoop();
            }
            _qSyncOutQue = Queue.Synchronized(new Queue());
            NordeDorClientUser = new NordeDorUser();
        }

        // Destructor
        ~MCRClass()
        {
            if (Running)
                Kill();
        }
        #endregion

        #region Thread Handlers

        private void StartUpFindLoop()
        {
            _comloopThread = new Thread(new ThreadStart(FindComLoop));
            _comloopThread.Name = "FindComLoop";
            _comloopThread.Start();
            Running = true;             // set the run flag to true...
        }

        private void StartUpDataLoop()
        {
            _dataloopThread = new Thread(new ThreadStart(DataComLoop));
            _dataloopThread.Name = "DataComLoop";
            _dataloopThread.Start();
        }

        private void StartUpMessageLoop()
        {
            HighBandWidthDemo = false;
            ChatOn = false;
            RampDown = false;
            _messageloopThread = new Thread(new ThreadStart(MessageComLoop));
            _messageloopThread.Name = "MessageComLoop";
            _messageloopThread.Start();
        }

        private void Kill()
        {
            if (Running)
            {
                Running = false;
                Thread.Sleep(200);
            }
        }
        #endregion

        public void Reset()
        {
            Reset(true);
        }
        public void Reset(bool bResetFindLoop)
        {
            if (ACTIVE)
            {
                // reset MCR Assumption...
                // mcrid = 0...
                _gMCRID = Guid.Empty;

                // inform app of change...
                if (WHOTYPE == (int)MonitorType.FLIP_LAB_MACHINE)
                {
                    // disable the connect and disconnect menu item...
                    MonitorEventData data = new MonitorEventData();
                    data.EventType = (int)MonitorEventType.WKS_DETACH;
                    RaiseMonitorEvent(data);
                }
                else
                {
                    MonitorEventData data = new MonitorEventData();
                    data.EventType = (int)MonitorEventType.WKS_DETACH_USER;
                    RaiseMonitorEvent(data);
                }
            }

            if (bResetFindLoop)
            {
                // clear windows users...
                _WindowsUser = "";
                _WindowsDomain = "";
                _oldDUSERID = "";
                _oldWindowsDomain = "";
                _oldWindowsUser = "";

                // clear whoid...
                _gWho = Guid.Empty;
            }

            _gMCRID = Guid.Empty;
            _nLabID = 0;
            _gDClassID = Guid.Empty;
            MID = 0;
            _FindReset = bResetFindLoop;        //just in case there are any wierdo code paths where the 
                                                //monitor calls MCRControl directly (thus trying to attach to the class)
                                                //then calls Reset() Find Com loops needs to be told this is the case.
                                                //craziness resulted from not resetting this flag.  
            _bDoMCRControl = true;              // tell dataloop to run...
        }

        public void CheckAndUpdateIPAddress()
        {
            // Try to get diff dns names if available...
            try
            {
                string strIPAddress = IPAddress;
                Log.WriteFormatted("CheckAndUpdateIPAddress", string.Format("Old IP: {0} New IP: {1}", LastIPAddress, IPAddress));
                if (strIPAddress != localHost)
                {
                    if (!string.IsNullOrEmpty(LastIPAddress) && !string.IsNullOrEmpty(strIPAddress))
                    {
                        if (LastIPAddress != strIPAddress)
                        {
                            #region Check Major Network Change
                            int dotCount = 0;
                            for (int i = 0; i < LastIPAddress.Length && i < strIPAddress.Length && dotCount < 3; ++i)
                            {
                                char curChar = LastIPAddress[i];
                                if (curChar == '.')
                                {
                                    ++dotCount;
                                }
                                if (curChar != strIPAddress[i])
                                {
                                    
                                    Log.WriteFormatted("RESET FIND COM LOOP", "CheckAndUpdateUpdateIPAddress: Resetting Find Com Loop due to significant IPAddress change");
                                    Reset();
                                    break;
                                }
                            }
                            #endregion
                        }
                    }
                    LastIPAddress = strIPAddress;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        public void ServiceShutDown()
        {
            MCRDetach(null);
            Kill();
        }
        #region MCR Interface

        public int StartMCR(Guid gDClassID, int nLabID, bool bOverride, ref string strOverOwnerLab, ref string strOverOwnerClass,
            ref string strOverOwnerLabFN, ref string strOverOwnerClassFN)
        {
            int nRetCode = 0;
            string strErrMsg = "";
            Guid outMCRID = Guid.Empty;
            Guid outDFACID = Guid.Empty;

            strOverOwnerLab = "";
            strOverOwnerClass = "";
            strOverOwnerLabFN = "";
            strOverOwnerClassFN = "";

            int nInstid = 0;

            int nDemoModeLimit = 30;
            int nParticipantFileTransferSizeLimit = 10485760;

            int nExpectedWorkstationCount = -1;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;     // started already...

            try
            {
                nRetCode = MSG.StartMCRPull(NodeID, AuthToken, gDClassID, nLabID, bOverride, ref outDFACID, ref strOverOwnerLab, ref strOverOwnerClass, ref outMCRID,
                    ref nInstid, ref nDemoModeLimit, ref nParticipantFileTransferSizeLimit, ref nExpectedWorkstationCount,
                    ref strOverOwnerLabFN, ref strOverOwnerClassFN);
                if (nRetCode == (int)NordeDor_Error.OK)
                {
                    _gMCRID = outMCRID;
                    _gWho = outDFACID;
                    _gDClassID = gDClassID;
                    _nLabID = nLabID;
                    _nInstID = nInstid;

                    DemoModeLimit = nDemoModeLimit;
                    ParticipantFileTransferSizeLimit = nParticipantFileTransferSizeLimit;
                    ExpectedWorkstationCount = nExpectedWorkstationCount;
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_START_FAILED;
                strErrMsg = ex.ToString();
            }
            finally
            {
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, strErrMsg);
                }
            }
            if (nRetCode == (int)NordeDor_Error.OK)
            {
                if (MSG.ServerVersionNumber > MonitorCommand.VersionSupportsExpWks)
                {
                    DataSet dsExpWks;
                    nRetCode = MSG.MCRGetExpectedWks(NodeID, gDClassID, nLabID, _gMCRID, out dsExpWks);
                    if (nRetCode != (int)NordeDor_Error.OK)
                    {
                        Log.WriteError(nRetCode, "Error getting expected wks: cannot start MCR");
                        return nRetCode;
                    }
                    MonitorEventData data = new MonitorEventData();
                    data.EventType = (int)MonitorEventType.EXPECTEDWKSDATA;
                    data.data = dsExpWks;
                    RaiseMonitorEvent(data);
                }

                StartUpDataLoop();
                StartUpMessageLoop();
            }

            return nRetCode;
        }

        public int StopMCR()
        {
            int nRetCode = 0;
            string strErrMsg = "";
            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            try
            {
                nRetCode = MSG.StopMCRPull(NodeID, AuthToken, MCRID, LABID);
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_STOP_FAILED;
                strErrMsg = ex.Message;
            }
            finally
            {
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, strErrMsg);
                }
            }

            Kill();          // stop data loop...
            Reset();
            _qSyncOutQue.Clear();
            return nRetCode;
        }

        public int GetTakenUserWks(ref DataSet ds)
        {
            return MSG.MCRGetTakenUserWks(NodeID, MCRID, ref ds);
        }

        public int GetPollAnswers(ref DataSet ds)
        {
            int nRetCode = 0;
            
            nRetCode = MSG.MCRGetPollAnswers(NodeID, MCRID, ref ds);
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                Log.WriteError(nRetCode, "ERROR OCCURRED WHILE RETRIEVING POLL ANSWERS FROM SERVER");
            }

            return nRetCode;
        }

        public int GetPollAnswers50(ref DataSet ds)
        {
            int nRetCode = 0;

            nRetCode = MSG.MCRGetPollAnswers50(NodeID, MCRID, ref ds);
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                Log.WriteError(nRetCode, "ERROR OCCURRED WHILE RETRIEVING NORDEDOR 50 POLL ANSWERS FROM SERVER");
            }

            return nRetCode;
        }

        public int GetActiveWks(ref DataSet ds)
        {
            int nRetCode = 0;
            
            // clear out dataset...
            ds = new DataSet();

            // get data...
            nRetCode = MSG.MCRGetActiveWks(NodeID, AuthToken, MCRID, DCLASSID, LABID, ref ds);

            return nRetCode;
        }

        public void ForceWksUpdate()
        {
            _bDoDataUpdate = true;
        }

        public int SetLocking(int nAttnFlag, string strMessage, ArrayList wks, ProgramList list)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            bool bClearAll = false;

            Guid gTemp = Guid.Empty;

            list.UseBlockModernApps = true;
            string strList = ProgramList.XmlSerialize(list);

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            // clear all...
            if (wks == null)
            {
                bClearAll = true;
                wks = new ArrayList();
                wks.Add(gTemp);
            }

            for (int i = 0; i < wks.Count; i++)
            {
                Guid wksID = new Guid(wks[i].ToString());
                nRetCode = MSG.MCRSetLockingState(WHO, MCRID, _nInstID, wksID, nAttnFlag, strMessage, strList);
                if (nRetCode == (int)NordeDor_Error.OK)
                {

                    MCRMessageData msg;
                    if (bClearAll)
                    {
                        msg = new MCRMessageData(2, 1, null);
                    }
                    else
                    {
                        msg = new MCRMessageData(wksID, 1, null);
                    }
                    nRetCode = SendMessage(msg);
                }

                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "ERROR SET LOCK WKS: " + wks.ToString());
                    break;
                }
            }
            if (bClearAll)
            {
                wks = null;
            }
            return nRetCode;
        }

        public int SetBlocking(string strAppsName, int nAppsRule, ProgramList list, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            bool bClearAll = false;
            string strList = ProgramList.XmlSerialize(list);

            Guid gTemp = Guid.Empty;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            // clear all...
            if (wks == null)
            {
                bClearAll = true;
                wks = new ArrayList();
                wks.Add(gTemp);
            }


            for (int i = 0; i < wks.Count; i++)
            {
                Guid wksID = new Guid(wks[i].ToString());
                nRetCode = MSG.MCRSetBlockingState(WHO, NodeID, MCRID, AuthToken, _nInstID, wksID, strAppsName, nAppsRule, strList);
                if (nRetCode == (int)NordeDor_Error.OK)
                {

                    MCRMessageData msg;
                    if (bClearAll)
                    {
                        msg = new MCRMessageData(2, 1, null);
                    }
                    else
                    {
                        msg = new MCRMessageData(wksID, 1, null);
                    }
                    nRetCode = SendMessage(msg);
                }
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "ERROR SET APP BLOCKING WKS: " + wks.ToString());
                    break;
                }
            }
            if (bClearAll) { wks = null; }
            return nRetCode;
        }

        public int SetUrlBlocking(string strUrlName, int nUrlRule, URLWhiteList list, ArrayList wks, ProgramList blockList)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            bool bClearAll = false;
            string strList = URLWhiteList.xmlSerialize(list);
            Guid gTemp = Guid.Empty;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            // clear all...
            if (wks == null)
            {
                bClearAll = true;
                wks = new ArrayList();
                wks.Add(gTemp);
            }


            for (int i = 0; i < wks.Count; i++)
            {
                Guid wksID = new Guid(wks[i].ToString());
                nRetCode = MSG.MCRSetUrlBState(NodeID, AuthToken, MCRID, wksID, strUrlName, nUrlRule, strList);
                if (nRetCode == (int)NordeDor_Error.OK)
                {

                    MCRMessageData msg;
                    if (bClearAll)
                    {
                        msg = new MCRMessageData(2, 1, null);
                    }
                    else
                    {
                        msg = new MCRMessageData(wksID, 1, null);
                    }
                    nRetCode = SendMessage(msg);
                }
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "ERROR SET URL BLOCKING WKS: " + wks.ToString());
                    break;
                }
            }
            if (bClearAll) { wks = null; }
            return nRetCode;
        }

        public int SetPoll(MonitorPoll poll)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            Guid gTemp = Guid.Empty;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            string strPollXml = string.Empty;
            try
            {
                strPollXml = MonitorPoll.XmlSerialize(poll);
            }
            catch (Exception expXmlSer)
            {
                Log.WriteException(expXmlSer);
            }

            nRetCode = MSG.MCRSetPollState(NodeID, AuthToken, MCRID, strPollXml);
            if (nRetCode == (int)NordeDor_Error.OK)
            {

                MCRMessageData msg = new MCRMessageData(2, 1, null);
                nRetCode = SendMessage(msg);
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "ERROR SENDING WKS_UPDATE_STATE COMMAND IN SETPOLL");
                }
            }
            else
            {
                Log.WriteError(nRetCode, "ERROR DURING SERVER CALL MCRSETPOLLSTATE IN METHOD SETPOLL");
            }
                

            return nRetCode;
        }

        public int SetFileReceive(MonitorFileTransfer filerequest, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            bool bClearAll = false;

            Guid gTemp = Guid.Empty;
            string strXml = MonitorFileTransfer.XmlSerialize(filerequest);

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            // clear all...
            if (wks == null)
            {
                bClearAll = true;
                wks = new ArrayList();
                wks.Add(gTemp);
            }

            for (int i = 0; i < wks.Count; i++)
            {
                Guid wksID = new Guid(wks[i].ToString());
                nRetCode = MSG.MCRSetFileReceiveState(NodeID, AuthToken, WHO, MCRID, _nInstID, wksID, strXml);
                if (nRetCode == (int)NordeDor_Error.OK)
                {
                    MCRMessageData msg;
                    if (bClearAll)
                    {
                        msg = new MCRMessageData(2, 1, null);
                    }
                    else
                    {
                        msg = new MCRMessageData(wksID, 1, null);
                    }
                    nRetCode = SendMessage(msg);
                }
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "ERROR SET PARTICIPANT FILE TRANSFER STATE WKS: " + wks.ToString());
                    break;
                }
            }
            if (bClearAll)
            {
                wks = null;
            }
            return nRetCode;
        }

        public int MCRSetPollAnswer(string MCAnswer)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            
        
            nRetCode = MSG.MCRSetPollAnswer(WHO, MCRID, _nInstID, MCAnswer);
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                Log.WriteError(nRetCode, "ERROR UPDATING POLL ANSWER IN MCRSETPOLLANSWER");
            }

            return nRetCode;
        }

        public int MCRSetFileUploadPercent(int nFileUploadPercent)
        {
            int nRetCode = (int)NordeDor_Error.OK;
                
            nRetCode = MSG.MCRSetFileUploadPercent(WHO, MCRID, _nInstID, nFileUploadPercent);
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                Log.WriteError(nRetCode, "ERROR UPDATING FILE UPLOAD PERCENT IN MCRSetFileUploadPercent");
            }

            return nRetCode;
        }
        public int StartRC(Guid gToWho)
        {
            int nRetCode = 0;
            try
            {
                if (WHOTYPE == (int)MonitorType.SET_IT)
                    return (int)NordeDor_Error.INVALID_TYPE;    // client...

                if (!ACTIVE)
                    return (int)NordeDor_Error.NOTCONNECTED;    // not active...

                MCRMessageData msg = new MCRMessageData(gToWho, (int)MonitorCommand.GET_REMOTE_DESKTOP, null);
                nRetCode = SendMessage(msg);
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "Error sending start remotecontrol to " + gToWho.ToString());
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_START_RC;
                Log.WriteException(ex, nRetCode);
            }
            return nRetCode;
        }

        public int StopRC(Guid gToWhoId)
        {
            int nRetCode = 0;
            try
            {
                if (WHOTYPE == (int)MonitorType.SET_IT)
                    return (int)NordeDor_Error.INVALID_TYPE;    // client...

                if (!ACTIVE)
                    return (int)NordeDor_Error.INVALID_MCRID;    // not active...

                MCRMessageData msg = new MCRMessageData(gToWhoId, (int)MonitorCommand.STOP_REMOTE_DESKTOP, null);
                nRetCode = SendMessage(msg);
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "Error sending end remotecontrol to " + gToWhoId.ToString());
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_STOP_RC;
                Log.WriteException(ex, nRetCode);
            }
            return nRetCode;
        }

        public int MCRSendFileGroup(MonitorEventFileGroup filegroup, ArrayList wks, ref long nBytesSent, ref int nSentFileCount,
            ref bool bCancel, int nToWhoType, Guid gToWhoID)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            if (filegroup != null && filegroup.Count > 0)
            {
                if (!ACTIVE)
                    return (int)NordeDor_Error.NOTCONNECTED;    // not active...

                try
                {
                    int nTotalKBytesToSend = filegroup.TotalLength / 1024;
                    Log.WriteFormatted("FILE TRANSFER", string.Format("TOTAL BYTES TO SEND: {0}KBs", nTotalKBytesToSend.ToString()));

                    FileTransferUploadData data = new FileTransferUploadData();
                    data.EventType = FileTranserUploadEventType.FILEGROUP_UPLOAD_STARTED;

                    FileTransferUploadFileGroup fileGroup = new FileTransferUploadFileGroup();
                    fileGroup.nFilesCount = filegroup.Files.Count;
                    fileGroup.nFilesUploaded = nSentFileCount;
                    fileGroup.gFileGroupID = filegroup.GroupID;
                    fileGroup.nTotalFilesBytes = nTotalKBytesToSend;
                    fileGroup.nTotalFilesBytesUploaded = (int)nBytesSent;

                    data.data = fileGroup;

                    MonitorEventData monEvtData = new MonitorEventData();
                    monEvtData.EventType = (int)MonitorEventType.FILE_TRANSFER_UPLOAD;
                    monEvtData.data = data;
                    RaiseMonitorEvent(monEvtData);

                    // send all files within file group...
                    foreach (MonitorEventFile file in filegroup.Files)
                    {
                        FileTransferUploadData dataFile = new FileTransferUploadData();
                        dataFile.EventType = FileTranserUploadEventType.FILE_UPLOAD_STARTED;

                        FileTransferUploadFile uploadFile = new FileTransferUploadFile();
                        uploadFile.nFilesCount = filegroup.Files.Count;
                        uploadFile.nFilesUploaded = nSentFileCount;
                        uploadFile.gFileGroupID = filegroup.GroupID;
                        uploadFile.nTotalFilesBytes = nTotalKBytesToSend;
                        uploadFile.nTotalFilesBytesUploaded = (int)nBytesSent;
                        uploadFile.gFILEID = file.FileID;
                        uploadFile.nFileBytes = file.Length;
                        uploadFile.sFileName = file.FileName;
                        uploadFile.nFileChunkCount = (file.Length / 102400);

                        dataFile.data = uploadFile;

                        MonitorEventData monEvtDataFile = new MonitorEventData();
                        monEvtDataFile.EventType = (int)MonitorEventType.FILE_TRANSFER_UPLOAD;
                        monEvtDataFile.data = dataFile;

                        RaiseMonitorEvent(monEvtDataFile);

                        file.GenerateFileHash();

                        nRetCode = MCRSendFileInGroup(file, ref nBytesSent, ref bCancel, nTotalKBytesToSend);
                        if (nRetCode != (int)NordeDor_Error.OK)
                        {
                            Log.WriteError(nRetCode, string.Format("FILE TRANSFER: ERROR OCCURRED WHILE SENDING FILE ({0}) FROM GROUP.", file.FileName));

                            dataFile.EventType = FileTranserUploadEventType.FILE_UPLOAD_ERROR;
                            monEvtDataFile.data = dataFile;
                            RaiseMonitorEvent(monEvtDataFile);

                            dataFile.data = uploadFile;

                            return nRetCode;
                        }
                        else
                        {
                            nSentFileCount++;
                        }

                        if (bCancel)
                        {
                            dataFile.EventType = FileTranserUploadEventType.FILEGROUP_UPLOAD_CANCELLED;
                            monEvtDataFile.data = dataFile;
                            RaiseMonitorEvent(monEvtDataFile);
                            
                            return (int)NordeDor_Error.OK;
                        }
                    }

                    if (nRetCode != (int)NordeDor_Error.OK)
                    {
                        Log.WriteError(nRetCode, "FILE TRANSFER: ERROR OCCURRED WHILE SENDING FILE GROUP.");
                        return nRetCode;
                    }

                    // File Group Was Successfully Sent...
                    
                    // Notify Instructor of file group - but only if we are a workstation...
                    if (nToWhoType == (int)MonitorType.FLIP_LAB_MACHINE)
                    {
                        MCRMessageData msg = new MCRMessageData(gToWhoID, (int)MonitorCommand.SEND_FILEGROUP, filegroup);
                        msg.gFromWho = _gWho;
                        msg.nFromWhoType = _nWhoType;
                        msg.nToWhoType = nToWhoType;
                        SendMessage(msg);
                    }
                    else
                    {
                        Guid gSendAllWks = Guid.Empty;

                        if (wks == null)
                        {
                            wks = new ArrayList();
                            wks.Add(gSendAllWks);
                        }

                        for (int i = 0; i < wks.Count; i++)
                        {
                            Guid wksID = new Guid(wks[i].ToString());
                            MCRMessageData msg = new MCRMessageData(wksID, (int)MonitorCommand.SEND_FILEGROUP, filegroup);
                            msg.gFromWho = _gWho;
                            msg.nFromWhoType = _nWhoType;
                            SendMessage(msg);
                        }
                    }

                    FileTransferUploadData dataFileGroup = new FileTransferUploadData();
                    dataFileGroup.EventType = FileTranserUploadEventType.FILEGROUP_UPLOAD_COMPLETED;

                    FileTransferUploadFileGroup fileGroupCompleted = new FileTransferUploadFileGroup();
                    fileGroupCompleted.nFilesCount = filegroup.Files.Count;
                    fileGroupCompleted.nFilesUploaded = nSentFileCount;
                    fileGroupCompleted.gFileGroupID = filegroup.GroupID;
                    fileGroupCompleted.nTotalFilesBytes = nTotalKBytesToSend;
                    fileGroupCompleted.nTotalFilesBytesUploaded = (int)nBytesSent;

                    dataFileGroup.data = fileGroupCompleted;

                    MonitorEventData monEvtDataFileGroup = new MonitorEventData();
                    monEvtDataFileGroup.EventType = (int)MonitorEventType.FILE_TRANSFER_UPLOAD;
                    monEvtDataFileGroup.data = dataFileGroup;

                    RaiseMonitorEvent(monEvtDataFileGroup);
                }
                catch (Exception ex)
                {
                    nRetCode = (int)NordeDor_Error.MCR_SEND_FILEGROUP;
                    Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE SENDING THE FILE GROUP TO THE SERVER.");
                    Log.WriteException(ex);
                }
            }

            return nRetCode;
        }

        private int MCRSendFileInGroup(MonitorEventFile theFile, ref long nBytesSent, ref bool bCancel, int nTotalKBytesToSend)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            
            try
            {
                FileStream fs = new FileStream(theFile.FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                BinaryReader d = new BinaryReader(fs);

                int nChunk = (1024 * 100);
                int nLength = (int)d.BaseStream.Length;
                int nRemainder = 1;
                int nChunkCount = 0;
                if (nLength % nChunk == 0)
                    nRemainder = 0;

                nChunkCount = (nLength / nChunk) + nRemainder;

                int nLastChunkLengeth = nLength - ((nChunkCount - 1) * nChunk);

                // need to try to inset file group for so many times... 
                // this is because the file group object is the first over to the server when we are requesting a file...
                // and the network may see the file group at server and allow to tired of trying
                bool bRetry = false;
                int nRetryCountInsertFileGroup = 0;
                int nRetryCountUpdateFileGroup = 0;
                do
                {
                    nRetCode = MSG.MCRSendFileStart(_nInstID, WHO, NodeID, AuthToken, _gMCRID, theFile.GroupID, theFile.FileID, theFile.FileName,
                        theFile.Location, nChunk, nChunkCount, nLength, theFile.Instruction, theFile.FileHash);

                    bRetry = false;

                    if (nRetCode == (int)MonitorCommand.DUPLICATE_FILEGROUP && nRetryCountInsertFileGroup < 3)
                    {
                        nRetryCountInsertFileGroup++;

                        Log.WriteError(nRetCode, string.Format("FILE TRANSFER: INSERTION OF FILE GROUP FAILED. RETRY #{0}", nRetryCountInsertFileGroup));
                       
                        bRetry = true;
                    }
                    else if (nRetCode == (int)MonitorCommand.MISSING_FILEGROUP && nRetryCountUpdateFileGroup < 3)
                    {
                        nRetryCountUpdateFileGroup++;

                        Log.WriteError(nRetCode, string.Format("FILE TRANSFER: UPDATE OF FILE GROUP FAILED. RETRY #{0}", nRetryCountUpdateFileGroup));
                        
                        bRetry = true;
                    }
                    else if(nRetCode != (int)NordeDor_Error.OK) // retry flow control for communication errors
                    {
                        // raise event...
                        RaiseFileRequestRetryEvent(ref bRetry, nRetCode);
                    }

                } while (bRetry && ACTIVE);

                if (nRetCode != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCURRED WHILE SENDING THE INITIAL FILE INFORMATION.");
                    return nRetCode;
                }

                for (int j = 0; j < nChunkCount; j++)
                {
                    SleepEx(CommErrorSleepEx);
                    double dTotalKBytesSent = 0;

                    if (nChunkCount - 1 != j)
                    {
                        byte[] bt = d.ReadBytes(nChunk);
                        if (nTotalKBytesToSend > 0)
                        {
                            dTotalKBytesSent = (100) * (((nBytesSent + (nChunk / 1024d)) / nTotalKBytesToSend));
                        }

                        int nRetryChunkInserted = 0;
                        do
                        {
                            nRetCode = MSG.MCRSendFileChunk(_nInstID, WHO, NodeID, AuthToken, MCRID, theFile.GroupID, theFile.FileID,
                            ref bt, j, nChunk, (int)dTotalKBytesSent);

                            bRetry = false;

                            if (nRetCode == (int)MonitorCommand.DUPLICATE_CHUNK)
                            {
                                Log.WriteError(nRetCode, "FILE TRANSFER: A TIMEOUT CAUSED A DUPLICATE CHUNK, SKIPPING TO NEXT CHUNK.");
                                nRetCode = (int)NordeDor_Error.OK;
                            }
                            else if (nRetCode == (int)MonitorCommand.DUPLICATE_FILE && nRetryChunkInserted < 3)
                            {
                                nRetryChunkInserted++;

                                Log.WriteError(nRetCode, string.Format("FILE TRANSFER: INSERTION OF CHUNK FAILED. RETRY #{0}", nRetryChunkInserted));
                                
                                bRetry = true;
                            }
                            else if (nRetCode != (int)NordeDor_Error.OK) // retry flow control for communication errors
                            {
                                // raise event...
                                RaiseFileRequestRetryEvent(ref bRetry, nRetCode);
                            }

                        } while (bRetry && ACTIVE);

                        if (nRetCode != (int)NordeDor_Error.OK)
                        {
                            Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE SENDING FILE CHUNK.");
                            return nRetCode;
                        }

                        nBytesSent += (nChunk / 1024);

                        FileTransferUploadData dataFile = new FileTransferUploadData();
                        dataFile.EventType = FileTranserUploadEventType.FILE_CHUNK_UPLOADED;

                        FileTransferUploadFile uploadFile = new FileTransferUploadFile();
                        uploadFile.gFileGroupID = theFile.GroupID;
                        uploadFile.gFILEID = theFile.FileID;
                        uploadFile.sFileName = theFile.FileName;
                        uploadFile.nFileChunkCount = nChunkCount;
                        uploadFile.nFileChunksUploaded = j + 1;
                        uploadFile.nTotalFilesBytesUploaded = (int)nBytesSent;

                        dataFile.data = uploadFile;

                        MonitorEventData monEvtDataFile = new MonitorEventData();
                        monEvtDataFile.EventType = (int)MonitorEventType.FILE_TRANSFER_UPLOAD;
                        monEvtDataFile.data = dataFile;

                        RaiseMonitorEvent(monEvtDataFile);
                    }
                    else
                    {
                        byte[] bt = d.ReadBytes(nLastChunkLengeth);
                        if (nTotalKBytesToSend > 0)
                        {
                            dTotalKBytesSent = (100) * (((nBytesSent + (nLastChunkLengeth / 1024d)) / nTotalKBytesToSend));
                            dTotalKBytesSent = Math.Ceiling(dTotalKBytesSent);
                        }

                        int nRetryChunkInserted = 0;
                        do
                        {
                            nRetCode = MSG.MCRSendFileChunk(_nInstID,WHO, NodeID, AuthToken, MCRID, theFile.GroupID, theFile.FileID,
                            ref bt, j, nLastChunkLengeth, (int)dTotalKBytesSent);

                            bRetry = false;

                            if (nRetCode == (int)MonitorCommand.DUPLICATE_CHUNK)
                            {
                                Log.WriteError(nRetCode, "FILE TRANSFER: A TIMEOUT CAUSED US TO SEND A DUPLICATE CHUNK.");
                                nRetCode = (int)NordeDor_Error.OK;
                            }
                            else if (nRetCode == (int)MonitorCommand.DUPLICATE_FILE && nRetryChunkInserted < 3)
                            {
                                nRetryChunkInserted++;

                                Log.WriteError(nRetCode, string.Format("FILE TRANSFER: INSERTION OF LAST CHUNK FAILED. RETRY #{0}", nRetryChunkInserted));

                                bRetry = true;
                            }
                            else if (nRetCode != (int)NordeDor_Error.OK) // retry flow control for communication errors
                            {
                                // raise event...
                                RaiseFileRequestRetryEvent(ref bRetry, nRetCode);
                            }

                        } while (bRetry && ACTIVE);

                        if (nRetCode != (int)NordeDor_Error.OK)
                        {
                            Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE SENDING LAST FILE CHUNK.");
                            return nRetCode;
                        }

                        nBytesSent += (nLastChunkLengeth / 1024);

                        FileTransferUploadData dataFile = new FileTransferUploadData();
                        dataFile.EventType = FileTranserUploadEventType.FILE_UPLOAD_COMPLETED;

                        FileTransferUploadFile uploadFile = new FileTransferUploadFile();
                        uploadFile.gFileGroupID = theFile.GroupID;
                        uploadFile.gFILEID = theFile.FileID;
                        uploadFile.sFileName = theFile.FileName;
                        uploadFile.nTotalFilesBytesUploaded = (int)nBytesSent;
                        uploadFile.nFileChunkCount = nChunkCount;
                        uploadFile.nFileChunksUploaded = j + 1;

                        dataFile.data = uploadFile;

                        MonitorEventData monEvtDataFile = new MonitorEventData();
                        monEvtDataFile.EventType = (int)MonitorEventType.FILE_TRANSFER_UPLOAD;
                        monEvtDataFile.data = dataFile;

                        RaiseMonitorEvent(monEvtDataFile);
                    }

                    // check to see if we are supposed to terminate file request early...
                    if (bCancel)
                    {
                        return (int)NordeDor_Error.OK;
                    }
                }

                // close down streams...
                try
                {
                    if (d != null)
                    {
                        d.Close();
                        d = null;
                    }

                    if (fs != null)
                    {
                        fs.Close();
                        fs.Dispose();
                        fs = null;
                    }
                }
                catch
                {
                }
            }
            catch (UnauthorizedAccessException unAccEx)
            {
                nRetCode = (int)NordeDor_Error.FILE_ACCESS_DENIED;
                Log.WriteError(nRetCode, "AN ERROR OCCURRED WHILE SENDING FILE.");
                Log.WriteException(unAccEx);
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_FILE;
                Log.WriteError(nRetCode, "AN ERROR OCCURRED WHILE SENDING FILE.");
                Log.WriteException(ex);
            }

            return nRetCode;
        }

        public int MCRGetFileGroup(MonitorEventFileGroup filegroup)
        {
            // will iterate through files download each file chunk for each file and retrieve the associated physical file from disk...
            int nRetCode = (int)NordeDor_Error.OK;

            Log.WriteFormatted("FILE TRANSFER", "STARTED FILE TRANSFER LOOP");

            try
            {
                if (filegroup != null && filegroup.Count > 0)
                {
                    FileTransferDownloadData dataFileGroup = new FileTransferDownloadData();
                    dataFileGroup.EventType = FileTranserDownloadEventType.FILEGROUP_DOWNLOAD_STARTED;

                    FileTransferDownloadFileGroup fileGroupStarted = new FileTransferDownloadFileGroup();
                    fileGroupStarted.nFilesCount = filegroup.Files.Count;
                    fileGroupStarted.gWksID = filegroup.WhoID;
                    fileGroupStarted.gFileGroupID = filegroup.GroupID;

                    dataFileGroup.data = fileGroupStarted;

                    MonitorEventData monEvtData = new MonitorEventData();
                    monEvtData.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                    monEvtData.data = dataFileGroup;

                    RaiseMonitorEvent(monEvtData);

                    foreach (MonitorEventFile theFile in filegroup.Files)
                    {
                        FileTransferDownloadData dataFile = new FileTransferDownloadData();
                        dataFile.EventType = FileTranserDownloadEventType.FILE_DOWNLOAD_STARTED;

                        FileTransferDownloadFile downloadFile = new FileTransferDownloadFile();
                        downloadFile.nFilesCount = filegroup.Files.Count;
                        downloadFile.gFileGroupID = filegroup.GroupID;
                        downloadFile.sDUserID = filegroup.DUserID;
                        downloadFile.gFILEID = theFile.FileID;
                        downloadFile.nFileBytes = theFile.Length;
                        downloadFile.sFileName = theFile.FileName;
                        downloadFile.nFileChunkCount = (theFile.Length / 102400);

                        dataFile.data = downloadFile;

                        MonitorEventData monEvtDataFile = new MonitorEventData();
                        monEvtDataFile.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                        monEvtDataFile.data = dataFile;

                        RaiseMonitorEvent(monEvtDataFile);

                        if (!theFile.Duplicate || WHOTYPE == (int)MonitorType.FLIP_LAB_MACHINE)
                        {
                            theFile.DUserID = filegroup.DUserID;
                            theFile.WksID = filegroup.WhoID;

                            nRetCode = MCRGetFileInGroup(theFile.GroupID, theFile.FileID, theFile);
                            if (nRetCode != (int)NordeDor_Error.OK)
                            {
                                dataFileGroup.EventType = FileTranserDownloadEventType.FILEGROUP_DOWNLOAD_CANCELLED;
                                monEvtData.data = dataFileGroup;
                                RaiseMonitorEvent(monEvtData);

                                Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE RETRIEVING FILE FROM SERVER.");
                                return nRetCode;
                            }
                        }
                        else
                        {
                            Log.WriteFormatted("FILE TRANSFER", string.Format("SKIPPED OVER FILE ({0}). A FILE WITH THE SAME FILE NAME, LENGTH, AND FILE HASH ALREADY EXISTS IN THE DESTINATION DIRECTORY.", theFile.FileName));
                            MonitorEventData evt = new MonitorEventData();
                            evt.EventType = (int)MonitorEventType.FILE_TRANSFER_FILE_DUPLICATE;
                            evt.data = theFile;
                            RaiseMonitorEvent(evt);
                        }
                    }

                    if (nRetCode != (int)NordeDor_Error.OK)
                    {
                        Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE RETRIEVING FILE GROUP FROM SERVER.");
                        return nRetCode;
                    }
                    else
                    {
                        dataFileGroup.EventType = FileTranserDownloadEventType.FILEGROUP_DOWNLOAD_COMPLETED;
                        monEvtData.data = dataFileGroup;
                        RaiseMonitorEvent(monEvtData);

                        // relay message to Instructor that all files are down tell instructor to DELETE FILE GROUP...
                        if (WHOTYPE == (int)MonitorType.SET_IT)
                        {
                            MCRMessageData msg = new MCRMessageData(1, (int)MonitorCommand.REC_FILEGROUP, filegroup);
                            msg.gFromWho = _gWho;
                            msg.nFromWhoType = _nWhoType;
                            SendMessage(msg);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.FILE_REQUEST_ERROR;
                Log.WriteError(nRetCode, "FILE TRANSFER: AN EXCEPTION OCCURRED WHILE RETRIEVING FILE GROUP FROM SERVER.");
                Log.WriteException(ex, nRetCode);
            }

            Log.WriteFormatted("FILE TRANSFER", "EXITED FILE TRANSFER LOOP");
            return nRetCode;
        }

        private int MCRGetFileInGroup(Guid gGroupID, Guid gFileID, MonitorEventFile theFile)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            try
            {
                bool bFileExist = false;
                int nChunkCount = 0;
                int nChunk = 1;

                // check to see if file exist...
                nRetCode = MSG.MCRFileExist(_nInstID, MCRID, theFile.GroupID, theFile.FileID, ref nChunkCount);
                if (nRetCode != (int)NordeDor_Error.OK)
                {
                   Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE CHECKING EXISTANCE OF THE FILE ON SERVER.");
                   return nRetCode;
                }

                if (nChunkCount > 0)
                    bFileExist = true;

                if (bFileExist)
                {
                    for (int i = 0; i < nChunkCount; i++)
                    {
                        nRetCode = MSG.MCRGetFileChunk(_nInstID, MCRID, theFile.GroupID, theFile.FileID, ref theFile.ChunkData,
                            i, nChunk);

                        FileTransferDownloadData dataFile = new FileTransferDownloadData();
                        dataFile.EventType = FileTranserDownloadEventType.FILE_CHUNK_DOWNLOAD;

                        FileTransferDownloadFile downloadFileChunk = new FileTransferDownloadFile();
                        downloadFileChunk.gFileGroupID = gGroupID;
                        downloadFileChunk.sDUserID = theFile.DUserID;
                        downloadFileChunk.gWksID = theFile.WksID;
                        downloadFileChunk.gFILEID = theFile.FileID;
                        downloadFileChunk.nFileBytes = theFile.Length;
                        downloadFileChunk.sFileName = theFile.FileName;
                        downloadFileChunk.nFileChunksDownloaded = i + 1;
                        downloadFileChunk.nFileChunkCount = nChunkCount;

                        dataFile.data = downloadFileChunk;

                        MonitorEventData monEvtDataFile = new MonitorEventData();
                        monEvtDataFile.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                        monEvtDataFile.data = dataFile;

                        RaiseMonitorEvent(monEvtDataFile);

                        if (nRetCode != (int)NordeDor_Error.OK)
                        {
                            Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE RETRIEVING FILE CHUNK FROM SERVER.");
                            return nRetCode;
                        }

                        if (i == (nChunkCount - 1))
                        {
                            theFile.LastChunk = true;
                        }

                        MonitorEventData evt = new MonitorEventData();
                        evt.EventType = (int)MonitorEventType.FILE_TRANSFER_WKS_FILE;
                        evt.data = theFile;
                        RaiseMonitorEvent(evt);
                    }

                    if (nRetCode != (int)NordeDor_Error.OK)
                    {
                        Log.WriteError(nRetCode, "FILE TRANSFER: AN ERROR OCCURRED WHILE RETRIEVING FILE CHUNK FROM SERVER.");
                        return nRetCode;
                    }

                    FileTransferDownloadData dataFileComplete = new FileTransferDownloadData();
                    dataFileComplete.EventType = FileTranserDownloadEventType.FILE_DOWNLOAD_COMPLETED;

                    FileTransferDownloadFile downloadFileCompleted = new FileTransferDownloadFile();
                    downloadFileCompleted.gFileGroupID = gGroupID;
                    downloadFileCompleted.gFILEID = theFile.FileID;
                    downloadFileCompleted.sDUserID = theFile.DUserID;
                    downloadFileCompleted.gWksID = theFile.WksID;
                    downloadFileCompleted.nFileBytes = theFile.Length;
                    downloadFileCompleted.sFileName = theFile.FileName;
                    downloadFileCompleted.nFileChunksDownloaded = nChunkCount;
                    downloadFileCompleted.nFileChunkCount = nChunkCount;

                    dataFileComplete.data = downloadFileCompleted;

                    MonitorEventData monEvtDataFileComplete = new MonitorEventData();
                    monEvtDataFileComplete.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                    monEvtDataFileComplete.data = dataFileComplete;

                    RaiseMonitorEvent(monEvtDataFileComplete);
                }
                else
                {
                    nRetCode = (int)NordeDor_Error.NOT_EXIST;
                    Log.WriteError(nRetCode, "FILE TRANSFER: THE FILE DOES NOT EXIST ON THE SERVER.");
                    return nRetCode;
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_GET_FILE;
                Log.WriteError(nRetCode, "FILE TRANSFER: AN EXCEPTION OCURRED WHILE RETRIEVING FILE FROM SERVER.");
                Log.WriteException(ex);
            }

            return nRetCode;
        }

        public int MCRDeleteFileGroup(List<object> filegroupstodelete)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            List<Guid> deleteFileGroup = new List<Guid>();
            if (filegroupstodelete != null && filegroupstodelete.Count > 0)
            {
                foreach (MonitorEventFileGroup fileGroup in filegroupstodelete)
                {
                    deleteFileGroup.Add(fileGroup.GroupID);
                }

                nRetCode = MSG.MCRDeleteFileGroup(_gWho, _gMCRID, deleteFileGroup);
            }
            
            return nRetCode;
        }

        public int MCRGetFileBundle(FileBundle bundle)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            bundle.gMCRID = _gMCRID;

            bundle.nInstID = _nInstID;
            nRetCode = MSG.MCRGetFileBundle(bundle.nInstID, bundle.gMCRID, ref bundle);
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                return nRetCode;
            }
            else
            {
                // iterate over file bundle objects...
                foreach (FileChunks theFile in bundle.RequestedChunks)
                {
                    if (theFile.nRetCode == (int)NordeDor_Error.OK)
                    {
                        if (theFile.bLastChunks)
                        {
                            FileTransferDownloadData dataFileDownloadComplete = new FileTransferDownloadData();
                            dataFileDownloadComplete.EventType = FileTranserDownloadEventType.FILE_DOWNLOAD_COMPLETED;

                            FileTransferDownloadFile downloadFileDownloadComplete = new FileTransferDownloadFile();
                            downloadFileDownloadComplete.gFileGroupID = theFile.gGroupID;
                            downloadFileDownloadComplete.gFILEID = theFile.gFileID;
                            downloadFileDownloadComplete.sDUserID = theFile.sDuserID;
                            downloadFileDownloadComplete.gWksID = theFile.gWksID;
                            downloadFileDownloadComplete.nFileBytes = theFile.nFileLen;
                            downloadFileDownloadComplete.sFileName = theFile.sFileName;
                            downloadFileDownloadComplete.nFileChunksDownloaded = 1;
                            downloadFileDownloadComplete.nFileChunkCount = 1;

                            dataFileDownloadComplete.data = downloadFileDownloadComplete;

                            MonitorEventData monEvtDataFileDownloadedComplete = new MonitorEventData();
                            monEvtDataFileDownloadedComplete.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                            monEvtDataFileDownloadedComplete.data = dataFileDownloadComplete;

                            RaiseMonitorEvent(monEvtDataFileDownloadedComplete);
                        }

                        MonitorEventFile localFile = new MonitorEventFile();
                        localFile.DUserID = theFile.sDuserID;
                        localFile.FileID = theFile.gFileID;
                        localFile.GroupID = theFile.gGroupID;
                        localFile.WksID = theFile.gWksID;
                        localFile.LastChunk = theFile.bLastChunks;
                        localFile.Length = theFile.nFileLen;
                        localFile.FileName = theFile.sFileName;
                        localFile.FilePath = theFile.sFilePath;
                        localFile.Location = theFile.sFileLocation;

                        localFile.ChunkData = theFile.ChunkData;

                        MonitorEventData monEvtFile = new MonitorEventData();
                        monEvtFile.EventType = (int)MonitorEventType.FILE_TRANSFER_WKS_FILE;
                        monEvtFile.data = localFile;

                        RaiseMonitorEvent(monEvtFile);

                        // Nullfy local file object to get around GC...
                        localFile.ChunkData = null;
                        localFile = null;
                    }
                }

                // post that we got file groups...
                if (bundle.FileGroupObjects != null && bundle.FileGroupObjects.Count > 0)
                {
                    foreach (MonitorEventFileGroup fileGroup in bundle.FileGroupObjects)
                    {
                        FileTransferDownloadData dataFileGroup = new FileTransferDownloadData();
                        dataFileGroup.EventType = FileTranserDownloadEventType.FILEGROUP_DOWNLOAD_COMPLETED;

                        FileTransferDownloadFileGroup fileGroupFTC = new FileTransferDownloadFileGroup();
                        fileGroupFTC.nFilesCount = fileGroup.Files.Count;
                        fileGroupFTC.gWksID = fileGroup.WhoID;
                        fileGroupFTC.gFileGroupID = fileGroup.GroupID;

                        dataFileGroup.data = fileGroupFTC;

                        MonitorEventData monEvtDataFileGroup = new MonitorEventData();
                        monEvtDataFileGroup.EventType = (int)MonitorEventType.FILE_TRANSFER_DOWNLOAD;
                        monEvtDataFileGroup.data = dataFileGroup;

                        RaiseMonitorEvent(monEvtDataFileGroup);
                    }
                }

                // make sure we are getting rid of null objects...
                bundle.Dispose();
            }

            return nRetCode;
        }


        public int AnswerTakeControl(Guid gTaken_Wks, bool bTakeControl)
        {
            return MSG.MCRAnswerTaken(NodeID, AuthToken, MCRID,gTaken_Wks, !bTakeControl);
        }

        public int MCRSendShutDownWks(MonitorEventShutDown shutDown, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            if (shutDown != null)
            {
                if (WHOTYPE == (int)MonitorType.SET_IT)
                    return (int)NordeDor_Error.INVALID_TYPE;    // client...

                if (!ACTIVE)
                    return (int)NordeDor_Error.NOTCONNECTED;    // not running...
                try
                {
                    Guid gSendAllWks = Guid.Empty;

                    if (wks == null)
                    {
                        wks = new ArrayList();
                        wks.Add(gSendAllWks);
                    }


                    for (int i = 0; i < wks.Count; i++)
                    {
                        Guid wksID = new Guid(wks[i].ToString());

                        MCRMessageData msg = new MCRMessageData(wksID, (int)MonitorCommand.SEND_SHUTDOWN, shutDown);
                        msg.gFromWho = _gWho;
                        msg.nFromWhoType = _nWhoType;
                        SendMessage(msg);
                    }
                }
                catch (Exception ex)
                {
                    nRetCode = (int)NordeDor_Error.MCR_SEND_SHUTDOWN;
                    Log.WriteError(nRetCode, "MCRSendShutDownWks: AN ERROR OCCURRED WHILE SENDING SHUT DOWN COMMAND.");
                    Log.WriteException(ex);
                }
            }
            else
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_SHUTDOWN;
                Log.WriteError(nRetCode, "MCRSendShutDownWks: shutDown command was null - returning without sending");
            }
            
            return nRetCode;
        }

        public int MCRSendOpenApp(MonitorEventAppPackage inAppPkg, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            try
            {
                Guid gSendAllWks = Guid.Empty;

                if (wks == null)
                {
                    wks = new ArrayList();
                    wks.Add(gSendAllWks);
                }


                for (int i = 0; i < wks.Count; i++)
                {
                    Guid wksID = new Guid(wks[i].ToString());

                    MCRMessageData msg = new MCRMessageData(wksID, (int)MonitorCommand.SEND_OPENAPP, inAppPkg);
                    msg.gFromWho = _gWho;
                    msg.nFromWhoType = _nWhoType;
                    SendMessage(msg);
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_OPENAPP;
                Log.WriteError(nRetCode, "MCRSendOpenApp: AN ERROR OCCURRED WHILE SENDING THE OPEN APPLICATION PACKAGE COMMAND.");
                Log.WriteException(ex);
            }
           
            return nRetCode;
        }

        public int MCRSendCloseApp(MonitorEventAppPackage inAppPkg, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            try
            {
                Guid gSendAllWks = Guid.Empty;

                if (wks == null)
                {
                    wks = new ArrayList();
                    wks.Add(gSendAllWks);
                }


                for (int i = 0; i < wks.Count; i++)
                {
                    Guid wksID = new Guid(wks[i].ToString());

                    MCRMessageData msg = new MCRMessageData(wksID, (int)MonitorCommand.SEND_CLOSEAPP, inAppPkg);
                    msg.gFromWho = _gWho;
                    msg.nFromWhoType = _nWhoType;
                    SendMessage(msg);
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_CLOSEAPP;
                Log.WriteError(nRetCode, "MCRSendCloseApp: AN ERROR OCCURRED WHILE SENDING THE CLOSE APPLICATION PACKAGE COMMAND.");
                Log.WriteException(ex);
            }
            
            return nRetCode;
        }

        public int MCRSendOpenURL(MonitorEventURL inURL, ArrayList wks)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            try
            {
                Guid gSendAllWks = Guid.Empty;

                if (wks == null)
                {
                    wks = new ArrayList();
                    wks.Add(gSendAllWks);
                }


                for (int i = 0; i < wks.Count; i++)
                {
                    Guid wksID = new Guid(wks[i].ToString());

                    MCRMessageData msg = new MCRMessageData(wksID, (int)MonitorCommand.SEND_OPENURL, inURL);
                    msg.gFromWho = _gWho;
                    msg.nFromWhoType = _nWhoType;
                    SendMessage(msg);
                }
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_OPENURL;
                Log.WriteError(nRetCode, "MCRSendOPenURL: AN ERROR OCCURRED WHILE SENDING THE OPEN URL COMMAND.");
                Log.WriteException(ex);
            }

            return nRetCode;
        }

        public int MCRSetChatState(int chatStateIn)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            if (WHOTYPE == (int)MonitorType.SET_IT)
                return (int)NordeDor_Error.INVALID_TYPE;    // client...

            if (!ACTIVE)
                return (int)NordeDor_Error.NOTCONNECTED;    // not running...

            nRetCode = MSG.MCRSetChatState(NodeID, AuthToken, WHO, MCRID, chatStateIn);
            if (nRetCode == (int)NordeDor_Error.OK)
            {
                MCRMessageData msg = new MCRMessageData(2, 1, null);
                nRetCode = SendMessage(msg);
                if (nRetCode == (int)NordeDor_Error.OK)
                {
                    ChatOn = chatStateIn > 0;
                }
            }

            return nRetCode;
        }

        #endregion

        #region Internal MCR calls


        /***********************************************************************
        *
        *	MCRDetach
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int MCRDetach(MCRDataObj mcrdata)
        {
            bool bFindReset = true;

            if (mcrdata != null)
            {
                bFindReset = mcrdata.FINDRESET;
            }

            if (ACTIVE)
            {
                MSG.MCRDetach(WHO, MCRID,  DUSERID, nMonitorType, nControlType, _nInstID, bFindReset);
                MonitorStateSnapshotHandler.MCRDetach();
            }

            if (mcrdata == null)
            {
                Reset();
            }
            else
            {
                Reset(mcrdata.FINDRESET);
            }

            return (int)NordeDor_Error.OK;
        }

        /***********************************************************************
        *
        *	MCRAttach
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int MCRAttach(MCRDataObj mcrdata)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            int _MCWKSState = 0;

            MonitorEventWksState state = new MonitorEventWksState();
            state.strVersion = MSG.settings.Version.ToString();
            string strPQList = string.Empty;

            nRetCode = MSG.MCRAttach(WHO, mcrdata.MCRID, DUSERID, nMonitorType, nControlType, _nInstID, ref MID, ref state.sWksName, ref state.sDescription, ref state.nAttnFlags,
                ref state.sAppsName, ref state.sUrlBName, ref _MCWKSState, ref state.sFName, ref strPQList);

            state.sDuserId = DUSERID;
            this._fullName = state.sFName;

            if (nRetCode == (int)NordeDor_Error.OK)
            {
                _gMCRID = mcrdata.MCRID; // assume MCR...
                MonitorIntervalTime = _MCWKSState;
                _qSyncOutQue.Clear();
                MonitorStateSnapshotHandler.MCRAttach(DUSERID, state.sWksName, state.sDescription, state.nAttnFlags, state.sAppsName, state.sUrlBName, state.sFName);

                MCRMessageData msg = new MCRMessageData(1, (int)MonitorCommand.WKS_UPDATE_STATE, state);
                nRetCode = SendMessage(msg);

                if (nRetCode == (int)NordeDor_Error.OK)
                {
                    // start MCRMonitorLoop...
                    StartUpMessageLoop();

                    // signal change in context of workstations...
                    MonitorEventData data = new MonitorEventData();
                    data.EventType = (int)MonitorEventType.WKS_ATTACH;
                    RaiseMonitorEvent(data);

                    // signal who is the recipient of webcontent...

                    try
                    {
                        URLFilterPortList list = URLFilterPortList.Load(strPQList);

                        MonitorEventData urlData = new MonitorEventData();
                        urlData.EventType = (int)MonitorEventType.SEND_URL_PORTLIST;
                        urlData.data = list;
                        RaiseMonitorEvent(urlData);
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                    }
                }
            }

            return nRetCode;
        }


        /***********************************************************************
        *
        *	MCRPending
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int MCRPending(MCRDataObj mcrdata)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            try
            {
                MonitorEventData evt = new MonitorEventData();
                evt.EventType = (int)MonitorEventType.WKS_ATTACH_ASK;
                evt.data = mcrdata;

                // post event...
                RaiseMonitorEvent(evt);
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_PENDING;
                Log.WriteError(nRetCode, ex.Message);
            }
            return nRetCode;
        }

        /***********************************************************************
        *
        *	MCRControl
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int MCRControl(ref int nCommand, ref MCRDataObj mcrdata)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            // boundry
            int nTryCounter = 0;
            int nMaxTries = 3;
            int SecondsWaited = 0; 

            do
            {
                if (nTryCounter > 0)
                {
                    int TotalSeconds = (SecondsWaited * CommErrorSleepEx) / HIGH_SPEED;
                    string strMsg = errMsgForComError("MCRCONTROL", nTryCounter, TotalSeconds);
                    Log.WriteError(nRetCode, strMsg);
                }

                SecondsWaited = 0;
                int outNotJoinReason;
                nRetCode = MSG.MCRControl(WHO, MCRID, DUSERID, IPAddress, nMonitorType, nControlType, _nInstID, ref mcrdata.MCRID, ref nCommand, ref mcrdata.DUSERID, ref mcrdata.DCLASSNAME, ref mcrdata.FULLNAME, out outNotJoinReason);
                if (nRetCode == (int)NordeDor_Error.OK && nCommand == (int)MonitorCommand.WKS_ATTACH)
                {
                    MonitorStateSnapshotHandler.MCRControl(DUSERID, IPAddress, nMonitorType, mcrdata.MCRID, mcrdata.DUSERID, mcrdata.DCLASSNAME, mcrdata.FULLNAME, outNotJoinReason);
                }
                else if (!string.IsNullOrEmpty(DUSERID))
                {
                    MonitorStateSnapshotHandler.SetUser(DUSERID, IPAddress);
                }
                if (outNotJoinReason == 1)
                {
                    Log.WriteFormatted("MCRCONTROL", "BLOCKED DUE TO VISION SESSION RESTRICTION");
                }
                else if (outNotJoinReason != 0)
                {
                    Log.WriteFormatted("MCRCONTROL", string.Format("BLOCKED DUE TO SPECIFIC REASON.  LOOK UP NOJOIN CODE ({0})", outNotJoinReason));
                }

                if (Errors.IsCommunicationError(nRetCode))
                {
                    while (Running && !_FindReset)
                    {
                        if (SecondsWaited >= CommErrorSleepEx)
                        {
                            break;
                        }
                        // boundry
                        SleepEx(CommErrorSleepEx);
                        SecondsWaited++;
                    }
                }
                nTryCounter++;

            } while (Running && !_FindReset && nTryCounter < nMaxTries && Errors.IsCommunicationError(nRetCode));

            return nRetCode;           
        }


        /***********************************************************************
        *
        *	MCRGetSetWorkstation
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        public int MCRGetSetWorkstation()
        {
            int nRetCode = (int)NordeDor_Error.OK;

            // verify that we have the basic member information to attempt this...
            if (HostName == string.Empty && IPAddress == string.Empty && MACAddress == string.Empty)
            {
                nRetCode = (int)NordeDor_Error.WKS_NO_ACTIVEHOST;
                Log.WriteError(nRetCode, "NO HOST, IP, OR MAC ADDRESS, EXITING");
                return nRetCode;
            }

            // try to find wks first...
            nRetCode = MSG.FindSetWks(HostName, IPAddress, IPV6Address, MACAddress, _nInstID, ref _gWho, ref nMonitorType, ref WindowsAuthentication, ref _userwksDUserID, ref nControlType);
            if (nRetCode == (int)NordeDor_Error.OK)
            {
                switch (nMonitorType)
                {
                    case (int)MonitorType.FLIP_LAB_MACHINE:
                        Log.WriteFormatted("MCR FIND LOOP: DLAB WORKSTATION DETECTED", WHO.ToString());
                        break;
                    case (int)MonitorType.USER_WORKSTATION:
                        Log.WriteFormatted("MCR FIND LOOP: USER WORKSTATION DETECTED", WHO.ToString() + " " + _userwksDUserID);
                        break;
                    case (int)MonitorType.SET_IT:
                        Log.WriteFormatted("MCR FIND LOOP: FREE WORKSTATION DETECTED", "WILL INSTANTIATE LATER");
                        break;
                    default:
                        nRetCode = (int)NordeDor_Error.MCR_INVALID_CONTROLTYPE;
                        Log.WriteError(nRetCode, "UNABLE TO DETECT MONITORTYPE");
                        break;
                }
                MonitorStateSnapshotHandler.FindSetWksCalled(DateTime.Now);
            }            
            return nRetCode;
        }

        /***********************************************************************
        *
        *	MCRGetFreeWorkstation
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        public int MCRGetFreeWorkstation()
        {
            int nRetCode = MSG.GetFreeWksID(DUSERID, MACAddress, IPAddress, HostName, _nInstID, ref _gWho);
            if (nRetCode == (int)NordeDor_Error.OK)
            {
                Log.WriteFormatted("MCR FIND LOOP: INIT FREE WORKSTATION: ", WHO.ToString() + " DUSERID: " + DUSERID);
            }

            return nRetCode;
        }

        /***********************************************************************
        *
        *	MCRGetServerState
        * Parameters
        * Returns
        * Description
        *    - Call for non poll and get state...
        *************************************************************************/

        public int MCRGetServerState(ref MonitorEventWksState oState)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            // boundry
            int nTryCounter = 0;
            int nMaxTries = 3;

            string AppsList = string.Empty;
            string glAppsList = string.Empty;
            string UrlBList = string.Empty;
            string strMonitorPoll = string.Empty;
            string strFileTransfer = string.Empty;
            int nChat = 0;

            // boundary
            int SecondsWaited = 0;

            do
            {
                if (nTryCounter > 0)
                {
                    int TotalSeconds = (SecondsWaited * CommErrorSleepEx) / HIGH_SPEED;
                    string strMsg = errMsgForComError("MCRGetServerState", nTryCounter, TotalSeconds);
                    Log.WriteError(nRetCode, strMsg);
                }

                SecondsWaited = 0;

                nRetCode = MSG.MCRGetState(WHO, MCRID, _nInstID, ref oState.nAttnFlags, ref oState.nAppsRule, ref AppsList, ref oState.sAttnMsg,
                    ref oState.nUrlBFlag, ref UrlBList, ref glAppsList, ref strMonitorPoll, ref oState.sMonitorPoll, ref oState.strMCFinalAnswer,
                    ref strFileTransfer, ref oState.nFileUploadPercent, ref nChat, ref oState.bAeroPeek);

                Log.WriteFormatted("MCRCLass:", string.Format("AppRule is {0}",oState.nAppsRule));
                if (AppsList != string.Empty)
                {
                    oState.oAppsList = ProgramList.XmlDeserialize(AppsList);
                }
                else
                {
                    oState.oAppsList = new ProgramList();
                }

                if (UrlBList != string.Empty)
                {
                    oState.oUrlBList = URLWhiteList.xmlDeserialize(UrlBList);
                }
                else
                {
                    oState.oUrlBList = new URLWhiteList();
                }

                if (glAppsList != string.Empty)
                {
                    oState.gAppsList = ProgramList.XmlDeserialize(glAppsList);
                }
                else
                {
                    oState.gAppsList = new ProgramList();
                }
                // escape from involved logic...
                oState.bUseAdvGameDetection = oState.oAppsList.UseAdvanceGameDetection;

                if (oState.sMonitorPoll != string.Empty)
                {
                    oState.oMonitorPoll = MonitorPoll.XmlDeserialize(oState.sMonitorPoll);
                }
                else
                {
                    oState.oMonitorPoll = new MonitorPoll();
                }

                if (!string.IsNullOrEmpty(strFileTransfer))
                {
                    oState.oFileTransfer = MonitorFileTransfer.XmlDeserialize(strFileTransfer);
                }
                else
                {
                    oState.oFileTransfer = new MonitorFileTransfer();
                }

                oState.chatState = nChat;
                oState.strChat = oState.chatState.ToString();

                MonitorStateSnapshotHandler.SetServerVersion(MSG.ServerVersion);
                MonitorStateSnapshotHandler.MCRGetState(oState);

                if (Errors.IsCommunicationError(nRetCode))
                {
                    while (Running && !_FindReset)
                    {
                        if (SecondsWaited >= CommErrorSleepEx)
                        {
                            break;
                        }
                        // boundry
                        SleepEx(CommErrorSleepEx);
                        SecondsWaited++;
                    }
                }
                nTryCounter++;
            } while (Running && !_FindReset && nTryCounter < nMaxTries && (Errors.IsCommunicationError(nRetCode)));

            return nRetCode;                
        }


        /***********************************************************************
        *
        *	MCRAnswerPending
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        /// <summary>
        /// Attaches or declines the workstation to the mcr.
        /// </summary>
        public int MCRAnswerPending(Guid gMCRID, bool bAllowAttach)
        {
            int nRetCode = (int)NordeDor_Error.OK;

            // boundry
            int nTryCounter = 0;
            int nMaxTries = 3;

            // boundary
            int SecondsWaited = 0;

            do
            {
                if (nTryCounter > 0)
            {
                    int TotalSeconds = (SecondsWaited * CommErrorSleepEx) / HIGH_SPEED;
                    string strMsg = errMsgForComError("MCRAnswerPending", nTryCounter, TotalSeconds);
                    Log.WriteError(nRetCode, strMsg);
            }

                SecondsWaited = 0;
                nRetCode = MSG.MCRAnswerPending(WHO, gMCRID, _nInstID, bAllowAttach);

                if (Errors.IsCommunicationError(nRetCode))
            {
                    while (Running && !_FindReset)
                    {
                        if (SecondsWaited >= CommErrorSleepEx)
                        {
                            break;
                        }
                        // boundry
                        SleepEx(CommErrorSleepEx);
                        SecondsWaited++;
                    }
                }
                nTryCounter++;
            } while (Running && !_FindReset && nTryCounter < nMaxTries && (Errors.IsCommunicationError(nRetCode)));

            _bDoMCRControl = true;            
            return nRetCode;
        }
        #endregion

        #region Message Sub System
        /***********************************************************************
        *
        *	SendMessage
        * Parameters
        * Returns
        * Description
        *    - Called by app to send message to destined wks...
        *************************************************************************/

        public int SendMessage(MCRMessageData msg)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            msg.gFromWho = _gWho;
            msg.nFromWhoType = _nWhoType;

            try
            {
                if (!ACTIVE)
                    return (int)NordeDor_Error.MCR_NOT_ACTIVE;
                _qSyncOutQue.Enqueue(msg);
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.MCR_SEND_MESSAGE;
                Log.WriteError(nRetCode, ex.Message);
            }

            return nRetCode;
        }
        #endregion
        #region Misc
        /***********************************************************************
        *
        *	SetRCSpeed
        * Parameters
        * Returns
        * Description
        *    - Called by service that signals start of rc session, and is tightly linked to Service05 which also uses the MonitorIntervalTime variable
        *************************************************************************/
        public void SetRCSpeed(int newSpeed)
        {
            this._RcSpeed = newSpeed;
            this._SvcRcMode = true;
        }

        /***********************************************************************
        *
        *	ClearRCSpeed
        * Parameters
        * Returns
        * Description
        *    - Called by a service that signals end of rc session, tightly linked to Service05 which also uses MonitorIntervalTime.
        *************************************************************************/

        public void ClearRCSpeed()
        {
            _SvcRcMode = false;
        }
        #endregion

        /***********************************************************************
        *
        *	SleepEx
        * Parameters
        * Returns
        * Description
        *    - Sleeps in short slices so that stop and reset requests are noticed quickly.
        *************************************************************************/

        private void SleepEx(int nMilliseconds)
        {
            // break down value to short slices...
            int nDivider = (nMilliseconds / LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT);
            int nSleptCounter = 0;
            if (!Running)
                return;
            if (nMilliseconds <= LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT)
            {
                Thread.Sleep(nMilliseconds);
                return;
            }
            while (Running && !_FindReset && nSleptCounter < nDivider)
            {
                Thread.Sleep(LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT);
                nSleptCounter++;
            }
        }

        /***********************************************************************
        *
        *	GetLoggedOnWindows
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int GetLoggedOnUser()
        {
            int nRetCode = (int)NordeDor_Error.OK;
            string sUser = string.Empty;
            string sDomain = string.Empty;

            _oldWindowsDomain = _WindowsDomain;
            _oldWindowsUser = _WindowsUser;

            try
            {
                if ((nRetCode = NordeDor.Interop.Win32.GetActiveSessionUserInfo(ref sDomain, ref sUser)) != (int)NordeDor_Error.OK)
                {
                    Log.WriteError(nRetCode, "GetActiveSessionUserInfo failed and returned last error");
                    nRetCode = (int)NordeDor_Error.WKS_NOT_LOGEDIN;
                }
                Log.WriteFormatted("User Info Retrieved:", string.Format("Userid: {0},Domain: {1}", sUser, sDomain));
            }
            catch (Exception ex)
            {
                nRetCode = (int)NordeDor_Error.WKS_NOT_LOGEDIN;
                Log.WriteException(ex);
            }

            // set found name...
            _WindowsDomain = sDomain;
            // remove case sensitive and spaces...
            _WindowsUser = sUser.ToLower();

            return nRetCode;
        }

        /***********************************************************************
        *
        *	GetRetCode
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private int GetRetCode(ref NordeDorTranReader dti)
        {
            int nRetCode = (int)NordeDor_Error.OK;
            try
            {
                // read dykowopch element...
                dti.Reader.Read();
                if (dti.Reader.Name != "NORDEDOR")
                {
                    nRetCode = (int)NordeDor_Error.SVR_INVALID_CLIENT;
                    return nRetCode;
                }

                // seek to first att...
                dti.Reader.MoveToFirstAttribute();
                if (dti.Reader.Name != "RET")
                {
                    nRetCode = (int)NordeDor_Error.TIMEOUT;
                    return nRetCode;
                }
            }
            catch
            {
                nRetCode = (int)NordeDor_Error.FAIL;
                return nRetCode;
            }

            nRetCode = Convert.ToInt32(dti.Reader.Value);
            return nRetCode;
        }

        /***********************************************************************
        *
        *	RaiseStopServiceEvent
        * Parameters
        * Returns
        * Description
        *************************************************************************/

        private void RaiseStopServiceEvent()
        {
            // notify app that svc was terminated...
            MonitorEventData data = new MonitorEventData();
            data.EventType = (int)MonitorEventType.SAFE_STOP_SVC;
            RaiseMonitorEvent(data);
        }
        #region Thread routines

        private void FindComLoop()
        {
            int nRetCode = (int)NordeDor_Error.OK;
            bool ComOK;
            bool bFirstTimeThrough = true; //logic fix to get firsttime throughput to work in success case./
            MCRErrorsTracking errorTracking = new MCRErrorsTracking();
          
            while (Running)
            {
                // turn off find reset...
                _FindReset = false;
                ComOK = false;
                bool bIPBlocked = false;
                string LastBlockedIP = "Im Not an IP Address";

                while (!ComOK && Running && !_FindReset)
                {
                    ComOK = true;
                    LastIPAddress = IPAddress;
                    #region Server Exceptions
                    if (bIPBlocked && LastBlockedIP == this.IPAddress)
                    {
                        ComOK = false;
                        Log.WriteFormatted("MCR FIND LOOP", "IP ADDRESS RESTRICTION ENABLED ON THE NORDEDOR SERVER. WORKSTATION MONITORING DISABLED FOR CURRENT IP ADDRESS: " + LastBlockedIP);
                        MonitorStateSnapshotHandler.IPRestriction(true, "IP ADDRESS RESTRICTION ENABLED ON THE NORDEDOR SERVER. WORKSTATION MONITORING DISABLED FOR CURRENT IP ADDRESS: " + LastBlockedIP);
                        SleepEx(nMilliSecIntervalNoMCR);
                    }
                    else
                    {
                        bIPBlocked = false;
                        LastBlockedIP = "Neither am I";
                        nRetCode = FindComLoop_MCRServiceInit(ref ComOK, bFirstTimeThrough, ref bIPBlocked, ref LastBlockedIP);
                        if (nRetCode == (int)NordeDor_Error.OK)
                        {
                            if (ComOK)
                            {
                                MonitorStateSnapshotHandler.ClearLastCommError();
                                MonitorStateSnapshotHandler.IPRestriction(bIPBlocked, "");
                                MonitorStateSnapshotHandler.LastBlockedIP(LastBlockedIP);
                            }
                        }
                    }
                    bFirstTimeThrough = false;
                    #endregion
                }

                // Monitor Loop...
                while (Running && !_FindReset)
                {
                    int nMilliSec = 0;
                    int nCount = 0;
                    int nSleepTime = 150000;
                    //Windows User Existing?
                    int userresult = GetLoggedOnUser();
                    bool newuserinfo = this.DIFFUSER;
                    bool DIFFUSERINIT = true;

                    if (nMonitorType == (int)MonitorType.SET_IT)
                    {
                        // remove known wks in the find loop...
                        _gWho = Guid.Empty;
                    }

                    while (Running && !_FindReset && WindowsIsLoggedIn)
                    {
                        #region Hack Detector
                        hackDetector();
                        #endregion
                        if (DIFFUSERINIT)
                        {
                            nMilliSec = 0;
                            DIFFUSERINIT = false;
                        }
                        int nSleepTimer = nMilliSecLoggedOnCheck;

                        if (WHO == Guid.Empty)
                        {
                            if (nMonitorType == (int)MonitorType.SET_IT)
                            {
                                nRetCode = FindComLoop_GetFreeWks();
                            }
                            else
                            {
                                Log.WriteError("A SET TYPE HAS AN EMPTY WHOID - PERFORM RESET");
                                Reset();
                            }
                        }

                        if (WHO != Guid.Empty)
                        {
                            nRetCode = (int)NordeDor_Error.OK;

                            int nCommand = 0;
                            bool bCommandFromServer = false;
                            newuserinfo = this.DIFFUSER;
                            string DUSER = string.Empty;
                            string DCLASS = string.Empty;
                            MCRDataObj mcrdata = new MCRDataObj();
                            int nInterval = nMilliSecIntervalNoMCR;
                            if (nMilliSec < nSleepTime)
                            {
                                nInterval = 15000;
                            }

                            // handle poll case...
                            if (nMonitorType == (int)MonitorType.SET_IT && newuserinfo != false)
                            {
                                nCommand = (int)MonitorCommand.WKS_DETACH;
                                mcrdata.FINDRESET = true;
                            }
                            else if (nCount >= nInterval || newuserinfo == true || _bDoMCRControl == true)
                            {
                                // begin try control to whatever thats out there...
                                nRetCode = MCRControl(ref nCommand, ref mcrdata);
                                bCommandFromServer = true;
                                _bDoMCRControl = false;

                                if (nMonitorType == (int)MonitorType.FLIP_LAB_MACHINE)
                                {
                                    _fullName = mcrdata.FULLNAME; 
                                }

                            }

                            if (nRetCode == (int)NordeDor_Error.OK)
                            {
                                if (nCommand != (int)MonitorCommand.SAFE|| bCommandFromServer)
                                {
                                    nSleepTimer = 1;	// loop normally
                                    int nRetryCounter = 0;

                                    // boundry
                                    int maxRetries = 3;
                                    if (ParticipantFileRequestActive)
                                    {
                                        maxRetries = 6;
                                    }

                                    int SecondsWaited = 0;

                                    do
                                    {
                                        // reset retcode for comm error checking...
                                        if (nRetryCounter > 0)
                                    {
                                            int TotalSeconds = (SecondsWaited * CommErrorSleepEx) / HIGH_SPEED;
                                            string strMsg = errMsgForComError("MCR FIND LOOP", nRetryCounter, TotalSeconds);
                                            Log.WriteError(nRetCode, strMsg);
                                    }

                                        SecondsWaited = 0;
                                        switch (nCommand)
                                        {
                                            case (int)MonitorCommand.WKS_ATTACH:
                                                nRetCode = MCRAttach(mcrdata);
                                                nMilliSec = 0;
                                                break;
                                            case (int)MonitorCommand.WKS_DETACH:
                                                nRetCode = MCRDetach(mcrdata);
                                                nMilliSec = 0;
                                                break;
                                            case (int)MonitorCommand.WKS_PENDING:
                                                nRetCode = MCRPending(mcrdata);
                                                nMilliSec = 0;
                                                break;
                                            default:
                                                nCount = 0;
                                                break;
                                        }

                                        if (Errors.IsCommunicationError(nRetCode))
                                        {
                                            while (Running && !_FindReset)
                                            {
                                                if (SecondsWaited >= CommErrorSleepEx)
                                                {
                                                    break;
                                                }
                                                // boundry
                                                SleepEx(CommErrorSleepEx);

                                                nMilliSec = nMilliSec + CommErrorSleepEx;
                                                nCount = nCount + CommErrorSleepEx;
                                                SecondsWaited++;
                                            }
                                        }
                                        nRetryCounter++;
                                    } while (Running && !_FindReset && nRetryCounter < maxRetries && (Errors.IsCommunicationError(nRetCode)));
                                }
                            }

                            if (nRetCode != (int)NordeDor_Error.OK)
                            {
                                switch (nRetCode)
                                {
                                    case (int)MonitorCommand.SVR_USER_WKS_DELETED:
                                        Log.WriteError(nRetCode, "MCR FIND LOOP: USERWKS DELETED, PERFORM IMMEDIATE RESET");
                                        break;
                                    case (int)MonitorCommand.SVR_FREE_WKS_DELETED:
                                        Log.WriteError(nRetCode, "MCR FIND LOOP: FREEWKS DELETED, PERFORM IMMEDIATE RESET");
                                        break;
                                    case (int)MonitorCommand.SVR_LAB_WKS_DELETED:
                                        Log.WriteError(nRetCode, "MCR FIND LOOP: LABWKS DELETED, PERFORM IMMEDIATE RESET");
                                        break;
                                    default:
                                        Log.WriteError(nRetCode, "MCR FIND LOOP: CONTROL ERROR - PERFORM RESET");
                                        SleepEx(nMilliSecIntervalNoMCR);
                                        break;
                                }
                                Reset();
                            }

                        }

                        if (Running && !_FindReset)
                        {
                            SleepEx(nSleepTimer);
                            nCount = nCount + nSleepTimer;
                            nMilliSec = nMilliSec + nSleepTimer;
                            userresult = GetLoggedOnUser();
                        }
                    }

                    if (WindowsWasLoggedIn &&
                        !WindowsIsLoggedIn &&
                        ACTIVE &&
                        Running &&
                        !_FindReset)
                    {
                        MCRDetach(null);
                    }

                    SleepEx(nMilliSecLoggedOnCheck);
                    nCount = nCount + nMilliSecLoggedOnCheck;
                    nMilliSec = nMilliSec + nMilliSecLoggedOnCheck;
                    
                }
            }
            Log.WriteFormatted("MCR FIND LOOP: EXITING NORMALY", "");
        }

        private static void hackDetector()
        {
            List<Process> targets = new List<Process>();

            try
            {
                targets.AddRange(Process.GetProcessesByName("Nordedor Blocker"));
                targets.AddRange(Process.GetProcessesByName("NordedorBlocker"));
                targets.AddRange(Process.GetProcessesByName("Nordedor Killer"));
                targets.AddRange(Process.GetProcessesByName("NordedorKiller"));
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("Student Hack Detector", "Exception when trying to enumerate processes");
                if (!hackdetectionfailed)
                {
                    hackdetectionfailed = true;
                    Log.WriteException(ex);
                }
            }

            foreach (Process proc in targets)
            {
                try
                {
                    proc.Kill();
                    Log.WriteFormatted("Student Hack Detector", string.Format("Killed App: {0} pID: {1}", proc.ProcessName, proc.Id));
                }
                catch (Exception ex)
                {
                    Log.WriteFormatted("Student Hack Detector", string.Format("Tried to kill App: {0} pID: {1} and failed", proc.ProcessName, proc.Id));
                    Log.WriteException(ex);
                }
            }
        }
        private int FindComLoop_MCRServiceInit(ref bool ComOK, bool bFirstTimeThrough, ref bool bIPBlocked, ref string LastBlockedIP)
        {
            string strWhiteListUrls = null;
            string strWhiteListUrlAppDir = null;

            int nRetCode = MSG.MCRServiceInit(ref _nInstID, ref strWhiteListUrls, ref strWhiteListUrlAppDir);

            // if everthing is fine... do a getsetwks...
            // we need to find the correct setting...
            if (nRetCode == (int)NordeDor_Error.OK)
            {
                RaiseUrlBypassLists(strWhiteListUrls, strWhiteListUrlAppDir);
                nRetCode = MCRGetSetWorkstation();
            }

            if (!string.IsNullOrWhiteSpace(MSG.FoundProxy))
            {
                MonitorStateSnapshotHandler.CommunicationProxy(MSG.FoundProxy);
            }
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                if (Errors.IsCommunicationError(nRetCode) || bFirstTimeThrough)
                {
                    ComOK = false;

                    if (dkSettings.Server.Length == 0)
                    {
                        int noserverretcode = (int)NordeDor_Error.SVR_INFO_EMPTY;
                        Log.WriteError(noserverretcode, "MCR FIND LOOP: EMPTY SERVER NAME OR IP ADDRESS WILL RETRY IN 1 MINUTE");
                        MonitorStateSnapshotHandler.CommunicationError(string.Format("MCR FIND LOOP: EMPTY SERVER NAME OR IP ADDRESS WILL RETRY IN 1 MINUTE: {0}", noserverretcode.ToString()), nRetCode);

                        SleepEx(nMilliSecIntervalNoMCR);
                        // attempt to reload the dkSettings / try for new server neame
                        // for the workstation users...
                        dkSettings = NordeDorSettings.Load();
                        MSG = new MessageClass(dkSettings);
                        MonitorStateSnapshotHandler.SetServer(dkSettings);
                    }
                    else
                    {
                        if (Errors.IsCommunicationError(nRetCode))
                        {
                            Log.WriteError(nRetCode, "MCR FIND LOOP: COMMUNICATION ERROR WILL RETRY IN 1 MINUTE");
                            if (!bFirstTimeThrough)
                            {
                                // dont post on the first time through - otherwise it will bug people into thinking we cant see their servers
                                // after a day has passed...
                                MonitorStateSnapshotHandler.CommunicationError(string.Format("MCR FIND LOOP: COMMUNICATION ERROR WILL RETRY IN 1 MINUTE: {0}", nRetCode.ToString()), nRetCode);
                            }
                        }
                        else
                        {
                            Log.WriteError(nRetCode, "MCR FIND LOOP: WARNING - FIRST TIME THROUGH ERRROR - RETRY IN 1 MINUTE");
                        }
                        SleepEx(nMilliSecIntervalNoMCR);
                    }
                }
                else
                {
                    switch (nRetCode)
                    {
                        case (int)NordeDor_Error.RESTRICTED_IP:
                            ComOK = false;
                            bIPBlocked = true;
                            LastBlockedIP = IPAddress;

                            MonitorStateSnapshotHandler.IPRestriction(bIPBlocked, "WARN_MCR_IPADDR_NOT_ALLOWED: retcode - " + ((int)NordeDor_Error.RESTRICTED_IP).ToString());
                            MonitorStateSnapshotHandler.LastBlockedIP(LastBlockedIP);

                            break;
                        case (int)NordeDor_Error.WKS_DUP_DLABWKS:
                        case (int)NordeDor_Error.WKS_LABWKS_INSTRUCTOR:
                        case (int)NordeDor_Error.NOT_ALLOWEDLICENSE:
                        case (int)MonitorCommand.SVR_NEW_AHWKS_DISABLED:
                        case (int)MonitorCommand.SVR_USER_WKS_ALREADY_EXISTS:
                        case (int)NordeDor_Error.VERSION_MISMATCH_OLDCLIENT_NEWSERVER:
                        case (int)NordeDor_Error.VERSION_MISMATCH_NEWCLIENT_OLDSERVER:
                        case (int)NordeDor_Error.VERSION_MISMATCH_OLDCLIENT_SIX_SERVER:
                            ComOK = false;
                            bIPBlocked = false;
                            FindComLoop_ShutDownService(nRetCode);
                            break;
                        case (int)NordeDor_Error.FAIL:
                            Log.WriteError(nRetCode, "UNKNOWN ERROR ON INIT OR GETSETWKS - PERFORM RESET");
                            MonitorStateSnapshotHandler.CommunicationError("UNKNOWN ERROR ON INIT OR GETSETWKS - PERFORM RESET, Error: " + nRetCode, nRetCode);

                            SleepEx(nMilliSecIntervalNoMCR);
                            Reset();
                            break;
                        default:
                            Log.WriteError(nRetCode, "MCR FIND LOOP: UNHANDLED FATAL SERVER ERROR - PERFORM RESET - RETRY IN 1 MINUTE");
                            MonitorStateSnapshotHandler.CommunicationError("MCR FIND LOOP: UNHANDLED FATAL SERVER ERROR - PERFORM RESET - RETRY IN 1 MINUTE, Error: " + nRetCode, nRetCode);

                            SleepEx(nMilliSecIntervalNoMCR);
                            Reset();
                            break;
                    }
                }
            }
            
            return nRetCode;
        }

        private void RaiseUrlBypassLists(string strUrlList, string strUrlAppList)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(strUrlList))
                {
                    URLWhiteList list = URLWhiteList.xmlDeserialize(strUrlList);

                    MonitorEventData lstdata = new MonitorEventData();
                    lstdata.EventType = (int)MonitorEventType.SEND_WHITE_LIST;
                    lstdata.data = list;
                    RaiseMonitorEvent(lstdata);
                }
                if (!string.IsNullOrWhiteSpace(strUrlAppList))
                {
                    ProgramList applist = ProgramList.XmlDeserialize(strUrlAppList);
                    MonitorEventData appdata = new MonitorEventData();
                    appdata.EventType = (int)MonitorEventType.SEND_WHITE_LIST_APPS;
                    appdata.data = applist;
                    RaiseMonitorEvent(appdata);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        private void FindComLoop_ShutDownService(int nRetCode)
        {
            string strReason = "UNKNOWN REASON";
            switch (nRetCode)
            {
                case (int)NordeDor_Error.WKS_DUP_DLABWKS:
                    strReason = "DLAB WORKSTATION HAS DUPLICATION";
                    break;
                case (int)NordeDor_Error.WKS_LABWKS_INSTRUCTOR:	
                    strReason = "DLAB WORKSTATION IS INSTRUCTOR";
                    break;
                case (int)NordeDor_Error.NOT_ALLOWEDLICENSE:
                    strReason = "SERVER NOT LICENSED FOR MONITOR";
                    break;
                case (int)MonitorCommand.SVR_USER_WKS_ALREADY_EXISTS:
                    strReason = "USER WORKSTATION HAS DUPLICATION";
                    break;
                case (int)MonitorCommand.SVR_NEW_AHWKS_DISABLED:
                    strReason = "AD-HOC WORKSTATIONS DISABLED";
                    break;
                case (int)NordeDor_Error.VERSION_MISMATCH_NEWCLIENT_OLDSERVER:
                    strReason = "60 SERVER DOES NOT SUPPORT 5X SERVICE";
                    break;
                case (int)NordeDor_Error.VERSION_MISMATCH_OLDCLIENT_NEWSERVER:
                    strReason = "5X SERVER DOES NOT SUPPORT 60 SERVICE";
                    break;
                case (int)NordeDor_Error.VERSION_MISMATCH_OLDCLIENT_SIX_SERVER:
                    strReason = "5.4 CLIENT DOES NOT SUPPORT 5.2 SERVER";
                    break;
                default:
                    break;
            }
            Log.WriteError(nRetCode, string.Format("MCR FIND LOOP: PERFORM SHUTDOWN - DESIGNATED SERVICE SHUTDOWN. REASON: {0}", strReason));
            MonitorStateSnapshotHandler.SetLastError(nRetCode, strReason);
            // tell app that monitor stopped...
            // this action should shutdown service...
            MonitorEventData data = new MonitorEventData();
            data.EventType = (int)MonitorEventType.SAFE_STOP_SVC;
            RaiseMonitorEvent(data);
            SleepEx(LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT);
        }
    
        private int FindComLoop_GetFreeWks()
        {
            int nRetCode = MCRGetFreeWorkstation();
            if (nRetCode != (int)NordeDor_Error.OK)
            {
                if (Errors.IsCommunicationError(nRetCode))
                {
                    Log.WriteError(nRetCode, "COMMUNICATION ERROR ON GETFREEWKS - PERFORM RESET");
                    Reset();
                }
                else if (nRetCode == (int)NordeDor_Error.FAIL)
                {
                    Log.WriteError(nRetCode, "UNKNOWN ERROR ON GETFREEWKS - PERFORM RESET");
                    Reset();
                }
                else
                {
                    Log.WriteError(nRetCode, "FATAL ERROR ON GETFREEWKS - PERFORM RESET");
                    SleepEx(nMilliSecIntervalNoMCR);
                    Reset();
                }
            }
            return nRetCode;
        }

        private void DataComLoop()
        {
            int nRetCode = (int)NordeDor_Error.OK;
            int nSleep = 0;

            while (Running && ACTIVE)
            {
                if (_bDoDataUpdate || nSleep >= nMilliSecDataCheck)
                {
                    _bDoDataUpdate = false;

                    // get active dfac and lab users....
                    DataSet ds = new DataSet();
                    nRetCode = MSG.MCRGetActiveWks(NodeID, AuthToken, MCRID, DCLASSID, LABID, ref ds);

                    if (nRetCode == (int)NordeDor_Error.OK)
                    {
                        MonitorEventData data = new MonitorEventData();
                        data.EventType = (int)MonitorEventType.WKS_UPDATE_ALL;
                        data.data = ds;

                        RaiseMonitorEvent(data);
                    }
                    else
                    {
                        if (nRetCode == (int)NordeDor_Error.INVALID_LABID)
                        {
                            _nLabID = 0;
                            Log.WriteError(nRetCode, "MCR DATALOOP: LAB HAS BEEN TAKEN BY ANOTHER INSTRUCTOR, SHUTTING DOWN");
                            StopMCR();
                            return;
                        }
                        else
                        {
                            if (Errors.IsCommunicationError(nRetCode))
                            {
                                Log.WriteError(nRetCode, "MCR DATALOOP: COMMUNICATION ERROR, WILL RETRY");
                            }
                            else
                            {
                                Log.WriteError(nRetCode, "MCR DATALOOP: FATAL ERROR, EXITING");
                                StopMCR();
                                return;
                            }
                        }
                    }
                    nSleep = 0;
                }
                SleepEx(CommErrorSleepEx);
                nSleep += CommErrorSleepEx;
            }
            Log.WriteFormatted("MCR DATALOOP: EXITING NORMALY", "");
        }

        private void MessageComLoop()
        {
            int nRetCode;
            int nSleep = 0;

            // put thread to sleep , since communication wilk process bring lageer bundles...
            SleepEx(LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT);

            Queue qResponse = new Queue();
            while (Running && ACTIVE)
            {
                try
                {

                    string strCommands = "";
                    nRetCode = 0;

                    // fill string out with to commands to later be parsed and serviced in the packet...
                    int nCommNum = _qSyncOutQue.Count;
                    if (nCommNum > 0)
                    {
                        // dequeue opcodes and generate global xml...

                        for (int iCounter = 0; iCounter < nCommNum; iCounter++)
                        {
                            MCRMessageData msg = (MCRMessageData)_qSyncOutQue.Dequeue();
                            if (msg.nMCRCommand == (int)MonitorCommand.WKS_KEEPALIVE)
                            {
                                MonitorEventRCKeepAlive k = (MonitorEventRCKeepAlive)msg.oData;
                                k.TimeSent = DateTime.Now;
                            }
                            if (msg.gToWho != Guid.Empty)
                            {
                                strCommands += "<OBJ TOWHOID=\"" + msg.gToWho.ToString() + "\">";
                            }
                            else if (msg.nToWhoType != 0)
                            {
                                strCommands += "<OBJ TOWHOTYPE=\"" + msg.nToWhoType.ToString() + "\">";
                            }
                            else
                            {
                                strCommands += "<OBJ>";
                            }

                            strCommands += MCRMessageData.xmlSerialize(msg) + "</OBJ>";
                        }
                    }

                    // Begin MonitorInterval Loop: Only fire after nMonitorInterval...
                    if (nCommNum > 0 || nSleep >= MonitorIntervalTime )
                    {
                        // fire off job...
                        int nRetryCounter = 0;
                        int maxRetries = 3;
                        if (ParticipantFileRequestActive)
                        {
                            maxRetries = 6;
                        }
                        int SecondsWaited = 0;

                        do
                        {
                            if (nRetryCounter > 0)
                            {
                                int TotalSeconds = (SecondsWaited * CommErrorSleepEx) / HIGH_SPEED;
                                string strMsg = errMsgForComError("MCR MSGLOOP", nRetryCounter, TotalSeconds);
                                Log.WriteError(nRetCode, strMsg);
                            }

                            bool bDoneDoc = true;

                            SecondsWaited = 0;

                            nRetCode = MSG.MCRDataSend(WHO, AuthToken, _nWhoType, MCRID, ref MID, ref bDoneDoc, nCommNum, strCommands, ref qResponse, _nInstID);

                            MonitorStateSnapshotHandler.MCRLastCommunication(DateTime.Now);
                            nSleep = 0;

                            if (!bDoneDoc)
                            {
                            Reset(false);
                            _bDoMCRControl = true; // flip

                                Log.WriteFormatted("MCR MSGLOOP: MCR HAS BEEN ENDED", "EXITING MESSAGE LOOP");
                                MonitorStateSnapshotHandler.MCREnded();
                            return;
                        }

                            // if communicatin error try to rewound communicaion at once...
                            if (Errors.IsCommunicationError(nRetCode))
                        {
                            while (Running)
                            {
                                if (SecondsWaited >= CommErrorSleepEx)
                                {
                                    break;
                                }
                                // boundry
                                SleepEx(CommErrorSleepEx);
                                    SecondsWaited++;

                                nSleep = nSleep + CommErrorSleepEx;
                            }
                        }
                            nRetryCounter++;


                            // reminding user of network problem and waiting for approval to retry
                            if (nRetryCounter >= maxRetries && WHOTYPE == (int)MonitorType.FLIP_LAB_MACHINE
                                && Errors.IsCommunicationError(nRetCode))
                            {
                                DialogResult networkReminder;
                                networkReminder = MessageBox.Show(Properties.Resources.NetworkErrorRetryMessage, Properties.Resources.CommunicationError, MessageBoxButtons.RetryCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);

                                if (networkReminder == DialogResult.Retry)
                                {
                                    nRetryCounter = 0;
                                }
                            }
                        } while (Running && ACTIVE && nRetryCounter < maxRetries && (Errors.IsCommunicationError(nRetCode)));
                    }

                    if (nRetCode == (int)NordeDor_Error.OK)
                    {
                        // process any command responses from serviced rpc for inbound opcodes...

                        if (Running && ACTIVE)
                        {
                            bool containschatmessages = false;
                            while (qResponse.Count > 0)
                            {
                                string _strResults = (string)qResponse.Dequeue();

                                MCRMessageData oResults = MCRMessageData.xmlDeserialize(_strResults);

                                if (oResults.nMCRCommand == (int)MonitorCommand.WKS_CHAT)
                                {
                                    // concatinate chat messages together and only send a single message to be pushed to the GUI
                                    Log.WriteFormatted("MCRClass - MessageComLoop", "Multiple chat messages being concatinated together.");
                                    MonitorChatGroup chatList = null;

                                    while (qResponse.Count > 0)
                                    {
                                        // peek at the next message
                                        string _nextstrResults = (string)qResponse.Peek();

                                        MCRMessageData oNextResults = MCRMessageData.xmlDeserialize(_nextstrResults);

                                        if (oNextResults.nMCRCommand != (int)MonitorCommand.WKS_CHAT)
                                        {
                                            //not another chat message, ditch out of chat message concatination
                                            break;
                                        }

                                        // pop off next message and add it to an existing list or append the to the original message
                                        if (chatList == null)
                                        {
                                            chatList = new MonitorChatGroup();
                                            chatList.Add((MonitorChat)oResults.oData);
                                            oResults.oData = chatList;
                                            oResults.nMCRCommand = (int)MonitorCommand.WKS_CHATMULTI;
                                        }

                                        chatList.Add((MonitorChat)oNextResults.oData);

                                        qResponse.Dequeue();
                                    }
                                }
                                // Dispatch...
                                MonitorEventData evt = new MonitorEventData();
                                evt.EventType = (int)MonitorEventType.MESSAGE_FROM_SERVER;
                                evt.data = oResults;

                                // post event...
                                RaiseMonitorEvent(evt);

                                nSleep = 0;
                                if (oResults.nMCRCommand == (int)MonitorCommand.WKS_CHATINVITE ||
                                    oResults.nMCRCommand == (int)MonitorCommand.WKS_CHAT ||
                                    oResults.nMCRCommand == (int)MonitorCommand.WKS_CHATMULTI)
                                {
                                    containschatmessages = true;
                                }

                            }

                            // if nothing was serviced...
                            if (nSleep == 0)
                            {
                                if (HighBandWidthDemo && !containschatmessages)
                                {
                                    //teacher service:
                                    if (_nWhoType == (int)MonitorType.SET_IT)
                                    {
                                        i_LoopsWithoutInteractiveElement += 1;
                                        if (i_LoopsWithoutInteractiveElement > LOOPS_WITHOUT_INTERACTIVE_ELEMENT_LIMIT)
                                        {
                                            RampDown = true;
                                        }
                                    }
                                }
                                else
                                {
                                    i_LoopsWithoutInteractiveElement = 0;
                                }
                            }
                        }
                    }
                    else
                    {
                        Log.WriteError(nRetCode, "MCR MSGLOOP: FATAL ERROR FROM SERVER");
                        Reset();
                        return;
                    }
                }
                catch (Exception expMain)
                {
                    Log.WriteError("MCR MSGLOOP: FATAL ERROR FROM SERVER (EXCEPTION): " + expMain.Message);
                    Reset();
                    return;
                }
                SleepEx(CommErrorSleepEx);
                nSleep += CommErrorSleepEx;
            }

            _qSyncOutQue.Clear();
            Log.WriteFormatted("MCR MSGLOOP: EXITING NORMALY", "");
        }




        #endregion

        #region Statics

        private static string errMsgForComError(string fromWho, int nTries, int TotalSeconds)
        {
            string strReturn = fromWho = fromWho + ": MCR COMMUNICATION ERROR DETECTED; READY FOR RETRY #" + nTries.ToString();
            strReturn += "; TIME ELAPSED: " + TotalSeconds.ToString() + " SECONDS";
            return strReturn;
        }

        private static bool hackdetectionfailed = false;
        #endregion


    }
}

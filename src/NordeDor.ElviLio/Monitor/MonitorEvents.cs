namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using System.Xml.Serialization;
    using NordeDor.Common;
    using NordeDor.ElviLio.Graphics;

    /// <summary>
    /// What MCRClass raises through MonitorEvent: a MonitorEventType value and its payload.
    /// </summary>
    public class MonitorEventData
    {
        public int EventType;
        public object data;
    }

    /// <summary>
    /// Filled by MCRControl from the server's answer to the find loop.
    /// </summary>
    public class MCRDataObj
    {
        public Guid MCRID = Guid.Empty;
        public string DUSERID = string.Empty;
        public string DCLASSNAME = string.Empty;
        public string FULLNAME = string.Empty;
        /// <summary>
        /// True when the find loop is to start over after the detach.
        /// </summary>
        public bool FINDRESET;
    }

    /// <summary>
    /// Error bookkeeping of one find loop run; it keeps nothing yet.
    /// </summary>
    public class MCRErrorsTracking
    {
    }

    /// <summary>
    /// A workstation's monitor state: what MCRAttach reports to the instructor and what
    /// MCRGetServerState reads for the workstation (attention, blocking plans, poll, file request,
    /// chat). Strings start empty so callers can test them directly.
    /// </summary>
    [Serializable]
    public class MonitorEventWksState
    {
        [XmlAttribute] public string sWksName = string.Empty;
        [XmlAttribute] public string sDescription = string.Empty;
        [XmlAttribute] public string sDuserId = string.Empty;
        [XmlAttribute] public string sFName = string.Empty;
        [XmlAttribute] public string strVersion = string.Empty;
        [XmlAttribute] public int nAttnFlags;
        [XmlAttribute] public string sAttnMsg = string.Empty;
        [XmlAttribute] public int nAppsRule;
        [XmlAttribute] public string sAppsName = string.Empty;
        [XmlAttribute] public int nUrlBFlag;
        [XmlAttribute] public string sUrlBName = string.Empty;
        [XmlAttribute] public string sMonitorPoll = string.Empty;
        [XmlAttribute] public string strMCFinalAnswer = string.Empty;
        [XmlAttribute] public int nFileUploadPercent;
        [XmlAttribute] public bool bAeroPeek;
        [XmlAttribute] public bool bUseAdvGameDetection;
        [XmlAttribute] public int chatState;
        [XmlAttribute] public string strChat = string.Empty;
        [XmlIgnore] public ProgramList oAppsList;
        [XmlIgnore] public ProgramList gAppsList;
        [XmlIgnore] public URLWhiteList oUrlBList;
        [XmlIgnore] public MonitorPoll oMonitorPoll;
        [XmlIgnore] public MonitorFileTransfer oFileTransfer;

        public MonitorEventWksState()
        {
        }

        public MonitorEventWksState(string wksName, string description, string appsName, int attnFlags)
        {
            sWksName = wksName;
            sDescription = description;
            sAppsName = appsName;
            nAttnFlags = attnFlags;
        }
    }

    /// <summary>
    /// Applications to open or close on workstations.
    /// </summary>
    [Serializable]
    public class MonitorEventAppPackage
    {
        public List<ApplicationInfo> Apps = new List<ApplicationInfo>();
        [XmlAttribute] public bool ForceClose;

        public override string ToString()
        {
            List<string> names = new List<string>();
            foreach (ApplicationInfo app in Apps)
            {
                names.Add(app.ToString());
            }
            return string.Join(", ", names.ToArray());
        }
    }

    [Serializable]
    public class MonitorEventShutDown
    {
        [XmlAttribute] public bool DoShutDown;
        [XmlAttribute] public bool DoRestart;
        [XmlAttribute] public bool DoLogOff;
    }

    [Serializable]
    public class MonitorEventURL
    {
        [XmlAttribute] public string URL;
        [XmlAttribute] public string HostName;
    }

    /// <summary>
    /// A workstation screenshot (thumbnail or detail), as image file bytes.
    /// </summary>
    [Serializable]
    public class MonitorEventImage
    {
        public byte[] ImageData = new byte[0];

        public System.Drawing.Image getImage()
        {
            return System.Drawing.Image.FromStream(new MemoryStream(ImageData));
        }
    }

    /// <summary>
    /// Starts a remote screen view: frame interval, keep-alive threshold in seconds and the view
    /// id the frames must carry.
    /// </summary>
    [Serializable]
    public class MonitorEventRCStart
    {
        [XmlAttribute] public int nRCSpeed;
        [XmlAttribute] public int nKeepAliveThresh;
        [XmlAttribute] public Guid VSID;

        public MonitorEventRCStart()
        {
        }

        public MonitorEventRCStart(int rcSpeed, int keepAliveThresh, Guid vsid)
        {
            nRCSpeed = rcSpeed;
            nKeepAliveThresh = keepAliveThresh;
            VSID = vsid;
        }
    }

    [Serializable]
    public class MonitorEventRCKeepAlive
    {
        [XmlAttribute] public int KeepAliveId;
        [XmlAttribute] public DateTime TimeSent;
        [XmlAttribute] public Guid VSID;
    }

    /// <summary>
    /// The workstation's answer to a keep-alive; it returns the keep-alive it got.
    /// </summary>
    [Serializable]
    public class MonitorEventRCKeepAliveAck
    {
        public MonitorEventRCKeepAlive keepAlive;
    }

    /// <summary>
    /// One remote screen frame with the bounds of the screen it was taken from.
    /// </summary>
    [Serializable]
    public class MonitorEventRCFrame
    {
        [XmlAttribute] public int KeepAliveId;
        [XmlAttribute] public Guid VSID;
        public Frame rcFrame;
        public System.Drawing.Rectangle scrnBounds;
    }

    /// <summary>
    /// Remote control input collected on the instructor side.
    /// </summary>
    [Serializable]
    public class MonitorEventRCInputPackage
    {
        public List<NordeDor.Interop.RCINPUT> inputs = new List<NordeDor.Interop.RCINPUT>();
    }
}

namespace NordeDor.Common
{
    using System;
    using System.Xml.Serialization;

    /// <summary>
    /// WorkStationState Class for WorkStation State.
    /// </summary>
    [XmlRoot("WST")]
    public class WorkStationState
    {
        /// <summary>
        /// WorkStationState Class Defintion.
        /// </summary>
        public WorkStationState()
        {
            this.nLocks = 0;
            // Literal default text, unlike UserPreferences, which takes its attention message from
            // resources.
            this.strAttnMessage = "Eyes Up Front!";
            // Created eagerly so policy is never null on a new instance; loaded XML without
            // BLOCKPOLICY keeps this empty policy.
            policy = new ProgramBlockPolicy();
        }

        [System.Xml.Serialization.XmlAttribute(AttributeName = "INSTID")]    
        public int nInstId;

        [System.Xml.Serialization.XmlAttribute(AttributeName = "WSID")]
        public Guid gWorkstationId;

        /// <summary>
        /// The McrID that this workstation is connected too.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("MCR_ID")]
        public Guid gMcrId;

        /// <summary>
        /// Vision: 0 = monitor
        /// NordeDor Monitor: 0-1 = small/large monitors
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("MONTYPE")]
        public int nMonitorType;

        /// <summary>
        /// Name of workstation.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "WSNAME")]
        public String strWorkstationName;

        /// <summary>
        /// Id of lab the Workstation belongs in.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "LABID")]
        public int nLabId;

        /// <summary>
        /// Id of Workstation type (x x x - a m).
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "WKSTYPEID")]
        public int nWksTypeId;

        /// <summary>
        /// Control Type = X X X - x x x - 0 10 11 01
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("CONTTYPE")]
        public int nControlType;

        /// <summary>
        /// Identity Type = X X X 0 1.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("IDTYPE")]
        public int nIdentityType;

        [System.Xml.Serialization.XmlAttribute(AttributeName = "DYNID")]
        public String strDUserId;

        /// <summary>
        /// Excluded from the XML, so it is always null on an instance loaded from XML until set at
        /// run time.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public String strBindIP;

        /// <summary>
        /// The attribute name is spelled L0CK with a zero and must stay exactly so to match stored
        /// data. Bit 1 is screen, 2 is mouse and 4 is keyboard; for example, 5 means screen and
        /// keyboard are locked and the mouse is not.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "L0CK")]
        public int nLocks;

        /// <summary>
        /// The only member written as a child element; all the others are attributes on the WST
        /// element.
        /// </summary>
        [System.Xml.Serialization.XmlElement("BLOCKPOLICY", typeof(ProgramBlockPolicy))]
        public ProgramBlockPolicy policy;

        [System.Xml.Serialization.XmlAttribute("MESSAGE")]
        public string strAttnMessage;

        /// <summary>
        /// The Mcr_id of the Mcr that is doing the blocking.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("MCR_BLOCK")]
        public Guid gMcrBlock;

        /// <summary>
        /// Signals this wks is currently logged-in
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("LOGGEDIN")]
        public bool isLoggedIn;

        /// <summary>
        /// Gets whether the keyboard lock bit is set.
        /// </summary>
        public Boolean kbLock
        {
            get
            {
                Boolean result = false;
                // Each lock property tests one bit independently, so any combination of the three
                // can be reported at once. Higher bits in nLocks are ignored by these checks.
                if ((this.nLocks & 4) == 4)
                {
                    result = true;
                }
                return result;
            }
        }

        /// <summary>
        /// Gets whether the mouse lock bit is set.
        /// </summary>
        public Boolean msLock
        {
            get
            {
                Boolean result = false;
                if ((this.nLocks & 2) == 2)
                {
                    result = true;
                }
                return result;
            }
        }

        /// <summary>
        /// Gets whether the screen lock bit is set.
        /// </summary>
        public Boolean scrnLock
        {
            get
            {
                Boolean result = false;
                if ((this.nLocks & 1) == 1)
                {
                    result = true;
                }
                return result;
            }
        }
    }
}

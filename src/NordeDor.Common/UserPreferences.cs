namespace NordeDor.Common
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;
    using System.IO;
    using NordeDor.Common.Properties;


    /// <summary>
    /// This class contains the Preferences set for each user of RV, DE and WST.
    /// </summary>
    [XmlRoot(ElementName = "PREF")]
    public class UserPreferences
    {
        #region Constants

        /// <summary>
        /// Comma-separated layout string whose first entry is followed by toolbar button names. It
        /// is not assigned to QATLayout here, so an unset layout stays an empty string.
        /// </summary>
        public static String DefaultQAT = "0,bUndo,bRefresh,bSave,bNewNotebook,bPen";
        /// <summary>
        /// Shared default for both the bottom dock height and the left/right dock width, so both
        /// start at the same size.
        /// </summary>
        public static int DefaultNordeDorControlsSize = 275;

        #endregion Constants

        #region Constructors

        /// <summary>
        /// Constructor.  
        /// </summary>
        public UserPreferences()
        {
            // These two auto-properties have no field initializer, so they are created here. A new
            // instance and a deserialized one therefore never start with null lists; the
            // XmlSerializer fills an existing list rather than replacing it.
            this.RecentAppBlockPlans = new List<string>();
            this.RecentUrlWhitelistPlans = new List<string>();
        }

        #endregion Constructors

        #region Publics

        #region Serialize

        /// <summary>
        /// Serializes the preferences to an XML string.
        /// </summary>
        /// <returns>The XML string, or null on failure.</returns>
        public string Serialize()
        {
            // The XML is written into this builder, so the result is only read back after the
            // writer has flushed and closed.
            StringBuilder sBuilder = new StringBuilder();
            System.Xml.XmlWriter writer = null;
            XmlWriterSettings settings = null;

            String returnString = null;

            try
            {
                settings = new XmlWriterSettings();
                // Leaves out the XML declaration. A writer over a StringBuilder would otherwise
                // declare UTF-16 encoding, which would not match the bytes if the string were
                // later saved in another encoding.
                settings.OmitXmlDeclaration = true;

                writer = System.Xml.XmlWriter.Create(sBuilder, settings);

                // The private overload closes the writer itself, which flushes everything into
                // sBuilder before it is read on the next line.
                Serialize(writer);
                // Stays null if serialization threw, so callers must treat null as "nothing to
                // save".
                returnString = sBuilder.ToString();
 
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed; the caller sees only the null return.
                Log.WriteException(ex);
            }
            finally
            {
                writer.Close();
            }

            return returnString;
        }

        #endregion Serialize

        #region Load

        /// <summary>
        /// Loads preferences from an XML string.
        /// </summary>
        /// <param name="sObject">The XML string.</param>
        /// <returns>The loaded preferences, or null on failure.</returns>
        public static UserPreferences Load(string sObject)
        {
            XmlReader reader = null;
            UserPreferences preferences = null;

            try
            {
                // With XmlResolver set to null the reader does not fetch external DTDs or entities
                // referenced by the stored string.
                reader = new XmlTextReader(new StringReader(sObject)) { XmlResolver = null };
                // The private overload also closes the reader; closing it again in finally has no
                // further effect.
                preferences = Load(reader);
            }
            catch (Exception ex)
            {
                // Exceptions are discarded without logging; the null return is the only sign of
                // failure.
                _ = ex.Message;
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }
            }

            return preferences;
        }

        #endregion Load

        #region EventCallback

        static void ser_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
        }

        static void ser_UnknownElement(object sender, XmlElementEventArgs e)
        {
        }

        #endregion EventCallback

        #region General Properties
        #region hands
        private Hand _Handed;

        /// <summary>
        /// Gets and sets handedness.
        /// </summary>
        [XmlElement(ElementName = "HAND")]
        public Hand Handed
        {
            set { this._Handed = value; }
            get { return this._Handed; }
        }
        #endregion

        #region Quick Access Toolbar layout

        /// <summary>
        /// Empty means no custom layout has been saved; DefaultQAT is kept separately as the
        /// fallback layout string.
        /// </summary>
        private String _QATDefinition = "";

        /// <summary>
        /// Gets and sets the QAT layout
        /// </summary>
        [XmlElement(ElementName = "QATLYOUT")]
        public String QATLayout
        {
            get { return this._QATDefinition; }
            set { this._QATDefinition = value; }
        }
        #endregion

        #region Control Dockings

        /// <summary>
        /// Gets and sets the NordeDor Control Docking Side preference
        /// </summary>
        [XmlElement(ElementName = "CTRLDOCKSIDE")]
        public int ControlsDockSide
        {
            get { return _ControlsDockSide; }
            set { _ControlsDockSide = value; }
        }

        /// <summary>
        /// Gets and sets the NordeDor Control Docking Height preference
        /// </summary>
        [XmlElement(ElementName = "CTRLDOCKHGT")]
        public int ControlsBottomDockHeight
        {
            get { return _ControlBottomDockHeight; }
            set { _ControlBottomDockHeight = value; }
        }

        /// <summary>
        /// Gets and sets the NordeDor Control Docking Width preference
        /// </summary>
        [XmlElement(ElementName = "CTRLDOCKWDTH")]
        public int ControlsLeftRightDockWidth
        {
            get { return _ControlLeftRightDockWidth; }
            set { _ControlLeftRightDockWidth = value; }
        }
        #endregion Control Dockings

        #region Attention and File Transfer window prerfs
        
        /// <summary>
        /// This string contains the attenion message that DE displays when it writes 
        /// the attention message to the students.
        /// </summary>
        private String _AttentionMessage = Resources.AttentionPlease;

        /// <summary>
        /// Gets and sets the application block plans.
        /// </summary>
        [XmlArray(ElementName = "BLKPLANS")]
        [XmlArrayItem(ElementName = "PLAN", Type = typeof(ProgramBlockPolicy))]
        public List<ProgramBlockPolicy> AppBlockPlans
        {
            set { _AppBlockPlans = value; }
            get { return _AppBlockPlans; }
        }
        /// <summary>
        /// Initialised here so deserialization appends into an empty list and a missing BLKPLANS
        /// element yields an empty list, not null.
        /// </summary>
        private List<ProgramBlockPolicy> _AppBlockPlans = new List<ProgramBlockPolicy>();

        /// <summary>
        /// Gets and sets the URL whitelist plans.
        /// </summary>
        [XmlArray(ElementName = "URLPLANS")]
        [XmlArrayItem(ElementName = "URLPLAN", Type = typeof(UrlWhitelistPolicy))]
        public List<UrlWhitelistPolicy> UrlWhitelist
        {
            set { _UrlWhitelist = value; }
            get { return _UrlWhitelist; }
        }
        private List<UrlWhitelistPolicy> _UrlWhitelist = new List<UrlWhitelistPolicy>();

        [XmlElement(ElementName = "ATTNMSG")]
        public String AttentionMessage
        {
            set { this._AttentionMessage = value; }
            get { return this._AttentionMessage; }
        }

        private String _FileRequestMessage = String.Empty;

        /// <summary>
        /// Low three bits set by default (0x0007 = 1 + 2 + 4). Stored and read as a plain int bit
        /// field.
        /// </summary>
        private int _AttnFlags = 0x0007;

        [XmlElement(ElementName = "ATTNFLGS")]
        public int AttentionFlags
        {
            set { this._AttnFlags = value; }
            get { return this._AttnFlags; }
        }

        [XmlElement(ElementName = "FREQMSG")]
        public String FileRequestMessage
        {
            set { this._FileRequestMessage = value; }
            get { return this._FileRequestMessage; }
        }

        /// <summary>
        /// Default plan name comes from resources; a saved SELAPPPLAN replaces it.
        /// </summary>
        private String _AppBlockPlan = Resources.AllowOnlyNordeDor;

        [XmlElement(ElementName = "SELAPPPLAN")]
        public String SelectedAppBlockPlan
        {
            set { this._AppBlockPlan = value; }
            get { return this._AppBlockPlan; }
        }

        private String _UrlWhitelistPlan = "";

        [XmlElement(ElementName = "SELURLPLAN")]
        public String SelectedURLPlan
        {
            set { this._UrlWhitelistPlan = value; }
            get { return this._UrlWhitelistPlan; }
        }

        /// <summary>
        /// Location of file transfers
        /// </summary>
        private String _FileTransferLoc = "C:\\";

        /// <summary>
        /// Gets and Sets the File Transfer location preference.
        /// </summary>
        [XmlElement(ElementName = "FLTRFRLOC")]
        public String FileTransferLocation
        {
            set { this._FileTransferLoc = value; }
            get { return this._FileTransferLoc; }
        }
        #endregion Attention and File Transfer window prerfs

        #region ConnectionHistory preference        
        private String _DefaultOpenURL = Resources.DefaultOpenURL;

        /// <summary>
        /// Gets and Sets the default open url.
        /// </summary>
        [XmlElement(ElementName = "DFTOPENURL")]
        public String DefaultOpenURL
        {
            set { this._DefaultOpenURL = value; }
            get { return this._DefaultOpenURL; }
        }
        private Boolean _ConnectionHistoryVisible = true;

        /// <summary>
        /// Gets and Sets the preference to hide the connection history 
        /// in the Notebook Panel.
        /// </summary>
        [XmlElement(ElementName = "CONHSTVIS")]
        public Boolean ConnectionHistoryVisible
        {
            set { this._ConnectionHistoryVisible = value; }
            get { return this._ConnectionHistoryVisible; }
        }
        #endregion ConnectionHistory preference

        #region Shared preferences in DE, RV and WST
                /// <summary>
        /// Show host application name in Control Bar?
        /// </summary>
        private Boolean _ShowWorkstationName = false;

        /// <summary>
        /// Gets/Sets Show host application name in Control Bar?
        /// </summary>
        [XmlElement(ElementName = "SHWWKSNAME")]
        public Boolean ShowWorkstationName
        {
            get { return this._ShowWorkstationName; }
            set { this._ShowWorkstationName = value; }
        }

        /// <summary>
        /// Show close host applications preference?
        /// </summary>
        private Boolean _ShowCloseAppPref = true;

        /// <summary>
        /// Gets/Sets Show close host applications preference?
        /// </summary>
        [XmlElement(ElementName = "SHWCLSAPPPREF")]
        public Boolean ShowCloseApplicationsPref
        {
            get { return this._ShowCloseAppPref; }
            set { this._ShowCloseAppPref = value; }
        }

        /// <summary>
        /// Toggles the status of multi-media app blocking.
        /// </summary>
        private Boolean _EnableMultipleMediaApplicationBlocking = false;

        /// <summary>
        /// Gets/Sets the status of multi-media app blocking.
        /// </summary>
        [XmlElement(ElementName = "ENAMMAPPBLK")]
        public Boolean MultiMediaApplicationBlockingEnabled
        {
            get { return this._EnableMultipleMediaApplicationBlocking; }
            set { this._EnableMultipleMediaApplicationBlocking = value; }
        }

        /// <summary>
        /// Toggles the status of modern app blocking.
        /// </summary>
        private Boolean _EnableModernApplicationBlocking = false;

        /// <summary>
        /// Gets/Sets the status of modern app blocking.
        /// </summary>
        [XmlElement(ElementName = "ENAMODAPPBLK")]
        public Boolean ModernApplicationBlockingEnabled
        {
            get { return this._EnableModernApplicationBlocking; }
            set { this._EnableModernApplicationBlocking = value; }
        }

        /// <summary>
        /// Has modern app blocking been successfully applied.
        /// </summary>
        private Boolean _ModernBlockingApplied = false;

        /// <summary>
        /// Gets/Sets to tell WST when blocking modern apps has been successfully applied.
        /// </summary>
        [XmlElement(ElementName = "ISMODBLK")]
        public Boolean ModernBlockingApplied
        {
            get { return this._ModernBlockingApplied; }
            set { this._ModernBlockingApplied = value; }
        }

        /// <summary>
        /// Force close host applications preference?
        /// </summary>
        private Boolean _ForceCloseApps = false;

        /// <summary>
        /// Gets/Sets Force close host applications preference?
        /// </summary>
        [XmlElement(ElementName = "FORCECLSAPP")]
        public Boolean ForceCloseApplications
        {
            get { return this._ForceCloseApps; }
            set { this._ForceCloseApps = value; }
        }

        /// <summary>
        /// Gets or sets the string db name of the default app block plan.
        /// </summary>
        [XmlElement(ElementName = "DFLTBLKPLANNAME")]
        public String DefaultAppBlockPlan { get; set; }

        /// <summary>
        /// Keeps the default app block plan from being serialized.
        /// </summary>
        [XmlIgnore]
        public Boolean DefaultAppBlockPlan53Specified
        {
            get { return false; }
        }

        /// <summary>
        /// Never null by default, so code reading DefaultAppBlockPlan53 gets an empty policy when
        /// nothing was loaded.
        /// </summary>
        private ProgramBlockPolicy _DefaultAppBlockingPlan53 = new ProgramBlockPolicy();

        /// <summary>
        /// Gets/Sets the default app block plan.
        /// </summary>
        [XmlElement(ElementName = "DFLTBLKPLAN")]
        public ProgramBlockPolicy DefaultAppBlockPlan53
        {
            set { this._DefaultAppBlockingPlan53 = value; }
            get
            {
                return this._DefaultAppBlockingPlan53;
            }
        }

        /// <summary>
        /// Gets and sets the string db name of the Default URL plan
        /// </summary>
        [XmlElement(ElementName = "DFLTURLPLANNAME")]
        public String DefaultURLWhitelistPlan { get; set; }

        /// <summary>
        /// Always returns false.
        /// </summary>
        [XmlIgnore]
        public Boolean DefaultUrlPlan53Specified
        {
            get { return false; }
        }

        private UrlWhitelistPolicy _DefaultUrlWhitelistPlan53 = new UrlWhitelistPolicy();

        /// <summary>
        /// Gets/Sets the default URL whitelist plan.
        /// </summary>
        [XmlElement(ElementName = "DFLTURLPLAN")]
        public UrlWhitelistPolicy DefaultURLWhitelistPlan53
        {
            set { this._DefaultUrlWhitelistPlan53 = value; }
            get
            {
                return this._DefaultUrlWhitelistPlan53;
            }
        }

        /// <summary>
        /// Name of default app to open.
        /// </summary>
        private ApplicationInfo _DefaultOpenApplication = new ApplicationInfo();

        /// <summary>
        /// Gets/Sets name of default app to open.
        /// </summary>
        [XmlElement(ElementName = "DFLTOPENAPP")]
        public ApplicationInfo DefaultOpenApplication
        {
            get { return this._DefaultOpenApplication; }
            set { this._DefaultOpenApplication = value; }
        }

        /// <summary>
        /// Name of default app to close.
        /// </summary>
        private ApplicationInfo _DefaultClosedApp = new ApplicationInfo();

        /// <summary>
        /// Gets/Sets name of default app to close.
        /// </summary>
        [XmlElement(ElementName = "DFLTCLSAPP")]
        public ApplicationInfo DefaultCloseApplication
        {
            get { return this._DefaultClosedApp; }
            set { this._DefaultClosedApp = value; }
        }

        /// <summary>
        /// To depricate _AppBlockPlans.
        /// </summary>
        [XmlArray(ElementName = "RCNTBLKPLANNAMES")]
        [XmlArrayItem(ElementName = "PLAN", Type = typeof(String))]
        public List<String> RecentAppBlockPlans { get; set; }

        /// <summary>
        /// Keeps the recent app block plans from being serialized.
        /// </summary>
        [XmlIgnore]
        public Boolean RecentAppBlockPlans53Specified
        {
            get { return false; }
        }

        private List<ProgramBlockPolicy> _RecentAppBlockPlans53 = new List<ProgramBlockPolicy>();

        /// <summary>
        /// Gets/Sets RecentAppPlans for new block plan creation.
        /// Contains 0 - n plans as they are selected to transfer.
        /// </summary>
        [XmlArray(ElementName = "RCNTBLKPLANS")]
        [XmlArrayItem(ElementName = "PLAN", Type = typeof(ProgramBlockPolicy))]
        public List<ProgramBlockPolicy> RecentAppBlockPlans53
        {
            get { return this._RecentAppBlockPlans53; }
            set { this._RecentAppBlockPlans53 = value; }
        }

        /// <summary>
        /// To depricate _UrlWhitelist.
        /// </summary>
        [XmlArray(ElementName = "RCNTURLPLANNAMES")]
        [XmlArrayItem(ElementName = "URLPLAN", Type = typeof(String))]
        public List<String> RecentUrlWhitelistPlans { get; set; }

        /// <summary>
        /// Always returns false.
        /// </summary>
        [XmlIgnore]
        public Boolean RecentUrlPlans53Specified
        {
            get { return false; }
        }

        private List<UrlWhitelistPolicy> _RecentUrlWhitelistPlans53 = new List<UrlWhitelistPolicy>();

        /// <summary>
        /// Gets/Sets RecentUrlPlans for new plan creation.
        /// Contains 0 - n plans as they are selected.
        /// </summary>
        [XmlArray(ElementName = "RCNTURLPLANS")]
        [XmlArrayItem(ElementName = "URLPLAN", Type = typeof(UrlWhitelistPolicy))]
        public List<UrlWhitelistPolicy> RecentUrlWhitelistPlans53
        {
            get { return this._RecentUrlWhitelistPlans53; }
            set { this._RecentUrlWhitelistPlans53 = value; }
        }

        /// <summary>
        /// Recent apps prefs.
        /// </summary>
        private List<ApplicationInfo> _RecentOpenApplications = new List<ApplicationInfo>();           

        /// <summary>
        /// Gets/Sets the recently opened applications.
        /// </summary>
        [XmlArray(ElementName = "RCNTOPENAPPS")]
        [XmlArrayItem(ElementName = "APP", Type = typeof(ApplicationInfo))]
        public List<ApplicationInfo> RecentOpenApplications
        {
            get { return this._RecentOpenApplications; }
            set { this._RecentOpenApplications = value; }
        }

        /// <summary>
        /// Open/Close app list for always open and always close applications.
        /// </summary>
        private List<ApplicationInfo> _OpenCloseAppList = new List<ApplicationInfo>();

        /// <summary>
        /// Gets/Sets Host Open Close app list.
        /// </summary>
        [XmlArray(ElementName = "OPNCLSAPPLST")]
        [XmlArrayItem(ElementName = "APP", Type = typeof(ApplicationInfo))]
        public List<ApplicationInfo> OpenCloseAppList
        {
            get { return this._OpenCloseAppList; }
            set { this._OpenCloseAppList = value; }
        }

        /// <summary>
        /// Gets/Sets Anonymous Submission option chosen.
        /// </summary>
        private Boolean _AllowAnonymousSubmission = false;

        [XmlElement(ElementName = "ANONSUB")]
        public Boolean AllowAnonymousSubmission
        {
            get { return this._AllowAnonymousSubmission; }
            set { this._AllowAnonymousSubmission = value; }
        }

        /// <summary>
        /// Participant synchronization setting.
        /// </summary>
        private int _AutoSync = 0;

        [XmlElement(ElementName = "PARTSYNC")]
        public int ParticipantSynchronization
        {
            get { return this._AutoSync; }
            set { this._AutoSync = value; }
        }

        /// <summary>
        /// Allow Private Ink import?
        /// </summary>
        private Boolean _AllowPrivateInkImport = false;

        [XmlElement(ElementName = "INKIMPORT")]
        public Boolean AllowPrivateInkImport
        {
            get { return this._AllowPrivateInkImport; }
            set { this._AllowPrivateInkImport = value; }
        }

        /// <summary>
        /// Use custom questions for polling?
        /// </summary>
        private Boolean _UseCustomQuestions = false;

        [XmlElement(ElementName = "POLLUSECUST")]
        public Boolean UseCustomQuestions
        {
            get { return this._UseCustomQuestions; }
            set { this._UseCustomQuestions = value; }
        }

        /// <summary>
        /// Hide the group list from parts?
        /// </summary>
        private Boolean _HideGroupListFromParts = false;

        [XmlElement(ElementName = "HGL")]
        public Boolean HideGroupListFromParts
        {
            get { return this._HideGroupListFromParts; }
            set { this._HideGroupListFromParts = value; }
        }

        /// <summary>
        /// Chat defaults are raw ints (1 and 3) whose meaning is defined by the code that reads
        /// them; any int round-trips unchanged.
        /// </summary>
        private int _VisionChatPref = 1;

        [XmlElement(ElementName = "VCHATDEF")]
        public int VisionChatDefault
        {
            get { return this._VisionChatPref; }
            set { this._VisionChatPref = value; }
        }

        private int _MonitorChatPref = 3;

        [XmlElement(ElementName = "MCHATDEF")]
        public int MonitorChatDefault
        {
            get { return this._MonitorChatPref; }
            set { this._MonitorChatPref = value; }
        }

        /// <summary>
        /// Auto-property with no initializer, so it defaults to false and stays false when FSBW is
        /// absent.
        /// </summary>
        [XmlElement(ElementName = "FSBW")]
        public Boolean SuppressFilteringSupportedBrowsersWarning
        { get; set; }

        #endregion end Shared preferences
        #endregion end General Properties

        #region Presentation Properties

        /// <summary>
        /// Maintains the default current selection tool preference.
        /// </summary>
        private Boolean _SelectBoxDefaultTool = true;

        /// <summary>
        /// UI Toggle Preferences
        /// </summary>
        [XmlElement(ElementName = "SELBOXDFT")]
        public Boolean SelectionBoxDefault
        {
            get { return this._SelectBoxDefaultTool; }
            set { this._SelectBoxDefaultTool = value; }
        }

        private bool _NotesVisible = true;

        [XmlElement(ElementName = "NOTESVIS")]
        public bool NotesVisible
        {
            get { return this._NotesVisible; }
            set { this._NotesVisible = value; }
        }

        #endregion
        
        #region Drawing Preferences

        /// <summary>
        /// The empty string, 0 and (for FontStyle) -1 defaults in this region act as "not set"
        /// sentinels that the has* properties below test. Keep a default and its has* check in step
        /// when changing either.
        /// </summary>
        private String _DrawingColor = String.Empty;

        [XmlElement(ElementName = "DC")]
        public String DrawingColor
        {
            set { this._DrawingColor = value; }
            get { return this._DrawingColor; }
        }

        private int _DrawingThickness = 0;

        [XmlElement(ElementName = "DT")]
        public int DrawingThickness
        {
            set { this._DrawingThickness = value; }
            get { return this._DrawingThickness; }
        }

        private String _HighlighterColor = String.Empty;

        [XmlElement(ElementName = "HC")]
        public String HighlighterColor
        {
            set { this._HighlighterColor = value; }
            get { return this._HighlighterColor; }
        }

        private int _HighlighterThickness = 0;

        [XmlElement(ElementName = "HT")]
        public int HighlighterThickness
        {
            set { this._HighlighterThickness = value; }
            get { return this._HighlighterThickness; }
        }

        private int _TableRows = 0;

        [XmlElement(ElementName = "TR")]
        public int TableRows
        {
            set { this._TableRows = value; }
            get { return this._TableRows; }
        }

        private int _TableCols = 0;

        [XmlElement(ElementName = "TC")]
        public int TableCols
        {
            set { this._TableCols = value; }
            get { return this._TableCols; }
        }

        private int _FontSize = 0;

        [XmlElement(ElementName = "FS")]
        public int FontSize
        {
            set { this._FontSize = value; }
            get { return this._FontSize; }
        }

        private String _FontFamily = String.Empty;

        [XmlElement(ElementName = "FF")]
        public String FontFamily
        {
            set { this._FontFamily = value; }
            get { return this._FontFamily; }
        }

        /// <summary>
        /// -1 rather than 0 is the unset sentinel here, so a stored style of 0 still counts as a
        /// real choice.
        /// </summary>
        private int _FontStyle = -1;

        [XmlElement(ElementName = "FSTYLE")]
        public int FontStyle
        {
            set { this._FontStyle = value; }
            get { return this._FontStyle; }
        }

        private Boolean _UsePressureSensitiveInk = true;

        /// <summary>
        /// Root pressure senstivity preference.
        /// </summary>
        [XmlElement(ElementName = "SENSINK")]
        public Boolean UsePressureSensitiveInk
        {
            get { return _UsePressureSensitiveInk; }
            set { _UsePressureSensitiveInk = value; }
        }

        /// <summary>
        /// Smooth Ink Preferences
        /// </summary>
        private Boolean _UseSmoothInk = false;

        /// <summary>
        /// Gets and sets the preference for using smooth ink.
        /// </summary>
        [XmlElement(ElementName = "SMOOTHINK")]
        public Boolean UseSmoothInk
        {
            set { this._UseSmoothInk = value; }
            get { return this._UseSmoothInk; }
        }

        /// <summary>
        /// Spell Check Preferences
        /// </summary>
        private Boolean _CheckSpelling = true;

        /// <summary>
        /// Gets and sets the preference for spell checking.
        /// </summary>
        [XmlElement(ElementName = "SPELLCHK")]
        public Boolean CheckSpelling
        {
            set { this._CheckSpelling = value; }
            get { return this._CheckSpelling; }
        }

        private Boolean _PreviewPanel = false;

        [XmlElement(ElementName = "PREVPANEL")]
        public Boolean PreviewPanel
        {
            set { this._PreviewPanel = value; }
            get { return this._PreviewPanel; }
        }

        private Boolean _FilmStripVisible = false;

        [XmlElement(ElementName = "FILMSTRIP")]
        public Boolean FilmStripVisible
        {
            set { this._FilmStripVisible = value; }
            get { return this._FilmStripVisible; }
        }

        /// <summary>
        /// Single point of access for hiding or showing
        /// User Status panel
        /// </summary>
        private Boolean _UserStatusVisible = false;

        /// <summary>
        /// Flag for Hide User Status
        /// </summary>
        [XmlElement(ElementName = "STATUSVIS")]
        public Boolean StatusVisible
        {
            set { this._UserStatusVisible = value; }
            get { return this._UserStatusVisible; }
        }

        private Boolean _ChatVisible = false;
        
        [XmlElement(ElementName = "CHATVIS")]
        public Boolean ChatVisible
        {
            set { this._ChatVisible = value; }
            get { return this._ChatVisible; }
        }

        private Boolean _MonitorToolsVisible = true;

        [XmlElement(ElementName = "MONTOOLVIS")]
        public Boolean MonitorToolVisible
        {
            set { this._MonitorToolsVisible = value; }
            get { return this._MonitorToolsVisible; }
        }

        private Boolean _SessionToolsVisible = true;

        [XmlElement(ElementName = "SESSTOOLVIS")]
        public Boolean SessionToolVisible
        {
            set { this._SessionToolsVisible = value; }
            get { return this._SessionToolsVisible; }
        }

        private Boolean _UseMediaInSession = false;

        [XmlElement(ElementName = "USEMEDIA")]
        public Boolean UseMediaInSession
        {
            set { this._UseMediaInSession = value; }
            get { return this._UseMediaInSession; }
        }

        private Boolean _UseAudioCaptureInSession = false;

        [XmlElement(ElementName = "USERECORD")]
        public Boolean UseAudioCaptureInSession
        {
            set { this._UseAudioCaptureInSession = value; }
            get { return this._UseAudioCaptureInSession; }
        }

        private String _DefaultInputDevice = Resources.DefaultAudioDevice;

        [XmlElement(ElementName = "DEFAULTINPUT")]
        public String DefaultInputDevice
        {
            set { this._DefaultInputDevice = value; }
            get { return this._DefaultInputDevice; }
        }

        private Boolean _VisionSessionMonitorWks = false;

        [XmlElement(ElementName = "VISIONMON")]
        public Boolean VisionSessionMonitorWks
        {
            set { this._VisionSessionMonitorWks = value; }
            get { return this._VisionSessionMonitorWks; }
        }

        private Boolean _StatusUseLetters = false;

        [XmlElement(ElementName = "SLETTERS")]
        public Boolean StatusUseLetters
        {
            set { this._StatusUseLetters = value; }
            get { return this._StatusUseLetters; }
        }

        private Boolean _StatusUseName = false;

        [XmlElement(ElementName = "SNAMES")]
        public Boolean StatusUseNames
        {
            set { this._StatusUseName = value; }
            get { return this._StatusUseName; }
        }

        private Boolean _StatusAlertUser = false;

        [XmlElement(ElementName = "SALERT")]
        public Boolean StatusAlertUser
        {
            set { this._StatusAlertUser = value; }
            get { return this._StatusAlertUser; }
        }

        /// <summary>
        /// Excluded from XML, so it is always false on a freshly loaded instance and exists only at
        /// run time.
        /// </summary>
        private Boolean _IsNewPref = false;

        [XmlIgnore()]
        public Boolean IsNewPref
        {
            set { this._IsNewPref = value; }
            get { return this._IsNewPref; }
        }

        /// <summary>
        /// Stored as a raw int with no validation on set or load.
        /// </summary>
        private int _ControlsDockSide = 4;//right based on Dock.Right foundation setting

        private int _ControlBottomDockHeight = UserPreferences.DefaultNordeDorControlsSize;

        private int _ControlLeftRightDockWidth = UserPreferences.DefaultNordeDorControlsSize;
        
        #region Misc properties
        public Boolean hasTableCols
        {
            get
            {
                Boolean ret = false;

                // Zero means unset. Any non-zero value, including a negative one, counts as set.
                if (this._TableCols != 0)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasTableRows
        {
            get
            {
                Boolean ret = false;

                if (this._TableRows != 0)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasDrawingColor
        {
            get
            {
                Boolean ret = false;

                // Compares against String.Empty only. A null colour, which a loaded XML can
                // produce, therefore reports true.
                if (this._DrawingColor != String.Empty)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasDrawingThickness
        {
            get
            {
                Boolean ret = false;

                if (this._DrawingThickness != 0)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasHighlighterColor
        {
            get
            {
                Boolean ret = false;

                if (this._HighlighterColor != String.Empty)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasHighlighterThickness
        {
            get
            {
                Boolean ret = false;

                if (this._HighlighterThickness != 0)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasFontSize
        {
            get
            {
                Boolean ret = false;

                if (this._FontSize != 0)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasFontFamily
        {
            get
            {
                Boolean ret = false;

                if (this._FontFamily != String.Empty)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasFontStyle
        {
            get
            {
                Boolean ret = false;

                // Example: FontStyle 0 gives true and only -1 gives false, unlike the size and
                // thickness checks, which treat 0 as unset.
                if (this._FontStyle != -1)
                {
                    ret = true;
                }

                return ret;
            }
        }

        public Boolean hasPreviewPanel
        {
            get
            {
                // Mirrors the PreviewPanel flag directly rather than testing a sentinel.
                return this._PreviewPanel;
            }
        }

        /// <summary>
        /// Default is LinedPaper.  This will contain a relative path
        /// value for private notes backgrounds.  Relative path has to be valid for
        /// network environments.
        /// </summary>
        private string _PrivateNotesBackground = Resources.LinedPaper;

        /// <summary>
        /// Gets/Sets relative path to private notes background.
        /// </summary>
        [XmlElement(ElementName = "PNBCKGRND")]
        public string PrivateNotesBackground
        {
            set { _PrivateNotesBackground = value; }
            get { return _PrivateNotesBackground; }
        }//End Property        
        #endregion

        /// <summary>
        /// Contains preferences having to do with the status panel in RV.
        /// </summary>
        private Boolean _StatusShowStatus = true;
        private Boolean _StatusShowID = true;
        private Boolean _StatusShowPanels = true;
        private Boolean _StatusShowControl = true;
        /// <summary>
        /// Default of 10; no lower or upper bound is enforced on set or load.
        /// </summary>
        private int _StatusCountLimit = 10;

        /// <summary>
        /// Contains 5 integer values that are numbers.
        /// </summary>
        private List<int> _SpeedNumbers = new List<int>();

        /// <summary>
        /// List of strings containing the RGB space separated hex colors assciated to each id number.
        /// </summary>
        private List<String> _SpeedColors = new List<String>();
        
        /// <summary>
        /// Gets/Sets the List of int values defining 5 custom identities.
        /// </summary>
        [XmlArray(ElementName = "SPEEDCOLOR")]
        public List<int> SpeedNumbers
        {
            get { return this._SpeedNumbers; }
            set { this._SpeedNumbers = value; }
        }

        /// <summary>
        /// Gets/Sets the Speed colors.
        /// </summary>
        [XmlArray(ElementName = "STOREDCOLOR")]
        public List<String> SpeedColors
        {
            get { return this._SpeedColors; }
            set { this._SpeedColors = value; }
        }

        [XmlElement(ElementName = "SID")]
        public Boolean StatusShowID
        {
            set { this._StatusShowID = value; }
            get { return this._StatusShowID; }
        }

        [XmlElement(ElementName = "SCONTROL")]
        public Boolean StatusShowControl
        {
            set { this._StatusShowControl = value; }
            get { return this._StatusShowControl; }
        }

        [XmlElement(ElementName = "SSTATUS")]
        public Boolean StatusShowStatus
        {
            set { this._StatusShowStatus = value; }
            get { return this._StatusShowStatus; }
        }

        [XmlElement(ElementName = "SPANELS")]
        public Boolean StatusShowPanels
        {
            set { this._StatusShowPanels = value; }
            get { return this._StatusShowPanels; }
        }

        [XmlElement(ElementName = "SCNTLMT")]
        public int StatusCountLimit
        {
            set { this._StatusCountLimit = value; }
            get { return this._StatusCountLimit; }
        }

        #endregion Presentation Properties

        #endregion Publics

        #region Privates

        #region Serialization

        /// <summary>
        /// Serializes this instance to the writer and closes it.
        /// </summary>
        /// <param name="writer">The target writer.</param>
        private void Serialize(System.Xml.XmlWriter writer)
        {
            XmlSerializer serializer = null;
            XmlSerializerNamespaces ns = null;

            try
            {
                ns = new XmlSerializerNamespaces();
                // Mapping the empty prefix to the empty namespace stops the serializer from adding
                // xsi and xsd namespace declarations to the PREF root.
                ns.Add(String.Empty, String.Empty);

                // Uses the runtime type, so a derived class would be serialized with its own
                // members.
                serializer = new XmlSerializer(this.GetType());
                serializer.Serialize(writer, this, ns);
            }
            catch (Exception ex)
            {
                // The exception is passed on, so the caller logs it and returns null rather than
                // any partial XML.
                string Err = ex.Message;
                throw;
            }
            finally
            {
                // The writer is closed here, which is what flushes the output to the caller's
                // StringBuilder.
                writer.Close();
            }
        }

        /// <summary>
        /// Deserializes the preferences from the reader and closes it.
        /// </summary>
        /// <param name="reader">The source reader.</param>
        /// <returns>The loaded preferences, or null on failure.</returns>
        private static UserPreferences Load(XmlReader reader)
        {
            XmlSerializer serializer = null;
            UserPreferences obj = null;

            try
            {
                serializer = new XmlSerializer(typeof(UserPreferences));
                // Must be attached before Deserialize; see the empty handlers above.
                serializer.UnknownAttribute += new XmlAttributeEventHandler(ser_UnknownAttribute);
                serializer.UnknownElement += new XmlElementEventHandler(ser_UnknownElement);

                obj = (UserPreferences)serializer.Deserialize(reader);
            }
            catch (Exception ex)
            {
                // Logged in full and swallowed; obj stays null so the public Load returns null.
                Log.WriteError(ex.ToString());
            }
            finally
            {
                // Closes the caller's reader in all cases, so the reader cannot be reused after
                // this call.
                reader.Close();  
            }
            return obj;
        }

        #endregion end Serialization
        #endregion Privates
    }
}

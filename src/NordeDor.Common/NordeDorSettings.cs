using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// Communication and logging settings shared by every NordeDor program on this machine. They
    /// are kept as XML in the settings file (CommonApplicationData\NordeDor\dexter.dat), the file
    /// Log watches for changes to the logging flag.
    /// </summary>
    [XmlRoot("DEXTER")]
    public class NordeDorSettings
    {
        /// <summary>
        /// Values of ProxySetting: 0 uses no proxy, AUTO detects the system proxy and
        /// NORDEDOR_PROXY uses the address typed into ProxyAddress.
        /// </summary>
        public static class PROXY_CONFIG
        {
            public const int AUTO = 1;
            public const int NORDEDOR_PROXY = 2;
        }

        /// <summary>
        /// Full name of the settings file. Every Load and Save uses it.
        /// </summary>
        public static string FileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "NordeDor"), "dexter.dat");

        string _Server = "";
        string _ShortName = "";
        string _ProxyAddress = "";
        int _Port = 80;
        bool _SSL;
        int _ProxySetting;

        public NordeDorSettings()
        {
            LoggingDefault = 0;
            LoggingOverride = -1;
            EncryptLog = true;
            LogRetentionDays = 30;
            AudioCacheSize = 100;
            Message = "";
            LogServiceUrl = "https://diagnostics.example/dylogservice/NordeDorLogger.asmx";
            AppCatalogUrl = "https://desktopupdate.example/v1/";
        }

        #region Load, LoadJustLog, Save
        /// <summary>
        /// Reads the settings file. The result is never null: when the file is missing or
        /// unreadable the defaults come back with RetCode set to the error.
        /// </summary>
        public static NordeDorSettings Load()
        {
            NordeDorSettings settings = LoadJustLog();
            if (settings.RetCode != 0)
                Log.WriteFormatted("NordeDorSettings", "settings file not read (" + settings.RetCode.ToString() + "): " + FileName);
            return settings;
        }

        /// <summary>
        /// Same as Load but writes nothing to the Log, so Log itself can call it while it starts.
        /// </summary>
        public static NordeDorSettings LoadJustLog()
        {
            if (!File.Exists(FileName))
                return new NordeDorSettings { RetCode = Errors.DK_ERR_FILE_NOT_FOUND };
            try
            {
                using (FileStream fs = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                using (XmlTextReader reader = new XmlTextReader(fs) { XmlResolver = null })
                {
                    NordeDorSettings settings = (NordeDorSettings)new XmlSerializer(typeof(NordeDorSettings)).Deserialize(reader);
                    settings.RetCode = 0;
                    return settings;
                }
            }
            catch (Exception)
            {
                return new NordeDorSettings { RetCode = Errors.ERR_XML_READ };
            }
        }

        /// <summary>
        /// Writes every value to the settings file. Returns false (with the reason in Message)
        /// when the file cannot be written.
        /// </summary>
        public bool Save()
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(FileName));
                using (StreamWriter sw = new StreamWriter(FileName, false))
                {
                    new XmlSerializer(typeof(NordeDorSettings)).Serialize(sw, this);
                }
                Message = "";
                RetCode = 0;
                return true;
            }
            catch (Exception ex)
            {
                Message = ex.Message;
                Log.WriteException(ex);
                return false;
            }
        }
        #endregion

        #region Communication: Server, ShortName, Port, SSL, ProxySetting, ProxyAddress
        [XmlAttribute("SERVER")]
        public string Server
        {
            get { return _Server; }
            set { _Server = Clean(value); }
        }

        [XmlAttribute("SHORTNAME")]
        public string ShortName
        {
            get { return _ShortName; }
            set { _ShortName = Clean(value); }
        }

        /// <summary>
        /// Zero is never kept: it becomes 443 or 80 according to SSL, as in ClientCom.
        /// </summary>
        [XmlAttribute("PORT")]
        public int Port
        {
            get { return _Port; }
            set { _Port = (value == 0) ? (_SSL ? 443 : 80) : value; }
        }

        [XmlAttribute("SSL")]
        public bool SSL
        {
            get { return _SSL; }
            set { _SSL = value; }
        }

        /// <summary>
        /// 0 none, PROXY_CONFIG.AUTO or PROXY_CONFIG.NORDEDOR_PROXY. Any value other than
        /// NORDEDOR_PROXY clears the address, so set ProxyAddress after ProxySetting.
        /// </summary>
        [XmlAttribute("PROXY")]
        public int ProxySetting
        {
            get { return _ProxySetting; }
            set
            {
                _ProxySetting = value;
                if (_ProxySetting != PROXY_CONFIG.NORDEDOR_PROXY)
                    _ProxyAddress = "";
            }
        }

        [XmlAttribute("PROXYADDRESS")]
        public string ProxyAddress
        {
            get { return _ProxyAddress; }
            set { _ProxyAddress = Clean(value); }
        }

        static string Clean(string value)
        {
            string s = (value == null) ? "" : value.Trim();
            return (s == "null") ? string.Empty : s;
        }
        #endregion

        #region Logging: Logging, LoggingDefault, LoggingOverride, LoggingOverrideByUser, EncryptLog, LogRetentionDays
        /// <summary>
        /// Whether logging is on: an override (LoggingOverride other than -1) decides, otherwise
        /// the default the server sent (LoggingDefault); nonzero means on.
        /// </summary>
        [XmlIgnore]
        public bool Logging
        {
            get { return (LoggingOverride != -1) ? (LoggingOverride != 0) : (LoggingDefault != 0); }
        }

        /// <summary>
        /// The logging value the server sends at sign-on.
        /// </summary>
        [XmlAttribute("LOGDEFAULT")]
        public int LoggingDefault { get; set; }

        /// <summary>
        /// -1 when there is no override.
        /// </summary>
        [XmlAttribute("LOGOVERRIDE")]
        public int LoggingOverride { get; set; }

        [XmlAttribute("LOGOVERRIDEUSER")]
        public bool LoggingOverrideByUser { get; set; }

        [XmlAttribute("ENCRYPTLOG")]
        public bool EncryptLog { get; set; }

        [XmlAttribute("LOGDAYS")]
        public int LogRetentionDays { get; set; }
        #endregion

        #region Service addresses: LogServiceUrl (diagnostics SOAP log service), AppCatalogUrl (cloud app catalogue), UpdateLocation (updates)
        [XmlAttribute("LOGSERVICE")]
        public string LogServiceUrl { get; set; }

        [XmlAttribute("APPCATALOG")]
        public string AppCatalogUrl { get; set; }

        /// <summary>
        /// Where the monitor service's updater looks for updates; empty keeps the updater's own address.
        /// </summary>
        [XmlAttribute("UPDATELOCATION")]
        public string UpdateLocation { get; set; }
        #endregion

        #region Other values: AudioCacheSize, CommLocked, CommTampered
        [XmlAttribute("AUDIOCACHE")]
        public int AudioCacheSize { get; set; }

        /// <summary>
        /// The communication values as locked by an administrator; empty when they are not locked.
        /// </summary>
        [XmlAttribute("COMMLOCK")]
        public string CommLock { get; set; }

        /// <summary>
        /// True when the administrator locked the communication settings.
        /// </summary>
        public static bool CommLocked
        {
            get { return !string.IsNullOrEmpty(Load().CommLock); }
        }

        /// <summary>
        /// True when the settings are locked but the communication values no longer match the
        /// ones that were locked.
        /// </summary>
        public static bool CommTampered
        {
            get
            {
                NordeDorSettings settings = Load();
                return !string.IsNullOrEmpty(settings.CommLock) && settings.CommLock != settings.CommHash();
            }
        }

        /// <summary>
        /// The value CommLock holds for the current communication values.
        /// </summary>
        public string CommHash()
        {
            return NordeDorCrypto.GetSHA2(Server + "|" + ShortName + "|" + Port.ToString() + "|" + SSL.ToString() + "|" + ProxySetting.ToString() + "|" + ProxyAddress);
        }
        #endregion

        #region Derived values: Version, ConnectionString, MyNordeDorConnection, RetCode, Message, Valid
        [XmlIgnore]
        public string Version
        {
            get { return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(); }
        }

        /// <summary>
        /// http[s]://Server[:Port]/dysrv40/dysrv40.aspx, the port only when it is not the
        /// default one for the scheme.
        /// </summary>
        [XmlIgnore]
        public string ConnectionString
        {
            get { return BaseAddress() + "/dysrv40/dysrv40.aspx"; }
        }

        [XmlIgnore]
        public string MyNordeDorConnection
        {
            get { return BaseAddress() + "/MyNordeDor/"; }
        }

        string BaseAddress()
        {
            string strConnect = (SSL ? "https" : "http") + "://" + Server;
            if ((SSL && Port != 443) || (!SSL && Port != 80))
                strConnect += ":" + Port.ToString();
            return strConnect;
        }

        /// <summary>
        /// 0 when the values were read from the settings file, otherwise the error that stopped it.
        /// </summary>
        [XmlIgnore]
        public int RetCode { get; set; }

        /// <summary>
        /// The reason the last Valid or Save failed, empty otherwise.
        /// </summary>
        [XmlIgnore]
        public string Message { get; private set; }

        public bool Valid()
        {
            if (Server == "")
                Message = "No Server Name or IP Address";
            else if (Port <= 0 || Port > 65535)
                Message = "Port must be a number between 1 and 65535";
            else if ((ProxySetting == PROXY_CONFIG.NORDEDOR_PROXY) && (ProxyAddress.Length < 4))
                Message = "You must enter a valid URL for your proxy server.";
            else
                Message = "";
            return Message == "";
        }
        #endregion
    }
}

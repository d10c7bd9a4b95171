using System;
using System.IO;
using System.Text;
using System.Diagnostics;
using System.Collections.Generic;
using System.Timers;
using System.Net;

namespace NordeDor.Common
{
    /// <summary>
    /// All state is static, so every instance shares one log file, writer, watcher and timer.
    /// WriteRaw creates the first instance itself when none exists.
    /// </summary>
    public class Log : IDisposable
    {
        /// <summary>
        /// Holds the text of the most recent exception caught here. It is never cleared, so it can
        /// be older than the current logging state.
        /// </summary>
        public static string Message { get { return m_strMessage; } }
        static FileStream m_fs = null;
        static BinaryWriter m_BinaryWriter = null;
        static FileSystemWatcher m_fsWatcher = null;
        static NordeDorSettings m_Settings;
        static System.Timers.Timer tmrDateChange = null;
        static DateTime m_dtCreationTime = System.DateTime.Now;
        static Object lckObj = new System.Object();
        static string m_LogDirectory = null;
        static string m_strMessage = "";
        private static bool Logging { get { return m_Logging; } set { m_Logging = value; } }
        public static bool getLoggingState { get { return m_Logging; } }
        static bool m_Logging = false;
        static bool m_encryption = true;
        static Log m_instance = null;
        static LogType m_logType = LogType.NONE;
        public static LogType MyLogType { get { return m_logType; } set { m_logType = value; } }
        public static string LogsDirectory { get { return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\NordeDor\\data"; } }
        public static string AppLifeUpdaterDirectory { get { return Environment.GetFolderPath(Environment.SpecialFolder.System) + "\\config\\systemprofile\\AppData\\Local\\Kjs.AppLife.Update"; } }
        public static bool AppLifeUpdaterDirectoryExists { get { return Directory.Exists(AppLifeUpdaterDirectory); } }

        public Log(LogType logtype)
        {
            m_instance = this;
            disposed = false;
            StartUpCode(logtype);
        }

        /// <summary>
        /// Encryption is decided once per process, here. If the settings fail to load (RetCode not
        /// 0), encryption stays on. The watcher updates only the logging flag, never this value.
        /// </summary>
        static Log()
        {
            m_Settings = NordeDorSettings.LoadJustLog();
            if (m_Settings.RetCode == 0)
            {
                m_encryption = m_Settings.EncryptLog;
            }
            else m_encryption = true;
        }

        private static void StartUpCode(LogType logtype)
        {
            m_logType = logtype;
            try
            {
                // Logging is on only if both the directory and the file were created. Any failure
                // leaves it off until the watcher turns it back on.
                m_Logging = CreateLogDirectory();
                if (m_Logging)
                {
                    m_Logging = CreateLogFile();
                }
                // A change to dexter.dat re-reads the logging flag without a restart. The watcher
                // needs the NordeDor folder, so it comes after CreateLogDirectory has made it.
                m_fsWatcher = new System.IO.FileSystemWatcher(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\NordeDor\\", "dexter.dat");
                m_fsWatcher.Changed += new FileSystemEventHandler(m_fsWatcher_Changed);
                m_fsWatcher.EnableRaisingEvents = true;
                // Only these four types get a rollover timer. Other types keep writing to the file
                // opened at startup, whatever the date.
                if ((m_logType == LogType.DYKNOWMON) || (m_logType == LogType.DYKNOWRS) || (m_logType == LogType.DYKNOWMI) || (m_logType == LogType.DYKNOWMODERN))
                {
                    if (tmrDateChange == null)
                    {
                        // 1000 * 60 * 30 = 1,800,000 ms, a check every 30 minutes. A new day's
                        // file therefore starts up to 30 minutes after midnight.
                        tmrDateChange = new System.Timers.Timer(1000 * 60 * 30);
                        tmrDateChange.Elapsed += new ElapsedEventHandler(tmrDateChange_Elapsed);
                        tmrDateChange.Enabled = true;
                        tmrDateChange.Start();
                    }
                }
            }
            catch (System.Exception ex)
            {
                m_strMessage = ex.Message;
                m_Logging = false;
            }
        }

        /// <summary>
        /// Starts at DateTime.MinValue, so the first change event is always handled.
        /// </summary>
        static DateTime lastUpdate = new DateTime();
        static void m_fsWatcher_Changed(object sender, FileSystemEventArgs e)
        {
            if (e.ChangeType == WatcherChangeTypes.Changed)
            {
                FileInfo fi = new FileInfo(e.FullPath);
                // One save can raise several Changed events. The settings are re-read only when
                // the file was written after the last event handled.
                if (fi.LastWriteTime.CompareTo(lastUpdate) > 0)
                {
                    lastUpdate = DateTime.Now;
                    m_Logging = UpdateLoggingState();
                }
            }
        }

        static private bool CreateLogDirectory()
        {
            bool Success = true;
            try
            {
                String strPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                if (strPath == null)
                    return false;
                strPath += "\\NordeDor";
                if (!Directory.Exists(strPath))
                {
                    Directory.CreateDirectory(strPath);
                }
                // Client-side types log to data\00 and the monitoring types to data\01. Any other
                // type, including NONE and DYKNOWSRV, gets no directory, so logging stays off.
                switch (m_logType)
                {
                    case LogType.DYKNOWCLIENT:
                    case LogType.NBWRITER:
                    case LogType.POWERPOINT:
                        m_LogDirectory = strPath + "\\data\\00";
                        if (!Directory.Exists(m_LogDirectory))
                        {
                            Directory.CreateDirectory(m_LogDirectory);
                        }
                        break;
                    case LogType.DYKNOWMON:
                    case LogType.DYKNOWRS:
                    case LogType.DYKNOWMI:
                    case LogType.DYKNOWMODERN:
                        m_LogDirectory = strPath + "\\data\\01";
                        if (!Directory.Exists(m_LogDirectory))
                        {
                            Directory.CreateDirectory(m_LogDirectory);
                        }
                        break;
                    default: Success = false; break;
                }
            }
            catch (System.Exception ex)
            {
                m_strMessage = ex.Message;
                Success = false;
                return Success;
            }
            return Success;
        }


        /// <summary>
        /// Create Log file in the log directory
        /// </summary>
        private static bool CreateLogFile()
        {
            bool Success = true;
            String strPath = string.Empty;
            if (!string.IsNullOrEmpty(m_LogDirectory))
            {
                strPath = m_LogDirectory;
            }
            else return false;

            string prefix = string.Empty;
            switch(m_logType)
            {
                case LogType.NBWRITER: prefix = "NW";break;
                case LogType.DYKNOWCLIENT: prefix = "DC"; break;
                case LogType.DYKNOWRS: prefix = "DR"; break;
                case LogType.DYKNOWMON: prefix = "DM"; break;
                case LogType.POWERPOINT: prefix = "PP"; break;
                case LogType.DYKNOWMI: prefix = "DI"; break;
                case LogType.DYKNOWMODERN: prefix = "D8"; break;
                case LogType.DYKNOWSRV: prefix = "SRV"; break;
            }
            if(!strPath.EndsWith("\\"))
                strPath += "\\";

            if (m_encryption)
            {
                // The name is the type prefix plus a local timestamp, as in DMyyyyMMdd_HHmmss.dat.
                // Encrypted logs end in .dat and plain ones in .log, and getFilesByDate collects
                // both.
                strPath = strPath + prefix + System.DateTime.Now.ToString("yyyyMMdd_HHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo) + ".dat";
            }
            else
            {
                strPath = strPath + prefix + System.DateTime.Now.ToString("yyyyMMdd_HHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo) + ".log";
            }
            try
            {
                // The name has one-second resolution, so two opens within the same second share a
                // file. OpenOrCreate reopens it and WriteRaw seeks to the end, so it is appended
                // rather than overwritten. ReadWrite sharing lets other processes read the file
                // while it is open.
                m_fs = new FileStream(strPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite);
                m_BinaryWriter = new BinaryWriter(m_fs);
            }
            catch (System.Exception ex)
            {
                m_strMessage = ex.Message;
                Success = false;
                return Success;
            }
            return Success;
        }

        static bool UpdateLoggingState()
        {
            bool log = true;
            // With no open file there is nothing to write to, so logging is reported off whatever
            // the settings say.
            if (m_BinaryWriter == null)
                return false;
            try
            {
                NordeDorSettings settings = NordeDorSettings.LoadJustLog();
                // If the settings cannot be loaded, logging stays on. Only an exception turns it
                // off.
                if (settings.RetCode == 0)
                    log = settings.Logging;
            }
            catch (System.Exception ex)
            {
                m_strMessage = ex.Message;
                return false;
            }
            return log;
        }

        static void tmrDateChange_Elapsed(object sender, ElapsedEventArgs e)
        {
            DateTime dt = DateTime.Now;
            // m_dtCreationTime keeps its time of day, so today's midnight compares greater only
            // once the creation day has passed. Example: a file created at 09:00 today does not
            // roll at 09:30 today, but does at the first tick after midnight.
            int compareResult = dt.Date.CompareTo(m_dtCreationTime);
            if (compareResult > 0)
            {
                Boolean OK = false;
                try
                {
                    // If the lock is not free within 30 seconds, this tick is skipped and the
                    // rollover is retried 30 minutes later.
                    OK = System.Threading.Monitor.TryEnter(lckObj, 30000);
                    if (OK)
                    {
                        try
                        {
                            if (m_BinaryWriter != null)
                            {
                                m_BinaryWriter.Close();
                                m_BinaryWriter = null;
                            }
                            if (m_fs != null)
                            {
                                m_fs.Dispose();
                                m_fs = null;
                            }
                            m_dtCreationTime = DateTime.Now;
                            // The return value is ignored. If the file cannot be created,
                            // m_BinaryWriter stays null and WriteRaw skips writing while m_Logging
                            // is unchanged.
                            CreateLogFile();
                        }
                        catch { }
                        finally
                        {
                            System.Threading.Monitor.Exit(lckObj);
                        }
                        // The header goes to the top of each new daily file. It runs after the
                        // lock is released because each WriteFormatted call takes the lock itself.
                        try
                        {
                            // m_Settings is the snapshot loaded by the static constructor, so
                            // these lines show the settings from class load, not later edits.
                            if (m_Logging && m_Settings != null)
                            {
                                WriteFormatted("Server:       ", m_Settings.Server);
                                WriteFormatted("Shortname:    ", m_Settings.ShortName);
                                WriteFormatted("Port:         ", m_Settings.Port.ToString());
                                WriteFormatted("SSL:          ", m_Settings.SSL.ToString());
                                WriteFormatted("Logging:      ", m_Settings.Logging.ToString());
                                WriteFormatted("ProxySetting: ", ProxySettings.Display(m_Settings.ProxySetting));
                                // Proxy diagnostics are written only when ProxySetting is 2. An
                                // invalid address or connection string throws, and the catch below
                                // silently ends the header.
                                if (m_Settings.ProxySetting == 2)
                                {
                                    WebProxy webProxy = new WebProxy(m_Settings.ProxyAddress);
                                    webProxy.Credentials = CredentialCache.DefaultCredentials;
                                    WriteFormatted("ProxyAddress: ", webProxy.Address.AbsoluteUri.ToString());

                                    HttpWebRequest webreq = (HttpWebRequest)WebRequest.Create(m_Settings.ConnectionString);
                                    webreq.Proxy = webProxy;

                                    if (webreq.Proxy == null)
                                    {
                                        WriteFormatted("DEBUG PROXY SERVER", "null");
                                    }
                                    else
                                    {
                                        WriteFormatted("DEBUG PROXY SERVER", "null");
                                        WriteFormatted("DEBUG PROXY TOSTRING", webreq.Proxy.ToString());
                                        WriteFormatted("DEBUG PROXY BYPASS", webreq.Proxy.IsBypassed(new Uri(m_Settings.ConnectionString)).ToString());
                                        WriteFormatted("DEBUG PROXY SERVER PATH", webreq.Proxy.GetProxy(new Uri(m_Settings.ConnectionString)).AbsoluteUri.ToString());
                                        WriteFormatted("DEBUG PROXY TYPE", webreq.Proxy.GetType().ToString());

                                        if (webreq.Proxy.Credentials == null)
                                        {
                                            WriteFormatted("DEBUG CREDENTIALS", "null");
                                        }
                                        else
                                        {
                                            WriteFormatted("DEBUG CREDENTIALS", webreq.Proxy.Credentials.ToString());
                                        }
                                    }
                                }
                            }
                        }
                        catch { }
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// Both date limits are inclusive and compare only the calendar date of the last write.
        /// Filter logs are added regardless of date, then updater logs, then component logs. Only
        /// the subfolders of LogsDirectory are scanned, not files directly inside it.
        /// GetDirectories throws if LogsDirectory does not exist.
        /// </summary>
        public static List<String> getFilesByDate(DateTime start, DateTime end)
        {
            List<String> fileInfos = new List<string>();
            AddFilteringLogs(fileInfos);
            AddUpdaterLogs(fileInfos, start, end);
            DirectoryInfo di = new DirectoryInfo(LogsDirectory);
            foreach (DirectoryInfo ldi in di.GetDirectories())
            {
                foreach (FileInfo fi in ldi.GetFiles())
                {
                    if ((fi.Extension.Equals(".log")) || (fi.Extension.Equals(".dat")))
                    {
                        if (fi.LastWriteTime.Date.CompareTo(start.Date) >= 0)
                        {
                            if (fi.LastWriteTime.Date.CompareTo(end.Date) <= 0)
                            {
                                fileInfos.Add(fi.FullName);
                            }
                        }
                    }
                }
            }
            return fileInfos;
        }

        private static void AddUpdaterLogs(List<string> fis, DateTime start, DateTime end)
        {
            // Only .log files from the updater folder are collected, and only when the folder
            // exists.
            if(Log.AppLifeUpdaterDirectoryExists)
            {
                DirectoryInfo di = new DirectoryInfo(Log.AppLifeUpdaterDirectory);
                foreach (FileInfo fi in di.GetFiles())
                {
                    if (fi.Extension.Equals(".log"))
                    {
                        if (fi.LastWriteTime.Date.CompareTo(start.Date) >= 0)
                        {
                            if (fi.LastWriteTime.Date.CompareTo(end.Date) <= 0)
                            {
                                fis.Add(fi.FullName);
                            }
                        }
                    }
                }
            }
        }

        private static void AddFilteringLogs(List<String> fis)
        {
            // Both fixed names are added only if present, and with no date filter.
            String temp = Environment.GetEnvironmentVariable("WINDIR")+"\\TEMP\\";
            if (File.Exists(temp + "NetServer.log"))
            {
                fis.Add(temp + "NetServer.log");
            }
            if (File.Exists(temp + "NetServerr.log"))
            {
                fis.Add(temp + "NetServerr.log");
            }
        }

        /// <summary>
        /// Write Error messages to the Log
        /// </summary>
        public static Boolean WriteError(String strInfo)
        {
            return WriteFormatted("ERROR: ", strInfo);
        }

        public static Boolean WriteError(int nError, String strInfo)
        {
            return WriteFormatted("ERROR: " + nError.ToString(), strInfo);
        }

        public static Boolean WriteError(Exception ex)
        {
            return WriteRawException(ex);
        }

        public static Boolean WriteException(Exception ex)
        {
            return WriteRawException(ex);
        }

        public static Boolean WriteException(Exception ex, int nError)
        {
            // Exceptions pass true, so they are written even while logging is switched off,
            // provided a file is open.
            return WriteRaw(NordeDorDebugInfo.FormatInfoStringSB("ErrorCode: " + nError.ToString() + System.Environment.NewLine + "Message: " + ex.Message + System.Environment.NewLine + "Inner Exception: " + ex.InnerException + System.Environment.NewLine + "Stack Trace: " + ex.StackTrace, "EXCEPTION"), true);
        }
        private static Boolean WriteRawException(Exception ex)
        {
            return WriteRaw(NordeDorDebugInfo.FormatInfoStringSB("Message: " + ex.Message + System.Environment.NewLine + "Inner Exception: " + ex.InnerException + System.Environment.NewLine + "Stack Trace: " + ex.StackTrace, "EXCEPTION"), true);
        }
        public static Boolean WriteFormatted(String strTitle, String strInfo)
        {
            return WriteRaw(NordeDorDebugInfo.FormatInfoStringSB(strInfo, strTitle));
        }

        /// <summary>
        /// Writes specified text to the Log
        /// </summary>
        /// <param name="strInfo">The Message to be written to the Log</param>
        public static Boolean WriteRaw(String strInfo)
        {
            return WriteRaw(new StringBuilder(strInfo), false);
        }

        public static Boolean WriteRaw(StringBuilder strInfo)
        {
            return WriteRaw(strInfo, false);
        }

        /// <summary>
        /// Returns m_Logging, not whether this text was written. An exception written with logging
        /// off therefore returns false. If the lock is not taken within 30 seconds, the text is
        /// dropped.
        /// </summary>
        private static Boolean WriteRaw(StringBuilder strInfo, Boolean bLogAlways)
        {
            try
            {
                Boolean OK = System.Threading.Monitor.TryEnter(lckObj, 30000);
                if (OK)
                {
                    try
                    {
                        // The first write creates the instance. Without an explicit type, the type
                        // comes from the AppDomain name, and anything unrecognised logs as
                        // DYKNOWMON.
                        if (m_instance == null)
                        {
                            if (m_logType == LogType.NONE)
                            {
                                string strAppName = AppDomain.CurrentDomain.FriendlyName;
                                if (strAppName.Contains("Addin.vsto"))
                                {
                                    m_instance = new Log(LogType.POWERPOINT);
                                }
                                else if (strAppName.Contains("NordeDor"))
                                {
                                    m_instance = new Log(LogType.DYKNOWCLIENT);
                                }
                                else m_instance = new Log(LogType.DYKNOWMON);
                            }
                            else
                            {
                                m_instance = new Log(m_logType);
                            }
                        }
                        if (m_Logging || bLogAlways)
                        {
                            if (m_BinaryWriter != null)
                            {
                                try
                                {
                                    //Always write to the end of the file
                                    m_BinaryWriter.BaseStream.Seek(0, SeekOrigin.End);
                                    // Each record is written as raw bytes with no length prefix,
                                    // so records sit back to back in the file.
                                    if (m_encryption)
                                    {
                                        byte[] bOut = LogEncryption.Encrypt(strInfo);
                                        m_BinaryWriter.Write(bOut);
                                    }
                                    else
                                    {
                                        m_BinaryWriter.Write(Encoding.UTF8.GetBytes(strInfo.ToString()));
                                    }
                                    m_BinaryWriter.Flush();
                                }
                                catch (System.Exception ex)
                                {
                                    m_strMessage = ex.Message;
                                    // A write failure turns logging off until a change to the
                                    // settings file turns it back on.
                                    m_Logging = false;
                                }
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                        m_strMessage = ex.Message;
                        m_Logging = false;
                    }
                    finally
                    {
                        System.Threading.Monitor.Exit(lckObj);
                    }
                }
            }
            catch (System.Exception ex)
            {
                m_strMessage = ex.Message;
                m_Logging = false;
            }
            return m_Logging;
        } // End of the Write method

        private static bool disposed = false;
        /// <summary>
        /// Disposing any instance closes the shared file and timer. The next WriteRaw then finds
        /// m_instance null and opens a new file.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        // Protected implementation of Dispose pattern. 
        private void Dispose(bool disposing)
        {
            // disposed is static. The constructor resets it, so a new instance can be disposed
            // again.
            if (disposed)
                return;

            if (disposing)
            {
                // Free any other managed objects here. 
                if (m_BinaryWriter != null)
                {
                    m_BinaryWriter.Close();
                    m_BinaryWriter = null;
                }
                if (m_fs != null)
                {
                    m_fs.Dispose();
                    m_fs = null;
                }
                try
                {
                    if (tmrDateChange != null)
                    {
                        tmrDateChange.Stop();
                        tmrDateChange.Elapsed -= new System.Timers.ElapsedEventHandler(tmrDateChange_Elapsed);
                        tmrDateChange.Dispose();
                        tmrDateChange = null;
                    }
                }
                catch { }
                m_instance = null;
            }
            disposed = true;
        }
    } // End of the class
}

using System;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;

namespace NordeDor.ElviLio
{
    /// <summary>
    /// Keeps the monitor service's MonitorStateSnapshot up to date as MCRClass works and writes it
    /// to monitorstate.xml in the NordeDor program data folder after every change, so the
    /// diagnostics report of another process can read it with GenerateReport.
    /// </summary>
    public static class MonitorStateSnapshotHandler
    {
        private static readonly object Sync = new object();
        private static MonitorStateSnapshot m_Snapshot = new MonitorStateSnapshot();

        public static string SnapshotFile
        {
            get { return Path.Combine(new NordeDorPathProvider()._ProgramDataFolder(), "monitorstate.xml"); }
        }

        public static MonitorStateSnapshot Snapshot
        {
            get { return m_Snapshot; }
        }

        public static void CreateSnaphsot()
        {
            Update(s => { m_Snapshot = new MonitorStateSnapshot(); });
        }

        public static void ServiceStarted(DateTime when)
        {
            Update(s => s.ServiceStart = when);
        }

        public static void SetServer(NordeDorSettings settings)
        {
            Update(s =>
            {
                s.CommunicationSettings.Server = settings.Server;
                s.CommunicationSettings.ShortName = settings.ShortName;
                s.CommunicationSettings.Port = settings.Port;
                s.CommunicationSettings.Proxy = settings.ProxySetting != 0;
                s.CommunicationSettings.ProxyAddress = settings.ProxyAddress;
                s.CommunicationString = settings.ConnectionString;
            });
        }

        public static void SetServerVersion(string version)
        {
            Update(s => s.ServerVersion = version);
        }

        public static void FindSetWksCalled(DateTime when)
        {
            Update(s => { s.FindSetWksCalled = when; s.ConnectedToServer = true; });
        }

        public static void SetUser(string userID, string ipAddress)
        {
            Update(s => { s.UserID = userID; s.IPAddress = ipAddress; });
        }

        /// <summary>
        /// The server's answer to the find loop: which MCR (class, moderator) wants this
        /// workstation, or why it may not join (1 is the vision session restriction).
        /// </summary>
        public static void MCRControl(string userID, string ipAddress, int monitorType, Guid mcrID, string moderator, string className, string fullName, int noJoinReason)
        {
            Update(s =>
            {
                s.UserID = userID;
                s.IPAddress = ipAddress;
                s.MonitorType = monitorType;
                s.McrID = mcrID;
                s.McrModerator = moderator;
                s.McrClassName = className;
                s.FullName = fullName;
                s.NoJoinReason = noJoinReason;
                s.VisionRestriction = noJoinReason == 1;
            });
        }

        public static void MCRAttach(string userID, string wksName, string description, int attnFlags, string appsName, string urlBName, string fullName)
        {
            Update(s =>
            {
                s.UserID = userID;
                s.FullName = fullName;
                s.WorkstationName = wksName;
                s.Duplicate1to1 = description != null && description.Contains("1 to 1");
                s.IsMonitored = true;
                s.McrJoined = DateTime.Now;
                s.CurrentState.WksName = wksName;
                s.CurrentState.FName = fullName;
                s.CurrentState.Description = description;
                s.CurrentState.AttnFlags = attnFlags;
                s.CurrentState.AppsName = appsName;
                s.CurrentState.UrlBName = urlBName;
                s.CurrentState.LastUpdate = DateTime.Now;
            });
        }

        public static void MCRGetState(MonitorEventWksState state)
        {
            Update(s =>
            {
                MonitorStateCurrentState c = s.CurrentState;
                c.AttnFlags = state.nAttnFlags;
                c.AttnMsg = state.sAttnMsg;
                c.AppsRule = state.nAppsRule;
                c.UrlBFlag = state.nUrlBFlag;
                c.AdvancedGameDet = state.bUseAdvGameDetection;
                c.AppsList.Clear();
                c.GlobalAppsList.Clear();
                if (state.oAppsList != null)
                {
                    c.ModernAppsBlocking = state.oAppsList.UseBlockModernApps;
                    foreach (ProgramListing p in state.oAppsList.programs)
                        c.AppsList.Add(new MonitorStateProgramListing { Title = p.progTitle, InternalName = p.progInternalName });
                }
                if (state.gAppsList != null)
                {
                    foreach (ProgramListing p in state.gAppsList.programs)
                        c.GlobalAppsList.Add(new MonitorStateProgramListing { Title = p.progTitle, InternalName = p.progInternalName });
                }
                c.LastUpdate = DateTime.Now;
            });
        }

        public static void MCRLastCommunication(DateTime when)
        {
            Update(s => s.McrLastCommunication = when);
        }

        public static void MCRDetach()
        {
            Update(LeaveMcr);
        }

        public static void MCREnded()
        {
            Update(LeaveMcr);
        }

        public static void IPRestriction(bool restricted, string message)
        {
            Update(s => { s.IPRestriction = restricted; s.IPRestMsg = message; });
        }

        public static void LastBlockedIP(string ip)
        {
            Update(s => s.LastBlockedIP = ip);
        }

        public static void CommunicationProxy(string proxy)
        {
            Update(s => s.CommunicationProxy = proxy);
        }

        public static void CommunicationError(string message, int retCode)
        {
            Update(s =>
            {
                s.ConnectedToServer = false;
                s.LastCommError = new MonitorStateCommunicationError { RetCode = retCode, ErrorMsg = message, ErrorTimeStamp = DateTime.Now };
            });
        }

        public static void ClearLastCommError()
        {
            Update(s => { s.LastCommError = null; s.ConnectedToServer = true; });
        }

        public static void SetLastError(int retCode, string message)
        {
            Update(s => s.LastError = new MonitorStateLastError { RetCode = retCode, Message = message, Timestamp = DateTime.Now });
        }

        /// <summary>
        /// The last snapshot the monitor service wrote, as text for the diagnostics report.
        /// </summary>
        public static string GenerateReport()
        {
            StringBuilder report = new StringBuilder("Monitor State Report:");
            report.AppendLine();
            try
            {
                if (!File.Exists(SnapshotFile))
                {
                    report.AppendLine("No monitor state recorded.");
                    return report.ToString();
                }
                XmlDocument doc = new XmlDocument();
                doc.Load(SnapshotFile);
                StringWriter text = new StringWriter();
                using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
                {
                    doc.Save(writer);
                }
                report.AppendLine(text.ToString());
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                report.AppendLine("Monitor state could not be read: " + ex.Message);
            }
            return report.ToString();
        }

        private static void LeaveMcr(MonitorStateSnapshot s)
        {
            if (s.IsMonitored)
            {
                s.LastMcrUserID = s.UserID;
                s.LastMcrClassName = s.McrClassName;
                s.LastMcrModerator = s.McrModerator;
                s.LastMcrJoined = s.McrJoined;
                s.LastMcrLeave = DateTime.Now;
            }
            s.IsMonitored = false;
            s.McrID = Guid.Empty;
            s.McrClassName = null;
            s.McrModerator = null;
            s.McrJoined = DateTime.MinValue;
        }

        private static void Update(Action<MonitorStateSnapshot> change)
        {
            lock (Sync)
            {
                try
                {
                    change(m_Snapshot);
                    string file = SnapshotFile;
                    Directory.CreateDirectory(Path.GetDirectoryName(file));
                    using (FileStream fs = new FileStream(file, FileMode.Create, FileAccess.Write, FileShare.Read))
                    {
                        new DataContractSerializer(typeof(MonitorStateSnapshot)).WriteObject(fs, m_Snapshot);
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
            }
        }
    }
}

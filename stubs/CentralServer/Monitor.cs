// Stand-in for the central server: monitor sessions (MCR). The teacher starts one for a class or
// a lab, workstations find it and attach, the state the teacher sets is handed to them, the
// monitor pump (MCR, TRN 101) relays messages both ways and file chunks are kept for transfer.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;
using NordeDor.ElviLio.Monitor;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        readonly Dictionary<Guid, Monitor> monitors = new Dictionary<Guid, Monitor>();
        readonly Dictionary<Guid, Wks> workstations = new Dictionary<Guid, Wks>();
        readonly Dictionary<Guid, MonitorFile> monitorFiles = new Dictionary<Guid, MonitorFile>();

        sealed class Monitor
        {
            public Guid Id = Guid.NewGuid();
            public Guid Who = Guid.NewGuid();
            public Node Teacher;
            public XElement Class;
            public int Lab;
            public bool Active = true;
            public int Mid;
            /// <summary>The who-type (WTP) the teacher's pump uses; -1 until it first pumps.</summary>
            public int TeacherType = -1;
            public string Poll = "";
            public int Chat;
            /// <summary>The state set for all workstations, which a workstation gets on attaching.</summary>
            public readonly WksState All = new WksState();
            public readonly Dictionary<Guid, Wks> Members = new Dictionary<Guid, Wks>();
            public readonly List<Item> Items = new List<Item>();
        }

        /// <summary>
        /// What the teacher set for a workstation and what it reported, as MCRGetState hands it on.
        /// </summary>
        sealed class WksState
        {
            public int Attn, AppsRule, UrlFlag, Percent;
            public string AttnMsg = "", AttnList = "", AppsName = "", AppsList = "", UrlName = "", UrlList = "", FileReceive = "", PollAnswer = "";

            public WksState Copy()
            {
                return (WksState)MemberwiseClone();
            }
        }

        sealed class Wks
        {
            public Guid Who = Guid.NewGuid();
            public int Type;
            public string Host = "", Ip = "", Uid = "", Version = "";
            public Guid Mcr;
            public WksState State = new WksState();
        }

        sealed class MonitorFile
        {
            public Guid Group;
            public int Chunks, ChunkLength;
            public readonly Dictionary<int, byte[]> Data = new Dictionary<int, byte[]>();

            public byte[] Whole()
            {
                return Data.Count < Chunks ? null : Enumerable.Range(0, Chunks).SelectMany(i => Data[i]).ToArray();
            }
        }

        Monitor ActiveMonitor(Guid id)
        {
            Monitor m;
            return monitors.TryGetValue(id, out m) && m.Active ? m : null;
        }

        /// <summary>
        /// A monitor session that ends lets go of its workstations, so their next MonitorControl
        /// finds the session that takes them now.
        /// </summary>
        void EndMonitor(Monitor m)
        {
            m.Active = false;
            foreach (Wks w in m.Members.Values.Where(w => w.Mcr == m.Id))
                w.Mcr = Guid.Empty;
        }

        bool InMonitor(Guid mcr, string uid)
        {
            Monitor m = ActiveMonitor(mcr);
            return m != null && m.Members.Values.Any(w => Same(w.Uid, uid));
        }

        int LabOf(string host)
        {
            XElement lab = db.Elements("LAB").FirstOrDefault(l => l.Elements("WKS").Any(w => Same((string)w.Attribute("HOS"), host)));
            return lab == null ? 0 : (int)lab.Attribute("LID");
        }

        Wks WksByHost(string host, string uid)
        {
            Wks w = workstations.Values.FirstOrDefault(x => Same(x.Host, host) && Same(x.Uid, uid));
            if (w == null)
            {
                w = new Wks { Host = host, Uid = uid };
                workstations[w.Who] = w;
            }
            return w;
        }

        #region Workstation side
        /// <summary>
        /// The monitor agent's first call: the institution, the version and the URLs always allowed.
        /// </summary>
        Reply MonitorServiceInit(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            Reply r = Code(0).Dat(NordeDorTags.VERSION_COMPONENT, ServerVersion, NordeDorTags.INSTRUCTOR_ID, (int?)inst.Attribute("IID") ?? 1,
                NordeDorTags.LOGGING_COMPONENT, (int?)inst.Attribute("LGX") ?? -1);
            foreach (string name in new[] { NordeDorTags.URL_LIST_ALLOW, NordeDorTags.URL_APP_LIST_ALLOW })
            {
                r.W.WriteStartElement(name);
                XElement list = inst.Element(name);
                if (list != null)
                    r.W.WriteRaw(string.Concat(list.Nodes()));
                r.W.WriteEndElement();
            }
            return r;
        }

        /// <summary>
        /// A lab's workstation is known by its host name (FLIP_LAB_MACHINE, with its id); any
        /// other is a free workstation (SET_IT) that asks for an id per user with GetFreeWksID.
        /// </summary>
        Reply FindSetWks(XElement t)
        {
            string host = Str(t, "HOS");
            if (LabOf(host) == 0)
                return Code(0).Dat("MTI", (int)MonitorType.SET_IT, "WAU", false, "DUS", "");
            Wks w = WksByHost(host, "");
            w.Type = (int)MonitorType.FLIP_LAB_MACHINE;
            w.Ip = Str(t, "IPA");
            w.Version = Str(t, "VRS");
            return Code(0).Dat("WID", w.Who, "MTI", w.Type, "WAU", false, "DUS", "");
        }

        Reply FreeWks(XElement t)
        {
            Wks w = WksByHost(Str(t, "HOS"), Str(t, "DUS"));
            w.Type = (int)MonitorType.SET_IT;
            w.Ip = Str(t, "IPA");
            w.Version = Str(t, "VRS");
            return Code(0).Dat("WID", w.Who);
        }

        /// <summary>
        /// Polled by a workstation: WKS_ATTACH names the monitor session that takes it (its lab's,
        /// or its user's class's), SAFE otherwise; a session that ended has let go of it (EndMonitor).
        /// </summary>
        Reply MonitorControl(XElement t)
        {
            Wks w;
            if (!workstations.TryGetValue(Id(t, "WHO"), out w))
                return Code(Errors.ERR_DLAB_WKS_NOT_FOUND);
            if (Str(t, "DUS").Length > 0)
                w.Uid = Str(t, "DUS");
            w.Ip = Str(t, "IPA");
            if (ActiveMonitor(w.Mcr) != null)
                return Code(0).Dat("MCR", w.Mcr, "CMD", MonitorCommand.SAFE);
            int lab = LabOf(w.Host);
            Monitor m = monitors.Values.FirstOrDefault(x => x.Active &&
                ((lab != 0 && x.Lab == lab) || (x.Class != null && w.Uid.Length > 0 && Role(x.Class, w.Uid) == UserType.User)));
            if (m == null)
                return Code(0).Dat("CMD", MonitorCommand.SAFE);
            XElement user = UserById(w.Uid);
            return Code(0).Dat("MCR", m.Id, "CMD", MonitorCommand.WKS_ATTACH, "DUS", w.Uid,
                "DCN", m.Class == null ? "" : (string)m.Class.Attribute("NAM"), "FNM", user == null ? "" : FullName(user));
        }

        Reply MonitorAttach(XElement t)
        {
            Wks w;
            if (!workstations.TryGetValue(Id(t, "WHO"), out w))
                return Code(Errors.ERR_DLAB_WKS_NOT_FOUND);
            Monitor m = ActiveMonitor(Id(t, "MCR"));
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            w.Mcr = m.Id;
            w.Type = Int(t, "MTY");
            if (Str(t, "DUS").Length > 0)
                w.Uid = Str(t, "DUS");
            w.State = m.All.Copy();
            m.Members[w.Who] = w;
            XElement user = UserById(w.Uid);
            Reply r = Code(0).Dat("MID", m.Mid, "WKN", w.Host, "DES", w.Host, "ATN", w.State.Attn, "APP", w.State.AppsName,
                "URL", w.State.UrlName, "MIT", (int?)inst.Attribute("MIT") ?? 5000, "NAM", user == null ? "" : FullName(user));
            r.W.WriteStartElement("PRT");
            XElement ports = inst.Element("PRT");
            if (ports != null)
                r.W.WriteRaw(string.Concat(ports.Nodes()));
            r.W.WriteEndElement();
            return r;
        }

        Reply MonitorDetach(XElement t)
        {
            Wks w;
            if (!workstations.TryGetValue(Id(t, "WHO"), out w))
                return Code(Errors.ERR_DLAB_WKS_NOT_FOUND);
            Monitor m;
            if (monitors.TryGetValue(Id(t, "MCR"), out m))
                m.Members.Remove(w.Who);
            w.Mcr = Guid.Empty;
            return Code(0);
        }

        /// <summary>
        /// What the teacher set for this workstation, the monitor's poll and chat state.
        /// </summary>
        Reply MonitorState(XElement t)
        {
            Monitor m = ActiveMonitor(Id(t, "MCR"));
            Wks w;
            if (m == null || !m.Members.TryGetValue(Id(t, "WHO"), out w))
                return Code(Errors.ERR_MCR_NOTACTIVE);
            WksState s = w.State;
            Reply r = Code(0).Dat("FLG", s.Attn, "APR", s.AppsRule, "URF", s.UrlFlag, "ATM", s.AttnMsg, "PAN", s.PollAnswer,
                "PCT", s.Percent, "ARO", false);
            foreach (KeyValuePair<string, string> e in new Dictionary<string, string>
                { { "APL", s.AppsList }, { "URL", s.UrlList }, { "GAPL", s.AttnList }, { "GURL", "" }, { "PLL", m.Poll },
                  { "CHT", m.Chat.ToString() }, { "FTF", s.FileReceive } })
            {
                r.W.WriteStartElement(e.Key);
                r.W.WriteRaw(e.Value);
                r.W.WriteEndElement();
            }
            return r;
        }
        #endregion

        #region Teacher side
        /// <summary>
        /// Starts monitoring the class CID and/or the lab LID for the node's user. A monitor
        /// session another teacher runs on the same class or lab is taken over only with OVR,
        /// else the warning names its owner.
        /// </summary>
        Reply StartMonitor(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            XElement c = null;
            if (Id(t, Config.CID_STR) != Guid.Empty)
            {
                c = ClassById(Id(t, Config.CID_STR));
                if (c == null)
                    return Code(Errors.ERR_NO_CLASS);
                if (Role(c, n.Uid) != UserType.TEACHER)
                    return Code(Errors.WARN_DCLASS_MCR_NOT_ALLOWED);
            }
            int lab = Int(t, "LID");
            Monitor other = monitors.Values.FirstOrDefault(x => x.Active && ((c != null && x.Class == c) || (lab != 0 && x.Lab == lab)));
            if (other != null && other.Teacher.User != n.User && Bool(t, "OVR") != true)
            {
                return Code(other.Lab == lab && lab != 0 ? ReturnCodes.WARNING_OVERRIDING_EXISTING_LAB_MCR : ReturnCodes.WARNING_OVERRIDING_EXISTING_MCR)
                    .Dat("OOL", other.Lab, "OOC", other.Class == null ? "" : (string)other.Class.Attribute("NAM"),
                         "LFN", FullName(other.Teacher.User), "CFN", FullName(other.Teacher.User));
            }
            if (other != null)
                EndMonitor(other);
            Monitor m = new Monitor { Teacher = n, Class = c, Lab = lab };
            monitors[m.Id] = m;
            return Code(0).Dat("MCR", m.Id, "WHO", m.Who, "IID", (int?)inst.Attribute("IID") ?? 1, "DML", (int?)inst.Attribute("DML") ?? 30,
                "FSL", (int?)inst.Attribute("FSL") ?? 10485760, "WCT", Expected(m).Rows.Count);
        }

        /// <summary>
        /// The teacher's own active monitor session named by attribute name, or null.
        /// </summary>
        Monitor TeachersMonitor(XElement t, string name)
        {
            Node n = NodeOf(t);
            Monitor m = ActiveMonitor(Id(t, name));
            return n != null && m != null && m.Teacher == n ? m : null;
        }

        Reply StopMonitor(XElement t)
        {
            Monitor m = TeachersMonitor(t, Config.MID_STR);
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            EndMonitor(m);
            return Code(0);
        }

        Reply ActiveWks(XElement t)
        {
            Monitor m = TeachersMonitor(t, "MCR");
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            DataTable dt = Table("DS", "WHOID", typeof(string), "DUSERID", typeof(string), "FULLNAME", typeof(string), "WKSNAME", typeof(string),
                "WKSDESCRIPTION", typeof(string), "VERSION", typeof(string), "ATTNFLAG", typeof(int), "APPSNAME", typeof(string), "URLB_NAME", typeof(string));
            foreach (Wks w in m.Members.Values)
            {
                XElement user = UserById(w.Uid);
                dt.Rows.Add(w.Who.ToString(), w.Uid, user == null ? "" : FullName(user), w.Host, w.Host, w.Version,
                    w.State.Attn, w.State.AppsName, w.State.UrlName);
            }
            return Code(0).Set(dt.DataSet);
        }

        /// <summary>
        /// Who should turn up: the class's members and the lab's workstations.
        /// </summary>
        DataTable Expected(Monitor m)
        {
            DataTable dt = Table("DS", "DUSERID", typeof(string), "FULLNAME", typeof(string), "WKSNAME", typeof(string));
            if (m.Class != null)
                foreach (XElement u in ClassUsers(m.Class).Skip(1))
                    dt.Rows.Add((string)u.Attribute("UID"), FullName(u), "");
            XElement lab = db.Elements("LAB").FirstOrDefault(l => (int)l.Attribute("LID") == m.Lab);
            if (lab != null)
                foreach (XElement w in lab.Elements("WKS"))
                    dt.Rows.Add("", "", (string)w.Attribute("HOS"));
            return dt;
        }

        Reply ExpectedWks(XElement t)
        {
            Monitor m = TeachersMonitor(t, "MCR");
            return m == null ? Code(Errors.ERR_MCR_NOTACTIVE) : Code(0).Set(Expected(m).DataSet);
        }

        /// <summary>
        /// Workstations of this session's class members that another monitor session holds.
        /// </summary>
        Reply TakenWks(XElement t)
        {
            Monitor m = TeachersMonitor(t, "MCR");
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            DataTable dt = Table("DS", "WHOID", typeof(string), "DUSERID", typeof(string), "WKSNAME", typeof(string));
            foreach (Wks w in workstations.Values.Where(w => m.Class != null && Role(m.Class, w.Uid) == UserType.User && w.Mcr != m.Id && ActiveMonitor(w.Mcr) != null))
                dt.Rows.Add(w.Who.ToString(), w.Uid, w.Host);
            return Code(0).Set(dt.DataSet);
        }

        Reply MonitorOnly(XElement t)
        {
            return ActiveMonitor(Id(t, "MCR")) == null ? Code(Errors.ERR_MCR_NOTACTIVE) : Code(0);
        }

        Reply Labs(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            DataTable dt = Table("DS", "LABID", typeof(int), "DESCRIPTION", typeof(string));
            foreach (XElement lab in db.Elements("LAB"))
                dt.Rows.Add((int)lab.Attribute("LID"), (string)lab.Attribute("DES"));
            return Code(0).Dat(NordeDorTags.LAB_ID, LabOf(Str(t, "HOS"))).Set(dt.DataSet);
        }

        /// <summary>
        /// The current classes the node's user teaches, which it may monitor.
        /// </summary>
        Reply MonitorClasses(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            DataTable dt = Table("DS", "DCLASSID", typeof(string), "NAME", typeof(string));
            foreach (XElement c in db.Elements("CLASS").Where(c => Current(c) && Role(c, n.Uid) == UserType.TEACHER))
                dt.Rows.Add((string)c.Attribute("CID"), (string)c.Attribute("NAM"));
            return Code(0).Dat(NordeDorTags.LAB_ALLOW_DCLASS, dt.Rows.Count > 0).Set(dt.DataSet);
        }

        /// <summary>
        /// The institution's shared application (APPRULE) or URL (URLRULE) plans of the data file.
        /// </summary>
        Reply GlobalRules(XElement t, int trn)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            bool apps = trn == (int)NordeDorTrans.MCR_GETGLOBALBLOCKINGRULES;
            DataTable dt = Table("DS", apps ? "appblkrule_xml" : "urlblist", typeof(string));
            foreach (XElement rule in inst.Elements(apps ? "APPRULE" : "URLRULE"))
                dt.Rows.Add(string.Concat(rule.Nodes()));
            return Code(0).Dat().Set(dt.DataSet);
        }

        /// <summary>
        /// The teacher sets locking (FLG, ATM, list), application blocking (APN, APR, APL), URL
        /// blocking (URN, URF, URL) or a file request (FLE) for one workstation (TWH) or all
        /// (empty TWH); a workstation reports its poll answer (PAN) or upload percent (PCT).
        /// </summary>
        Reply SetWksState(XElement t, int trn)
        {
            Monitor m = ActiveMonitor(Id(t, "MCR"));
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            Wks self;
            if (trn == (int)NordeDorTrans.MCR_SETPOLLANSWER || trn == (int)NordeDorTrans.MCR_SETFILEUPLOADPERCENT)
            {
                if (!m.Members.TryGetValue(Id(t, "WHO"), out self))
                    return Code(Errors.ERR_MCR_NOTACTIVE);
                if (trn == (int)NordeDorTrans.MCR_SETPOLLANSWER)
                    self.State.PollAnswer = Str(t, "PAN");
                else
                    self.State.Percent = Int(t, "PCT");
                return Code(0);
            }
            Guid to = Id(t, "TWH");
            IEnumerable<WksState> targets = to == Guid.Empty ? m.Members.Values.Select(w => w.State).Concat(new[] { m.All })
                : m.Members.Where(p => p.Key == to).Select(p => p.Value.State);
            foreach (WksState s in targets)
            {
                if (trn == 4512)
                {
                    s.AppsName = Str(t, "APN");
                    s.AppsRule = Int(t, "APR");
                    s.AppsList = Inner(t.Element("APL"));
                }
                else if (trn == (int)NordeDorTrans.MCR_SETLOCKINGSTATE)
                {
                    s.Attn = Int(t, "FLG");
                    s.AttnMsg = Str(t, "ATM");
                    s.AttnList = Inner(t);
                }
                else if (trn == (int)NordeDorTrans.MCR_SETURLBLOCKINGSTATE)
                {
                    s.UrlName = Str(t, "URN");
                    s.UrlFlag = Int(t, "URF");
                    s.UrlList = Inner(t.Element("URL"));
                }
                else
                    s.FileReceive = Inner(t.Element("FLE"));
            }
            return Code(0);
        }

        static string Inner(XElement e)
        {
            return e == null ? "" : string.Concat(e.Nodes().Select(x => x.ToString(SaveOptions.DisableFormatting)));
        }

        /// <summary>
        /// The monitor's poll (PLL; a new poll clears the answers) or chat state (CHT).
        /// </summary>
        Reply SetMonitorState(XElement t, int trn)
        {
            Monitor m = ActiveMonitor(Id(t, "MCR"));
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            if (trn == (int)NordeDorTrans.MCR_SETCHATSTATE)
                m.Chat = Int(t, "CHT");
            else
            {
                m.Poll = Inner(t.Element("PLL"));
                foreach (Wks w in m.Members.Values)
                    w.State.PollAnswer = "";
            }
            return Code(0);
        }

        /// <summary>
        /// The workstations' answers to the monitor's poll: per answer with its count (5632), or
        /// (individual, 5633) per workstation with its user's and its own name.
        /// </summary>
        Reply PollAnswers(XElement t, bool individual)
        {
            Monitor m = TeachersMonitor(t, "MCR");
            if (m == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            IEnumerable<Wks> answered = m.Members.Values.Where(w => w.State.PollAnswer.Length > 0);
            DataTable dt;
            if (individual)
            {
                dt = Table("DS", "WHOID", typeof(string), "DUSERID", typeof(string), "FULLNAME", typeof(string), "WKSNAME", typeof(string),
                    "WKSDESC", typeof(string), "ANSWER", typeof(string));
                foreach (Wks w in answered)
                {
                    XElement user = UserById(w.Uid);
                    dt.Rows.Add(w.Who.ToString(), w.Uid, user == null ? "" : FullName(user), w.Host, w.Host, w.State.PollAnswer);
                }
            }
            else
            {
                dt = Table("DS", "ANSWER", typeof(string), "COUNT", typeof(int));
                foreach (IGrouping<string, Wks> g in answered.GroupBy(w => w.State.PollAnswer).OrderBy(g => g.Key))
                    dt.Rows.Add(g.Key, g.Count());
            }
            return Code(0).Set(dt.DataSet);
        }
        #endregion

        #region Monitor pump and file transfer
        /// <summary>
        /// MCR TRN 101 from the teacher or an attached workstation (WID): keeps the OBJ items it
        /// sends (to one TOWHOID; by TOWHOTYPE to the teacher when it is the teacher's who-type,
        /// else to the workstations; or to all others) and answers with the items after its MID
        /// meant for it; STS False once the session is over.
        /// </summary>
        Reply MonitorData(XElement t)
        {
            Monitor m = ActiveMonitor(Id(t, "MCR"));
            Guid who = Id(t, "WID");
            bool teacher = m != null && who == m.Who;
            if (m == null || (!teacher && !m.Members.ContainsKey(who)))
                return Pump(Int(t, Config.MID_STR), false);
            if (teacher)
                m.TeacherType = Int(t, "WTP");
            foreach (XElement obj in t.Elements(Config.OBJ_STR))
            {
                XElement data = obj.Elements().FirstOrDefault();
                if (data != null)
                    m.Items.Add(new Item
                    {
                        Mid = ++m.Mid, From = who, Xml = data.ToString(SaveOptions.DisableFormatting),
                        ToId = (string)obj.Attribute("TOWHOID"), ToType = (int?)obj.Attribute("TOWHOTYPE") ?? 0
                    });
            }
            int seen = Int(t, Config.MID_STR);
            Reply r = Pump(m.Mid, true);
            foreach (Item item in m.Items.Where(i => i.Mid > seen && i.From != who &&
                (string.IsNullOrEmpty(i.ToId) ? i.ToType == 0 || (i.ToType == m.TeacherType) == teacher : Same(i.ToId, who.ToString()))))
            {
                r.W.WriteStartElement(Config.OBJ_STR);
                r.W.WriteAttributeString(Config.MID_STR, item.Mid.ToString());
                r.W.WriteRaw(item.Xml);
                r.W.WriteEndElement();
            }
            return r;
        }

        /// <summary>
        /// A file (FID of group GID) about to come in CKS chunks of CKL bytes.
        /// </summary>
        Reply FileStart(XElement t)
        {
            if (ActiveMonitor(Id(t, "MCR")) == null)
                return Code(Errors.ERR_MCR_NOTACTIVE);
            monitorFiles[Id(t, "FID")] = new MonitorFile { Group = Id(t, "GID"), Chunks = Int(t, "CKS"), ChunkLength = Int(t, "CKL") };
            return Code(0);
        }

        Reply FileChunk(XElement t)
        {
            MonitorFile f;
            if (!monitorFiles.TryGetValue(Id(t, "FID"), out f))
                return Code(Errors.ERR_MCR_RECORD_NOT_FOUND);
            int chunk = Int(t, "CID");
            if (f.Data.ContainsKey(chunk))
                return Code(Errors.ERR_MCRFILE_DUPLICATE_CHUNK);
            try
            {
                f.Data[chunk] = Convert.FromBase64String(t.Value);
            }
            catch (FormatException)
            {
                return Code(Errors.ERR_INVALID_REQUEST);
            }
            return Code(0);
        }

        /// <summary>
        /// CKS: the file's chunk count once all of them are in, 0 before that or for an unknown file.
        /// </summary>
        Reply FileExists(XElement t)
        {
            MonitorFile f;
            return Code(0).Dat("CKS", monitorFiles.TryGetValue(Id(t, "FID"), out f) && f.Whole() != null ? f.Chunks : 0);
        }

        Reply GetFileChunk(XElement t)
        {
            MonitorFile f;
            byte[] data;
            if (!monitorFiles.TryGetValue(Id(t, "FID"), out f) || !f.Data.TryGetValue(Int(t, "CID"), out data))
                return Code(Errors.ERR_MCRFILE_MISSING_CHUNK);
            return Code(0).Bin(data);
        }

        /// <summary>
        /// For each BDL: LEN bytes of the file from chunk CID on, with a RET of its own.
        /// </summary>
        Reply GetFileBundle(XElement t)
        {
            Reply r = Code(0);
            foreach (XElement b in t.Elements("BDL"))
            {
                MonitorFile f;
                byte[] whole = monitorFiles.TryGetValue(Id(b, "FID"), out f) ? f.Whole() : null;
                byte[] piece = new byte[0];
                if (whole != null)
                {
                    int from = Math.Min(Int(b, "CID") * f.ChunkLength, whole.Length);
                    piece = whole.Skip(from).Take(Math.Min(Int(b, "LEN"), whole.Length - from)).ToArray();
                }
                r.W.WriteStartElement("CHK");
                r.W.WriteAttributeString("GID", Str(b, "GID"));
                r.W.WriteAttributeString("FID", Str(b, "FID"));
                r.Bin(piece, Config.RET_STR, whole == null ? Errors.ERR_MCRFILE_MISSING_CHUNK : 0);
                r.W.WriteEndElement();
            }
            return r;
        }

        Reply DeleteFileGroups(XElement t)
        {
            HashSet<Guid> groups = new HashSet<Guid>(t.Descendants("G").Select(g => Id(g, "ID")));
            foreach (Guid fid in monitorFiles.Where(p => groups.Contains(p.Value.Group)).Select(p => p.Key).ToList())
                monitorFiles.Remove(fid);
            return Code(0);
        }
        #endregion
    }
}

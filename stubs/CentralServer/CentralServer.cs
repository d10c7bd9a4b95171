// Stand-in for the central server: reads each request with the clients' own wire constants
// (NordeDor.Communication, NordeDor.Common) and hands it to the handler of its transaction.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ServerStandIn
{
    /// <summary>
    /// The server's state: the data file as an XML document (users, classes, labs, and the index
    /// of what the clients stored), the stored bytes under the data folder, and in memory the
    /// signed-on nodes, sessions and monitor sessions. One lock keeps requests apart.
    /// </summary>
    public partial class CentralServer
    {
        readonly object sync = new object();
        readonly string dataDir;
        readonly string stateFile;
        readonly string appsFile;
        readonly XElement db;
        readonly XElement inst;
        readonly Dictionary<Guid, Node> nodes = new Dictionary<Guid, Node>();

        /// <summary>
        /// A signed-on client: the node id and auth token SignOn handed out, and its user.
        /// </summary>
        sealed class Node
        {
            public Guid Id = Guid.NewGuid();
            public Guid Token = Guid.NewGuid();
            public XElement User;
            public string Uid { get { return (string)User.Attribute("UID"); } }
        }

        public CentralServer(string dataDir, string dataFile, string appsFile)
        {
            this.dataDir = dataDir;
            this.appsFile = appsFile;
            Directory.CreateDirectory(Path.Combine(dataDir, "blobs"));
            stateFile = Path.Combine(dataDir, "state.xml");
            db = XElement.Load(File.Exists(stateFile) ? stateFile : dataFile);
            inst = db.Element("INST");
        }

        /// <summary>
        /// Answers one POST to the main endpoint: NORDEDOR REQ names the element that carries
        /// the transaction number in TRN, whose TRN child holds the arguments.
        /// </summary>
        public string Answer(string body)
        {
            string req;
            int trn;
            XElement t;
            try
            {
                XElement root = XElement.Parse(body);
                req = (string)root.Attribute(Config.REQ_STR);
                XElement r = root.Element(req);
                trn = (int)r.Attribute(Config.TRN_STR);
                t = r.Element(Config.TRN_STR) ?? new XElement(Config.TRN_STR);
            }
            catch (Exception)
            {
                return Code(Errors.ERR_INVALID_REQUEST).ToString();
            }
            Reply reply;
            lock (sync)
            {
                try
                {
                    reply = Dispatch(req, trn, t);
                }
                catch (Exception e)
                {
                    Console.Error.WriteLine(req + " " + trn + ": " + e);
                    reply = Code(Errors.ERR_UNKNOWN);
                }
            }
            Console.WriteLine(req + " " + trn + " -> " + reply.Ret);
            return reply.ToString();
        }

        Reply Dispatch(string req, int trn, XElement t)
        {
            if (req == Config.SES_STR)
                return trn == 100 ? SessionData(t) : Code(Errors.ERR_UNKNOWN_TRANSACTION);
            if (req == "MCR")
                return trn == 101 ? MonitorData(t) : Code(Errors.ERR_UNKNOWN_TRANSACTION);
            if (req != Config.SRV_STR)
                return Code(Errors.ERR_UNKNOWN_TRANSACTION);
            switch (trn)
            {
                case (int)NordeDorReqSRV.ComCheck: return ComCheck(t);
                case (int)NordeDorReqSRV.SignOn: return SignOn(t);
                case (int)NordeDorReqSRV.SignOff: return SignOff(t);
                case (int)NordeDorReqSRV.ChangePassword: return ChangePassword(t);
                case (int)NordeDorReqSRV.GetDUserFieldInfo: return FieldInfo(t);
                case (int)NordeDorReqSRV.SignUpUser: return SignUpUser(t);
                case (int)NordeDorReqSRV.MultipleChoiceClear: return VoteClear(t);
                case (int)NordeDorReqSRV.MultipleChoiceVote: return Vote(t);
                case (int)NordeDorReqSRV.MultipleChoiceTally: return VoteTally(t, false);
                case (int)NordeDorReqSRV.MultipleChoiceIndividual: return VoteTally(t, true);
                case 27: return ClassList(t, c => Current(c) && Role(c, t) != 0);
                case 61: return ClassList(t, c => (Bool(t, "CUR") != true || Current(c)) && Role(c, t) != 0);
                case 28: return PreviousClasses(t);
                case 29: return ClassList(t, c => Current(c) && Role(c, t) == 0);
                case 30: return NotebookList(t);
                case 31: return Participants(t);
                case 32: return BlockUser(t);
                case 33: return RenameNotebook(t);
                case 34: return DeleteNotebook(t);
                case 35: return CopyNotebook(t);
                case 46: return ClassRequired(t);
                case 47: return AddClass(t);
                case 48: return DeleteClass(t);
                case 49: return ExtendClass(t);
                case 54: return CopyClass(t);
                case 1009: return NotebookList(t);
                case 1010: return NotebookHasText(t);
                case (int)DataTransaction.ClassInfo: return ClassInfo(t);
                case (int)DataTransaction.NotebookList: return NotebookList(t);
                case (int)DataTransaction.NotebookExist: return NotebookExists(t, false);
                case (int)DataTransaction.NotebookExistInClass: return NotebookExists(t, true);
                case (int)DataTransaction.NotebookGet: return GetNotebook(t, false);
                case (int)DataTransaction.NotebookGet_Description: return GetNotebook(t, true);
                case (int)DataTransaction.NotebookPut_Description: return PutNotebook(t, false);
                case (int)DataTransaction.TutorAMPut_Description: return PutNotebook(t, true);
                case (int)DataTransaction.ImageExists: return ImageExists(t, false);
                case (int)DataTransaction.ImageExistsByChecksum: return ImageExists(t, true);
                case (int)DataTransaction.ImageGet: return GetImage(t);
                case (int)DataTransaction.ImageSaveOne: return PutImage(t, false);
                case (int)MsgId.PUT_IMAGE: return PutImage(t, true);
                case (int)MsgId.START_AUDIO_SAVE: return StartAudio(t);
                case (int)MsgId.SEND_AUDIO: return PutAudio(t);
                case (int)MsgId.AUDIO_EXISTS: return AudioExists(t);
                case (int)MsgId.GET_AUDIO: return GetAudio(t);
                case (int)MsgId.DELETE_AUDIO: return DeleteAudio(t);
                case 16: case 17: case 18: case 19: return SessionControl(t, trn);
                case 21: return SessionControlList(t);
                case 45: return SessionUsers(t);
                case 51: return SessionDuration(t);
                case 65: return SessionGroups(t);
                case 63: return SaveGroups(t);
                case 64: return GetGroups(t);
                case 55: return GetAttendance(t);
                case 56: return SaveAttendance(t);
                case 59: return SaveDeterminer(t);
                case 60: return GetDeterminer(t);
                case 8000: return UpdateVersion(t);
                case (int)NordeDorTrans.MCR_INITMESSUP: return MonitorServiceInit(t);
                case (int)MsgId.FIND_SET_WKS_4_DEMO_MODE: return FindSetWks(t);
                case 4524: return FreeWks(t);
                case (int)MsgId.MCR_CONTROL: return MonitorControl(t);
                case 4508: return MonitorAttach(t);
                case 4509: return MonitorDetach(t);
                case 4510: return MonitorState(t);
                case (int)MsgId.START_MCR_PULL: return StartMonitor(t);
                case (int)MsgId.STOP_MCR_PULL: return StopMonitor(t);
                case (int)MsgId.MCR_GET_ACTIVE_WKS: return ActiveWks(t);
                case (int)MsgId.MCR_GET_EXPECTED_WKS: return ExpectedWks(t);
                case (int)MsgId.MCR_GET_TAKEN_USER_WKS: return TakenWks(t);
                case (int)NordeDorTrans.MCR_ANSWERPENDING: case (int)NordeDorTrans.MCR_ANSWERTAKEN: return MonitorOnly(t);
                case (int)NordeDorTrans.MCR_GETDYKNOWLABS: return Labs(t);
                case (int)NordeDorTrans.MCR_GETDCLASSES: case (int)NordeDorTrans.MCR_GETMODCOMBCLASSES: return MonitorClasses(t);
                case (int)NordeDorTrans.MCR_GETGLOBALBLOCKINGRULES: case (int)NordeDorTrans.MCR_GETGLOBALURLBLOCKINGRULES: return GlobalRules(t, trn);
                case 4512: case (int)NordeDorTrans.MCR_SETLOCKINGSTATE: case (int)NordeDorTrans.MCR_SETURLBLOCKINGSTATE:
                case (int)NordeDorTrans.MCR_SETFILERECEIVESTATE: case (int)NordeDorTrans.MCR_SETPOLLANSWER:
                case (int)NordeDorTrans.MCR_SETFILEUPLOADPERCENT: return SetWksState(t, trn);
                case (int)NordeDorTrans.MCR_SETPOLLSTATE: case (int)NordeDorTrans.MCR_SETCHATSTATE: return SetMonitorState(t, trn);
                case 5632: case 5633: return PollAnswers(t, trn == 5633);
                case 4528: return FileExists(t);
                case 4529: return FileStart(t);
                case 4530: return FileChunk(t);
                case 4527: return GetFileChunk(t);
                case 5639: return GetFileBundle(t);
                case 4531: return DeleteFileGroups(t);
            }
            return Code(Errors.ERR_UNKNOWN_TRANSACTION);
        }

        #region Replies
        /// <summary>
        /// One reply: the NORDEDOR root with RET as its first attribute (GetRetCode reads it
        /// there), then the elements the handler writes (each closed again); ToString closes
        /// the root.
        /// </summary>
        sealed class Reply
        {
            readonly NordeDorTranWriter tw = new NordeDorTranWriter();
            public readonly int Ret;

            public Reply(int ret)
            {
                Ret = ret;
                W.WriteStartElement(Config.NORDEDOR_STR);
                W.WriteAttributeString(Config.RET_STR, ret.ToString(CultureInfo.InvariantCulture));
            }

            public XmlTextWriter W { get { return tw.Writer; } }

            /// <summary>
            /// An empty DAT element with the given name/value pairs as attributes.
            /// </summary>
            public Reply Dat(params object[] pairs)
            {
                W.WriteStartElement(Config.DAT_STR);
                for (int i = 0; i + 1 < pairs.Length; i += 2)
                    W.WriteAttributeString((string)pairs[i], Text(pairs[i + 1]));
                W.WriteEndElement();
                return this;
            }

            /// <summary>
            /// A data set with its schema, so DataSet.ReadXml on the client gets typed columns.
            /// </summary>
            public Reply Set(DataSet ds)
            {
                ds.WriteXml(W, XmlWriteMode.WriteSchema);
                return this;
            }

            /// <summary>
            /// A BIN element: LEN and the given attributes, the bytes as base64 text.
            /// </summary>
            public Reply Bin(byte[] data, params object[] pairs)
            {
                W.WriteStartElement("BIN");
                W.WriteAttributeString("LEN", data.Length.ToString(CultureInfo.InvariantCulture));
                for (int i = 0; i + 1 < pairs.Length; i += 2)
                    W.WriteAttributeString((string)pairs[i], Text(pairs[i + 1]));
                W.WriteBase64(data, 0, data.Length);
                W.WriteEndElement();
                return this;
            }

            public override string ToString()
            {
                W.WriteEndElement();
                W.Flush();
                return tw.Out;
            }
        }

        static Reply Code(int ret)
        {
            return new Reply(ret);
        }

        static string Text(object value)
        {
            if (value is DateTime)
                return ((DateTime)value).ToString(CultureInfo.GetCultureInfo("en-US"));
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A data set named setName holding one table DEX with the given typed columns.
        /// </summary>
        static DataTable Table(string setName, params object[] columns)
        {
            DataSet ds = new DataSet(setName);
            DataTable dt = ds.Tables.Add("DEX");
            for (int i = 0; i + 1 < columns.Length; i += 2)
                dt.Columns.Add((string)columns[i], (Type)columns[i + 1]);
            return dt;
        }
        #endregion

        #region Request values
        static string Str(XElement t, string name)
        {
            return (string)t.Attribute(name) ?? string.Empty;
        }

        static int Int(XElement t, string name)
        {
            int n;
            int.TryParse(Str(t, name), NumberStyles.Integer, CultureInfo.InvariantCulture, out n);
            return n;
        }

        static Guid Id(XElement t, string name)
        {
            Guid g;
            Guid.TryParse(Str(t, name), out g);
            return g;
        }

        static bool? Bool(XElement t, string name)
        {
            bool b;
            return bool.TryParse(Str(t, name), out b) ? b : (bool?)null;
        }

        static DateTime Date(string text, DateTime otherwise)
        {
            DateTime d;
            return DateTime.TryParse(text, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out d) ? d : otherwise;
        }
        #endregion

        #region Store
        /// <summary>
        /// Writes the data document to the data folder; it is read back at the next start.
        /// </summary>
        void Save()
        {
            db.Save(stateFile);
        }

        string Blob(string key)
        {
            return Path.Combine(Path.Combine(dataDir, "blobs"), key);
        }

        static bool Same(string a, string b)
        {
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }

        XElement UserById(string uid)
        {
            return db.Elements("USER").FirstOrDefault(u => Same((string)u.Attribute("UID"), uid));
        }

        XElement ClassById(Guid cid)
        {
            return db.Elements("CLASS").FirstOrDefault(c => (Guid)c.Attribute("CID") == cid);
        }

        /// <summary>
        /// The node the request's NID names, or null when it is not signed on.
        /// </summary>
        Node NodeOf(XElement t)
        {
            Node n;
            return nodes.TryGetValue(Id(t, Config.NID_STR), out n) ? n : null;
        }

        static string FullName(XElement user)
        {
            return (string)user.Attribute("FSN") + " " + (string)user.Attribute("LSN");
        }

        /// <summary>
        /// The user's role in a class: UserType.TEACHER for its owner, UserType.User for a member,
        /// 0 for anyone else.
        /// </summary>
        static int Role(XElement cls, string uid)
        {
            if (Same((string)cls.Attribute("OWN"), uid))
                return UserType.TEACHER;
            return cls.Elements("MEMBER").Any(m => Same((string)m.Attribute("UID"), uid)) ? UserType.User : 0;
        }

        int Role(XElement cls, XElement t)
        {
            Node n = NodeOf(t);
            return n == null ? 0 : Role(cls, n.Uid);
        }

        static bool Current(XElement cls)
        {
            return Date((string)cls.Attribute("END"), DateTime.MaxValue) >= DateTime.Today;
        }

        /// <summary>
        /// Everyone in a class, owner first.
        /// </summary>
        IEnumerable<XElement> ClassUsers(XElement cls)
        {
            return new[] { (string)cls.Attribute("OWN") }
                .Concat(cls.Elements("MEMBER").Select(m => (string)m.Attribute("UID")))
                .Select(UserById).Where(u => u != null);
        }
        #endregion
    }
}

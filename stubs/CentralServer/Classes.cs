// Stand-in for the central server: class lists and rosters (the CV* requests), class setup,
// work groups, attendance and the session's multiple-choice votes, kept in the data file.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        readonly Dictionary<Guid, Dictionary<string, string>> votes = new Dictionary<Guid, Dictionary<string, string>>();

        /// <summary>
        /// DEX rows for the given classes as the node's user sees them.
        /// </summary>
        DataSet ClassSet(IEnumerable<XElement> classes, string uid)
        {
            DataTable dt = Table("DS", "DCLASSID", typeof(string), "NAME", typeof(string), "DESCRIPTION", typeof(string),
                "SEMESTERNAME", typeof(string), "SEMESTERYEAR", typeof(int), "STARTDATE", typeof(DateTime), "ENDDATE", typeof(DateTime),
                "OWNER", typeof(string), "DCLASSUSERTYPEID", typeof(int), "INSESSION", typeof(bool), "BLOCKED", typeof(bool));
            foreach (XElement c in classes)
            {
                Guid cid = (Guid)c.Attribute("CID");
                XElement member = c.Elements("MEMBER").FirstOrDefault(m => Same((string)m.Attribute("UID"), uid));
                dt.Rows.Add(cid.ToString(), (string)c.Attribute("NAM"), (string)c.Attribute("DES") ?? "",
                    (string)c.Attribute("SEM") ?? "", (int?)c.Attribute("SYR") ?? 0,
                    Date((string)c.Attribute("STA"), DateTime.Today), Date((string)c.Attribute("END"), DateTime.MaxValue.Date),
                    (string)c.Attribute("OWN"), Role(c, uid), InSession(cid),
                    member != null && (bool?)member.Attribute("BLK") == true);
            }
            return dt.DataSet;
        }

        Reply ClassList(XElement t, Func<XElement, bool> which)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            return Code(0).Set(ClassSet(db.Elements("CLASS").Where(which), n.Uid));
        }

        Reply PreviousClasses(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            return Code(0).Dat("USE", (bool?)inst.Attribute("USI") == true)
                .Set(ClassSet(db.Elements("CLASS").Where(c => !Current(c) && Role(c, n.Uid) != 0), n.Uid));
        }

        Reply ClassInfo(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            XElement c = ClassById(Id(t, Config.CID_STR));
            if (c == null)
                return Code(Errors.ERR_NO_CLASS);
            return Code(0).Set(ClassSet(new[] { c }, n.Uid));
        }

        /// <summary>
        /// The class's people with their role; a node of the class's owner is needed for nothing
        /// here, any node that belongs to the class may read it.
        /// </summary>
        Reply Participants(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            DataTable dt = Table("DS", "DUSERID", typeof(string), "FIRSTNAME", typeof(string), "LASTNAME", typeof(string),
                "DCLASSUSERTYPEID", typeof(int), "BLOCKED", typeof(bool));
            foreach (XElement u in ClassUsers(c))
            {
                string uid = (string)u.Attribute("UID");
                XElement m = c.Elements("MEMBER").FirstOrDefault(x => Same((string)x.Attribute("UID"), uid));
                dt.Rows.Add(uid, (string)u.Attribute("FSN"), (string)u.Attribute("LSN"), Role(c, uid), m != null && (bool?)m.Attribute("BLK") == true);
            }
            return Code(0).Set(dt.DataSet);
        }

        /// <summary>
        /// Finds the request's node and class (CID); with ownerOnly the node's user must own it.
        /// Returns the refusal, or null when both were found.
        /// </summary>
        Reply ClassOfNode(XElement t, bool ownerOnly, out Node n, out XElement c)
        {
            c = null;
            n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            c = ClassById(Id(t, Config.CID_STR));
            if (c == null)
                return Code(Errors.ERR_NO_CLASS);
            int role = Role(c, n.Uid);
            if (role == 0 || (ownerOnly && role != UserType.TEACHER))
                return Code(Errors.ERR_HIGHER_AUTHORITY_REQUIRED);
            return null;
        }

        Reply BlockUser(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            XElement m = c.Elements("MEMBER").FirstOrDefault(x => Same((string)x.Attribute("UID"), Str(t, "UID")));
            if (m == null)
                return Code(Errors.ERR_NO_DUSER);
            m.SetAttributeValue("BLK", true);
            Save();
            return Code(0);
        }

        /// <summary>
        /// What a new class needs: the institution's rules and its current semester.
        /// </summary>
        Reply ClassRequired(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            return Code(0).Dat("REQ", (int?)inst.Attribute("REQ") ?? 0, "NAM", 0, "DES", 0,
                    "USI", (bool?)inst.Attribute("USI") == true, "SID", (int?)inst.Attribute("SID") ?? 0,
                    "SNM", (string)inst.Attribute("SEM") ?? "", "SYR", (int?)inst.Attribute("SYR") ?? DateTime.Today.Year,
                    "CYC", (int?)inst.Attribute("CYC") ?? 0)
                .Set(Table("DS", "NAME", typeof(string)).DataSet);
        }

        static readonly string[] ClassFields = { "NAM", "DES", "DEP", "COR", "CRS", "PER", "GRD", "LOC", "DTS", "TIT", "INS", "SYR" };

        /// <summary>
        /// A new class owned by the node's user; a student account may not add one.
        /// </summary>
        Reply AddClass(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            if (((int?)n.User.Attribute("DUT") ?? UserType.Student) == UserType.Student)
                return Code(Errors.ERR_HIGHER_AUTHORITY_REQUIRED);
            if (Str(t, "NAM").Length == 0)
                return Code(Errors.ERR_MISSING_REQURIED_FIELD);
            XElement c = new XElement("CLASS", new XAttribute("CID", Guid.NewGuid()), new XAttribute("OWN", n.Uid),
                new XAttribute("SEM", (string)inst.Attribute("SEM") ?? ""),
                new XAttribute("STA", IsoDate(Date(Str(t, "STA"), DateTime.Today))),
                new XAttribute("END", IsoDate(Date(Str(t, "END"), DateTime.Today.AddYears(1)))));
            foreach (string name in ClassFields)
                c.SetAttributeValue(name, Str(t, name));
            db.Add(c);
            Save();
            return Code(0);
        }

        static string IsoDate(DateTime d)
        {
            return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
        }

        Reply DeleteClass(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            c.Remove();
            Save();
            return Code(0);
        }

        /// <summary>
        /// TYP 1 extends the class by a year from its end (or from today if it already ended),
        /// TYP 2 to the end date sent in EDT.
        /// </summary>
        Reply ExtendClass(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            DateTime end = Date((string)c.Attribute("END"), DateTime.Today);
            end = Str(t, "TYP") == "2" ? Date(Str(t, "EDT"), end) : (end < DateTime.Today ? DateTime.Today : end).AddYears(1);
            c.SetAttributeValue("END", IsoDate(end));
            Save();
            return Code(0);
        }

        /// <summary>
        /// A copy of the class (settings, not the roster) for the same owner: TYP 1 runs from
        /// today for as long as the original did, TYP 2 from SDT to EDT.
        /// </summary>
        Reply CopyClass(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            DateTime start = Date((string)c.Attribute("STA"), DateTime.Today);
            DateTime end = Date((string)c.Attribute("END"), start.AddYears(1));
            XElement copy = new XElement("CLASS", c.Attributes());
            copy.SetAttributeValue("CID", Guid.NewGuid());
            if (Str(t, "TYP") == "2")
            {
                copy.SetAttributeValue("STA", IsoDate(Date(Str(t, "SDT"), DateTime.Today)));
                copy.SetAttributeValue("END", IsoDate(Date(Str(t, "EDT"), DateTime.Today.Add(end - start))));
            }
            else
            {
                copy.SetAttributeValue("STA", IsoDate(DateTime.Today));
                copy.SetAttributeValue("END", IsoDate(DateTime.Today.Add(end - start)));
            }
            db.Add(copy);
            Save();
            return Code(0);
        }

        #region Work groups
        /// <summary>
        /// The owner's work groups, kept as the client serialized them inside GRP.
        /// </summary>
        Reply SaveGroups(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            c.SetElementValue(Config.GRP_STR, null);
            c.Add(new XElement(t.Element(Config.GRP_STR) ?? new XElement(Config.GRP_STR)));
            Save();
            return Code(0);
        }

        Reply GetGroups(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            Reply r = Code(0);
            r.W.WriteStartElement(Config.GRP_STR);
            XElement g = c.Element(Config.GRP_STR);
            if (g != null)
                r.W.WriteRaw(string.Concat(g.Nodes()));
            r.W.WriteEndElement();
            return r;
        }
        #endregion

        #region Attendance
        Reply GetDeterminer(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            int instDet = (int?)inst.Attribute("IDET") ?? 0;
            return Code(0).Dat(Config.CDET_STR, (int?)c.Attribute("CDET") ?? instDet, Config.IDET_STR, instDet);
        }

        Reply SaveDeterminer(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            c.SetAttributeValue("CDET", Int(t, Config.DET_STR));
            Save();
            return Code(0);
        }

        XElement AttendanceOfToday(XElement c)
        {
            return c.Elements("ATTENDANCE").FirstOrDefault(a => (string)a.Attribute("DAY") == IsoDate(DateTime.Today));
        }

        /// <summary>
        /// Keeps today's attendance (the ATTENDANCE/DETAIL list in DATA); a second save on one day
        /// needs IOVR 1, else WARN_ATTENDANCE_SIMPLE_EXISTS.
        /// </summary>
        Reply SaveAttendance(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            XElement old = AttendanceOfToday(c);
            if (old != null && Int(t, Config.IOVR_STR) == 0)
                return Code(Errors.WARN_ATTENDANCE_SIMPLE_EXISTS);
            XElement data;
            try
            {
                data = XElement.Parse(Str(t, Config.DATA_STR));
            }
            catch (Exception)
            {
                return Code(Errors.ERR_INVALID_REQUEST);
            }
            if (old != null)
                old.Remove();
            c.Add(new XElement("ATTENDANCE", new XAttribute("DAY", IsoDate(DateTime.Today)),
                new XAttribute("DET", Int(t, Config.DET_STR)), new XAttribute("MSG", Str(t, Config.MSG_STR)),
                data.Elements("DETAIL")));
            Save();
            return Code(0);
        }

        /// <summary>
        /// One DEX row per class member: VISION 2 when the member is in the class's session or
        /// was saved so today, MONITOR 4 when the member's workstation is in the monitor session
        /// MID or was saved so today.
        /// </summary>
        Reply GetAttendance(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            Guid cid = (Guid)c.Attribute("CID");
            Guid mcr = Id(t, Config.MID_STR);
            XElement saved = AttendanceOfToday(c);
            DataTable dt = Table(Config.DAT_STR, "DUSERID", typeof(string), "FIRSTNAME", typeof(string), "LASTNAME", typeof(string),
                "VISION", typeof(int), "MONITOR", typeof(int));
            foreach (XElement u in ClassUsers(c).Skip(1))
            {
                string uid = (string)u.Attribute("UID");
                XElement d = saved == null ? null : saved.Elements("DETAIL").FirstOrDefault(x => Same((string)x.Attribute("DUSERID"), uid));
                int status = d == null ? 0 : (int?)d.Attribute("STATUS") ?? 0;
                int vision = (InSession(cid, uid) ? 2 : 0) | (status & 2);
                int monitor = (InMonitor(mcr, uid) ? 4 : 0) | (status & 4);
                dt.Rows.Add(uid, (string)u.Attribute("FSN"), (string)u.Attribute("LSN"), vision, monitor);
            }
            return Code(0).Set(dt.DataSet);
        }
        #endregion

        #region Multiple-choice votes of a session
        Reply VoteClear(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            votes.Remove((Guid)c.Attribute("CID"));
            return Code(0);
        }

        /// <summary>
        /// One vote per user until the owner clears them; a second gets WARN_MC_ALREADY_VOTED.
        /// </summary>
        Reply Vote(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            Dictionary<string, string> v;
            Guid cid = (Guid)c.Attribute("CID");
            if (!votes.TryGetValue(cid, out v))
                votes[cid] = v = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (v.ContainsKey(n.Uid))
                return Code(Errors.WARN_MC_ALREADY_VOTED);
            v[n.Uid] = Str(t, "VOT");
            return Code(0);
        }

        /// <summary>
        /// The votes so far: per answer with its count, or (individual) per user.
        /// </summary>
        Reply VoteTally(XElement t, bool individual)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            Dictionary<string, string> v;
            if (!votes.TryGetValue((Guid)c.Attribute("CID"), out v))
                v = new Dictionary<string, string>();
            DataTable dt;
            if (individual)
            {
                dt = Table("DS", "DUSERID", typeof(string), "FIRSTNAME", typeof(string), "LASTNAME", typeof(string), "ANSWER", typeof(string));
                foreach (KeyValuePair<string, string> p in v)
                {
                    XElement u = UserById(p.Key);
                    dt.Rows.Add(p.Key, (string)u.Attribute("FSN"), (string)u.Attribute("LSN"), p.Value);
                }
            }
            else
            {
                dt = Table("DS", "ANSWER", typeof(string), "COUNT", typeof(int));
                foreach (IGrouping<string, string> g in v.Values.GroupBy(a => a).OrderBy(g => g.Key))
                    dt.Rows.Add(g.Key, g.Count());
            }
            return Code(0).Set(dt.DataSet);
        }
        #endregion
    }
}

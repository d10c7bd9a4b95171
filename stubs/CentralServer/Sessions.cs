// Stand-in for the central server: class sessions (start, join, detach, stop) and the session
// data pump (SES, TRN 100) that relays each item to the other members in message-id order.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        /// <summary>
        /// The running session of each class and, per class, the last message id handed out;
        /// ids keep growing across sessions, so an id a client still holds is never reused.
        /// </summary>
        readonly Dictionary<Guid, Session> sessions = new Dictionary<Guid, Session>();
        readonly Dictionary<Guid, int> lastMid = new Dictionary<Guid, int>();

        sealed class Session
        {
            public bool Active = true;
            public DateTime Started = DateTime.Now;
            public bool Media;
            public readonly Dictionary<Guid, Member> Members = new Dictionary<Guid, Member>();
            public readonly List<Item> Items = new List<Item>();
        }

        sealed class Member
        {
            public Node Node;
            public int Role;
            public int Control;
            public int Group;
            public int JoinMid;
        }

        /// <summary>
        /// One relayed item with the routing the sender's OBJ carried: a target node (TOID), a
        /// class role (TOT), a group (TOG), and whether it is volatile (VOL, not kept for those
        /// who join later).
        /// </summary>
        sealed class Item
        {
            public int Mid;
            public Guid From;
            public string Xml;
            public string ToId;
            public int ToType;
            public int ToGroup;
            public bool Volatile;
        }

        Session ActiveSession(Guid cid)
        {
            Session s;
            return sessions.TryGetValue(cid, out s) && s.Active ? s : null;
        }

        bool InSession(Guid cid)
        {
            return ActiveSession(cid) != null;
        }

        bool InSession(Guid cid, string uid)
        {
            Session s = ActiveSession(cid);
            return s != null && s.Members.Values.Any(m => Same(m.Node.Uid, uid));
        }

        /// <summary>
        /// A node that signs off leaves every session and monitor session it was in.
        /// </summary>
        void EndMemberships(Node n)
        {
            foreach (Session s in sessions.Values)
                s.Members.Remove(n.Id);
            foreach (Monitor m in monitors.Values.Where(m => m.Teacher == n).ToList())
                EndMonitor(m);
        }

        int NextMid(Guid cid)
        {
            int mid;
            lastMid.TryGetValue(cid, out mid);
            return lastMid[cid] = mid + 1;
        }

        /// <summary>
        /// TRN 16 start (class owner only), 17 join, 18 detach, 19 stop (owner only). Start and
        /// join answer with the member's class role (DCT), control (RCI), the poll intervals, the
        /// class's current message id and the session's media flag.
        /// </summary>
        Reply SessionControl(XElement t, int trn)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            Guid cid = (Guid)c.Attribute("CID");
            int role = Role(c, n.Uid);
            Session s = ActiveSession(cid);
            switch (trn)
            {
                case 16:
                    if (role != UserType.TEACHER)
                        return Code(Errors.ERR_SESSION_NOT_ALLOWED);
                    if (s == null)
                        sessions[cid] = s = new Session { Media = Bool(t, Config.MED_STR) == true };
                    break;
                case 17:
                    if (s == null)
                        return Code(Errors.ERR_SESSION_NOT_STARTED);
                    XElement member = c.Elements("MEMBER").FirstOrDefault(m => Same((string)m.Attribute("UID"), n.Uid));
                    if (member != null && (bool?)member.Attribute("BLK") == true)
                        return Code(Errors.ERR_SESSION_NOT_ALLOWED);
                    break;
                case 18:
                    if (s != null)
                        s.Members.Remove(n.Id);
                    return Code(0);
                default:
                    if (role != UserType.TEACHER)
                        return Code(Errors.ERR_HIGHER_AUTHORITY_REQUIRED);
                    if (s != null)
                        s.Active = false;
                    votes.Remove(cid);
                    return Code(0);
            }
            int mid;
            lastMid.TryGetValue(cid, out mid);
            Member me = new Member { Node = n, Role = role, Control = role == UserType.TEACHER ? 1 : 0, JoinMid = mid };
            s.Members[n.Id] = me;
            return Code(0).Dat(Config.DCT_STR, me.Role, Config.RCI_STR, me.Control, Config.SWT_STR, (int?)inst.Attribute("SWT") ?? 100,
                Config.RWT_STR, (int?)inst.Attribute("RWT") ?? 1000, Config.MID_STR, mid, Config.MED_STR, s.Media,
                Config.DML_STR, (int?)inst.Attribute("DML") ?? 30);
        }

        /// <summary>
        /// The pump: keeps the OBJ items the member sends, each with the class's next message id,
        /// and answers with the items after the member's MID meant for it, in id order. STS False
        /// tells a member the session is over (or it is no longer in it).
        /// </summary>
        Reply SessionData(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            Guid cid = Id(t, Config.CID_STR);
            Session s = ActiveSession(cid);
            Member me;
            if (s == null || !s.Members.TryGetValue(n.Id, out me))
                return Pump(Int(t, Config.MID_STR), false);
            me.Group = Int(t, Config.MYG_STR);
            foreach (XElement obj in t.Elements(Config.OBJ_STR))
            {
                XElement data = obj.Elements().FirstOrDefault();
                if (data == null)
                    continue;
                s.Items.Add(new Item
                {
                    Mid = NextMid(cid), From = n.Id, Xml = data.ToString(SaveOptions.DisableFormatting),
                    ToId = (string)obj.Attribute("TOID"), ToType = (int?)obj.Attribute("TOT") ?? 0,
                    ToGroup = (int?)obj.Attribute("TOG") ?? 0, Volatile = (bool?)obj.Attribute("VOL") == true
                });
            }
            int seen = Int(t, Config.MID_STR);
            int mid;
            lastMid.TryGetValue(cid, out mid);
            Reply r = Pump(mid, true);
            foreach (Item item in s.Items.Where(i => i.Mid > seen && i.From != n.Id && For(i, me)))
            {
                r.W.WriteStartElement(Config.OBJ_STR);
                r.W.WriteAttributeString(Config.MID_STR, item.Mid.ToString());
                r.W.WriteRaw(item.Xml);
                r.W.WriteEndElement();
            }
            return r;
        }

        /// <summary>
        /// The pump's reply root: RET, MID, STS in that order (the client reads them by position).
        /// </summary>
        static Reply Pump(int mid, bool inSession)
        {
            Reply r = Code(0);
            r.W.WriteAttributeString(Config.MID_STR, mid.ToString());
            r.W.WriteAttributeString(Config.STS_STR, inSession.ToString());
            return r;
        }

        static bool For(Item i, Member m)
        {
            if (i.Volatile && i.Mid <= m.JoinMid)
                return false;
            if (!string.IsNullOrEmpty(i.ToId))
                return Same(i.ToId, m.Node.Id.ToString()) || Same(i.ToId, m.Node.Uid);
            if (i.ToType != 0 && i.ToType != m.Role)
                return false;
            return i.ToGroup == 0 || i.ToGroup == m.Group || m.Role == UserType.TEACHER;
        }

        /// <summary>
        /// The session's owner and its members, as the member nodes came.
        /// </summary>
        Reply SessionUsers(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            int flags = Int(t, Config.UFS_STR);
            bool participants = (flags & UserType.Participant) != 0;
            bool teachers = (flags & (UserType.Participant << 1)) != 0 || !participants;
            DataTable dt = Table("DS", "NodeID", typeof(string), "DUserID", typeof(string), "FirstName", typeof(string),
                "LastName", typeof(string), "RoleTypeID", typeof(int), "DClassUserTypeID", typeof(int), "GroupNo", typeof(int));
            Session s = ActiveSession((Guid)c.Attribute("CID"));
            if (s != null)
                foreach (Member m in s.Members.Values.Where(m => m.Role == UserType.TEACHER ? teachers : participants))
                    dt.Rows.Add(m.Node.Id.ToString(), m.Node.Uid, (string)m.Node.User.Attribute("FSN"), (string)m.Node.User.Attribute("LSN"),
                        m.Control, m.Role, m.Group);
            return Code(0).Set(dt.DataSet);
        }

        Reply SessionDuration(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            Session s = ActiveSession((Guid)c.Attribute("CID"));
            if (s == null)
                return Code(Errors.ERR_SESSION_NOT_STARTED);
            return Code(0).Dat(Config.STA_STR, s.Started, Config.NOW_STR, DateTime.Now);
        }

        /// <summary>
        /// TRN 21: the nodes (PTC NID) that hold control from now on; everyone else loses it.
        /// </summary>
        Reply SessionControlList(XElement t)
        {
            Session s;
            Reply refused = OwnersSession(t, out s);
            if (refused != null)
                return refused;
            HashSet<string> inControl = new HashSet<string>(t.Elements(Config.PTC_STR).Select(p => Str(p, Config.NID_STR)), StringComparer.OrdinalIgnoreCase);
            foreach (Member m in s.Members.Values)
                m.Control = inControl.Contains(m.Node.Id.ToString()) ? 1 : 0;
            return Code(0);
        }

        /// <summary>
        /// TRN 65: the group number (GNO) of each node (NID) named.
        /// </summary>
        Reply SessionGroups(XElement t)
        {
            Session s;
            Reply refused = OwnersSession(t, out s);
            if (refused != null)
                return refused;
            foreach (XElement g in t.Elements(Config.GRP_STR))
            {
                Member m;
                if (s.Members.TryGetValue(Id(g, Config.NID_STR), out m))
                    m.Group = Int(g, Config.GNO_STR);
            }
            return Code(0);
        }

        Reply OwnersSession(XElement t, out Session s)
        {
            s = null;
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, true, out n, out c);
            if (refused != null)
                return refused;
            s = ActiveSession((Guid)c.Attribute("CID"));
            return s == null ? Code(Errors.ERR_SESSION_NOT_STARTED) : null;
        }
    }
}

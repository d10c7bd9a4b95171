// Stand-in for the central server: connection check, sign-on/off, passwords, sign-up and the
// update version, answered from the users and institution of the data file.
using System;
using System.Data;
using System.Linq;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        bool KnownInstitution(XElement t)
        {
            return Same(Str(t, "SNM"), (string)inst.Attribute("SNM"));
        }

        string ServerVersion
        {
            get { return (string)inst.Attribute("VRS"); }
        }

        Reply ComCheck(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            return Code(0).Dat(NordeDorTags.VERSION_COMPONENT, ServerVersion);
        }

        /// <summary>
        /// The password hash the client sends (NordeDorCrypto.GetHased): a user of the data file
        /// carries the password in PWD, a user who signed up or changed it the hash in PWH.
        /// </summary>
        static bool PasswordMatches(XElement user, string hash)
        {
            string stored = (string)user.Attribute("PWH") ?? NordeDorCrypto.GetHased((string)user.Attribute("PWD") ?? "");
            return stored == hash;
        }

        Reply SignOn(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            XElement user = UserById(Str(t, "UID"));
            if (user == null)
                return Code(Errors.WARN_NO_DUSER_RECORD);
            if (!PasswordMatches(user, Str(t, "PWD")))
                return Code(Errors.WARN_INVALID_PASSWORD);
            Node old = nodes.Values.FirstOrDefault(n => n.User == user);
            if (old != null)
            {
                // Signed on elsewhere: the client asks the user and comes back with OVR True.
                if (Bool(t, "OVR") != true)
                    return Code(Errors.WARN_ALREADY_SIGNED_IN);
                nodes.Remove(old.Id);
                EndMemberships(old);
            }
            Node node = new Node { User = user };
            nodes[node.Id] = node;

            Reply r = Code(0);
            r.W.WriteStartElement(Config.DAT_STR);
            r.W.WriteAttributeString("NID", node.Id.ToString());
            foreach (string name in new[] { "UID", "FSN", "LSN", "MII", "DUT" })
                r.W.WriteAttributeString(name, (string)user.Attribute(name) ?? (name == "DUT" ? "0" : ""));
            r.W.WriteAttributeString("MCP", (bool?)user.Attribute("MCP") == true ? "1" : "0");
            r.W.WriteAttributeString("MOD", (string)inst.Attribute("MOD") ?? "");
            // Licence flags (sessions, monitoring, monitoring plus, audio capture): this
            // stand-in holds no licence, so every one of them is refused, always.
            r.W.WriteAttributeString("LKV", false.ToString());
            r.W.WriteAttributeString("LKM", false.ToString());
            r.W.WriteAttributeString("MOP", false.ToString());
            r.W.WriteAttributeString("AUC", false.ToString());
            r.W.WriteAttributeString("VRS", ServerVersion);
            r.W.WriteAttributeString("AUT", "0");
            r.W.WriteAttributeString("MED", "0");
            r.W.WriteAttributeString("AUM", ((bool?)user.Attribute("AUM") == true).ToString());
            r.W.WriteAttributeString("ATK", node.Token.ToString());
            r.W.WriteEndElement();
            r.W.WriteStartElement("PREFERENCES");
            XElement prefs = user.Element("PREFERENCES");
            if (prefs != null)
                r.W.WriteRaw(string.Concat(prefs.Nodes()));
            r.W.WriteEndElement();
            return r;
        }

        /// <summary>
        /// Keeps the preferences the client sends back for its next sign-on and ends the node.
        /// </summary>
        Reply SignOff(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            XElement prefs = t.Element("PREFERENCES");
            if (prefs != null && prefs.HasElements)
            {
                n.User.SetElementValue("PREFERENCES", null);
                n.User.Add(new XElement(prefs));
                Save();
            }
            nodes.Remove(n.Id);
            EndMemberships(n);
            return Code(0);
        }

        Reply ChangePassword(XElement t)
        {
            Node n = NodeOf(t);
            if (n == null)
                return Code(Errors.ERR_NO_NODE);
            if (!PasswordMatches(n.User, Str(t, "OPW")))
                return Code(Errors.ERR_INVALID_OLD_ZFIELD);
            n.User.SetAttributeValue("PWD", null);
            n.User.SetAttributeValue("PWH", Str(t, "NPW"));
            n.User.SetAttributeValue("MCP", null);
            Save();
            return Code(0);
        }

        /// <summary>
        /// The sign-up fields the institution requires (DEX rows with FieldName), or
        /// WARN_OE_DUSER_DISABLED when it takes no sign-ups.
        /// </summary>
        Reply FieldInfo(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            if ((bool?)inst.Attribute("SIGNUP") != true)
                return Code(Errors.WARN_OE_DUSER_DISABLED);
            DataTable dt = Table("DS", "FieldName", typeof(string));
            foreach (XElement f in inst.Elements("FIELD"))
                dt.Rows.Add((string)f.Attribute("NAM"));
            return Code(0).Set(dt.DataSet);
        }

        Reply SignUpUser(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            if ((bool?)inst.Attribute("SIGNUP") != true)
                return Code(Errors.WARN_OE_DUSER_DISABLED);
            string uid = Str(t, "UID");
            if (uid.Length == 0 || Str(t, "PWD").Length == 0)
                return Code(Errors.ERR_MISSING_REQURIED_FIELD);
            if (UserById(uid) != null)
                return Code(Errors.WARN_DUSER_ALLREADYEXISTS);
            XElement user = new XElement("USER", new XAttribute("UID", uid.ToLowerInvariant()),
                new XAttribute("PWH", Str(t, "PWD")));
            foreach (string name in new[] { "FSN", "LSN", "MII", "EMA", "SID", "DUT" })
                user.SetAttributeValue(name, Str(t, name));
            db.Add(user);
            Save();
            return Code(0);
        }

        /// <summary>
        /// The version the updater should be on: the deployment group's (DPG) if the data file
        /// names one, else the institution's.
        /// </summary>
        Reply UpdateVersion(XElement t)
        {
            if (!KnownInstitution(t))
                return Code(Errors.WARN_INVALID_INSTID_OR_SHORTNAME);
            XElement group = inst.Elements("DEPLOY").FirstOrDefault(d => (string)d.Attribute("DPG") == Str(t, "DPG"));
            return Code(0).Dat("VER", (string)(group ?? inst).Attribute("UPD"));
        }
    }
}

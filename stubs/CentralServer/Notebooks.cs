// Stand-in for the central server: notebooks, images and audio the clients store and fetch
// (whole or in chunks). An index in the data file, the bytes under the data folder.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ServerStandIn
{
    public partial class CentralServer
    {
        /// <summary>
        /// Uploads still coming in, by their REF (notebook) or TID (image): the chunks by NUM.
        /// </summary>
        readonly Dictionary<string, SortedDictionary<int, byte[]>> uploads = new Dictionary<string, SortedDictionary<int, byte[]>>();

        #region Notebooks
        IEnumerable<XElement> Notebooks(Guid cid)
        {
            return db.Elements("NOTEBOOK").Where(b => (Guid)b.Attribute("CID") == cid);
        }

        XElement NotebookOf(Guid cid, string uid, string name)
        {
            return Notebooks(cid).FirstOrDefault(b => Same((string)b.Attribute("UID"), uid) && (string)b.Attribute("NBN") == name);
        }

        /// <summary>
        /// The user's own notebooks in the class and, for a member, the owner's, which are shared
        /// with the class.
        /// </summary>
        IEnumerable<XElement> VisibleNotebooks(XElement c, string uid)
        {
            string owner = (string)c.Attribute("OWN");
            return Notebooks((Guid)c.Attribute("CID")).Where(b => Same((string)b.Attribute("UID"), uid) || Same((string)b.Attribute("UID"), owner));
        }

        DataSet NotebookSet(XElement c, IEnumerable<XElement> books)
        {
            DataTable dt = Table("DS", "NOTEBOOKNAME", typeof(string), "DCLASSID", typeof(string), "DUSERID", typeof(string),
                "OWNER", typeof(string), "SHARED", typeof(bool), "CREATEDATE", typeof(DateTime), "MODDATE", typeof(DateTime), "SIZE", typeof(int));
            foreach (XElement b in books)
                dt.Rows.Add((string)b.Attribute("NBN"), (string)c.Attribute("CID"), (string)b.Attribute("UID"), (string)b.Attribute("UID"),
                    Same((string)b.Attribute("UID"), (string)c.Attribute("OWN")), (DateTime)b.Attribute("CRE"), (DateTime)b.Attribute("MOD"),
                    (int)b.Attribute("SIZE"));
            return dt.DataSet;
        }

        Reply NotebookList(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            return Code(0).Set(NotebookSet(c, VisibleNotebooks(c, n.Uid)));
        }

        /// <summary>
        /// A DEX row for the notebook NBN when its text holds SST (any case), no row otherwise.
        /// </summary>
        Reply NotebookHasText(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            XElement b = NotebookFor(c, n, Str(t, "NBN"), Bool(t, "SHR") == true);
            string text = Str(t, "SST");
            bool found = b != null && text.Length > 0 &&
                File.ReadAllText(Blob((string)b.Attribute("KEY")), Encoding.UTF8).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0;
            return Code(0).Set(NotebookSet(c, found ? new[] { b } : new XElement[0]));
        }

        /// <summary>
        /// The notebook a request names: the user's own, or with share the class owner's.
        /// </summary>
        XElement NotebookFor(XElement c, Node n, string name, bool share)
        {
            return NotebookOf((Guid)c.Attribute("CID"), share ? (string)c.Attribute("OWN") : n.Uid, name);
        }

        Reply NotebookExists(XElement t, bool anyOwner)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            string name = Str(t, "NBN");
            bool exists = anyOwner ? Notebooks((Guid)c.Attribute("CID")).Any(b => (string)b.Attribute("NBN") == name)
                                   : NotebookFor(c, n, name, false) != null;
            return Code(0).Dat("EXS", exists ? 1 : 0);
        }

        /// <summary>
        /// The whole notebook in BIN, or (chunked) RQL characters of it from RQO, base64 of their
        /// UTF-8 bytes; the client stops at the first chunk shorter than it asked for.
        /// </summary>
        Reply GetNotebook(XElement t, bool chunked)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            XElement b = NotebookFor(c, n, Str(t, "NBN"), Bool(t, "SHR") == true);
            if (b == null)
                return Code(Errors.ERR_NO_NOTEBOOK);
            string text = File.ReadAllText(Blob((string)b.Attribute("KEY")), Encoding.UTF8);
            string version = (string)b.Attribute("VRS");
            if (chunked)
            {
                int from = Math.Min(Math.Max(Int(t, "RQO"), 0), text.Length);
                int length = Math.Min(Math.Max(Int(t, "RQL"), 0), text.Length - from);
                return Code(0).Bin(Encoding.UTF8.GetBytes(text.Substring(from, length)), "VRS", version);
            }
            Reply r = Code(0);
            r.W.WriteStartElement("BIN");
            r.W.WriteAttributeString("VRS", version);
            r.W.WriteAttributeString("LEN", text.Length.ToString());
            r.W.WriteRaw(XDocument.Parse(text).Root.ToString(SaveOptions.DisableFormatting));
            r.W.WriteEndElement();
            return r;
        }

        /// <summary>
        /// One chunk NUM of TOT of a notebook save (REF ties them together); the last one stores
        /// the notebook. TutorAM saves go by the class owner into the space of the user UID.
        /// </summary>
        Reply PutNotebook(XElement t, bool forUser)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, forUser, out n, out c);
            if (refused != null)
                return refused;
            string uid = forUser ? Str(t, "UID") : n.Uid;
            if (forUser && Role(c, uid) == 0)
                return Code(Errors.ERR_NO_DUSER);
            byte[] chunk;
            try
            {
                chunk = Convert.FromBase64String((string)t.Element(Config.DAT_STR) ?? "");
            }
            catch (FormatException)
            {
                return Code(Errors.ERR_INVALID_REQUEST);
            }
            byte[] whole = Collect("nb:" + Str(t, "REF"), Int(t, Config.NUM_STR), Int(t, "TOT"), chunk);
            if (whole == null)
                return Code(0);
            Encoding enc = Bool(t, "ENC") == true ? Encoding.ASCII : Encoding.UTF8;
            string name = Str(t, "NBN");
            Guid cid = (Guid)c.Attribute("CID");
            XElement b = NotebookOf(cid, uid, name);
            if (b == null)
            {
                b = new XElement("NOTEBOOK", new XAttribute("CID", cid), new XAttribute("UID", uid), new XAttribute("NBN", name),
                    new XAttribute("CRE", DateTime.Now), new XAttribute("KEY", "nb-" + Guid.NewGuid()));
                db.Add(b);
            }
            File.WriteAllText(Blob((string)b.Attribute("KEY")), enc.GetString(whole), Encoding.UTF8);
            b.SetAttributeValue("MOD", DateTime.Now);
            b.SetAttributeValue("SIZE", whole.Length);
            b.SetAttributeValue("VRS", Str(t, "VRS"));
            b.SetAttributeValue("NBT", Int(t, "NBT"));
            Save();
            return Code(0);
        }

        /// <summary>
        /// Adds chunk num of total to the upload key; returns all bytes in order once every chunk
        /// is in, else null.
        /// </summary>
        byte[] Collect(string key, int num, int total, byte[] chunk)
        {
            SortedDictionary<int, byte[]> parts;
            if (!uploads.TryGetValue(key, out parts))
                uploads[key] = parts = new SortedDictionary<int, byte[]>();
            parts[num] = chunk;
            if (parts.Count < total)
                return null;
            uploads.Remove(key);
            return parts.Values.SelectMany(p => p).ToArray();
        }

        Reply RenameNotebook(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            XElement b = NotebookFor(c, n, Str(t, "NBN"), false);
            if (b == null)
                return Code(Errors.ERR_NO_NOTEBOOK);
            if (NotebookFor(c, n, Str(t, "NNB"), false) != null)
                return Code(Errors.WARN_NOTEBOOK_EXISTS);
            b.SetAttributeValue("NBN", Str(t, "NNB"));
            Save();
            return Code(0);
        }

        Reply DeleteNotebook(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            XElement b = NotebookFor(c, n, Str(t, "NBN"), false);
            if (b == null)
                return Code(Errors.ERR_NO_NOTEBOOK);
            File.Delete(Blob((string)b.Attribute("KEY")));
            b.Remove();
            Save();
            return Code(0);
        }

        /// <summary>
        /// Copies the user's notebook NBN of class CID into class NCI as NNB.
        /// </summary>
        Reply CopyNotebook(XElement t)
        {
            XElement c;
            Node n;
            Reply refused = ClassOfNode(t, false, out n, out c);
            if (refused != null)
                return refused;
            XElement b = NotebookFor(c, n, Str(t, "NBN"), false);
            if (b == null)
                return Code(Errors.ERR_NO_NOTEBOOK);
            XElement target = ClassById(Id(t, "NCI"));
            if (target == null || Role(target, n.Uid) == 0)
                return Code(Errors.ERR_NO_CLASS);
            if (NotebookFor(target, n, Str(t, "NNB"), false) != null)
                return Code(Errors.WARN_NOTEBOOK_EXISTS);
            XElement copy = new XElement(b);
            copy.SetAttributeValue("CID", (Guid)target.Attribute("CID"));
            copy.SetAttributeValue("NBN", Str(t, "NNB"));
            copy.SetAttributeValue("CRE", DateTime.Now);
            copy.SetAttributeValue("KEY", "nb-" + Guid.NewGuid());
            File.Copy(Blob((string)b.Attribute("KEY")), Blob((string)copy.Attribute("KEY")));
            db.Add(copy);
            Save();
            return Code(0);
        }
        #endregion

        #region Images
        XElement ImageOf(Guid did)
        {
            return db.Elements("IMAGE").FirstOrDefault(i => (Guid)i.Attribute("DID") == did);
        }

        /// <summary>
        /// By DID, or by checksum, height, width and length (then DID names the one found).
        /// </summary>
        Reply ImageExists(XElement t, bool byChecksum)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            if (!byChecksum)
                return Code(0).Dat("EXS", ImageOf(Id(t, "DID")) != null ? 1 : 0);
            XElement img = db.Elements("IMAGE").FirstOrDefault(i => new[] { "CHK", "HEI", "WID", "LEN" }.All(a => (string)i.Attribute(a) == Str(t, a)));
            return img == null ? Code(0).Dat("EXS", 0) : Code(0).Dat("EXS", 1, "DID", (string)img.Attribute("DID"));
        }

        /// <summary>
        /// An image whole (base64 in TRN) or in packets of one TID, NUM of TOT.
        /// </summary>
        Reply PutImage(XElement t, bool packets)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            byte[] data;
            try
            {
                data = Convert.FromBase64String(t.Value);
            }
            catch (FormatException)
            {
                return Code(Errors.ERR_INVALID_REQUEST);
            }
            if (packets)
                data = Collect("img:" + Str(t, "TID"), Int(t, Config.NUM_STR), Int(t, "TOT"), data);
            if (data == null)
                return Code(0);
            if (data.Length != Int(t, "LEN"))
                return Code(Errors.ERR_IMAGE_LOAD);
            Guid did = Id(t, "DID");
            File.WriteAllBytes(Blob("img-" + did), data);
            XElement img = ImageOf(did);
            if (img == null)
                db.Add(img = new XElement("IMAGE", new XAttribute("DID", did)));
            foreach (string a in new[] { "CHK", "HEI", "WID", "LEN" })
                img.SetAttributeValue(a, Str(t, a));
            Save();
            return Code(0);
        }

        Reply GetImage(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid did = Id(t, "DID");
            if (ImageOf(did) == null)
                return Code(Errors.ERR_DIMAGE_NOT_FOUND);
            return Code(0).Bin(File.ReadAllBytes(Blob("img-" + did)));
        }
        #endregion

        #region Audio
        XElement AudioOf(Guid aid)
        {
            return db.Elements("AUDIO").FirstOrDefault(a => (Guid)a.Attribute("AID") == aid);
        }

        string Nugget(Guid aid, int n)
        {
            return Blob("aud-" + aid + "-" + n);
        }

        /// <summary>
        /// The recording's header (class GID, codec, bitrate, nugget size and count, file size)
        /// before its nuggets come.
        /// </summary>
        Reply StartAudio(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid aid = Id(t, "AID");
            XElement old = AudioOf(aid);
            if (old != null)
                old.Remove();
            XElement a = new XElement("AUDIO", new XAttribute("AID", aid));
            foreach (string name in new[] { "GID", "COD", "BIT", "SIZ", "TOT", "FSZ" })
                a.SetAttributeValue(name, Str(t, name));
            db.Add(a);
            Save();
            return Code(0);
        }

        Reply PutAudio(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid aid = Id(t, "AID");
            if (AudioOf(aid) == null)
                return Code(Errors.ERR_DAUDIO_RECORD_NOT_FOUND);
            byte[] data;
            try
            {
                data = Convert.FromBase64String(t.Value);
            }
            catch (FormatException)
            {
                return Code(Errors.ERR_INVALID_REQUEST);
            }
            if (data.Length != Int(t, "LEN"))
                return Code(Errors.ERR_INVALID_REQUEST);
            File.WriteAllBytes(Nugget(aid, Int(t, Config.NUM_STR)), data);
            return Code(0);
        }

        /// <summary>
        /// TOT: how many nuggets, from the first on, are stored.
        /// </summary>
        Reply AudioExists(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid aid = Id(t, "AID");
            if (AudioOf(aid) == null)
                return Code(Errors.ERR_DAUDIO_RECORD_NOT_FOUND);
            int count = 0;
            while (File.Exists(Nugget(aid, count)))
                count++;
            return Code(0).Dat("TOT", count);
        }

        /// <summary>
        /// TOT nuggets from NNUM on, joined, in one BIN.
        /// </summary>
        Reply GetAudio(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid aid = Id(t, "AID");
            int first = Int(t, "NNUM");
            List<byte> data = new List<byte>();
            for (int i = first; i < first + Math.Max(Int(t, "TOT"), 1) && File.Exists(Nugget(aid, i)); i++)
                data.AddRange(File.ReadAllBytes(Nugget(aid, i)));
            if (AudioOf(aid) == null || !File.Exists(Nugget(aid, first)))
                return Code(Errors.ERR_DAUDIO_RECORD_NOT_FOUND);
            return Code(0).Bin(data.ToArray());
        }

        Reply DeleteAudio(XElement t)
        {
            if (NodeOf(t) == null)
                return Code(Errors.ERR_NO_NODE);
            Guid aid = Id(t, "AID");
            XElement a = AudioOf(aid);
            if (a == null)
                return Code(Errors.ERR_DAUDIO_RECORD_NOT_FOUND);
            for (int i = 0; File.Exists(Nugget(aid, i)); i++)
                File.Delete(Nugget(aid, i));
            a.Remove();
            Save();
            return Code(0);
        }
        #endregion
    }
}

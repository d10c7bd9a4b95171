using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// The offline work groups of a class as the server keeps them (SaveGroups / GetGroups):
    /// GLST with one GRP per group.
    /// </summary>
    [XmlRoot(ElementName = "GLST")]
    public class StoredGroups
    {
        public StoredGroups()
        {
            groupsList = new List<GroupList>();
        }

        [XmlElement(ElementName = "GRP")]
        public List<GroupList> groupsList { get; set; }

        public void AddGroupList(GroupList group)
        {
            groupsList.Add(group);
        }

        /// <summary>
        /// The groups as XML without a declaration, or "" when they cannot be written.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();
            try
            {
                using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
                {
                    XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                    ns.Add("", "");
                    new XmlSerializer(typeof(StoredGroups)).Serialize(writer, this, ns);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return string.Empty;
            }
            return sb.ToString();
        }

        /// <summary>
        /// Reads what Serialize wrote. Empty text gives no groups; text that is not groups throws.
        /// </summary>
        public static StoredGroups Load(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return new StoredGroups();
            using (XmlTextReader reader = new XmlTextReader(new StringReader(xml)) { XmlResolver = null })
            {
                return (StoredGroups)new XmlSerializer(typeof(StoredGroups)).Deserialize(reader);
            }
        }
    }
}

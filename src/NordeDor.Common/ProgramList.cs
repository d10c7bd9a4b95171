using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// The program list a blocking plan sends to the workstations (block list or allow list,
    /// depending on the plan's state), with the plan's two options.
    /// </summary>
    [Serializable]
    [XmlRoot("PROGLIST")]
    public class ProgramList
    {
        public ProgramList()
        {
            programs = new ArrayList();
        }

        /// <summary>
        /// The ProgramListing items.
        /// </summary>
        [XmlArray("PROGS")]
        [XmlArrayItem("PROG", typeof(ProgramListing))]
        public ArrayList programs { get; set; }

        [XmlAttribute("AGD")]
        public bool UseAdvanceGameDetection { get; set; }

        [XmlAttribute("BMA")]
        public bool UseBlockModernApps { get; set; }

        /// <summary>
        /// The internal names, comma separated, for the log.
        /// </summary>
        [XmlIgnore]
        public string ProgramListString
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                foreach (ProgramListing pl in programs)
                {
                    if (sb.Length > 0)
                        sb.Append(", ");
                    sb.Append(pl.progInternalName);
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// A deep copy.
        /// </summary>
        public ProgramList Copy()
        {
            return XmlDeserialize(XmlSerialize(this));
        }

        public static string XmlSerialize(ProgramList list)
        {
            return PolicyXml.Serialize(list);
        }

        public static ProgramList XmlDeserialize(string xml)
        {
            return PolicyXml.Deserialize<ProgramList>(xml);
        }
    }

    /// <summary>
    /// XmlSerializer round trips (no declaration, no namespaces) for the plan and list types.
    /// </summary>
    internal static class PolicyXml
    {
        internal static string Serialize<T>(T value)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                ns.Add("", "");
                new XmlSerializer(typeof(T)).Serialize(writer, value, ns);
            }
            return sb.ToString();
        }

        internal static T Deserialize<T>(string xml)
        {
            using (XmlTextReader reader = new XmlTextReader(new StringReader(xml)) { XmlResolver = null })
            {
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
            }
        }
    }
}

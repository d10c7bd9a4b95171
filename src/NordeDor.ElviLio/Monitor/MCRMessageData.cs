namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.IO;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;
    using NordeDor.ElviLio.Graphics;

    /// <summary>
    /// One monitor message between instructor and workstations. MCRClass queues it, writes it with
    /// xmlSerialize as the child of an OBJ element of the MCR data request, and reads the server's
    /// OBJ children back with xmlDeserialize. The payload element names its type.
    /// </summary>
    [Serializable]
    [XmlRoot(ElementName = "MCRMSG")]
    public class MCRMessageData
    {
        /// <summary>
        /// Further command numbers, following MonitorCommand.
        /// </summary>
        public enum MessageType
        {
            UPDATE_AGENT = 17,
            DEMO_FRAME_UPDATE = 18,
            DEMO_STARTSTOP = 19
        }

        [XmlAttribute(AttributeName = "FROM")]
        public Guid gFromWho;
        [XmlAttribute(AttributeName = "FROMTYPE")]
        public int nFromWhoType;
        [XmlAttribute(AttributeName = "TO")]
        public Guid gToWho;
        [XmlAttribute(AttributeName = "TOTYPE")]
        public int nToWhoType;
        [XmlAttribute(AttributeName = "CMD")]
        public int nMCRCommand;

        [XmlElement(ElementName = "WKSST", Type = typeof(MonitorEventWksState))]
        [XmlElement(ElementName = "FILEGRP", Type = typeof(MonitorEventFileGroup))]
        [XmlElement(ElementName = "APPPKG", Type = typeof(MonitorEventAppPackage))]
        [XmlElement(ElementName = "SHUTDOWN", Type = typeof(MonitorEventShutDown))]
        [XmlElement(ElementName = "URL", Type = typeof(MonitorEventURL))]
        [XmlElement(ElementName = "IMAGE", Type = typeof(MonitorEventImage))]
        [XmlElement(ElementName = "RCSTART", Type = typeof(MonitorEventRCStart))]
        [XmlElement(ElementName = "RCKA", Type = typeof(MonitorEventRCKeepAlive))]
        [XmlElement(ElementName = "RCKAACK", Type = typeof(MonitorEventRCKeepAliveAck))]
        [XmlElement(ElementName = "RCFRAME", Type = typeof(MonitorEventRCFrame))]
        [XmlElement(ElementName = "RCINPUT", Type = typeof(MonitorEventRCInputPackage))]
        [XmlElement(ElementName = "MCHAT", Type = typeof(MonitorChat))]
        [XmlElement(ElementName = "MCHATS", Type = typeof(MonitorChatGroup))]
        [XmlElement(ElementName = "MDEMO", Type = typeof(MonitorDemoMode))]
        [XmlElement(ElementName = "FRAME", Type = typeof(Frame))]
        public object oData;

        public MCRMessageData()
        {
        }

        public MCRMessageData(int nCommand, object data)
        {
            nMCRCommand = nCommand;
            oData = data;
        }

        public MCRMessageData(int nToWhoTypeIn, int nCommand, object data)
            : this(nCommand, data)
        {
            nToWhoType = nToWhoTypeIn;
        }

        public MCRMessageData(Guid gToWhoIn, int nCommand, object data)
            : this(nCommand, data)
        {
            gToWho = gToWhoIn;
        }

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(MCRMessageData));

        public static string xmlSerialize(MCRMessageData msg)
        {
            return MonitorXml.Serialize(Serializer, msg);
        }

        public static MCRMessageData xmlDeserialize(string xml)
        {
            return (MCRMessageData)MonitorXml.Deserialize(Serializer, xml);
        }
    }

    /// <summary>
    /// XML text of the monitor objects as the MCR calls carry it: no declaration, no namespaces.
    /// </summary>
    internal static class MonitorXml
    {
        public static string Serialize(XmlSerializer serializer, object o)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.OmitXmlDeclaration = true;
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add(string.Empty, string.Empty);
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                serializer.Serialize(writer, o, ns);
            }
            return sb.ToString();
        }

        public static object Deserialize(XmlSerializer serializer, string xml)
        {
            using (StringReader reader = new StringReader(xml))
            {
                return serializer.Deserialize(reader);
            }
        }
    }
}

namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Xml.Serialization;

    /// <summary>
    /// The poll the instructor puts to the monitored workstations. An empty one (no Poll) ends the
    /// current poll.
    /// </summary>
    [Serializable]
    [XmlRoot(ElementName = "MPOLL")]
    public class MonitorPoll
    {
        [XmlAttribute]
        public Guid UniqueID;
        public DPoll Poll;

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(MonitorPoll));

        public static string XmlSerialize(MonitorPoll poll)
        {
            return MonitorXml.Serialize(Serializer, poll);
        }

        public static MonitorPoll XmlDeserialize(string xml)
        {
            return (MonitorPoll)MonitorXml.Deserialize(Serializer, xml);
        }
    }
}

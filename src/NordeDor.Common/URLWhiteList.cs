using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// The addresses of a URL plan, as sent to the workstations.
    /// </summary>
    [Serializable]
    [XmlRoot("URLLIST")]
    public class URLWhiteList
    {
        public URLWhiteList()
        {
            urls = new List<UrlEntry>();
        }

        [XmlElement("URLE")]
        public List<UrlEntry> urls { get; set; }

        public static string xmlSerialize(URLWhiteList list)
        {
            return PolicyXml.Serialize(list);
        }

        public static URLWhiteList xmlDeserialize(string xml)
        {
            return PolicyXml.Deserialize<URLWhiteList>(xml);
        }
    }
}

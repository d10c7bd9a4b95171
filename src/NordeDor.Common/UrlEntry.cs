using System;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// One address pattern of a URL plan, e.g. "example.org" or "*.example.org".
    /// </summary>
    [Serializable]
    public class UrlEntry
    {
        [XmlAttribute("URL")]
        public string strUrlName { get; set; }

        /// <summary>
        /// Same as strUrlName.
        /// </summary>
        [XmlIgnore]
        public string urlEntry
        {
            get { return strUrlName; }
            set { strUrlName = value; }
        }

        public override string ToString()
        {
            return strUrlName;
        }
    }
}

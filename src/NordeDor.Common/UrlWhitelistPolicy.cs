using System;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// A URL filtering plan: state 2 allows only the addresses in exceptionList (state 1 denies
    /// them); 0 is a blank plan.
    /// </summary>
    [Serializable]
    [XmlRoot("URLPLAN")]
    public class UrlWhitelistPolicy : INAME
    {
        public UrlWhitelistPolicy()
        {
            policyName = string.Empty;
            exceptionList = new URLWhiteList();
        }

        [XmlAttribute("NAME")]
        public string policyName { get; set; }

        /// <summary>
        /// Same as policyName.
        /// </summary>
        [XmlIgnore]
        public string NAME
        {
            get { return policyName; }
            set { policyName = value; }
        }

        [XmlAttribute("STATE")]
        public int state { get; set; }

        [XmlElement("URLLIST")]
        public URLWhiteList exceptionList { get; set; }

        /// <summary>
        /// Shared and built-in plans may be viewed but not changed; never stored.
        /// </summary>
        [XmlIgnore]
        public bool ReadOnly { get; set; }

        /// <summary>
        /// A copy with its own address list.
        /// </summary>
        public UrlWhitelistPolicy Copy()
        {
            UrlWhitelistPolicy copy = xmlDeserialize(xmlSerialize(this));
            copy.ReadOnly = ReadOnly;
            return copy;
        }

        public override string ToString()
        {
            return policyName;
        }

        public static string xmlSerialize(UrlWhitelistPolicy policy)
        {
            return PolicyXml.Serialize(policy);
        }

        public static UrlWhitelistPolicy xmlDeserialize(string xml)
        {
            return PolicyXml.Deserialize<UrlWhitelistPolicy>(xml);
        }
    }
}

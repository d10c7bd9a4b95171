/*
 * Sends one filter flag as an XML command with root FLPI and an attribute of the same name.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "FLPI")]
    public class FilterPI : CommandsObject
    {
        /// <summary>
        /// Defaults to true, so the parameterless constructor, and XML that lacks the attribute,
        /// both mean filtering is on.
        /// </summary>
        private bool m_bFilter = true;

        [XmlAttribute(AttributeName = "FLPI")]
        public bool Filter
        {
            get { return m_bFilter; }
            set { m_bFilter = value; }
        }

        public FilterPI()
        {
            MyType = NordeDorType.FilterPI;
        }

        public FilterPI(bool bFilter)
        {
            MyType = NordeDorType.FilterPI;
            m_bFilter = bFilter;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

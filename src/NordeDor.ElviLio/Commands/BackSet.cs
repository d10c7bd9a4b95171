/*
 * Sends a page number and a Guid type as an XML command with root BKST and attributes PAGE and
 * TYPE. Page defaults to 0 and Type to Guid.Empty.
 */
using System;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "BKST")]
    public class BackSet : CommandsObject
    {
        private int m_nPage;

        private Guid m_gType = Guid.Empty;

        [XmlAttribute(AttributeName = "PAGE")]
        public int Page
        {
            get { return m_nPage; }
            set { m_nPage = value; }
        }

        [XmlAttribute(AttributeName = "TYPE")]
        public Guid Type
        {
            get { return m_gType; }
            set { m_gType = value; }
        }

        public BackSet()
        {
            MyType = NordeDorType.BackSet;
        }

        public BackSet(int nPage, Guid gType)
        {
            MyType = NordeDorType.BackSet;
            m_nPage = nPage;
            m_gType = gType;
        }

        /// <summary>
        /// Both values are value types, so the shallow copy is fully independent of the original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

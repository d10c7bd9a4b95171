/*
 * Carries board-sync state as an XML command with root MSNC: sync on/off, board index, page
 * number, a pinned flag and an optional time. Defaults are sync on, board 1, page 1, not pinned
 * and time -1. The time is held in one double that XML reaches only through the sActualTime
 * string, so its text format does not depend on the current culture.
 */
using System;
using System.Xml.Serialization;
using System.Globalization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "MSNC")]
    public class MBSync : CommandsObject
    {
        private bool m_BoardSynch = true;

        private int m_BoardIndex = 1;

        private int m_PageNum = 1;

        private bool m_Pinned = false;

        /// <summary>
        /// A negative value means no time. The default -1 makes sActualTime return null, and
        /// XmlSerializer omits an attribute whose value is null.
        /// </summary>
        protected double m_theTime = -1;

        [XmlAttribute(AttributeName = "BS")]
        public bool boardSynch
        {
            get
            {
                return m_BoardSynch;
            }
            set
            {
                m_BoardSynch = value;
            }
        }

        [XmlAttribute(AttributeName = "BI")]
        public int boardIndex
        {
            get
            {
                return m_BoardIndex;
            }
            set
            {
                m_BoardIndex = value;
            }
        }

        [XmlAttribute(AttributeName = "PG")]
        public int pageNum
        {
            get
            {
                return m_PageNum;
            }
            set
            {
                m_PageNum = value;
            }
        }

        [XmlAttribute(AttributeName = "PN")]
        public bool pinned
        {
            get
            {
                return m_Pinned;
            }
            set
            {
                m_Pinned = value;
            }
        }

        [XmlIgnore]
        public double actualTime
        {
            get
            {
                return m_theTime;
            }
            set
            {
                m_theTime = value;
            }
        }

        [XmlAttribute(AttributeName = "ATI")]
        public string sActualTime
        {
            get
            {
                // Example: 12.5 is written as "12.5" in the invariant culture, while -1 returns
                // null so ATI is left out.
                return (m_theTime.CompareTo(0.0) < 0) ? null : m_theTime.ToString(CultureInfo.InvariantCulture.NumberFormat);
            }
            set
            {
                // Accepts a comma as decimal separator, so "12,5" becomes "12.5" before parsing.
                if (value.Contains(","))
                {
                    value = value.Replace(',', '.');
                }
                // Parses as single precision in the invariant culture, then widens to double; a
                // non-numeric string throws FormatException.
                m_theTime = Convert.ToSingle(value, CultureInfo.InvariantCulture.NumberFormat);
            }
        }

        public MBSync()
        {
            MyType = NordeDorType.MBSync;
        }

        public MBSync(bool isBSync, int bIndex, int pNum, bool isPin)
        {
            MyType = NordeDorType.MBSync;
            m_BoardSynch = isBSync;
            m_BoardIndex = bIndex;
            m_PageNum = pNum;
            m_Pinned = isPin;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

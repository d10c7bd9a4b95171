/*
 * Carries a DPoint on a numbered panel, with a content type and the parent's width and height, as
 * an XML command with root PTER. The point is serialized as element DPNT and the other values as
 * attributes. The parent size is stored as ints but reaches XML only as strings through
 * ParentWidth and ParentHeight. pWidth and pHeight give read-only int access to the same fields.
 */
using System;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "PTER")]
    public class Pointer : CommandsObject
    {
        private DPoint pt;

        // Summary:
        //     Content type
        private int Type = 0;

        private int pNum;

        private int m_ParentWidth = 0;
        private int m_ParentHeight = 0;

        [XmlAttribute(AttributeName = "PW")]
        public string ParentWidth
        {
            get
            {
                return this.m_ParentWidth.ToString();
            }
            // Convert.ToInt32 turns a null string into 0 and throws FormatException for text that
            // is not an integer, such as "12.5"; ParentHeight parses the same way.
            set
            {
                this.m_ParentWidth = Convert.ToInt32(value);
            }
        }

        /// <summary>
        /// Read-only, so code can set the width only through the string property or the
        /// constructor.
        /// </summary>
        [XmlIgnore()]
        public int pWidth
        {
            get
            {
                return this.m_ParentWidth;
            }
        }

        [XmlAttribute(AttributeName = "PH")]
        public string ParentHeight
        {
            get
            {
                return this.m_ParentHeight.ToString();
            }
            set
            {
                this.m_ParentHeight = Convert.ToInt32(value);
            }
        }

        [XmlIgnore()]
        public int pHeight
        {
            get
            {
                return this.m_ParentHeight;
            }
        }

        [XmlElement("DPNT")]
        public DPoint thePoint
        {
            get
            {
                return this.pt;
            }
            set
            {
                this.pt = value;
            }
        }

        [XmlAttribute(AttributeName = "TYPE")]
        public int theType
        {
            get
            {
                return this.Type;
            }
            set
            {
                this.Type = value;
            }
        }

        [XmlAttribute(AttributeName = "PNUM")]
        public int Panel
        {
            get
            {
                return this.pNum;
            }
            set
            {
                this.pNum = value;
            }
        }

        public Pointer()
        {
            MyType = NordeDorType.Pointer;
        }
        /// <summary>
        /// Arguments come in the order point, panel number, type, width, height, while the fields
        /// are assigned in a different order.
        /// </summary>
        public Pointer(DPoint pt, int pNum, int theType, int pWidth, int pHeight)
        {
            MyType = NordeDorType.Pointer;
            this.pt = pt;
            this.Type = theType;
            this.pNum = pNum;
            this.m_ParentHeight = pHeight;
            this.m_ParentWidth = pWidth;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

/*
 * Records a participant's click point, page number and group number as GPTC attributes, along with
 * a parent width, a parent height and a DPI. Parent size goes through string properties converted
 * with Convert.ToInt32. DPI goes through theDPI, which writes only non-default values, while code
 * reads the DPI property, which turns a stored 0 into 96.
 */
using System;
using NordeDor.Common;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Commands
{
    [XmlRoot(ElementName = "GPTC")]
    public class GroupPointerCircle : CommandsObject
    {
        //variable names
        private int gpX;
        private int gpY;
        private int gpPNum;
        private int gpGroupNum;
        protected int m_ParentWidth;
        protected int m_ParentHeight;
        /// <summary>
        /// 96 is the default: theDPI leaves it out of the XML, and DPI reports it in place of 0.
        /// </summary>
        protected int m_DPI = 96;

        [XmlAttribute(AttributeName = "PW")]
        public string ParentWidth
        {
            get { return m_ParentWidth.ToString(); }
            // Convert.ToInt32 turns a null string into 0 and throws FormatException on non-numeric
            // text.
            set { m_ParentWidth = Convert.ToInt32(value); }
        }

        [XmlAttribute(AttributeName = "PH")]
        public string ParentHeight
        {
            get { return m_ParentHeight.ToString(); }
            set { m_ParentHeight = Convert.ToInt32(value); }
        }

        [XmlAttribute(AttributeName = "DPI")]
        public string theDPI
        {
            get
            {
                // Returning null makes XmlSerializer omit the DPI attribute, so 96 and 0 are never
                // written; 120 is written as "120".
                if ((m_DPI != 96) && (m_DPI != 0))
                { return m_DPI.ToString(); }
                return null;
            }
            set 
            {
                // A "0" attribute is ignored, so m_DPI keeps what it held, which is 96 on a
                // freshly created object.
                if (Int32.Parse(value) != 0)
                    m_DPI = Int32.Parse(value);
            }
        }

        [XmlIgnore]
        public int DPI
        {
            get 
            {
                // A stored 0 can come from the seven-argument constructor or the DPI setter;
                // reading replaces it with 96 and saves that.
                if (m_DPI == 0)
                {
                    m_DPI = 96;
                    return 96;
                }
                else
                    return m_DPI;
            }
            set { m_DPI = value; }
        }

        /// <summary>
        /// gets or sets a value indicating the x cord of where the participant clicked
        /// </summary>
        [XmlAttribute(AttributeName = "GPCX")]
        public int myX
        {
            get { return gpX; }
            set { gpX = value; }
        }

        /// <summary>
        /// gets or sets the y cord of where the participant clicked
        /// </summary>
        [XmlAttribute(AttributeName = "GPCY")]
        public int myY
        {
            get { return gpY; }
            set { gpY = value; }
        }

        /// <summary>
        /// gets or sets the current page number
        /// </summary>
        [XmlAttribute(AttributeName = "GPCP")]
        public int myPNum
        {
            get { return gpPNum; }
            set { gpPNum = value; }
        }

        [XmlAttribute(AttributeName="GPCG")]
        public int myGroupNum
        {
            get { return gpGroupNum; }
            set { gpGroupNum = value; }
        }

        public GroupPointerCircle()
        {
            MyType = NordeDorType.GroupPointerCircle;
        }

        public GroupPointerCircle(int X, int Y, int PNum, int GroupNum)
        {
            MyType = NordeDorType.GroupPointerCircle;
            gpX = X;
            gpY = Y;
            gpPNum = PNum;
            gpGroupNum = GroupNum;
        }

        /// <summary>
        /// Parent height comes before parent width here, so callers must pass them in this order.
        /// </summary>
        public GroupPointerCircle(int X, int Y, int PNum, int GroupNum, int parentHeight, int parentWidth, int dpi)
        {
            MyType = NordeDorType.GroupPointerCircle;
            gpX = X;
            gpY = Y;
            gpPNum = PNum;
            gpGroupNum = GroupNum;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            m_DPI = dpi;
        }
        /// <summary>
        /// function requiered do to how the Serializer works, Serializer doesn't know about inherited types, so create a new item and send it back
        /// </summary>
        /// <returns></returns>
        public override CommandsObject Copy()
        {
            // Fields declared in this class are all ints, so the clone's values here do not change
            // with the original.
            return (GroupPointerCircle)this.MemberwiseClone();
        }
    }
}

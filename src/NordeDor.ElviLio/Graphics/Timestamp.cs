using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    /// <summary>
    /// The caption text is stored as given; this class never formats the time itself.
    /// </summary>
    [XmlRoot(ElementName = "TSTMP")]
    public class TimeStamp : GraphicsObject
    {
        [XmlElement(ElementName = "MSG")]
        public string s_TimeMSG;
        /// <summary>
        /// read-only property to get the DisplayCaption of a timestamp.  Needed for drawing information against the board at the correct location.
        /// </summary>
        public string DisplayCaption { get { return s_TimeMSG; } }
        #region Constructors
        public TimeStamp()
        {
            MyType = NordeDorType.TimeStamp;
        }
        /// <summary>
        /// This constructor is depricated.  Just to support backwards compatibility.
        /// </summary>
        [Obsolete]
        public TimeStamp(int parentWidth, int parentHeight, Byte uType, DPoint sPoint, Guid uniqueID, String caption, int DPI)
            : base(Color.Empty, 0, uType, sPoint, sPoint, parentWidth, parentHeight, uniqueID, DPI)
        {
            MyType = NordeDorType.TimeStamp;
            this.s_TimeMSG = caption;
        }
        /// <summary>
        /// OK Constructor
        /// </summary>
        public TimeStamp(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, string caption, float DPI)
            : base(uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, Color.Empty, 0, DPI)
        {
            MyType = NordeDorType.TimeStamp;
            this.s_TimeMSG = caption;
        }
        #endregion
        public override GraphicsObject Copy()
        {
            return (TimeStamp)this.MemberwiseClone();
        }
    }
}

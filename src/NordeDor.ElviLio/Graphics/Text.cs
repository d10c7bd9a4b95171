/*
 * Describes an older plain-text graphic object with a caption and a flag serialized as ISDE. The
 * caption is reached through two properties: theCaption, which is not serialized and stores text
 * as given, and theData, the DATA element, which normalizes line endings on every assignment.
 */
using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "TEXT")]
    [Obsolete]
    public class Text : GraphicsObject
    {
        #region Members
        private String myCaption;
        private bool _isDEB;
        #endregion
        #region Properties
        [XmlAttribute(AttributeName = "ISDE")]
        public bool isDEB
        {
            get { return _isDEB; }
            set { _isDEB = value; }
        }
        [XmlIgnore]
        public String theCaption
        {
            get { return myCaption; }
            set { myCaption = value; }
        }
        /// <summary>
        /// Setting it normalizes line endings: if the value has no "\r\n" at all, every "\n"
        /// becomes "\r\n", so "a\nb" is stored as "a\r\nb". If even one "\r\n" is present the text
        /// is kept as is, so mixed endings survive. A null value throws at IndexOf.
        /// </summary>
        [XmlElement(ElementName = "DATA")]
        public String theData
        {
            get { return myCaption; }
            set
            {
                if (value.IndexOf("\r\n") == -1)
                    this.myCaption = value.Replace("\n", "\r\n");
                else
                    myCaption = value;
            }
        }
        #endregion
        #region Constructors
        /// <summary>
        /// Used by XmlSerializer; _isDEB stays false unless an ISDE attribute sets it.
        /// </summary>
        public Text()
        {
            MyType = NordeDorType.Text;
        }
        /// <summary>
        /// The font size byte is passed to the base as its int size argument, in both overloads.
        /// </summary>
        public Text(Color color, byte ftSize, byte uType, DPoint sPoint, String myCap)
            : base(color, (int)ftSize, (int)uType, sPoint)
        {
            myCaption = myCap;
            MyType = NordeDorType.Text;
            _isDEB = false;
        }
        public Text(Color color, byte ftSize, byte uType, DPoint sPoint, String myCap, bool isDEB)
            : base(color, (int)ftSize, (int)uType, sPoint)
        {
            myCaption = myCap;
            MyType = NordeDorType.Text;
            _isDEB = isDEB;
        }
        #endregion
        public override GraphicsObject Copy()
        {
            return (Text)this.MemberwiseClone();
        }
    }
}

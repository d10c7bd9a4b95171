/*
 * Stores pen stroke data as a raw byte array and exposes it to XML as a single attribute. On write
 * the bytes are Base64-encoded behind a fixed prefix, and on read that prefix is cut off before
 * decoding. The newer constructor takes the bytes directly, while the obsolete one goes through
 * the same string form.
 */
using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Text;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "PEN")]
    public class Pen : GraphicsObject
    {
        private byte[] byteData;
        public byte[] ByteData { get { return byteData; } }

        /// <summary>
        /// Text is "base64:" followed by the Base64 of byteData; for example bytes {0,1,2} give
        /// "base64:AAEC". The setter drops the first seven characters without checking them and
        /// decodes the rest. The getter needs byteData set, because Convert.ToBase64String throws
        /// on null.
        /// </summary>
        [XmlAttribute(AttributeName = "DATA")]
        public string Data
        {
            get
            {
                StringBuilder bob = new StringBuilder();
                bob.Append("base64:");
                bob.Append(Convert.ToBase64String(byteData));
                return bob.ToString();
            }
            set {
                this.byteData = Convert.FromBase64String(value.Substring(7));
            }
        }
        public Pen()
        {
            MyType = NordeDorType.Pen;
        }
        /// <summary>
        /// This constructor is depricated.  Just to support backwards compatibility.
        /// </summary>
        [Obsolete]
        public Pen(Byte UType, String data, int parentWidth, int parentHeight, Guid uniqueID, bool isPriv, int DPI) : base(UType, parentWidth, parentHeight, uniqueID, isPriv, DPI)
        {
            m_IsColor = false;
            m_IsThick = false;
            MyType = NordeDorType.Pen;
            // Runs through the Data setter, so the string passed in must carry the seven-character
            // prefix.
            this.Data = data;
        }
        public Pen(Guid uniqueID, int UType, int parentWidth, int parentHeight, byte[] data, bool isPriv, float DPI)
            : base(uniqueID, UType, parentWidth, parentHeight, isPriv, DPI)
        {
            m_IsColor = false;
            m_IsThick = false;
            MyType = NordeDorType.Pen;
            // Only the reference is kept, so later changes the caller makes to the array show
            // through in this Pen.
            this.byteData = data;
        }
        public override GraphicsObject Copy()
        {
            // The clone and the original share one byteData array, so changing its contents in one
            // changes both.
            Pen cloned = (Pen)this.MemberwiseClone();
            return cloned;
        }
    }
}

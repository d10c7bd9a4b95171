/*
 * Defines a web panel that either points to a URL at a position or holds a captured image, with an
 * IsCapture flag telling which. Each of these values maps to an XML attribute or element. The two
 * data constructors set IsCapture to match the data they store, and Copy returns a shallow clone.
 */
using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "WEBPNL")]
    public class WebPanel : GraphicsObject
    {
        #region Members
        private int _mPosition;
        private string _mURL;
        private string _mEmbeddedContent;
        private bool _mIsCapture;
        private Image _mImage;
        #endregion
        #region Properties
        [XmlAttribute(AttributeName = "POS")]
        public int Position
        {
            get { return _mPosition; }
            set { _mPosition = value; }
        }
        [XmlAttribute(AttributeName = "CAP")]
        public bool IsCapture
        {
            get { return _mIsCapture; }
            set { _mIsCapture = value; }
        }
        [XmlAttribute(AttributeName = "URL")]
        public string URL
        {
            get { return _mURL; }
            set { _mURL = value; }
        }

        [XmlAttribute(AttributeName = "EMB")]
        public String EmbeddedContent
        {
            get { return _mEmbeddedContent; }
            set { _mEmbeddedContent = value; }
        }
        /// <summary>
        /// Follows XmlSerializer's MemberNameSpecified convention, so the EMB attribute is written
        /// only when EmbeddedContent is non-empty.
        /// </summary>
        [XmlIgnore]
        public bool EmbeddedContentSpecified
        {
            get { return !string.IsNullOrEmpty(_mEmbeddedContent); }
        }
        [XmlElement(ElementName = "CAPIMG", Type=typeof(Image))]
        public Image CapturedImage
        {
            get { return _mImage; }
            set { _mImage = value; }
        }
        #endregion
        #region Constructors
        public WebPanel() 
        {
            MyType = NordeDorType.WebPanel;
        }
        /// <summary>
        /// URL form: IsCapture is false and no image is set.
        /// </summary>
        public WebPanel(int pos, String sURL)
        { 
            MyType = NordeDorType.WebPanel;
            _mIsCapture = false;
            _mPosition = pos;
            _mURL = sURL;
        }
        /// <summary>
        /// Capture form: it sets the user type directly on the base field, sets IsCapture to true,
        /// and leaves URL and Position unset.
        /// </summary>
        public WebPanel(Image capImg, int uType)
        {
            this.m_UserType = uType;
            MyType = NordeDorType.WebPanel;
            _mIsCapture = true;
            _mImage = capImg;
        }
        #endregion
        public override GraphicsObject Copy()
        {
            // The clone shares the same Image instance, so disposing the image through one object
            // affects the other.
            return (WebPanel)this.MemberwiseClone();
        }
    }
}

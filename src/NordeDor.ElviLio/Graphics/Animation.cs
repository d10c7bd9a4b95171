using System;
using System.Xml.Serialization;
using NordeDor.ElviLio.Enums;
using NordeDor.Common;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot("ANIM")]
    public class Animation : GraphicsObject
    {
        private AnimationType m_type;
        private int i_Paragraph = 0;
        private int i_OrderedLevel = 0;
        private Guid _textBox = Guid.Empty;
        private string _textBoxString = string.Empty;
        private string str_Xaml = string.Empty;

        public Animation()
        {
            // Marks this object as an Animation for code that switches on MyType.
            MyType = NordeDorType.Animation;
        }

        [XmlAttribute(AttributeName = "TB")]
        public string TextBoxString
        {
            get
            {
                return _textBoxString;
            }
            set
            {
                _textBoxString = value;
                // new Guid throws on an empty or malformed string, so a bad "TB" attribute fails
                // deserialization; the string field is already set at that point.
                _textBox = new Guid(value);
            }
        }

        [XmlIgnore]
        public Guid ObjectID
        {
            get
            {
                return _textBox;
            }
            set
            {
                _textBox = value;
                // Keeps the serialized string in step with the Guid so "TB" writes the same id.
                _textBoxString = value.ToString();
            }
        }

        [XmlElement(ElementName = "XAML")]
        public string Xaml
        {
            get
            {
                return str_Xaml;
            }
            set
            {
                str_Xaml = value;
            }
        }

        /// <summary>
        /// This is purely used for writing to the log file as human readable text. We need
        /// an extra array here because the PowerPoint API does not return a string, but rather
        /// an object, so we need to wait for another thread to finish getting the text before
        /// we interpret when we found an item near a text box. The array will be used as a cache
        /// for that text so we can look at it later.
        /// 
        /// Additional work is needed because of the fact that an animation targeting the Shape's
        /// Text Frame may not have the same index as animations to its children.
        /// </summary>
        [XmlIgnore]
        public string CachedTextRepresentation { get; set; }


        /// <summary> status code for the Animation Type </summary>
        [XmlAttribute(AttributeName = "TYP")]
        public int Int_Animation_Type
        {
            get
            {
                return (int)m_type;
            }
            set
            {
                // A cast from int to an enum does not check range, so an undefined number is
                // stored as it is; the catch only covers an unexpected failure and then falls back
                // to Appear.
                try
                {
                    m_type = (AnimationType)value;
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                    m_type = AnimationType.Appear;
                }
            }
        }

        /// <summary> Marked as CLSCompliant(false) since AnimationType is not. </summary>
        [XmlIgnore][CLSCompliant(false)]
        public AnimationType AnimationType
        {
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// Which paragraph of text this is associated with. This matters because there can be multiple animations per box, and we must remember which is which.
        /// </summary>
        [XmlAttribute(AttributeName = "PAR")]
        public int Paragraph
        {
            // Defaults to 0 when "PAR" is absent.
            get { return i_Paragraph; }
            set { i_Paragraph = value; }
        }

        /// <summary>
        /// Some text boxes contain an ordered list of reorderable items (highly specialized case)
        /// because of this, animation needs to keep track of the level within the ordered list in order to know
        /// order relational information.  
        /// </summary>
        [XmlAttribute(AttributeName = "LVL")]
        public int OrderedLevel
        {
            // Defaults to 0 when "LVL" is absent.
            get { return i_OrderedLevel; }
            set { i_OrderedLevel = value; }
        }
    }
}

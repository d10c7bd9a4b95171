/*
 * One edit entry that ties an object GUID to a start index, a creation index, RTF and XAML text, a
 * product version string and optional poll settings. The poll fields are flattened into XML
 * attributes and an array, and all of them read from and write into one DPoll that is created only
 * when first needed. The Specified properties follow the XmlSerializer convention and decide which
 * of those members are written. Sorting a list of entries orders them by creationIndex through
 * IComparable.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot("EDDE")]
    public class EditDet : GraphicsObject, IComparable
    {
        private string _Rtf;
        private string s_xaml = string.Empty;
        private int m_startIndex;
        private int m_creationIndex;
        private string m_Version;
        private Guid _objectID = Guid.Empty;

        /// <summary>
        /// XmlSerializer uses this parameterless constructor. Like the Guid-based constructors, it
        /// marks the entry with the color flag rather than the thickness flag.
        /// </summary>
        public EditDet()
        {
            this.m_IsThick = false;//if it's a color then...
            this.m_IsColor = true;//it's not a thickness
            this.m_IsUType = false;
            this.m_IsPWH = false;

            MyType = NordeDorType.EditDet;
        }

        /// <summary>
        /// Unlike every other constructor here, this one sets the thickness flag instead of the
        /// color flag, and it fills in only the creation index.
        /// </summary>
        public EditDet(int newCreationIndex)
        {
            this.m_creationIndex = newCreationIndex;
            this.m_IsThick = true;
            this.m_IsColor = false;
            this.m_IsUType = false;
            this.m_IsPWH = false;


            MyType = NordeDorType.EditDet;
        }

        public EditDet(Guid InUniqueID)
        {
            this.m_IsThick = false; //if it's a color then...
            this.m_IsColor = true;//it's not a thickness
            this.m_IsUType = false;
            this.m_IsPWH = false;
            MyType = NordeDorType.EditDet;
            // The ID goes through the string property, so the GUID is stored by parsing its text
            // form.
            ObjectID_String = InUniqueID.ToString();
        }
        public EditDet(Guid InUniqueID, int InIndex)
        {
            this.m_IsThick = false;//if it's a color then...
            this.m_IsColor = true;//it's not a thickness
            this.m_IsUType = false;
            this.m_IsPWH = false;
            // StartIndex is set directly. A value of 0 is also the value that makes StrIndex write
            // nothing.
            this.m_startIndex = InIndex;
            MyType = NordeDorType.EditDet;
            ObjectID_String = InUniqueID.ToString();
        }

        public EditDet(Guid InUniqueID, string InRtf)
        {
            this.m_IsThick = false;//if it's a color then...
            this.m_IsColor = true;//it's not a thickness
            this.m_IsUType = false;
            this.m_IsPWH = false;
            MyType = NordeDorType.EditDet;
            ObjectID_String = InUniqueID.ToString();
            Rtf = InRtf;
            // Stamps the entry with the product version of the running Windows Forms application.
            Version = Application.ProductVersion;
        }

        public EditDet(Guid InUniqueID, string InRtf, string InXaml)
            : this(InUniqueID,InRtf)
        {
            Xaml = InXaml;
        }

        /// <summary>
        /// Not serialized, so every entry read back from XML has a creation index of 0, and all
        /// such entries compare as equal under CompareTo.
        /// </summary>
        [XmlIgnore]
        public int creationIndex
        {
            get { return this.m_creationIndex; }
            set { this.m_creationIndex = value; }
        }

        [XmlAttribute(AttributeName = "STI")]
        public String StrIndex
        {
            // An index of 0 returns null, which XmlSerializer omits as an attribute; an index of
            // 12 is written as "12".
            get { if (m_startIndex == 0) return null; return m_startIndex.ToString(); }
            set
            {
                // System.Convert turns a null string into 0. Text that is not an integer, such as
                // "x", throws and is caught here, which leaves the previous index in place.
                try
                {
                    m_startIndex = Convert.ToInt32(value);
                }
                catch (Exception e)
                {
                    String message = e.Message;
                }

            }
        }

        [XmlIgnore]
        public int StartIndex
        {
            get { return m_startIndex; }
            set { m_startIndex = value; }
        }

        [XmlAttribute(AttributeName = "OBJID")]
        public string ObjectID_String
        {
            // Guid.Empty reads as null, so no OBJID attribute is written.
            get { if (_objectID == Guid.Empty) return null; return _objectID.ToString(); }
            set
            {
                // new Guid throws on null or badly formed text; the catch leaves the current ID
                // unchanged.
                try
                {
                    _objectID = new Guid(value);
                }
                catch (Exception e)
                {
                    String message = e.Message;
                }
            }
        }

        [XmlIgnore]
        public Guid ObjectID
        {
            get { return this._objectID; }
            set { this._objectID = value; }
        }

        [XmlAttribute(AttributeName = "RTF")]
        public String Rtf
        {
            get
            {
                // A null or empty RTF string reads as null, so the RTF attribute is dropped.
                // Exactly one trailing NUL character is removed on read: "abc" followed by a NUL
                // reads as "abc", while the stored field keeps the NUL.
                if (_Rtf == null || _Rtf.Equals(""))
                    return null;
                //strip the termination char
                if (_Rtf[_Rtf.Length - 1].Equals('\0'))
                    return _Rtf.Substring(0, _Rtf.Length - 1); 
                return _Rtf;
            }
            set { this._Rtf = value; }
        }

        [XmlElement(ElementName = "XAML")]
        public string Xaml
        {
            get
            {
                return s_xaml;
            }
            set
            {
                s_xaml = value;
            }
        }

        /// <summary>
        /// XmlSerializer checks this before it writes Xaml, so an empty XAML string produces no
        /// XAML element.
        /// </summary>
        [XmlIgnore]
        public bool XamlSpecified
        {
            get
            {
                return (!string.IsNullOrEmpty(s_xaml));
            }
        }

        DPoll m_poll;
        [XmlIgnore]
        public DPoll Poll
        {
            get
            {
                return m_poll;
            }
            set
            {
                // An incoming poll that Equals the current one is not assigned, so the existing
                // instance is kept.
                if ((m_poll == null) || !(m_poll.Equals(value)))
                    m_poll = value;
            }
        }

        [XmlAttribute(AttributeName = "POLLQ")]
        public string PollQuestion
        {
            get
            {
                if (m_poll == null)
                    return "";
                return m_poll.Question;
            }
            set
            {
                // This check avoids creating a poll only to hold an empty question. Any non-empty
                // text, or any text once a poll exists, is stored in the DPoll, which is created
                // on first need.
                if (m_poll == null && string.IsNullOrEmpty(value))
                    return;
                if (m_poll == null)
                    m_poll = new DPoll();
                m_poll.Question = value;
            }
        }

        [XmlIgnore]
        public bool PollQuestionSpecified
        {
            get
            {
                // True only when a poll exists and does not equal a newly constructed DPoll, so a
                // poll left at its defaults writes no poll members. The other three poll Specified
                // properties use the same test.
                return (m_poll != null && !m_poll.Equals(new DPoll()));
            }
        }

        [XmlAttribute(AttributeName = "POLLCAS")]
        public string PollCorrectAnswer
        {
            get
            {
                if (m_poll == null)
                    return "";
                return m_poll.CorrectAnswer;
            }
            set
            {
                if (m_poll == null && string.IsNullOrEmpty(value))
                    return;
                if (m_poll == null)
                    m_poll = new DPoll();
                m_poll.CorrectAnswer = value;
            }
        }

        [XmlIgnore]
        public bool PollCorrectAnswerSpecified
        {
            get
            {
                return (m_poll != null && !m_poll.Equals(new DPoll()));
            }
        }

        [XmlArray(ElementName = "POLLAS")]
        [XmlArrayItem(typeof(DPollAnswer), ElementName = "A")]
        public SelfSortingList PollCustomAnswers
        {
            get
            {
                if (m_poll == null)
                    return null;
                return m_poll.CustomAnswers;
            }
            set
            {
                // A null list is ignored, and an empty list does not create a poll by itself.
                if (value == null || (m_poll == null && value.Count == 0))
                    return;
                if (m_poll == null)
                    m_poll = new DPoll();
                m_poll.CustomAnswers = value;
            }
        }

        [XmlIgnore]
        public bool PollCustomAnswersSpecified
        {
            get
            {
                return (m_poll != null && !m_poll.Equals(new DPoll()));
            }
        }

        [XmlAttribute(AttributeName = "PANON")]
        public bool PollAnonymous
        {
            get
            {
                if (m_poll == null)
                    return false;
                return m_poll.Anonymous;
            }
            set
            {
                // Unlike the other poll setters, this one creates a DPoll even when the value is
                // false, so reading a PANON attribute always leaves a poll behind.
                if (m_poll == null)
                    m_poll = new DPoll();
                m_poll.Anonymous = value;
            }
        }

        [XmlIgnore]
        public bool PollAnonymousSpecified
        {
            get
            {
                return (m_poll != null && !m_poll.Equals(new DPoll()));
            }
        }

        int i_pollFontSize = 0;
        [XmlAttribute(AttributeName = "PFNT")]
        public int PollFontSize
        {
            get
            {
                return i_pollFontSize;
            }
            set
            {
                // The value is clamped to the range 8 through 72, so 4 becomes 8 and 100 becomes
                // 72. Because any set yields at least 8, the default of 0 remains only while the
                // setter has never been called, and that is exactly what PollFontSizeSpecified
                // tests.
                if (value < 8)
                    value = 8;
                if (value > 72)
                    value = 72;
                if (i_pollFontSize != value)
                    i_pollFontSize = value;
            }
        }

        [XmlIgnore]
        public bool PollFontSizeSpecified
        {
            get
            {
                return (i_pollFontSize != 0);
            }
        }

        [XmlAttribute(AttributeName = "VRSN")]
        public string Version
        {
            get
            {
                return m_Version;
            }
            set
            {
                m_Version = value;
            }
        }

        public override GraphicsObject Copy()
        {
            // Shallow copy: the clone shares the same DPoll instance, so poll edits made through
            // either entry show in both.
            return (EditDet)MemberwiseClone();
        }

        int IComparable.CompareTo(Object obj)
        {
            // obj must be a non-null EditDet, because anything else fails at the cast or at the
            // property read. Comparing creation indexes 3 and 5 returns a negative number, which
            // puts 3 first.
            EditDet that = (EditDet)obj;
            return this.creationIndex.CompareTo(that.creationIndex);
        }
    }
}

/*
 * A poll placed on a drawing surface and serialized under the XML root EMPOLL, whose attributes
 * mostly forward to a single DPoll field. The field starts as a new DPoll and the Poll setter
 * refuses null, so the forwarding properties read it without checks as long as the constructor was
 * given a poll. Font size and width are clamped to allowed ranges, and two attributes remain only
 * to read older files.
 */
using System;
using System.Xml.Serialization;
using System.Drawing;



namespace NordeDor.ElviLio.Graphics
{
    [Serializable]
    [XmlRoot("EMPOLL")]
    public class NordeDorEmbeddedPoll : GraphicsObject
    {
        private DPoll m_poll = new DPoll();
        
        private int i_Width = 350;


        public NordeDorEmbeddedPoll()
            : base()
        {
            this.MyType = NordeDorType.EmbeddedPoll;
        }

        public NordeDorEmbeddedPoll(DPoll newPoll, Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, Color color, int thickness,float DPI, bool isprivate)
            : base(uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, color, thickness,DPI)
        {

            this.MyType = NordeDorType.EmbeddedPoll;
            // This assignment skips the null check that the Poll setter applies, so callers must
            // pass a poll; a null here makes the forwarding properties throw.
            this.m_poll = newPoll;
        }

        [XmlIgnore]
        public DPoll Poll
        {
            get { return this.m_poll; }
            set
            {
                if (value == null)
                    return;
                this.m_poll = value;
            }
        }

        //DEPRECATED: only used for deserialization of old files
        [XmlAttribute(AttributeName = "Q")]
        public String Question
        {
            get { return m_poll.Question; }
            set { m_poll.Question = value; }
        }

        [XmlIgnore]
        public bool isPrivate
        {
            get
            {
                //DEPRECATED: Only use now is for serialization. We ignore this completely and all polls can be broadcast

                return false;
            }
        }

        //Only used for deserialization of old files
        [XmlAttribute(AttributeName = "ISPRI")]
        public string SerIsPrivate
        {
            get
            {
                return false.ToString();
            }
            set
            {
                // The parse result is not stored, so ISPRI values from old files do not change
                // isPrivate. A value other than True or False, in any letter case, makes
                // Boolean.Parse throw during deserialization.
                Boolean.Parse(value);
            }
        }

        [XmlAttribute(AttributeName = "AN")]
        public string StringIsAnonymous
        {
            get
            {
                return m_poll.Anonymous.ToString();
            }
            set
            {
                Boolean bveri;
                // Null, or text that is not a boolean, logs an error naming this object's UID and
                // stores false.
                if (Boolean.TryParse(value, out bveri))
                    m_poll.Anonymous = bveri;
                else
                {
                    Common.Log.WriteError("Could not parse IsAnonymous value, defaulting to false for " + this.UID);
                    m_poll.Anonymous = false;
                }
            }
        }

        [XmlAttribute(AttributeName = "CA")]
        public string CorrectAnswer
        {
            get
            {
                return m_poll.CorrectAnswer;
            }
            set
            {
                m_poll.CorrectAnswer = value;
            }
        }

        [XmlArray(ElementName = "ALIST")]
        [XmlArrayItem(typeof(DPollAnswer), ElementName = "A")]
        public SelfSortingList CustomAnswers
        {
            get
            {
                return m_poll.CustomAnswers;
            }
            set
            {
                // A null list is skipped, so the poll keeps its current answer list.
                if (value == null)
                    return;
                m_poll.CustomAnswers = value;
            }
        }

        [XmlIgnore]
        public int TextFontSize
        {
            // The font size lives in the inherited thickness field, so setting either one changes
            // the other. Values are clamped to the range 8 through 72, so 5 becomes 8.
            get { return m_thickness; }
            set
            {
                if (value < 8)
                    value = 8;
                if (value > 72)
                    value = 72;
                this.m_thickness = value;
            }
        }

        [XmlElement(ElementName = "WID")]
        public int Width
        {
            get { return i_Width; }
            set
            {
                // Negative widths become 0; the default width is 350.
                if (value < 0)
                    value = 0;
                i_Width = value;
            }
        }
    }

}

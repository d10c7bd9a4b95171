/*
 * A command whose whole state lives in one DPoll, so every serialized property reads from or
 * writes into that poll. Options and Question become the MCO and MCQ attributes. Custom answers
 * become an MCCA array of MCCAID items, and that array is written only when the poll reports
 * custom answers. Copy is a memberwise clone, so the copy and the original hold the same DPoll
 * instance.
 */
using System.Security;
using System.Xml;
using System.Xml.Serialization;
using NordeDor.ElviLio.Controls;


namespace NordeDor.ElviLio.Commands
{
	[XmlRoot(ElementName="SMCO")]
	public class SetMCOptions: CommandsObject
	{
        /// <summary>
        /// This field is created at construction, so the property setters called during
        /// deserialization always have a poll to write into.
        /// </summary>
        private DPoll m_poll = new DPoll();

        // Required for serialization
		public SetMCOptions()
		{
            MyType = NordeDorType.SetMCOptions;
        }
        public SetMCOptions(string options)
        {
            MyType = NordeDorType.SetMCOptions;
            m_poll.UseAnswers(options);
        }

        #region public properties
        [XmlAttribute(AttributeName="MCO")]
        public string Options
        {
            get
            {
                return m_poll.GetMCAnswersString();
            }
            set
            {
                m_poll.UseAnswers(value);
            }
        }
        [XmlAttribute(AttributeName="MCQ")]
        public string Question
        {
            get
            {
                return m_poll.Question;
            }
            set
            {
                m_poll.Question = value;
            }
        }
        [XmlArrayItem(typeof(DPollAnswer), ElementName = "MCCAID")]
        [XmlArray(ElementName = "MCCA")]
        public SelfSortingList CustomAnswers
        {
            get 
            {
                return m_poll.CustomAnswers;
            }
            set 
            {
                // A null or empty list is ignored and the poll keeps its current answers, so an
                // empty MCCA element in the XML changes nothing.
                if (value == null)
                    return;
                if (value.Count == 0)
                    return;
                m_poll.CustomAnswers = value; 
            }
        }

        /// <summary>
        /// XmlSerializer reads this by the "Specified" naming pattern: when it returns false, the
        /// CustomAnswers array is left out of the output.
        /// </summary>
        [XmlIgnore]
        public bool CustomAnswersSpecified
        {
            get { return m_poll.HasCustomAnswers; }
        }

        [XmlIgnore]
        public DPoll Poll
        {
            get { return m_poll; }
            set { m_poll = value; }
        }
        #endregion
        #region Public Methods
        public override CommandsObject Copy()
        {
            // The clone shares m_poll, so a change to one command's poll shows through the other.
            return (SetMCOptions)MemberwiseClone();
        }

        #endregion
	}
}

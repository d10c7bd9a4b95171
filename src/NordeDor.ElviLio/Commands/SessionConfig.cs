/*
 * An XML-serializable command that carries a board index, a sync offset and a connecting flag as
 * the BI, SI and CN attributes of an SCFG element. Both constructors set the MyType tag. The
 * parameterless one leaves the defaults (board 1, offset 0, connecting true) for the serializer to
 * overwrite. Copy returns a memberwise clone.
 */
using System.Security;
using System.Runtime;
using System.Xml;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
	[XmlRoot(ElementName="SCFG")]
	public class SessionConfig : CommandsObject
	{
		public SessionConfig()
		{
            MyType = NordeDorType.SessionConfig;
        }
        public SessionConfig(int bIndex, int sIndex, bool isConnecting)
        {
            MyType = NordeDorType.SessionConfig;
            m_BoardIndex = bIndex;
            m_SynchOffset = sIndex;
            m_Connecting = isConnecting;
        }
        #region Private Members
        private int m_SynchOffset;
        /// <summary>
        /// The default of 1 holds for a parameterless instance, and for deserialized XML that has
        /// no BI attribute.
        /// </summary>
        private int m_BoardIndex = 1;
        private bool m_Connecting = true;
        #endregion  

        #region Public Properties
        [XmlAttribute(AttributeName="BI")]
        public int boardIndex
        {
            get
            {
                return m_BoardIndex;
            }
            set
            {
                m_BoardIndex = value;
            }
        }
		[XmlAttribute(AttributeName="SI")]
		public int synchOffset
		{
			get
			{
				return m_SynchOffset;
			}
			set
			{
				m_SynchOffset = value;
			}
        }
        [XmlAttribute(AttributeName = "CN")]
        public bool connecting
        {
            get
            {
                return m_Connecting;
            }
            set
            {
                m_Connecting = value;
            }
        }
	    #endregion
        #region Public Methods
        public override CommandsObject Copy()
        {
            // The fields this class declares are all value types, so the clone shares none of them
            // with the original.
            return (SessionConfig)MemberwiseClone();
        }
        #endregion
    }

}

/*
 * A command that carries one flag as the CVNS attribute of a VNSNB element. The flag starts as
 * true, so a parameterless instance, or XML without CVNS, allows viewing.
 */
using System.Security;
using System.Runtime;
using System.Xml;
using System.Xml.Serialization;


namespace NordeDor.ElviLio.Commands
{
	[XmlRoot(ElementName="VNSNB")]
	public class ViewNonSessionNB : CommandsObject
	{
        // Required for serialization
		public ViewNonSessionNB()
		{
            MyType = NordeDorType.ViewNonSessionNB;
        }
        public ViewNonSessionNB(bool CanView)
        {
            MyType = NordeDorType.ViewNonSessionNB;
            m_CanViewNonSession = CanView;
        }

        #region Private Members
        private bool m_CanViewNonSession = true;
        #endregion
            
        #region Public Properties
        [XmlAttribute(AttributeName="CVNS")]
        public bool CanViewNonSession
        {
            get { return m_CanViewNonSession; }
            set { m_CanViewNonSession = value; }
        }

        #endregion
        #region Public Methods
        public override CommandsObject Copy()
        {
            // The only field this class declares is a bool, so the clone is independent of the
            // original.
            return (ViewNonSessionNB)MemberwiseClone();
        }
        #endregion
    }
}

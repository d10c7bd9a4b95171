/*
 * Sends one on/off flag for anonymous submission as an XML command with root ANSB and attribute
 * ON; the flag is false unless the bool constructor or the property sets it.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "ANSB")]
    public class AnonSub : CommandsObject
    {
        private bool m_AnonSub = false;

        [XmlAttribute(AttributeName = "ON")]
        public bool ASub
        {
            get
            {
                return m_AnonSub;
            }
            set
            {
                m_AnonSub = value;
            }
        }
        public AnonSub()
        {
            MyType = NordeDorType.AnonSub;
        }

        public AnonSub(bool isAnon)
        {
            MyType = NordeDorType.AnonSub;
            m_AnonSub = isAnon;
        }

        /// <summary>
        /// The only state is a bool, so the shallow copy shares nothing with the original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

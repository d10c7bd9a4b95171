/*
 * Holds a short and a long answer string for a multiple-choice poll, serialized as the SHRT and
 * LNG attributes of an MCA element. Both start null, so XmlSerializer omits them until they are
 * set.
 */
using NordeDor.Common;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// Custom packet to represent multiple choice polling with answer(s)  
    /// </summary>
    [XmlRoot(ElementName = "MCA")]
    public class MCAnswers : CommandsObject, IPollAnswer
    {

        private string m_short;
        private string m_long;

        [XmlAttribute(AttributeName = "SHRT")]
        public string ShortAnswer
        {
            get { return m_short; }
            set { m_short = value; }
        }

        [XmlAttribute(AttributeName = "LNG")]
        public string LongAnswer
        {
            get { return m_long; }
            set { m_long = value; }
        }

        public MCAnswers()
        {
        }
    }
}

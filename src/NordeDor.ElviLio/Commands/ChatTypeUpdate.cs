using System;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// Chat type update: only the numeric chat type is sent.
    /// </summary>
    [System.Xml.Serialization.XmlRoot(ElementName = "CTYP")]
    public class ChatTypeUpdate : CommandsObject
    {
        /// <summary>
        /// The monitor's chat states as chat types (the monitor chat window's four choices):
        /// participants to all, to the teacher, read-only, chat off.
        /// </summary>
        public enum CType
        {
            TEACHER = SCode.All, SCHOOL = SCode.Mods, CLASSCAST = SCode.None, NONE = SCode.Coordinators
        }

        private int m_ChatType = 0;

        [XmlAttribute(AttributeName = "Type")]
        public int ChatType
        {
            get
            {
                return this.m_ChatType;
            }
            set
            {
                this.m_ChatType = value;
            }
        }

        public ChatTypeUpdate()
        {
            MyType = NordeDorType.ChatTypeUpdate;
        }

        /// <summary>
        /// directedReplyIn is accepted but never stored, so it is not sent.
        /// </summary>
        public ChatTypeUpdate(int chatTypeIn, bool directedReplyIn)
        {
            MyType = NordeDorType.ChatTypeUpdate;
            m_ChatType = chatTypeIn;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

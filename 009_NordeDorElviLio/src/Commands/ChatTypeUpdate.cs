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

namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Collections.Generic;
    using System.Xml.Serialization;
    using NordeDor.ElviLio.Commands;

    /// <summary>
    /// A monitor chat message: the fields of a session Chat in a form that crosses the MCR message
    /// XML and the remoting calls to the workstation's chat window.
    /// </summary>
    [Serializable]
    public class MonitorChat
    {
        [XmlAttribute] public string SenderName = string.Empty;
        [XmlAttribute] public string SenderID = string.Empty;
        [XmlAttribute] public string SenderFullName = string.Empty;
        [XmlAttribute] public string ReceiverName = string.Empty;
        [XmlAttribute] public string ReceiverID = string.Empty;
        [XmlAttribute] public string ReceiverFullName = string.Empty;
        [XmlAttribute] public string ChatMessage = string.Empty;
        [XmlAttribute] public string Quote = string.Empty;
        [XmlAttribute] public bool Moderator;
        [XmlAttribute] public SCode SendCode;
        [XmlIgnore] public int MessageHeight;
        [XmlIgnore] public bool HeightIsValid;

        public MonitorChat()
        {
        }

        public MonitorChat(string sendName, string sendID, string sendFullName, string recvName, string recvID, string recvFullName, string message, string quote, bool isMod, SCode sendcode)
        {
            SenderName = sendName;
            SenderID = sendID;
            SenderFullName = sendFullName;
            ReceiverName = recvName;
            ReceiverID = recvID;
            ReceiverFullName = recvFullName;
            ChatMessage = message;
            Quote = quote;
            Moderator = isMod;
            SendCode = sendcode;
        }

        public static MonitorChat ConvertFromNordeDorChat(Chat chat)
        {
            return new MonitorChat(chat.SenderName, chat.SenderID, chat.SenderFullName, chat.ReceiverName, chat.ReceiverID,
                chat.ReceiverFullName, chat.ChatMessage, chat.Quote, chat.Moderator, chat.SendCode);
        }

        public static Chat ConvertToNordeDorChat(MonitorChat chat)
        {
            return new Chat(chat.SenderName, chat.SenderID, chat.SenderFullName, chat.ReceiverName, chat.ReceiverID,
                chat.ReceiverFullName, chat.ChatMessage ?? string.Empty, chat.Quote ?? string.Empty, chat.Moderator, chat.SendCode);
        }
    }

    /// <summary>
    /// Chat messages that arrived together (MonitorCommand.WKS_CHATMULTI).
    /// </summary>
    [Serializable]
    public class MonitorChatGroup
    {
        [XmlElement(ElementName = "MCHAT")]
        public List<MonitorChat> Chats = new List<MonitorChat>();

        public void Add(MonitorChat chat)
        {
            Chats.Add(chat);
        }
    }

    /// <summary>
    /// Who chats on this workstation and in which chat state, handed to its chat window.
    /// </summary>
    [Serializable]
    public class MonitorChatData
    {
        public Guid gnodeid;
        public string userName = string.Empty;
        public string userFullName = string.Empty;
        public int chatState;
        public bool isMod;
    }
}

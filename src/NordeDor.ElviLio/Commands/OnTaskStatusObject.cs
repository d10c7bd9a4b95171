using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// A student's on-task state: whether NordeDor is the foreground application, and whether the
    /// student's client is reporting at all.
    /// </summary>
    [XmlRoot(ElementName = "OTAM")]
    public class OnTaskStatusObject : CommandsObject
    {
        [XmlAttribute(AttributeName = "UID")]
        public string UserID;
        [XmlAttribute(AttributeName = "OT")]
        public bool OnTask;
        [XmlAttribute(AttributeName = "LSN")]
        public bool Listening;

        public OnTaskStatusObject()
        {
            MyType = NordeDorType.OnTaskStatusObject;
        }

        public OnTaskStatusObject(string userID, bool onTask, bool listening)
            : this()
        {
            UserID = userID;
            OnTask = onTask;
            Listening = listening;
        }
    }
}

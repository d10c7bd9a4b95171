using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// The teacher's class timer as the students show it: whether it is shown, whether it runs,
    /// the time left, and the session duration when it was sent (h:m:s), from which a late joiner
    /// works out the time left now.
    /// </summary>
    [XmlRoot(ElementName = "SHOWTIM")]
    public class ShowTimer : CommandsObject
    {
        [XmlAttribute(AttributeName = "VIS")]
        public bool TimerVisible;
        [XmlAttribute(AttributeName = "ENB")]
        public bool TimerEnabled;
        [XmlAttribute(AttributeName = "MIN")]
        public int Minutes;
        [XmlAttribute(AttributeName = "SEC")]
        public int Seconds;
        [XmlAttribute(AttributeName = "DUR")]
        public string SessionDuration;

        public ShowTimer()
        {
            MyType = NordeDorType.ShowTimer;
        }

        public ShowTimer(bool visible, bool enabled, int minutes, int seconds, string sessionDuration)
            : this()
        {
            TimerVisible = visible;
            TimerEnabled = enabled;
            Minutes = minutes;
            Seconds = seconds;
            SessionDuration = sessionDuration;
        }
    }
}

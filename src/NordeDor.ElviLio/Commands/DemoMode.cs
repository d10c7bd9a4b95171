/*
 * Carries demo-mode settings as an XML command with root DEMOMODE. These are a CmdType, receiver
 * and broadcaster delays, screen width and height, bandwidth, and the broadcaster and starting
 * moderator as text. Every constructor sets MyType to NordeDorType.DemoMode. The full constructor
 * fills every field, while the two-int constructor builds a resize command. Numbers default to 0
 * and the two strings to empty, so a command built with fewer arguments still writes both string
 * attributes.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    // Summary:
    //     a demo command.
    [System.Xml.Serialization.XmlRoot(ElementName = "DEMOMODE")]
    public class DemoMode : CommandsObject
    {
        private int m_receiverTimeDelay;

        private int m_broadcasterTimeDelay;

        private int m_ScreenWidth;

        private int m_ScreenHeight;

        private int m_Bandwidth;

        /// <summary>
        /// Starts as an empty string rather than null, like m_broadcaster, so XmlSerializer writes
        /// MTS and BROADCASTER as empty attributes instead of omitting them.
        /// </summary>
        private string m_ModThatStarted = string.Empty;

        private string m_broadcaster = string.Empty;

        /// <summary>
        /// Serialized as attribute CMDT; the parameterless constructor leaves it at the enum's
        /// default value.
        /// </summary>
        [XmlAttribute(AttributeName = "CMDT")]
        public CmdType MyCmd { get; set; }

        [XmlAttribute(AttributeName = "BW")]
        public int Bandwidth
        {
            get { return m_Bandwidth; }
            set { m_Bandwidth = value; }
        }

        [XmlAttribute(AttributeName = "RDELAY")]
        public int ReceiverTimeDelay
        {
            get { return m_receiverTimeDelay; }
            set { m_receiverTimeDelay = value; }
        }


        [XmlAttribute(AttributeName = "BDELAY")]
        public int BroadcasterTimeDelay
        {
            get { return m_broadcasterTimeDelay; }
            set { m_broadcasterTimeDelay = value; }
        }

        [XmlAttribute(AttributeName = "BROADCASTER")]
        public string Broadcaster
        {
            get { return m_broadcaster; }
            set { m_broadcaster = value; }
        }

        [XmlAttribute(AttributeName = "MTS")]
        public string ModThatStarted
        {
            get { return m_ModThatStarted; }
            set { m_ModThatStarted = value; }
        }

        [XmlAttribute(AttributeName = "SW")]
        public int ScreenWidth
        {
            get { return m_ScreenWidth; }
            set { m_ScreenWidth = value; }
        }

        [XmlAttribute(AttributeName = "SH")]
        public int ScreenHeight
        {
            get { return m_ScreenHeight; }
            set { m_ScreenHeight = value; }
        }

        public DemoMode()
        {
            MyType = NordeDorType.DemoMode;
        }

        public DemoMode(CmdType cmd)
        {
            MyType = NordeDorType.DemoMode;
            MyCmd = cmd;
        }

        // Summary:
        //     Initializes a new instance of the DemoMode class.
        //
        // Parameters:
        //   cmd:
        //     Sets the command.
        public DemoMode(CmdType cmd, int reciverTimeDelay, int broadcasterTimeDelay, int screenWidth, int screenHeight, string broadcaster, string modThatStarted, int bandwidthValue)
        {
            // The arguments do not follow the field order: broadcaster is the sixth argument and
            // bandwidth the last, so callers must match by position.
            MyType = NordeDorType.DemoMode;
            MyCmd = cmd;
            m_broadcaster = broadcaster;
            m_receiverTimeDelay = reciverTimeDelay;
            m_broadcasterTimeDelay = broadcasterTimeDelay;
            m_ScreenWidth = screenWidth;
            m_ScreenHeight = screenHeight;
            m_ModThatStarted = modThatStarted;
            m_Bandwidth = bandwidthValue;
        }

        /// <summary>
        /// Sets MyCmd to CmdType.Resize and only the screen size; delays, bandwidth and names keep
        /// 0 and empty strings.
        /// </summary>
        public DemoMode(int screenWidth, int screenHeight)
        {
            MyType = NordeDorType.DemoMode;
            MyCmd = CmdType.Resize;
            m_ScreenWidth = screenWidth;
            m_ScreenHeight = screenHeight;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

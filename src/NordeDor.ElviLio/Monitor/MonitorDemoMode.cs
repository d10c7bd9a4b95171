namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Xml.Serialization;

    /// <summary>
    /// Screen broadcast command from the instructor to the monitored workstations, the monitor
    /// counterpart of the session DemoMode.
    /// </summary>
    [Serializable]
    public class MonitorDemoMode
    {
        [XmlAttribute] public CmdType MyCmd;
        [XmlAttribute] public int ReceiverTimeDelay;
        [XmlAttribute] public int BroadcasterTimeDelay;
        [XmlAttribute] public int ScreenWidth;
        [XmlAttribute] public int ScreenHeight;
        [XmlAttribute] public string Broadcaster = string.Empty;
        [XmlAttribute] public string ModThatStarted = string.Empty;
        [XmlAttribute] public int Bandwidth;

        public MonitorDemoMode()
        {
        }

        public MonitorDemoMode(CmdType cmd)
        {
            MyCmd = cmd;
        }

        public MonitorDemoMode(CmdType cmd, int receiverTimeDelay, int broadcasterTimeDelay, int screenWidth, int screenHeight, string broadcaster, string modThatStarted, int bandwidth)
        {
            MyCmd = cmd;
            ReceiverTimeDelay = receiverTimeDelay;
            BroadcasterTimeDelay = broadcasterTimeDelay;
            ScreenWidth = screenWidth;
            ScreenHeight = screenHeight;
            Broadcaster = broadcaster;
            ModThatStarted = modThatStarted;
            Bandwidth = bandwidth;
        }

        /// <summary>
        /// A resize to the broadcaster's new screen size.
        /// </summary>
        public MonitorDemoMode(int screenWidth, int screenHeight)
        {
            MyCmd = CmdType.Resize;
            ScreenWidth = screenWidth;
            ScreenHeight = screenHeight;
        }
    }
}

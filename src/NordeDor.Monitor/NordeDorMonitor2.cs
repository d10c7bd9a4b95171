using NordeDor.ElviLio.Monitor;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The monitor core. This part holds what NordeDor.Monitor's own files ask of it; the core itself (its
    /// construction by the service, Start, the command hand-offs) completes the class with the
    /// service host.
    /// </summary>
    public partial class NordeDorMonitor2
    {
        /// <summary>
        /// The running core, set when the service creates it.
        /// </summary>
        public static NordeDorMonitor2 Instance { get; private set; }

        /// <summary>
        /// Who chats on this workstation, as the core last handed it to the chat window.
        /// </summary>
        private MonitorChatData m_ChatUser;

        public MonitorChatData GetCurrentUserForChat()
        {
            return m_ChatUser;
        }
    }
}

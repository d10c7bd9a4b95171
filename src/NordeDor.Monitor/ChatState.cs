namespace NordeDor.Monitor
{
    /// <summary>
    /// The workstation's monitor chat state (MonitorChatData.chatState): 0 hides the chat window,
    /// 3 shows it read-only; 1 (to all) and 2 (to the moderator) let the student write.
    /// </summary>
    public enum ChatState
    {
        HIDDEN = 0,
        OPEN = 3
    }
}

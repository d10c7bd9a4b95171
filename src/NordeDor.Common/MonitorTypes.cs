namespace NordeDor.Common.MonitorTypes
{
    /// <summary>
    /// Monitor message commands (MCRMessageData.nMCRCommand) between the teacher's monitor and
    /// the workstations: real-time screen and remote control, thumbnails and details, chat,
    /// files. NordeDor.ElviLio's MonitorCommand gives the commands it shares with these the same numbers; two
    /// carry the numbers MCRClass already sends: a workstation's state (1) and the keep-alive (15).
    /// </summary>
    public enum MCR_COMMAND_TYPE
    {
        MCR_REALTIME_SST = 100,
        MCR_RC_START = 101,
        MCR_RC_KEEP_ALIVE = 15,
        MCR_RC_KEEP_ALIVE_ACK = 103,
        MCR_RETURN_DETAIL = 104,
        MCR_RETURN_THUMB = 105,
        MCR_PR_WKS_ON = 1,
        MCR_RS_START = 107,
        MCR_RS_END = 108,
        MCR_RS_FRAME = 109,
        MCR_RS_RR_ACK = 110,
        MCR_RS_TIMEOUT = 111,
        MCR_FILE_START = 112,
        MCR_CHAT_MESSAGE = 113,
        MCR_CHAT_MESSAGE_MULT = 114,
        MCR_SUBMIT = 115
    }
}

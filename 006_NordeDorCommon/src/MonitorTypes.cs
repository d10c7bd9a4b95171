namespace NordeDor.Common.MonitorTypes
{
    /// <summary>
    /// Monitor message commands (MCRMessageData.nMCRCommand) for the real-time screen view and
    /// remote control: start, stop (MCR_REALTIME_SST) and the keep-alive exchange. They share the
    /// nMCRCommand numbers with the other monitor commands, so they are kept at 200 and up.
    /// </summary>
    public enum MCR_COMMAND_TYPE
    {
        MCR_REALTIME_SST = 200,
        MCR_RC_START = 201,
        MCR_RC_KEEP_ALIVE = 202,
        MCR_RC_KEEP_ALIVE_ACK = 203
    }
}

namespace NordeDor.Common.Enums
{
    /// <summary>
    /// How a user signs on (UserInfo.nAuthType). AUTH_SERVER, 0, is the NordeDor server's own
    /// password, the only kind a user may change from the client.
    /// </summary>
    public enum CAuthType
    {
        AUTH_SERVER = 0,
        AUTH_ION = 1,
        AUTH_ACTIVECLIENT = 2,
        AUTH_ADSSO = 3
    }

    /// <summary>
    /// The session's poll answer requests, by the codes SessionClass queues them under (the
    /// multiple-choice tally, 0x18, and the individual answers, 0x44).
    /// </summary>
    public enum TranslationTypes
    {
        MC_STUDENTLIST = 0x18,
        MC_STUDENTLIST_INDIVIDUAL = 0x44
    }
}

namespace NordeDor.Common
{
    /// <summary>
    /// My NordeDor messages
    /// </summary>
    public enum MyNordeDorMessages
    {
        /// <summary>
        /// none
        /// </summary>
        NONE,

        /// <summary>
        /// error
        /// </summary>
        ERR,

        /// <summary>
        /// start session
        /// </summary>
        START_SESSION,

        /// <summary>
        /// join session
        /// </summary>
        JOIN_SESSION,

        /// <summary>
        /// end session
        /// </summary>
        END_SESSION,

        /// <summary>
        /// sign off
        /// </summary>
        SIGN_OFF,

        /// <summary>
        /// new notebook
        /// </summary>
        NEW_NOTEBOOK,

        /// <summary>
        /// open notebook
        /// </summary>
        OPEN_NOTEBOOK,

        /// <summary>
        /// monitor
        /// </summary>
        MONITOR
    }
}

namespace NordeDor.Common
{
    /// <summary>
    /// Logs
    /// </summary>
    public enum LogType
    {
        /// <summary>
        /// None
        /// </summary>
        NONE,

        /// <summary>
        /// NordeDor client
        /// </summary>
        DYKNOWCLIENT,

        /// <summary>
        /// NordeDor MON
        /// </summary>
        DYKNOWMON,

        /// <summary>
        /// NBWriter
        /// </summary>
        NBWRITER,

        /// <summary>
        /// NordeDor Server
        /// </summary>
        DYKNOWSRV,

        /// <summary>
        /// NordeDor RS
        /// </summary>
        DYKNOWRS,

        /// <summary>
        /// Power point
        /// </summary>
        POWERPOINT,

        /// <summary>
        /// Mobile Instructor
        /// </summary>
        DYKNOWMI,

        /// <summary>
        /// Modern client
        /// </summary>
        DYKNOWMODERN
    }
}

namespace NordeDor.Common
{
    /// <summary>
    /// Defines constants for setting app blocking flags in the NordeDor application index (DAI)
    /// </summary>
    public struct ApplicationBlockFlags
    {
        /// <summary>
        /// No app blocking flags
        /// </summary>
        public const int NONE = 0;
        /// <summary>
        /// Application blacklist
        /// </summary>
        public const int Blacklist = 1;
        /// <summary>
        /// Application whitelist
        /// </summary>
        public const int Whitelist = 2;
    }

    /// <summary>
    /// Defines constants for setting URL blocking flags in the NordeDor application index (DAI)
    /// </summary>
    public struct URLBlockingFlags
    {
        /// <summary>
        /// No URL blocking flags
        /// </summary>
        public const int NONE = 0;
        /// <summary>
        /// URL blacklist
        /// </summary>
        public const int Blacklist = 1;
        /// <summary>
        /// URL whitelist
        /// </summary>
        public const int Whitelist = 2;
    }
}

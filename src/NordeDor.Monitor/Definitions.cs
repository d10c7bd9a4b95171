namespace NordeDor.Monitor
{
    public static class Definitions
    {
        /// <summary>
        /// URL plan modes (MonitorEventWksState.nUrlBFlag): Allow lets every site through except the
        /// listed ones, Deny blocks every site except the listed ones.
        /// </summary>
        public enum URLFilter
        {
            None = 0,
            Allow = 1,
            Deny = 2
        }
    }
}

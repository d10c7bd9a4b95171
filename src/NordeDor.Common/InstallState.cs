namespace NordeDor.Common
{
    /// <summary>
    /// What the installer set up on this machine (SOFTWARE\NordeDor). The monitor part counts as
    /// installed unless the value UsingMonitor is 0, which means auto-update only.
    /// </summary>
    public class InstallState
    {
        const string strKey = "SOFTWARE\\NordeDor";

        public bool UsingMonitor
        {
            get { return HTTPRegistry.GetRegEntString("UsingMonitor", strKey) != "0"; }
        }
    }
}

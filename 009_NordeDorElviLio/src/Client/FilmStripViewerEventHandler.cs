using System;
namespace NordeDor.ElviLio.Client
{
    /// <summary>
    /// Carries the computer name and user SID of the film strip entry the event refers to.
    /// </summary>
    public class FilmStripViewerEventArgs : EventArgs
    {
        public string ComputerName;
        public string UserSID;

        public FilmStripViewerEventArgs(string computerName, string userSID)
        {
            this.ComputerName = computerName;
            this.UserSID = userSID;
        }
    }
    public delegate void FilmStripViewerEventHandler(object sender, FilmStripViewerEventArgs e);
}

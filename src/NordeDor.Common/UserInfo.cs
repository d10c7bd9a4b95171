using System;

namespace NordeDor.Common
{
    /// <summary>
    /// The signed-on user as the server describes it at sign-on (MessageClass.SignOn fills it).
    /// </summary>
    public class UserInfo
    {
        public Guid gNodeID = Guid.Empty;
        public Guid gAuthToken = Guid.Empty;
        public string strUserID = string.Empty;
        public string strFirstName = string.Empty;
        public string strMiddleName = string.Empty;
        public string strLastName = string.Empty;
        /// <summary>
        /// Account type: 0 student, 1 faculty, 2 administrator.
        /// </summary>
        public int nDUserTypeID;
        public int nAuthType;
        public int nMediaType;
        /// <summary>
        /// The server's default logging value; -1 when the server sent none.
        /// </summary>
        public int nLogging = -1;
        public bool bAllowMedia;
        public bool bMustChangePassword;
    }
}

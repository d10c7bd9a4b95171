using System;

namespace NordeDor.Common
{
    /// <summary>
    /// The NordeDor user signed on at this machine, shared between the client and the monitor
    /// service through the registry (SOFTWARE\NordeDor\User).
    /// </summary>
    public class NordeDorUser
    {
        const string strKey = "SOFTWARE\\NordeDor\\User";

        /// <summary>
        /// The user signed on now; empty when nobody is.
        /// </summary>
        public string User
        {
            get { return HTTPRegistry.GetRegEntString("User", strKey); }
            set { HTTPRegistry.SetRegEnt("User", value ?? string.Empty, strKey); }
        }

        /// <summary>
        /// Forgets the current user (at sign-off); LastUser is kept.
        /// </summary>
        public void Clear()
        {
            User = string.Empty;
        }

        /// <summary>
        /// Records that strUserID signed on at this machine.
        /// </summary>
        public static void MachineSignOn(string strUserID)
        {
            HTTPRegistry.SetRegEnt("LastUser", strUserID ?? string.Empty, strKey);
        }

        /// <summary>
        /// True once any user has signed on at this machine.
        /// </summary>
        public static bool HasMachineSignedOn()
        {
            return LastUser() != string.Empty;
        }

        /// <summary>
        /// The last user who signed on at this machine, empty if none ever did.
        /// </summary>
        public static string LastUser()
        {
            return HTTPRegistry.GetRegEntString("LastUser", strKey);
        }
    }
}

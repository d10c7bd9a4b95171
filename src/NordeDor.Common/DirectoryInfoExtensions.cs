using System;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace NordeDor.Common {
    /// <summary>
    /// Extension methods for adding and reading permissions on a directory
    /// </summary>
    public static class DirectoryInfoExtensions {
        /// <summary>
        /// Adds a rule to the directory granting rights to the security identifier.
        /// This can be used to grant everyone write access by granting write access
        /// to <see cref="WellKnownSidType.WorldSid"/> (which equates to all users).
        /// </summary>
        /// <param name="directoryInfo"></param>
        /// <param name="who"></param>
        /// <param name="rights"></param>
        /// <returns>True if the permission was successfully added</returns>
        public static bool AddPermission(this DirectoryInfo directoryInfo, SecurityIdentifier who, FileSystemRights rights) {
            // Read, modify and write back the whole ACL; the new rule only takes effect once
            // SetAccessControl stores it.
            DirectorySecurity accessControl = directoryInfo.GetAccessControl();
            // Inheritance flags make the rule apply to files and subfolders, while
            // NoPropagateInherit limits it to immediate children only.
            accessControl.AddAccessRule(new FileSystemAccessRule(
                    who,
                    rights,
                    InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                    PropagationFlags.NoPropagateInherit,
                    AccessControlType.Allow
                )
            );
            directoryInfo.SetAccessControl(accessControl);
            // Success is judged by reading the ACL back, so a rule merged with an existing one for
            // the same identity can make this return false.
            return directoryInfo.HasPermission(who, rights);
        }

        /// <summary>
        /// Returns true if the security identifier exists in the directory and has the specified rights
        /// and is allowed access to it (not denied)
        /// </summary>
        /// <param name="directoryInfo"></param>
        /// <param name="who"></param>
        /// <param name="rights"></param>
        /// <returns></returns>
        public static bool HasPermission(this DirectoryInfo directoryInfo, SecurityIdentifier who, FileSystemRights rights) {
            // The stored rule carries Synchronize in addition to the requested rights, and the
            // comparison below is exact, so it must be added here to match.
            rights = rights | FileSystemRights.Synchronize; // rights always have this set by SetAccessControl / BUGFIX: Need this here too.

            Log.WriteFormatted("DIR VERIFY PERMISSIONS", String.Format("{0} | {1} | {2}",
                who.Value,
                rights,
                AccessControlType.Allow)
            );

            DirectorySecurity accessControl = directoryInfo.GetAccessControl();
            AuthorizationRuleCollection accessRules = accessControl.GetAccessRules(true, true, typeof(SecurityIdentifier));

            foreach (FileSystemAccessRule fsAccessRule in accessRules) {
                Log.WriteFormatted("DIR HAS PERMISSIONS", String.Format("{0} | {1} | {2} | {3} | {4}",
                    fsAccessRule.IdentityReference.Value,
                    fsAccessRule.FileSystemRights,
                    fsAccessRule.InheritanceFlags,
                    fsAccessRule.PropagationFlags,
                    fsAccessRule.AccessControlType)
                );

                // Matches only an explicit or inherited Allow rule whose rights equal the request
                // exactly; a rule granting a superset such as FullControl does not count.
                if (fsAccessRule.IdentityReference.Value.Equals(who.Value) && fsAccessRule.FileSystemRights.Equals(rights) && fsAccessRule.AccessControlType.Equals(AccessControlType.Allow)) {
                    return true;
                }
            }

            return false;
        }
    }
}

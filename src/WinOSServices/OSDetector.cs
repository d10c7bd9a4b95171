/*
 * Reports which Windows version is running, judged from Environment.OSVersion, and whether the
 * operating system is 64-bit.
 */
using System;

namespace WinOSServices
{
    public class OSDetector
    {
        /// <summary>
        /// True for 6.2 and 6.3, and false for 10.0, which IsWindows10 covers instead.
        /// </summary>
        public virtual bool IsModern()
        {
            return (
                        ( Environment.OSVersion.Version.Major == 6 ) &&
                        ( Environment.OSVersion.Version.Minor >= 2 )
                        );
        }

        public virtual bool IsWindows8()
        {
            return (
                        (Environment.OSVersion.Version.Major == 6)&&
                        (Environment.OSVersion.Version.Minor == 2)
                        );
        }

        public virtual bool IsWindows8Point1()
        {
            return (
                        (Environment.OSVersion.Version.Major == 6)&&
                        (Environment.OSVersion.Version.Minor == 3)
                        );
        }

        public virtual bool IsWindows10()
        {
            return (
                        (Environment.OSVersion.Version.Major >= 10)
                        );
        }

        public virtual bool Is64BitOS()
        {
            return Environment.Is64BitOperatingSystem;
        }
    }
}

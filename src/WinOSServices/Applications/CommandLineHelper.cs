/*
 * Queries WMI's Win32_Process class for one process ID and concatenates the CommandLine value of
 * every returned row into one string.
 */
using System;
using System.Linq;
using System.Text;
using System.Management;

namespace WinOSServices.Applications
{
    public class CommandLineHelper
    {
        /// <summary>
        /// Reads the command line of a process through WMI.
        /// </summary>
        public static string GetCommandLine(Int32 iPID)
        {
            StringBuilder sCommandLine = new StringBuilder();
            using (ManagementObjectSearcher oSearcher = new ManagementObjectSearcher("SELECT CommandLine FROM Win32_Process WHERE ProcessId = " + iPID))
            {
                foreach (ManagementObject obj in oSearcher.Get())
                {
                    // With no matching row, such as for an exited PID, nothing is appended and an
                    // empty string is returned.
                    sCommandLine.Append(obj["CommandLine"]);
                }
            }
            return sCommandLine.ToString();
        }
    }
}

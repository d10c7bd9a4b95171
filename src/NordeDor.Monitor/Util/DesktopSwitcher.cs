using System;
using System.Collections.Generic;
using System.Globalization;
using NordeDor.Interop;
using NordeDor.Common;
using WinOSServices.Desktops;

namespace NordeDor.Monitor.Util
{
    public class DesktopSwitcher
    {
        private const long DESKTOP_SWITCHDESKTOP = 0x0100L;

        
        /// <summary>
        /// Chooses a polling interval in milliseconds: 500 when extra desktops are found, 2000
        /// otherwise.
        /// </summary>
        public static int GetDesktopSwitcherInterval()
        {
            //get os version
            var windowsVersion = Environment.OSVersion.Version.Major.ToString() + "." + Environment.OSVersion.Version.Minor.ToString();
            // Invariant culture keeps "6.2" parsing as 6.2 where the decimal separator is a comma.
            Double winVer = Convert.ToDouble(windowsVersion, CultureInfo.InvariantCulture);
            var manager = new VirtualDesktopManager();
            List<VirtualDesktop> desktops = manager.GetDesktops();

            //set duration
            if ((winVer <= 6.1 && desktops.Count > 2) || (winVer >= 6.2 && desktops.Count > 1))
            {                
                int duration = 500;
                Log.WriteFormatted("Detected Virtual Desktops:", string.Format("throttling loop duration to {0} ms.", duration));
                return duration;
            }
            else
            {
                int duration = 2000;
                Log.WriteFormatted("No Virtual Desktops detected:", string.Format("setting loop duration to {0} ms.", duration));
                return duration;
            }            
        }



        /// <summary>
        /// Switches input to the named desktop, or "Default" when the name is null or blank; false
        /// if it cannot be opened.
        /// </summary>
        public static bool SwitchToDesktop(string desktop)
        {
            IntPtr currentDesktopHandle = Win32.GetDesktopWindow();

            if (string.IsNullOrWhiteSpace(desktop))
                desktop = "Default";

            // Asks only for the switch right, which is all SwitchDesktop needs.
            IntPtr handle = Win32.OpenDesktop(desktop, 0, false, (uint)DESKTOP_SWITCHDESKTOP);
            if (IntPtr.Zero == handle)
            {
                Log.WriteError("Open desktop handle invalid: " + Win32.GetLastError());
                return false;
            }

            return Win32.SwitchDesktop(handle);
        }
    }
}

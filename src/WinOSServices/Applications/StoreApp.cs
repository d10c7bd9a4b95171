/*
 * AppWindow variant for store apps that reads window text from the listing's child window handle
 * and kills by ending all processes of the listing's package.
 */
using System;
using NordeDor.Common;
using System.Diagnostics;
using WinOSServices.Applications.StoreApps;

namespace WinOSServices.Applications
{
    public class StoreApp : AppWindow
    {
        public StoreApp(ProgramListing storeListing, IntPtr hwnd, Process process)
            : base(storeListing, hwnd, process)
        {}

        public override string WindowText
        {
            get
            {
                return GetTextFromHwnd(listing.ChildWindowHandle);
            }
        }

        public override void Kill()
        {
            StorePackageHelper.TerminateAllProcesses(listing.packageFullName);
        }
    }
}

using System;
using System.Collections.Generic;
using System.Diagnostics;
using NordeDor.Common;
using NordeDor.Interop;
using WinOSServices.Applications.DesktopApps;
using WinOSServices.Applications.StoreApps;

namespace WinOSServices.Applications
{
    /// <summary>
    /// Walks the visible top-level windows and hands each one to the caller as an AppWindow: a
    /// StoreApp for Windows Store frames, a Browser for known browsers, else a DesktopApp.
    /// </summary>
    public class AppWindowIterator
    {
        /// <summary>
        /// The windows are collected first, so the action may close them. An exception thrown by
        /// the action ends the iteration and reaches the caller.
        /// </summary>
        public void IterateApps(Action<AppWindow> action)
        {
            List<IntPtr> windows = new List<IntPtr>();
            Win32.EnumWindows((hwnd, code) =>
            {
                if (Win32.IsWindowVisible(hwnd))
                    windows.Add(hwnd);
                return true;
            }, 0);

            foreach (IntPtr hwnd in windows)
            {
                AppWindow app = null;
                try
                {
                    app = CreateApp(hwnd);
                }
                catch (Exception ex)
                {
                    // A window whose process can't be read is skipped.
                    Log.WriteFormatted("AppWindowIterator", "Could not read the app of window " + hwnd);
                    Log.WriteException(ex);
                }
                if (app != null)
                    action(app);
            }
        }

        /// <summary>
        /// Null when the window's process has already ended.
        /// </summary>
        internal static AppWindow CreateApp(IntPtr hwnd)
        {
            int pid = 0;
            Win32.GetWindowThreadProcessId(hwnd, ref pid);
            Process p;
            try
            {
                p = Process.GetProcessById(pid);
            }
            catch (ArgumentException)
            {
                return null;
            }

            StoreAppProgramListingProvider storeProvider = new StoreAppProgramListingProvider();
            if (storeProvider.ProcessIsStoreApp(p))
            {
                ProgramListing storeListing = storeProvider.GetListing(p, hwnd);
                if (storeListing != null)
                    return new StoreApp(storeListing, hwnd, p);
            }

            ProgramListing listing = new DesktopAppProgramListingProvider().GetListing(p, hwnd);
            string browserType = Browser.GetBrowserType(p);
            if (browserType != null)
                return new Browser(listing, hwnd, p, browserType);
            return new DesktopApp(listing, p, hwnd);
        }
    }
}

/*
 * Builds ProgramListing entries for Store apps, either from a process id or from a frame window,
 * and decides whether a process is a Store app. GetListing searches the frame for a child of class
 * Windows.UI.Core.CoreWindow. It then takes the package names from the process that owns that
 * child rather than from the frame's process.
 */
using NordeDor.Common;
using NordeDor.Interop;
using System;
using System.Diagnostics;
using System.Text;

namespace WinOSServices.Applications.StoreApps
{
    public class StoreAppProgramListingProvider
    {
        /// <summary>
        /// Takes the part of the family name before the first underscore and uses its last
        /// dot-separated segment as the title: for Sample.Calc_abc the prefix is Sample.Calc,
        /// lastDelim is 6 and the title is Calc. An empty or underscore-free family name makes
        /// Substring throw ArgumentOutOfRangeException, and a prefix with no dot becomes the title
        /// whole.
        /// </summary>
        public ProgramListing GetPartialListing(int pid)
        {
            string strFullPackageName = ProcessHelper.GetPackageFullName(pid);
            string strPackageFamilyName = ProcessHelper.GetPackageFamilyName(pid);
            string fullname = strPackageFamilyName.Substring(0, strPackageFamilyName.IndexOf('_'));
            int lastDelim = fullname.LastIndexOf('.');
            return new ProgramListing()
            {
                progTitle = fullname.Substring(lastDelim + 1),
                progInternalName = strPackageFamilyName,
                packageFullName = strFullPackageName
            };
        }

        /// <summary>
        /// Returns null when the frame has no CoreWindow child. Otherwise the listing's title is
        /// the child window's caption and its names come from the child's owning process.
        /// </summary>
        public ProgramListing GetListing(Process p, IntPtr hwnd)
        {
            string slbl = string.Empty;
            string packageFullName = string.Empty;
            string packageFamilyName = string.Empty;

            IntPtr childHwnd = IntPtr.Zero;
            childHwnd = GetWindowsAppChildWindowWeCareAbout(hwnd);
            if (childHwnd == IntPtr.Zero)
            {
                return null;
            }

            int uiauthpid = 0;

            ProgramListing pl = new ProgramListing();
            pl.isUniversalApp = true;
            pl.ChildWindowHandle = childHwnd;

            string parentWindowText = Win32.GetWindowText(hwnd);
            string childWindowText = Win32.GetWindowText(childHwnd);

            string mainWindowText = Win32.GetWindowText(p.MainWindowHandle);

            Win32.GetWindowThreadProcessId(childHwnd, ref uiauthpid);
            StringBuilder sbBuilder = new StringBuilder(200);
            Win32.GetClassName(childHwnd, sbBuilder, 200);

            string class_name = sbBuilder.ToString();

            string cmdl = CommandLineHelper.GetCommandLine(uiauthpid);
            // The offset 12 skips the 11 characters of -ServerName and one more character after
            // them.
            int a = cmdl.IndexOf("-ServerName");
            string cmdlserverName = cmdl.Substring(a + 12);

            packageFullName = ProcessHelper.GetPackageFullName(uiauthpid);
            packageFamilyName = ProcessHelper.GetPackageFamilyName(uiauthpid);

            pl.progTitle = childWindowText;
            pl.progInternalName = packageFamilyName;
            pl.packageFullName = packageFullName;

            return pl;
        }

        /// <summary>
        /// EnumChildWindows calls the delegate for each descendant, and returning false at the
        /// first CoreWindow stops the walk. The match reaches the caller through the captured
        /// hwnd_r, which stays zero if nothing matches.
        /// </summary>
        private IntPtr GetWindowsAppChildWindowWeCareAbout(IntPtr parentHandle)
        {
            IntPtr hwnd_r = IntPtr.Zero;

            Win32.EnumChildWindows(parentHandle, delegate (IntPtr hwnd, IntPtr param)
            {
                StringBuilder sbBuilder = new StringBuilder(200);
                Win32.GetClassName(hwnd, sbBuilder, 200);

                string class_name = sbBuilder.ToString();

                if (class_name == "Windows.UI.Core.CoreWindow")
                {
                    hwnd_r = hwnd;
                    return false;
                }

                return true;
            }, IntPtr.Zero);

            return hwnd_r;
        }
        /// <summary>
        /// True when the main module's internal name matches either spelling of the frame host, or
        /// when the main window's class is CoreWindow. Any exception, such as one from reading
        /// MainModule, is logged and gives false.
        /// </summary>
        internal bool ProcessIsStoreApp(Process p)
        {
            try
            {
                StringBuilder sbBuilder = new StringBuilder(200);
                Win32.GetClassName(p.MainWindowHandle, sbBuilder, 200);

                string class_name = sbBuilder.ToString();

                return (((p.MainModule.FileVersionInfo.InternalName == "Application Frame Host") || (p.MainModule.FileVersionInfo.InternalName ==
                        "ApplicationFrameHost")) || class_name == "Windows.UI.Core.CoreWindow");
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                Log.WriteFormatted("Couldnt get info for", p.Id.ToString());
                return false;
            }
        }
    }
}

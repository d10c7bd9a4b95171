/*
 * Reads package identity for a process given its id, and tests whether a window is a print dialog
 * raised by Windows Explorer. Each of the three package methods opens the process with
 * query-information access, calls a sizing Win32 package API and closes the handle before
 * returning. GetPackageId throws on failure, while the two name methods return an empty string.
 * IsModalPrintDialog starts from a window handle instead, finds the owning process and then walks
 * the UI Automation tree.
 */
using NordeDor.Common;
using NordeDor.Interop;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Automation;

namespace WinOSServices.Applications
{
    public class ProcessHelper
    {
        /// <summary>
        /// Calls the package API twice: first with a zero length and no buffer so it writes back
        /// the size it needs, then with a buffer of that size. Any first-call result other than 122
        /// is treated as failure, and a non-zero second result also throws Win32Exception.
        /// </summary>
        public static Win32.PACKAGE_ID2 GetPackageId(Int32 iPID)
        {
            Int32 PkgInfoLen = 0;
            Win32.PACKAGE_ID PkgInfo = new Win32.PACKAGE_ID();
            Win32.PACKAGE_ID2 PkgInfo2 = new Win32.PACKAGE_ID2();

            IntPtr hndlProc = Win32.OpenProcess(ProcessAccessFlags.QueryInformation, false, (UInt32)iPID);

            int LastError = Win32.GetPackageId(hndlProc, ref PkgInfoLen, IntPtr.Zero);
            if (LastError != 122)
            {
                // The exception is built before CloseHandle so that the error code it captures
                // comes from the failed package call rather than from closing the handle.
                Win32Exception firstCallError = new Win32Exception();
                Win32.CloseHandle(hndlProc);
                throw firstCallError;
            }

            IntPtr Pkgptr = Marshal.AllocHGlobal(PkgInfoLen);
            try
            {
                LastError = Win32.GetPackageId(hndlProc, ref PkgInfoLen, Pkgptr);
                if (LastError != 0)
                {
                    throw new Win32Exception();
                }

                // The string fields are copied into managed strings before the finally block frees
                // the buffer. The returned PACKAGE_ID2 therefore carries managed copies rather
                // than pointers into the freed memory.
                PkgInfo = (Win32.PACKAGE_ID)System.Runtime.InteropServices.Marshal.PtrToStructure(Pkgptr, typeof(Win32.PACKAGE_ID));

                string name = Marshal.PtrToStringUni(PkgInfo.name);
                string publisher = Marshal.PtrToStringUni(PkgInfo.publisher);
                string resourceId = Marshal.PtrToStringUni(PkgInfo.resourceId);
                string publisherId = Marshal.PtrToStringUni(PkgInfo.publisherId);

                PkgInfo2.name = name;
                PkgInfo2.processorArchitecture = PkgInfo.processorArchitecture;
                PkgInfo2.publisher = publisher;
                PkgInfo2.reserved = PkgInfo.reserved;
                PkgInfo2.resourceId = resourceId;
                PkgInfo2.publisherId = publisherId;
                PkgInfo2.version = PkgInfo.version;
            }
            finally
            {
                Marshal.FreeHGlobal(Pkgptr);
                // Closed here on the path after the first call. If the first call throws, the
                // handle is closed before that throw.
                Win32.CloseHandle(hndlProc);
            }

            return PkgInfo2;
        }

        /// <summary>
        /// Starts with a 130-character buffer. A zero result means the name fit, and a result of
        /// 122 makes it retry once with the length the first call wrote back. Any other result, or
        /// a failed retry, leaves the empty string, which is also returned when OpenProcess gives a
        /// zero handle.
        /// </summary>
        public static string GetPackageFullName(Int32 iPID)
        {
            string packageFullName = string.Empty;

            IntPtr hndlProc = Win32.OpenProcess(ProcessAccessFlags.QueryInformation, false, (UInt32)iPID);

            if (IntPtr.Zero != hndlProc)
            {
                UInt32 length = 130;
                StringBuilder sb = new StringBuilder((int)length);
                int result = Win32.GetPackageFullName(hndlProc, ref length, sb);

                if (result == 0)
                {
                    packageFullName = sb.ToString();
                }
                else if (122 == result)
                {
                    sb = new StringBuilder((int)length);
                    if (Win32.GetPackageFullName(hndlProc, ref length, sb) == 0)
                    {
                        packageFullName = sb.ToString();
                    }
                }

                Win32.CloseHandle(hndlProc);
            }
            return packageFullName;
        }

        /// <summary>
        /// Follows the same buffer and retry steps as GetPackageFullName and returns the family
        /// name or an empty string.
        /// </summary>
        public static string GetPackageFamilyName(Int32 iPID)
        {
            string packageFamilyName = string.Empty;

            IntPtr hndlProc = Win32.OpenProcess(ProcessAccessFlags.QueryInformation, false, (UInt32)iPID);

            if (IntPtr.Zero != hndlProc)
            {
                UInt32 length = 130;
                StringBuilder sb = new StringBuilder((int)length);
                int result = Win32.GetPackageFamilyName(hndlProc, ref length, sb);

                if (result == 0)
                {
                    packageFamilyName = sb.ToString();
                }
                else if (122 == result)
                {
                    sb = new StringBuilder((int)length);
                    if (Win32.GetPackageFamilyName(hndlProc, ref length, sb) == 0)
                    {
                        packageFamilyName = sb.ToString();
                    }
                }

                Win32.CloseHandle(hndlProc);
            }

            return packageFamilyName;
        }

        /// <summary>
        /// This function will determine if the given window is a modal print dialog
        /// specific to Windows Explorer's print function.
        /// </summary>
        /// <param name="hwnd">window handle</param>
        /// <returns>Zero if not a modal dialog, otherwise the handle of the dialog's parent window</returns>
        public static Int32 IsModalPrintDialog( IntPtr hwnd )
        {
            Int32 pid = 0;
            Int32 parentHWND = 0;
            Win32.GetWindowThreadProcessId(hwnd, ref pid);
            // GetProcessById and reading MainModule can throw, and nothing here catches them, so
            // such exceptions reach the caller; the using block disposes the Process object either
            // way.
            using (Process parentProcess = Process.GetProcessById(pid)) {
                if (parentProcess.MainModule.ModuleName.ToLowerInvariant() == "explorer.exe")
                {
                    // Only the window's first child in the control view is examined. The window
                    // counts as a print dialog when that child's Name is exactly PrintDialog, and
                    // the result is then the native handle of the window's own parent in the same
                    // view.
                    AutomationElement startScreen = AutomationElement.FromHandle(hwnd);
                    AutomationElement firstChild = TreeWalker.ControlViewWalker.GetFirstChild(startScreen);
                    if (firstChild != null)
                    {
                        AutomationElement.AutomationElementInformation info = firstChild.Current;
                        if (info.Name == "PrintDialog")
                        {
                            Log.WriteFormatted("ProcessHelper", "Windows Explorer reporting as a Print Dialog");
                            AutomationElement parent = TreeWalker.ControlViewWalker.GetParent(startScreen);
                            if (parent != null)
                            {
                                // NativeWindowHandle is zero for an element with no native window,
                                // which leaves the result at zero.
                                parentHWND = parent.Current.NativeWindowHandle;
                            }
                        }
                    }
                }
            }
             
            return parentHWND;
         
        }
    }
}

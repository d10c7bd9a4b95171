/*
 * Wraps a desktop process and its window handle as an AppWindow, exposing the process ID and
 * window handle as strings; Dispose does nothing.
 */
using System;
using System.Diagnostics;
using NordeDor.Common;
using NordeDor.Interop;

namespace WinOSServices.Applications
{
    public class DesktopApp : AppWindow,IDisposable
    {
        // Empty constructor for library.
        public DesktopApp() :
			base(null, IntPtr.Zero, null)
		{
        }

        /// <summary>
        /// Arguments arrive as listing, process, hwnd, but the base constructor takes listing,
        /// hwnd, process, so they are reordered here.
        /// </summary>
        public DesktopApp(ProgramListing listing, Process process, IntPtr hwnd):base(listing, hwnd, process)
        {   
        }

        #region IDisposable

        public void Dispose()
        {
        }

        #endregion

        public virtual string ProcessId
        {
            get
            {
                return this.process.Id.ToString();
            }
        }

        public virtual string ApplicationWindow
        {
            get
            {
                return this.hwnd.ToString();
            }
        }
    }
}

using System;
using System.Diagnostics;
using NordeDor.Common;
using NordeDor.Interop;

namespace WinOSServices.Applications
{
    /// <summary>
    /// Raised with the app window that became active.
    /// </summary>
    public delegate void AppActiveEventHandler(AppWindow app);
    public delegate void NewAppEventHandler(AppWindow app);
    /// <summary>
    /// Raised by AppWatcher with the app window the user currently sees.
    /// </summary>
    public delegate void AppVisibleEventHandler(AppWindow app);

    /// <summary>
    /// A top-level application window: its listing, handle and owning process.
    /// </summary>
    public abstract class AppWindow
    {
        protected const int WM_CLOSE = 0x0010;

        protected ProgramListing listing;
        protected IntPtr hwnd;
        protected Process process;

        protected AppWindow(ProgramListing listing, IntPtr hwnd, Process process)
        {
            this.listing = listing;
            this.hwnd = hwnd;
            this.process = process;
        }

        public virtual string InternalName
        {
            get { return listing.progInternalName; }
        }

        /// <summary>
        /// The program's title from its listing.
        /// </summary>
        public virtual string Text
        {
            get { return listing.progTitle; }
        }

        /// <summary>
        /// The window's current caption.
        /// </summary>
        public virtual string WindowText
        {
            get { return GetTextFromHwnd(hwnd); }
        }

        /// <summary>
        /// Ends the owning process.
        /// </summary>
        public virtual void Kill()
        {
            process.Kill();
        }

        /// <summary>
        /// Asks the window to close, as its close button does; the application may decline.
        /// </summary>
        public virtual void Close()
        {
            Win32.PostMessage(hwnd, WM_CLOSE, IntPtr.Zero, IntPtr.Zero);
        }

        protected static string GetTextFromHwnd(IntPtr handle)
        {
            return Win32.GetWindowText(handle);
        }
    }
}

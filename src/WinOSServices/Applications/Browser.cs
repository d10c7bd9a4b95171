using System;
using System.Diagnostics;
using System.Windows.Automation;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Interop;

namespace WinOSServices.Applications
{
    /// <summary>
    /// A web browser's top-level window, read and driven through UI Automation: the address bar
    /// (omnibar), the page document, full screen and modal dialogs. Dispose drops the automation
    /// elements it has found.
    /// </summary>
    public class Browser : AppWindow, IDisposable
    {
        private const uint WS_CAPTION = 0x00C00000;

        /// <summary>
        /// Process name (lower case) and the BrowserType reported for it.
        /// </summary>
        private static readonly string[,] KnownBrowsers =
        {
            { "chrome", "Chrome" },
            { "firefox", "Firefox" },
            { "iexplore", "InternetExplorer" },
            { "msedge", "Edge" },
            { "opera", "Opera" }
        };

        private AutomationElement _root;
        private AutomationElement _omnibar;

        public Browser(ProgramListing listing, IntPtr hwnd, Process process, string browserType)
            : base(listing, hwnd, process)
        {
            BrowserType = browserType;
        }

        /// <summary>
        /// The BrowserType for the process, or null when it is not a known browser.
        /// </summary>
        public static string GetBrowserType(Process p)
        {
            string name = p.ProcessName.ToLowerInvariant();
            for (int i = 0; i < KnownBrowsers.GetLength(0); i++)
            {
                if (name == KnownBrowsers[i, 0])
                    return KnownBrowsers[i, 1];
            }
            return null;
        }

        /// <summary>
        /// One id per browser window: the window handle.
        /// </summary>
        public string BrowserId
        {
            get { return hwnd.ToString(); }
        }

        public string BrowserType { get; private set; }

        public string GetTitle
        {
            get { return WindowText; }
        }

        private AutomationElement Root
        {
            get
            {
                if (_root == null)
                    _root = AutomationElement.FromHandle(hwnd);
                return _root;
            }
        }

        /// <summary>
        /// The address bar: the first edit control in the window, which precedes the page.
        /// </summary>
        private AutomationElement Omnibar
        {
            get
            {
                if (_omnibar == null)
                    _omnibar = Root.FindFirst(TreeScope.Descendants, new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Edit));
                return _omnibar;
            }
        }

        private bool OmnibarFocused
        {
            get { return Omnibar != null && Omnibar.Current.HasKeyboardFocus; }
        }

        /// <summary>
        /// The window's automation element could be read.
        /// </summary>
        public bool BaseElementAvailable
        {
            get
            {
                try
                {
                    return Root != null;
                }
                catch (ElementNotAvailableException)
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// A page is loaded and the user is not in the address bar.
        /// </summary>
        public bool DocumentAvailable
        {
            get
            {
                AutomationElement document = Root.FindFirst(TreeScope.Descendants, new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Document));
                return document != null && !OmnibarFocused;
            }
        }

        /// <summary>
        /// Text in the address bar, empty when there is none.
        /// </summary>
        public string OmnibarText
        {
            get
            {
                object pattern;
                if (Omnibar != null && Omnibar.TryGetCurrentPattern(ValuePattern.Pattern, out pattern))
                    return ((ValuePattern)pattern).Current.Value ?? string.Empty;
                return string.Empty;
            }
        }

        /// <summary>
        /// The address shown for the page.
        /// </summary>
        public string Url
        {
            get { return OmnibarText; }
        }

        /// <summary>
        /// The user is typing in the address bar: it has the focus and its text changed since
        /// lastText was read.
        /// </summary>
        public bool IsTyping(string lastText)
        {
            return OmnibarFocused && OmnibarText != lastText;
        }

        /// <summary>
        /// Enters the url in the address bar and goes there.
        /// </summary>
        public void SetUrl(string url)
        {
            AutomationElement omnibar = Omnibar;
            if (omnibar == null)
            {
                Log.WriteFormatted("Browser", "No address bar found in " + BrowserType);
                return;
            }
            omnibar.SetFocus();
            ((ValuePattern)omnibar.GetCurrentPattern(ValuePattern.Pattern)).SetValue(url);
            SendKeys.SendWait("{ENTER}");
        }

        /// <summary>
        /// The window has no caption and covers its whole screen.
        /// </summary>
        public bool IsFullscreen
        {
            get
            {
                WINDOWINFO info = new WINDOWINFO();
                info.cbSize = (uint)System.Runtime.InteropServices.Marshal.SizeOf(info);
                if (!Win32.GetWindowInfo(hwnd, ref info) || (info.dwStyle & WS_CAPTION) != 0)
                    return false;
                System.Drawing.Rectangle screen = Screen.FromHandle(hwnd).Bounds;
                return info.rcWindow.Left <= screen.Left && info.rcWindow.Top <= screen.Top
                    && info.rcWindow.Right >= screen.Right && info.rcWindow.Bottom >= screen.Bottom;
            }
        }

        /// <summary>
        /// F11 toggles full screen in every known browser.
        /// </summary>
        public void ExitFullscreen()
        {
            Win32.SetForegroundWindow(hwnd);
            SendKeys.SendWait("{F11}");
        }

        /// <summary>
        /// A modal dialog disables the browser window it belongs to.
        /// </summary>
        public bool IsModal
        {
            get { return !Win32.IsWindowEnabled(hwnd); }
        }

        public void CloseModal()
        {
            IntPtr popup = Win32.GetLastActivePopup(hwnd);
            if (popup != IntPtr.Zero && popup != hwnd)
                Win32.PostMessage(popup, WM_CLOSE, IntPtr.Zero, IntPtr.Zero);
        }

        public void Dispose()
        {
            _omnibar = null;
            _root = null;
        }
    }
}

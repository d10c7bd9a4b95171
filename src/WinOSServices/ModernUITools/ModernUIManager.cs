using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Interop;
using WinOSServices;

namespace NordeDor.ModernUITools
{
    /// <summary>
    /// Notices for the user while the Windows 8 Start screen (launcher) covers the desktop.
    /// </summary>
    public static class ModernUIManager
    {
        private static readonly Guid AppVisibilityClsid = new Guid("7E5FE3D9-985F-4908-91F9-EE19F9FD1514");
        private const int ToastTimeout = 5000;

        /// <summary>
        /// True on Windows 8 / 8.1 while the Start screen is showing; false elsewhere or when the
        /// shell can't be asked.
        /// </summary>
        public static bool IsWin8AndLauncherVisible()
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT || !new OSDetector().IsModern())
                return false;
            try
            {
                IAppVisibility appVisibility = (IAppVisibility)Activator.CreateInstance(Type.GetTypeFromCLSID(AppVisibilityClsid));
                try
                {
                    bool visible;
                    return appVisibility.IsLauncherVisible(out visible) == HRESULT.S_OK && visible;
                }
                finally
                {
                    Marshal.ReleaseComObject(appVisibility);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Shows the message as a notification-area balloon for five seconds. (A Windows Store toast
        /// needs the WinRT notification API, which this .NET Framework build has no reference for.)
        /// Call it on a thread with a message loop, as the forms do.
        /// </summary>
        public static void sendToast(string message)
        {
            NotifyIcon icon = new NotifyIcon();
            icon.Icon = SystemIcons.Information;
            icon.Text = Application.ProductName.Length < 64 ? Application.ProductName : string.Empty;
            icon.Visible = true;
            icon.ShowBalloonTip(ToastTimeout, Application.ProductName, message, ToolTipIcon.Info);

            Timer hide = new Timer();
            hide.Interval = ToastTimeout;
            hide.Tick += (sender, e) =>
            {
                hide.Dispose();
                icon.Dispose();
            };
            hide.Start();
        }
    }
}

using System;
using System.Drawing;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Interop;
using WinOSServices;

namespace NordeDor.ModernUITools
{
    /// <summary>
    /// Notices for a student on the Windows 8 Start screen, where desktop windows are not seen.
    /// </summary>
    public static class ModernUIManager
    {
        private static readonly Guid CLSID_AppVisibility = new Guid("7E5FE3D9-985F-4908-91F9-EE19F9FD1514");
        private static NotifyIcon toastIcon;

        /// <summary>
        /// True on Windows 8/8.1 while the Start screen (launcher) is showing.
        /// </summary>
        public static bool IsWin8AndLauncherVisible()
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT || !new OSDetector().IsModern())
                return false;
            try
            {
                IAppVisibility appVisibility = (IAppVisibility)Activator.CreateInstance(Type.GetTypeFromCLSID(CLSID_AppVisibility));
                bool visible;
                return appVisibility.IsLauncherVisible(out visible) == HRESULT.S_OK && visible;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Shows the message as a notification-area balloon, which Windows 8 presents as a toast.
        /// Call it on a thread with a message loop.
        /// </summary>
        public static void sendToast(string message)
        {
            try
            {
                if (toastIcon == null)
                {
                    toastIcon = new NotifyIcon();
                    toastIcon.Icon = SystemIcons.Information;
                    toastIcon.Text = NordeDor.Monitor.Properties.Resources.NordeDor;
                    toastIcon.BalloonTipClosed += (s, e) => toastIcon.Visible = false;
                }
                toastIcon.Visible = true;
                toastIcon.ShowBalloonTip(5000, NordeDor.Monitor.Properties.Resources.NordeDor, message, ToolTipIcon.Info);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
    }
}

using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using NordeDor.Common;

namespace NordeDor.Monitor.Features.AeroPeek
{
    /// <summary>
    /// Turns the user's "Peek at desktop" off while a plan asks for it (MonitorEventWksState.bAeroPeek)
    /// and puts the user's own setting back afterwards. Runs in the user's session (fenvoRia), so
    /// HKEY_CURRENT_USER is the student's.
    /// </summary>
    public class AeroPeekBlocker
    {
        private const string AdvancedKey = @"Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced";
        private const string PeekValue = "DisablePreviewDesktop";
        private static readonly AeroPeekBlocker m_instance = new AeroPeekBlocker();

        private readonly object sync = new object();
        private bool blocked;
        private object userValue;

        public static AeroPeekBlocker Instance
        {
            get { return m_instance; }
        }

        public void Block()
        {
            lock (sync)
            {
                if (blocked)
                    return;
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(AdvancedKey))
                {
                    userValue = key.GetValue(PeekValue);
                    key.SetValue(PeekValue, 1, RegistryValueKind.DWord);
                }
                blocked = true;
                Log.WriteFormatted("AeroPeekBlocker", "Peek at desktop turned off.");
                NotifyShell();
            }
        }

        public void Unblock()
        {
            lock (sync)
            {
                if (!blocked)
                    return;
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(AdvancedKey))
                {
                    if (userValue == null)
                        key.DeleteValue(PeekValue, false);
                    else
                        key.SetValue(PeekValue, userValue);
                }
                blocked = false;
                Log.WriteFormatted("AeroPeekBlocker", "Peek at desktop setting restored.");
                NotifyShell();
            }
        }

        private const int HWND_BROADCAST = 0xffff;
        private const int WM_SETTINGCHANGE = 0x001A;
        private const int SMTO_ABORTIFHUNG = 0x0002;

        [DllImport("user32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern IntPtr SendMessageTimeout(IntPtr hWnd, int msg, IntPtr wParam, string lParam, int flags, int timeout, out IntPtr result);

        /// <summary>
        /// The taskbar reads its settings again on this notice.
        /// </summary>
        private static void NotifyShell()
        {
            try
            {
                IntPtr result;
                SendMessageTimeout(new IntPtr(HWND_BROADCAST), WM_SETTINGCHANGE, IntPtr.Zero, "TraySettings", SMTO_ABORTIFHUNG, 1000, out result);
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("AeroPeekBlocker", "Could not notify the shell of the setting change.");
                Log.WriteException(ex);
            }
        }
    }
}

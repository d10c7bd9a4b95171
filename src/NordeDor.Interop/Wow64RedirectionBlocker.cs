using System;
using System.Runtime.InteropServices;

namespace NordeDor.Interop
{
    /// <summary>
    /// Turns off WOW64 file-system redirection for the current thread while it lives, so a
    /// 32-bit process on 64-bit Windows sees the real System32 and Program Files. Elsewhere it
    /// does nothing. Dispose on the thread that created it.
    /// </summary>
    public class Wow64RedirectionBlocker : IDisposable
    {
        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool Wow64DisableWow64FsRedirection(out IntPtr OldValue);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool Wow64RevertWow64FsRedirection(IntPtr OldValue);

        private IntPtr _oldValue = IntPtr.Zero;
        private bool _disabled;

        public Wow64RedirectionBlocker()
        {
            if (Environment.Is64BitOperatingSystem && !Environment.Is64BitProcess)
                _disabled = Wow64DisableWow64FsRedirection(out _oldValue);
        }

        public void Dispose()
        {
            if (_disabled)
            {
                Wow64RevertWow64FsRedirection(_oldValue);
                _disabled = false;
            }
        }
    }
}

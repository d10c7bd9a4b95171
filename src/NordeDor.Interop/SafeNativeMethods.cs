using System;
using System.Runtime.InteropServices;

namespace NordeDor.Interop
{
    /// <summary>
    /// DPI-awareness queries: shcore on Windows 8.1 and later, user32 before.
    /// </summary>
    public static class SafeNativeMethods
    {
        [DllImport("shcore.dll")]
        public static extern int GetProcessDpiAwareness(IntPtr hprocess, out Process_DPI_Awareness value);

        [DllImport("user32.dll")]
        public static extern bool IsProcessDPIAware();
    }
}

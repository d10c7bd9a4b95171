using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;

namespace NordeDor.Interop
{
    public static class ProcessExtensions
    {
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern bool QueryFullProcessImageName(IntPtr hProcess, int dwFlags, StringBuilder lpExeName, ref int lpdwSize);

        /// <summary>
        /// Full path of the process's executable. Unlike Process.MainModule this also works across
        /// bitness (a 32-bit process reading a 64-bit one). Throws Win32Exception on failure.
        /// </summary>
        public static string MainModuleFileNameX(this Process process)
        {
            IntPtr hProcess = Win32.OpenProcess(ProcessAccessFlags.QueryLimitedInformation, false, (uint)process.Id);
            if (hProcess == IntPtr.Zero)
                throw new Win32Exception();
            try
            {
                int size = 1024;
                StringBuilder sb = new StringBuilder(size);
                if (!QueryFullProcessImageName(hProcess, 0, sb, ref size))
                    throw new Win32Exception();
                return sb.ToString();
            }
            finally
            {
                Win32.CloseHandle(hProcess);
            }
        }
    }
}

using System;
using System.Collections.Generic;
using NordeDor.Interop;

namespace WinOSServices.Desktops
{
    /// <summary>
    /// Lists the desktops of this process's window station that can be opened for window
    /// enumeration.
    /// </summary>
    public class VirtualDesktopManager
    {
        private const uint DESKTOP_READOBJECTS = 0x0001;
        private const uint DESKTOP_ENUMERATE = 0x0040;

        /// <summary>
        /// Each desktop is opened once per process and its handle kept, since callers poll.
        /// </summary>
        private static readonly Dictionary<string, IntPtr> m_handles = new Dictionary<string, IntPtr>();

        public List<VirtualDesktop> GetDesktops()
        {
            List<VirtualDesktop> desktops = new List<VirtualDesktop>();
            lock (m_handles)
            {
                Win32.EnumDesktops(Win32.GetProcessWindowStation(), (name, lParam) =>
                {
                    IntPtr handle;
                    if (!m_handles.TryGetValue(name, out handle))
                    {
                        handle = Win32.OpenDesktop(name, 0, false, DESKTOP_READOBJECTS | DESKTOP_ENUMERATE);
                        if (handle != IntPtr.Zero)
                            m_handles[name] = handle;
                    }
                    if (handle != IntPtr.Zero)
                        desktops.Add(new VirtualDesktop { Name = name, Handle = handle });
                    return true;
                }, IntPtr.Zero);
            }
            return desktops;
        }
    }
}

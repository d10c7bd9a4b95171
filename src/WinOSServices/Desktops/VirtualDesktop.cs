/*
 * Holds a desktop's name and handle as plain settable properties.
 */
using System;

namespace WinOSServices.Desktops
{
    public class VirtualDesktop
    {
        public string Name { get; set; }
        public IntPtr Handle { get; set; }
    }
}

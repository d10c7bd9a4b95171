using System;
using System.Runtime.InteropServices;

namespace NordeDor.Interop
{
    /// <summary>
    /// Windows 8 shell IAppVisibility (CLSID 7E5FE3D9-985F-4908-91F9-EE19F9FD1514). Methods stay
    /// in vtable order.
    /// </summary>
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("2246EA2D-CAEA-4444-A3C4-6DE827E44313")]
    public interface IAppVisibility
    {
        [PreserveSig]
        HRESULT GetAppVisibilityOnMonitor(IntPtr hMonitor, out MONITOR_APP_VISIBILITY pMode);
        [PreserveSig]
        HRESULT IsLauncherVisible([MarshalAs(UnmanagedType.Bool)] out bool pfVisible);
        [PreserveSig]
        HRESULT Advise(IAppVisibilityEvents pCallback, out int pdwCookie);
        [PreserveSig]
        HRESULT Unadvise(int dwCookie);
    }

    /// <summary>
    /// Callbacks registered through IAppVisibility.Advise.
    /// </summary>
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("6584CE6B-7D82-49C2-89C9-C6BC02BA8C38")]
    public interface IAppVisibilityEvents
    {
        void AppVisibilityOnMonitorChanged(IntPtr hMonitor, MONITOR_APP_VISIBILITY previousMode, MONITOR_APP_VISIBILITY currentMode);
        void LauncherVisibilityChange([MarshalAs(UnmanagedType.Bool)] bool currentVisibleState);
    }
}

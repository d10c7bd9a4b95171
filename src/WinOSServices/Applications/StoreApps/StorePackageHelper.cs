/*
 * Wraps the package debug settings COM interface to read a package's execution state and to
 * suspend, resume or terminate all of its processes. Each public method creates a new
 * PackageDebugSettings object, casts it to IPackageDebugSettings and makes one call with the
 * package full name. A non-zero returned code is thrown as a COMException carrying that code, and
 * no COM object is kept between calls.
 */
using System;
using System.Runtime.InteropServices;

namespace WinOSServices.Applications.StoreApps
{
   public partial class StorePackageHelper
    {
        #region COM

        /// <summary>
        /// Members take the values 0 to 4 in declaration order, which is how the state is received
        /// as an integer, so reordering them changes their meaning.
        /// </summary>
        public enum PACKAGE_EXECUTION_STATE
        {
            PES_UNKNOWN,
            PES_RUNNING,
            PES_SUSPENDING,
            PES_SUSPENDED,
            PES_TERMINATED

        }


        /// <summary>
        /// With an IUnknown-based interface the order of the declared methods sets the vtable slot
        /// each call uses. The members must therefore stay in this order, and none can be removed,
        /// even ones this class never calls.
        /// </summary>
        [ComImport]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        [Guid("F27C3930-8029-4AD1-94E3-3DBA417810C1")]
        public interface IPackageDebugSettings
        {
            int EnableDebugging([MarshalAs(UnmanagedType.LPWStr)] string packageFullName, [MarshalAs(UnmanagedType.LPWStr)] string debuggerCommandLine, IntPtr environment);
            int DisableDebugging([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int Suspend([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int Resume([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int TerminateAllProcesses([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int SetTargetSessionId(int sessionId);
            int EnumerageBackgroundTasks([MarshalAs(UnmanagedType.LPWStr)] string packageFullName, out uint taskCount, out int intPtr, [Out] string[] array);
            int ActivateBackgroundTask(IntPtr something);
            int StartServicing([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int StopServicing([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int StartSessionRedirection([MarshalAs(UnmanagedType.LPWStr)] string packageFullName, uint sessionId);
            int StopSessionRedirection([MarshalAs(UnmanagedType.LPWStr)] string packageFullName);
            int GetPackageExecutionState([MarshalAs(UnmanagedType.LPWStr)] string packageFullName, out PACKAGE_EXECUTION_STATE packageExecutionState);
            int RegisterForPackageStateChanges([MarshalAs(UnmanagedType.LPWStr)] string packageFullName, IntPtr pPackageExecutionStateChangeNotification, out uint pdwCookie);
            int UnregisterForPackageStateChanges(uint dwCookie);
        }


        #endregion
        /// <summary>
        /// r_packState starts as PES_UNKNOWN, but a non-zero code throws before it is returned, so
        /// callers see either the reported state or an exception.
        /// </summary>
        public static PACKAGE_EXECUTION_STATE GetPackageExecutionState(string packageFullName)
        {
            PACKAGE_EXECUTION_STATE r_packState = PACKAGE_EXECUTION_STATE.PES_UNKNOWN;

            PackageDebugSettings packageDebugSettings = new PackageDebugSettings();

            // The cast queries the COM object for this interface and throws InvalidCastException
            // if the interface is not supported.
            IPackageDebugSettings p = (IPackageDebugSettings)packageDebugSettings;
            
            int hr = p.GetPackageExecutionState(packageFullName, out r_packState);
            if (hr != 0)
                throw new COMException("COMError thrown", hr);

            return r_packState;
        }

        /// <summary>
        /// Throws COMException when the call returns a non-zero code; on success it returns
        /// nothing.
        /// </summary>
        public static void Suspend(string packageFullName)
        {
            PackageDebugSettings packageDebugSettings = new PackageDebugSettings();

            IPackageDebugSettings p = (IPackageDebugSettings)packageDebugSettings;

            int hr = p.Suspend(packageFullName);
            if (hr != 0)
                throw new COMException("COMError thrown", hr);
        }

        public static void Resume(string packageFullName)
        {
            PackageDebugSettings packageDebugSettings = new PackageDebugSettings();

            IPackageDebugSettings p = (IPackageDebugSettings)packageDebugSettings;

            int hr = p.Resume(packageFullName);
            if (hr != 0)
                throw new COMException("COMError thrown", hr);
        }

        /// <summary>
        /// Ends every process of the named package in one call rather than a single process.
        /// </summary>
        public static void TerminateAllProcesses(string packageFullName)
        {
            PackageDebugSettings packageDebugSettings = new PackageDebugSettings();

            IPackageDebugSettings p = (IPackageDebugSettings)packageDebugSettings;

            int hr = p.TerminateAllProcesses(packageFullName);
            if (hr != 0)
                throw new COMException("COMError thrown", hr);
        }
    }
}

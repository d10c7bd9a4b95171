using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using NordeDor.Common;

namespace NordeDor.Util
{
    /// <summary>
    /// Starts the monitor's helper programs for the student. The service runs where the student
    /// cannot see windows, so there the program is started in the active console session with the
    /// signed-on user's token; anywhere else (an interactive process, or bypassTokenQuery) it is
    /// started as a plain child process.
    /// </summary>
    public class UserAppManager
    {
        private readonly bool bypassTokenQuery;

        public UserAppManager() : this(false)
        {
        }

        public UserAppManager(bool bypassTokenQuery)
        {
            this.bypassTokenQuery = bypassTokenQuery;
        }

        /// <summary>
        /// Returns 0 when the program was started, otherwise an error code (the reason is logged).
        /// </summary>
        public int doLaunchModern(string path, string arguments)
        {
            try
            {
                if (bypassTokenQuery || Environment.UserInteractive || Environment.OSVersion.Platform != PlatformID.Win32NT)
                {
                    ProcessStartInfo psi = new ProcessStartInfo(path, arguments);
                    psi.UseShellExecute = false;
                    psi.WorkingDirectory = Path.GetDirectoryName(path);
                    Process.Start(psi);
                    return 0;
                }
                return LaunchInUserSession(path, arguments);
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("UserAppManager", "Could not start " + path);
                Log.WriteException(ex);
                return Errors.EX_APPMANAGER_CREATEPROCESS;
            }
        }

        private int LaunchInUserSession(string path, string arguments)
        {
            IntPtr userToken = IntPtr.Zero, primaryToken = IntPtr.Zero, environment = IntPtr.Zero;
            try
            {
                uint session = WTSGetActiveConsoleSessionId();
                if (!WTSQueryUserToken(session, out userToken))
                    return Failed("WTSQueryUserToken");
                if (!DuplicateTokenEx(userToken, TOKEN_ALL_ACCESS, IntPtr.Zero, SecurityImpersonation, TokenPrimary, out primaryToken))
                    return Failed("DuplicateTokenEx");
                if (!CreateEnvironmentBlock(out environment, primaryToken, false))
                    return Failed("CreateEnvironmentBlock");

                STARTUPINFO si = new STARTUPINFO();
                si.cb = Marshal.SizeOf(typeof(STARTUPINFO));
                si.lpDesktop = @"winsta0\default";
                PROCESS_INFORMATION pi;
                StringBuilder commandLine = new StringBuilder("\"" + path + "\" " + arguments);
                if (!CreateProcessAsUser(primaryToken, path, commandLine, IntPtr.Zero, IntPtr.Zero, false,
                        CREATE_UNICODE_ENVIRONMENT | NORMAL_PRIORITY_CLASS, environment, Path.GetDirectoryName(path), ref si, out pi))
                    return Failed("CreateProcessAsUser");
                CloseHandle(pi.hThread);
                CloseHandle(pi.hProcess);
                Log.WriteFormatted("UserAppManager", string.Format("Started {0} (pid {1}) in session {2}.", path, pi.dwProcessId, session));
                return 0;
            }
            finally
            {
                if (environment != IntPtr.Zero) DestroyEnvironmentBlock(environment);
                if (primaryToken != IntPtr.Zero) CloseHandle(primaryToken);
                if (userToken != IntPtr.Zero) CloseHandle(userToken);
            }
        }

        private static int Failed(string call)
        {
            Log.WriteFormatted("UserAppManager", string.Format("{0} failed, Win32 error {1}.", call, Marshal.GetLastWin32Error()));
            return Errors.REMEX_APPMANAGER_CREATEPROCESS;
        }

        private const uint TOKEN_ALL_ACCESS = 0xF01FF;
        private const int SecurityImpersonation = 2;
        private const int TokenPrimary = 1;
        private const uint CREATE_UNICODE_ENVIRONMENT = 0x00000400;
        private const uint NORMAL_PRIORITY_CLASS = 0x00000020;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct STARTUPINFO
        {
            public int cb;
            public string lpReserved;
            public string lpDesktop;
            public string lpTitle;
            public int dwX, dwY, dwXSize, dwYSize, dwXCountChars, dwYCountChars, dwFillAttribute, dwFlags;
            public short wShowWindow, cbReserved2;
            public IntPtr lpReserved2, hStdInput, hStdOutput, hStdError;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct PROCESS_INFORMATION
        {
            public IntPtr hProcess;
            public IntPtr hThread;
            public int dwProcessId;
            public int dwThreadId;
        }

        [DllImport("kernel32.dll")]
        private static extern uint WTSGetActiveConsoleSessionId();

        [DllImport("wtsapi32.dll", SetLastError = true)]
        private static extern bool WTSQueryUserToken(uint sessionId, out IntPtr token);

        [DllImport("advapi32.dll", SetLastError = true)]
        private static extern bool DuplicateTokenEx(IntPtr existingToken, uint desiredAccess, IntPtr tokenAttributes, int impersonationLevel, int tokenType, out IntPtr newToken);

        [DllImport("userenv.dll", SetLastError = true)]
        private static extern bool CreateEnvironmentBlock(out IntPtr environment, IntPtr token, bool inherit);

        [DllImport("userenv.dll", SetLastError = true)]
        private static extern bool DestroyEnvironmentBlock(IntPtr environment);

        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool CreateProcessAsUser(IntPtr token, string applicationName, StringBuilder commandLine, IntPtr processAttributes, IntPtr threadAttributes,
            bool inheritHandles, uint creationFlags, IntPtr environment, string currentDirectory, ref STARTUPINFO startupInfo, out PROCESS_INFORMATION processInformation);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool CloseHandle(IntPtr handle);
    }
}

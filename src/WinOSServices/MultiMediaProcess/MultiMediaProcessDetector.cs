/*
 * Decides whether a process is a multimedia program by enumerating the modules it has loaded and
 * matching their base names against two fixed lists. A process counts only when it has at least
 * one module from the graphics list and at least one from the utilities list. Failures are logged
 * under the program blocker label and give false rather than an exception. The process handle is
 * closed in every case.
 */
using NordeDor.Common;
using NordeDor.Interop;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace WinOSServices.MultiMediaProcess
{
    public class MultiMediaProcessDetector
    {
        /// <summary>
        /// Entries are lowercase because module names are lowercased before lookup, so a list entry
        /// with capitals would never match.
        /// </summary>
        private static List<string> arrMMMGraphics =
           new List<string>(new string[] { "ddraw.dll", "d3d8.dll", "d3d9.dll", "d3d10.dll", "d3d11.dll", "d3d12.dll", "opengl32.dll", "opengl.dll" });
        private static List<string> arrMMMUtilities =
            new List<string>(new string[] { "dinput.dll", "dsound.dll", "dplay.dll", "dpnet.dll", "dpwsockx.dll", "dpmodemx.dll", "glu32.dll", "glu.dll", "glut32.dll", "glut.dll" });

        /// <summary>
        /// loggingLabel appears only in the outer exception message. For example, a process with
        /// d3d11.dll and dinput.dll loaded returns true, while one with only d3d9.dll and
        /// opengl32.dll returns false because both are graphics modules.
        /// </summary>
        public static bool MultiMediaProcess(Int32 pid, string loggingLabel)
        {
            bool isMultimedia = false;

            IntPtr hndlProcess = IntPtr.Zero;
            // Serves both as the length of the handle array and as the character capacity passed
            // to GetModuleBaseName.
            UInt32 maxHModules = 1024;

            try
            {
                hndlProcess = Win32.OpenProcess(ProcessAccessFlags.QueryInformation | ProcessAccessFlags.VirtualMemoryRead, false, (uint)pid);

                // Step A: Enumerate all of the modules loaded by the process.
                UInt32 needed = 0U;
                UInt32 hModules = 0U;
                IntPtr[] arrHModules = new IntPtr[maxHModules];
                // An IntPtr.Size other than 4 means this code runs as a 64-bit process. On OS
                // major version 6 or later it then uses the Ex call asking for all modules;
                // otherwise it uses the older call.
                if ((Environment.OSVersion.Version.Major >= 6) && (IntPtr.Size != 4))
                {
                    if (Win32.EnumProcessModulesEx(hndlProcess, arrHModules, (UInt32)(IntPtr.Size * maxHModules), ref needed, (UInt32)EnumProcessModulesExFlags.LIST_MODULES_ALL))
                    {
                        // needed is in bytes, so 8192 bytes of handles gives 1024 modules. If the
                        // process has more modules than the array holds, the count is limited to
                        // the array length.
                        hModules = Math.Min(needed / (UInt32)IntPtr.Size, maxHModules);
                    }
                    else
                    {
                        // On failure hModules stays zero, the loop below is skipped and the result
                        // is false.
                        writeLog(string.Format("AN ERROR HAS OCCURRED TRYING TO RETRIEVE 64BIT MODULES IN EnumProcessModulesEx(...): {0}.", Marshal.GetLastWin32Error()));
                    }
                }
                else
                {
                    // This call takes its buffer size in bytes, so the whole handle array is
                    // covered.
                    if (Win32.EnumProcessModules(hndlProcess, arrHModules, (UInt32)(IntPtr.Size * maxHModules), ref needed))
                    {
                        hModules = Math.Min(needed / (UInt32)IntPtr.Size, maxHModules);
                    }
                    else
                    {
                        writeLog(string.Format("AN ERROR HAS OCCURRED TRYING TO RETRIEVE 32BIT MODULES IN EnumProcessModules(...): {0}.", Marshal.GetLastWin32Error()));
                    }
                }

                bool isGraphics = false;
                bool isUtilities = false;
                // Stops at the first module that completes the pair, and a failure reading one
                // module's name is logged before the loop moves on.
                for (Int32 iMod = 0; iMod < hModules; iMod++)
                {
                    StringBuilder moduleName = new StringBuilder((int)maxHModules);
                    try
                    {
                        // A zero return means the name could not be read, and that module is
                        // skipped.
                        if (Win32.GetModuleBaseName(hndlProcess, arrHModules[iMod], moduleName, maxHModules) > 0U)
                        {
                            if (arrMMMGraphics.Contains(moduleName.ToString().ToLower()))
                            {
                                isGraphics = true;
                            }
                            if (arrMMMUtilities.Contains(moduleName.ToString().ToLower()))
                            {
                                isUtilities = true;
                            }
                            if ((isGraphics) && (isUtilities))
                            {
                                isMultimedia = true;
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        writeException(ex);
                    }
                    finally
                    {
                        moduleName = null;
                    }
                }
            }
            catch (Exception ex)
            {
                writeLog(string.Format("AN EXCEPTION HAS OCCURRED WHILE RETRIEVING THE MODULES IN PROCESS {0} (#{1}).", loggingLabel, pid));
                writeException(ex);
            }
            finally
            {
                // Runs even when OpenProcess returned zero or an exception was thrown.
                Win32.CloseHandle(hndlProcess);
            }

            return isMultimedia;
        }

        private static void writeLog(string msg)
        {
            Log.WriteFormatted("PROG BLOCKER", msg);
        }

        private static void writeException(Exception e)
        {
            Log.WriteFormatted("PROG BLOCKER EXCEPTION", e.GetType().ToString());
            Log.WriteException(e);
        }
    }
}

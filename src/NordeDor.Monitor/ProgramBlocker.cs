using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Collections;
using System.IO;
using System.Management;
using System.Text;
using System.Threading;

using NordeDor.Common;
using NordeDor.Interop;
using NordeDor.Monitor.Util;
using WinOSServices.Desktops;
using Microsoft.Win32;

namespace NordeDor.Monitor {

    /// <summary>
    /// Static-only blocker with two paths. A background thread hides visible windows that break the
    /// current list and block mode. A WMI creation watcher ends newly started processes that break
    /// the same rules. Both paths read the same static settings, so they always act on one shared
    /// configuration.
    /// </summary>
    public class ProgramBlocker {
        /// <summary>
        /// This file name is joined under CommonApplicationData\NordeDor by the backup writer, the
        /// backup reader and EndHiding. All three must keep building the same path.
        /// </summary>
        private const string HIDDEN_FAILSAFE = "restore.dat";

        private static bool _isHiding = false;
        private static bool isHiding = false;
        private static int _audioPID = 0;
        private static string _CommonAppPath = string.Empty;

        // I like ReaderWriterLocks, they make it very easy to choose one
        // I also like event watchers because they don't add any overhead
        // to the system while they aren't being triggered... and most
        // events won't be triggered!

        // All code in this class is critical, that means we have to be
        // very careful with alterations
        private static ReaderWriterLock hiddenWindowsLock = new ReaderWriterLock();
        private static ReaderWriterLock oListLock = new ReaderWriterLock();

        //Internal name for the current process.
        private static string _internalName = Process.GetCurrentProcess().MainModule.FileVersionInfo.InternalName;

        //will store a list of windows we hide, so we can un-hide them
        private static ArrayList hiddenWindows = new ArrayList();

        //will store the window event watcher, mew = ManagementEventWatcher, and since events are
        //prefaced by _EventArrived, we get mew_EventArrived instead of mew_EventArrive
        private static ManagementEventWatcher mew = new ManagementEventWatcher();

        //will store the window hiding thread
        private static Thread hidingWindows;

        //Congfiguration variables
        private static int nFlg = 0;
        private static ProgramList oList = new ProgramList();
        private static ProgramList gList = new ProgramList();
        private static bool bAdvanceGameDetection = false;

        // List of Symantec Applications AutoPC depends on that shouldn't be blocked
        static List<string> m_IgnoreList = new List<string>();

        // Is Symantec EndPoint Protection Installed on this machine
        static Boolean m_SymantecEndPointProtectionInstalled = false;

        /// <summary>
        /// Static constructor initializes the symantec ignore list.
        /// </summary>
        static ProgramBlocker() {
            // Entries are compared against lower-cased internal names, so every entry added here
            // must be lower case.
            InitIgnoreList();
        }

        /// <summary>
        /// Add all of the ignored symantec applications to the ignole list.
        /// </summary>
        private static void InitIgnoreList() {
            // Some entries appear both with and without ".exe" because the internal name in the
            // version resource may or may not carry the extension. Matching is exact, after
            // lower-casing only.
            m_IgnoreList.Add("automatic liveupdate scheduler service"); // LuComServer_3_7.ex
            m_IgnoreList.Add("automatic liveupdate");
            m_IgnoreList.Add("ccapp");                                  // CckApp.Exe
            m_IgnoreList.Add("ccevtmgr");                               // CCenter.Exe
            m_IgnoreList.Add("cclgview");                               // CLogView.Exe
            m_IgnoreList.Add("ccsetmgr");                              // CascSSum.Exe
            m_IgnoreList.Add("ccsvchst");                               // CcSvcHst.Exe
            m_IgnoreList.Add("checksum");                               // CheckSum.Exe
            m_IgnoreList.Add("coh.exe");                               // Coh.Exe
            m_IgnoreList.Add("coh32.exe");                               // Coh32.Exe
            m_IgnoreList.Add("controlap.exe");                              // ControlAP.exe
            m_IgnoreList.Add("doscan.exe");                              // DOScan.exe    Network Applications Check Application
            m_IgnoreList.Add("dot1xtray");                              // Dot1xTray.exe
            m_IgnoreList.Add("dwhwizrd.exe");                              // DWHWizrd.exe // Symantec DeepWindow

            // Semi duplicate code for the ProgramBlocker NOT TO BE CONFUSED WITH monitor.cs
            m_IgnoreList.Add("luawrap");                                // LuAWrap.exe
            m_IgnoreList.Add("lsetup");                                 // LSetup.exe
            m_IgnoreList.Add("luall");                                  // LuAll.exe
            m_IgnoreList.Add("lucallbackproxy");                        // LuCallbackProxy.exe
            m_IgnoreList.Add("lucallbackproxy.exe");                        // LuCallbackProxy.exe
            m_IgnoreList.Add("lucheck");                                // LuCheck.exe
            m_IgnoreList.Add("lucomserver");                            // LuComServer.exe
            m_IgnoreList.Add("lucomserver_3_0.exe");                         // LuComServer_3_0.exe
            m_IgnoreList.Add("lucomserver_3_1.exe");                         // LuComServer_3_1.exe
            m_IgnoreList.Add("lucomserver_3_2.exe");                         // LuComServer_3_2.exe
            m_IgnoreList.Add("lucomserver_3_3.exe");                         // LuComServer_3_3.exe
            m_IgnoreList.Add("lucomserver_3_4.exe");                         // LuComServer_3_4.exe
            m_IgnoreList.Add("lucomserver_3_5.exe");                         // LuComServer_3_5.exe
            m_IgnoreList.Add("lucomserver_3_6.exe");                         // LuComServer_3_6.exe
            m_IgnoreList.Add("lucomserver_3_7.exe");                         // LuComServer_3_7.exe
            m_IgnoreList.Add("lucomserver_3_8.exe");                         // LuComServer_3_8.exe
            m_IgnoreList.Add("lucomserver_3_9.exe");                         // LuComServer_3_9.exe
            m_IgnoreList.Add("lucomserver_4_0.exe");                         // LuComServer_4_0.exe
            m_IgnoreList.Add("lucomserver_4_1.exe");                         // LuComServer_4_1.exe
            m_IgnoreList.Add("lucomserver_4_2.exe");                         // LuComServer_4_2.exe
            m_IgnoreList.Add("lucomserver_4_3.exe");                         // LuComServer_4_3.exe
            m_IgnoreList.Add("lucomserver_4_4.exe");                         // LuComServer_4_4.exe
            m_IgnoreList.Add("lucomserver_4_5.exe");                         // LuComServer_4_5.exe
            m_IgnoreList.Add("lucomserver_4_6.exe");                         // LuComServer_4_6.exe
            m_IgnoreList.Add("lucomserver_4_7.exe");                         // LuComServer_4_7.exe
            m_IgnoreList.Add("lucomserver_4_8.exe");                         // LuComServer_4_8.exe
            m_IgnoreList.Add("lucomserver_4_9.exe");                         // LuComServer_4_9.exe
            m_IgnoreList.Add("luconfig");                               // LuConfig.exe
            m_IgnoreList.Add("notifyha");                               // NotifyHA.exe
            m_IgnoreList.Add("nlnhook.exe");                               // nlnhook.exe
            m_IgnoreList.Add("patchwrap");                              // PatchWrap.exe
            m_IgnoreList.Add("rtvscan");                                // RtvScan.exe
            m_IgnoreList.Add("savui.exe");                                // SavUI.exe
            m_IgnoreList.Add("sesclu");                                 // SescLU.exe
            m_IgnoreList.Add("sesclu.exe");                                 // SescLU.exe
            m_IgnoreList.Add("sevinst");                                // SepInst.exe
            m_IgnoreList.Add("smcinst.exe");                                // SmcInst.exe
            m_IgnoreList.Add("smc");
            m_IgnoreList.Add("smcgui");
            m_IgnoreList.Add("snac");
            m_IgnoreList.Add("sndsrvc");
            m_IgnoreList.Add("subupdt.exe");                                // Windows Update Service Check
            m_IgnoreList.Add("symantec alunotify");                     // ALUNotify.exe
            m_IgnoreList.Add("symantec luinit");                        // LuInit.exe
            m_IgnoreList.Add("symantecrootinstaller");
            m_IgnoreList.Add("symcorpui");
            m_IgnoreList.Add("symcorpui.exe");
            m_IgnoreList.Add("symdelta.exe");                               // SymDelta.exe -- Internal Name = "patchcreator"
            m_IgnoreList.Add("ttvstart");                               // TTVStart.exe
            m_IgnoreList.Add("updmgr");                                 // UpdMgr.Exe
            m_IgnoreList.Add("wscsavnotifier.exe");                         // WscSAVNotifier.exe
        }

        /// <summary>
        /// Check if symantec endpoint protection is installed on the local computer.
        /// </summary>
        /// <returns>True/False if installed.</returns>
        private static Boolean isSymantecEndPointProtectionInstalled() {
            Boolean bRet = false;
            try {
                // OpenSubKey returns null when the key is absent. The ValueCount access then
                // throws, the outer catch logs it, and the method returns false.
                RegistryKey regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Symantec\Symantec Endpoint Protection\SMC");
                if (regKey.ValueCount > 0) {
                    try {
                        object oRegValue = regKey.GetValue(@"ProductVersion");
                        // Key for SEP 12.0 has a product version value
                        if (oRegValue != null)
                            bRet = true;
                    } catch (Exception X) { NordeDor.Common.Log.WriteException(X); }
                }
                regKey.Close();
            }
            catch (Exception X) { NordeDor.Common.Log.WriteException(X); }
            return bRet;
        }

        public static bool isWorking = false;
        static bool _bIsEventWatching;

        //Invoked when settings change to unhide applications and update the hiding thread
        private static event SettingChanged updateHidden = new SettingChanged(UpdateHiddenWindows);


        /// <summary>
        /// This is capable of starting up a NordeDor ProgramBlocker from a pre-existing process,
        /// or from a process that just started. Call this when NONE of the ProgramBlocker threads
        /// are active and you want to start only one new ProgramBlocker.
        /// </summary>
        /// <returns>true if successful, false if not</returns>
        public static bool Start() {
            // This must run before anything calls getAudioPID, because that method builds its file
            // path from _CommonAppPath.
            getCommonAppPath();
            // Determine once if Symantec Endpoint Protection is installed on this machine
            m_SymantecEndPointProtectionInstalled = isSymantecEndPointProtectionInstalled();

            try {
                writeLog("Starting Program Blocker");
                writeLog("Program Blocker Internal name is " + _internalName);
                // Start the hide window thread
                isWorking = true;
                // isWorking and isHiding must both be true before the thread starts, otherwise the
                // window_watch loop exits at once.
                isHiding = true;
                hidingWindows = new Thread(new ThreadStart(window_watch));
                hidingWindows.Start();

                // build the connection options (autheorization, authenication etc..)
                // yes we don't need any authentication or authorization because we'll be
                // admins when we start this process, but who's counting?
                ConnectionOptions options = new ConnectionOptions();
                // also, we need to explicitly set privlages if there are any,
                // but since we're just looking at methods we don't need any
                options.EnablePrivileges = true;
                // build the context
                ManagementPath path = new ManagementPath();
                // An empty server name targets the local machine.
                path.Server = "";                   // "" is for current machine
                path.NamespacePath = @"root\CIMV2";

                writeLog("Created WMI Path");

                // build the scope
                ManagementScope scope = new ManagementScope();
                scope.Options = options;
                scope.Path = path;
                scope.Connect();

                writeLog("Connected WMI Scope");

                // build the query
                EventQuery query = new EventQuery();
                // we're looking for every time an instance of the class WIN32_PROCESS is created
                query.QueryString = @"SELECT * FROM __InstanceCreationEvent WITHIN 1 WHERE TargetInstance ISA ""Win32_Process""";

                // and finally, build the watcher

                mew = new ManagementEventWatcher();
                mew.Scope = scope;
                mew.Query = query;

                // tell it what to do when we are at a proc creation
                mew.EventArrived += new EventArrivedEventHandler(mew_EventArrived);

                // Start your engines, lets do this thing!
                mew.Start();

                writeLog("Started WMI event watcher.");
                // Stop checks this flag so that it only calls mew.Stop on a watcher that actually
                // started.
                _bIsEventWatching = true;

                writeLog("Program Blocker Started");
                return true;
            }
            catch (ManagementException mex) {
                Console.WriteLine(mex.ToString());
                writeLog("Error starting Program Blocker. " + mex.Message);
                writeLog("WMI Status Code: " + mex.ErrorCode);
                writeException(mex);
                // When WMI fails, Stop also ends the hiding thread and restores hidden windows.
                // The method still returns true, so the caller carries on without program
                // blocking.
                Stop();

                // This warning goes to the Windows event log, so it is visible even when the
                // program's own log is not.
                EventLog.WriteEntry("NordeDor Monitor", "Program Blocker failed to start, other monitor functions will still work.  Please verify your WMI installation.", EventLogEntryType.Warning);
                return true;
            }
            catch (Exception ex) {
                Console.WriteLine(ex.ToString());
                writeLog("Error starting Program Blocker. " + ex.Message);
                writeException(ex);
                // Any other failure returns false and leaves the hiding thread running, because
                // Stop is not called here.
                return false;
            }
        }


        /// <summary>
        /// This is capable of starting up a NordeDor ProgramBlocker from a pre-existing process,
        /// or from a process that just started. Call this when NONE of the ProgramBlocker threads
        /// are active and you want to start only one new ProgramBlocker. If provided information
        /// is available when starting the ProgramBlocker, the configuration updates prior to starting
        /// the ProgramBlocker to avoid race conditions.
        /// </summary>
        /// <returns>true if successful, false if not</returns>
        public static bool Start(ProgramList listing, int blkMode, ProgramList glisting, bool bUseAGD) {
            //Since we don't know what exceptions there are, we can read in the file
            ReadHiddenWindowLog();
            //And not be concerned about some windows not being hidden.

            // Slightly confusing, but we'll start the
            // PB thread with the default settings, then
            // we'll update to the new settings using the
            // update function
            bool ret = Start();
            if (!ret) {
                return ret;
            }
            // Start runs with the default settings first (nFlg 0 hides nothing). The real settings
            // are applied only after the thread and watcher exist, because update triggers
            // UpdateHiddenWindows, which restarts the thread.
            update(listing, blkMode, glisting, bUseAGD);

            return ret;
        }




        /// <summary>
        /// Stops the ProgramBlocker thread
        /// </summary>
        public static void Stop() {
            writeLog("Stopping Program Blocking");
            bool joined = false;
            isWorking = false;
            try {
                if (hidingWindows != null && hidingWindows.IsAlive) {
                    // The thread sleeps 500 ms per pass, so waiting 500 ms usually lets it notice
                    // isWorking = false. Only if it does not finish in time is it aborted.
                    joined = hidingWindows.Join(500);
                }
                if (!joined && hidingWindows != null) {
                    hidingWindows.Abort();
                }
                // The settings are reset before EndHiding. From then on, both callbacks see nFlg 0
                // and return early.
                nFlg = 0;
                bAdvanceGameDetection = false;
                oList = null;
                gList = null;
                // Every tracked window is shown again and the crash backup is deleted.
                EndHiding();
                if (mew != null) {
                    try {
                        if (_bIsEventWatching) {
                            mew.Stop();
                        }
                    }
                    catch (ManagementException mex) {
                        Console.WriteLine(mex.ToString());
                    }
                    catch (Exception ex) {
                        Console.WriteLine(ex.ToString());
                        writeLog("Non-management error while stopping MEW in stop.");
                        writeException(ex);
                    }
                    // The watcher is disposed even when stopping it failed.
                    mew.Dispose();
                }
            }
            catch (Exception ex) {
                writeLog("Error while stopping.");
                writeException(ex);
            }
            writeLog("Program Blocking stopped.");
        }


        /// <summary>
        /// Gets/sets the blockmode for the window hiding thread. This must be used instead of
        /// setting a value directly to ensure event invocation.
        /// </summary>
        public static int BlockMode {
            get { return nFlg; }
            set {
                nFlg = value;
                // Every setter fires updateHidden. That unhides windows that no longer break the
                // rules, restarts the hiding thread and rewrites the backup.
                updateHidden();
            }
        }
        /// <summary>
        /// Gets/sets the exception list for the window's hiding thread. This must be used instead
        /// of setting a value directly to ensure event invocation.
        /// </summary>
        public static ProgramList Exceptions {
            get { return oList; }
            set {
                oList = value;
                updateHidden();
            }
        }

        /// <summary>
        /// Gets/sets the global exception list for the window's hiding thread. This must be used instead
        /// of setting a value directly to ensure event invocation.
        /// </summary>
        public static ProgramList GExceptions {
            get { return gList; }
            set {
                gList = value;
                updateHidden();
            }
        }




        /// <summary>
        /// Gets/sets the bool that controls if Advance Game Detection will be used or not.
        /// </summary>
        public static bool UseAdvanceGameDetection {
            get { return bAdvanceGameDetection; }
            set {
                bAdvanceGameDetection = value;
                updateHidden();
            }
        }


        /// <summary>
        /// Updates the blocking mode and exception list.
        /// </summary>
        /// <param name="listing">The exception list</param>
        /// <param name="blkMode">The blocking mode</param>
        public static void update(ProgramList listing, int blkMode, ProgramList glisting, bool bUseAGD) {
            writeLog("Updating exceptions list and blockmode.");
            try {
                // All four settings are assigned before the single updateHidden call, so the
                // re-evaluation sees a consistent set.
                oList = listing;
                gList = glisting;
                nFlg = blkMode;
                bAdvanceGameDetection = bUseAGD;

                // The audio PID is refreshed before re-evaluating, so a recorder window hidden
                // earlier is released now.
                getAudioPID();
                updateHidden();
                writeLog("Exceptions list and blockmode updated successfully.");
                writeLog("AdvanceGameDetectionEnabled: " + bAdvanceGameDetection.ToString());
                writeLog("OLIST:");
                writeLog("programs: " + oList.ProgramListString);
                writeLog("flag: " + nFlg.ToString());
                writeLog("count: " + oList.programs.Count);

                writeLog("Global Application Allow List updated successfully.");
                writeLog("GLIST:");
                writeLog("programs: " + gList.ProgramListString);
                writeLog("count: " + gList.programs.Count);
            }
            catch (Exception ex) {
                writeLog("Error occured while updating.");
                writeException(ex);
            }
        }

        /// <summary>
        /// This is the callback function for EnumWindows, it is run on every window
        /// and determines if the window belongs to the exception list or the game list.
        /// if neither, the window should be hidden.
        /// </summary>
        /// <param name="hwnd">A handle to the window</param>
        /// <param name="code">A code sent with the window from Win32API, not actually used</param>
        private static bool EnumWindProc(IntPtr hwnd, int code) {
            int pid = 0;
            Process p = null;
            ProgramListing prog = null;

            // Mode 0 means blocking is off. Mode 1 with an empty list has nothing to block. In
            // both cases the window is skipped, and returning true keeps the enumeration going.
            if (nFlg == 0 || (nFlg == 1 && oList.programs.Count == 0))
                return true;

            try {
                if (Win32.IsWindowVisible(hwnd)) {
                    // Only visible windows are checked. Windows already hidden by this class are
                    // invisible, so they are not added to the list twice.
                    Win32.GetWindowThreadProcessId(hwnd, ref pid);
                    //record the window's size and position and whatnot
                    WINDOWINFO info = new WINDOWINFO();
                    // cbSize has to be set before GetWindowInfo, which uses it to know the
                    // structure size.
                    info.cbSize = (uint)Marshal.SizeOf(info);
                    Win32.GetWindowInfo(hwnd, ref info);
                    var sWindowText = Win32.GetWindowText(hwnd);

                    StringBuilder class_name = new StringBuilder(200);
                    int result = Win32.GetClassName(hwnd, class_name, 200);
                    var sWindowClassName = class_name.ToString();
                    p = Process.GetProcessById(pid);
                    try {
                        prog = getProgramListingFromProcess(p);
                    }
                    catch (Exception ex) {
                        writeLog("Error occurred in EnumWndProc");
                        writeException(ex);
                    }

                    // Last check to see if this window is associated with a monitor studio or a monitor interaction prorcess. Never hide those.
                    bool bIgnoreWindow = false;
                    // A window is exempt if its process shares this program's internal name or
                    // belongs to one of the named helper or system programs. The exemptions are
                    // decided before any list lookup.
                    if (prog.progInternalName == _internalName) {
                        writeLog(string.Format("Ignoring window ({0}) from UPCA process. PID: {1}", sWindowText, pid.ToString()));
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == (("dkInteraction.exe").ToLower())) {
                        writeLog(string.Format("Ignoring window ({0}) from Monitor Interaction Process. PID: {1}", sWindowText, pid.ToString()));
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == (("fenvoRia.exe").ToLower())) {
                        writeLog(string.Format("Ignoring window ({0}) from Monitor Interactive Process. PID: {1}", sWindowText, pid.ToString()));
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == ("sndvol32.exe")) {
                        // Special case - ignore entirely - do not hide
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.Equals("demo64_32.exe", StringComparison.InvariantCultureIgnoreCase)) {
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.Equals("demo64_32.exe", StringComparison.InvariantCultureIgnoreCase)) {
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.Equals("monitorstatereader.exe", StringComparison.InvariantCultureIgnoreCase)) {
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == "wisptis.exe") {
                        // Ignore this entirely 
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == "tabtip.exe" ||     //on desktop virtual keyboard
                             prog.progInternalName.ToLower() == "tabtip32.exe") {  //on desktop virtual keyboard
                                                                                   // Ignore this entirely 
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == "tabtip") {         // Metro touch-screen virtual keyboard
                                                                                    // Special case - ignore entirely - do not hide
                        bIgnoreWindow = true;
                    }
                    else if (prog.progInternalName.ToLower() == "explorer" || prog.progInternalName.ToLower() == "explorer.exe") {
                        // Special case - ignore entirely - do not hide
                        if (sWindowText.ToLower() == "shut down windows") {
                            bIgnoreWindow = true;
                        }
                        else if (sWindowText.ToLower() == "log off windows") {
                            bIgnoreWindow = true;
                        }
                        else if ((info.dwStyle & 0x80000) == 0) //defaultwindowprogramlisting for windows 7 is style -1459617792, windows 8 its 786432. if that is the windows programlisting than DONT HIDE
                        {
                            bIgnoreWindow = true; // code path taken when the process is 'explorer'
                        }
                    }
                    else if (m_SymantecEndPointProtectionInstalled && m_IgnoreList != null) {
                        if (m_IgnoreList.Contains(prog.InternalName.ToLower())) {
                            // Symantec -- EndPoint Protection is installed and the windows belongs to a process that we are
                            // not going to minimize
                            bIgnoreWindow = true;
                        }
                    }

                    //if either list contains the window, unhide it.
                    //We may use the global exceptions list now?
                    int gpos = gList.programs.IndexOf(prog);
                    if (gpos != -1) {
                        bIgnoreWindow = true;
                    }

                    if (!bIgnoreWindow) {
                        int pos = oList.programs.IndexOf(prog);
                        // Mode 1 treats oList as a block list and hides the windows that match it.
                        // Mode 2 treats oList as an allow list and hides the windows that do not
                        // match.
                        if ((pos != -1 && nFlg == 1) || (pos == -1 && nFlg == 2)) {
                            // The PID is re-read on every window, so a recorder started by the
                            // monitor service is spared as soon as its PID file is written.
                            getAudioPID();
                            if (pid != _audioPID) {
                                StringBuilder sb = new StringBuilder();
                                string format = "Hiding Window: {0,-20}" +
                                "Window Text:{1,-20}\r\n\t\t" +
                                "WindowClasss:{2,-20}";
                                sb.AppendFormat(format, prog.InternalName, sWindowText, sWindowClassName);
                                try {
                                    //Check to see if processes are MultiMedia Apps like a Game and check AGD flag.
                                    if (oList.UseAdvanceGameDetection && MultiMediaProcess(pid, prog.InternalName)) {
                                        writeLog(string.Format("Process {0} (id: {1}) is app multimedia application (game).", prog.InternalName, pid.ToString()));

                                        try {
                                            p.Kill();
                                            writeLog(string.Format("Process id {0} has been successfully terminated.", pid.ToString()));
                                        }
                                        catch (Exception ex) {
                                            writeLog(string.Format("Error occurred while trying to terminate process: {0} id: {1}.", prog.InternalName, pid));
                                            writeException(ex);
                                        }
                                    }
                                    else {
                                        // If the lock times out, an ApplicationException is
                                        // thrown, the empty catch swallows it, and the window
                                        // stays visible until the next pass.
                                        hiddenWindowsLock.AcquireWriterLock(TimeSpan.FromSeconds(5));        // wait a total of 5 seconds
                                        try {
                                            //record the hidden window, and "hide" it
                                            hiddenWindows.Add(hwnd);
                                            // 0 is the Win32 hide command.
                                            Win32.ShowWindow(hwnd, 0);
                                            writeLog(sb.ToString());
                                        }
                                        finally {
                                            hiddenWindowsLock.ReleaseWriterLock();
                                        }
                                    }
                                }
                                catch { }
                            }
                        }
                    }
                }
            }
            catch (Exception ex) {
                ex.ToString();
                writeLog("Error occured in enumwndproc for hiding.");
                if (prog != null) {
                    writeLog("Error occurred while processing listing: " + prog.progTitle);
                }
                writeException(ex);
            }
            finally {
                if (p != null) {
                    // The Process object is disposed whatever happened above.
                    p.Dispose();
                }
            }
            return true;
        }


        /// <summary>
        /// This is the callback from WMI and is run when a process is created.
        /// The method will associate the created process with it 'listing'
        /// (internal name, etc) and check if it belongs in the exceptions list
        /// or the global list. If it does or does not, it will kill it.
        /// </summary>
        /// <param name="sender">The object that called this method</param>
        /// <param name="e">Contains the new process info</param>
        private static void mew_EventArrived(object sender, EventArrivedEventArgs e) {
            getAudioPID();
            // This is the same early exit as the hiding path. Mode 0, or mode 1 with an empty
            // list, ends nothing.
            if (nFlg == 0 || (nFlg == 1 && oList.programs.Count == 0))
                return;

            Process p = null;
            ProgramListing prog = null;
            ManagementBaseObject cl = null;
            ManagementBaseObject inst = null;

            try {
                //Gets the newly arrived event,
                //doesn't do anything exceptional here.
                cl = e.NewEvent;
                //Part of filtering to find the information we need..
                inst = (ManagementBaseObject)cl["TargetInstance"];
                int proc_id = Convert.ToInt32(inst["ProcessID"]);
                p = Process.GetProcessById(proc_id);
                try {
                    prog = getProgramListingFromProcess(p);
                }
                catch (Exception ex) {
                    writeLog("Exception occurred in mew_EventArrived");
                    writeException(ex);
                }

                //Get the exceptions list and check
                int gpos = gList.programs.IndexOf(prog);
                if (gpos != -1)
                    return;
                int pos = oList.programs.IndexOf(prog);

                //dirty ignores
                //Wireless Manager process
                if (prog.progInternalName == "WISPTIS.EXE") {
                    return;
                }
                if (prog.progInternalName == "csc.exe") {
                    return;
                }
                if (prog.progInternalName == "vbc.exe") {
                    return;
                }
                if (prog.progInternalName == "sndvol32.exe") {
                    return;
                }
                if (prog.progInternalName == "verclsid.exe") {
                    return;
                }
                if (prog.progInternalName == "consent") {
                    return;
                }
                if (prog.progInternalName.Equals("demo64_32.exe", StringComparison.InvariantCultureIgnoreCase)) {
                    return;
                }
                if (prog.progInternalName.Equals("demo64_32.exe", StringComparison.InvariantCultureIgnoreCase)) {
                    return;
                }
                if (prog.progInternalName.Equals("monitorstatereader.exe", StringComparison.InvariantCultureIgnoreCase)) {
                    return;
                }
                if (prog.progInternalName == "winProcess.exe") {
                    return;
                }
                if (prog.progInternalName == "dkInteraction.exe") {
                    return;
                }
                if (prog.progInternalName == "fenvoRia.exe") {
                    return;
                }

                // Symantec EndPoint Protection installed...exclude killing Symantec Processes that we depend on...
                if (m_SymantecEndPointProtectionInstalled && m_IgnoreList != null) {
                    if (m_IgnoreList.Contains(prog.InternalName.ToLower())) {
                        // Symantec -- EndPoint Protection is installed and the windows belongs to a process that we are
                        // not going to minimize
                        return;
                    }
                }
                //if the process is in the audio file, then it is started by the monitor service
                //for a specific audio recording.  We will ignore it.
                if (proc_id == _audioPID) {
                    return;
                }

                //if in the existing list or not in the allowed list, kill it.
                if ((pos != -1 && nFlg == 1) || (pos == -1 && nFlg == 2)) {
                    //Sends a kill command to the process
                    try {
                        // This is logged before Kill, because MainModule can no longer be read
                        // once the process has exited.
                        writeLog("mew_EventArrived - Process ID: " + p.Id + " has been terminated. Internal_Name: " + prog.InternalName + " FileName: " + p.MainModule.FileName + ".");
                        p.Kill();
                    }
                    catch (Exception ex) {
                        writeLog("Exception occurred in mew_EventArrived() while terminating the process.");
                        writeException(ex);
                    }
                }
            }
            catch (ManagementException mex) {
                Console.WriteLine(mex.ToString());
            }
            catch (Exception ex) {
                Console.WriteLine(ex.ToString());
                writeLog("Non-Management error occured in the MEW_EVENTWATCH.");
            }
            finally {
                if (p != null)
                    p.Dispose();
                if (prog != null)
                    prog = null;
                // The WMI objects are disposed in finally, so each event releases its COM
                // references even when the handler fails.
                if (cl != null)
                    cl.Dispose();
                if (inst != null)
                    inst.Dispose();
            }
        }


        /// <summary>
        /// This is the function that is run as a thread to hide windows
        /// </summary>
        private static void window_watch() {
            //Two constants that determine the ratio of calls to Win32 via EnumWindows to calls to CPU via sleep
            const int runtime = 500; const int sleeptime = 1500;
            //Number of runs between sleeps
            const int interval = sleeptime / runtime;
            int running = 0;

            writeLog("Hiding windows thread started.");
            //Main thread loop
            try {
                while (isWorking && isHiding) {
                    HideAll();
                    // The hiding pass runs before the backup, so the backup includes the windows
                    // hidden in this pass.
                    if (running >= interval) {
                        //This function backs up hidden windows
                        WriteHiddenWindowLog();
                        running = 0;
                    }
                    Thread.Sleep(runtime);
                    running++;
                }
            }
            catch (ThreadAbortException tax) {
                String message = tax.Message;
                // ResetAbort lets the thread fall through to the closing log line when Stop or
                // UpdateHiddenWindows aborts it.
                Thread.ResetAbort();
            }
            catch (Exception ex) {
                writeLog("An Error Occured in the hiding windows thread: " + ex.Message);
                writeException(ex);
            }
            //Now this thread is done
            writeLog("Hiding windows thread ended.");
        }

        /// <summary>
        /// The function responsible for enumerating windows using Win32 api and hiding
        /// those that do not satisfy the requirements of the exception lists and block modes
        /// </summary>
        private static bool HideAll() {
            EnumWindowProc enumproc = new EnumWindowProc(EnumWindProc);
            // This flag tells EndHiding that a pass has run and there may be windows to restore.
            _isHiding = true;
            try {
                VirtualDesktopManager manager = new VirtualDesktopManager();
                var desktops = manager.GetDesktops();
                foreach (var desktop in desktops) {
                    // Every virtual desktop is enumerated. If any enumeration fails, the exception
                    // route falls back to EnumWindows on the current desktop only.
                    if (!Win32.EnumDesktopWindows(desktop.Handle, enumproc, 0)) {
                        throw new Exception(string.Format("EnumDesktopWindows for desktop {0} returned {1}"
                                                            , desktop.Name, Win32.GetLastError()));
                    }
                }
                // On success the fallback EnumWindows call is skipped.
                return true;
            }
            catch (Exception ex) {
                Log.WriteException(ex);
            }

            return Win32.EnumWindows(enumproc, 0);
        }

        /// <summary>
        /// Turns off ProgramBlocker by unhiding all currently hidden windows.
        /// </summary>
        private static void EndHiding() {
            //restore all the hidden windows
            try {
                // If no hiding pass has run since the last EndHiding, the list is not walked.
                if (_isHiding) {
                    try {
                        hiddenWindowsLock.AcquireWriterLock(TimeSpan.FromSeconds(5));                            // wait a total of 5 seconds
                        try {
                            foreach (IntPtr win in hiddenWindows) {
                                Win32.ShowWindow(win, 5);   // SHOWNORMAL
                            }
                            // The list is cleared while still under the writer lock, so no other
                            // path sees restored handles as still hidden.
                            hiddenWindows.Clear();
                        }
                        finally {
                            hiddenWindowsLock.ReleaseWriterLock();
                        }
                    }
                    catch { }
                }
            }
            catch (Exception ex) {
                writeLog("Error occured in EndHiding method. " + ex.Message);
                writeException(ex);
            }
            //We unhid all windows, thread will not look for hidden windows 
            //until the ProgramBlocker starts again.
            _isHiding = false;

            //If we unhid all windows, there's no reason to keep a backup

            {
                string sbackupfile;
                try {
                    sbackupfile = string.Format(@"{0}\NordeDor\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), HIDDEN_FAILSAFE);
                    if (File.Exists(sbackupfile)) {
                        File.Delete(sbackupfile);
                    }
                }
                catch (Exception ex) {
                    writeLog("An error that doesn't probably matter occured deleting the hiddenwindow backup.");
                    writeException(ex);
                }
            }
        }

        //The updateHidden event gets called when settings are changed to unhide applications
        //and update the hiding thread to use the new settings
        private static void UpdateHiddenWindows() {
            ArrayList unhide = new ArrayList();
            try {
                // The reader lock is enough here because this first pass only collects handles
                // into a separate list.
                hiddenWindowsLock.AcquireReaderLock(TimeSpan.FromSeconds(5));                                // Wait a total of 5 seconds

                try {
                    foreach (IntPtr win in hiddenWindows) {
                        int pid = 0;

                        Win32.GetWindowThreadProcessId(win, ref pid);
                        // A PID of 0 means the handle no longer maps to a process. Such a handle
                        // is dropped from tracking and shown.
                        if (pid != 0) {
                            ProgramListing umprog = null;
                            Process p = Process.GetProcessById(pid);
                            try {
                                try {
                                    umprog = getProgramListingFromProcess(p);
                                }
                                catch (Exception ex) {
                                    writeLog("Exception occurred in UpdateHiddenWindows");
                                    writeException(ex);
                                }
                            }
                            finally {
                                if (p != null) {
                                    p.Dispose();
                                }
                            }

                            //Only perform this if the window is not from the UPCA: When we
                            //start or stop the thread we don't need the refreshing otherwise
                            if (umprog.progInternalName != _internalName) {
                                //if the windows is in the exception list and is not in a white list, or it is not in the exception
                                // list and is in a white list, leave it hidden else we unhide it
                                int pos = oList.programs.IndexOf(umprog);
                                int gpos = gList.programs.IndexOf(umprog);
                                // This is the inverse of the hide rule in EnumWindProc. A window
                                // that would no longer be hidden under the new mode or list is
                                // released.
                                if ((pos == -1 && nFlg == 1) || (pos != -1 && nFlg == 2)) {
                                    unhide.Add(win);
                                }
                                else if (pid == _audioPID) {
                                    unhide.Add(win);
                                }
                                else if (umprog.progInternalName == "sndvol32.exe") {
                                    unhide.Add(win);
                                }
                                else if (gpos != -1) {
                                    unhide.Add(win);
                                }
                            }
                        }
                        else {
                            unhide.Add(win);
                        }
                    }
                }
                catch (Exception ex) {
                    writeLog("Error occured while updating hidden windows.");
                    writeException(ex);
                }
                finally {
                    hiddenWindowsLock.ReleaseReaderLock();
                }
            }
            catch { }

            //Pause the hide thread so that the list can be updated safely
            isHiding = false;
            {
                bool joined = false;
                if (hidingWindows != null && hidingWindows.IsAlive) {
                    hidingWindows.Join(500);
                }
                if (!joined) {
                    hidingWindows.Abort();
                }

                //Update the list of hidden windows
                try {
                    hiddenWindowsLock.AcquireWriterLock(TimeSpan.FromSeconds(5));                            // Wait a total of 5 seconds
                    try {
                        foreach (Object o in unhide) {
                            // The tracked handles are removed under the writer lock before any of
                            // them are shown.
                            hiddenWindows.Remove(o);
                        }
                    }
                    finally {
                        hiddenWindowsLock.ReleaseWriterLock();
                    }
                }
                catch { }

                //This function doesn't do anything if ProgramBlocker is stopped.
                WriteHiddenWindowLog();


                //Restart the hide thread
                isHiding = true;
                // A fresh thread is started because the previous one was stopped above. It is
                // created before the windows are shown, so it applies the new settings to them on
                // its next pass.
                hidingWindows = new Thread(new ThreadStart(window_watch));
                hidingWindows.Start();

                foreach (IntPtr win in unhide) {
                    try {
                        // 5 is the Win32 show-normal command, as in EndHiding.
                        Win32.ShowWindow(win, 5);               // SHOWNORMAL
                    }
                    catch (Exception ex) {
                        writeLog("Error while trying to show hidden windows in UpdateHiddenWindows");
                        writeException(ex);
                    }
                }
            }
        }

        static void writeLog(string msg) {
            Log.WriteFormatted("PROG BLOCKER", msg);
        }
        static void writeException(Exception e) {
            Log.WriteFormatted("PROG BLOCKER EXCEPTION", e.GetType().ToString());
            Log.WriteException(e);
        }

        /// <summary>
        /// Creates a ProgramListing from a process
        /// </summary>
        /// <param name="p">The process to create the listing from</param>
        /// <returns>The new listing</returns>
        public static ProgramListing getProgramListingFromProcess(Process p) {
            ProgramListing prog = new ProgramListing();
            try {
                // An internal name or description that is blank in the version resource falls back
                // to the file name. For example, C:\Apps\game.exe becomes game.exe.
                string filename = p.MainModule.FileName;
                int lnIndex = filename.LastIndexOf("\\");
                prog.progInternalName = p.MainModule.FileVersionInfo.InternalName;
                prog.progTitle = p.MainModule.FileVersionInfo.FileDescription;

                if (prog.progInternalName.Trim() == string.Empty) {
                    prog.progInternalName = filename.Substring(lnIndex + 1);
                }
                if (prog.progTitle.Trim() == string.Empty) {
                    prog.progTitle = filename.Substring(lnIndex + 1);
                }
            }
            catch (Exception ex) {
                writeLog("Error while building ProgramListing for process, trying alternative method...");
                writeException(ex);
                // In this fallback, ProcessName is used when MainModule cannot be read.
                // ProcessName has no directory and no extension.
                string filename = string.Empty;
                try {
                    filename = p.MainModule.FileName;
                }
                catch {
                    try {
                        filename = p.ProcessName;
                    }
                    catch {
                        writeLog("Failed to acquire alternative name on process.");
                    }
                }
                // When there is no backslash, LastIndexOf returns -1, Substring(0) keeps the whole
                // name, and ProcessName passes through unchanged.
                int lnIndex = filename.LastIndexOf("\\");
                prog.progInternalName = filename.Substring(lnIndex + 1);
                prog.progTitle = filename.Substring(lnIndex + 1);

                writeLog("Error handled by trimming process internalname and title to filename: " + prog.progInternalName);
            }

            return prog;
        }

        private static bool MultiMediaProcess(int pid, String sProcessName) {
            bool bIsMultiMediaApp = false;

        //  First retrieve the base name of each module loaded within the process
        IntPtr hProcess = IntPtr.Zero;
            try {

                const UInt32 dMaxModules = 1024;
                const UInt32 LIST_MODULES_ALL = 3;
                // Query and VM-read access are what module enumeration and GetModuleBaseName
                // require.
                hProcess = Win32.OpenProcess(ProcessAccessFlags.PROCESS_QUERY_INFORMATION | ProcessAccessFlags.PROCESS_VM_READ, false, (UInt32)pid);

                UInt32 cbNeeded = 0;
                UInt32 dModulesCount = 0;
                // This fixed buffer holds up to 1024 module handles.
                IntPtr[] aModules = new IntPtr[dMaxModules];       

            //Get the version of the OS. If this is for Vista, 7, or 8 then call EnumProcessModulesEx else call EnumProcessModules
            if (Environment.OSVersion.Version.Major >= 6) {
                   // if is 64 bit call 64 bit version of Win32.EnumProcessModulesEx(...)
					if (IntPtr.Size != 4)          // 64 bit
                    {
						// The buffer size passed is in bytes: 8 × 1024 = 8192 on a 64-bit process.
						if (Win32.EnumProcessModulesEx(hProcess, aModules, (UInt32)(IntPtr.Size * dMaxModules), ref cbNeeded, LIST_MODULES_ALL)) {
							// cbNeeded is a byte count. For example, 800 bytes with 8-byte handles
							// is 100 modules.
							dModulesCount = Math.Min(cbNeeded / ((UInt32)IntPtr.Size), dMaxModules);
						}
						else {
                            writeLog(string.Format("AN ERROR HAS OCCURRED TRYING TO RETRIEVE 64BIT MODULES IN EnumProcessModulesEx(...): {0}.", Marshal.GetLastWin32Error()));
                        }
                    }
                    else { //  Otherwise execute a regular call to Win32.EnumProcessModules(...)
						if (Win32.EnumProcessModules(hProcess, aModules, (UInt32)(IntPtr.Size * dMaxModules), ref cbNeeded)) {
                            dModulesCount = Math.Min(cbNeeded / ((UInt32)IntPtr.Size), dMaxModules);
                        }
                        else {
                            writeLog(string.Format("AN ERROR HAS OCCURRED TRYING TO RETRIEVE 32BIT MODULES IN EnumProcessModules(...): {0}.", Marshal.GetLastWin32Error()));
                        }
                }
              }
                else {//  Otherwise execute a regular call to Win32.EnumProcessModules(...)
					if (Win32.EnumProcessModules(hProcess, aModules, (UInt32)(IntPtr.Size * dMaxModules), ref cbNeeded)) {
                        dModulesCount = Math.Min(cbNeeded / ((UInt32)IntPtr.Size), dMaxModules);
                    }
                    else {
                        writeLog(string.Format("AN ERROR HAS OCCURRED TRYING TO RETRIEVE 32BIT MODULES IN EnumProcessModules(...): {0}.", Marshal.GetLastWin32Error()));
                    }
            }
            
                //  Set up some variables for text look up        
                bool bFoundGraphics = false;
                bool bFoundUtilities = false;

                // A process counts as a game only if it loads at least one module from each of the
                // two lists. Either list alone is not enough.
                for (uint i = 0; i < dModulesCount; i++) {
                    StringBuilder szModuleName = new StringBuilder((int)dMaxModules);
                    try {
                        // A return of 0 means the name could not be read. That module is skipped.
                        if (Win32.GetModuleBaseName(hProcess, aModules[i], szModuleName, dMaxModules) > 0) {
                            if (arrMMMGraphics.Contains(szModuleName.ToString().ToLower())) {
                                bFoundGraphics = true;
                            }
                            if (arrMMMUtilities.Contains(szModuleName.ToString().ToLower())) {
                                bFoundUtilities = true;
                            }
                            // The loop stops as soon as both kinds of module have been seen.
                            if (bFoundGraphics && bFoundUtilities) {
                                bIsMultiMediaApp = true;
                                break;
                            }
                        }
                    }
                    catch (Exception ex) {
                        writeException(ex);
                    }
                    finally{
                        szModuleName = null;
                    }
            }
            }
            catch (Exception ex) {
                writeLog(string.Format("AN EXCEPTION HAS OCCURRED WHILE RETRIEVING THE MODULES IN PROCESS {0} (#{1}).", sProcessName, pid));
                writeException(ex);
            }
        finally {
                // The handle is closed in finally, so it is released even when enumeration throws.
                Win32.CloseHandle(hProcess);
            }

            return bIsMultiMediaApp;
        }

        /// <summary>
        /// Module names are lower-cased before comparison, so these entries must stay lower case.
        /// </summary>
        private static List<String> arrMMMGraphics = new List<String>(new String[] { "ddraw.dll", "d3d8.dll", "d3d9.dll", "d3d10.dll", "d3d11.dll", "d3d12.dll", "opengl32.dll", "opengl.dll" });
        private static List<String> arrMMMUtilities = new List<String>(new String[] { "dinput.dll", "dsound.dll", "dplay.dll", "dpnet.dll", "dpwsockx.dll", "dpmodemx.dll", "glu32.dll", "glu.dll", "glut32.dll", "glut.dll" });

        private static void getCommonAppPath() {
            try {
                _CommonAppPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                // The path ends with a backslash so that file names such as "pidlist" can be
                // appended directly.
                _CommonAppPath += "\\NordeDor\\";
            }
            catch (Exception ex) {
                writeLog("Error getting common app path. " + ex.Message);
                writeException(ex);
            }
        }

        private static void getAudioPID() {
            StreamReader sr = null;
            String sTemp = string.Empty;
            // If the file is missing or its first line is blank, the previously read PID stays in
            // effect.
            if (File.Exists(_CommonAppPath + @"pidlist")) {
                try {
                    sr = new StreamReader(_CommonAppPath + @"pidlist", System.Text.Encoding.Default);
                    sTemp = sr.ReadLine();
                    // Only the first line is read, and it must hold a whole decimal PID. Any other
                    // text throws in Convert.ToInt32 and is logged.
                    if (sTemp.Trim() != string.Empty) {
                        _audioPID = Convert.ToInt32(sTemp);
                    }
                }
                catch (Exception ex) {
                    writeLog("Error retrieving auido PID. " + ex.Message);
                    writeException(ex);
                }
                finally {
                    if (sr != null) {
                        sr.Close();
                    }
                }
            }
        }

        private static void WriteHiddenWindowLog() {
            string HiddenWindowBackup = string.Empty;
            StringBuilder sbHidden = new StringBuilder();
            try {
                HiddenWindowBackup = string.Format(@"{0}\NordeDor\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), HIDDEN_FAILSAFE);

                try {
                    hiddenWindowsLock.AcquireReaderLock(TimeSpan.FromSeconds(5));                            // Wait a total of 5 seconds

                    try {
                        // Format: each handle's decimal value followed by a dot. Handles 131234
                        // and 65602 give "131234.65602.".
                        foreach (IntPtr win in hiddenWindows) {
                            sbHidden.AppendFormat("{0}.", win.ToString());
                        }
                    }
                    catch (Exception ex) {
                        writeLog("Error occured while backing up hidden windows, creating list.");
                        writeException(ex);
                    }
                    finally {
                        hiddenWindowsLock.ReleaseReaderLock();
                    }
                    //Write the hidden window handles as a base64 encoded string
                    {
                        try {
                            // FileMode.Create replaces any earlier backup, so the file always
                            // holds only the current list.
                            FileStream fs = new FileStream(HiddenWindowBackup, FileMode.Create);
                            StreamWriter sw = new StreamWriter(fs);
                            byte[] windows = System.Text.Encoding.UTF8.GetBytes(sbHidden.ToString());
                            // The dotted list is stored as Base64 of its UTF-8 bytes.
                            // ReadHiddenWindowLog reverses both steps.
                            string output = Convert.ToBase64String(windows);
                            sw.Write(output);
                            sw.Flush();
                            sw.Close();
                        }
                        catch (Exception ex) {
                            writeLog("Error occured while writing hidden window backup.");
                            writeException(ex);
                        }
                        writeLog("Successfully backed up PID list.");
                    }
                }
                catch (Exception ex) {
                    writeLog("Unable to acquire lock on hiddenWindows.");
                    writeException(ex);
                }
            }
            catch (Exception ex) {
                writeLog("An exception occured while trying to back up the Hidden Window List.");
                writeException(ex);
            }
        }

        private static void ReadHiddenWindowLog() {
            char[] delimit = new char[] { '.' };
            string HiddenWindowBackup = string.Empty;

            string hiddenWindowData = string.Empty;

            try {
                HiddenWindowBackup = string.Format(@"{0}\NordeDor\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), HIDDEN_FAILSAFE);
                if (!File.Exists(HiddenWindowBackup)) {
                    writeLog("No hiddenWindow backup to read.");
                    return;
                }
                FileStream fs = new FileStream(HiddenWindowBackup, FileMode.Open, FileAccess.Read);
                StreamReader sr = new StreamReader(fs);
                hiddenWindowData = sr.ReadLine();
                // The reader is closed before the delete so that the file is not held open.
                sr.Close();
                //Clear the old failsafe
                File.Delete(HiddenWindowBackup);
                //Just in case the ProgramBlocker crashed
                writeLog("Input: " + hiddenWindowData);
                // A missing line (null) or an empty one means there is nothing to restore.
                if (hiddenWindowData == string.Empty || hiddenWindowData == null) {
                    writeLog("No hiddenWindoow backup data.");
                    return;
                }
                // Text that is not valid Base64 throws here, and the outer catch logs it.
                byte[] windows = Convert.FromBase64String(hiddenWindowData);
                hiddenWindowData = System.Text.Encoding.UTF8.GetString(windows);
                writeLog("Input Decoded: " + hiddenWindowData);
                // RemoveEmptyEntries drops the empty piece after the trailing dot.
                string[] hiddenWindowStr = hiddenWindowData.Split(delimit, StringSplitOptions.RemoveEmptyEntries);

                if (hiddenWindowStr.Length == 0) {
                    //Just in case the ProgramBlocker crashed
                    writeLog("No hiddenWindow backup to read.");
                    return;
                }
                IntPtr[] hiddenHandles = new IntPtr[hiddenWindowStr.Length];

                //Converts our strings to integers and uses them to build an array of IntPtr to reference hidden windows
                for (int i = 0; i < hiddenWindowStr.Length; i++) {
                    // Each piece is parsed as a 32-bit integer and wrapped as a window handle.
                    hiddenHandles[i] = new IntPtr(Convert.ToInt32(hiddenWindowStr[i]));
                }

                try {
                    hiddenWindowsLock.AcquireWriterLock(TimeSpan.FromSeconds(5));                            // wait a total of 5 seconds
                    try {
                        // The restored handles replace the current list instead of being added to
                        // it.
                        hiddenWindows.Clear();
                        for (int i = 0; i < hiddenHandles.Length; i++) {
                            hiddenWindows.Add(hiddenHandles[i]);
                        }
                    }
                    catch (Exception ex) {
                        writeLog("Error occured while backing up hidden windows, creating list.");
                        writeException(ex);
                    }
                    finally {
                        hiddenWindowsLock.ReleaseWriterLock();
                    }
                }
                catch (Exception ex) {
                    writeLog("Unable to acquire lock on hiddenWindows.");
                    writeException(ex);
                }
            }
            catch (Exception ex) {
                writeLog("An exception occured while trying to restore the Hidden Window List backup.");
                writeException(ex);
            }
        }
    }
}

using System;
using System.IO;
using System.Runtime.Remoting;
using System.Security.AccessControl;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Interop;
using NordeDor.Monitor;
using NordeDor.Monitor.ModernUI.exe;
using NordeDor.Monitor.Util;
using NordeDor.Util;


namespace NordeDor.Monitor
{
    /// <summary>
    /// Keeps a helper process alive and talks to it over IPC remoting; every call to the helper
    /// goes through RpcExecute, which launches it when needed and can start a watcher thread.
    /// </summary>
    public class ModernUIAppManager : AppManagerAbstract<ModernUIServer>
    {
        /// <summary>
        /// The long name of the exporter process
        /// </summary>
        public const string DKMODERNUILONGNAME = "fenvoRia.exe";

        /// <summary>
        /// Returns the process name of the Remoting server
        /// </summary>
        public override string REMSRVLONGNAME
        {
            get
            {
                return DKMODERNUILONGNAME;
            }
        }

        /// <summary>
        /// Object used for Randomizing the File Name associated with the Remoting server
        /// </summary>
        private FileRandomizer FileRandomizer
        { get; set; }

        private string m_remote_obj;
        /// <summary>
        /// Get the Remote Object Registered for Client Channel
        /// </summary>
        public override string REMOTE_OBJ
        {
            get
            {
                if (string.IsNullOrWhiteSpace(m_remote_obj))
                {
                    // Built once and cached; the client channel registration, the connect call and
                    // the launch checks all use this same URI.
                    m_remote_obj = String.Format("ipc://{0}/{1}", @"DySessModernApp", @"IDySvcModernApi.rem");
                }
                return m_remote_obj;
            }
        }

        /// <summary>
        /// Get the File Name that will be used to register process ID
        /// </summary>
        public override string REMSRVSTATICFILEDESC
        {
            get { return "CF83E11A-19F8-489E-AB93-42E770BAC3E5"; }
        }

        /// <summary>
        /// Acquire the single Remoting Object
        /// </summary>
        /// <returns></returns>
        ModernUIServer ActivateRemotingObject()
        {
            ModernUIServer _iObject = null;

            // The proxy is created for HostProcessServer and cast to ModernUIServer. Connect makes
            // no round trip to the server, so a non-null proxy does not mean the helper is
            // reachable.
            _iObject = (ModernUIServer)RemotingServices.Connect(typeof(HostProcessServer), REMOTE_OBJ);
            if (_iObject != null)
            {
                Log.WriteFormatted(	"RemManager", "AcquireRemotingObject() - Acqured the Proxy Object");
            }
            else
            {
                Log.WriteFormatted(		"RemManager", "AcquireRemotingObject() - Failed to Acquire the Proxy Object");
            }
            return _iObject;
        }

        private UserAppManager myUserAppManager { get; set; }

        //**********************************************************************
        /// <summary>
        /// Constructor
        /// </summary>
        public ModernUIAppManager(bool RegisterChannel, UserAppManager uAppManager) : this(ApplicationInfo.getNordeDorInstallDirectory(), new LogService(), RegisterChannel)
        {
            myUserAppManager = uAppManager;
            
            bKeepProcRunning = true;
        }
        
        //**********************************************************************
        /// <summary>
        /// Constructor
        /// </summary>
        public ModernUIAppManager(string installDir, LogService log, bool RegisterChannel)
            : base(installDir, RegisterChannel)
        {
            // Set the Class Name
            this.ClassName			= "ModernUIAppManager";

            // Set NordeDor Location
            this.DYKNOWINSTALLDIR	= installDir;

            // Randomizer
            this.FileRandomizer = new FileRandomizer(DYKNOWINSTALLDIR, this.REMSRVLONGNAME);

            // Logger
            this.Logger				= log;
            this.bSupportElevation	= false;

            // Set to true here and again by the first constructor; the keep-alive watcher in
            // RpcExecute starts only while this is true.
            this.bKeepProcRunning	= true;
            this.bLaunchAppWithOriginalFileName = false;

            // Register this as a Client Channel
            try
            {
                // Registering the same well-known client type twice in one AppDomain throws. The
                // exception is logged and construction goes on.
                this.remoteEntry = new WellKnownClientTypeEntry(typeof(ModernUIServer), REMOTE_OBJ);
                RemotingConfiguration.RegisterWellKnownClientType(remoteEntry);
                Log.WriteFormatted(this.ClassName, "Registered Client Channel...");
            }
            catch (Exception _e)
            {
                Log.WriteException(_e);
            }
        }

        //==============================================================================
        // Initializer and Launcher
        //==============================================================================
        #region Launch

        //**********************************************************************
        /// <summary>
        /// Launch the server, interop, and client processes

        /// </summary>
        public override void LaunchApp()
        {
            // See if the Remoting Process is currently Running
            if (IsRunning())
            {
                // Already Running
                return;
            }

            // Get the File Path
            string sProcPath = this.FileRandomizer.getRemServPath();

            // pass the arguments and process name which should be cassiusclay!
            string SpecificArguments = String.Format("cassiusclay {0}", Log.getLoggingState);

            logFormatted(this.ClassName, "ProcPath isValid: " + File.Exists(sProcPath));
            logFormatted(this.ClassName, "Launch - ProcCmdLine: " + sProcPath);

            // We should launch on the correct thread and within the correct user process
            int error = 0;
            // A return of zero means the launch succeeded. Any other value is logged as an error,
            // and the stopwatch and remoting test are skipped.
            if ((error = myUserAppManager.doLaunchModern(sProcPath, SpecificArguments)) == 0)
            {
                logFormatted(this.ClassName, "Launch - Succeeded at running process as user.");

                // Wait for 500 ms
                Thread.Sleep(500);

                // The stopwatch covers only RemotingTest, so the 500 ms pause above is not counted
                // in the measured launch time.
                StartLaunchStopWatch();
                Log.WriteFormatted(this.ClassName, "Launch - Started the StopWatch");

                // Attempt to run the Launch using remoting...
                RemotingTest();
                StopLaunchStopWatch();
                Log.WriteFormatted(this.ClassName, "Launch - Stopped the StopWatch");
            }
            else
            {
                Log.WriteError(error, "Failed to launch Modern");
            }
        }

        /// <summary>
        /// keepAlive is true, so a state update also turns on the restart watcher. The state is
        /// stored locally before it is sent, so it is kept even if the remote call throws.
        /// </summary>
        public override int UpdateUserAppState(MonitorEventWksState state)
        {
            Log.WriteFormatted(this.ClassName, "UPDATE_MODERN_APP_STATE -- ModernUIAppManager");
            return RpcExecute<ModernUIServer>(keepAlive: true, logPrefix: "UPDATE_MODERN_APP_STATE", doIt: (robj) =>
            {
                this.myState = state;
                robj.setMyState(state);
                return 0;
            });
        }

        public int OpenApplications(MonitorEventAppPackage AppPkg)
        {
            Log.WriteFormatted(this.ClassName, "OpenApplications");
            return RpcExecute<ModernUIServer>(keepAlive: false, logPrefix: "OpenApplications", doIt: (robj) =>
            {
                return robj.OpenApplications(AppPkg);
            });
        }

        /// <summary>
        /// Returns 0 on success, 900006628 when the helper cannot be prepared, 900006430 on any
        /// exception, or otherwise whatever doIt returns. keepAlive only ever turns
        /// bKeepProcRunning on, never off.
        /// </summary>
        public int RpcExecute<T>(bool keepAlive, String logPrefix, Func<T, int> doIt) where T : RemotingServerObjAbstract
        {
            int retval = 0;

            RemotingServerObjAbstract _iObject = null;
            T robj = default(T);
            try
            {
                // Remember if we want connection to stay open...
                if (keepAlive) this.bKeepProcRunning = true;

                // Make sure the Remoting Process is Running and the Remote Object is Accessible
                if (!PrepForLaunch(ref _iObject))
                {
                    Log.WriteFormatted(this.ClassName, logPrefix + " - Prepare for launch failed, exiting.");
                    retval = 900006628;
                }

                // Provided it is accessible, update the server with the state
                if (retval == 0)
                {
                    // If the prepared object is not a T, robj becomes null and doIt gets null.
                    robj = _iObject as T;
                    Log.WriteFormatted(this.ClassName, logPrefix + " - Retrieved remoting object.");
                    retval = doIt.Invoke(robj);
                    // Logged whatever doIt returned, including non-zero results.
                    Log.WriteFormatted(this.ClassName, logPrefix + " - Success");
                }
                else
                {
                    Log.WriteError(retval, logPrefix + " ERROR !!!!");
                }

                // The last thing that we need to do is keep the process running.
                if (retval == 0 && bKeepProcRunning)
                {
                    // Thread for Watching for Closed Proc (and restart)
                    if ((this.thrdProcWatch == null) ||
                        ((this.thrdProcWatch.ThreadState != ThreadState.Running) &&
                         (this.thrdProcWatch.ThreadState != ThreadState.WaitSleepJoin)))
                    {
                        logFormatted(this.ClassName, "Update State - starting KeepAlive.");

                        this.thrdProcWatch = new Thread(new ThreadStart(keepItRunningThread));
                        this.thrdProcWatch.Start();

                        logFormatted(this.ClassName, "Update State - KeepAlive started.");
                    }
                    else
                    {
                        logFormatted(this.ClassName, "Update State - KeepAlive is already active.");
                    }
                }
            }
            catch (Exception exc)
            {
                retval = 900006430;
                // The same message is logged for every operation, not only for chat.
                Log.WriteFormatted(this.ClassName, logPrefix + " An exception occurred while attempting to pass chat message to form.");
                Log.WriteException(exc);
            }
            return retval;
        }

        private bool logFormatted(String title, String info)
        {
            return Logger.WriteFormatted(title, info);
        }
        private bool logException(Exception ex)
        {
            return Logger.WriteException(ex);
        }
        private bool logError(int err, String strInfo)
        {
            return Logger.WriteError(err, strInfo);
        }

        public int CloseApplications(MonitorEventAppPackage AppPkg)
        {
            Log.WriteFormatted(this.ClassName, "CloseApplications");
            return RpcExecute<ModernUIServer>(keepAlive: false, logPrefix: "CloseApplications", doIt: (robj) =>
            {
                return robj.CloseApplications(AppPkg);
            });
        }
        #endregion
    }
}

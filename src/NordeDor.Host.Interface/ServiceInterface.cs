using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Threading;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using MeltaTro;

namespace NordeDor.Host.Interface
{
    /// <summary>
    /// The NordeDor Service Interface Class.
    /// Makes the Monitor a system service and
    /// defines interactions with the service via
    /// controlling the service (NordeDorMonitor2);
    /// </summary>
    public class ServiceInterface
    {
        private const int SERVICE_CONTROL_NETBINDADD = 7;
        private const int SERVICE_CONTROL_NETBINDDISABLE = 10;
        private const int SERVICE_CONTROL_NETBINDENABLE = 9;
        private const int SERVICE_CONTROL_NETBINDREMOVE = 8; 
        private static NordeDorMonitor2 _dm;
        private static MonitorUpdater myUpdater;

        [DllImport("Kernel32.dll")]
        public static extern void OutputDebugString(string szMessage);

        /// <summary>
        /// DoStart()
        /// Starts, or creates a new NordeDorMonitor2 class instance.
        /// 
        /// The startup work runs on a separate thread.
        /// </summary>
        /// 
        public static void DoStart()
        {
            OutputDebugString("DoStart called.");
            // The startup work runs on its own thread so this call returns to the service host at
            // once; any exception is caught inside the thread and ends in InvokeStop rather than
            // escaping.
            Thread startservicethread = new Thread(() => 
            {
                try
                {
                    int nReturn = 0;

                    InstallState insState = new InstallState();
                    if (insState.UsingMonitor)
                    {
                        _dm = new NordeDorMonitor2(InvokeStop, onFatalException);
                        // Subscribing before Start lets the updater's pause state follow every
                        // status change; a change raised before myUpdater is assigned is dropped
                        // by the null check in the handler.
                        _dm.MonitorStatusChanged += _dm_MonitorStatusChanged;

                        Log.WriteFormatted("SERVICE_INTERFACE", "DoStart() Called.");

                        PreflightChecklist pc = new PreflightChecklist();
                        pc.Verify();

                        nReturn = _dm.Start();
                    }
                    else
                    {
                        Log.WriteFormatted("SERVICE_INTERFACE", "Client-only DoStart() Called.");
                    }

                    // The updater starts even when the monitor is not used or its Start returned
                    // nonzero, so it is running before the stop request below is sent.
                    StartUpdater();

                    // nReturn stays 0 on the client-only path, so only a nonzero result from
                    // NordeDorMonitor2.Start() stops the service.
                    if (nReturn != 0)
                    {
                        Log.WriteFormatted("SERVICE_INTERFACE", "DoStart() - The method NordeDorMonitor2.Start() Failed. Stopping The System Service...");
                        InvokeStop();
                    }

                }
                catch (Exception e)
                {
                    System.Diagnostics.EventLog.WriteEntry("NordeDorClassService", "unhandled exception");
                    OutputDebugString("NordeDorClassService unhandled exception.");
                    Log.WriteFormatted("SERVICE_INTERFACE", "DoStart() - Unhandled exception has occurred. Stopping The System Service...");
                    Log.WriteException(e);

                    InvokeStop();
                }
            });
            startservicethread.Start();
        }

        private static void _dm_MonitorStatusChanged(bool running)
        {
            // myUpdater is set on the updater thread, so the monitor may report a status before it
            // exists.
            if (myUpdater != null)
            {
                // The updater is paused while monitoring runs and resumed when it stops.
                myUpdater.Pause = running;
            }
        }

        private static void StartUpdater()
        {
            // NordeDorSettings.Load() runs on this thread before the deployment group is read, so
            // the caller of StartUpdater never waits on it.
            Thread th = new Thread(new ThreadStart(delegate()
            {
                NordeDorSettings settings = NordeDorSettings.Load();
                IErrorReporter errRep = new ErrorReporter(new LogService());
                DeploymentGroupProvider dgp = new DeploymentGroupProvider(null, null, null);
                DeploymentGroup dg = dgp.Get();

                // Start upgrader process
                myUpdater = new MonitorUpdater(settings.UpdateLocation, dg.Secret.ToString(), errRep, null);
                myUpdater.Start();
            }));
            th.Start();
        }

        /// <summary>
        /// DoStop()
        /// Stops the current NordeDorMonitor2 class instance.
        /// </summary>
        public static void DoStop()
        {
            Log.WriteFormatted("SERVICE_INTERFACE", "DoStop() Called.");

            OutputDebugString("DoStop() called.");

            // check and see if monitor.
            InstallState insState = new InstallState();
            // _dm is set to null after stopping, so a second stop or shutdown request does
            // nothing.
            if (insState.UsingMonitor && _dm != null)
            {
                _dm.Stop();
                _dm = null;
            }
        }

        /// <summary>
        /// DoShutdown()
        /// Stops the current NordeDorMonitor2 class instance.
        /// Same as DoStop, really, should be a bit different
        /// but it is not in the current context.
        /// </summary>
        public static void DoShutdown()
        {
            Log.WriteFormatted("SERVICE_INTERFACE", "DoShutDown() Called.");

            OutputDebugString("DoShutdown() called.");

            // check and see if monitor.
            InstallState insState = new InstallState();
            if (insState.UsingMonitor && _dm != null)
            {
                _dm.Stop();
                _dm = null;
            }
        }

        public static void DoCustomCommand(int command)
        {
            Log.WriteFormatted("SERVICE_INTERFACE", String.Format("DoCustomCommand() Called with code: {0}.", command.ToString()));

            OutputDebugString("DoCustomCommand() called with code: " + command.ToString());

            System.Diagnostics.EventLog.WriteEntry("DYKNOWCLASSSERVICE", "At least this method was called!");
        }

        /// <summary>
        /// Method invokes the stopping of the monitor service.
        /// </summary>
        protected static void InvokeStop()
        {
            try
            {
                Log.WriteFormatted("SERVICE_INTERFACE", "InvokeStop() Called.");
                OutputDebugString("InvokeStop() called.");

                // Stopping goes through the service control manager by the name "IntOnSrv", so
                // DoStop is reached through the normal stop path.
                System.ServiceProcess.ServiceController service = new
                    System.ServiceProcess.ServiceController("IntOnSrv"); //Get service by name

                service.Stop(); // stop actual service (to exit program!)
                service.Dispose();
                Log.WriteFormatted("SERVICE_INTERFACE", "InvokeStop() - Service has been stopped internally");
                EventLog.WriteEntry("DYKNOWCLASSSERVICE", "Service has been stopped internally.");
            }
            catch (Exception e)
            {
                // Failures are only logged; InvokeStop never throws, because it is called from
                // inside the start thread's catch block.
                Log.WriteFormatted("SERVICE_INTERFACE", "InvokeStop() - Service has been stopped internally");
                EventLog.WriteEntry("DYKNOWCLASSSERVICE", "Error occured on invoke stop.\n" + e.ToString());
            }
        }

        /// <summary>
        /// This method is used to process fatal exceptions that would crash the service.
        /// </summary>
        /// <param name="nRetCode"></param>
        /// <param name="e">this is the exception that caused this error</param>
        protected static void onFatalException(int nRetCode, Exception e)
        {
            // The service is stopped and then started again through the service control manager.
            System.ServiceProcess.ServiceController service = new
                    System.ServiceProcess.ServiceController("IntOnSrv"); //Get service by name

            System.Diagnostics.EventLog.WriteEntry("NordeDorClassService", "Fatal exception occured: " + e.Message, System.Diagnostics.EventLogEntryType.Error);
            OutputDebugString("NordeDorClassService: Fatal exception occured: " + e.Message);
            Log.WriteFormatted("SERVICE_INTERFACE", string.Format("onFatalException() - Fatal exception occurred. \nException: {0}", e.Message.ToString()));

            service.Stop();
            // Each wait is capped at 15000 ms, 15 seconds; if the service does not reach the state
            // in time, WaitForStatus throws and the later steps do not run.
            service.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromMilliseconds(15000));
            // A fixed 2000 ms, 2 second, pause comes between the stop and the restart.
            System.Threading.Thread.Sleep(2000);
            service.Start();
            service.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromMilliseconds(15000));
            System.Diagnostics.EventLog.WriteEntry("NordeDorClassService", "Recovering from fatal exception", System.Diagnostics.EventLogEntryType.Information);

            OutputDebugString("NordeDorClassService: Recovering from fatal exception");
            Log.WriteFormatted("SERVICE_INTERFACE", "OnFatalException() - Recovering from fatal exception");

            service.Dispose();
        }
    }
}

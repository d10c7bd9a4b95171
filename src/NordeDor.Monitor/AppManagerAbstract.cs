using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using System.Threading;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Util;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Service side of a helper program (dkInteraction, fenvoRia): starts it in the student's
    /// session, reaches its remoting object of type T at REMOTE_OBJ over an IPC channel, retrying
    /// while it comes up, and with bKeepProcRunning starts it again (with the last state) when it ends.
    /// </summary>
    public abstract class AppManagerAbstract<T> where T : RemotingServerObjAbstract
    {
        /// <summary>
        /// How long (ms) a call keeps retrying while the helper does not answer, and the pause
        /// between attempts: REMOTEEX_REPEATLIMIT / REMOTEEX_REPEATSLEEP attempts in all.
        /// </summary>
        public const int REMOTEEX_REPEATLIMIT = 10000;
        public const int REMOTEEX_REPEATSLEEP = 500;

        private static readonly object channelLock = new object();

        public string ClassName = "AppManagerAbstract";
        public string DYKNOWINSTALLDIR = string.Empty;
        public LogService Logger;
        public WellKnownClientTypeEntry remoteEntry;
        /// <summary>
        /// While true, a watcher thread (keepItRunningThread) starts the helper again when it ends.
        /// </summary>
        public bool bKeepProcRunning;
        /// <summary>
        /// Whether the helper may be started elevated; both helpers run with the user's own token.
        /// </summary>
        public bool bSupportElevation;
        /// <summary>
        /// False starts the helper from a randomly named copy (FileRandomizer).
        /// </summary>
        public bool bLaunchAppWithOriginalFileName = true;
        public Thread thrdProcWatch;
        /// <summary>
        /// The last state handed to the helper; it is handed again after a restart.
        /// </summary>
        public MonitorEventWksState myState = new MonitorEventWksState();

        private readonly bool bypassTokenQuery;
        private readonly Stopwatch launchWatch = new Stopwatch();
        private FileRandomizer randomizer;

        /// <summary>
        /// The helper's program file name.
        /// </summary>
        public abstract string REMSRVLONGNAME { get; }

        /// <summary>
        /// Name of the file that records the helper's process id.
        /// </summary>
        public abstract string REMSRVSTATICFILEDESC { get; }

        /// <summary>
        /// ipc:// address of the helper's remoting object.
        /// </summary>
        public abstract string REMOTE_OBJ { get; }

        protected AppManagerAbstract(string installDir, bool RegisterChannel)
            : this(installDir, null, RegisterChannel, false)
        {
        }

        /// <summary>
        /// RegisterChannel registers this AppDomain's IPC client channel (once); bypassTokenQuery
        /// starts the helper as a plain child process instead of in the console user's session.
        /// </summary>
        protected AppManagerAbstract(string installDir, LogService log, bool RegisterChannel, bool bypassTokenQuery)
        {
            DYKNOWINSTALLDIR = installDir;
            Logger = log;
            this.bypassTokenQuery = bypassTokenQuery;
            if (RegisterChannel)
            {
                lock (channelLock)
                {
                    if (!Array.Exists(ChannelServices.RegisteredChannels, c => c is IpcClientChannel || c is IpcChannel))
                        ChannelServices.RegisterChannel(new IpcClientChannel(), false);
                }
            }
        }

        private T Connect()
        {
            return (T)Activator.GetObject(typeof(T), REMOTE_OBJ);
        }

        /// <summary>
        /// True when the helper's remoting object answers now (one attempt).
        /// </summary>
        public bool IsRunning()
        {
            try
            {
                Connect().Test();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Waits up to REMOTEEX_REPEATLIMIT ms for the helper to answer and records its process id.
        /// </summary>
        public bool RemotingTest()
        {
            int nLimit = REMOTEEX_REPEATLIMIT / REMOTEEX_REPEATSLEEP;
            Exception last = null;
            for (int i = 0; i < nLimit; i++)
            {
                try
                {
                    T obj = Connect();
                    obj.Test();
                    RecordProcId(obj.GetProcId());
                    Log.WriteFormatted(ClassName, "RemotingTest - " + REMSRVLONGNAME + " answered.");
                    return true;
                }
                catch (Exception e)
                {
                    last = e;
                    Thread.Sleep(REMOTEEX_REPEATSLEEP);
                }
            }
            Log.WriteFormatted(ClassName, "RemotingTest - " + REMSRVLONGNAME + " did not answer.");
            if (last != null)
                Log.WriteException(last);
            return false;
        }

        /// <summary>
        /// Makes sure the helper runs (starting it when it does not answer) and hands back its
        /// remoting object; false when it cannot be reached.
        /// </summary>
        public bool PrepForLaunch(ref RemotingServerObjAbstract remObj)
        {
            remObj = null;
            if (!IsRunning())
            {
                Log.WriteFormatted(ClassName, "PrepForLaunch - " + REMSRVLONGNAME + " is not answering, launching it.");
                LaunchApp();
                if (!IsRunning())
                    return false;
            }
            remObj = Connect();
            return remObj != null;
        }

        /// <summary>
        /// Starts the helper with the launch key and the logging state, then waits for it to answer.
        /// </summary>
        public virtual void LaunchApp()
        {
            if (IsRunning())
                return;
            string path = Path.Combine(DYKNOWINSTALLDIR, REMSRVLONGNAME);
            if (!bLaunchAppWithOriginalFileName)
            {
                if (randomizer == null)
                    randomizer = new FileRandomizer(DYKNOWINSTALLDIR, REMSRVLONGNAME);
                path = randomizer.getRemServPath();
            }
            int error = new UserAppManager(bypassTokenQuery).doLaunchModern(path, String.Format("cassiusclay {0}", Log.getLoggingState));
            if (error == 0)
            {
                Thread.Sleep(500);
                StartLaunchStopWatch();
                RemotingTest();
                StopLaunchStopWatch();
            }
            else
            {
                Log.WriteError(error, ClassName + ": failed to launch " + path);
            }
        }

        /// <summary>
        /// Hands the state to the helper and keeps it for a restart.
        /// </summary>
        public virtual int UpdateUserAppState(MonitorEventWksState state)
        {
            RemotingServerObjAbstract remObj = null;
            try
            {
                myState = state;
                if (!PrepForLaunch(ref remObj))
                    return Errors.ERR_APPMANAGER_PREP_SETSTATE;
                return remObj.setMyState(state);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return Errors.EX_APPMANAGER_SETSTATE;
            }
        }

        public void StartLaunchStopWatch()
        {
            launchWatch.Reset();
            launchWatch.Start();
        }

        public void StopLaunchStopWatch()
        {
            launchWatch.Stop();
            Log.WriteFormatted(ClassName, string.Format("Launch of {0} took {1} ms.", REMSRVLONGNAME, launchWatch.ElapsedMilliseconds));
        }

        private string ProcIdFile
        {
            get { return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "NordeDor"), REMSRVSTATICFILEDESC); }
        }

        private void RecordProcId(int pid)
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(ProcIdFile));
                File.WriteAllText(ProcIdFile, pid.ToString());
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// The helper process recorded by the last successful RemotingTest, or null.
        /// </summary>
        private Process RecordedProcess()
        {
            try
            {
                return Process.GetProcessById(int.Parse(File.ReadAllText(ProcIdFile).Trim()));
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Watcher thread: while bKeepProcRunning, waits for the helper to end and then starts it
        /// again with the last state.
        /// </summary>
        public void keepItRunningThread()
        {
            Log.WriteFormatted(ClassName, "KeepAlive - watching " + REMSRVLONGNAME);
            while (bKeepProcRunning)
            {
                Process helper = RecordedProcess();
                if (helper != null)
                {
                    while (bKeepProcRunning && !helper.WaitForExit(REMOTEEX_REPEATSLEEP))
                    {
                    }
                }
                else
                {
                    Thread.Sleep(REMOTEEX_REPEATSLEEP);
                }
                if (bKeepProcRunning && !IsRunning())
                {
                    Log.WriteFormatted(ClassName, "KeepAlive - " + REMSRVLONGNAME + " ended, starting it again.");
                    LaunchApp();
                    if (IsRunning())
                        UpdateUserAppState(myState);
                }
            }
            Log.WriteFormatted(ClassName, "KeepAlive - stopped watching " + REMSRVLONGNAME);
        }
    }
}

/*
 * Acts as the client side of a .NET Remoting IPC link to a separate interaction process, through
 * an InteractionServer proxy. It forwards file-transfer, poll, demo-mode, frame and chat requests
 * to that process. Most calls repeat the same steps: PrepForLaunch supplies the remote object
 * through a ref parameter, the method makes one remote call, and remoting failures are turned into
 * numeric codes, often with a bounded retry loop. A worker thread runs file-transfer prompts until
 * subscribers accept the submitted files. A one-second timer polls for participant chat messages
 * and passes them out through the messagesSubmitted event.
 */
using System;
using System.Collections.Generic;
using NordeDor.Common;
using System.Threading;
using System.Runtime.Remoting;
using NordeDor.Interop;
using NordeDor.ElviLio.Monitor;
using NordeDor.ElviLio.Graphics;
using System.Timers;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Gives the base manager its process name, identifier and remoting URL through the overriding
    /// properties, and adds typed wrappers around each remote InteractionServer call. State shared
    /// across calls is the current file-transfer worker thread, the chat poll timer and its two
    /// flags, and myState from the base class.
    /// </summary>
    public class InteractionAppManager : AppManagerAbstract<InteractionServer>
    {
        #region CONSTANTS
        public const string DKINTERACTIONLONGNAME = "dkInteraction.exe";
        #endregion

        #region PRIVATE VARIABLES
        private Thread _asynchUpdateFileTransfer;
        #endregion

        #region PROTECTED VARIABLES

        #endregion

        #region PUBLIC VARIABLES

        #endregion

        #region OVERLOADING PROPERTIES
        /// <summary>
        /// The executable name the base manager works with for this remote server.
        /// </summary>
        public override string REMSRVLONGNAME
        {
            get { return DKINTERACTIONLONGNAME; }
        }

        /// <summary>
        /// A fixed identifier string handed to the base manager as-is.
        /// </summary>
        public override string REMSRVSTATICFILEDESC
        {
            get { return "C85B41A4-445A-4d2d-9F95-1FE77B1FB132"; }
        }

        public override string REMOTE_OBJ
        {
            get { return "ipc://DySessInteractionApp/IDySvcInteractionApi.rem"; }
        }
        #endregion

        #region EVENT HANDLING

        /// <summary>
        /// Subscribers report their result through the out parameter. When several handlers are
        /// attached, each one assigns nRetCode and the value from the last handler invoked is the
        /// one the caller sees.
        /// </summary>
        public delegate void FilesSubmittedHandler(MonitorEventFileGroup filegroup, out int nRetCode);

        /// <summary>
        /// Backing delegate for FilesSubmitted. The explicit add/remove accessors keep it private,
        /// so RaiseFilesSubmitted is the only place that invokes it.
        /// </summary>
        private FilesSubmittedHandler FilesSubmittedHandle;
        public event FilesSubmittedHandler FilesSubmitted
        {
            add { FilesSubmittedHandle += value; }
            remove { FilesSubmittedHandle -= value; }
        }

        public delegate void ChatMessagesSubmittedHandler(List<MonitorChat> messages);

        private ChatMessagesSubmittedHandler ChatMessagesSubmittedHandle;
        /// <summary>
        /// Created lazily by StartChatListening on the first chat state that calls for polling.
        /// After that it is only stopped and restarted, never replaced.
        /// </summary>
        private System.Timers.Timer messageTimer;
        /// <summary>
        /// Read by ChatMessageTimer after each tick to decide whether to restart the timer.
        /// SetMessageTimer(false) clears it, so a tick already running when polling is switched off
        /// does not rearm the timer.
        /// </summary>
        private bool allowChatting = false;
        /// <summary>
        /// Set while GetParticipantChats is talking to the remote object. An overlapping call sees
        /// true and returns an empty list instead of making a second remote request.
        /// </summary>
        private bool processingChats = false;
        public event ChatMessagesSubmittedHandler messagesSubmitted
        {
            add { ChatMessagesSubmittedHandle += value; }
            remove { ChatMessagesSubmittedHandle -= value; }
        }
        #endregion

        #region BASIC HANDING CONSTRUCTOR

        /// <summary>
        /// Uses the NordeDor install directory and a new LogService, and never bypasses the token
        /// query.
        /// </summary>
        public InteractionAppManager(bool RegisterChannel) : this(NordeDor.Common.ApplicationInfo.getNordeDorInstallDirectory(), new LogService(), RegisterChannel, false) { }

        /// <summary>
        /// The base constructor runs first. This constructor then sets logging, the class name and
        /// the flags, and registers the remoting client type, so the proxy is in place before any
        /// of the wrapper methods run.
        /// </summary>
        public InteractionAppManager(String installDir, LogService log, bool RegisterChannel, bool bypassTokenQuery)
            : base(installDir, log, RegisterChannel, bypassTokenQuery)
        {
            Logger = log;
            DYKNOWINSTALLDIR = installDir;
            // Adds the resolver that returns the already loaded assembly holding MCRClass when the
            // runtime asks for it by its exact full name. This runs before the client type is
            // registered.
            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);

            ClassName = "InteractionAppManager";
            // Replaces the installDir value assigned a few lines above, so from here on the
            // monitor install directory is the value in use.
            DYKNOWINSTALLDIR = ApplicationInfo.getMonitorInstallDirectory();

            bSupportElevation = false;
            bLaunchAppWithOriginalFileName = false;

            try
            {
                // Once the type is registered, InteractionServer instances created in this
                // AppDomain become proxies to REMOTE_OBJ rather than local objects. If
                // registration throws, the exception is logged and construction still completes.
                remoteEntry = new WellKnownClientTypeEntry(typeof(InteractionServer), REMOTE_OBJ);
                RemotingConfiguration.RegisterWellKnownClientType(remoteEntry);
                Log.WriteFormatted(ClassName, "Registered Client Channel...");
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        #endregion

        #region GENERAL FUNCTIONALITY CALLED BY EVENTS
        /// <summary>
        /// Answers only for a request whose full name matches exactly, including version, culture
        /// and key. Any other request gets null, which leaves resolution to other handlers or lets
        /// the load fail.
        /// </summary>
        private System.Reflection.Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            System.Reflection.Assembly assJar = typeof(NordeDor.ElviLio.Monitor.MCRClass).Assembly;

            if (args.Name == assJar.FullName)
            {
                return assJar;
            }

            return null;
        }

        /// <summary>
        /// With no subscribers the result is 0, so callers such as ProcessFileTransferState treat
        /// the files as accepted and stop looping.
        /// </summary>
        public void RaiseFilesSubmitted(MonitorEventFileGroup files, out int nRetCode)
        {
            if (FilesSubmittedHandle != null)
                FilesSubmittedHandle(files, out nRetCode);
            else
                nRetCode = 0;
        }

        /// <summary>
        /// Takes object so it can serve as a callback with an untyped argument. Arguments of any
        /// other type are ignored, and the subscriber's result code is discarded.
        /// </summary>
        public void ParticipantFilesSubmitted(object obj)
        {
            if (obj is MonitorEventFileGroup)
            {
                Log.WriteFormatted(ClassName, "File Transfer - Firing the FilesSubmitted Event!");
                Int32 tempResultCode;
                RaiseFilesSubmitted(obj as MonitorEventFileGroup, out tempResultCode);
            }
        }

        /// <summary>
        /// Returns the remote SetFileUploadStatus result on success. If PrepForLaunch fails it
        /// returns 900006203 at once. A RemotingException reporting an ended pipe gives 900006403
        /// with no retry. Any other RemotingException gives 900006303 and is retried after a sleep.
        /// Any other exception gives 900006403 and stops.
        /// </summary>
        public Int32 doUpdateFileUploadStatus(FileTransferUploadData data)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;

            try
            {
                Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - You got CALLED!");

                // Sets the number of attempts from the base class time budget and per-attempt
                // sleep. For example, a budget of 5000 and a sleep of 500 give 10 attempts. If the
                // budget is smaller than the sleep, integer division gives 0, the loop never runs
                // and the method returns 0.
                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                while (!bCallSuccessful &&
                    ctrT < nLimit)
                {
                    // Cleared on each attempt so the 900006303 left by a failed attempt does not
                    // survive into a later successful one.
                    nRetCode = 0;

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Prepare for launch failed, exiting.");
                            // Returning from inside the try still runs the finally block, but
                            // skips the closing "done being CALLED" log line.
                            return 900006203;
                        }

                        remev = (_remev as InteractionServer);
                        Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Retrieved remoting object.");
                        nRetCode = remev.SetFileUploadStatus(data);
                        bCallSuccessful = true;
                        break;

                    }
                    catch (RemotingException re)
                    {
                        // Matching on message text picks out a closed IPC pipe. The peer is
                        // treated as gone, so retrying would not help and the loop ends.
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006403;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006303;
                            // Once ctrT reaches nLimit the loop ends and 900006303 from the last
                            // attempt is what the method returns.
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }
                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006403;
                        break;
                    }
                }
            }
            catch (RemotingException re)
            {
                // Reached only for exceptions thrown outside the inner try, for example from the
                // logging or the sleep inside the inner handlers.
                Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Exception trying to create Remoting Object.");
                Log.WriteException(re);
                nRetCode = 900006303;
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - Unexpected exception.");
                Log.WriteException(e);
                nRetCode = 900006403;
            }
            finally
            {
                remev = null;
            }

            Log.WriteFormatted(ClassName, "Update File Transfer Upload Status - You done being CALLED!");
            return nRetCode;
        }

        /// <summary>
        /// bRetry is written only when the remote call succeeds; on any failure the caller's value
        /// is left as it was. The return value follows the same codes and retry rules as
        /// doUpdateFileUploadStatus and is 0 on success.
        /// </summary>
        public Int32 ShowTranferRetryDialog(ref bool bRetry, int InRetCode)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;

            try
            {
                Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - You got CALLED!");

                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                while(!bCallSuccessful && 
                    ctrT < nLimit)
                {
                    nRetCode = 0;

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Prepare for launch failed, exiting.");
                            return 900006203;
                        }

                        remev = (_remev as InteractionServer);

                        Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Retrieved remoting object.");
                        // InRetCode is passed through to the remote dialog, and its answer is
                        // reported back through bRetry.
                        bRetry = remev.ShowTransferRetryDialog(InRetCode);
                        bCallSuccessful = true;
                        break;

                    }
                    catch (RemotingException re)
                    {
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006403;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006303;
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }
                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006403;
                        break;
                    }
                }
            }
            catch (RemotingException re)
            {
                Log.WriteFormatted(ClassName, "UShow Transfer Retry Dialog - Exception trying to create Remoting Object.");
                Log.WriteException(re);
                nRetCode = 900006303;
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - Unexpected exception.");
                Log.WriteException(e);
                nRetCode = 900006403;
            }
            finally
            {
                remev = null;
            }

            Log.WriteFormatted(ClassName, "Show Transfer Retry Dialog - You done being CALLED!");
            return nRetCode;
        }
        
        /// <summary>
        /// On success files is replaced by whatever GetFileTransferResponse returns, which may be
        /// null, and 0 is returned. On failure files keeps its previous value and a code is
        /// returned under the same rules as doUpdateFileUploadStatus.
        /// </summary>
        public Int32 doUpdateFileTransferState(MonitorEventWksState newstate, ref MonitorEventFileGroup files)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;

            try
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - You got CALLED!");

                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                while (!bCallSuccessful &&
                    ctrT < nLimit)
                {
                    nRetCode = 0;

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Prepare for launch failed, exiting.");
                            return 900006203;
                        }

                        remev = (_remev as InteractionServer);
                        Log.WriteFormatted(ClassName, "Update File Transfer State - Retrieved remoting object.");
                        files = remev.GetFileTransferResponse(newstate);
                        bCallSuccessful = true;
                        break;

                    }
                    catch (RemotingException re)
                    {
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006403;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006303;
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }
                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "Update File Transfer State - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006403;
                        break;
                    }
                }
            }
            catch (RemotingException re)
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - Exception trying to create Remoting Object.");
                Log.WriteException(re);
                nRetCode = 900006303;
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - Unexpected exception.");
                Log.WriteException(e);
                nRetCode = 900006403;
            }
            finally
            {
                remev = null;
            }

            Log.WriteFormatted(ClassName, "Update File Transfer State - You done being CALLED!");
            return nRetCode;
        }

        /// <summary>
        /// Like doUpdateFileTransferState, except that the current files and an error text are also
        /// sent, so the remote form can be shown again with the earlier selection and the reason it
        /// was rejected.
        /// </summary>
        public Int32 reShowFileTransferForm(MonitorEventWksState newstate, ref MonitorEventFileGroup files, string error)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;

            try
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - You got CALLED!");

                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                while (!bCallSuccessful &&
                    ctrT < nLimit)
                {
                    nRetCode = 0;

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Prepare for launch failed, exiting.");
                            return 900006203;
                        }

                        remev = (_remev as InteractionServer);
                        Log.WriteFormatted(ClassName, "Update File Transfer State - Retrieved remoting object.");
                        // The response replaces files only on success, so the next loop round in
                        // ProcessFileTransferState works with what the user submitted this time.
                        files = remev.ReShowFileTransfer(newstate, files, error);
                        bCallSuccessful = true;
                        break;

                    }
                    catch (RemotingException re)
                    {
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006403;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "Update File Transfer State - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006303;
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }
                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "Update File Transfer State - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006403;
                        break;
                    }
                }
            }
            catch (RemotingException re)
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - Exception trying to create Remoting Object.");
                Log.WriteException(re);
                nRetCode = 900006303;
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "Update File Transfer State - Unexpected exception.");
                Log.WriteException(e);
                nRetCode = 900006403;
            }
            finally
            {
                remev = null;
            }

            Log.WriteFormatted(ClassName, "Update File Transfer State - You done being CALLED!");
            return nRetCode;
        }

        /// <summary>
        /// Starts a new worker thread for the given state and returns 0 in every case. Any
        /// exception, including one from starting the thread, is logged.
        /// </summary>
        public Int32 handleFileTransferState(MonitorEventWksState newState)
        {
            Int32 nRetCode = 0;
            Log.WriteFormatted(ClassName, "handleFileTransferState - You've been called");

            try
            {
                // Only one transfer prompt is kept running. A worker still alive from an earlier
                // state is aborted before the new one starts, and any exception from the abort is
                // logged.
                if (this._asynchUpdateFileTransfer != null && this._asynchUpdateFileTransfer.IsAlive)
                {
                    try
                    {
                        this._asynchUpdateFileTransfer.Abort();
                    }
                    catch (Exception e)
                    {
                        Log.WriteException(e);
                    }
                }

                // The worker gets the state as its start argument, so ProcessFileTransferState has
                // to cast it back from object.
                this._asynchUpdateFileTransfer = new Thread(new ParameterizedThreadStart(ProcessFileTransferState));
                Log.WriteFormatted(ClassName, "File Transfer - Launching Thread");
                this._asynchUpdateFileTransfer.Start(newState);

                // Saved only after the thread has started. If starting throws, the earlier myState
                // is kept.
                this.myState = newState;

                Log.WriteFormatted(ClassName, "File Transfer - State archived.\n" + this.myState.ToString());
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }

            return nRetCode;
        }

        /// <summary>
        /// Runs on the worker thread and keeps prompting until the submitted files are accepted or
        /// the user stops submitting. Example: the first round calls doUpdateFileTransferState, the
        /// user submits, and a subscriber returns 5. The next round calls reShowFileTransferForm
        /// with Errors.getMessage(5). The user submits again, the subscriber returns 0 and the loop
        /// ends.
        /// </summary>
        public void ProcessFileTransferState(object o)
        {
            Log.WriteFormatted(ClassName, "File Transfer - Thread Started.");
            // An argument that is not a MonitorEventWksState gives null here. The loop is then
            // skipped and only the start and end log lines are written.
            MonitorEventWksState mews = o as MonitorEventWksState;
            Int32 nRetCode = 0;

            if (mews != null)
            {
                // Starts as an empty group that the first remote call replaces.
                MonitorEventFileGroup files = new MonitorEventFileGroup();

                do
                {
                    Int32 nLocalRetCode;
                    // nRetCode is 0 only on the first round or after the files were accepted. Any
                    // other value is a subscriber's rejection code, which selects the re-show form
                    // with that code's message.
                    if (nRetCode == 0)
                        nLocalRetCode = doUpdateFileTransferState(mews, ref files);
                    else
                        nLocalRetCode = reShowFileTransferForm(mews, ref files, NordeDor.Common.Errors.getMessage(nRetCode));

                    // Subscribers are raised only for a successful remote call that returned
                    // files. A null group means the user did not submit anything.
                    if (nLocalRetCode == 0 &&
                        files != null)
                    {
                        RaiseFilesSubmitted(files, out nRetCode);
                    }
                    else
                    {
                        // Forcing 0 ends the do-while, so a failed remote call or an empty answer
                        // stops the prompting instead of looping.
                        nRetCode = 0;
                        Log.WriteFormatted(ClassName, "File Transfer - User did not submit files");
                    }
                }
                while (nRetCode != 0);
            }
            Log.WriteFormatted(ClassName, "File Transfer - Thread Ended.");
        }

        /// <summary>
        /// Hands the files the teacher sent, fetched into folder, to the interaction application,
        /// which puts them in place and tells the student. Failures are only logged.
        /// </summary>
        public void ReceiveFiles(MonitorEventFileGroup filegroup, string folder)
        {
            RemotingServerObjAbstract _remev = null;

            try
            {
                // A PrepForLaunch failure returns without notice, so callers cannot tell whether
                // the files were handed over.
                if (!PrepForLaunch(ref _remev))
                {
                    Log.WriteFormatted(ClassName, "ReceiveFiles - Prepare for launch failed, exiting.");
                    return;
                }
                (_remev as InteractionServer).ReceiveFiles(filegroup, folder);
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "ReceiveFiles - An exception occurred while attempting to hand over the received files.");
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Shows the poll to the student (an empty one takes the open poll down) and waits for the
        /// chosen short answer; null when none was chosen or the call failed.
        /// </summary>
        public string GetPollAnswer(MonitorPoll poll)
        {
            RemotingServerObjAbstract _remev = null;

            try
            {
                if (!PrepForLaunch(ref _remev))
                {
                    Log.WriteFormatted(ClassName, "GetPollAnswer - Prepare for launch failed, exiting.");
                    return null;
                }
                // The remote answer is returned as it comes back. Every failure path, whether a
                // preparation failure or any exception, returns null.
                return (_remev as InteractionServer).GetPollAnswer(poll);
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "GetPollAnswer - An exception occurred while attempting to show the poll.");
                Log.WriteException(e);
                return null;
            }
        }

        /// <summary>
        /// Retries only on RemotingException, sleeping between attempts. Any non-zero result ends
        /// the loop at once after WriteError logs it, whether it comes from a preparation failure
        /// (900006216), a proxy that is not an InteractionServer (900006216) or the remote
        /// HandleDemoCommand itself. Other exceptions give 900006424.
        /// </summary>
        public Int32 HandleDemoModeCommand(MonitorDemoMode cmd)
        {
            RemotingServerObjAbstract _remev = null;
            Int32 nRetCode = 0;
            bool bCallSuccessful = false;

            // Attempts follow the same budget/sleep division as the other retry loops; a result of
            // 0 skips the loop and returns 0.
            int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
            int ctrT = 0;
            while(!bCallSuccessful && 
                ctrT < nLimit)
            {
                nRetCode = 0;
                Log.WriteFormatted(ClassName, "HandleDemoModeCommand- requires KeepAlive.");
                try
                {
                    // Unlike the file-transfer wrappers, this does not return early. It sets the
                    // code, so the shared check below logs it and breaks.
                    if (!PrepForLaunch(ref _remev))
                    {
                        Log.WriteFormatted(ClassName, "HandleDemoModeCommand - Prepare for launch failed, exiting.");
                        nRetCode = 900006216;
                    }
                    
                    if (nRetCode == 0)
                    {
                        
                        // The as cast guards against PrepForLaunch supplying an object of another
                        // remoting type; such an object is treated like a preparation failure.
                        InteractionServer remev = (_remev as InteractionServer);
                        if (remev != null)
                        {
                            nRetCode = remev.HandleDemoCommand(cmd);
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "HandleDemoModeCommand - Prepare for launch did not return InteractionServer, exiting.");
                            nRetCode = 900006216;
                        }
                    }
                    // Both branches break, so the loop repeats only through the RemotingException
                    // handler.
                    if (nRetCode == 0)
                    {
                        bCallSuccessful = true;
                        break;
                    }
                    else
                    {
                        Log.WriteError(nRetCode, "RemManager: HandleDemoModeCommand - ERROR !!!!");
                        break;
                    }

                }
                catch (RemotingException re)
                {
                    Log.WriteFormatted(ClassName, "HandleDemoModeCommand - Exception trying to create Remoting Object.");
                    Log.WriteException(re);
                    nRetCode = 900006324;
                    // After the last RemotingException attempt, 900006324 is what the method
                    // returns.
                    Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                    ctrT++;
                }
                catch (Exception e)
                {
                    Log.WriteFormatted(ClassName, "HandleDemoModeCommand - Unexpected exception.");
                    Log.WriteException(e);
                    nRetCode = 900006424;
                    break;
                }
                finally
                {
                    // Cleared after every attempt so PrepForLaunch gets a null reference again on
                    // the next round.
                    _remev = null;
                }
            }
            return nRetCode;
        }

        /// <summary>
        /// Same structure and retry rules as HandleDemoModeCommand. The codes are 900006621 for
        /// preparation or cast failure, 900006325 for the last remoting failure and 900006425 for
        /// other exceptions. A non-zero result from the remote HandleFrame ends the loop without
        /// retrying.
        /// </summary>
        public Int32 HandleFrame(Frame frame)
        {
            RemotingServerObjAbstract _remev = null;
            Int32 nRetCode = 0;
            bool bCallSuccessful = false;

            int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
            int ctrT = 0;
            while (!bCallSuccessful &&
                ctrT < nLimit)
            {
                
                nRetCode = 0;
                Log.WriteFormatted(ClassName, "HandleFrame- requires KeepAlive.");
                try
                {
                    if (!PrepForLaunch(ref _remev))
                    {
                        Log.WriteFormatted(ClassName, "HandleFrame - Prepare for launch failed, exiting.");
                        nRetCode = 900006621;
                    }

                    if (nRetCode == 0)
                    {

                        InteractionServer remev = (_remev as InteractionServer);
                        if (remev != null)
                        {
                            nRetCode = remev.HandleFrame(frame);
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "HandleFrame - Prepare for launch did not return InteractionServer, exiting.");
                            nRetCode = 900006621;
                        }
                    }
                    if (nRetCode == 0)
                    {
                        bCallSuccessful = true;
                        break;
                    }
                    else
                    {
                        Log.WriteError(nRetCode, "RemManager: HandleFrame - ERROR !!!!");
                        break;
                    }

                }
                catch (RemotingException re)
                {
                    Log.WriteFormatted(ClassName, "HandleFrame - Exception trying to create Remoting Object.");
                    Log.WriteException(re);
                    nRetCode = 900006325;
                    Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                    ctrT++;
                }
                catch (Exception e)
                {
                    Log.WriteFormatted(ClassName, "HandleFrame - Unexpected exception.");
                    Log.WriteException(e);
                    nRetCode = 900006425;
                    break;
                }
                finally
                {
                    _remev = null;
                }
            }
            return nRetCode;
        }


        public Int32 TemplateMethod(string strPath)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;

            try
            {
                if (!PrepForLaunch(ref _remev))
                {
                    Log.WriteFormatted(ClassName, "Prepare for launch failed, exiting.");
                    nRetCode = 900006410;
                }
                
                if (nRetCode == 0)
                {
                    Log.WriteFormatted(ClassName, "Retrieved remoting object, attempting to launch application/document.");
                    Log.WriteFormatted(ClassName, "Successfully launched application/document.");
                }
                else
                {
                    Log.WriteError(nRetCode, "ERROR !!!!");
                }
            }
            catch (Exception e)
            {
                nRetCode = 900006410;
                Log.WriteFormatted(ClassName, "exception occurred while attempting to launch file/document.");
                Log.WriteException(e);
            }

            return nRetCode;
        }

        /// <summary>
        /// Takes untyped arguments so it can be used as a callback, and discards the code
        /// HandleChatState returns.
        /// </summary>
        public void ProcessChatState(Object s, Object d)
        {
            Log.WriteFormatted(ClassName, "ProcessChatState called.");
            HandleChatState(s, d);
        }

        /**
        * Sets the current State of the chat for Interaction so it can view the message table if needed.
        */
        public Int32 HandleChatState(Object s, Object d)
        {
            // Arguments of the wrong type become null. A null data is still passed to
            // SetChatState, and reading data.chatState afterwards throws, which the inner timer
            // catch logs.
            MonitorEventWksState state = (s as MonitorEventWksState);
            MonitorChatData data = (d as MonitorChatData);
            Int32 nRetCode = 0;

            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;


            try
            {
                Log.WriteFormatted(ClassName, "Handle Chat State - You got Called!");

                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                // Same attempt budget as the other wrappers. Success ends the loop through
                // bCallSuccessful rather than a break, and a preparation failure breaks at once
                // with 900006626.
                while (!bCallSuccessful &&
                    ctrT < nLimit)
                {

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "HandleChatState - Prepare for launch failed, exiting.");
                            nRetCode = 900006626;
                            break;
                        }
                        else
                        {
                            remev = (_remev as InteractionServer);
                            Log.WriteFormatted(ClassName, "HandleChatState - Retrieved remoting object.");
                            remev.SetChatState(state, data);
                            Log.WriteFormatted(ClassName, "HandleChatState - Successfully set Chat State.");
                            bCallSuccessful = true;
                            try
                            {
                                // Any state other than HIDDEN and OPEN turns message polling on,
                                // while HIDDEN or OPEN turns it off. For example, moving from a
                                // polled state to OPEN stops the existing timer, and moving back
                                // starts the same timer again.
                                if (data.chatState != (Int32)ChatState.HIDDEN &&
                                    data.chatState != (Int32)ChatState.OPEN)
                                {
                                    if (this.messageTimer == null)
                                    {
                                        // The first time polling is needed, the timer is created
                                        // and started together; later it is only restarted.
                                        StartChatListening();
                                    }
                                    else
                                    {
                                        SetMessageTimer(true);
                                    }
                                }
                                else if (this.messageTimer != null)
                                {
                                    // Runs only if a timer exists. When no timer was ever created
                                    // there is nothing to stop.
                                    SetMessageTimer(false);
                                    Log.WriteFormatted(ClassName, "HandleChatState - Participant message timers stopped.");
                                }
                            }
                            catch (Exception te)
                            {
                                // Timer errors are caught here so they do not change the outcome
                                // of the remote chat-state call, which has already succeeded.
                                Log.WriteFormatted(ClassName, "HandleChatState - Exception occured trying to set messageTimer.");
                                Log.WriteException(te);
                            }
                        }
                    }
                    catch (RemotingException re)
                    {
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "HandleChatState - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006626;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "HandleChatState - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006626;
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }

                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "HandleChatState - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006626;
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                nRetCode = 900006426;
                Log.WriteFormatted(ClassName, "HandleChatState - An exception occurred while attempting to set Chat State.");
                Log.WriteException(e);
            }

            return nRetCode;
        }

        /*
         * Sends the chat message to Interaction. If it is opened, it will display the chat message local.
         * Either way Interaction will have access to the full MonitorChat so if it needs to load it later, it can.
        */
        public void HandleChatMessage(MonitorChat mc)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;


            try
            {
                // A single attempt with no retry. The code is used only for logging, because the
                // method returns nothing to its caller.
                if (!PrepForLaunch(ref _remev))
                {
                    Log.WriteFormatted(ClassName, "HandleChatMessage - Prepare for launch failed, exiting.");
                    nRetCode = 900006627;
                }

                // The remote object receives the full MonitorChat, so the interaction side can
                // keep it even when the message is not shown at once.
                if (nRetCode == 0)
                {
                    remev = (_remev as InteractionServer);
                    Log.WriteFormatted(ClassName, "HandleChatMessage - Retrieved remoting object.");
                    remev.HandleChatMessage(mc);
                    Log.WriteFormatted(ClassName, "HandleChatMessage - Successfully received Chat Message.");
                }
                else
                {
                    Log.WriteError(nRetCode, "HandleChatMessage - ERROR !!!!");
                }
            }
            catch (Exception e)
            {
                nRetCode = 900006427;
                Log.WriteFormatted(ClassName, "HandleChatMessage - An exception occurred while attempting to pass chat message to form.");
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Same single-attempt pattern as HandleChatMessage, for a list of messages. The codes
        /// 900006428 and 900006429 only go to the log.
        /// </summary>
        public void HandleChatMessageMult(List<MonitorChat> lst)
        {
            Int32 nRetCode = 0;
            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;

            try
            {
                if (!PrepForLaunch(ref _remev))
                {
                    Log.WriteFormatted(ClassName, "HandleChatMessageMult - Prepare for launch failed, exiting.");
                    nRetCode = 900006428;
                }

                if (nRetCode == 0)
                {
                    remev = (_remev as InteractionServer);
                    remev.HandleChatMessageMult(lst);
                }
                else
                {
                    Log.WriteError(nRetCode, "HandleChatMessageMult - ERROR !!!!");
                }
            }
            catch (Exception e)
            {
                nRetCode = 900006429;
                Log.WriteFormatted(ClassName, "HandleChatMessageMult - An exception occurred while attempting to pass chat messages to form.");
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// The null check makes a repeat call a no-op and keeps one timer per manager. Once
        /// created, SetMessageTimer handles start and stop.
        /// </summary>
        private void StartChatListening()
        {
            try
            {
                if (this.messageTimer == null)
                {
                    Log.WriteFormatted(ClassName, "StartChatListening - Participant message timer starting.");
                    this.messageTimer = new System.Timers.Timer();
                    // The interval is in milliseconds, so the timer polls once a second.
                    // System.Timers.Timer raises Elapsed on a thread-pool thread, so
                    // ChatMessageTimer does not run on the caller's thread.
                    this.messageTimer.Interval = 1000;
                    this.messageTimer.Elapsed += new ElapsedEventHandler(ChatMessageTimer);
                    // Set before Start so the first tick is allowed to rearm the timer.
                    this.allowChatting = true;
                    this.messageTimer.Start();
                }
            }
            catch (Exception e)
            {
                Log.WriteFormatted(ClassName, "StartChatListening - An exception occured trying to start the message timer for monitor chat.");
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Does nothing before StartChatListening has created the timer. Both branches change
        /// allowChatting together with the timer, so a tick in progress respects the new setting.
        /// </summary>
        public void SetMessageTimer(bool start)
        {
            if (this.messageTimer != null)
            {
                if (start)
                {
                    Log.WriteFormatted(ClassName, "SetMessageTimer - Starting Timer");
                    allowChatting = true;
                    this.messageTimer.Start();
                }
                else
                {
                    Log.WriteFormatted(ClassName, "SetMessageTimer - Stopping Timer");
                    allowChatting = false;
                    this.messageTimer.Stop();
                }
            }
        }

        /// <summary>
        /// Each tick pulls pending messages and the current chat user from the remote side. It then
        /// forwards the messages and pushes updated user data when the user has changed.
        /// </summary>
        private void ChatMessageTimer(object sender, ElapsedEventArgs e)
        {
            string cdID = null;
            string curFN = null;
            // Stopping first keeps a slow remote call from overlapping the next one-second tick.
            // The timer is restarted at the end only if polling is still allowed.
            this.messageTimer.Stop();
            try
            {
                List<MonitorChat> chats = null;
                chats = GetParticipantChats(ref cdID, ref curFN);
                // The event is raised only for a non-empty list with at least one subscriber, so
                // empty polls cause no notifications.
                if (chats != null && chats.Count > 0 &&
                    ChatMessagesSubmittedHandle != null)
                {
                    ChatMessagesSubmittedHandle(chats);
                }
                // Both values are set only when GetCurrentChatUser returned exactly two entries.
                // Otherwise the user check is skipped for this tick.
                if(cdID != null && curFN != null)
                    CheckForChangedDUser(cdID, curFN);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }

            // Exceptions are logged above, so a failed poll still reaches this point and polling
            // continues.
            if (this.allowChatting)
            {
                this.messageTimer.Start();
            }

        }

        /// <summary>
        /// Returns an empty list when a poll is already running, when preparation fails or when the
        /// proxy is not an InteractionServer. Otherwise it returns whatever GetChatMessages
        /// returns, which may be null; the caller checks for that.
        /// </summary>
        private List<MonitorChat> GetParticipantChats(ref string cdID, ref string curFN)
        {
            List<MonitorChat> chats = new List<MonitorChat>();
            // Skips overlapping calls instead of waiting; the finally block clears the flag on
            // every exit path.
            if (!processingChats)
            {
                processingChats = true;
                try
                {
                    Int32 nRetCode = 0;
                    RemotingServerObjAbstract _remev = null;
                    InteractionServer remev = null;

                    if (!PrepForLaunch(ref _remev))
                    {
                        Log.WriteFormatted(ClassName, "GetParticipantChats - Prepare for launch failed, exiting.");
                        nRetCode = 900006627;
                    }

                    if (nRetCode == 0)
                    {
                        remev = (_remev as InteractionServer);
                        if (remev == null)
                        {
                            Log.WriteFormatted(ClassName, "GetParticipantChats - Remoting object is null.");
                            // This early return still runs the finally block, so processingChats
                            // is reset.
                            return chats;
                        }
                        chats = remev.GetChatMessages();
                        List<string> str = remev.GetCurrentChatUser();
                        // The entries are read as the user ID followed by the full name. For
                        // example, ["u1","Full Name"] sets cdID to "u1" and curFN to "Full Name".
                        // A list of any other length leaves both ref values as they were.
                        if (str.Count == 2)
                        {
                            cdID = str[0];
                            curFN = str[1];
                        }
                    }
                    else
                    {
                        Log.WriteError(nRetCode, "GetParticipantChats - ERROR !!!!");
                    }
                }
                finally
                {
                    // Reset on every exit, including when an exception is thrown.
                    processingChats = false;
                }
            }
            return chats;
        }

        //Encapsulated code used to send current userinfo to interaction when messages are sent.
        private void CheckForChangedDUser(string currentID, string currentFN)
        {
            MonitorChatData data = null;
            try
            {
                // Gets the current chat user held by the monitor's shared Instance. A null result
                // means nothing is sent.
                data = NordeDorMonitor2.Instance.GetCurrentUserForChat();
                if (data != null)
                {
                    // Either the ID or the full name differing from what the remote side reported
                    // is enough to push the full data again. The returned code is not checked, and
                    // exceptions are logged.
                    if (currentID != data.userName ||
                        currentFN != data.userFullName)
                    {
                        HandleUpdateChatData(data);
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Uses the same attempt budget and error mapping as HandleChatState, but without the timer
        /// handling. Every failure path returns 900006626, except exceptions outside the loop,
        /// which give 900006426.
        /// </summary>
        private Int32 HandleUpdateChatData(Object d)
        {
            MonitorChatData data = (d as MonitorChatData);
            Int32 nRetCode = 0;

            RemotingServerObjAbstract _remev = null;
            InteractionServer remev = null;
            bool bCallSuccessful = false;


            try
            {

                int nLimit = InteractionAppManager.REMOTEEX_REPEATLIMIT / InteractionAppManager.REMOTEEX_REPEATSLEEP;
                int ctrT = 0;
                while (!bCallSuccessful &&
                    ctrT < nLimit)
                {

                    try
                    {
                        if (!PrepForLaunch(ref _remev))
                        {
                            Log.WriteFormatted(ClassName, "HandleUpdateChatData - Prepare for launch failed, exiting.");
                            nRetCode = 900006626;
                            break;
                        }
                        else
                        {
                            remev = (_remev as InteractionServer);
                            remev.UpdateChatData(data);
                            // Success ends the loop through the flag rather than a break; no other
                            // work follows in this attempt.
                            bCallSuccessful = true;
                        }
                    }
                    catch (RemotingException re)
                    {
                        if (re.Message.Contains("Failed to read from an IPC Port: The pipe has been ended."))
                        {
                            Log.WriteFormatted(ClassName, "HandleUpdateChatData - Pipe was ended error, exiting out.");
                            Log.WriteException(re);
                            bCallSuccessful = true;
                            nRetCode = 900006626;
                            break;
                        }
                        else
                        {
                            Log.WriteFormatted(ClassName, "HandleUpdateChatData - Exception trying to create Remoting Object.");
                            Log.WriteException(re);
                            nRetCode = 900006626;
                            Thread.Sleep(InteractionAppManager.REMOTEEX_REPEATSLEEP);
                            ctrT++;
                        }

                    }
                    catch (Exception e)
                    {
                        Log.WriteFormatted(ClassName, "HandleUpdateChatData - Unexpected exception.");
                        Log.WriteException(e);
                        nRetCode = 900006626;
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                nRetCode = 900006426;
                Log.WriteFormatted(ClassName, "HandleUpdateChatData - An exception occurred while attempting to set update chat data.");
                Log.WriteException(e);
            }

            return nRetCode;
        }
        #endregion
    }
}

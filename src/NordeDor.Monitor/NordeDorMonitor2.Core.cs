using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Common.MonitorTypes;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Monitor;
using NordeDor.Util;
using Frame = NordeDor.ElviLio.Graphics.Frame;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The monitor agent of a student PC, as the service runs it: MCRClass finds the monitor
    /// session that takes this workstation and carries state and messages; each teacher command is
    /// handed to the feature that does it: ProgramBlocker in the service, the Start-screen, URL and
    /// open/close work to fenvoRia (ModernUIAppManager), file request, chat and demonstration to
    /// dkInteraction (InteractionAppManager).
    /// </summary>
    public partial class NordeDorMonitor2
    {
        public delegate void StopServiceHandler();
        public delegate void FatalExceptionHandler(int nRetCode, Exception e);
        public delegate void MonitorStatusChangedHandler(bool running);

        /// <summary>
        /// True when a monitor session takes this workstation, false when it lets it go.
        /// </summary>
        public event MonitorStatusChangedHandler MonitorStatusChanged;

        /// <summary>
        /// nWhoType / nToWhoType of the instructor's monitor (MonitorType's 1).
        /// </summary>
        private const int INSTRUCTOR = 1;
        private const int THUMBNAIL_WIDTH = 320;
        /// <summary>
        /// How long (ms) handed-in files wait for the instructor's id: its messages come at least
        /// once a minute (the teacher's monitor refreshes its thumbnails every minute).
        /// </summary>
        private const int INSTRUCTOR_WAIT = 60000;

        private readonly StopServiceHandler stopService;
        private readonly FatalExceptionHandler fatalException;
        private MCRClass mcr;
        private InteractionAppManager interaction;
        private ModernUIAppManager modernUI;
        /// <summary>
        /// The state last handed to the features.
        /// </summary>
        private MonitorEventWksState applied = ClearedState();
        /// <summary>
        /// Held while a state is read and applied: the attach and the message loop both do it,
        /// and the state read last must be the one applied last.
        /// </summary>
        private readonly object stateLock = new object();
        private Guid instructor = Guid.Empty;
        /// <summary>
        /// Set once a message from the monitor session's instructor has named it.
        /// </summary>
        private readonly ManualResetEvent instructorKnown = new ManualResetEvent(false);
        private bool monitored;
        private bool stopping;
        /// <summary>
        /// Whether this agent started ProgramBlocker (its WMI watcher is built only when needed).
        /// </summary>
        private bool programBlocking;

        public NordeDorMonitor2(StopServiceHandler stop, FatalExceptionHandler onFatalException)
        {
            stopService = stop;
            fatalException = onFatalException;
            Instance = this;
        }

        /// <summary>
        /// Starts looking for a monitor session; 0, or MCR_START_FAILED when the parts could not
        /// be set up.
        /// </summary>
        public int Start()
        {
            try
            {
                AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
                interaction = new InteractionAppManager(true);
                interaction.FilesSubmitted += interaction_FilesSubmitted;
                interaction.messagesSubmitted += interaction_messagesSubmitted;
                // The IPC client channel is this process's one, registered by InteractionAppManager.
                modernUI = new ModernUIAppManager(false, new UserAppManager());
                mcr = new MCRClass(Guid.Empty, (int)MonitorType.SET_IT, null);
                mcr.MonitorEvent += mcr_MonitorEvent;
                mcr.FileRequestRetryEvent += mcr_FileRequestRetryEvent;
                Log.WriteFormatted("NordeDorMonitor2", "Monitor started.");
                return 0;
            }
            catch (Exception e)
            {
                Log.WriteException(e, (int)NordeDor_Error.MCR_START_FAILED);
                return (int)NordeDor_Error.MCR_START_FAILED;
            }
        }

        /// <summary>
        /// Leaves the monitor session, lifts every block and ends the helper programs.
        /// </summary>
        public void Stop()
        {
            stopping = true;
            // Handed-in files waiting for the instructor go on (and fail) rather than hold the stop.
            instructorKnown.Set();
            AppDomain.CurrentDomain.UnhandledException -= CurrentDomain_UnhandledException;
            if (mcr != null)
                mcr.ServiceShutDown();
            if (programBlocking)
                ProgramBlocker.Stop();
            if (interaction != null)
            {
                interaction.SetMessageTimer(false);
                EndHelper(interaction);
            }
            if (modernUI != null)
                EndHelper(modernUI);
            SetMonitored(false);
            Log.WriteFormatted("NordeDorMonitor2", "Monitor stopped.");
        }

        private static void EndHelper<T>(AppManagerAbstract<T> manager) where T : RemotingServerObjAbstract
        {
            manager.bKeepProcRunning = false;
            try
            {
                RemotingServerObjAbstract helper = null;
                if (manager.IsRunning() && manager.PrepForLaunch(ref helper))
                    helper.End();
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            fatalException((int)NordeDor_Error.FAIL, e.ExceptionObject as Exception ?? new Exception(Convert.ToString(e.ExceptionObject)));
        }

        private void SetMonitored(bool running)
        {
            if (monitored != running)
            {
                monitored = running;
                if (MonitorStatusChanged != null)
                    MonitorStatusChanged(running);
            }
        }

        #region MCRClass events
        private void mcr_MonitorEvent(MonitorEventData o)
        {
            try
            {
                switch (o.EventType)
                {
                    case (int)MonitorEventType.WKS_ATTACH:
                        SetMonitored(true);
                        UpdateState();
                        break;
                    case (int)MonitorEventType.WKS_DETACH:
                    case (int)MonitorEventType.WKS_DETACH_USER:
                        SetMonitored(false);
                        if (!stopping)
                        {
                            // The next session's instructor is named by that session's messages.
                            instructorKnown.Reset();
                            lock (stateLock)
                                ApplyState(ClearedState());
                        }
                        break;
                    case (int)MonitorEventType.MESSAGE_FROM_SERVER:
                        HandleMessage((MCRMessageData)o.data);
                        break;
                    case (int)MonitorEventType.FILE_TRANSFER_UPLOAD:
                        interaction.doUpdateFileUploadStatus((FileTransferUploadData)o.data);
                        break;
                    case (int)MonitorEventType.FILE_TRANSFER_WKS_FILE:
                        WriteFileChunk((MonitorEventFile)o.data);
                        break;
                    case (int)MonitorEventType.SAFE_STOP_SVC:
                        stopService();
                        break;
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        private void mcr_FileRequestRetryEvent(ref bool bRetry, int InRetCode)
        {
            interaction.ShowTranferRetryDialog(ref bRetry, InRetCode);
        }

        private void HandleMessage(MCRMessageData msg)
        {
            if (msg.nFromWhoType == INSTRUCTOR)
            {
                instructor = msg.gFromWho;
                instructorKnown.Set();
            }
            switch (msg.nMCRCommand)
            {
                case MonitorCommand.WKS_UPDATE_STATE:
                    UpdateState();
                    break;
                case (int)MCRMessageData.MessageType.UPDATE_AGENT:
                    SendThumbnail(msg.gFromWho);
                    break;
                case MonitorCommand.SEND_SHUTDOWN:
                    ShutDown((MonitorEventShutDown)msg.oData);
                    break;
                case MonitorCommand.SEND_OPENAPP:
                    LogResult(Errors.ERR_MCR_SVC_OPENAPP, modernUI.OpenApplications((MonitorEventAppPackage)msg.oData));
                    break;
                case MonitorCommand.SEND_CLOSEAPP:
                    LogResult(Errors.ERR_MCR_SVC_CLOSEAPP, modernUI.CloseApplications((MonitorEventAppPackage)msg.oData));
                    break;
                case MonitorCommand.SEND_OPENURL:
                    // The student's default browser opens the address as a program would be opened.
                    MonitorEventAppPackage page = new MonitorEventAppPackage();
                    page.Apps.Add(new ApplicationInfo { Name = ((MonitorEventURL)msg.oData).URL, AppPath = ((MonitorEventURL)msg.oData).URL });
                    LogResult(Errors.ERR_MCR_SVC_OPENURL, modernUI.OpenApplications(page));
                    break;
                case MonitorCommand.WKS_CHAT:
                    interaction.HandleChatMessage((MonitorChat)msg.oData);
                    break;
                case MonitorCommand.WKS_CHATMULTI:
                    interaction.HandleChatMessageMult(((MonitorChatGroup)msg.oData).Chats);
                    break;
                case MonitorCommand.SEND_FILEGROUP:
                    ReceiveFiles((MonitorEventFileGroup)msg.oData);
                    break;
                case (int)MCRMessageData.MessageType.DEMO_STARTSTOP:
                    LogResult(Errors.ERR_MCR_DEMO_HANDLECOMMAND, interaction.HandleDemoModeCommand((MonitorDemoMode)msg.oData));
                    break;
                case (int)MCRMessageData.MessageType.DEMO_FRAME_UPDATE:
                    LogResult(Errors.ERR_MCR_DEMO_HANDLEFRAME, interaction.HandleFrame((Frame)msg.oData));
                    break;
                case (int)MCR_COMMAND_TYPE.MCR_RC_START:
                    StartRealTime(msg.gFromWho, (MonitorEventRCStart)msg.oData);
                    break;
                case (int)MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE:
                    AnswerKeepAlive(msg.gFromWho, (MonitorEventRCKeepAlive)msg.oData);
                    break;
                case (int)MCR_COMMAND_TYPE.MCR_REALTIME_SST:
                case (int)MonitorEventType.RS_END:
                    StopRealTime();
                    break;
                case (int)MonitorEventType.RS_RESTART:
                    RestartRealTime(msg.gFromWho);
                    break;
                case (int)MonitorEventType.RS_RC_INPUT:
                    Util.KeySender.SendInputs(((MonitorEventRCInputPackage)msg.oData).inputs);
                    break;
            }
        }

        private static void LogResult(int error, int nRetCode)
        {
            if (nRetCode != 0)
                Log.WriteError(error, "NordeDorMonitor2: the command failed with " + nRetCode);
        }
        #endregion

        #region State
        private static MonitorEventWksState ClearedState()
        {
            MonitorEventWksState state = new MonitorEventWksState();
            state.oAppsList = new ProgramList();
            state.gAppsList = new ProgramList();
            state.oUrlBList = new URLWhiteList();
            state.oFileTransfer = new MonitorFileTransfer();
            return state;
        }

        /// <summary>
        /// Reads what the teacher set for this workstation and applies it.
        /// </summary>
        private void UpdateState()
        {
            lock (stateLock)
            {
                MonitorEventWksState state = new MonitorEventWksState();
                int nRetCode = mcr.MCRGetServerState(ref state);
                if (nRetCode != 0)
                {
                    Log.WriteError(nRetCode, "NordeDorMonitor2: could not read the workstation state.");
                    return;
                }
                state.sDuserId = mcr.DUSERID;
                state.sFName = mcr.FULLNAME;
                ApplyState(state);
            }
        }

        private void ApplyState(MonitorEventWksState state)
        {
            // Attention locks the PC down to the apps of the attention list (the locking plan,
            // which also blocks the Start screen's apps).
            if (state.nAttnFlags != ComputerLockFlags.CLEAR)
            {
                state.oAppsList = state.gAppsList;
                state.nAppsRule = 2;
            }
            try
            {
                if (state.nAppsRule != 0)
                {
                    if (programBlocking)
                        ProgramBlocker.update(state.oAppsList, state.nAppsRule, state.gAppsList, state.bUseAdvGameDetection);
                    else
                    {
                        ProgramBlocker.Start(state.oAppsList, state.nAppsRule, state.gAppsList, state.bUseAdvGameDetection);
                        programBlocking = true;
                    }
                }
                else if (programBlocking)
                {
                    ProgramBlocker.Stop();
                    programBlocking = false;
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e, Errors.ERR_MCR_SVC_PROGRAM_BLOCKING);
            }

            LogResult(Errors.ERR_MCR_SVC_SETLOCKS, modernUI.UpdateUserAppState(state));

            m_ChatUser = new MonitorChatData();
            m_ChatUser.gnodeid = mcr.WHO;
            m_ChatUser.userName = mcr.DUSERID;
            m_ChatUser.userFullName = mcr.FULLNAME;
            m_ChatUser.chatState = state.chatState;
            mcr.ChatOn = state.chatState > 0;
            if (state.chatState != applied.chatState)
                interaction.HandleChatState(state, m_ChatUser);

            Guid request = state.oFileTransfer == null ? Guid.Empty : state.oFileTransfer.UniqueID;
            if (request != applied.oFileTransfer.UniqueID)
                interaction.handleFileTransferState(state);

            ApplyPoll(state);

            if (state.oFileTransfer == null)
                state.oFileTransfer = new MonitorFileTransfer();
            applied = state;
        }
        #endregion

        #region Replies to the teacher
        /// <summary>
        /// A picture of the primary screen, at most THUMBNAIL_WIDTH wide, for the teacher that
        /// asked.
        /// </summary>
        private void SendThumbnail(Guid toWho)
        {
            MonitorEventImage image = new MonitorEventImage();
            try
            {
                Rectangle area = Screen.PrimaryScreen.Bounds;
                using (Bitmap screen = new Bitmap(area.Width, area.Height))
                {
                    using (Graphics g = Graphics.FromImage(screen))
                        g.CopyFromScreen(area.Location, Point.Empty, area.Size);
                    double scale = Math.Min(1.0, (double)THUMBNAIL_WIDTH / area.Width);
                    using (Bitmap thumb = new Bitmap(screen, (int)(area.Width * scale), (int)(area.Height * scale)))
                    using (MemoryStream ms = new MemoryStream())
                    {
                        thumb.Save(ms, ImageFormat.Jpeg);
                        image.ImageData = ms.ToArray();
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e, Errors.ERR_MCR_SVC_GET_THUMB);
                return;
            }
            mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RETURN_THUMB, image));
        }

        /// <summary>
        /// The files the student handed in go up to the teacher that asked for them.
        /// </summary>
        private void interaction_FilesSubmitted(MonitorEventFileGroup filegroup, out int nRetCode)
        {
            nRetCode = 0;
            if (filegroup.UserCanceledRequest || filegroup.Count == 0)
                return;
            filegroup.WhoID = mcr.WHO;
            filegroup.DUserID = mcr.DUSERID;
            long nBytesSent = 0;
            int nSentFileCount = 0;
            bool bCancel = false;
            // A request read with the attach reaches the student before the instructor's message
            // that came with it has named the instructor, and the files are sent to that id.
            instructorKnown.WaitOne(INSTRUCTOR_WAIT);
            mcr.ParticipantFileRequestActive = true;
            try
            {
                nRetCode = mcr.MCRSendFileGroup(filegroup, null, ref nBytesSent, ref nSentFileCount, ref bCancel,
                    (int)MonitorType.FLIP_LAB_MACHINE, instructor);
            }
            finally
            {
                mcr.ParticipantFileRequestActive = false;
            }
            LogResult(Errors.ERR_MCR_FILETRANSFER_SEND_FILE_GROUP, nRetCode);
        }

        /// <summary>
        /// The student's chat messages: to everyone in the monitor session, or to the teacher.
        /// </summary>
        private void interaction_messagesSubmitted(List<MonitorChat> messages)
        {
            foreach (MonitorChat chat in messages)
            {
                mcr.SendMessage(chat.SendCode == SCode.All
                    ? new MCRMessageData((int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE, chat)
                    : new MCRMessageData(INSTRUCTOR, (int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE, chat));
            }
        }

        /// <summary>
        /// Shut down and restart through the system's shutdown program; log off runs it in the
        /// student's session, so it ends that session.
        /// </summary>
        private void ShutDown(MonitorEventShutDown cmd)
        {
            string shutdown = Path.Combine(Environment.SystemDirectory, "shutdown.exe");
            try
            {
                if (cmd.DoLogOff)
                    LogResult(Errors.ERR_MCR_SHUTDOWN_EX, new UserAppManager().doLaunchModern(shutdown, "/l"));
                else if (cmd.DoShutDown || cmd.DoRestart)
                    Process.Start(shutdown, cmd.DoRestart ? "/r /t 0" : "/s /t 0");
            }
            catch (Exception e)
            {
                Log.WriteException(e, Errors.ERR_MCR_SHUTDOWN_EX);
            }
        }
        #endregion
    }
}

/*
 * Serves the processor's calls into the student-side monitor and carries each one onto the thread
 * of the WinForms form that handles it. Covered are workstation state, file transfers in both
 * directions, polls, demonstration commands and frames, and chat. Calls that need an answer use
 * Control.Invoke and block until the form replies; updates that need no answer use BeginInvoke and
 * return at once. Shared state flows through myState and ChangeChatVisibility: setMyState raises
 * the visibility flag on certain chat-state transitions and the chat-state handler later acts on
 * it and clears it. SetChatState therefore calls setMyState before ProcessChatState.
 */
using System;
using System.IO;
using System.Windows.Forms;
using NordeDor.Common;
using System.Collections.Generic;
using NordeDor.ElviLio.Monitor;
using NordeDor.ElviLio.Graphics;
using NordeDor.Monitor.ModernUI.exe;
using NordeDor.ModernUITools;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Every public method here is an entry point for the processor. Whenever a method touches a
    /// form, it first checks InvokeRequired, because WinForms controls may only be used from the
    /// thread that created them.
    /// </summary>
    public class InteractionServer : RemotingServerObjAbstract
    {

        #region Members

        public delegate List<MonitorChat> GetChatMessagesDelegate();

        /// <summary>
        /// Last chat state seen by SetChatState. It starts at 0, so an initial call with chatState
        /// 0 changes nothing.
        /// </summary>
        private int oldChatState;

        /// <summary>
        /// Lets HandleChatMessage queue InvokeHandleChatMessage onto the chat form's thread.
        /// </summary>
        public delegate void HandleChatMessageDelegate(MonitorChat mc);

        /// <summary>
        /// Lets HandleDemoCommand marshal InvokeHandleDemoCommand and get its int result back
        /// through Invoke.
        /// </summary>
        public delegate int HandleDemoCommandDelegate(MonitorDemoMode cmd);

        /// <summary>
        /// Same role as the demo-command delegate, but for InvokeHandleFrame.
        /// </summary>
        public delegate int HandleFrameDelegate(Frame frame);

        /// <summary>
        /// Signature of the InteractionStateChanaged event raised by setMyState.
        /// </summary>
        public delegate void InteractionStateChangedDelegate(MonitorEventWksState mystate);

        /// <summary>
        /// Lets ProcessChatState run InvokeProcessChatState on the interaction form's thread.
        /// </summary>
        public delegate void ProcessChatStateDelegate(MonitorEventWksState cmd);

        /// <summary>
        /// Wraps the form's ShowTransferRetryNotice so that ShowTransferRetryDialog can run it
        /// through Invoke and read back its bool.
        /// </summary>
        private delegate bool ShowTransferRetryDelegate(int nRetCode);

        /// <summary>
        /// Lets UpdateChatData queue the chat form's UpdateChatData onto that form's thread.
        /// </summary>
        public delegate void UpdateChatDataDelegate(MonitorChatData mcd);
        #endregion

        #region Methods

        static InteractionServer()
        {
            // ClassName is the source tag passed to Log for every message this class writes.
            ClassName = "InteractionServer";
        }

        // Processor monitors subscribe to this event - Processor calls it
        public static event InteractionStateChangedDelegate InteractionStateChanaged;

        // Processor calls RemotingServerObjAbstract.clientRequestsState to get processor to update client's state
        public override int setMyState(MonitorEventWksState state)
        {
            // Returns 0 on success. Any exception, including one thrown by an event subscriber,
            // becomes a non-zero code instead of propagating to the remote caller.
            var returnCode = 0;
            try
            {
                // If state changes from 0 to higher, presume chat just came online
                // If state changes from 3 to another non-zero state, presume chat just came online
                if (myState.chatState == 0 && state.chatState > 0 ||
                    myState.chatState == 3 && state.chatState > 0 && state.chatState != 3)
                {
                    // The comparison reads the old myState, so it must run before the assignment
                    // below. For example, old 0 to new 1 sets the flag, and old 3 to new 1 sets it
                    // too. Old 1 to new 3 does not, and neither does old 3 to new 3. This method
                    // only ever sets the flag; InvokeProcessChatState clears it.
                    ChangeChatVisibility = true;
                }
                myState = state;
                // If anyone subscribed, raise the event
                if (InteractionStateChanaged != null)
                {
                    // Subscribers run synchronously on the caller's thread, before setMyState
                    // returns.
                    InteractionStateChanaged(state);
                }
            }
            catch (System.Exception e)
            {
                // The exception is logged with this code and the code is returned, so the
                // processor sees a failure value rather than an exception.
                returnCode = 900006303;
                Log.WriteFormatted(ClassName, "Unexpected exception occured in setMyState");
                Log.WriteException(e, returnCode);
            }
            return returnCode;
        }

        public MonitorEventFileGroup GetFileTransferResponse(MonitorEventWksState newState)
        {
            // This empty group is replaced by the result of DoParticipantFileTransfer, which can
            // be null, hence the check below.
            MonitorEventFileGroup sendFiles = new MonitorEventFileGroup();

            //Store the state?...
            setMyState(newState);

            //Handle the retrival of the file transfer object on the participant
            sendFiles = DoParticipantFileTransfer(newState.oFileTransfer);

            // FileRequestHandled is set only when the participant chose at least one file. A null
            // or empty result leaves the flag as it was.
            if (sendFiles != null && sendFiles.Files.Count > 0)
            {
                myState.oFileTransfer.FileRequestHandled = true;
            }
            // Storing newState a second time raises InteractionStateChanaged again, so subscribers
            // are notified twice per call: once before the form is shown and once after the
            // student answers.
            setMyState(newState);
            return sendFiles;

        }

        /// <summary>
        /// Follows the same sequence as GetFileTransferResponse, but reshows the form with message
        /// passed through as the error text.
        /// </summary>
        public MonitorEventFileGroup ReShowFileTransfer(MonitorEventWksState newState,
            MonitorEventFileGroup files, string message)
        {
            MonitorEventFileGroup sendFiles = new MonitorEventFileGroup();

            //Store the state?...
            setMyState(newState);

            //Handle the retrival of the file transfer object on the participant
            sendFiles = RedoParticipantFileTransfer(newState.oFileTransfer, message);

            if (sendFiles != null && sendFiles.Files.Count > 0)
            {
                myState.oFileTransfer.FileRequestHandled = true;
            }
            setMyState(newState);
            return sendFiles;
        }

        /// <summary>
        /// Blocks until the participant form returns. If ShowMe leaves sendFiles null, the Count in
        /// the log line throws; that exception is caught and logged, and null is returned to the
        /// caller.
        /// </summary>
        private MonitorEventFileGroup DoParticipantFileTransfer(MonitorFileTransfer filetranasferstate)
        {
            var returnCode = 0;
            MonitorEventFileGroup sendFiles = new MonitorEventFileGroup();
            try
            {
                Log.WriteFormatted(ClassName, "Waiting File Transfer response...");
                // ShowMe fills sendFiles through the ref parameter; its own return code is only
                // recorded locally.
                returnCode = frmFileTransferParticipant.ShowMe(filetranasferstate, ref sendFiles);

                Log.WriteFormatted(ClassName, "Quantity of files to submit: " + sendFiles.Count);

            }
            catch (System.Exception e)
            {
                returnCode = 900006610;
                Log.WriteException(e, returnCode);
            }
            return sendFiles;
        }

        /// <summary>
        /// Works like DoParticipantFileTransfer, except that ReshowMe is also given the error text
        /// to display.
        /// </summary>
        private MonitorEventFileGroup RedoParticipantFileTransfer(MonitorFileTransfer filetranasferstate,
            string error)
        {
            var returnCode = 0;
            MonitorEventFileGroup sendFiles = new MonitorEventFileGroup();

            try
            {
                Log.WriteFormatted(ClassName, "Waiting File Transfer response from Redo...");
                returnCode = frmFileTransferParticipant.ReshowMe(filetranasferstate, ref sendFiles, error);

                Log.WriteFormatted(ClassName, "Quantity of files to submit again: " + sendFiles.Count);

            }
            catch (System.Exception e)
            {
                returnCode = 900006610;
                Log.WriteException(e, returnCode);
            }
            return sendFiles;
        }


        /// <summary>
        /// Returns 0 without doing anything when no participant file-transfer form is open.
        /// </summary>
        public int SetFileUploadStatus(FileTransferUploadData data)
        {
            int retCode = 0;

            // Only bother doing this is we have a UI receiving submission updates
            if (frmFileTransferParticipant.instance != null)
            {
                retCode = invokeSetFileUploadStatus(data);
            }

            return retCode;
        }

        /// <summary>
        /// Returns false when no participant form is open, so a missing form reads as "do not
        /// retry".
        /// </summary>
        public Boolean ShowTransferRetryDialog(int nInRetCode)
        {

            Boolean bRetryAnswer = false;

            if (frmFileTransferParticipant.instance != null)
            {
                if (frmFileTransferParticipant.instance.InvokeRequired)
                {
                    // Invoke is synchronous: the processor's call waits until the student answers
                    // the notice on the form's thread. The boxed result is then cast back to bool.
                    ShowTransferRetryDelegate delShowRetryNotice =
                        new ShowTransferRetryDelegate(frmFileTransferParticipant.instance.ShowTransferRetryNotice);

                    Log.WriteFormatted(ClassName, "Invoking ShowTransferRetryNotice");

                    // Do invoke delegate
                    bRetryAnswer =
                        (Boolean)frmFileTransferParticipant.instance.Invoke(delShowRetryNotice,
                            new object[] { nInRetCode } );

                    Log.WriteFormatted(ClassName, "Invoked ShowTransferRetryNotice");
                }
                else
                {
                    Log.WriteFormatted(ClassName,
                        "ShowTransferRetryDialog - Located an instance of the frmFileTransferParticipant form running.");

                    // Direct invoke
                    bRetryAnswer = frmFileTransferParticipant.instance.ShowTransferRetryNotice(nInRetCode);
                }
            }
            else
            {
                Log.WriteFormatted(ClassName,
                    "ShowTransferRetryDialog - Could not locate an instance of the frmFileTransferParticipant form running.");
            }

            return bRetryAnswer;
        }

        /// <summary>
        /// Returns 0 on success or a non-zero code if the update fails on the current thread.
        /// </summary>
        private int invokeSetFileUploadStatus(FileTransferUploadData data)
        {
            var returnCode = 0;
            try
            {
                //Update status of a file transfer
                if (frmFileTransferParticipant.instance.InvokeRequired)
                {
                    voidMethodDel UpdateFileTransferStatus =
                        delegate()
                        {
                            frmFileTransferParticipant.instance.UpdateFileTransferUploadStatus(data);
                        };

                    // BeginInvoke queues the update and returns immediately. An exception thrown
                    // later inside the queued delegate occurs on the form's thread and is not
                    // caught by this try block.
                    frmFileTransferParticipant.instance.BeginInvoke(UpdateFileTransferStatus);
                }
                else
                {
                    frmFileTransferParticipant.instance.UpdateFileTransferUploadStatus(data);
                }
            }
            catch (System.Exception e)
            {
                returnCode = 900006326;
                Log.WriteError(returnCode, "An error occurred while upstating the submission status on the Participant File Transfer form.");
                Log.WriteException(e);
            }
            return returnCode;
        }

        // Processor hands over the files the teacher sent, fetched into folder and named by their
        // FileID: they are copied where the teacher chose, here in the student's session so that
        // Desktop and My Documents are the student's own, and the student is told.
        public void ReceiveFiles(MonitorEventFileGroup filegroup, string folder)
        {
            List<string> received = new List<string>();
            foreach (MonitorEventFile file in filegroup.Files)
            {
                try
                {
                    // Maps the two special names to the current user's Desktop and Personal
                    // folders. Any other Location is used as a literal directory path; for
                    // example, "D:\Class" stays "D:\Class".
                    string place = file.Location == "Desktop" ? Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        : file.Location == "My Documents" ? Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                        : file.Location;
                    // CreateDirectory does nothing if the folder already exists, so repeated
                    // transfers to the same place are fine.
                    Directory.CreateDirectory(place);
                    // GetFileName keeps only the last segment of FileName, so "work\notes.txt" is
                    // written as place\notes.txt.
                    string path = Path.Combine(place, Path.GetFileName(file.FileName));
                    // The source file in folder is named by FileID, not by its original name.
                    // Passing overwrite true replaces any existing file at the destination.
                    File.Copy(Path.Combine(folder, file.FileID.ToString()), path, true);
                    received.Add(path);
                }
                catch (Exception e)
                {
                    // A failure affects only this file. It is logged and the loop moves on, so the
                    // other files are still delivered.
                    Log.WriteError(Errors.ERR_MCR_FILETRANSFER_MOVE_FILE, "ReceiveFiles - " + file.FileName + " could not be put in " + file.Location);
                    Log.WriteException(e);
                }
            }
            // The student is told only if at least one file was copied; a group where every copy
            // failed shows nothing.
            if (received.Count > 0)
            {
                // Shown on the form's thread, so the processor is not held until the student
                // closes the message.
                frmMonitorInteraction.Instance.label1.BeginInvoke(new voidMethodDel(delegate
                {
                    if (ModernUIManager.IsWin8AndLauncherVisible())
                    {
                        ModernUIManager.sendToast(Properties.Resources.MonitorFileReceived);
                    }
                    // Lists every delivered path, one per line, under the localized "file
                    // received" text.
                    MessageBox.Show(Properties.Resources.MonitorFileReceived + Environment.NewLine + string.Join(Environment.NewLine, received.ToArray()),
                        Properties.Resources.MonitorInteraction);
                }));
            }
        }

        // Processor shows the teacher's poll and waits for the student's answer
        public string GetPollAnswer(MonitorPoll poll)
        {
            // Blocks the processor's call until the poll form returns the student's answer string.
            return frmMonitorPoll.ShowMe(poll);
        }

        // Proessor calls monitor to handle demo commands
        public int HandleDemoCommand(MonitorDemoMode cmd)
        {
            // Invoke, rather than BeginInvoke, is used so the int result from the UI thread
            // reaches the processor.
            if (frmMonitorInteraction.Instance.InvokeRequired)
            {
                Log.WriteFormatted("HandleDemoCommand", "Invoking InvokeHandleDemoCommand()");
                int ret = (int) frmMonitorInteraction.Instance.Invoke(
                    new HandleDemoCommandDelegate(InvokeHandleDemoCommand), new object[] {cmd});
                Log.WriteFormatted("HandleDemoCommand", "Invoked InvokeHandleDemoCommand()");
                return ret;
            }
            return InvokeHandleDemoCommand(cmd);
        }

        private int InvokeHandleDemoCommand(MonitorDemoMode cmd)
        {
            int retCode = 0;
            Log.WriteFormatted(ClassName, "Starting HandleDemoCommand.");
            Log.WriteFormatted(ClassName,
                String.Format("HandleDemoCommand - Type:{0} Broadcaster:{1} Delay:{2} Screen:{3}x{4}",
                    cmd.MyCmd, cmd.Broadcaster, cmd.ReceiverTimeDelay, cmd.ScreenWidth, cmd.ScreenHeight));
            try
            {
                // Reuses the existing demonstration monitor if there is one. Otherwise a new one
                // is created for HostWindowHandle.
                clsDemonstrationModeMonitor demoMonitor = clsDemonstrationModeMonitor.Instance;
                if (demoMonitor == null)
                {
                    demoMonitor = new clsDemonstrationModeMonitor(HostWindowHandle);
                    Log.WriteFormatted(ClassName, "Creating new clsDemonstrationModeMonitor");
                }
                demoMonitor.HandleDemoCommand(cmd);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                // Returned when creating the demonstration monitor or handling the command throws.
                // Success returns 0.
                retCode = 900006324;
            }
            return retCode;
        }

        // Processor calls monitor to handle frame data
        public int HandleFrame(Frame frame)
        {
            // Mirrors HandleDemoCommand, but for frame data.
            if (frmMonitorInteraction.Instance.InvokeRequired)
            {
                Log.WriteFormatted("HandleFrame", "Invoking InvokeHandleFrame()");
                int ret = (int) frmMonitorInteraction.Instance.Invoke(
                    new HandleFrameDelegate(InvokeHandleFrame), new object[] {frame});
                Log.WriteFormatted("HandleFrame", "Invoked InvokeHandleFrame()");
                return ret;
            }
            return InvokeHandleFrame(frame);
        }

        private int InvokeHandleFrame(Frame frame)
        {
            int retCode = 0;
            Log.WriteFormatted(ClassName, "Starting HandleFrame.");
            Log.WriteFormatted(ClassName,
                String.Format("HandleFrame - X:{0} Y:{1} MouseIcon:{2} MouseX:{3} MouseY:{4}", frame.X1, frame.Y1, frame.mouseIcon,
                    frame.mouseX, frame.mouseY));
            try
            {
                // Uses the same get-or-create step as InvokeHandleDemoCommand, so the first frame
                // can create the demonstration monitor.
                clsDemonstrationModeMonitor demoMonitor = clsDemonstrationModeMonitor.Instance;
                if (demoMonitor == null)
                {
                    demoMonitor = new clsDemonstrationModeMonitor(HostWindowHandle);
                    Log.WriteFormatted(ClassName, "Creating new clsDemonstrationModeMonitor");
                }
                demoMonitor.HandleFrame(frame);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                retCode = 900006325;
            }
            return retCode;
        }

        // Processor calls monitor to change state of the chat API (Off(0), Monitor(3), Communicate(1))
        public void SetChatState(MonitorEventWksState mews, MonitorChatData mcd)
        {
            // A call repeating the last seen chat state is ignored entirely, including its chat
            // data. The order matters: setMyState must raise ChangeChatVisibility before
            // ProcessChatState reads it, and UpdateChatData runs last so that a chat form created
            // by ProcessChatState also receives the data.
            if (mews.chatState != oldChatState)
            {
                oldChatState = mews.chatState;
                setMyState(mews);
                ProcessChatState(mews);
                UpdateChatData(mcd);
            }
        }

        // Processor calls monitor to update its chat data (courseid, coursename, participants)
        public void UpdateChatData(MonitorChatData mcd)
        {
            // With no chat form open, the data is dropped without logging.
            if (frmMonitorChat.Instance != null)
            {
                if (frmMonitorChat.Instance.InvokeRequired)
                {
                    // Queued with BeginInvoke, so the processor does not wait for the chat form to
                    // apply the data.
                    frmMonitorChat.Instance.BeginInvoke(new UpdateChatDataDelegate(frmMonitorChat.Instance.UpdateChatData),
                        new object[] { mcd });
                }
                else            
                {
                    frmMonitorChat.Instance.UpdateChatData(mcd);
                }
            }
        }

        // Proessor calls monitor to retrieve its chat messages
        public List<MonitorChat> GetChatMessages()
        {
            // Returns null rather than an empty list when no chat form exists, so callers must
            // test for null.
            if (frmMonitorChat.Instance != null)
            {
                return frmMonitorChat.Instance.GetChatMessages();
            }
            else
            {
                return null;
            }
        }

        // Processor calls monitor to retrieve chat username
        public List<string> GetCurrentChatUser()
        {
            // Holds either nothing, when no chat form exists, or exactly two entries in order:
            // UserName, then FullName.
            List<string> chatUser = new List<string>();
            if (frmMonitorChat.Instance != null)
            {
                chatUser.Add(frmMonitorChat.Instance.UserName);
                chatUser.Add(frmMonitorChat.Instance.FullName);
            }
            return chatUser;
        }

        // Processor calls monitor to handle state changes from the chat API (Off(0), Monitor(3), Communicate(1))
        // Creates the chat gui if one has not been created yet
        public void ProcessChatState(MonitorEventWksState cmd)
        {
            if (frmMonitorInteraction.Instance != null)
            {
                if (frmMonitorInteraction.Instance.InvokeRequired)
                {
                    Log.WriteFormatted("ProcessChatState", "Invoking InvokeProcessChatState()");
                    // Invoke waits, so the chat form has been created, shown or hidden before this
                    // returns to SetChatState, and therefore before UpdateChatData runs.
                    frmMonitorInteraction.Instance.Invoke(new ProcessChatStateDelegate(InvokeProcessChatState),
                        new object[] { cmd });
                    Log.WriteFormatted("ProcessChatState", "Invoked InvokeProcessChatState()");
                }
                else
                {
                    InvokeProcessChatState(cmd);
                }
            }
            else
            {
                Log.WriteError(900006328, "ProcessChatState - Instance of the Monitor Interaction Form could not be found.");
            }
        }

        private void InvokeProcessChatState(MonitorEventWksState newState)
        {
            try
            {
                // Any positive chatState (Communicate 1 or Monitor 3) requires a visible chat
                // form; 0 hides it.
                if (newState.chatState > 0)
                {
                    if (frmMonitorChat.Instance == null)
                    {
                        myState = newState;
                        frmMonitorChat chatForm = new frmMonitorChat();
                        // Setting TopMost on and then off brings the new window in front once
                        // without keeping it above other windows.
                        chatForm.TopMost = true;
                        chatForm.Show();
                        chatForm.BringToFront();
                        chatForm.TopMost = false;
                        chatForm.ChatControl.UserName = newState.sDuserId;
                        chatForm.ChatControl.FullName = newState.sFName;
                    }
                    else if (ChangeChatVisibility)
                    {
                        if (!frmMonitorChat.Instance.Visible)
                        {
                            frmMonitorChat.Instance.Show();
                        }
                        frmMonitorChat.Instance.WindowState = FormWindowState.Normal;
                        frmMonitorChat.Instance.TopMost = true;
                        frmMonitorChat.Instance.TopMost = false;
                    }
                }
                else if (frmMonitorChat.Instance != null)
                {
                    // The form is only hidden, so its instance and messages remain for when chat
                    // comes back on.
                    frmMonitorChat.Instance.Hide();
                }
                // The flag is cleared on every path that does not throw. If an exception is
                // thrown, the flag stays set for the next call.
                ChangeChatVisibility = false;
            }
            catch (Exception e)
            {
                Log.WriteError(900006329, e.Message);
            }

        }

        // Processor calls monitor to handle new incoming chat message
        public void HandleChatMessage(MonitorChat mc)
        {
            try
            {
                if (frmMonitorChat.Instance != null)
                {
                    if (frmMonitorChat.Instance.InvokeRequired)
                    {
                        // BeginInvoke queues messages on the chat form's thread in the order they
                        // arrive and returns without waiting.
                        frmMonitorChat.Instance.BeginInvoke(new HandleChatMessageDelegate(InvokeHandleChatMessage), new object[] { mc });
                    }
                    else
                    {
                        InvokeHandleChatMessage(mc);
                    }
                }
                else
                {
                    // Logged when no chat form exists; the message is not delivered.
                    Log.WriteError(900006330, "HandleChatMessage - Instance of the Monitor Interaction Form could not be found.");
                }
            }
            catch (Exception e)
            {
                Log.WriteError(900006330, e.Message);
            }
        }


        /// <summary>
        /// Hands each message to HandleChatMessage in list order, so they are queued to the chat
        /// form in that same order.
        /// </summary>
        public void HandleChatMessageMult(List<MonitorChat> lst)
        {
            if (lst.Count > 0)
            {
                for (int x = 0; x < lst.Count; x++)
                {
                    HandleChatMessage(lst[x]);
                }
            }
        }

        private void InvokeHandleChatMessage(MonitorChat mc)
        {
            try
            {
                // Runs on the chat form's thread. A failure is logged with its code rather than
                // thrown back into the message loop.
                frmMonitorChat.Instance.ChatControl.AddMessage(mc);
            }
            catch (Exception e)
            {
                Log.WriteError(900006331, e.Message);
            }
        }
        #endregion
    }
}

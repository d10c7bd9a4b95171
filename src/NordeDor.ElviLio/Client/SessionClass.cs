/*
 * Runs one client side of a live class session. It opens, joins, leaves or ends the session on the
 * server through a MessageClass, and while the session runs it drives two worker threads. Loop
 * batches objects queued by Transmit into OBJ-wrapped XML and sends them with each poll; the same
 * call brings back incoming objects, which go to SessionDataEvent subscribers. Loop also retries
 * communication errors and suspends itself when a send fails for good. AsyncLoop drains a second
 * queue of AsyncCallObj requests (image fetch and save, multiple-choice actions, participant sync)
 * and reports results through AsyncReturn. Both threads end when _bRun is cleared, and optional
 * audio media is started, restarted and stopped alongside the session.
 */
namespace NordeDor.ElviLio.Client
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Text;
    using System.Threading;
    using System.Xml;
    using NordeDor.Common;
    using NordeDor.Communication;
    using NordeDor.ElviLio.Commands;
    using NordeDor.ElviLio.Controls;
    using NordeDor.ElviLio.Graphics;
    using NordeDor.ElviLio.Media;

    /// <summary>
    /// Start or Join must run first. The worker threads that drain both queues exist only after one
    /// of them, and Transmit, GetImage, SaveImage and GetStatusParticipants queue work only once
    /// Loop has set the static in-session flag.
    /// </summary>
    public class SessionClass
    {
        /// <summary>
        /// Loop invokes these handlers on the session thread, not on the thread that subscribed.
        /// </summary>
        private SessionDataDelegate _sessionDataHandler = null;
        private SessionErrorDelegate _sessionErrorHandler = null;
        private AsyncReturnDelegate _asyncReturnHandler = null;
        /// <summary>
        /// Shared stop flag read by both worker threads; once false, each loop ends at its next
        /// check.
        /// </summary>
        private bool _bRun = true;
        /// <summary>
        /// Milliseconds. Loop waits at most this long between polls when nothing is queued; a
        /// non-zero interval returned by SessionControl replaces it.
        /// </summary>
        private int _nEmptyInterval = 1000;
        /// <summary>
        /// Milliseconds per sleep step in Loop's waits, and the divisor for their tick counts. A
        /// non-zero value from SessionControl replaces it.
        /// </summary>
        private int _nSendInterval = 100;
        /// <summary>
        /// Outgoing SessionDataInfo objects, filled by Transmit on any thread and emptied only by
        /// Loop, hence synchronized.
        /// </summary>
        private Queue _qSyncOutQue = null;
        /// <summary>
        /// AsyncCallObj requests, filled by the public request methods and emptied only by
        /// AsyncLoop.
        /// </summary>
        private Queue AsyncQueue = null;
        private Guid _gNodeID = Guid.Empty;
        private Guid _gDClassID = Guid.Empty;
        /// <summary>
        /// Wake flag: when true, Loop skips its idle wait and polls at once.
        /// </summary>
        private bool _bData = false;
        /// <summary>
        /// Static, so shared by every instance. Loop sets it when it starts and clears it on exit
        /// if it still owns the session; Detach and Stop also clear it.
        /// </summary>
        private static bool _bInSession = false;
        /// <summary>
        /// The thread whose Loop last set _bInSession, so that only that thread's exit clears the
        /// flag.
        /// </summary>
        private static Thread _sessionOwner = null;
        /// <summary>
        /// Set when a send fails after its retries. Loop then neither sends nor polls until ReTry
        /// or Quit clears it, but objects already received are still delivered.
        /// </summary>
        private bool _bSuspend = false;
        /// <summary>
        /// Loop holds received objects until this is true.
        /// </summary>
        public bool bSesDocCreated = false;
        /// <summary>
        /// Passed with every SessionDataSend call.
        /// </summary>
        public int Group = 0;
        public List<string> GroupMembers = null;
        public List<string> GroupMembersFull = null;
        public bool CanViewGroupList = false;
        public MessageClass mes = null;
        private Thread _sesThread = null;
        private Thread AsyncThread = null;
        private int m_DClassUserTypeID;
        private int m_RoleTypeID;
        public int lastPollNumber = 0;
        public string pollFileLocation = "";
        public bool bAllowAnonAM = false;
        public bool bFilterPI = true;
        public bool bCanViewNonSession = true;
        /// <summary>
        /// Filled by Join from SessionControl, in the position where Start receives dclassMID.
        /// </summary>
        public int MIDAtJoin = 0;
        public bool bCaughtUp = false;
        public bool bAutoSync = true;
        public bool bLastPartAutoSync = true;
        public bool bPartBrowse = false;
        public bool bTransmitToPart = false;
        public bool bDemonstrationRunning = false;
        public bool bIsTerminating = false;
        public BoardConfiguration BoardConfig = new BoardConfiguration();
        public Board MyBoard = new Board();
        public DemoMode DemoCommandAtJoin { get; set; }
        public GroupMode GroupCommandAtJoin { get; set; }
        public ShowTimer ShowTimerAtJoin { get; set; }
        /// <summary>
        /// Start and Join pass this by ref to SessionControl, which may replace the default of 30.
        /// </summary>
        public int DemoModeLimit = 30;
        public IMediaControl oSessionMedia = null;
        private bool _bUseMedia = false;
        public bool bRemoteLaunch = false;
        public bool bIsMaster = false;
        /// <summary>
        /// Set by LateStartMedia. After that, RestartMedia for a remote-launched master starts a
        /// sender directly instead of late-starting again.
        /// </summary>
        private bool bReLaunch = false;
        /// <summary>
        /// Start or Join once that call succeeds, None after Detach or Stop; RestartMedia picks
        /// sender or receiver from it.
        /// </summary>
        public SessionAction lastSessionAction = SessionAction.None;
        public SessionAction lastMediaAction = SessionAction.None;
        public AutoSync AutoSyncAtJoin { get; set; }
        public bool SynchReceivedAtJoin { get; set; }
        public Pointer PointerAtJoin { get; set; }

        /// <summary>
        /// Lock-free subscription: the current list is read, combined with the new handler and
        /// swapped in only if no other thread changed the field meanwhile. Otherwise the loop
        /// repeats with the newer value. Removal and the other two events use the same scheme.
        /// </summary>
        public event SessionDataDelegate SessionDataEvent
        {
            add
            {
                SessionDataDelegate expected;
                SessionDataDelegate sessionDataEvent = this._sessionDataHandler;
                do
                {
                    expected = sessionDataEvent;
                    SessionDataDelegate updated = (SessionDataDelegate) Delegate.Combine(expected, value);
                    sessionDataEvent = Interlocked.CompareExchange<SessionDataDelegate>(ref this._sessionDataHandler, updated, expected);
                }
                while (sessionDataEvent != expected);
            }
            remove
            {
                SessionDataDelegate expected;
                SessionDataDelegate sessionDataEvent = this._sessionDataHandler;
                do
                {
                    expected = sessionDataEvent;
                    SessionDataDelegate updated = (SessionDataDelegate) Delegate.Remove(expected, value);
                    sessionDataEvent = Interlocked.CompareExchange<SessionDataDelegate>(ref this._sessionDataHandler, updated, expected);
                }
                while (sessionDataEvent != expected);
            }
        }

        /// <summary>
        /// Loop raises this when a send fails after its retries, or when media cannot be stopped
        /// after the server reports the session ended.
        /// </summary>
        public event SessionErrorDelegate SessionErrorEvent
        {
            add
            {
                SessionErrorDelegate expected;
                SessionErrorDelegate sessionErrorEvent = this._sessionErrorHandler;
                do
                {
                    expected = sessionErrorEvent;
                    SessionErrorDelegate updated = (SessionErrorDelegate) Delegate.Combine(expected, value);
                    sessionErrorEvent = Interlocked.CompareExchange<SessionErrorDelegate>(ref this._sessionErrorHandler, updated, expected);
                }
                while (sessionErrorEvent != expected);
            }
            remove
            {
                SessionErrorDelegate expected;
                SessionErrorDelegate sessionErrorEvent = this._sessionErrorHandler;
                do
                {
                    expected = sessionErrorEvent;
                    SessionErrorDelegate updated = (SessionErrorDelegate) Delegate.Remove(expected, value);
                    sessionErrorEvent = Interlocked.CompareExchange<SessionErrorDelegate>(ref this._sessionErrorHandler, updated, expected);
                }
                while (sessionErrorEvent != expected);
            }
        }

        /// <summary>
        /// ProcessAsyncCommand and ParticipantSyncronization invoke the combined handler directly
        /// from the async thread.
        /// </summary>
        public event AsyncReturnDelegate AsyncReturn
        {
            add
            {
                AsyncReturnDelegate expected;
                AsyncReturnDelegate asyncReturn = this._asyncReturnHandler;
                do
                {
                    expected = asyncReturn;
                    AsyncReturnDelegate updated = (AsyncReturnDelegate) Delegate.Combine(expected, value);
                    asyncReturn = Interlocked.CompareExchange<AsyncReturnDelegate>(ref this._asyncReturnHandler, updated, expected);
                }
                while (asyncReturn != expected);
            }
            remove
            {
                AsyncReturnDelegate expected;
                AsyncReturnDelegate asyncReturn = this._asyncReturnHandler;
                do
                {
                    expected = asyncReturn;
                    AsyncReturnDelegate updated = (AsyncReturnDelegate) Delegate.Remove(expected, value);
                    asyncReturn = Interlocked.CompareExchange<AsyncReturnDelegate>(ref this._asyncReturnHandler, updated, expected);
                }
                while (asyncReturn != expected);
            }
        }

        /// <summary>
        /// Stores the node and class ids and creates both queues synchronized, since caller threads
        /// and worker threads share them. Any exception is logged and not rethrown.
        /// </summary>
        public SessionClass(MessageClass _mes, Guid gNodeID, Guid gDClassID)
        {
            try
            {
                this.mes = _mes;
                this._gNodeID = gNodeID;
                this._gDClassID = gDClassID;
                this.AsyncQueue = Queue.Synchronized(new Queue());
                // This subscription keeps _asyncReturnHandler non-null for the direct calls made
                // in ProcessAsyncCommand.
                this.AdviseAsyncReturn(new AsyncReturnDelegate(this.ProcessAsyncReturn));
                this._qSyncOutQue = Queue.Synchronized(new Queue());
            }
            catch (Exception exception)
            {
                Log.WriteError(exception.Message);
            }
        }

        /// <summary>
        /// Finalizer: clears _bRun only while the static flag says a session loop is running.
        /// </summary>
        ~SessionClass()
        {
            if (_bInSession)
            {
                this._bRun = false;
            }
        }

        /// <summary>
        /// Queues Tran 0x16, which ProcessAsyncCommand sends to MultipleChoiceClear. Only user type
        /// 1 may do this; any other type gets 900000115 and nothing is queued. A 0 return means
        /// queued: the server's result code is not reported back.
        /// </summary>
        public int MCClear()
        {
            int retCode = 0;
            if (this.m_DClassUserTypeID != 1)
            {
                return 900000115;
            }
            AsyncCallObj asyncCall = new AsyncCallObj();
            asyncCall.Node = this._gNodeID;
            asyncCall.Guid_1 = this._gDClassID;
            asyncCall.Tran = 0x16;
            this.AsyncQueue.Enqueue(asyncCall);
            return retCode;
        }

        /// <summary>
        /// Queues Tran 0x18, for user type 1 only. AsyncLoop fetches the tally and passes it to
        /// AsyncReturn with obj_1 set to the DataSet and RetCode set.
        /// </summary>
        public int MCTally()
        {
            int retCode = 0;
            if (this.m_DClassUserTypeID != 1)
            {
                return 900000115;
            }
            AsyncCallObj asyncCall = new AsyncCallObj();
            asyncCall.Node = this._gNodeID;
            asyncCall.Guid_1 = this._gDClassID;
            asyncCall.Tran = 0x18;
            this.AsyncQueue.Enqueue(asyncCall);
            return retCode;
        }

        /// <summary>
        /// Queues Tran 0x17 with the answer in String_1. There is no user-type check, and the
        /// server's result code is not reported back.
        /// </summary>
        public int MCVote(string strAnswer)
        {
            int retCode = 0;
            AsyncCallObj asyncCall = new AsyncCallObj();
            asyncCall.Node = this._gNodeID;
            asyncCall.Guid_1 = this._gDClassID;
            asyncCall.String_1 = strAnswer;
            asyncCall.Tran = 0x17;
            this.AsyncQueue.Enqueue(asyncCall);
            return retCode;
        }

        /// <summary>
        /// Same as MCTally but with Tran 0x44, which runs MultipleChoiceIndividual.
        /// </summary>
        public int MCIndividual()
        {
            int retCode = 0;
            if (this.m_DClassUserTypeID != 1)
            {
                return 900000115;
            }
            AsyncCallObj asyncCall = new AsyncCallObj();
            asyncCall.Node = this._gNodeID;
            asyncCall.Guid_1 = this._gDClassID;
            asyncCall.Tran = 0x44;
            this.AsyncQueue.Enqueue(asyncCall);
            return retCode;
        }

        /// <summary>
        /// Runs on the caller's thread and ignores the return code. It returns the table named
        /// "DEX", which is null when the DataSet holds no such table.
        /// </summary>
        public DataTable MCIndividualSynch()
        {
            DataSet results = new DataSet();
            this.mes.MultipleChoiceIndividual(this._gNodeID, this._gDClassID, ref results);
            return results.Tables["DEX"];
        }

        /// <summary>
        /// Runs on the caller's thread; strDuration is filled by MessageClass.
        /// </summary>
        public int SessionGetDuration(ref string strDuration)
        {
            return this.mes.SessionGetDuration(this._gNodeID, this._gDClassID, ref strDuration);
        }

        /// <summary>
        /// Opens the session as its starter. Returns the SessionControl code, or 900000112 on
        /// exception. When media is started, the media start code replaces the 0.
        /// </summary>
        public int Start()
        {
            int dcSessionStatusCode = 0;
            int sendInterval = 0;
            int emptyInterval = 0;
            int dclassMID = 0;
            bool lastMediaStatus = false;
            try
            {
                // Fills user type, role, both intervals and DemoModeLimit by ref. A non-zero
                // return ends Start here, before any thread is started.
                dcSessionStatusCode = this.mes.SessionControl(this._gNodeID, this._gDClassID, this._bUseMedia, ref this.m_DClassUserTypeID, ref this.m_RoleTypeID, ref sendInterval, ref emptyInterval, ref dclassMID, ref lastMediaStatus, 0x10, ref this.DemoModeLimit);
                if (dcSessionStatusCode != 0)
                {
                    return dcSessionStatusCode;
                }
                // User type 0 turns automatic sync off; any other type turns it on.
                if (this.m_DClassUserTypeID == 0)
                {
                    this.bAutoSync = false;
                }
                else
                {
                    this.bAutoSync = true;
                }
                // A zero from the server keeps the current value, so the intervals are never set
                // to 0 here.
                if (sendInterval != 0)
                {
                    this._nSendInterval = sendInterval;
                }
                if (emptyInterval != 0)
                {
                    this._nEmptyInterval = emptyInterval;
                }
                // The threads start after the intervals are set, because Loop reads them on its
                // first pass.
                this._sesThread = new Thread(new ThreadStart(this.Loop));
                this._sesThread.Name = "SessionThread";
                this._sesThread.Start();
                this.AsyncThread = new Thread(new ThreadStart(this.AsyncLoop));
                this.AsyncThread.Name = "Async Message Thread";
                this.AsyncThread.Start();
                this.lastSessionAction = SessionAction.Start;
                // Media starts only when the user's account allows it and UseMedia was set before
                // Start was called.
                if (ServerConnection.User.bAllowMedia && this.UseMedia)
                {
                    string sAppName = string.Empty;
                    dcSessionStatusCode = this.StartMediaSender(ref sAppName);
                    this.lastMediaAction = SessionAction.Start;
                }
            }
            catch (Exception exception)
            {
                dcSessionStatusCode = 900000112;
                Log.WriteFormatted("Error: " + dcSessionStatusCode, exception.Message);
            }
            return dcSessionStatusCode;
        }

        /// <summary>
        /// Joins an existing session. The steps match Start, except that false is sent as the media
        /// flag and media use is then taken from the server's reply.
        /// </summary>
        public int Join()
        {
            int dcSessionStatusCode = 0;
            int sendInterval = 0;
            int emptyInterval = 0;
            bool lastMediaStatus = false;
            try
            {
                dcSessionStatusCode = this.mes.SessionControl(this._gNodeID, this._gDClassID, false, ref this.m_DClassUserTypeID, ref this.m_RoleTypeID, ref sendInterval, ref emptyInterval, ref this.MIDAtJoin, ref lastMediaStatus, 0x11, ref this.DemoModeLimit);
                if (dcSessionStatusCode != 0)
                {
                    return dcSessionStatusCode;
                }
                // A normal join follows the server's last media status, and a remote-launched
                // non-master never uses media. A remote-launched master keeps whatever UseMedia
                // already held.
                if (!this.bRemoteLaunch)
                {
                    this.UseMedia = lastMediaStatus;
                }
                else if (!this.bIsMaster)
                {
                    this.UseMedia = false;
                }
                if (this.m_DClassUserTypeID == 0)
                {
                    this.bAutoSync = false;
                }
                else
                {
                    this.bAutoSync = true;
                }
                if (sendInterval != 0)
                {
                    this._nSendInterval = sendInterval;
                }
                if (emptyInterval != 0)
                {
                    this._nEmptyInterval = emptyInterval;
                }
                this._sesThread = new Thread(new ThreadStart(this.Loop));
                this._sesThread.Name = "SessionThread";
                this._sesThread.Start();
                this.AsyncThread = new Thread(new ThreadStart(this.AsyncLoop));
                this.AsyncThread.Name = "Async Message Thread";
                this.AsyncThread.Start();
                this.lastSessionAction = SessionAction.Join;
                // Unlike Start, bAllowMedia is not checked here; the media start code replaces the
                // 0 returned.
                if (this.UseMedia)
                {
                    string sAppName = string.Empty;
                    dcSessionStatusCode = this.StartMediaReceiver(ref sAppName);
                    this.lastMediaAction = SessionAction.Join;
                }
            }
            catch (Exception exception)
            {
                dcSessionStatusCode = 900000112;
                Log.WriteFormatted("Error: " + dcSessionStatusCode, exception.Message);
            }
            return dcSessionStatusCode;
        }

        /// <summary>
        /// Stops both worker loops and media, resets both action states and sends SessionControl
        /// with 0x12. The StopMedia result is replaced by the server's code, or by 900000114 on
        /// exception.
        /// </summary>
        public int Detach()
        {
            int dcSessionStatusCode = 0;
            int sendInterval = 0;
            int emptyInterval = 0;
            int dclassMID = 0;
            try
            {
                this._bRun = false;
                _bInSession = false;
                // The 200 ms sleep gives the worker threads time to see _bRun false. It does not
                // wait for them to finish, so a SessionDataSend already under way may still be
                // running.
                Thread.Sleep(200);
                dcSessionStatusCode = this.StopMedia();
                this.lastSessionAction = SessionAction.None;
                this.lastMediaAction = SessionAction.None;
                dcSessionStatusCode = this.mes.SessionControl(this._gNodeID, this._gDClassID, ref this.m_DClassUserTypeID, ref this.m_RoleTypeID, ref sendInterval, ref emptyInterval, ref dclassMID, 0x12);
                if (dcSessionStatusCode != 0)
                {
                    return dcSessionStatusCode;
                }
            }
            catch (Exception exception)
            {
                dcSessionStatusCode = 900000114;
                Log.WriteError(dcSessionStatusCode, exception.Message);
            }
            return dcSessionStatusCode;
        }

        /// <summary>
        /// Same steps as Detach, but with code 0x13; errors are logged through WriteFormatted.
        /// </summary>
        public int Stop()
        {
            int dcSessionStatusCode = 0;
            int sendInterval = 0;
            int emptyInterval = 0;
            int dclassMID = 0;
            try
            {
                this._bRun = false;
                _bInSession = false;
                Thread.Sleep(200);
                dcSessionStatusCode = this.StopMedia();
                this.lastSessionAction = SessionAction.None;
                this.lastMediaAction = SessionAction.None;
                dcSessionStatusCode = this.mes.SessionControl(this._gNodeID, this._gDClassID, ref this.m_DClassUserTypeID, ref this.m_RoleTypeID, ref sendInterval, ref emptyInterval, ref dclassMID, 0x13);
                if (dcSessionStatusCode != 0)
                {
                    return dcSessionStatusCode;
                }
            }
            catch (Exception exception)
            {
                dcSessionStatusCode = 900000114;
                Log.WriteFormatted("Error: " + dcSessionStatusCode, exception.Message);
            }
            return dcSessionStatusCode;
        }

        /// <summary>
        /// Session thread body. Each pass waits until data is flagged or the idle time runs out,
        /// then builds a batch or reuses a failed one. It sends the batch, retries communication
        /// errors, and delivers what was received. The passes repeat until _bRun is false.
        /// </summary>
        private void Loop()
        {
            int messageID = 0;
            int retCode = 0;
            int batchCount = 0;
            string errMsg = "";
            StringBuilder sendBuffer = new StringBuilder();
            _bInSession = true;
            _sessionOwner = Thread.CurrentThread;
            Queue receivedObjects = new Queue();
            while (this._bRun)
            {
                // Example: the defaults 1000 / 100 give 10 ticks, so an idle session polls about
                // once a second. Integer division means a send interval above the empty interval
                // gives 0 ticks, and the wait ends after one sleep.
                int waitTicks = this._nEmptyInterval / this._nSendInterval;
                int ticks = 0;
                // The wait also ends early when items are queued and Loop is not suspended. While
                // suspended it always runs its full length.
                while (this._bRun && (!this._bData || this._bSuspend))
                {
                    Thread.Sleep(this._nSendInterval);
                    ticks++;
                    if ((ticks >= waitTicks) || ((this._qSyncOutQue.Count > 0) && !this._bSuspend))
                    {
                        break;
                    }
                }
                // Clears the flag before sending. Transmit, a failed batch, or a changed message
                // ID can set it again so the next pass skips the idle wait.
                this._bData = false;
                if (!this._bSuspend && this._bRun)
                {
                    // A batch that failed on an earlier pass is still held in sendBuffer with its
                    // count in batchCount. It is sent again as it is, before anything new is taken
                    // from the queue.
                    if ((sendBuffer.Length > 0) && (batchCount > 0))
                    {
                        this._bData = true;
                    }
                    else
                    {
                        // With nothing queued, batchCount stays 0 and the buffer stays empty. The
                        // send below still runs and acts as a poll for incoming objects.
                        batchCount = this._qSyncOutQue.Count;
                        if (batchCount > 0)
                        {
                            this._bData = true;
                            int appended = 0;
                            // The count is taken before dequeuing, so items added meanwhile wait
                            // for a later batch.
                            for (int i = 0; i < batchCount; i++)
                            {
                                string objXml;
                                int toUserType = 0;
                                int toGroup = 0;
                                string toNode = null;
                                bool isVolatile = false;
                                // A null XML from a failed serialization appends nothing, which
                                // leaves an empty OBJ element.
                                objXml = this.GetXmlImage((SessionDataInfo) this._qSyncOutQue.Dequeue(), ref toNode, ref isVolatile, ref toUserType, ref toGroup);
                                // Example: user type 2, no node, volatile and group 0 give <OBJ
                                // TOT="2" VOL="True">…</OBJ>.
                                sendBuffer.Append("<OBJ");
                                if (toUserType != 0)
                                {
                                    sendBuffer.Append(" TOT=\"" + toUserType + "\"");
                                }
                                if (toNode != null)
                                {
                                    sendBuffer.Append(" TOID=\"" + toNode + "\"");
                                }
                                if (isVolatile)
                                {
                                    sendBuffer.Append(" VOL=\"" + isVolatile.ToString() + "\"");
                                }
                                if (toGroup != 0)
                                {
                                    sendBuffer.Append(" TOG=\"" + toGroup + "\"");
                                }
                                sendBuffer.Append(">");
                                sendBuffer.Append(objXml);
                                sendBuffer.Append("</OBJ>");
                                appended++;
                                // Caps one batch at 0x19000 (102400) characters. Items left in the
                                // queue go in a later pass. batchCount is cut to the number
                                // actually appended so the server is told the real count.
                                if (sendBuffer.Length > 0x19000)
                                {
                                    // The check follows the append, so a batch can pass the cap by
                                    // the size of one item.
                                    batchCount = appended;
                                    break;
                                }
                            }
                        }
                    }
                    // Remembers the message ID from before this send. If a failed try overwrote
                    // it, it is restored, and a change after the send is detected below.
                    int savedMessageID = messageID;
                    int messageIDBefore = messageID;
                    // Up to 3 attempts, but only codes that Errors.IsCommunicationError accepts
                    // are repeated. Any other failure ends after one try.
                    int tryCount = 0;
                    int maxTries = 3;
                    DateTime now = DateTime.Now;
                    do
                    {
                        string retryMessage;
                        TimeSpan span;
                        // Each retry logs the seconds elapsed since the previous attempt started,
                        // because now is reset just before each send.
                        if (tryCount > 0)
                        {
                            retryMessage = "SESSION ERROR DETECTED; READY FOR RETRY #";
                            retryMessage = retryMessage + tryCount.ToString();
                            retryMessage = retryMessage + "; TIME ELAPSED: ";
                            span = DateTime.Now - now;
                            retryMessage = retryMessage + span.TotalSeconds.ToString();
                            retryMessage = retryMessage + " SECONDS";
                            Log.WriteError(retCode, retryMessage);
                        }
                        bool bStatus = true;
                        now = DateTime.Now;
                        // One call both sends the batch and collects incoming objects into
                        // receivedObjects. bStatus comes back false when the session has ended.
                        retCode = this.mes.SessionDataSend(this._gNodeID, this._gDClassID, ref messageID, ref bStatus, batchCount, sendBuffer, ref receivedObjects, ref errMsg, this.Group);
                        // The session has ended. Media is stopped, both loops are told to stop,
                        // and data subscribers get a SessionDataInfo built from the false status.
                        // The retry loop is then left without suspending.
                        if (!bStatus)
                        {
                            retCode = this.StopMedia();
                            this._bRun = false;
                            if (retCode != 0)
                            {
                                Log.WriteError(retCode, "Error stopping audio broadcast from session ended event.");
                                if (this._sessionErrorHandler != null)
                                {
                                    this._sessionErrorHandler(retCode, "Error stopping audio broadcast from session ended event.");
                                }
                            }
                            if (this._sessionDataHandler != null)
                            {
                                this._sessionDataHandler(new SessionDataInfo(bStatus));
                            }
                            break;
                        }
                        // Success discards the sent batch. A failure keeps sendBuffer and
                        // batchCount, so the next attempt resends the same content.
                        if (retCode == 0)
                        {
                            sendBuffer = new StringBuilder();
                            batchCount = 0;
                        }
                        else if (this._bRun)
                        {
                            messageID = savedMessageID;
                            // 0x2710 (10000) divided by the send interval: with 100 ms that is 100
                            // sleeps, about 10 seconds before the next try, cut short if _bRun
                            // goes false.
                            waitTicks = 0x2710 / this._nSendInterval;
                            ticks = 0;
                            while (this._bRun)
                            {
                                if (ticks >= waitTicks)
                                {
                                    break;
                                }
                                Thread.Sleep(this._nSendInterval);
                                ticks++;
                            }
                        }
                        tryCount++;
                    }
                    while (Errors.IsCommunicationError(retCode) && ((tryCount < maxTries) && this._bRun));
                    // The retries are used up, or the failure was not a communication error: Loop
                    // suspends and reports the code. The kept batch goes out again after ReTry.
                    if ((retCode != 0) && this._bRun)
                    {
                        this._bSuspend = true;
                        if (this._sessionErrorHandler != null)
                        {
                            this._sessionErrorHandler(retCode, errMsg);
                        }
                    }
                    // A changed message ID means the server has more to report. The next pass
                    // skips the idle wait.
                    if (messageIDBefore != messageID)
                    {
                        this._bData = true;
                    }
                }
                // Incoming objects are handed on only after the session document exists. Until
                // then they stay in receivedObjects and are delivered on a later pass.
                if (this._bRun && this.bSesDocCreated)
                {
                    // The count is read once, and handlers run on this thread. A null from
                    // GetObjectTree is passed on as it is.
                    int count = receivedObjects.Count;
                    for (int j = 0; j < count; j++)
                    {
                        string strXML = (string) receivedObjects.Dequeue();
                        if (this._sessionDataHandler != null)
                        {
                            this._sessionDataHandler(this.GetObjectTree(strXML));
                        }
                        strXML = null;
                    }
                }
            }
            // _bInSession is static. Ending this loop marks every instance as out of session,
            // unless a newer session loop has started since.
            if (Interlocked.CompareExchange<Thread>(ref _sessionOwner, null, Thread.CurrentThread) == Thread.CurrentThread)
            {
                _bInSession = false;
            }
        }

        /// <summary>
        /// Clears the suspension, so Loop resumes with the batch kept from the failed send. Always
        /// returns 0.
        /// </summary>
        public int ReTry()
        {
            int retCode = 0;
            try
            {
                this._bSuspend = false;
                return retCode;
            }
            catch (Exception exception)
            {
                string message = exception.Message;
                return retCode;
            }
        }

        /// <summary>
        /// Clears the suspension, stops both loops and waits 200 ms. Unlike Detach and Stop, it
        /// sends nothing to the server, does not stop media, and leaves the static flag to Loop's
        /// own exit. Always returns 0.
        /// </summary>
        public int Quit()
        {
            int retCode = 0;
            try
            {
                this._bSuspend = false;
                this._bRun = false;
                Thread.Sleep(200);
                return retCode;
            }
            catch (Exception exception)
            {
                string message = exception.Message;
                return retCode;
            }
        }

        public Guid ClassID
        {
            get
            {
                return this._gDClassID;
            }
        }

        public int DClassUserTypeID
        {
            get
            {
                return this.m_DClassUserTypeID;
            }
        }

        public int RoleTypeID
        {
            get
            {
                return this.m_RoleTypeID;
            }
        }

        /// <summary>
        /// True from the time any instance's Loop starts until that loop ends or Detach or Stop
        /// runs.
        /// </summary>
        public static bool InSession
        {
            get
            {
                return _bInSession;
            }
        }

        public bool UseMedia
        {
            get
            {
                return this._bUseMedia;
            }
            set
            {
                this._bUseMedia = value;
            }
        }

        /// <summary>
        /// False when there is no media object, or when IsRunning throws.
        /// </summary>
        public bool MediaActive
        {
            get
            {
                try
                {
                    if (this.oSessionMedia != null)
                    {
                        return this.oSessionMedia.IsRunning;
                    }
                }
                catch
                {
                    return false;
                }
                return false;
            }
        }

        /// <summary>
        /// Objects still waiting in the outgoing queue; a batch already taken into the send buffer
        /// is not counted.
        /// </summary>
        public int OutCount
        {
            get
            {
                return this._qSyncOutQue.Count;
            }
        }

        /// <summary>
        /// Checks every 10 ms while the queue is empty. Requests still queued when _bRun goes false
        /// stay unprocessed.
        /// </summary>
        private void AsyncLoop()
        {
            try
            {
                while (this._bRun)
                {
                    if (this.AsyncQueue.Count != 0)
                    {
                        this.ProcessAsyncCommand();
                    }
                    else
                    {
                        Thread.Sleep(10);
                    }
                }
            }
            catch (Exception exception)
            {
                Log.WriteFormatted("ASYNC THREAD FAILED", exception.Message);
            }
            Log.WriteFormatted("ASYNC THREAD EXIT", "");
        }

        /// <summary>
        /// Handles one request by its Tran code. Every case returns, so falling out of the switch
        /// means an unknown code, which is logged. Exceptions are logged and the request is
        /// dropped.
        /// </summary>
        private void ProcessAsyncCommand()
        {
            int retCode = 0;
            try
            {
                AsyncCallObj fromQueue = (AsyncCallObj) this.AsyncQueue.Dequeue();
                if (fromQueue == null)
                {
                    return;
                }
                DataSet dssStatus = new DataSet();
                switch (fromQueue.Tran)
                {
                    case 14:
                    {
                        Image captureImg = null;
                        // Exact type match: a subclass of Image or WebPanel falls to the else
                        // branch and the request is dropped.
                        if (fromQueue.obj_1.GetType() == typeof(Image))
                        {
                            captureImg = (Image) fromQueue.obj_1;
                        }
                        else if (fromQueue.obj_1.GetType() == typeof(WebPanel))
                        {
                            captureImg = ((WebPanel) fromQueue.obj_1).CapturedImage;
                        }
                        else
                        {
                            return;
                        }
                        // An image already cached needs no fetch, and no callback is made.
                        if (!captureImg.IsCached)
                        {
                            retCode = this.mes.GetImage(fromQueue.Node, captureImg.ImageID, ref fromQueue.Byte_1);
                            if ((fromQueue.Byte_1 != null) && (retCode == 0))
                            {
                                // The bytes go into the image cache and are cleared from the
                                // request before subscribers receive it.
                                captureImg.Cache(fromQueue.Byte_1);
                                fromQueue.Byte_1 = null;
                                this._asyncReturnHandler(fromQueue);
                            }
                            else
                            {
                                captureImg.HasCheckedServerForImg = false;
                                Log.WriteError(retCode, "Error in ProcessAsyncCommand- could not get image");
                            }
                        }
                        return;
                    }
                    case 0x16:
                        retCode = this.mes.MultipleChoiceClear(fromQueue.Node, fromQueue.Guid_1);
                        return;

                    case 0x17:
                        retCode = this.mes.MultipleChoiceVote(fromQueue.Node, fromQueue.Guid_1, fromQueue.String_1);
                        return;

                    case 0x18:
                        // Uses this instance's ids rather than the request's; MCTally fills the
                        // request from the same fields.
                        retCode = this.mes.MultipleChoiceTally(this._gNodeID, this._gDClassID, ref dssStatus);
                        fromQueue.obj_1 = dssStatus;
                        fromQueue.RetCode = retCode;
                        this._asyncReturnHandler(fromQueue);
                        return;

                    case 0x44:
                        retCode = this.mes.MultipleChoiceIndividual(this._gNodeID, this._gDClassID, ref dssStatus);
                        fromQueue.obj_1 = dssStatus;
                        fromQueue.RetCode = retCode;
                        this._asyncReturnHandler(fromQueue);
                        return;

                    case 0x2d:
                        this.ParticipantSyncronization(fromQueue);
                        return;

                    // Communication errors are retried while Int_1, the attempt count, is below
                    // 20. Each retry sleeps the empty interval (1000 ms by default) on this
                    // thread, so other requests wait too, and then goes to the back of the queue.
                    case 0x35:
                        retCode = Image.SaveToServer(fromQueue.Guid_1);
                        if (Errors.IsCommunicationError(retCode) && (fromQueue.Int_1 < 20))
                        {
                            Log.WriteError(retCode, "Error in Async SaveImage Attempt number" + fromQueue.Int_1.ToString());
                            fromQueue.Int_1++;
                            Thread.Sleep(this._nEmptyInterval);
                            this.AsyncQueue.Enqueue(fromQueue);
                        }
                        else
                        {
                            // Any other outcome, 0 included, is logged with this text and reported
                            // through AsyncReturn with RetCode set.
                            Log.WriteError(retCode, "Error in Async SaveImage: Giving up");
                            fromQueue.RetCode = retCode;
                            this._asyncReturnHandler(fromQueue);
                        }
                        return;
                }
                Log.WriteError(fromQueue.Tran, "Invalid Async Transaction");
            }
            catch (Exception exception)
            {
                Log.WriteFormatted("ASYNC TRANSACTION ERROR", exception.Message);
            }
        }

        /// <summary>
        /// Queues an image fetch (Tran 14) for the Image or WebPanel in o; the result arrives later
        /// through AsyncReturn. Returns 900010057 when no session loop is running.
        /// </summary>
        public int GetImage(Guid gNodeID, object o)
        {
            try
            {
                if (!_bInSession)
                {
                    throw new Exception("SESSION NOT RUNNING - ASYNC MESSAGES NOT ENABLED");
                }
                AsyncCallObj asyncCall = new AsyncCallObj();
                asyncCall.Tran = 14;
                asyncCall.Node = gNodeID;
                asyncCall.obj_1 = o;
                this.AsyncQueue.Enqueue(asyncCall);
            }
            catch (Exception exception)
            {
                Log.WriteException(exception, 900010057);
                return 900010057;
            }
            return 0;
        }

        /// <summary>
        /// Queues an image save (Tran 0x35), with the result reported through AsyncReturn. Returns
        /// 900010086 when no session loop is running.
        /// </summary>
        public int SaveImage(Guid gNodeID, Guid imgID)
        {
            try
            {
                if (!_bInSession)
                {
                    throw new Exception("SESSION NOT RUNNING - ASYNC MESSAGES NOT ENABLED");
                }
                AsyncCallObj asyncCall = new AsyncCallObj();
                asyncCall.Tran = 0x35;
                asyncCall.Node = gNodeID;
                asyncCall.Guid_1 = imgID;
                this.AsyncQueue.Enqueue(asyncCall);
            }
            catch (Exception exception)
            {
                Log.WriteException(exception, 900010086);
                return 900010086;
            }
            return 0;
        }

        /// <summary>
        /// Queues a participant sync (Tran 0x2d) that compares al with the server's user list. al
        /// is read later on the async thread, not at this call. Returns 900010057 when no session
        /// loop is running.
        /// </summary>
        public int GetStatusParticipants(Guid gNodeID, Guid gClassID, List<uStatus> al)
        {
            try
            {
                if (!_bInSession)
                {
                    throw new Exception("SESSION NOT RUNNING - ASYNC MESSAGES NOT ENABLED");
                }
                AsyncCallObj asyncCall = new AsyncCallObj();
                asyncCall.Tran = 0x2d;
                asyncCall.Node = gNodeID;
                asyncCall.Guid_1 = gClassID;
                asyncCall.Int_1 = 0x10;
                asyncCall.obj_1 = al;
                this.AsyncQueue.Enqueue(asyncCall);
            }
            catch (Exception exception)
            {
                Log.WriteException(exception, 900010057);
                return 900010057;
            }
            return 0;
        }

        /// <summary>
        /// Compares the caller's list with the server's users by duserid and reports only the
        /// differences. Example: list {A, B} and server {B, C} give C as added (flag false) and A
        /// as removed (flag true). An empty server table marks every listed user removed. A
        /// non-zero code is logged and nothing is reported.
        /// </summary>
        private void ParticipantSyncronization(AsyncCallObj aob)
        {
            try
            {
                DataSet statusDataDataSet = new DataSet();
                int retCode = 0;
                retCode = this.mes.GetSessionUsers(aob.Node, aob.Guid_1, ref statusDataDataSet, aob.Int_1);
                List<uStatus> list = (List<uStatus>) aob.obj_1;
                List<StatusUpdate> updates = new List<StatusUpdate>();
                bool found = false;
                if (retCode == 0)
                {
                    if (statusDataDataSet.Tables.Count > 0 && statusDataDataSet.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow row in statusDataDataSet.Tables[0].Rows)
                        {
                            DataRow dr = row;
                            uStatus prt;
                            // Find returns default(uStatus) when nothing matches. A null userID on
                            // the result is read as "not in the list".
                            prt = list.Find(delegate (uStatus u) {
                                return u.userID == dr["duserid"].ToString();
                            });
                            if (prt.userID == null)
                            {
                                StatusUpdate added = new StatusUpdate(dr["duserid"].ToString(), new Guid(dr["nodeid"].ToString()), false, dr["lastname"].ToString(), dr["firstname"].ToString(), false);
                                updates.Add(added);
                            }
                        }
                        foreach (uStatus prt in list)
                        {
                            found = false;
                            foreach (DataRow serverRow in statusDataDataSet.Tables[0].Rows)
                            {
                                if (serverRow["duserid"].Equals(prt.userID))
                                {
                                    found = true;
                                    break;
                                }
                            }
                            if (!found)
                            {
                                StatusUpdate removed = new StatusUpdate(prt.userID, new Guid(prt.nodeID), true, prt.lname, prt.fname, false);
                                updates.Add(removed);
                            }
                        }
                    }
                    else
                    {
                        foreach (uStatus participant in list)
                        {
                            StatusUpdate removed = new StatusUpdate(participant.userID, new Guid(participant.nodeID), true, participant.lname, participant.fname, false);
                            updates.Add(removed);
                        }
                    }
                }
                else
                {
                    throw new Exception(Errors.getMessage(retCode));
                }
                // obj_1 is replaced by the List<StatusUpdate>, so subscribers receive the changes,
                // not the original list. No changes means no callback.
                if (updates.Count > 0)
                {
                    aob.obj_1 = updates;
                    this._asyncReturnHandler(aob);
                }
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
            }
        }

        public void ProcessAsyncReturn(AsyncCallObj aob)
        {
        }

        /// <summary>
        /// Queues an object for Loop's next batch and sets the wake flag. Outside a session the
        /// object is dropped without an error. For a ParticipantControl, its user list is also sent
        /// at once through SessionCmdSendPC, and the object itself is still queued.
        /// </summary>
        public void Transmit(SessionDataInfo sData)
        {
            try
            {
                if (_bInSession)
                {
                    if (!sData.IsObjectList)
                    {
                        NordeDorType myType = ((NordeDorObject) sData.Data).MyType;
                        if (myType == NordeDorType.ParticipantControl)
                        {
                            this.mes.SessionCmdSendPC(this._gNodeID, this._gDClassID, ((ParticipantControl)sData.Data).GetUCList());
                        }
                    }
                    this._qSyncOutQue.Enqueue(sData);
                    this._bData = true;
                }
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
            }
        }

        /// <summary>
        /// Fills the routing outputs, with Group converted by Convert.ToInt32, then serializes
        /// sData to a string. On exception, outputs already set keep their values and null is
        /// returned.
        /// </summary>
        private string GetXmlImage(SessionDataInfo sData, ref string toNode, ref bool isVolatile, ref int toUserType, ref int toGroup)
        {
            string xml = null;
            try
            {
                toNode = sData.GetToNodeInfo();
                isVolatile = sData.bVolatile;
                toUserType = sData.nToUserType;
                toGroup = Convert.ToInt32(sData.Group);
                NordeDorSerializeArgs argsw = new NordeDorSerializeArgs(xml, NordeDorArgType.SerializeString);
                sData.Serialize(argsw);
                xml = argsw.Data;
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
            }
            return xml;
        }

        /// <summary>
        /// Parses one received object. It reads the MID attribute of the outer element, loads the
        /// inner XML as a SessionDataInfo and stamps that MID on it. Example: &lt;X
        /// MID="42"&gt;…&lt;/X&gt; gives MyMID 42, and no MID gives 0. A non-numeric MID or a load
        /// failure returns null.
        /// </summary>
        private SessionDataInfo GetObjectTree(string strXML)
        {
            SessionDataInfo info = null;
            try
            {
                XmlReader reader = XmlReader.Create(new StringReader(strXML));
                int dclassMID = 0;
                string strInner = null;
                reader.Read();
                while (reader.MoveToNextAttribute())
                {
                    if (reader.Name == "MID")
                    {
                        dclassMID = Convert.ToInt32(reader.Value);
                    }
                }
                reader.MoveToElement();
                strInner = reader.ReadInnerXml();
                NordeDorLoadArgs arguments = new NordeDorLoadArgs(strInner, NordeDorArgType.SDLoadServer);
                info = SessionDataInfo.Load(arguments);
                info.MyMID = dclassMID;
                reader.Close();
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
                info = null;
            }
            return info;
        }

        /// <summary>
        /// Only media type 2 creates a media object (FlashAudio). Other types leave oSessionMedia
        /// as it was, possibly null. Whatever object is present then gets HandleMediaStatusChange
        /// advised.
        /// </summary>
        private int InitializeMediaInterface()
        {
            int retCode = 0;
            switch (ServerConnection.User.nMediaType)
            {
                case 0:
                    break;

                case 1:
                    break;

                case 2:
                    retCode = this.InitializeFlashMedia();
                    break;

                default:
                    break;
            }
            if (this.oSessionMedia != null)
            {
                this.oSessionMedia.Advise(new IMediaEvent(this.HandleMediaStatusChange));
            }
            return retCode;
        }

        private int InitializeFlashMedia()
        {
            try
            {
                this.oSessionMedia = new FlashAudio();
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
                return 900020027;
            }
            return 0;
        }

        /// <summary>
        /// Does nothing unless media is running. A host stops its sender and any other client its
        /// listener; 900020008 on exception.
        /// </summary>
        private int StopMedia()
        {
            int retCode = 0;
            try
            {
                if ((this.oSessionMedia != null) && this.oSessionMedia.IsRunning)
                {
                    if (this.oSessionMedia.IsHost)
                    {
                        retCode = this.oSessionMedia.StopSender();
                    }
                    else
                    {
                        retCode = this.oSessionMedia.StopListener();
                    }
                }
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
                retCode = 900020008;
            }
            return retCode;
        }

        /// <summary>
        /// Initializes media, reads its configuration, starts sending for this class id, then
        /// brings it to the front. A non-zero code from the first two steps ends early;
        /// BringToFront runs even when StartSender fails.
        /// </summary>
        private int StartMediaSender(ref string sAppName)
        {
            int retCode = this.InitializeMediaInterface();
            if (retCode != 0)
            {
                return retCode;
            }
            retCode = this.oSessionMedia.GetInstConfig();
            if (retCode != 0)
            {
                return retCode;
            }
            retCode = this.oSessionMedia.StartSender(this._gDClassID, ref sAppName);
            this.lastMediaAction = SessionAction.Start;
            this.oSessionMedia.BringToFront();
            return retCode;
        }

        /// <summary>
        /// Same steps as StartMediaSender, with StartListener.
        /// </summary>
        private int StartMediaReceiver(ref string sAppName)
        {
            int retCode = this.InitializeMediaInterface();
            if (retCode != 0)
            {
                return retCode;
            }
            retCode = this.oSessionMedia.GetInstConfig();
            if (retCode != 0)
            {
                return retCode;
            }
            retCode = this.oSessionMedia.StartListener(this._gDClassID, ref sAppName);
            this.lastMediaAction = SessionAction.Join;
            this.oSessionMedia.BringToFront();
            return retCode;
        }

        /// <summary>
        /// No media, or no recorded session or media action, returns 900020003. A started session
        /// restarts its sender and a joined one its receiver. A remote-launched master late-starts
        /// the first time and afterwards restarts the sender.
        /// </summary>
        public int RestartMedia(ref string sAppName)
        {
            if ((!this.UseMedia || (this.lastSessionAction == SessionAction.None)) || (this.lastMediaAction == SessionAction.None))
            {
                return 900020003;
            }
            switch (this.lastSessionAction)
            {
                case SessionAction.Start:
                    return this.StartMediaSender(ref sAppName);

                case SessionAction.Join:
                    if (!this.bRemoteLaunch)
                    {
                        return this.StartMediaReceiver(ref sAppName);
                    }
                    if (this.bIsMaster)
                    {
                        if (!this.bReLaunch)
                        {
                            return this.LateStartMedia(ref sAppName);
                        }
                        return this.StartMediaSender(ref sAppName);
                    }
                    return this.StartMediaReceiver(ref sAppName);
            }
            return 900020003;
        }

        /// <summary>
        /// Asks the server for a late media start, then starts sending and tells the others with a
        /// queued MediaLateStart object. bReLaunch is set even when StartMediaSender fails, and the
        /// object goes out only while a session loop runs, as Transmit requires.
        /// </summary>
        public int LateStartMedia(ref string sAppName)
        {
            sAppName = "NordeDor Audio Broadcaster";
            int retCode = 0;
            retCode = this.mes.MediaLateStart(this._gNodeID, this._gDClassID);
            if (retCode != 0)
            {
                return retCode;
            }
            this._bUseMedia = true;
            retCode = this.StartMediaSender(ref sAppName);
            this.bReLaunch = true;
            SessionDataInfo sData = new SessionDataInfo(ServerConnection.User.strUserID, new MediaLateStart());
            this.Transmit(sData);
            return retCode;
        }

        /// <summary>
        /// Turns media on locally and starts listening, with no server call.
        /// </summary>
        public int LateJoinMedia(ref string sAppName)
        {
            this.UseMedia = true;
            return this.StartMediaReceiver(ref sAppName);
        }

        /// <summary>
        /// A media status change reaches data subscribers as a MediaClosed object with "local" as
        /// its source, on whatever thread raises the media event.
        /// </summary>
        private void HandleMediaStatusChange(bool status)
        {
            this._sessionDataHandler(new SessionDataInfo("local", new MediaClosed(status)));
        }

        /// <summary>
        /// The event stores a new delegate that calls the handler's Invoke, not the instance passed
        /// in.
        /// </summary>
        public void Advise(SessionDataDelegate sessionDataHandler)
        {
            this.SessionDataEvent += new SessionDataDelegate(sessionDataHandler.Invoke);
        }

        public void AdviseErrorEvent(SessionErrorDelegate sessionErrorHandler)
        {
            this.SessionErrorEvent += new SessionErrorDelegate(sessionErrorHandler.Invoke);
        }

        /// <summary>
        /// Adds o itself to the event.
        /// </summary>
        public void AdviseAsyncReturn(AsyncReturnDelegate o)
        {
            this.AsyncReturn += o;
        }

        public void UnAdviseAsyncReturn(AsyncReturnDelegate o)
        {
            this.AsyncReturn -= o;
        }
    }
}

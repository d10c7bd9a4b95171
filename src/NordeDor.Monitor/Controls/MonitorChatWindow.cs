/*
 * A chat panel that shows a scrolling list of MonitorChat messages above a message box and send
 * button, with a row of moderator options: chat type, reply to all, and a participant picker. Chat
 * mode changes come in through UpdateChatType or QuietUpdateChatType, which store the mode, work
 * out whether input is enabled from session and moderator state, and append a status line only
 * when the mode differs from the last one recorded. Sending builds a MonitorChat from the text and
 * the reply settings, adds it to the local list, and then raises NewChatMessage. The participant
 * picker is filled by raising RequestParticipantList and taking the answer in
 * ProcessParticipantList, which keeps three parallel lists in the same order as the picker items.
 * Layout is computed by setWindow; while SupressLayoutChanges is set, layout and resize work is
 * deferred and replayed once it is cleared.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using NordeDor.ElviLio.Monitor;
using NordeDor.ElviLio.Commands;
using NordeDor.Common;
using NordeDor.ModernUITools;
using NordeDor.Monitor.Properties;

namespace NordeDor.Monitor.Controls
{
    public partial class MonitorChatWindow : UserControl
    {

        #region Enums

        /// <summary>
        /// Chooses how setWindow arranges the options row: horizontal puts the chat type combo,
        /// reply-all box and participant combo on one line, while vertical stacks them on two lines
        /// and makes the panel taller.
        /// </summary>
        enum DockState
        {
            vertical,
            horizontal
        }

        #endregion

        #region Fields
        #region Variables/Fields

        /// <summary>
        /// Built in the constructor rather than the designer, because its height is taken from
        /// txtMessage.Top. The selected message drives the reply target and the quote sent with the
        /// next message.
        /// </summary>
        protected MonitorResizableChatListBox chatWindow;

        private bool _moderator;                // Moderator status on this chat
        /// <summary>
        /// Kept as an int so it can be compared directly with cboChatType.SelectedIndex and
        /// ChatTypeUpdate.ChatType.
        /// </summary>
        private int _myChatType = (int)ChatType.None; 
        // Automatically sets to None because student clients are read-only until a chat session is updated
        private int _LastChatType = (int)ChatType.None; // Saves last chat type for messages
        /// <summary>
        /// Stored separately from the button state so that the IsActive setter can recompute
        /// enablement from it later.
        /// </summary>
        private bool _chatEnabled = false;      // Whether or not chat is enabled from end of session
        /// <summary>
        /// Set only by InSession. Mode updates pass it into ChatEnabled, and moderators can type
        /// only while it is true.
        /// </summary>
        private bool _inSession = false;

        /// <summary>
        /// Becomes true once and stays true. Until then, a first switch to None while the message
        /// list is empty adds no status line.
        /// </summary>
        private bool _initialStatusMsgBlocked = false;
        /// <summary>
        /// While true, UpdateChatType detaches the combo handler, and the combo handler skips one
        /// ChangeChatType raise and then clears this flag.
        /// </summary>
        private bool _supressChangeEvent = false;
        private bool _supressLayoutChanges = false;
        /// <summary>
        /// Records that a layout or resize was skipped during suppression, so that clearing
        /// SupressLayoutChanges can replay it.
        /// </summary>
        private bool _layoutHasChanged = false;

        /// <summary>
        /// Picks which names fill cboParts and which name fields are matched when a selected
        /// message sets the reply target.
        /// </summary>
        public bool useFullName = false;        // Option to display full name or username

        public string UserName = string.Empty;
        public string FullName = string.Empty;
        /// <summary>
        /// Sent as SenderID on every outgoing message.
        /// </summary>
        public Guid gNodeID = Guid.Empty;
        /// <summary>
        /// Combined with _chatEnabled and the chat type to decide whether a non-moderator can type
        /// and send.
        /// </summary>
        private bool _bActive = true;   //Chat with all participants or one participant

        private DockState myDockState = DockState.horizontal;
        /// <summary>
        /// Zero means the DPI has not been measured yet; CurrentDPIX fills it on first read.
        /// </summary>
        private float m_CurrentDPI = 0;
        /// <summary>
        /// The participant combo width before any DPI scaling, captured on the first resize so that
        /// later resizes do not compound the scale.
        /// </summary>
        private int _cboPartsBaseWidth = 0;
        #region Participant List Fields

        /// <summary>
        /// These three lists are parallel and share their order with cboParts items: picker index 2
        /// reads allUserNames[2], allNodeIDs[2] and allFullNames[2] when sending.
        /// </summary>
        private List<string> allNodeIDs = new List<string>();
        private List<string> allUserNames = new List<string>();
        private List<string> allFullNames = new List<string>();
        /// <summary>
        /// While true, cboParts_SelectedIndexChanged returns at once, so selection changes made by
        /// code do not clear the message selection. It starts true.
        /// </summary>
        bool isChangingIndices = true;
        #endregion Participant List Fields
        
        /// <summary>
        /// A user name set by SetRecipient. ProcessParticipantList selects it once a list arrives,
        /// then empties it.
        /// </summary>
        string UserIDinWaiting = string.Empty;
        #endregion Variables/Fields
        #endregion Fields

        /// <summary>
        /// Creates the designer controls first, because the message list below is sized from
        /// txtMessage.Top, leaving a 5 px gap above the text box, and is anchored on all four sides
        /// so it grows with the control.
        /// </summary>
        public MonitorChatWindow()
        {
            this.InitializeComponent();

            this.chatWindow = new MonitorResizableChatListBox();
            this.chatWindow.Size = new Size(this.ClientSize.Width, this.txtMessage.Top - 5);
            this.chatWindow.Margin = new Padding(3, 3, 3, 3);
            this.chatWindow.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.chatWindow.SelectedIndexChanged += new EventHandler(this.chatWindow_SelectedIndexChanged);
            this.chatWindow.MinimumSize = new Size(0, 0);
            this.Controls.Add(this.chatWindow);
            this.VisibleChanged += new EventHandler(this.MonitorChatWindow_VisibleChanged);
            this.SizeChanged += new EventHandler(this.NordeDorChatWindow2_SizeChanged);
            this._LastChatType = (int)ChatType.None;
        }

        #region Events

        #region Delegatess

        /// <summary>
        /// Carries the outgoing message; raised after it has already been added to the local list.
        /// </summary>
        public delegate void NewChatMessageDelegate(MonitorChat message);
        /// <summary>
        /// Carries the mode chosen in the combo together with the reply-all state.
        /// </summary>
        public delegate void ChatTypeDelegate(ChatTypeUpdate ctu);
        /// <summary>
        /// Raised whenever the participant combo needs filling; ProcessParticipantList is the
        /// method that accepts the resulting list.
        /// </summary>
        public delegate void RequestPartListDelegate();

        #endregion
        public event NewChatMessageDelegate NewChatMessage;
        public event ChatTypeDelegate ChangeChatType;
        public event RequestPartListDelegate RequestParticipantList;
        #endregion

        #region Properties

        /// <summary>
        /// Tells whether chat input has the focus, used for editing commands.
        /// </summary>
        public bool TextInputHasFocus { get { return this.txtMessage.Focused; } }

        /// <summary>
        /// Whether to supress/stop change event
        /// </summary>
        public bool SupressStatusChangeEvent
        {
            get { return this._supressChangeEvent; }
            set { this._supressChangeEvent = value; }
        }

        /// <summary>
        /// Whether to delay layout changes
        /// </summary>
        public bool SupressLayoutChanges
        {
            get { return this._supressLayoutChanges; }
            // Only clearing the flag while a change is pending does any work. Setting it to true,
            // or clearing it with nothing pending, only stores the value.
            set 
            {
                this._supressLayoutChanges = value;
                if (!_supressLayoutChanges && _layoutHasChanged)
                {
                    //set the width of the options panel before setWindow() is called
                    pnlOptions.Size = new System.Drawing.Size(Width - 10, pnlOptions.Height);
                    setWindow();
                    chatWindow.setScroll();
                    chatWindow.resizingScroll();
                    _layoutHasChanged = false;
                } 
            }
        }
        /// <summary>
        /// Gets and sets the chat messages
        /// </summary>
        public List<MonitorChat> ChatMessages
        {
            // Reads and writes go straight to the message list control's backing list; nothing is
            // copied here.
            get { return this.chatWindow.ChatList.Messages; }
            set { this.chatWindow.ChatList.Messages = value; }
        }

        /// <summary>
        /// Gets whether or not chat is enabled
        /// </summary>
        public bool ChatEnabled
        {
            // The getter reads the send button, so it reports the combined result rather than the
            // last value set.
            get { return this.btnSend.Enabled; }
            set
            {
                this._chatEnabled = value;
                // Non-moderators need three things: chat enabled, a combo selection other than
                // None, and IsActive. Moderators ignore the value passed in and get input whenever
                // they are in a session. For example, ChatEnabled = false still leaves a moderator
                // in session able to type.
                if (!this.Moderator)
                {
                    // For non-moderator
                    this.btnSend.Enabled = this._chatEnabled &&
                        this.cboChatType.SelectedIndex != (int)ChatType.None && this.IsActive;
                    this.txtMessage.Enabled = this._chatEnabled &&
                        this.cboChatType.SelectedIndex != (int)ChatType.None && this.IsActive;
                    if (this.txtMessage.Enabled)
                        this.txtMessage.Focus(); 
                }
                else
                {
                    this.btnSend.Enabled = this._moderator && this._inSession;
                    this.txtMessage.Enabled = this._moderator && this._inSession;
                    if (this.txtMessage.Enabled)
                        this.txtMessage.Focus();

                }
            }
        }
        /// <summary>
        /// Gets whether or not this chat is a moderators
        /// </summary>
        public bool Moderator
        {
            // Changing moderator status relayouts the control, because the options panel is shown
            // only for moderators.
            get { return this._moderator; }
            set
            {
                this._moderator = value;
                this.setWindow();
            }
        }
        /// <summary>
        /// Gets the current chat mode
        /// </summary>
        public int MyChatType
        {
            get { return this._myChatType; }
        }

        /// <summary>
        /// Gets or sets the active status of one user or all of the users
        /// </summary>
        public bool IsActive
        {
            get { return this._bActive; }
            set
            {
                // Recomputes enablement with the same rule the non-moderator branch of ChatEnabled
                // uses, whatever the moderator status, and repaints the list.
                this._bActive = value;
                this.btnSend.Enabled = this._chatEnabled && this.cboChatType.SelectedIndex != (int)ChatType.None && this.IsActive;
                this.txtMessage.Enabled = this._chatEnabled && this.cboChatType.SelectedIndex != (int)ChatType.None
                    && this.IsActive;
                this.chatWindow.Invalidate();
            }
        }

        /// <summary>
        /// Gets the node ID for this chat window
        /// </summary>
        public Guid NodeID 
        { 
            get 
            {
                return gNodeID;
            } 
        }

        /// <summary>
        /// Process the current X DPI
        /// </summary>
        public float CurrentDPIX
        {
            // Measured once through a temporary Graphics, which is disposed straight away; the
            // value is cached after that.
            get
            {
                if (m_CurrentDPI == 0)
                {
                    Graphics e = this.CreateGraphics();
                    m_CurrentDPI = e.DpiX;
                    e.Dispose();
                }
                return m_CurrentDPI;
            }
        }
        /// <summary>
        /// Calculates and returns the scale factor for the current display
        /// </summary>
        public float ScaleFactor
        {
            // Relative to the 96 DPI baseline, so a display at 144 DPI gives 1.5.
            get { return CurrentDPIX / 96f; }
        }

        /// <summary>
        /// Exposure to the chatbox listbox (for updating the UI to be correct when display switche)
        /// </summary>
        public MonitorResizableChatListBox ChatListBox { get { return this.chatWindow; } }

        #endregion

        #region Methods

        /// <summary>
        /// Appends, repaints and scrolls to the new message. The host form flashes only while
        /// minimized, and a toast is sent when ModernUIManager reports its launcher condition.
        /// </summary>
        public void AddMessage(MonitorChat messageIn)
        {
            this.chatWindow.ChatList.Add(messageIn);
            this.chatWindow.Invalidate();
            this.chatWindow.addingScroll();
            if (frmMonitorChat.Instance.WindowState == FormWindowState.Minimized)
            {
                frmMonitorChat.Instance.FlashWindow();
            }

            if (ModernUIManager.IsWin8AndLauncherVisible())
                ModernUIManager.sendToast(Resources.MonitorNewChatMessage);
        }

        /// <summary>
        /// Stores the mode and updates enablement and status lines without touching the combos or
        /// the reply-all box. Unlike UpdateChatType, the None case forces ChatEnabled to false.
        /// Mode values other than All, Moderator and None are stored but change nothing else.
        /// </summary>
        public void QuietUpdateChatType(ChatTypeUpdate myUpdate)
        {
            this._myChatType = myUpdate.ChatType;
            switch (this._myChatType)
            {
                case (int)ChatType.All:
                    {
                        ChatEnabled = _inSession;
                        if (this._LastChatType != (int)ChatType.All)
                        {
                            ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "", ">> Participant To All Enabled",
                                "", true, SCode.StatusMessage));
                            chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                            this._LastChatType = (int)ChatType.All;
                        }
                    }
                    break;
                case (int)ChatType.Moderator:
                    {
                        ChatEnabled = _inSession;
                        if (this._LastChatType != (int)ChatType.Moderator)
                        {
                            ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                ">> Participant To Moderator Enabled", "", true, SCode.StatusMessage));
                            chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                            this._LastChatType = (int)ChatType.Moderator;
                        }
                    }
                    break;
                case (int)ChatType.None:
                    {
                        ChatEnabled = false;
                        if (this._LastChatType != (int)ChatType.None)
                        {
                            // The first move into None is shown only if the list already holds
                            // messages; with an empty list it is swallowed and the flag is set, so
                            // every later move into None is shown.
                            if (!_initialStatusMsgBlocked && ChatMessages.Count > 0)
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            if (_initialStatusMsgBlocked)
                            {
                                if (Moderator)
                                {
                                    ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                        ">> Participant Disabled", "", false, SCode.StatusMessage));
                                }
                                else
                                {
                                    ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                            ">> Read - Only", "", false, SCode.StatusMessage));
                                }
                                chatWindow.Invalidate();
                                this.chatWindow.addingScroll();
                            }
                            else
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            this._LastChatType = (int)ChatType.None;
                        }
                    }
                    break;
            }
        }
        /// <summary>
        /// The full version of the mode update. It also moves the combo and the reply-all box to
        /// match the mode. The combo is changed only while the control is visible; the
        /// VisibleChanged handler runs this again when the control is shown.
        /// </summary>
        public void UpdateChatType(ChatTypeUpdate myUpdate)
        {
            // Detached because setting SelectedIndex below would otherwise re-enter
            // cboChatType_SelectedIndexChanged, which calls this method and raises ChangeChatType.
            if (SupressStatusChangeEvent)
            {
                this.cboChatType.SelectedIndexChanged -= this.cboChatType_SelectedIndexChanged;
            }
            
            this._myChatType = myUpdate.ChatType;

            // Mirrors the reply-all box as it stood on entry; the switch below may change the box
            // without recomputing this.
            this.cboParts.Enabled = !this.chkReplyAll.Checked;
            
            switch (this._myChatType)
            {
                case (int)ChatType.All:
                    {
                        if (Visible)
                        {
                            this.cboChatType.SelectedIndex = (int)ChatType.All;
                        }
                        ChatEnabled = _inSession;
                        this.chkReplyAll.Checked = true;
                        if (this._LastChatType != (int)ChatType.All)
                        {
                            ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "", ">> Participant To All Enabled",
                                "", true, SCode.StatusMessage));
                            chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                            // The toast is sent only when chat goes from off (None or ReadOnly) to
                            // on, not when switching between All and Moderator.
                            if (this._LastChatType == (int)ChatType.None || this._LastChatType == (int)ChatType.ReadOnly)
                            {
                                if (ModernUIManager.IsWin8AndLauncherVisible())
                                    ModernUIManager.sendToast(Resources.MonitorChatEnabled);
                            }
                            this._LastChatType = (int)ChatType.All;
                        }
                    }
                    break;
                case (int)ChatType.Moderator:
                    {
                        if (Visible)
                        {
                            this.cboChatType.SelectedIndex = (int)ChatType.Moderator;
                        }
                        ChatEnabled = _inSession;
                        // The placeholder counts as no choice. A chosen participant keeps the
                        // private reply; otherwise reply-all is restored.
                        if (this.cboParts.Items.Count > 0 && this.cboParts.SelectedIndex > -1 &&
                            !this.cboParts.SelectedItem.ToString().Equals("Select app Participant"))
                        {
                            this.chkReplyAll.Checked = false;
                        }
                        else
                        {
                            this.chkReplyAll.Checked = true;
                        }

                        if (this._LastChatType != (int)ChatType.Moderator)
                        {
                            ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                ">> Participant To Moderator Enabled", "", true,
                                SCode.StatusMessage));
                            chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                            if (this._LastChatType == (int)ChatType.None || this._LastChatType == (int)ChatType.ReadOnly)
                            {
                                if (ModernUIManager.IsWin8AndLauncherVisible())
                                    ModernUIManager.sendToast(Resources.MonitorChatEnabled);
                            }
                            this._LastChatType = (int)ChatType.Moderator;
                        }
                    }
                    break;
                case (int)ChatType.None:
                    {
                        if (Visible)
                        {
                            cboChatType.SelectedIndex = (int)ChatType.None;
                        }
                        // Unlike QuietUpdateChatType, the None case here passes the session state
                        // on, leaving ChatEnabled to apply its own rules.
                        ChatEnabled = _inSession;
                        this.chkReplyAll.Checked = true;
                        if (this._LastChatType != (int)ChatType.None)
                        {
                            if (!_initialStatusMsgBlocked && ChatMessages.Count > 0)
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            if (_initialStatusMsgBlocked)
                            {
                                if (Moderator)
                                {
                                    ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                        ">> Participant Disabled", "", true, SCode.StatusMessage));
                                }
                                else
                                {
                                    ChatMessages.Add(new MonitorChat("Chat-Status", "", "Chat-Status", "", "", "",
                                        ">> Read - Only", "", true, SCode.StatusMessage));
                                }
                                chatWindow.Invalidate();
                                this.chatWindow.addingScroll();

                            }
                            else
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            this._LastChatType = (int)ChatType.None;
                        }
                    }
                    break;
            }
            if (SupressStatusChangeEvent)
            {
                this.cboChatType.SelectedIndexChanged += this.cboChatType_SelectedIndexChanged;
            
            }
        }

        /// <summary>
        /// Text that is empty or only whitespace sends nothing. modeStart turns 0 only once a send
        /// code has been chosen, and only then is the message sent.
        /// </summary>
        private void btnSend_Click(object sender, EventArgs e)
        {
            int modeStart = -1;
            MonitorChat newChat = new MonitorChat();
            if (!(this.txtMessage.Text.Trim() == string.Empty))
            {
                newChat.ChatMessage = this.txtMessage.Text;
                newChat.Moderator = this._moderator;
                newChat.SenderID = this.gNodeID.ToString();
                newChat.SenderName = this.UserName;
                // A FullName that is exactly ", " is sent as "None, None".
                if (FullName == ", ")
                    newChat.SenderFullName = "None, None";
                else
                    newChat.SenderFullName = FullName;

                // The selected message, if there is one, goes along as a quote.
                if ((chatWindow.ChatList.Count > 0) && chatWindow.SelectedIndex > -1)
                    newChat.Quote = chatWindow.SelectedChat.ChatMessage;
                
                // Moderators choose between everyone and one participant with the reply-all box.
                // Without reply-all and without a real participant selected, an error box is shown
                // and the text stays in the box.
                if (this._moderator)
                {
                    if (this.chkReplyAll.Checked)
                    {
                        newChat.SendCode = SCode.All;
                        modeStart = 0;
                    }
                    else
                    {
                        if (this.cboParts.SelectedIndex > -1 && !((string)cboParts.SelectedItem).Equals("Select app Participant"))
                        {
                            newChat.SendCode = SCode.Participant;
                            // The combo index selects matching entries from the three parallel
                            // lists, so the combo must not hold extra items such as the
                            // placeholder in front of real names.
                            newChat.ReceiverName = allUserNames[cboParts.SelectedIndex];
                            newChat.ReceiverID = allNodeIDs[cboParts.SelectedIndex];
                            newChat.ReceiverFullName = allFullNames[cboParts.SelectedIndex];
                            modeStart = 0;
                        }
                        else
                        {
                            MessageBox.Show(this, Resources.ChooseSendToAllOrAParticipant, 
								Resources.Error);
                        }
                    }
                }
                else if (this._myChatType == (int)SCode.All)
                {
                    newChat.SendCode = SCode.All;
                    modeStart = 0;
                }
                else if (this._myChatType == (int)SCode.Moderator)
                {
                    newChat.SendCode = SCode.Moderator;
                    modeStart = 0;
                }
                // Clears the input, restores reply-all and drops the message selection before
                // adding the message locally, then raises it to listeners.
                if (modeStart == 0)
                {
                    this.txtMessage.Text = string.Empty;
                    if (this._myChatType == (int)SCode.Moderator && this.Moderator && this.chatWindow.SelectedIndex <= 0)
                        this.chkReplyAll.Checked = true;
                    else
                        this.chkReplyAll.Checked = true;
                    this.chatWindow.SelectedIndex = -1;
                    this.AddMessage(newChat);
                    this.RaiseNewChatMessage(newChat);
                }
            }
        }
        public void RaiseChatTypeChange(ChatTypeUpdate ctu)
        {
            // Checked for null so the control works with no subscriber.
            if (ChangeChatType != null)
                ChangeChatType(ctu);
        }
        public void RaiseNewChatMessage(MonitorChat message)
        {
            if (NewChatMessage != null)
                NewChatMessage(message);
        }

        /// <summary>
        /// The panel stays hidden until setWindow shows it for moderators. The placeholder is
        /// inserted as item 0 and selected, so the picker is not blank.
        /// </summary>
        private void MonitorChatWindow_Load(object sender, EventArgs e)
        {
            this.pnlOptions.Visible = false;
            this.cboParts.Items.Add("Select app Participant");
            this.cboParts.SelectedIndex = 0;
            this.setWindow();
        }
        /// <summary>
        /// While the host form is minimized this returns without setting _layoutHasChanged, so the
        /// layout waits for the next explicit call.
        /// </summary>
        public void setWindow()
        {
            if (frmMonitorChat.Instance != null && frmMonitorChat.Instance.WindowState == FormWindowState.Minimized)
                return;

            if (!_supressLayoutChanges)
            {
                if (this.myDockState == DockState.horizontal)
                {
                    // Horizontal example: the combo is at (8,2), the box starts 24 px past the
                    // combo's right edge, the picker sits 3 px after the box, and the panel is one
                    // combo high.
                    this.cboChatType.Location = new System.Drawing.Point(8, 2);
                    this.chkReplyAll.Location = new System.Drawing.Point(this.cboChatType.Right + 24, 4); 
                    this.cboParts.Location = new System.Drawing.Point(this.chkReplyAll.Right + 3, 2);
                    this.pnlOptions.Height = this.cboChatType.Height;
                }
                else
                {
                    // Vertical: the box and picker share the top row, the chat type combo goes
                    // below the picker, and the panel height covers both rows plus 4 px.
                    this.chkReplyAll.Location = new System.Drawing.Point(8, 4);
                    this.cboParts.Location = new System.Drawing.Point(chkReplyAll.Right + 8, 2);
                    this.cboChatType.Location = new System.Drawing.Point(8, this.cboParts.Height + 4);
                    this.pnlOptions.Height = this.cboChatType.Height + 4 + this.cboParts.Height;
                }
                // Turn off anchoring temporarily
                this.chatWindow.Anchor = AnchorStyles.None;
                // Anchors are turned back on only after every control has been moved, so they then
                // track the new distances on later resizes.
                this.pnlOptions.Anchor = AnchorStyles.None;
                this.txtMessage.Anchor = AnchorStyles.None;
                this.btnSend.Anchor = AnchorStyles.None;

                if (this.Moderator)
                {
                    this.pnlOptions.Visible = true;
                    // Stacked up from this.Bottom with 3 px gaps. For example, with Bottom 300, a
                    // 21 px panel and a 20 px text box, the panel top is 276, the text box top is
                    // 253 and the list height is 248.
                    this.pnlOptions.Top = this.Bottom - (this.pnlOptions.Height + 3);
                    this.txtMessage.Location = new Point(8, this.pnlOptions.Top - (this.txtMessage.Height + 3));
                    this.btnSend.Location = new Point(this.Width - this.btnSend.Width - 8, this.txtMessage.Top);
                    // The text box stretches from x=8 to 8 px left of the send button, which is
                    // right-aligned with an 8 px margin.
                    this.txtMessage.Width = this.btnSend.Left - 8 - this.txtMessage.Left;
                    this.chatWindow.Top = 0;
                    this.chatWindow.Height = this.txtMessage.Top - 5;
                    this.chatWindow.Width = this.Width - 1;

                    // Turn on anchoring now that we are done changing draw positions
                    this.chatWindow.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    this.txtMessage.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    this.btnSend.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                    this.pnlOptions.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
                    
                }
                else
                {
                    this.pnlOptions.Visible = false;
                    // Same as the moderator layout but without the options panel, so the text box
                    // sits 3 px above this.Bottom.
                    this.txtMessage.Location = new Point(8, this.Bottom - (this.txtMessage.Height + 3));
                    this.btnSend.Location = new Point(this.Width - this.btnSend.Width - 8, this.txtMessage.Top);
                    this.txtMessage.Width = this.btnSend.Left - 8 - this.txtMessage.Left;
                    this.chatWindow.Top = 0;
                    this.chatWindow.Height = this.txtMessage.Top -5 ;
                    this.chatWindow.Width = this.Width - 1;

                    // Turn on anchoring now that we are done changing draw positions
                    this.chatWindow.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    this.txtMessage.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    this.btnSend.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                    this.pnlOptions.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                }
            }
            else
            {
                // Suppressed: only note that the layout is pending, and SupressLayoutChanges
                // replays it later.
                _layoutHasChanged = true;
            }
        }

        #region Delegate Methods

        /// <summary>
        /// Combo indexes map to the ChatType values with the same number. Any other index, such as
        /// -1, keeps the old mode.
        /// </summary>
        private void cboChatType_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (this.cboChatType.SelectedIndex)
            {                
                case (int)ChatType.All:
                    this._myChatType = (int)ChatType.All;
                    break;
                case (int)ChatType.Moderator:
                    this._myChatType = (int)ChatType.Moderator;
                    break;
                case (int)ChatType.None:
                    this._myChatType = (int)ChatType.None;
                    break;
            }
            ChatTypeUpdate ctu = new ChatTypeUpdate(this._myChatType, this.chkReplyAll.Checked);
            UpdateChatType(ctu);
            // Suppression is one-shot here: the raise is skipped once and the flag is cleared.
            if (!this._supressChangeEvent)
            {
                RaiseChatTypeChange(ctu);
            }
            else
            {
                this._supressChangeEvent = false;
            }
        }

        /// <summary>
        /// The participant picker is usable only while reply-all is off. Turning reply-all off with
        /// an empty picker, or one holding just the placeholder, asks for a participant list;
        /// &amp;&amp; binds before ||, so item 0 is read only when exactly one item exists.
        /// </summary>
        private void chkReplyAll_CheckedChanged(object sender, EventArgs e)
        {
            this.cboParts.Enabled = !this.chkReplyAll.Checked;
            if (!chkReplyAll.Checked)
            {
                if (cboParts.Items.Count == 0 || cboParts.Items.Count <= 1 && cboParts.Items[0].ToString().Equals("Select app Participant"))
                {
                    RequestParticipantList();
                }
            }
        }
        #endregion

        #region Util methods

        public void InvalidateChatWindow()
        {
            this.chatWindow.Invalidate();
        }

        #endregion
        /// <summary>
        /// Only a bare Return is caught and sends. With a modifier such as Shift, keyData differs
        /// and the key falls through to base handling.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
             
            if (keyData == Keys.Return)
            {
                this.btnSend.PerformClick();
                return true;
            }
            else if (keyData == Keys.Escape)
            {
                // Escape drops the message selection, which also drops the quote for the next
                // send.
                this.chatWindow.SelectedIndex = -1;
                this.chatWindow.Invalidate();
                return true;
            }
            else
            {
                return base.ProcessCmdKey(ref msg, keyData);
            }
        }
        /// <summary>
        /// On becoming visible, mode changes skipped while hidden are applied to the combo.
        /// Suppression detaches the combo handler, so ChangeChatType is not raised.
        /// </summary>
        private void MonitorChatWindow_VisibleChanged(object sender, EventArgs e)
        {
            if (Visible)
            {
                SupressStatusChangeEvent = true;
                UpdateChatType(new ChatTypeUpdate(_myChatType, chkReplyAll.Checked));
                SupressStatusChangeEvent = false;
            } 
        }

        //Update whether we are in a session or not   
        public void InSession(bool valueIn)
        {
            // Sets only the options panel visibility; send enablement is recomputed on the next
            // ChatEnabled or mode update.
            this._inSession = valueIn;
            this.pnlOptions.Visible = valueIn && this._moderator;
        }
        #region Participant List UI related
        
        /// <summary>
        /// The flag is held true around the request, so a participant list processed inside that
        /// call does not clear the message selection through cboParts_SelectedIndexChanged.
        /// </summary>
        private void timPartList_Tick(object sender, EventArgs e)
        {
            isChangingIndices = true;
            RequestParticipantList();
            isChangingIndices = false;
        }
        /// <summary>
        /// Rebuilds the picker, which also drops the placeholder, and the three parallel lists. The
        /// loop runs over inUserIDs, so inNodeIDs and inFullNames must be at least as long.
        /// </summary>
        public void ProcessParticipantList(List<string> inUserIDs, List<string> inNodeIDs, List<string> inFullNames)
        {
            string indexSaver = string.Empty;
            if (cboParts.SelectedIndex > -1)
            {
                indexSaver = this.cboParts.SelectedItem.ToString();
            }

            cboParts.Items.Clear();
            this.allUserNames.Clear();
            this.allNodeIDs.Clear();
            this.allFullNames.Clear();

            for (int i = 0; i < inUserIDs.Count; i++)
            {
                this.allUserNames.Add(inUserIDs[i]);
                this.allNodeIDs.Add(inNodeIDs[i]);
                this.allFullNames.Add(inFullNames[i]);
            }

            // The picker shows full names or user names in the same order as the stored lists, so
            // indexes stay aligned either way.
            if (useFullName)
            {
                cboParts.Items.AddRange(inFullNames.ToArray());
            }
            else
            {
                cboParts.Items.AddRange(inUserIDs.ToArray());
            }
            
            // A pending recipient takes priority and is found by user name. Otherwise the previous
            // selection is restored by its text; for example, if "bob" was selected and the new
            // list is [amy, bob], index 1 is selected.
            if (UserIDinWaiting != string.Empty && allUserNames.Contains(UserIDinWaiting))
            {
                cboParts.SelectedIndex = allUserNames.IndexOf(UserIDinWaiting);
                if (_myChatType != (int)ChatType.Moderator)
                {
                    chkReplyAll.Checked = false;
                    txtMessage.Focus();
                }
            }
            else if (cboParts.Items.Contains(indexSaver))
            {
                cboParts.SelectedItem = indexSaver;
            }
            // Cleared in every case, so a recipient who is not in the list is simply dropped.
            UserIDinWaiting = string.Empty;
        }
        /// <summary>
        /// Clears the message selection, stores the user for ProcessParticipantList, asks for the
        /// list, and then turns reply-all off.
        /// </summary>
        public void SetRecipient(string userID)
        {
            this.chatWindow.SelectedIndex = -1;
            UserIDinWaiting = userID;
            RequestParticipantList();
            if (chkReplyAll.Checked)
            {
                chkReplyAll.Checked = false;
            }
        }
        /// <summary>
        /// Removes the placeholder when the list opens, so it can never be chosen.
        /// </summary>
        private void cboParts_DropDown(object sender, EventArgs e)
        {
            if (cboParts.Items.Contains("Select app Participant"))
            {
                cboParts.Items.Remove("Select app Participant");
            }
        }
        #endregion
        /// <summary>
        /// Selecting a message sets the reply mode: All and None modes turn reply-all on, and
        /// Moderator mode turns it off. The picker is then pointed at the other party.
        /// </summary>
        private void chatWindow_SelectedIndexChanged(object sender, EventArgs e)
        {
            string changingTo = string.Empty;
            // An index of -1 means no selection.
            if (this.chatWindow.SelectedIndex > -1)
            {
                
                switch (MyChatType)
                {
                    case (int)ChatType.All:
                    case (int)ChatType.None:
                        {
                            if (!chkReplyAll.Checked)
                                chkReplyAll.Checked = true;
                        }
                        break;
                    case (int)ChatType.Moderator:
                        {
                            if (chkReplyAll.Checked)
                                chkReplyAll.Checked = false;
                        }
                        break;
                    default:
                        break;
                }
                // A reply to your own message targets its receiver, and a reply to anyone else's
                // targets its sender. Matching is by user name, or by full name when the combo
                // holds full names.
                if (this.chatWindow.SelectedChat.SenderName.Equals(this.UserName))
                {
                    // Own messages with an empty receiver name leave changingTo empty. For
                    // example, user "amy" selecting her message to "bob" targets "bob", and
                    // selecting a message from "carl" targets "carl".
                    if (!this.chatWindow.SelectedChat.ReceiverName.Equals(""))
                    {
                        changingTo = useFullName ? this.chatWindow.SelectedChat.ReceiverFullName : this.chatWindow.SelectedChat.ReceiverName;
                    }
                }
                else
                {
                    changingTo = useFullName ? this.chatWindow.SelectedChat.SenderFullName : this.chatWindow.SelectedChat.SenderName;
                }
            }
            else
            {
                if(!chkReplyAll.Checked) 
                    chkReplyAll.Checked = true;
            }
            // Guards the picker change below so its handler does not clear the very message
            // selection that caused it.
            this.isChangingIndices = true;
            if (this.cboParts.Items.Contains(changingTo))
            {
                if (this.cboParts.Items.Count < 1)
                {
                    this.RequestParticipantList();
                }
                this.cboParts.SelectedItem = changingTo;
                
            }
            else
            {
                // A target name that is not in the picker clears the picker selection.
                this.cboParts.SelectedIndex = -1;
            }
            this.isChangingIndices = false;
        }

        /// <summary>
        /// Resize refreshes scrolling, stretches the panel to the width minus 10, and scales the
        /// picker from its first-seen width. For example, a base of 120 at 144 DPI gives 180.
        /// </summary>
        private void NordeDorChatWindow2_SizeChanged(object sender, EventArgs e)
        {
            if (!_supressLayoutChanges)
            {
                this.chatWindow.resizingScroll();
                pnlOptions.Size = new System.Drawing.Size(this.Width - 10, pnlOptions.Height);
                if (_cboPartsBaseWidth == 0)
                    _cboPartsBaseWidth = cboParts.Width;
                cboParts.Width = (int)(_cboPartsBaseWidth * ScaleFactor);
            }
            else
            {
                _layoutHasChanged = true;
            } 
            // The repaint happens whether or not layout is suppressed.
            this.Invalidate();
        }
        #region Util methods
        /// <summary>
        /// Copies the text box selection when it has focus. When the list has focus, it copies the
        /// selected message as "Sender (Receiver):quote", a newline, a tab, then the message, for
        /// example "amy (bob):hi" then a new line with a tab and "ok". The receiver is added only
        /// for participant messages.
        /// </summary>
        public void Copy()
        {
            try
            {
                if (this.txtMessage.Focused)
                {
                    if (this.txtMessage.SelectionLength > 0)
                        this.txtMessage.Copy();
                }
                else if (this.chatWindow.Focused)
                {
                    if (this.chatWindow.ChatList.Count > 0 && this.chatWindow.SelectedIndex > -1)
                    {
                        MonitorChat chatSelected = this.chatWindow.SelectedChat;
                        string copyMessage;
                        if (this.useFullName)
                        {
                            copyMessage = chatSelected.SenderFullName;
                            if (chatSelected.SendCode == NordeDor.ElviLio.Commands.SCode.Participant)
                            {
                                copyMessage += " (" + chatSelected.ReceiverFullName + ")";
                            }
                        }
                        else
                        {
                            copyMessage = chatSelected.SenderName;
                            if (chatSelected.SendCode == NordeDor.ElviLio.Commands.SCode.Participant)
                            {
                                copyMessage += " (" + chatSelected.ReceiverName + ")";
                            }
                        }
                        copyMessage += ":";
                        if (chatSelected.Quote != "")
                        {
                            copyMessage += chatSelected.Quote + System.Environment.NewLine + "\t";
                        }
                        copyMessage += chatSelected.ChatMessage;
                        // Passing true keeps the clipboard data after the application exits.
                        // Clipboard failures land in the catch and are logged.
                        Clipboard.SetDataObject(copyMessage, true);
                    }
                }
            }
            catch(Exception e)
            {
                Log.WriteException(e);
            }
        }
        public void Cut()
        {
            // Cut works only on the text box and only when text is selected.
            if (this.txtMessage.SelectionLength > 0)
                this.txtMessage.Cut();
        }
        public void Paste()
        {
            // Pasting into a disabled box is skipped.
            if (this.txtMessage.Enabled)
                this.txtMessage.Paste();
        }
        #endregion
        public void DockChange(int side)
        {
            // Bottom, Right and Left use the one-row layout; Top and Middle use the stacked one.
            // Other values leave the layout as it is, but scrolling is still reset.
            switch (side)
            {
                case (int)Side.Bottom:
                case (int)Side.Right:
                case (int)Side.Left:
                    {
                        this.myDockState = DockState.horizontal;
                        this.setWindow();
                    } break;
                case (int)Side.Top:
                case (int)Side.Middle:
                    {
                        this.myDockState = DockState.vertical;
                        this.setWindow();
                    } break;
            }
            chatWindow.setScroll();
        }

        private void cboParts_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Selection changes made by code are ignored. A user choice removes the placeholder
            // and clears the message selection, so the next send carries no quote.
            if (isChangingIndices)
            {
                return;
            }
            if (cboParts.Items.Contains("Select app Participant"))
            {
                cboParts.Items.Remove("Select app Participant");
            }
            chatWindow.SelectedIndex = -1;
            chatWindow.Invalidate();

        }
        ///Forces the chat type to update
        public void ForceUpdate()
        {
            // Re-runs the full update with the current mode and reply-all set to false, re-syncing
            // controls and enablement. If the mode equals _LastChatType, no status line is added.
            UpdateChatType(new ChatTypeUpdate(this._myChatType, false));
            this.chatWindow.Invalidate();
        }

        public void UserNamePreferenceChangedHandler(bool useName)
        {
            // Refills the picker from the stored lists only when the preference flips. The
            // selection and the placeholder are gone afterwards, and indexes stay aligned because
            // both lists share one order.
            if (useFullName != useName)
            {
                cboParts.Items.Clear();
                if (useName)
                {
                    cboParts.Items.AddRange(allFullNames.ToArray());
                }
                else
                {
                    cboParts.Items.AddRange(allUserNames.ToArray());
                }
            }
            useFullName = useName;
            chatWindow.Invalidate();
        }

        public void ScrollToBottom()
        {
            // Moves the list's vertical scroll to its maximum.
            this.chatWindow.VerticalScroll.Value = this.chatWindow.VerticalScroll.Maximum;
        }

  
        #endregion
    }
}

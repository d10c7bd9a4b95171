/*
 * Hosts a chat pane: a message list, an input box, a send button and a moderator options panel,
 * all driven by one chat mode held in _myChatType and mirrored by the mode combo. The mode changes
 * either from the combo, whose handler calls UpdateChatType and raises ChangeChatType, or from the
 * host through UpdateChatType and QuietUpdateChatType. Both paths append a status line only when
 * the mode differs from _LastChatType. Sending builds a Chat from the input, picks a send code
 * from the role, the reply-all box and the chosen participant, shows the chat locally and raises
 * NewChatMessage. Participant data enters through ProcessParticipantList, requested by a
 * one-minute timer and on demand. setWindow lays the controls out from the dock state and the
 * role, and SupressLayoutChanges can defer that layout and replay it later.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Properties;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Chat control that is used in two roles: a participant, who can send only in All or Mods
    /// mode, and a moderator, who sees the options panel and can send to everyone or to a single
    /// participant.
    /// </summary>
    public class NordeDorChatWindow2 : UserControl
    {
        /// <summary>
        /// Layout choice for setWindow. Horizontal puts the mode combo, the reply-all box and the
        /// participant combo on one row; vertical stacks them on two rows.
        /// </summary>
        private enum DockState
        {
            vertical,
            horizontal
        }

        private Button btnSend;
        protected NordeDorResizableChatListBox chatWindow;
        private Panel pnlOptions;
        private ComboBox cboChatType;
        private CheckBox chkReplyAll;
        private TextBox txtMessage;
        /// <summary>
        /// Role flag. Set through the Moderator property so that the layout is redone as well.
        /// </summary>
        private bool _moderator = false;
        public string UserName = string.Empty;
        public string FullName = string.Empty;
        /// <summary>
        /// Current chat mode as an SCode value. It is mapped to and from mode-combo indices 0 to 3
        /// in cboChatType_SelectedIndexChanged.
        /// </summary>
        private int _myChatType = (int)SCode.None;
        public Guid gNodeID = Guid.Empty;
        /// <summary>
        /// Mode for which the last status line was written. A status line is added only when the
        /// new mode differs from this value, so repeated updates to the same mode add nothing.
        /// </summary>
        private int _LastChatType;
        /// <summary>
        /// Enable flag from the host. The ChatEnabled getter reports btnSend.Enabled instead, which
        /// also depends on the role, the session and the selected mode.
        /// </summary>
        private bool _chatEnabled;
        private bool _bActive = true;
        private DockState myDockState = DockState.horizontal;
        /// <summary>
        /// Becomes true at the first change into None or Coordinators. If the message list is empty
        /// at that point, the status line is skipped once; every later change writes its status
        /// line.
        /// </summary>
        private bool _inSession;
        private bool _initialStatusMsgBlocked;
        /// <summary>
        /// One-shot flag. The first cboChatType_SelectedIndexChanged call that sees it set skips
        /// raising ChangeChatType and clears it. UpdateChatType also reads it to detach the combo
        /// handler while it sets the combo.
        /// </summary>
        private bool _supressChangeEvent = false;
        /// <summary>
        /// While true, setWindow and the SizeChanged handler only record in _layoutHasChanged that
        /// a layout is owed. Clearing it through SupressLayoutChanges replays the layout once.
        /// </summary>
        private bool _supressLayoutChanges = false;
        private bool _layoutHasChanged = false;
        /// <summary>
        /// allNodeIDs, allUserNames and allFullNames are parallel lists filled in the same order as
        /// cboParts items. btnSend_Click reads the receiver from all three at
        /// cboParts.SelectedIndex.
        /// </summary>
        private List<string> allNodeIDs = new List<string>();
        private List<string> allUserNames = new List<string>();
        private List<string> allFullNames = new List<string>();
        public bool useFullName = false;
        private bool _realChats = false;
        private Timer timPartList;
        private ComboBox cboParts;
        /// <summary>
        /// While true, cboParts_SelectedIndexChanged returns at once, so selections changed by code
        /// do not clear the chat selection. It starts true and stays so until a timer tick or a
        /// chat-list selection resets it.
        /// </summary>
        private bool isChangingIndices = true;
        /// <summary>
        /// User name waiting to be selected in cboParts once the next participant list arrives. Set
        /// by SetRecipient and always cleared by ProcessParticipantList.
        /// </summary>
        private string UserIDinWaiting = string.Empty;
        /// <summary>
        /// Cached horizontal DPI. Zero means the value has not been measured yet.
        /// </summary>
        private float m_CurrentDPI = 0;
        private Button btnSave;
        private bool _isMonitorChat = false;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// The list box is created after InitializeComponent because the designer does not build
        /// it. It is sized to fill the width down to 5 px above the input box, and it is anchored
        /// on all sides so that it follows the control's size.
        /// </summary>
        public NordeDorChatWindow2()
        {
            this.InitializeComponent();
            this.chatWindow = new NordeDorResizableChatListBox();
            this.chatWindow.Parent = this;
            this.chatWindow.Size = new System.Drawing.Size(this.ClientSize.Width, txtMessage.Top - 5);
            this.chatWindow.Margin = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.chatWindow.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;
            this.chatWindow.SelectedIndexChanged += new EventHandler(this.chatWindow_SelectedIndexChanged);
            this.chatWindow.MinimumSize = new Size(0, 0);

            this.Controls.Add(chatWindow);

            // The save button stays hidden unless the two-argument constructor finds a moderator
            // in a monitor chat.
            this.btnSave.Visible = false;
            this.VisibleChanged += new EventHandler(NordeDorChatWindow2_VisibleChanged);
            this._LastChatType = (int)SCode.None;
        }

        /// <summary>
        /// Monitor chats start in Coordinators mode for both the current and the last mode, so the
        /// first update to Coordinators writes no status line. Setting Moderator also lays the
        /// window out again.
        /// </summary>
        public NordeDorChatWindow2(bool isMonitor, bool isModerator)
            : this()
        {
            if (isMonitor)
            {
                this._myChatType = (int)SCode.Coordinators;
                this._LastChatType = (int)SCode.Coordinators;
            }
            this._isMonitorChat = isMonitor;
            this.Moderator = isModerator;
            this.btnSave.Visible = isModerator && isMonitor;
            this.chatWindow.InitializeModeratorCopyAll();
        }

        /// <summary>
        /// The participant timer is created on components, so disposing components also disposes
        /// the timer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout. The participant timer starts enabled with a 60000 ms (one-minute)
        /// interval, but the VisibleChanged handler later starts or stops it depending on
        /// visibility and session.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorChatWindow2));
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.cboParts = new System.Windows.Forms.ComboBox();
            this.cboChatType = new System.Windows.Forms.ComboBox();
            this.chkReplyAll = new System.Windows.Forms.CheckBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.timPartList = new System.Windows.Forms.Timer(this.components);
            this.pnlOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtMessage
            // 
            this.txtMessage.AcceptsReturn = true;
            resources.ApplyResources(this.txtMessage, "txtMessage");
            this.txtMessage.Name = "txtMessage";
            // 
            // btnSend
            // 
            resources.ApplyResources(this.btnSend, "btnSend");
            this.btnSend.Name = "btnSend";
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // pnlOptions
            // 
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Controls.Add(this.cboParts);
            this.pnlOptions.Controls.Add(this.cboChatType);
            this.pnlOptions.Controls.Add(this.chkReplyAll);
            this.pnlOptions.Name = "pnlOptions";
            // 
            // cboParts
            // 
            resources.ApplyResources(this.cboParts, "cboParts");
            this.cboParts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboParts.Name = "cboParts";
            this.cboParts.DropDown += new System.EventHandler(this.cboParts_DropDown);
            this.cboParts.SelectedIndexChanged += new System.EventHandler(this.cboParts_SelectedIndexChanged);
            // 
            // cboChatType
            // 
            resources.ApplyResources(this.cboChatType, "cboChatType");
            this.cboChatType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboChatType.Items.AddRange(new object[] {
            resources.GetString("cboChatType.Items"),
            resources.GetString("cboChatType.Items1"),
            resources.GetString("cboChatType.Items2")});
            this.cboChatType.Name = "cboChatType";
            this.cboChatType.SelectedIndexChanged += new System.EventHandler(this.cboChatType_SelectedIndexChanged);
            // 
            // chkReplyAll
            // 
            resources.ApplyResources(this.chkReplyAll, "chkReplyAll");
            this.chkReplyAll.BackColor = System.Drawing.Color.Transparent;
            this.chkReplyAll.Checked = true;
            this.chkReplyAll.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkReplyAll.Name = "chkReplyAll";
            this.chkReplyAll.UseVisualStyleBackColor = false;
            this.chkReplyAll.CheckedChanged += new System.EventHandler(this.chkReplyAll_CheckedChanged);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // timPartList
            // 
            this.timPartList.Enabled = true;
            this.timPartList.Interval = 60000;
            this.timPartList.Tick += new System.EventHandler(this.timPartList_Tick);
            // 
            // NordeDorChatWindow2
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.txtMessage);
            this.Controls.Add(this.pnlOptions);
            this.DoubleBuffered = true;
            this.Name = "NordeDorChatWindow2";
            this.Load += new System.EventHandler(this.NordeDorChatWindow2_Load);
            this.SizeChanged += new System.EventHandler(this.NordeDorChatWindow2_SizeChanged);
            this.pnlOptions.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// Raised after a message is sent, with the same Chat that was already added to the local
        /// list.
        /// </summary>
        public delegate void NewChatMessageDelegate(Chat message);

        public event NewChatMessageDelegate NewChatMessage;

        /// <summary>
        /// Raised when the mode combo changes the chat mode, unless a one-shot suppression is
        /// pending.
        /// </summary>
        public delegate void ChatTypeDelegate(ChatTypeUpdate ctu);

        public event ChatTypeDelegate ChangeChatType;

        /// <summary>
        /// Asks the host for a fresh participant list; the participant data enters through
        /// ProcessParticipantList.
        /// </summary>
        public delegate void RequestPartListDelegate();

        public event RequestPartListDelegate RequestParticipantList;

        public delegate void MonitorChatsSavedDelegate();

        public event MonitorChatsSavedDelegate MonitorChatsSaved;

        public bool TextInputHasFocus
        {
            get { return this.txtMessage.Focused; }
        }

        public bool SupressStatusChangeEvent
        {
            get { return _supressChangeEvent; }
            set { _supressChangeEvent = value; }
        }

        /// <summary>
        /// Releasing the suppression replays the skipped layout only if a change was recorded. It
        /// resizes the options panel, leaving room for the save button in monitor chats, then
        /// redoes setWindow, the participant combo and both scroll updates.
        /// </summary>
        public bool SupressLayoutChanges
        {
            get { return _supressLayoutChanges; }
            set
            {
                _supressLayoutChanges = value;
                if (!_supressLayoutChanges && _layoutHasChanged)
                {
                    this.pnlOptions.Size = new System.Drawing.Size(this.Width - 10 - (IsMonitorChat ? this.btnSave.Width : 0), pnlOptions.Height);
                    this.setWindow();
                    this.ResizeCboParts();
                    this.chatWindow.setScroll();
                    this.chatWindow.resizingScroll();
                    _layoutHasChanged = false;
                }
            }
        }
        /// <summary>
        /// Exposes the list box's message list directly. Code that adds to it here must call
        /// Invalidate and addingScroll itself, as the status-line code does.
        /// </summary>
        public List<Chat> ChatMessages { get { return chatWindow.ChatList.Messages; } set { chatWindow.ChatList.Messages = value; } }

        /// <summary>
        /// Participants can type only when the host enables chat, a mode other than None is
        /// selected and the window is active. Moderators can type whenever in session. When chat is
        /// disabled for a moderator, the last mode item is selected, and that selection runs the
        /// combo handler if it is attached.
        /// </summary>
        public bool ChatEnabled
        {
            get
            {
                return this.btnSend.Enabled;
            }
            set
            {
                _chatEnabled = value;
                if (!Moderator)
                {
                    // The mode combo's index is compared with the SCode value for None, so combo
                    // order and SCode values must line up.
                    btnSend.Enabled = this._chatEnabled && this.cboChatType.SelectedIndex != (int)SCode.None && IsActive;
                    this.txtMessage.Enabled = this._chatEnabled && this.cboChatType.SelectedIndex != (int)SCode.None && IsActive;
                }
                else
                {
                    this.btnSend.Enabled = Moderator && _inSession;
                    this.txtMessage.Enabled = Moderator && _inSession;
                    if (!_chatEnabled && this.cboChatType.Items.Count > 0)
                    {
                        cboChatType.SelectedIndex = cboChatType.Items.Count - 1;
                    }
                }
            }
        }

        public bool Moderator
        {
            get { return _moderator; }
            set
            {
                _moderator = value; this.setWindow();
            }
        }
        public int MyChatType { get { return _myChatType; } }

        public bool IsActive
        {
            get { return _bActive; }
            set
            {
                _bActive = value;
                // Same enable rule as ChatEnabled, reapplied because activity is one of its
                // inputs. Invalidate redraws the list so it can reflect the new state.
                this.btnSend.Enabled = Moderator ? _inSession : this._chatEnabled && this.cboChatType.SelectedIndex != (int)SCode.None && IsActive;
                this.txtMessage.Enabled = Moderator ? _inSession : this._chatEnabled && this.cboChatType.SelectedIndex != (int)SCode.None && IsActive;
                this.chatWindow.Invalidate();
            }
        }

        /// <summary>
        /// Measured once through a Graphics object made for this control. The object is disposed
        /// right away, and the result is cached in m_CurrentDPI.
        /// </summary>
        public float CurrentDPIX
        {
            get
            {
                if (m_CurrentDPI == 0)
                {
                    System.Drawing.Graphics g = this.CreateGraphics();
                    m_CurrentDPI = g.DpiX;
                    g.Dispose();
                }

                return m_CurrentDPI;
            }
        }

        public float ScaleFactor
        {
            get
            {
                // Ratio to the 96 DPI baseline, e.g. 144 DPI gives 1.5, which makes the
                // participant combo 180 px wide in ResizeCboParts.
                return CurrentDPIX / 96f;
            }
        }

        public Guid NodeID { get { return gNodeID; } }

        public bool RealChats { get { return this._realChats; } }

        /// <summary>
        /// Returns true only for a participant leaving Coordinators or None for another mode while
        /// the current mode is not Coordinators. Example: last None, new All, current Mods gives
        /// true; any moderator gets false.
        /// </summary>
        public bool NotificationStateChangeHelper(int newChatType)
        {
            if (!Moderator)
            {
                if (_LastChatType == (int)SCode.Coordinators || _LastChatType == (int)SCode.None)
                {
                    if (newChatType != (int)SCode.None && _myChatType != (int)SCode.Coordinators)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Appends a chat, marks that real chats exist, then repaints and scrolls for the new row.
        /// </summary>
        public void AddMessage(Chat messageIn)
        {
            chatWindow.ChatList.Add(messageIn);
            this._realChats = true;
            chatWindow.Invalidate();
            chatWindow.addingScroll();
        }

        /// <summary>
        /// Updates the mode and the status log without touching the mode combo, the reply-all box
        /// or ChangeChatType. Modes other than All, Mods and None only store the value.
        /// </summary>
        public void QuietUpdateChatType(ChatTypeUpdate myUpdate)
        {
            this._myChatType = myUpdate.ChatType;
            switch (_myChatType)
            {
                case (int)SCode.All:
                    this.ChatEnabled = this._inSession;
                    if (_LastChatType != (int)SCode.All)
                    {
                        this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantToAll), string.Empty, true, SCode.Coordinators));
                        this.chatWindow.Invalidate();
                        chatWindow.addingScroll();
                        _LastChatType = (int)SCode.All;
                    }
                    break;
                case (int)SCode.Mods:
                    this.ChatEnabled = _inSession;
                    if (_LastChatType != (int)SCode.Mods)
                    {
                        this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantToModerator), string.Empty, true, SCode.Coordinators));
                        this.chatWindow.Invalidate();
                        chatWindow.addingScroll();
                        _LastChatType = (int)SCode.Mods;
                    }
                    break;
                case (int)SCode.None:
                    // Sets the enable flag directly instead of through ChatEnabled, so the
                    // moderator branch of that setter does not move the combo.
                    this._chatEnabled = false;
                    this.btnSend.Enabled = Moderator && _inSession;
                    this.txtMessage.Enabled = Moderator && _inSession;
                    if (_LastChatType != (int)SCode.None)
                    {
                        // A non-empty list counts as past the initial state, so the status line is
                        // written. With an empty list the first change into None only arms the
                        // flag.
                        if (!_initialStatusMsgBlocked && this.ChatMessages.Count > 0)
                        {
                            _initialStatusMsgBlocked = true;
                        }
                        if (_initialStatusMsgBlocked)
                        {
                            if (Moderator)
                            {
                                this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantDisabled), string.Empty, false, SCode.Coordinators));
                            }
                            else
                            {
                                this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatReadOnly), string.Empty, false, SCode.Coordinators));
                            }

                            this.chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                        }
                        else
                        {
                            _initialStatusMsgBlocked = true;
                        }
                        _LastChatType = (int)SCode.None;
                    }
                    break;
            }
        }

        /// <summary>
        /// Applies a mode to the combo, the reply-all box, the enable state and the status log.
        /// Only ChatType is read from the update.
        /// </summary>
        public void UpdateChatType(ChatTypeUpdate myUpdate)
        {
            // With suppression on, the combo handler is detached so setting SelectedIndex here
            // does not re-enter this method or raise ChangeChatType. It is attached again at the
            // end.
            if (SupressStatusChangeEvent)
            {
                cboChatType.SelectedIndexChanged -= this.cboChatType_SelectedIndexChanged;
            }
            this._myChatType = myUpdate.ChatType;
            // Participant choice is possible only when not replying to all.
            cboParts.Enabled = !chkReplyAll.Checked;
            switch (_myChatType)
            {
                case (int)SCode.All:
                    // The combo is moved only while visible; the VisibleChanged handler reapplies
                    // the mode when the control is shown.
                    if (this.Visible)
                        this.cboChatType.SelectedIndex = (int)SCode.All;
                    this.ChatEnabled = _inSession;
                    this.chkReplyAll.Checked = true;
                    if (_LastChatType != (int)SCode.All)
                    {
                        this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantToAllEnabled), string.Empty, true, SCode.Coordinators));
                        this.chatWindow.Invalidate();
                        chatWindow.addingScroll();
                        _LastChatType = (int)SCode.All;
                    }
                    break;
                case (int)SCode.Mods:
                    if (this.Visible)
                        this.cboChatType.SelectedIndex = (int)SCode.Mods;
                    this.ChatEnabled = _inSession;
                    // Keep a targeted reply only when a participant, not the placeholder, is
                    // selected.
                    if (cboParts.SelectedIndex > -1 && !((string)cboParts.SelectedItem).Equals(Resources.SelectAParticipant))
                    {
                        chkReplyAll.Checked = false;

                    }
                    else
                    {
                        chkReplyAll.Checked = true;
                    }
                    if (_LastChatType != (int)SCode.Mods)
                    {
                        this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantToModerator), string.Empty, true, SCode.Coordinators));
                        this.chatWindow.Invalidate();
                        chatWindow.addingScroll();
                        _LastChatType = (int)SCode.Mods;
                    }
                    break;
                case (int)SCode.None:
                    if (this.Visible)
                        this.cboChatType.SelectedIndex = (int)SCode.None;
                    this.ChatEnabled = _inSession;
                    this.chkReplyAll.Checked = true;
                    if (_LastChatType != (int)SCode.None)
                    {
                        if (!_initialStatusMsgBlocked && this.ChatMessages.Count > 0)
                        {
                            _initialStatusMsgBlocked = true;
                        }
                        if (_initialStatusMsgBlocked)
                        {
                            if (Moderator)
                            {
                                this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatParticipantDisabled), string.Empty, true, SCode.Coordinators));
                            }
                            else
                            {
                                this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatReadOnly), string.Empty, true, SCode.Coordinators));
                            }
                            this.chatWindow.Invalidate();
                            this.chatWindow.addingScroll();
                        }
                        else
                        {
                            _initialStatusMsgBlocked = true;
                        }
                        _LastChatType = (int)SCode.None;
                    }
                    break;
                case (int)SCode.Coordinators:
                    // Coordinators mode exists in the combo only after Load adds a fourth item,
                    // which it does in monitor chats. Otherwise this case does nothing.
                    if (this.cboChatType.Items.Count == 4)
                    {
                        if (this.Visible)
                            this.cboChatType.SelectedIndex = (int)SCode.Coordinators;
                        this.ChatEnabled = _inSession;
                        this.chkReplyAll.Checked = true;
                        if (_LastChatType != (int)SCode.Coordinators)
                        {
                            if (!_initialStatusMsgBlocked && this.ChatMessages.Count > 0)
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            if (_initialStatusMsgBlocked)
                            {
                                // In Coordinators mode only a moderator's monitor chat gets a
                                // status line. The mode is still recorded as last, so later
                                // changes are measured against it.
                                if (this.IsMonitorChat && Moderator)
                                {
                                    this.ChatMessages.Add(new Chat(Resources.ChatStatus, string.Empty, Resources.ChatStatus, string.Empty, string.Empty, string.Empty, string.Format(Resources.ChatBase, Resources.ChatOff), string.Empty, true, SCode.Coordinators));

                                    this.chatWindow.Invalidate();
                                    this.chatWindow.addingScroll();
                                }
                            }
                            else
                            {
                                _initialStatusMsgBlocked = true;
                            }
                            _LastChatType = (int)SCode.Coordinators;
                        }
                    }
                    break;
            }
            if (SupressStatusChangeEvent)
            {
                cboChatType.SelectedIndexChanged += this.cboChatType_SelectedIndexChanged;
            }
        }

        /// <summary>
        /// Whitespace-only input sends nothing. iGood stays -1 until a send code has been chosen,
        /// and only then is the message shown and raised.
        /// </summary>
        private void btnSend_Click(object sender, EventArgs e)
        {
            int iGood = -1;
            Chat myMessage = new Chat();
            if (txtMessage.Text.Trim() != string.Empty)
            {
                myMessage.ChatMessage = txtMessage.Text;
                myMessage.Moderator = _moderator;
                myMessage.SenderID = this.gNodeID.ToString();
                myMessage.SenderName = this.UserName;
                // The exact value ", " is replaced by a fixed sender full name; any other value is
                // passed through.
                if (FullName == ", ")
                {
                    myMessage.SenderFullName = "None, None";
                }
                else
                {
                    myMessage.SenderFullName = FullName;
                }
                // A selected chat line is attached as the quote of the new message.
                if (chatWindow.ChatList.Count > 0 && chatWindow.SelectedIndex > -1)
                {
                    myMessage.Quote = chatWindow.SelectedChat.ChatMessage;
                }

                if (_moderator)
                {
                    if (this.chkReplyAll.Checked == true)
                    {
                        myMessage.SendCode = SCode.All;
                        iGood = 0;
                    }
                    else
                    {
                        // The placeholder item cannot be a receiver. A real item's index reads all
                        // three parallel lists, which ProcessParticipantList filled in combo
                        // order.
                        if ((cboParts.SelectedIndex > -1) &&
                            (!((string)cboParts.SelectedItem).Equals(Resources.SelectAParticipant)))
                        {
                            myMessage.SendCode = SCode.Target;
                            myMessage.ReceiverName = allUserNames[cboParts.SelectedIndex];
                            myMessage.ReceiverID = allNodeIDs[cboParts.SelectedIndex];
                            myMessage.ReceiverFullName = allFullNames[cboParts.SelectedIndex];
                            iGood = 0;
                        }
                        else
                        {
                            // The input is kept when no participant is chosen, so the moderator
                            // can pick one and send again.
                            MessageBox.Show(this, Resources.ChatChooseParticipantSendAll, Resources.Error);
                        }
                    }
                }
                else
                {
                    // Participants send only in All or Mods mode; in any other mode nothing is
                    // sent.
                    if (this._myChatType == (int)SCode.All)
                    {
                        myMessage.SendCode = SCode.All;
                        iGood = 0;
                    }
                    else if (this._myChatType == (int)SCode.Mods)
                    {
                        myMessage.SendCode = SCode.Mods;
                        iGood = 0;
                    }
                }

                if (iGood == 0)
                {
                    // After a send, the input is cleared, replying to everyone is restored and the
                    // quoted selection is dropped, so the next message starts untargeted.
                    this.txtMessage.Text = string.Empty;
                    if (this._myChatType == (int)SCode.Mods && this.Moderator && chatWindow.SelectedIndex <= 0)
                    {
                        this.chkReplyAll.Checked = true;
                    }
                    else
                    {
                        this.chkReplyAll.Checked = true;
                    }
                    this.chatWindow.SelectedIndex = -1;
                    // In a monitor chat, sending from index 3 moves the combo to index 2, which
                    // the combo handler maps to None.
                    if (IsMonitorChat && cboChatType.SelectedIndex == 3 /*Monitoring type*/)
                    {
                        cboChatType.SelectedIndex = 2;
                    }
                    // The message is shown locally before the host is told.
                    AddMessage(myMessage);
                    this.RaiseNewChatMessage(myMessage);
                }
            }
        }

        /// <summary>
        /// Fires ChangeChatType only if there is a subscriber.
        /// </summary>
        public void RaiseChatTypeChange(ChatTypeUpdate ctu)
        {
            if (this.ChangeChatType != null)
            {
                this.ChangeChatType(ctu);
            }
        }

        /// <summary>
        /// Marks that real chats exist even when no one subscribes.
        /// </summary>
        public void RaiseNewChatMessage(Chat message)
        {
            this._realChats = true;
            if (this.NewChatMessage != null)
            {
                this.NewChatMessage(message);
            }
        }

        public void RaiseMonitorChatsSaved()
        {
            if (this.MonitorChatsSaved != null)
            {
                this.MonitorChatsSaved();
            }
        }

        /// <summary>
        /// The options panel starts hidden, and setWindow shows it for moderators. The placeholder
        /// is the participant combo's first item. Picking the initial mode runs the combo handler,
        /// which calls UpdateChatType and raises ChangeChatType.
        /// </summary>
        private void NordeDorChatWindow2_Load(object sender, EventArgs e)
        {
            this.pnlOptions.Visible = false;
            this.cboParts.Items.Add(Resources.SelectAParticipant);
            this.cboParts.SelectedIndex = 0;
            this.setWindow();
            // Monitor chats get a fourth mode item and start on it (index 3, Coordinators); other
            // chats start on index 2, which maps to None.
            if (IsMonitorChat)
            {
                this.cboChatType.Items.Add(Resources.ChatOff);
                this.cboChatType.SelectedItem = Resources.ChatOff;
            }
            else
            {
                this.cboChatType.SelectedIndex = 2; //Disabled
            }
        }

        /// <summary>
        /// Places every child for the current dock state and role. When layout is suppressed it
        /// only records that a layout is owed.
        /// </summary>
        public void setWindow()
        {
            if (!_supressLayoutChanges)
            {
                if (myDockState == DockState.horizontal)
                {
                    cboChatType.Location = new Point(8, 2);
                    cboChatType.Width = 160;
                    // Horizontal row: the mode combo at x 8, 160 px wide, the reply-all box 24 px
                    // after it and the participant combo 3 px after that. The panel is one combo
                    // high.
                    chkReplyAll.Location = new Point(cboChatType.Right + 24, 4);
                    cboParts.Location = new Point(chkReplyAll.Right + 3, 2);
                    pnlOptions.Height = cboChatType.Height;
                }
                else
                {
                    // Vertical: the reply-all box and participant combo share the top row, and the
                    // mode combo sits below, stretched to the participant combo's right edge. The
                    // participant combo's offset depends on whether the scale is exactly 1.
                    chkReplyAll.Location = new Point(8, 4);
                    if (ScaleFactor == 1)
                    {
                        cboParts.Location = new Point(chkReplyAll.Right - 20, 2);
                    }
                    else
                    {
                        cboParts.Location = new Point(chkReplyAll.Right + 8, 2);
                    }

                    cboChatType.Location = new Point(8, cboParts.Height + 4);
                    pnlOptions.Height = cboChatType.Height + 4 + cboParts.Height;
                    cboChatType.Width = cboParts.Right - cboChatType.Location.X;
                    if (IsMonitorChat)
                    {
                        pnlOptions.Size = new System.Drawing.Size(this.Width - 10 - this.btnSave.Width, pnlOptions.Height);
                    }
                    else
                    {
                        pnlOptions.Size = new System.Drawing.Size(this.Width - 10, pnlOptions.Height);
                    }
                }
                // Anchors are cleared while positions are set and restored afterwards.
                this.chatWindow.Anchor = System.Windows.Forms.AnchorStyles.None;
                pnlOptions.Anchor = System.Windows.Forms.AnchorStyles.None;
                txtMessage.Anchor = System.Windows.Forms.AnchorStyles.None;
                btnSend.Anchor = System.Windows.Forms.AnchorStyles.None;

                // Moderators get the options panel at the bottom with the input row 3 px above it.
                // Participants have the input row at the bottom and the panel hidden. In both
                // cases the list fills the space down to 5 px above the input.
                if (this.Moderator)
                {
                    pnlOptions.Visible = true;
                    pnlOptions.Top = (this.Bottom) - (pnlOptions.Height + 3);
                    txtMessage.Location = new System.Drawing.Point(8, pnlOptions.Top - (txtMessage.Height + 3));
                    btnSend.Location = new System.Drawing.Point(this.Width - btnSend.Width - 8, txtMessage.Top);
                    txtMessage.Width = btnSend.Left - 4 - txtMessage.Left;
                    chatWindow.Top = 0;
                    chatWindow.Height = txtMessage.Top - 5;
                    chatWindow.Width = this.Width - 1;
                    this.chatWindow.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    txtMessage.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    btnSend.Anchor = System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    pnlOptions.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
                }
                else
                {
                    pnlOptions.Visible = false;
                    txtMessage.Location = new System.Drawing.Point(8, (this.Bottom) - (txtMessage.Height + 3));
                    btnSend.Location = new System.Drawing.Point(this.Width - btnSend.Width - 8, txtMessage.Top);
                    // Example: width 300 and a 75 px send button put the button at x 217, so the
                    // input spans 217 - 8 - 8 = 201 px.
                    txtMessage.Width = btnSend.Left - 8 - txtMessage.Left;
                    chatWindow.Top = 0;
                    chatWindow.Height = this.txtMessage.Top - 5;
                    chatWindow.Width = this.Width - 1;
                    this.chatWindow.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    txtMessage.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    btnSend.Anchor = System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                    pnlOptions.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom;
                }
            }
            else
            {
                _layoutHasChanged = true;
            }
        }

        /// <summary>
        /// Combo indices 0 to 3 map to All, Mods, None and Coordinators; other indices, such as -1,
        /// keep the current mode. The new mode is applied, then ChangeChatType is raised and focus
        /// goes to the input, unless a one-shot suppression is pending.
        /// </summary>
        private void cboChatType_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (this.cboChatType.SelectedIndex)
            {
                case 0:
                    this._myChatType = (int)SCode.All;
                    break;
                case 1:
                    this._myChatType = (int)SCode.Mods;
                    break;
                case 2:
                    this._myChatType = (int)SCode.None;
                    break;
                case 3:
                    this._myChatType = (int)SCode.Coordinators;
                    break;
            }
            ChatTypeUpdate myCTU = new ChatTypeUpdate(_myChatType, this.chkReplyAll.Checked);
            this.UpdateChatType(myCTU);
            if (!this._supressChangeEvent)
            {
                this.RaiseChatTypeChange(myCTU);
                this.txtMessage.Focus();
            }
            else
            {
                this._supressChangeEvent = false;
            }
        }

        /// <summary>
        /// Unticking reply-all enables the participant combo. If the combo holds nothing or only
        /// the placeholder, a participant list is requested at once.
        /// </summary>
        private void chkReplyAll_CheckedChanged(object sender, EventArgs e)
        {
            cboParts.Enabled = !chkReplyAll.Checked;
            if (!chkReplyAll.Checked)
            {
                if (cboParts.Items.Count == 0 || (cboParts.Items.Count <= 1 && cboParts.Items[0].ToString().Equals(Resources.SelectAParticipant)))
                {
                    this.RequestParticipantList();
                }
            }
        }

        public void InvalidateChatWindow()
        {
            this.chatWindow.Invalidate();
        }

        /// <summary>
        /// Return sends, and Escape drops the selected chat line. Returning true marks either key
        /// handled, so it goes no further.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Whenever return is pressed, it tries to execute the click event handler on btnSend
            if (keyData == Keys.Return)
            {
                this.btnSend.PerformClick();
                return true;
            }
            if (keyData == Keys.Escape)
            {
                this.chatWindow.SelectedIndex = -1;
                this.chatWindow.Invalidate();
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// On show, the stored mode is reapplied with combo events suppressed, because
        /// UpdateChatType skips the combo while hidden. The participant timer runs only while the
        /// control is visible and in session.
        /// </summary>
        private void NordeDorChatWindow2_VisibleChanged(object sender, EventArgs e)
        {
            if (this.Visible)
            {
                this.SupressStatusChangeEvent = true;
                this.UpdateChatType(new ChatTypeUpdate(_myChatType, this.chkReplyAll.Checked));
                this.SupressStatusChangeEvent = false;
                if (this._inSession)
                {
                    this.timPartList.Start();
                }
                else
                {
                    this.timPartList.Stop();
                }
            }
            else
            {
                this.timPartList.Stop();
            }
        }

        /// <summary>
        /// The options panel shows only for a moderator in session. The timer state follows on the
        /// next visibility change.
        /// </summary>
        public void InSession(bool valueIn)
        {
            this._inSession = valueIn;
            this.pnlOptions.Visible = valueIn && this._moderator;
        }

        /// <summary>
        /// isChangingIndices is held true during the request, so any participant list delivered
        /// during the call does not clear the chat selection through cboParts_SelectedIndexChanged.
        /// </summary>
        private void timPartList_Tick(object sender, EventArgs e)
        {
            this.isChangingIndices = true;
            if (this.RequestParticipantList != null)
            {
                this.RequestParticipantList();
            }
            this.isChangingIndices = false;
        }

        /// <summary>
        /// Rebuilds the participant combo and the three parallel lists from the input, read by
        /// index, so inNodeIDs and inFullNames need at least as many entries as inUserIDs.
        /// </summary>
        public void ProcessParticipantList(List<string> inUserIDs, List<string> inNodeIDs, List<string> inFullNames)
        {
            string sItemName = string.Empty;
            // The displayed text of the current choice is kept so it can be reselected after the
            // rebuild.
            if (this.cboParts.SelectedIndex > -1)
            {
                sItemName = this.cboParts.SelectedItem.ToString();
            }
            this.cboParts.Items.Clear();
            this.allUserNames.Clear();
            this.allNodeIDs.Clear();
            this.allFullNames.Clear();
            for (int fa = 0; fa < inUserIDs.Count; fa++)
            {
                allUserNames.Add(inUserIDs[fa]);
                allNodeIDs.Add(inNodeIDs[fa]);
                allFullNames.Add(inFullNames[fa]);
            }
            if (this.useFullName)
            {
                this.cboParts.Items.AddRange(inFullNames.ToArray());
            }
            else
            {
                this.cboParts.Items.AddRange(inUserIDs.ToArray());
            }
            // A recipient set by SetRecipient wins and is matched by user name. Outside Mods mode
            // it also switches to a targeted reply and focuses the input. Otherwise the previous
            // choice is restored if its text is still present.
            if (UserIDinWaiting != string.Empty && allUserNames.Contains(UserIDinWaiting))
            {
                this.cboParts.SelectedIndex = allUserNames.IndexOf(UserIDinWaiting);
                if (this._myChatType != (int)SCode.Mods)
                {
                    this.chkReplyAll.Checked = false;
                    this.txtMessage.Focus();
                }
            }
            else if (this.cboParts.Items.Contains(sItemName))
            {
                this.cboParts.SelectedItem = sItemName;
            }
            this.UserIDinWaiting = string.Empty;
        }

        /// <summary>
        /// Clears the chat selection, then asks for a fresh list so ProcessParticipantList can
        /// select userID, and unticks reply-all to send to that user.
        /// </summary>
        public void SetRecipient(string userID)
        {
            this.chatWindow.SelectedIndex = -1;
            this.UserIDinWaiting = userID;
            this.RequestParticipantList();
            if (this.chkReplyAll.Checked) chkReplyAll.Checked = false;
        }

        /// <summary>
        /// The placeholder is dropped once the user opens the list, so it cannot be picked.
        /// </summary>
        private void cboParts_DropDown(object sender, EventArgs e)
        {
            if (cboParts.Items.Contains(Resources.SelectAParticipant))
            {
                cboParts.Items.Remove(Resources.SelectAParticipant);
            }
        }

        /// <summary>
        /// -1 means no selection. In Mods mode picking a line switches to a targeted
        /// reply, in All or None back to everyone; Coordinators leaves the checkbox alone. The
        /// other party is the receiver of one's own message, else the sender; an own message with
        /// an empty ReceiverName clears the recipient.
        /// </summary>
        private void chatWindow_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Empty when no line is selected, or for an own untargeted message; no combo item then
            // matches, and the choice is cleared.
            string userIDName = string.Empty;
            if (chatWindow.SelectedIndex > -1)
            {
                switch (this.MyChatType)
                {
                    case (int)SCode.All:
                    case (int)SCode.None:
                        if (!chkReplyAll.Checked)
                        {
                            chkReplyAll.Checked = true;
                        }
                        break;
                    case (int)SCode.Mods:
                        if (chkReplyAll.Checked)
                        {
                            chkReplyAll.Checked = false;
                        }
                        break;
                }
                if (chatWindow.SelectedChat.SenderName.Equals(UserName))
                {
                    if (!chatWindow.SelectedChat.ReceiverName.Equals(""))
                    {
                        userIDName = useFullName ? chatWindow.SelectedChat.ReceiverFullName : chatWindow.SelectedChat.ReceiverName;
                    }
                }
                else
                {
                    if (!useFullName)
                    {
                        userIDName = chatWindow.SelectedChat.SenderName;
                    }
                    else
                    {
                        userIDName = chatWindow.SelectedChat.SenderFullName;
                    }
                }
            }
            else
            {
                if (!chkReplyAll.Checked)
                {
                    chkReplyAll.Checked = true;
                }
            }

            // Held true so that selecting the matching participant below does not clear the chat
            // selection through cboParts_SelectedIndexChanged.
            isChangingIndices = true;
            // A missing name triggers a list request. The name is then selected if the combo now
            // holds it; otherwise the choice is cleared.
            if (cboParts.Items.Count < 1 || !cboParts.Items.Contains(userIDName))
            {
                RequestParticipantList();
            }
            if (cboParts.Items.Contains(userIDName))
            {
                cboParts.SelectedItem = userIDName;
            }
            else
            {
                cboParts.SelectedIndex = -1;
            }

            isChangingIndices = false;
        }

        /// <summary>
        /// Resizes the options panel to the new width, leaving room for the save button in monitor
        /// chats, and refits the participant combo. When layout is suppressed it only records the
        /// change; repainting happens in both cases.
        /// </summary>
        private void NordeDorChatWindow2_SizeChanged(object sender, EventArgs e)
        {
            if (!_supressLayoutChanges)
            {
                chatWindow.resizingScroll();
                if (IsMonitorChat)
                {
                    pnlOptions.Size = new System.Drawing.Size(this.Width - 10 - this.btnSave.Width, pnlOptions.Height);
                }
                else
                {
                    pnlOptions.Size = new System.Drawing.Size(this.Width - 10, pnlOptions.Height);
                }

                ResizeCboParts();
            }
            else
            {
                _layoutHasChanged = true;
            }
            this.Invalidate();
        }

        /// <summary>
        /// Width is 120 px times the scale factor. In vertical docking it is clamped to the panel.
        /// Example: scale 1, Left 100 and a 200 px panel give Right 220, so the width becomes 100;
        /// the mode combo is then stretched to the same right edge.
        /// </summary>
        private void ResizeCboParts()
        {
            cboParts.Width = (int)(120f * ScaleFactor);
            if (myDockState == DockState.vertical)
            {
                if (cboParts.Right > pnlOptions.Width)
                {
                    cboParts.Width = (pnlOptions.Width - cboParts.Left);
                }
                cboChatType.Width = cboParts.Right - cboChatType.Location.X;
            }
        }

        /// <summary>
        /// Copies selected input text, or else the selected chat line formatted as sender, an
        /// optional receiver in brackets, a colon, the optional quote with a new line and tab, then
        /// the message. Example: sender S to target R with no quote gives "S (R):hi". Failures such
        /// as clipboard errors are logged.
        /// </summary>
        public void Copy()
        {
            try
            {
                if (txtMessage.Focused)
                {
                    if (txtMessage.SelectionLength > 0)
                    {
                        txtMessage.Copy();
                    }
                }
                else if (this.chatWindow.Focused && this.chatWindow.ChatList.Count > 0 && this.chatWindow.SelectedIndex > -1)
                {
                    Chat selected = this.chatWindow.SelectedChat;
                    string toCopy;
                    if (this.useFullName)
                    {
                        toCopy = selected.SenderFullName;
                        if (selected.SendCode == SCode.Target)
                        {
                            toCopy += " (" + selected.ReceiverFullName + ")";
                        }
                    }
                    else
                    {
                        toCopy = selected.SenderName;
                        if (selected.SendCode == SCode.Target)
                        {
                            toCopy += " (" + selected.ReceiverName + ")";
                        }
                    }
                    toCopy += ":";
                    if (selected.Quote != "")
                    {
                        toCopy += selected.Quote + Environment.NewLine + "\t";
                    }
                    toCopy += selected.ChatMessage;
                    Clipboard.SetDataObject(toCopy, true);
                }
            }
            catch (Exception x)
            {
                Log.WriteException(x);
            }
        }

        /// <summary>
        /// Cuts only when input text is selected.
        /// </summary>
        public void Cut()
        {
            if (txtMessage.SelectionLength > 0)
            {
                txtMessage.Cut();
            }
        }

        /// <summary>
        /// Pastes only while the input box is enabled.
        /// </summary>
        public void Paste()
        {
            if (txtMessage.Enabled)
            {
                txtMessage.Paste();
            }
        }

        /// <summary>
        /// Sides 0 to 2 select horizontal layout and 3 to 4 vertical; any other value keeps the
        /// current state, but the scroll state is refreshed in every case.
        /// </summary>
        public void DockChange(int side)
        {
            switch (side)
            {
                case 0:
                case 1:
                case 2:
                    myDockState = DockState.horizontal;
                    this.setWindow();
                    break;
                case 3:
                case 4:
                    myDockState = DockState.vertical;
                    this.setWindow();
                    break;
            }
            this.chatWindow.setScroll();
        }

        /// <summary>
        /// Ignored while code is changing the selection. A user choice removes the placeholder and
        /// drops the selected chat line, so the chat selection and the combo no longer disagree.
        /// </summary>
        private void cboParts_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (isChangingIndices)
            {
                return;
            }
            if (cboParts.Items.Contains(Resources.SelectAParticipant))
            {
                cboParts.Items.Remove(Resources.SelectAParticipant);
            }
            chatWindow.SelectedIndex = -1;
            chatWindow.Invalidate();
        }

        /// <summary>
        /// Reapplies the stored mode to the controls and the status log, then repaints.
        /// </summary>
        public void ForceUpdate()
        {
            this.UpdateChatType(new ChatTypeUpdate(this._myChatType, false));
            this.chatWindow.Invalidate();
        }

        /// <summary>
        /// On a real change, the combo is refilled from the stored lists in their original order,
        /// so indices still line up with the parallel lists; the current choice and the placeholder
        /// are not restored.
        /// </summary>
        public void UserNamePreferenceChangedHandler(bool useName)
        {
            if (this.useFullName != useName)
            {
                this.cboParts.Items.Clear();
                if (useName)
                {
                    this.cboParts.Items.AddRange(allFullNames.ToArray());
                }
                else
                {
                    this.cboParts.Items.AddRange(allUserNames.ToArray());
                }
            }
            this.useFullName = useName;
            this.chatWindow.Invalidate();
        }

        /// <summary>
        /// Moves the list's vertical scroll to its maximum.
        /// </summary>
        public void ScrollToBottom()
        {
            this.chatWindow.VerticalScroll.Value = this.chatWindow.VerticalScroll.Maximum;
        }

        public NordeDorResizableChatListBox ChatListBox
        {
            get
            {
                return chatWindow;
            }
        }

        public bool IsMonitorChat
        {
            get
            {
                return _isMonitorChat;
            }
            set
            {
                _isMonitorChat = value;
            }
        }

        /// <summary>
        /// Writes the list's chats to a file through the list box.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            chatWindow.SaveChatsToFile();
        }
    }
}

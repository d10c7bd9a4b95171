/*
 * Runs a hidden Windows Forms window that hosts an IPC remoting endpoint and shows a tray icon
 * only while a chat or file transfer is active. The constructor builds the controls, records
 * itself in the static Instance, parks the form off-screen, subscribes to InteractionServer state
 * changes and then publishes InteractionServer as a singleton over an IPC channel. Each incoming
 * state is stored in myState and applied to the tray icon and menu through BeginInvoke, and
 * opening the menu or double-clicking the icon applies the stored state again. When the remoting
 * side raises Ending, the form queues its own close and unregisters the channel.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor.Interfaces;
using Microsoft.Win32;

namespace NordeDor.Monitor
{
    public class frmMonitorInteraction : Form, INordeDorProcessServer
    {
        /// <summary>
        /// The tray menu is attached only after InitializeComponent has created both the icon and
        /// the menu. The state handler is subscribed before StartIPC so that it is already in place
        /// once the server is published.
        /// </summary>
        public frmMonitorInteraction()
        {
            this.InitializeComponent();
            frmMonitorInteraction.m_Instance = this;
            this.niMain.ContextMenu = this.cnmnMain;
            ((INordeDorProcessServer)this).MoveFormAwayFromVisibleScreenArea();
            InteractionServer.InteractionStateChanaged += this.handle_InteractionStateChanaged;
            ((INordeDorProcessServer)this).StartIPC();
            base.Visible = false;
        }

        /// <summary>
        /// Detaches the preference handlers added in MonitorInteractions_Load and clears the static
        /// Instance when the form is finalized.
        /// </summary>
        ~frmMonitorInteraction()
        {
            SystemEvents.UserPreferenceChanging -= this.SystemEvents_UserPreferenceChanging;
            SystemEvents.UserPreferenceChanged -= this.SystemEvents_UserPreferenceChanged;
            frmMonitorInteraction.m_Instance = null;
        }
        /// <summary>
        /// Set in StartIPC and passed to UnregisterChannel in StopIPC.
        /// </summary>
        private IpcServerChannel srv;
        /// <summary>
        /// Set by each constructor call and cleared by the finalizer, so it holds the most recently
        /// constructed form.
        /// </summary>
        public static frmMonitorInteraction Instance
        {
            get
            {
                return frmMonitorInteraction.m_Instance;
            }
        }

        public string ClassName
        {
            get
            {
                return this.m_ClassName;
            }
            set
            {
                this.m_ClassName = value;
            }
        }

        public string Instructor
        {
            get
            {
                return this.m_Instructor;
            }
            set
            {
                this.m_Instructor = value;
            }
        }

        /// <summary>
        /// myState is written before the handle check, so a state that arrives before the form has
        /// a handle is kept, and the next menu popup or tray double-click applies it.
        /// </summary>
        private void handle_InteractionStateChanaged(MonitorEventWksState newState)
        {
            this.myState = newState;
            // The state arrives on a remoting thread; the tray icon and menu follow it on the
            // form's thread.
            if (base.IsHandleCreated)
            {
                base.BeginInvoke(new Action<MonitorEventWksState>(this.doStateUpdate), newState);
            }
        }

        private void MonitorInteractions_Load(object sender, EventArgs e)
        {
            Log.MyLogType = LogType.DYKNOWMI;
            SystemEvents.UserPreferenceChanged += new UserPreferenceChangedEventHandler(this.SystemEvents_UserPreferenceChanged);
            SystemEvents.UserPreferenceChanging += new UserPreferenceChangingEventHandler(this.SystemEvents_UserPreferenceChanging);
        }

        private void SystemEvents_UserPreferenceChanging(object sender, UserPreferenceChangingEventArgs e)
        {
            Log.WriteFormatted("Server:", string.Format("Received Event: {0}", e.ToString()));
        }

        private void SystemEvents_UserPreferenceChanged(object sender, UserPreferenceChangedEventArgs e)
        {
            Log.WriteFormatted("Server:", string.Format("Received Event: {0}", e.ToString()));
        }

        /// <summary>
        /// A double-click restores whichever minimized chat or file transfer window the current
        /// state enables.
        /// </summary>
        private void niMain_DoubleClick(object sender, System.EventArgs e)
        {
            this.UpdateView(true);
        }

        private void mnuExit_Click(object sender, System.EventArgs e)
        {
            base.Close();
        }

        /// <summary>
        /// Only restores an existing window that is minimized; with no instance, or one already
        /// shown normally, the click does nothing.
        /// </summary>
        private void mnuOpenFileTransfer_Click(object sender, System.EventArgs e)
        {
            if (frmFileTransferParticipant.instance != null && frmFileTransferParticipant.instance.WindowState == FormWindowState.Minimized)
            {
                frmFileTransferParticipant.instance.WindowState = FormWindowState.Normal;
            }
        }

        /// <summary>
        /// Follows the same rule as the file transfer item, for the chat window.
        /// </summary>
        private void mnuOpenChat_Click(object sender, System.EventArgs e)
        {
            if (frmMonitorChat.Instance != null && frmMonitorChat.Instance.WindowState == FormWindowState.Minimized)
            {
                frmMonitorChat.Instance.WindowState = FormWindowState.Normal;
            }
        }

        /// <summary>
        /// Recomputes the enabled items from the stored state just before the menu opens, which
        /// also covers states that were skipped because no handle existed.
        /// </summary>
        private void cnmnMain_Popup(object sender, System.EventArgs e)
        {
            this.doStateUpdate(this.myState);
        }

        private void UpdateView(bool Visible)
        {
            // Opens the windows the tray menu offers for the current state.
            if (Visible)
            {
                // Refreshing first makes the Enabled checks below reflect myState rather than
                // whatever the menu last showed.
                this.doStateUpdate(this.myState);
                if (this.mnuOpenFileTransfer.Enabled)
                {
                    this.mnuOpenFileTransfer_Click(this, EventArgs.Empty);
                }
                if (this.mnuOpenChat.Enabled)
                {
                    this.mnuOpenChat_Click(this, EventArgs.Empty);
                }
            }
        }

        private void doStateUpdate(MonitorEventWksState newState)
        {
            if (newState != null)
            {
                bool trayIconVisible = false;
                bool chatAvailable = false;
                bool fileTransferAvailable = false;
                // Any positive chatState enables chat; zero or a negative value disables it.
                chatAvailable = (newState.chatState > 0);
                // For example, chatState 0 with an oFileTransfer whose UniqueID is Guid.Empty and
                // FileRequestHandled is true leaves both items disabled and hides the icon, while
                // an unhandled request alone is enough to show it.
                fileTransferAvailable = (newState.oFileTransfer != null && (newState.oFileTransfer.UniqueID != Guid.Empty || !newState.oFileTransfer.FileRequestHandled));
                trayIconVisible = (chatAvailable || fileTransferAvailable);
                this.mnuOpenChat.Enabled = chatAvailable;
                this.mnuOpenFileTransfer.Enabled = fileTransferAvailable;
                this.niMain.Visible = trayIconVisible;
            }
            else
            {
                // A null state hides the icon and disables both items.
                this.niMain.Visible = false;
                this.mnuOpenFileTransfer.Enabled = false;
                this.mnuOpenChat.Enabled = false;
            }
        }

        private void FileTransferSubmitted(object obj)
        {
        }
        public static string TITLETEXT = "Monitor Interaction";

        void INordeDorProcessServer.MoveFormAwayFromVisibleScreenArea()
        {
            // The location takes effect because StartPosition is Manual. At -9000,-9000 the window
            // lies outside a normal desktop area.
            base.Location = new Point(-9000, -9000);
            base.Visible = false;
        }

        void INordeDorProcessServer.StartIPC()
        {
            try
            {
                RemotingServerObjAbstract.InitLog(LogType.DYKNOWMI);
                // Reading label1.Handle forces the label's window handle to be created so that it
                // can be handed to the remoting base class.
                RemotingServerObjAbstract.HostWindowHandle = this.label1.Handle;
                RemotingServerObjAbstract.host = this;
                RemotingServerObjAbstract.Ending += new RemotingEvent(this.InteractionServer_Ending);
                IDictionary channelDict = new Hashtable();
                // The IPC channel serves the named pipe DySessInteractionApp, accepts callers from
                // the System group and does not take exclusive use of the pipe name.
                channelDict["portName"] = "DySessInteractionApp";
                channelDict["authorizedGroup"] = "System";
                channelDict["exclusiveAddressUse"] = "False";
                Log.WriteFormatted("Server:", "Creating channel...");
                this.srv = new IpcServerChannel(channelDict, null);
                Log.WriteFormatted("Server:", "Registering channel...");
                ChannelServices.RegisterChannel(this.srv, false);
                Log.WriteFormatted("Server:", "Registering object...");
                // All clients of IDySvcInteractionApi.rem share a single InteractionServer
                // instance, which remoting creates on first use.
                RemotingConfiguration.RegisterWellKnownServiceType(typeof(InteractionServer), "IDySvcInteractionApi.rem", WellKnownObjectMode.Singleton);
            }
            catch (Exception ex)
            {
                // Failures are only logged, so the constructor carries on and the form runs
                // without a published endpoint.
                Log.WriteException(ex);
            }
        }

        private void InteractionServer_Ending()
        {
            // The close is queued first: End arrives on a thread of this channel, and under Mono
            // unregistering the channel aborts its threads, this one included.
            base.BeginInvoke(new CloseDelegate(((INordeDorProcessServer)this).CloseThis));
            ((INordeDorProcessServer)this).StopIPC();
        }

        void INordeDorProcessServer.StopIPC()
        {
            Log.WriteFormatted("Server:", "Exiting.");
            try
            {
                // Errors from unregistering are logged and swallowed, so the close already queued
                // by InteractionServer_Ending still runs.
                ChannelServices.UnregisterChannel(this.srv);
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("Server:", "Error unregistering channel.");
                Log.WriteException(ex);
            }
        }

        void INordeDorProcessServer.CloseThis()
        {
            // Reached through BeginInvoke, so the close runs on the form's thread.
            base.Close();
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the NotifyIcon, so disposing it also removes the tray icon.
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The separator and Quit items are hidden, so the tray menu shows only the two window
        /// items. The icon starts hidden until doStateUpdate finds an active chat or file transfer.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMonitorInteraction));
            this.cnmnMain = new System.Windows.Forms.ContextMenu();
            this.mnuOpenFileTransfer = new System.Windows.Forms.MenuItem();
            this.mnuOpenChat = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.mnuExit = new System.Windows.Forms.MenuItem();
            this.niMain = new System.Windows.Forms.NotifyIcon(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // cnmnMain
            // 
            this.cnmnMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuOpenFileTransfer,
            this.mnuOpenChat,
            this.menuItem3,
            this.mnuExit});
            this.cnmnMain.Popup += new System.EventHandler(this.cnmnMain_Popup);
            // 
            // mnuOpenFileTransfer
            // 
            this.mnuOpenFileTransfer.Index = 0;
            this.mnuOpenFileTransfer.Text = "Open &File Transfer Window";
            this.mnuOpenFileTransfer.Visible = true;
            this.mnuOpenFileTransfer.Enabled = true;
            this.mnuOpenFileTransfer.Click += new System.EventHandler(this.mnuOpenFileTransfer_Click);
            // 
            // mnuOpenChat
            // 
            this.mnuOpenChat.Index = 1;
            this.mnuOpenChat.Text = "Open &Chat Window";
            this.mnuOpenChat.Visible = true;
            this.mnuOpenChat.Enabled = true;
            this.mnuOpenChat.Click += new System.EventHandler(this.mnuOpenChat_Click);
            // 
            // menuItem3
            // 
            this.menuItem3.Index = 2;
            this.menuItem3.Text = "-";
            this.menuItem3.Visible = false;
            // 
            // mnuExit
            // 
            this.mnuExit.Index = 3;
            this.mnuExit.Text = "&Quit";
            this.mnuExit.Visible = false;
            this.mnuExit.Click += new System.EventHandler(this.mnuExit_Click);
            // 
            // niMain
            // 
            this.niMain.Icon = ((System.Drawing.Icon)(resources.GetObject("niMain.Icon")));
            this.niMain.Text = "Monitor";
            this.niMain.Visible = false;
            this.niMain.DoubleClick += new System.EventHandler(this.niMain_DoubleClick);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(34, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(35, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "label1";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(75, 8);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(35, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "label2";
            // 
            // frmMonitorInteraction
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.ClientSize = new System.Drawing.Size(116, 30);
            this.ControlBox = false;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmMonitorInteraction";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Monitor Interaction";
            this.Load += new System.EventHandler(this.MonitorInteractions_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private IContainer components;

        private ContextMenu cnmnMain;

        private NotifyIcon niMain;

        private MenuItem mnuExit;

        private MenuItem menuItem3;

        private MenuItem mnuOpenFileTransfer;

        public Label label1;

        private MenuItem mnuOpenChat;

        public Label label2;

        /// <summary>
        /// Starts as a new object rather than null, so the first popup or double-click evaluates
        /// its fields instead of taking the null branch.
        /// </summary>
        private MonitorEventWksState myState = new MonitorEventWksState();

        private static frmMonitorInteraction m_Instance;

        private string m_Instructor = string.Empty;

        private string m_ClassName = string.Empty;

        /// <summary>
        /// Matches CloseThis so that InteractionServer_Ending can queue it with BeginInvoke.
        /// </summary>
        private delegate void CloseDelegate();
    }
}

/*
 * Hosts a MonitorChatWindow control in a form whose most recently constructed instance is exposed
 * through the static Instance property. Messages raised by the control's NewChatMessage event are
 * queued under _queueLock, and GetChatMessages later drains them in one batch. UpdateChatData
 * copies node, user and state details into both this form's fields and the control, and maps the
 * chat state to a display state. Load must run before NewChatMessage or GetChatMessages, because
 * it creates the queue. A user close is cancelled unless ForceClose set its flag first, and
 * FormClosed then unhooks the event and clears Instance.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Monitor;
using NordeDor.Interop;
using NordeDor.Monitor.Controls;

namespace NordeDor.Monitor
{
    public class frmMonitorChat : Form
    {
        // Fields
        private bool b_IsMcrOwner;
        /// <summary>
        /// Stays null until Load runs; this class enqueues and dequeues it only while holding
        /// _queueLock.
        /// </summary>
        public Queue<MonitorChat> chatOutQueue;
        private IContainer components;
        private int i_ChatState;
        private bool forceClose;
        private static frmMonitorChat m_Instance = null;
        private MonitorChatWindow monitorChatWindow1;
        private string s_UserName = string.Empty;
        private string s_FullName = string.Empty;
        private Guid g_nodeid = Guid.Empty;
        public static string TITLETEXT = "Monitor Chat";
        private object _queueLock = new object();

        // Methods
        public frmMonitorChat()
        {
            this.InitializeComponent();
            // Each construction replaces the static reference, so Instance returns the form built
            // last.
            m_Instance = this;
            this.MinimumSize = new Size(350, 175);
        }

        private void frmMonitorChat_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Unhooking stops the control from enqueuing onto a form that has already closed.
            this.ChatControl.NewChatMessage -= new MonitorChatWindow.NewChatMessageDelegate(this.NewChatMessage);
            // Clears Instance, if it still refers to this form, so callers don't reach a closed form.
            if (m_Instance == this)
            {
                m_Instance = null;
            }
        }

        private void frmMonitorChat_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a user close without the force flag is cancelled; closes for other reasons,
            // such as a system shutdown, still go ahead.
            if (!this.forceClose && (e.CloseReason == CloseReason.UserClosing))
            {
                e.Cancel = true;
            }
        }

        private void frmMonitorChat_Load(object sender, EventArgs e)
        {
            // The control starts with an empty message list each time the form loads.
            this.ChatControl.ChatMessages = new List<MonitorChat>();
            this.ChatControl.NewChatMessage += new MonitorChatWindow.NewChatMessageDelegate(this.NewChatMessage);
            // Until this line runs, chatOutQueue is null, and GetChatMessages or NewChatMessage
            // would throw.
            this.chatOutQueue = new Queue<MonitorChat>();
        }

        public List<MonitorChat> GetChatMessages()
        {
            // Count is read without the lock as a quick check, and an empty queue gives null
            // rather than an empty list, so callers must test for null.
            if (this.chatOutQueue.Count > 0)
            {
                List<MonitorChat> list = new List<MonitorChat>();
                bool lockTaken = false;
                try
                {
                    System.Threading.Monitor.Enter(this._queueLock, ref lockTaken);
                    // The whole queue is drained under the lock, so a message enqueued
                    // concurrently lands in either this batch or the next one, never in both.
                    while (this.chatOutQueue.Count > 0)
                    {
                        list.Add(this.chatOutQueue.Dequeue());
                    }
                }
                finally
                {
                    if (lockTaken)
                    {
                        System.Threading.Monitor.Exit(this._queueLock);
                    }
                }
                return list;
            }
            return null;
        }

        public void FlashWindow()
        {
            try
            {
                // Any exception from the flash call is logged and swallowed, so the caller never
                // sees it.
                Win32.FlashWindow(base.Handle);
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
            }
        }

        public void ForceClose()
        {
            // The flag is set before Close, so FormClosing sees it and lets the user-reason close
            // through.
            this.forceClose = true;
            base.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager manager = new ComponentResourceManager(typeof(frmMonitorChat));
            this.monitorChatWindow1 = new MonitorChatWindow();
            base.SuspendLayout();
            manager.ApplyResources(this.monitorChatWindow1, "monitorChatWindow1");
            this.monitorChatWindow1.ChatEnabled = false;
            this.monitorChatWindow1.ChatMessages = null;
            this.monitorChatWindow1.IsActive = true;
            this.monitorChatWindow1.Moderator = false;
            this.monitorChatWindow1.Name = "monitorChatWindow1";
            this.monitorChatWindow1.SupressLayoutChanges = false;
            this.monitorChatWindow1.SupressStatusChangeEvent = false;
            manager.ApplyResources(this, "$this");
            base.AutoScaleDimensions = new SizeF(5f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.monitorChatWindow1);
            base.Name = "frmMonitorChat";
            base.FormClosing += new FormClosingEventHandler(this.frmMonitorChat_FormClosing);
            base.FormClosed += new FormClosedEventHandler(this.frmMonitorChat_FormClosed);
            base.Load += new EventHandler(this.frmMonitorChat_Load);
            base.ResumeLayout(false);
        }

        private void NewChatMessage(MonitorChat cObject)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this._queueLock, ref lockTaken);
                this.chatOutQueue.Enqueue(cObject);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this._queueLock);
                }
            }
        }

        public void UpdateChatData(MonitorChatData mcd)
        {
            // The fields and the control are set together, so the getters below report what the
            // control shows.
            this.g_nodeid = mcd.gnodeid;
            this.ChatControl.gNodeID = this.g_nodeid;
            this.s_UserName = mcd.userName;
            this.ChatControl.UserName = this.s_UserName;
            this.s_FullName = mcd.userFullName;
            this.ChatControl.FullName = this.s_FullName;
            this.ChatControl.gNodeID = mcd.gnodeid;
            this.i_ChatState = mcd.chatState;
            this.ChatControl.Moderator = mcd.isMod;
            // Any state above zero enables chat and marks a session; zero or below disables both.
            this.ChatControl.ChatEnabled = this.i_ChatState > 0;
            this.ChatControl.InSession(this.i_ChatState > 0);
            // States map as 0 and 3 to 2, 1 to 0 and 2 to 1; any other value, for example 4,
            // leaves -1, which is still passed to the control.
            int displayState = -1;
            switch (this.i_ChatState)
            {
                case 0:
                    displayState = 2;
                    break;

                case 1:
                    displayState = 0;
                    break;

                case 2:
                    displayState = 1;
                    break;

                case 3:
                    displayState = 2;
                    break;
            }
            this.ChatControl.UpdateChatType(new ChatTypeUpdate(displayState, false));
        }

        // Properties
        public static frmMonitorChat Instance
        {
            get
            {
                return m_Instance;
            }
        }

        public bool MCROwner
        {
            get
            {
                return this.b_IsMcrOwner;
            }
        }

        public MonitorChatWindow ChatControl
        {
            get
            {
                return this.monitorChatWindow1;
            }
        }

        public string UserName
        {
            get
            {
                return this.s_UserName;
            }
            set
            {
                this.s_UserName = value;
                // Each setter stores the value and then pushes it to the control, keeping the two
                // in step.
                if (this.monitorChatWindow1 != null)
                {
                    this.monitorChatWindow1.UserName = this.s_UserName;
                }
            }
        }

        public string FullName
        {
            get
            {
                return this.s_FullName;
            }
            set
            {
                this.s_FullName = value;
                if (this.monitorChatWindow1 != null)
                {
                    this.monitorChatWindow1.FullName = this.s_FullName;
                }
            }
        }

        public Guid gNodeId
        {
            get
            {
                return this.g_nodeid;
            }
            set
            {
                this.g_nodeid = value;
                if (this.monitorChatWindow1 != null)
                {
                    this.monitorChatWindow1.gNodeID = this.g_nodeid;
                }
            }
        }

        public int ChatState
        {
            get
            {
                return this.i_ChatState;
            }
            set
            {
                // Unlike UpdateChatData, this only stores the value and leaves the control's
                // enabled state and display type unchanged.
                this.i_ChatState = value;
            }
        }
    }
}

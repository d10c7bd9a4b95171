using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Monitor.Util;
using NordeDor.Monitor.Properties;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using NordeDor.Demonstration;
using NordeDor.ModernUITools;
using Image = System.Drawing.Image;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Shows a received screen demonstration. Frames are queued by HandleFrame and drawn on a
    /// WinForms timer tick, so drawing happens on the UI thread.
    /// </summary>
    public class clsDemonstrationModeMonitor
    {
        /// <summary>
        /// When the queue is still longer than this after one frame is drawn, every remaining frame
        /// is drawn in the same tick to catch up.
        /// </summary>
        public const int RECEIVE_QUEUE_LIMIT = 5;
        
        public dType demoType;
        public int recDelay;
        public BandwidthMode theBandwidthMode;
        public bool IsRunning = false;
        
        private Queue<Frame> frameQ;
        private Timer tmrReceiver;
        private NordeDorDemonstration Demonstration;

        public frmDMReceiverMonitor DMReceiver;
        private static clsDemonstrationModeMonitor m_Instance;
        public void CloseDemonstration()
        {
            try
            {
                if (this.IsRunning)
                {
                    MonitorDemoMode command = new MonitorDemoMode(CmdType.Stop);
                    HandleDemoCommand(command);
                }
            }
            catch(Exception e)
            {
               Log.WriteException(e);
            }
        }

        public static clsDemonstrationModeMonitor Instance
        {
            get
            {
                return m_Instance;
            }
        }
        public clsDemonstrationModeMonitor(IntPtr handle)
        {
            tmrReceiver = new Timer();
            tmrReceiver.Tick += new EventHandler(tmrReceiver_Tick);
            Demonstration = new NordeDorDemonstration(DemoParent.Monitor, new DemonstrationBaseFactory(),
                handle, true);
            frameQ = new Queue<Frame>();
            // The last instance built replaces any earlier one in Instance.
            m_Instance = this;            
        }
        
        public void tmrReceiver_Tick(object sender, EventArgs e)
        {
            Log.WriteFormatted("TmrTick", this.frameQ.Count.ToString());
            if (this.frameQ.Count > 0)
            {
                try
                {
                    PopFrameAndDraw();
                    // Example: with 7 frames queued, one is drawn and 6 are left, which is over 5,
                    // so all 6 are drawn now.
                    if (this.frameQ.Count > RECEIVE_QUEUE_LIMIT)
                    {
                        Log.WriteFormatted("Exceeded Queue Limit:", string.Format("Limit: {0} Size: {1}.  Catching back up",
                            RECEIVE_QUEUE_LIMIT, this.frameQ.Count));

                        while(this.frameQ.Count > 0)
                            PopFrameAndDraw();
                    }
                }
                catch (Exception exc)
                {
                    Log.WriteException(exc);
                }
            }
        }

        private void PopFrameAndDraw()
        {
            // The frame is dequeued even when no receiver window exists, so frames are thrown away
            // while the window is closed.
            Frame receivedFrame = this.frameQ.Dequeue();
            Image lastFrame = null;
            if (DMReceiver != null)
            {
                Image oldImage = DMReceiver.theOnePic.Image;
                if (DMReceiver.theOnePic.Image != null)
                lastFrame = DMReceiver.theOnePic.Image.Clone() as System.Drawing.Image;
                DMReceiver.theOnePic.Image = this.Demonstration.handleFrame(ref receivedFrame, lastFrame);
                // handleFrame returns the clone or a new picture, never the one shown before.
                if (oldImage != null)
                    oldImage.Dispose();
                DMReceiver.MoveCursor(this.Demonstration.GetCursorFromShort(receivedFrame.mouseIcon), receivedFrame.mouseX, receivedFrame.mouseY);
            }
        }

        public void HandleDemoCommand(MonitorDemoMode cmd)
        {
            switch (cmd.MyCmd)
            {
                case CmdType.Resize:
                    ResizeDemonstration(cmd);
                    break;
                case CmdType.Start:
                    StartDemonstration(cmd);
                    break;
                case CmdType.Stop:
                    StopDemonstration(cmd);
                    break;
            }
        }

        private void StartDemonstration(MonitorDemoMode cmd)
        {
            IsRunning = true;
            this.recDelay = cmd.ReceiverTimeDelay;
            demoType = dType.Receiver;

            if (DMReceiver == null)
            {
                DMReceiver = new frmDMReceiverMonitor();
                DMReceiver.MinimizeBox = false;
                DMReceiver.TopMost = true;
                DMReceiver.FormClosed += new FormClosedEventHandler(DMReceiver_FormClosed);
                DMReceiver.Show();
                // A toast is shown only when the window is first created, not when an open window
                // is reused.
                if (ModernUIManager.IsWin8AndLauncherVisible())
                {
                    ModernUIManager.sendToast(Resources.MonitorDemoModeStarted);
                }
            }
            else
            {
                DMReceiver.theOnePic.Image = null;
                DMReceiver.Activate();
            }

            // The timer is not started here. It starts on the first frame HandleFrame receives.
            this.frameQ.Clear();
            DMReceiver.InitScreen(cmd.ScreenWidth, cmd.ScreenHeight);
            // The tick interval in milliseconds is taken from the command; WinForms Timer throws
            // if this is zero or less.
            this.tmrReceiver.Interval = this.recDelay;
        }

        private void DMReceiver_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Stop sets IsRunning to false before it closes the window, so this handler does not
            // send a second Stop.
            if (IsRunning)
            {
                CloseDemonstration();
            }
        }

        private void StopDemonstration(MonitorDemoMode cmd)
        {
            IsRunning = false;
            // The timer and window are torn down only in Receiver mode.
            if (demoType == dType.Receiver)
            {
                tmrReceiver.Stop();
                if (DMReceiver != null)
                {
                    DMReceiver.CloseDemonstrationReceiver();
                    DMReceiver = null;
                }
                this.frameQ.Clear();
            }
            demoType = dType.NotParticipating;            
        }

        private void ResizeDemonstration(MonitorDemoMode cmd)
        {
            if (DMReceiver != null)
                DMReceiver.InitScreen(cmd.ScreenWidth, cmd.ScreenHeight);
        }
        
        public void HandleFrame(Frame frame)
        {
            // Frames that arrive while not in Receiver mode are dropped.
            if (this.demoType == dType.Receiver)
            {
                frameQ.Enqueue(frame);
                if (!this.tmrReceiver.Enabled)
                {
                    this.tmrReceiver.Start();
                }
            }        
        }

        public enum dType
        {
            NotParticipating = -1,
            Receiver = 0,
            Broadcaster = 1
        }
    }

    public class BandwidthMode
    {
        private int _interval;
        private BandwidthType _type;
        private int _size;

        public BandwidthMode(string type)
        {
            // Any value other than "low", in any letter case, gives High. A null type throws.
            if (type.ToLower() == "low")
            {
                _type = BandwidthType.Low;
                _size = 1;
                _interval = 5000;
            }
            else
            {
                _type = BandwidthType.High;
                _size = 0;
                _interval = 1000;
            }
        }

        public int Interval
        {
            get { return _interval; }
        }

        public int Size
        {
            get { return _size; }
        }

        public BandwidthType Type
        {
            get { return _type; }
        }

        public enum BandwidthType
        {
            High,
            Low
        }
    }
}

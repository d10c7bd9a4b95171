using System;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Common.MonitorTypes;
using NordeDor.Demonstration;
using NordeDor.ElviLio.Monitor;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The student's side of the teacher's real-time view of this PC (frmMonitor2, frmRCReceiver):
    /// frames of the screen, made as a demonstration broadcaster makes them, for as long as the
    /// teacher keeps the view alive.
    /// </summary>
    public partial class NordeDorMonitor2
    {
        /// <summary>
        /// The view being sent (the teacher's MCR_RC_START), or null.
        /// </summary>
        private MonitorEventRCStart realTime;
        /// <summary>
        /// When the view started or the teacher's last keep-alive came in.
        /// </summary>
        private DateTime lastKeepAlive;

        /// <summary>
        /// Starts sending the screen to the teacher that asked, in place of any view being sent.
        /// </summary>
        private void StartRealTime(Guid toWho, MonitorEventRCStart start)
        {
            lastKeepAlive = DateTime.Now;
            realTime = start;
            mcr.SetRCSpeed(start.nRCSpeed);
            mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RS_START, null));
            Thread frames = new Thread(() => SendFrames(toWho, start));
            frames.Name = "RealTimeView";
            frames.IsBackground = true;
            frames.Start();
        }

        /// <summary>
        /// A frame every nRCSpeed milliseconds, tagged with the view's id, until the view is
        /// stopped or replaced, the session ends or the keep-alives lapse; then MCR_RS_END. The
        /// keep-alives lapse after twice their threshold less a second, the allowance frmMonitor2
        /// gives their answers (29 s for its 15).
        /// </summary>
        private void SendFrames(Guid toWho, MonitorEventRCStart start)
        {
            NordeDorDemonstration screen = new NordeDorDemonstration(DemoParent.Receiver, new DemonstrationBaseFactory(), false);
            TimeSpan lapse = TimeSpan.FromSeconds(start.nKeepAliveThresh * 2 - 1);
            try
            {
                screen.initBroadcasting();
                while (realTime == start && DateTime.Now - lastKeepAlive <= lapse)
                {
                    MonitorEventRCFrame frame = new MonitorEventRCFrame();
                    frame.VSID = start.VSID;
                    frame.scrnBounds = Screen.PrimaryScreen.Bounds;
                    screen.DisplaySettingsChanged(frame.scrnBounds);
                    frame.rcFrame = screen.createFrame(NordeDorDemonstration.BandwidthHigh);
                    if (mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RS_FRAME, frame)) != 0)
                        break;
                    Thread.Sleep(mcr.RCSpeed);
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e, Errors.ERR_MCR_RCFRAME_EX);
            }
            screen.stopBroadcasting();
            Interlocked.CompareExchange(ref realTime, null, start);
            mcr.ClearRCSpeed();
            mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RS_END, null));
        }

        /// <summary>
        /// The keep-alive goes back as it came (its id and the time the teacher sent it), which is
        /// what frmMonitor2 checks.
        /// </summary>
        private void AnswerKeepAlive(Guid toWho, MonitorEventRCKeepAlive keepAlive)
        {
            lastKeepAlive = DateTime.Now;
            MonitorEventRCKeepAliveAck ack = new MonitorEventRCKeepAliveAck();
            ack.keepAlive = keepAlive;
            mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE_ACK, ack));
        }

        /// <summary>
        /// Ends the view being sent (its frame loop sends MCR_RS_END); false when none was.
        /// </summary>
        private bool StopRealTime()
        {
            return Interlocked.Exchange(ref realTime, null) != null;
        }

        /// <summary>
        /// The teacher restarts its view and asks again with a new view id once MCR_RS_RR_ACK
        /// answers. The restart reaches every workstation when the teacher no longer holds the
        /// request's id, so only the one sending a view answers.
        /// </summary>
        private void RestartRealTime(Guid toWho)
        {
            if (StopRealTime())
                mcr.SendMessage(new MCRMessageData(toWho, (int)MCR_COMMAND_TYPE.MCR_RS_RR_ACK, null));
        }
    }
}

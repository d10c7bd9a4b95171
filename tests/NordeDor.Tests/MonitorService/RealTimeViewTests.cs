using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Common.MonitorTypes;
using NordeDor.ElviLio.Monitor;
using NordeDor.Interop;
using Xunit;

namespace NordeDor.Tests.MonitorService
{
    /// <summary>
    /// The teacher's real-time view of the student's screen and its remote control, sent as the
    /// teacher's monitor window sends them, through NordeDorMonitor2.
    /// </summary>
    [Collection("Monitor service")]
    public class RealTimeViewTests : IClassFixture<MonitoredWorkstation>
    {
        readonly MonitoredWorkstation pc;

        public RealTimeViewTests(MonitoredWorkstation pc)
        {
            this.pc = pc;
            Assert.NotEqual(Guid.Empty, pc.Wks);
        }

        bool Got(MCR_COMMAND_TYPE command, Func<MCRMessageData, bool> which)
        {
            return pc.Teacher.Received(m => m.nMCRCommand == (int)command && m.gFromWho == pc.Wks && which(m));
        }

        [Fact]
        public void AViewStartBringsFramesOfTheStudentsScreenUntilStopped()
        {
            Guid view = Guid.NewGuid();
            Assert.Equal(0, pc.Teacher.Mcr.SendMessage(new MCRMessageData(pc.Wks, (int)MCR_COMMAND_TYPE.MCR_RC_START, new MonitorEventRCStart(600, 15, view))));

            Assert.True(Wait.For(() => Got(MCR_COMMAND_TYPE.MCR_RS_START, m => true), 30));
            Func<MCRMessageData, bool> ofView = m => ((MonitorEventRCFrame)m.oData).VSID == view;
            Assert.True(Wait.For(() => Got(MCR_COMMAND_TYPE.MCR_RS_FRAME, ofView), 30));
            MonitorEventRCFrame frame;
            lock (pc.Teacher.Messages)
                frame = (MonitorEventRCFrame)pc.Teacher.Messages.First(m => m.nMCRCommand == (int)MCR_COMMAND_TYPE.MCR_RS_FRAME && ofView(m)).oData;
            Assert.Equal(Screen.PrimaryScreen.Bounds, frame.scrnBounds);
            using (Image screen = Image.FromStream(new MemoryStream(frame.rcFrame.theImage)))
                Assert.Equal(Screen.PrimaryScreen.Bounds.Size, screen.Size);

            // The keep-alive comes back with its id and the time the teacher's MCRClass sent it.
            DateTime sent = DateTime.Now;
            Assert.Equal(0, pc.Teacher.Mcr.SendMessage(new MCRMessageData(pc.Wks, (int)MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE, new MonitorEventRCKeepAlive { KeepAliveId = 7 })));
            Assert.True(Wait.For(() => Got(MCR_COMMAND_TYPE.MCR_RC_KEEP_ALIVE_ACK, m => ((MonitorEventRCKeepAliveAck)m.oData).keepAlive.KeepAliveId == 7
                && ((MonitorEventRCKeepAliveAck)m.oData).keepAlive.TimeSent >= sent), 30));

            Assert.Equal(0, pc.Teacher.Mcr.SendMessage(new MCRMessageData(pc.Wks, (int)MCR_COMMAND_TYPE.MCR_REALTIME_SST, null)));
            Assert.True(Wait.For(() => Got(MCR_COMMAND_TYPE.MCR_RS_END, m => true), 30));
        }

        [Fact]
        public void ARemoteControlPacketReachesTheInputCall()
        {
            int before = InputCallsLogged();
            MonitorEventRCInputPackage packet = new MonitorEventRCInputPackage();
            packet.inputs.Add(new RCINPUT { type = InputType.mouse, m = new MOUSEINPUT { dx = 32768, dy = 32768, dwFlags = 0x8001 } });
            packet.inputs.Add(new RCINPUT { type = InputType.keyboard, k = new KEYBDINPUT { wVk = 0x41 } });

            Assert.Equal(0, pc.Teacher.Mcr.SendMessage(new MCRMessageData(pc.Wks, (int)MonitorEventType.RS_RC_INPUT, packet)));

            // Off Windows user32's SendInput can't be loaded: its failure, in the log, shows the
            // packet got to the call.
            Assert.True(Wait.For(() => InputCallsLogged() > before, 30));
        }

        /// <summary>
        /// How many failed SendInput calls today's logs hold.
        /// </summary>
        static int InputCallsLogged()
        {
            int count = 0;
            foreach (string file in Log.getFilesByDate(DateTime.Today, DateTime.Today))
            {
                string plain = file.EndsWith(".dat") ? LogEncryption.DecryptLogFile(file) : file;
                using (StreamReader reader = new StreamReader(new FileStream(plain, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                    count += Regex.Matches(reader.ReadToEnd(), Regex.Escape("KeySender.SendInput(")).Count;
                if (plain != file)
                    File.Delete(plain);
            }
            return count;
        }
    }
}

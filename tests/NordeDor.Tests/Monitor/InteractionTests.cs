using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using Xunit;

namespace NordeDor.Tests.Monitor
{
    /// <summary>
    /// The service (InteractionAppManager) and dkInteraction's side (frmMonitorInteraction serving
    /// InteractionServer at ipc://DySessInteractionApp/IDySvcInteractionApi.rem) in two AppDomains.
    /// </summary>
    public class InteractionFixture : IDisposable
    {
        public readonly StudentSide Student = StudentSide.StartIn("dkInteraction", false);
        public readonly InteractionAppManager Service = new InteractionAppManager(Path.GetTempPath(), new LogService(), true, true);

        /// <summary>
        /// Ends dkInteraction as the service's stop ends it, so later tests' helpers get its port.
        /// </summary>
        public void Dispose()
        {
            StudentSide.EndAsTheServiceStops(Service);
        }
    }

    public class InteractionTests : IClassFixture<InteractionFixture>
    {
        private readonly InteractionFixture fx;

        public InteractionTests(InteractionFixture fx)
        {
            this.fx = fx;
        }

        /// <summary>
        /// Sends the request as the teacher's service does, has the student submit the files on
        /// its window, and returns the group the service raised FilesSubmitted with.
        /// </summary>
        private MonitorEventFileGroup SubmitOnRequest(MonitorFileTransfer request, string[] files, out string shownMessage)
        {
            MonitorEventFileGroup received = null;
            ManualResetEvent submitted = new ManualResetEvent(false);
            InteractionAppManager.FilesSubmittedHandler handler = (MonitorEventFileGroup group, out int rc) =>
            {
                received = group;
                rc = 0;
                submitted.Set();
            };
            fx.Service.FilesSubmitted += handler;
            try
            {
                fx.Service.handleFileTransferState(new MonitorEventWksState { oFileTransfer = request });
                shownMessage = fx.Student.SubmitFileRequest(request.UniqueID, files);
                Assert.True(submitted.WaitOne(20000));
                return received;
            }
            finally
            {
                fx.Service.FilesSubmitted -= handler;
            }
        }

        [Fact]
        public void FileRequest_StudentSubmitsFiles_FilesSubmittedCarriesThem()
        {
            string dir = Path.Combine(Path.GetTempPath(), "monitor-files-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string essay = Path.Combine(dir, "essay.txt"), notes = Path.Combine(dir, "notes.txt");
            File.WriteAllText(essay, "my essay");
            File.WriteAllText(notes, "my notes");
            try
            {
                MonitorFileTransfer request = new MonitorFileTransfer("Ms Teacher", "Biology", "Send your essay", 100000);
                string message;
                MonitorEventFileGroup received = SubmitOnRequest(request, new[] { essay, notes }, out message);

                Assert.Equal("Send your essay", message);
                Assert.Equal(request.UniqueID, received.RequestID);
                Assert.False(received.UserCanceledRequest);
                List<string> names = received.Files.ConvertAll(f => f.FileName);
                names.Sort();
                Assert.Equal(new[] { "essay.txt", "notes.txt" }, names);
                Assert.Equal(16, received.TotalLength);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void FileRequest_FolderDroppedWithAFile_TheFileIsStillSubmitted()
        {
            string dir = Path.Combine(Path.GetTempPath(), "monitor-folder-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(dir, "folder"));
            string essay = Path.Combine(dir, "essay.txt");
            File.WriteAllText(essay, "my essay");
            try
            {
                string message;
                MonitorEventFileGroup received = SubmitOnRequest(new MonitorFileTransfer("Ms Teacher", "Biology", "Send it", 100000),
                    new[] { Path.Combine(dir, "folder"), essay }, out message);
                Assert.Equal(new[] { "essay.txt" }, received.Files.ConvertAll(f => f.FileName));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void Demonstration_FrameWithPicture_IsShownInTheReceiverWindow()
        {
            byte[] picture;
            using (Bitmap bmp = new Bitmap(40, 30))
            using (MemoryStream ms = new MemoryStream())
            {
                bmp.Save(ms, ImageFormat.Png);
                picture = ms.ToArray();
            }
            try
            {
                Assert.Equal(0, fx.Service.HandleDemoModeCommand(new MonitorDemoMode(NordeDor.ElviLio.Monitor.CmdType.Start, 100, 1000, 800, 600, "teach", "teach", 0)));
                Assert.Equal(0, fx.Service.HandleFrame(new Frame(picture, 10, 10, 0)));
                Assert.Equal(new Size(40, 30), fx.Student.DemonstrationPicture());
            }
            finally
            {
                fx.Service.HandleDemoModeCommand(new MonitorDemoMode(NordeDor.ElviLio.Monitor.CmdType.Stop));
            }
        }

        [Fact]
        public void Chat_TeacherMessageShown_StudentAnswerReachesService()
        {
            List<MonitorChat> fromStudent = null;
            ManualResetEvent answered = new ManualResetEvent(false);
            InteractionAppManager.ChatMessagesSubmittedHandler handler = messages =>
            {
                fromStudent = messages;
                answered.Set();
            };
            fx.Service.messagesSubmitted += handler;
            try
            {
                // Chat state 1: the student may write to everybody.
                MonitorEventWksState state = new MonitorEventWksState { chatState = 1, sDuserId = "stud", sFName = "Dent, Stu" };
                MonitorChatData data = new MonitorChatData { userName = "stud", userFullName = "Dent, Stu", chatState = 1, gnodeid = Guid.NewGuid() };
                Assert.Equal(0, fx.Service.HandleChatState(state, data));
                fx.Service.HandleChatMessage(new MonitorChat("teach", "", "Teacher", "", "", "", "Open chapter 3", "", true, SCode.All));

                Assert.Contains("Open chapter 3", fx.Student.ChatMessages(2));
                fx.Student.SendChat("Done with chapter 3");

                Assert.True(answered.WaitOne(20000));
                MonitorChat answer = fromStudent[0];
                Assert.Equal("Done with chapter 3", answer.ChatMessage);
                Assert.Equal("stud", answer.SenderName);
                Assert.Equal(SCode.All, answer.SendCode);
            }
            finally
            {
                fx.Service.messagesSubmitted -= handler;
                fx.Service.SetMessageTimer(false);
            }
        }
    }
}

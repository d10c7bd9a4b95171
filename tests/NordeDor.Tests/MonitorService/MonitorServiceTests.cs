using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Common.MonitorTypes;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Monitor;
using NordeDor.Host.Interface;
using NordeDor.Monitor;
using NordeDor.Tests.Communication;
using Xunit;

namespace NordeDor.Tests.MonitorService
{
    /// <summary>
    /// The service's start and stop (ServiceInterface, as IntOnSrv calls it) against the server
    /// stand-in, seen from a teacher monitoring the student's class.
    /// </summary>
    [Collection("Monitor service")]
    public class ServiceStartTests
    {
        [Fact]
        public void TheStartedServiceShowsUpToTheTeacherAsAMonitoredWorkstationAndWhenStoppedLeavesAndEndsItsHelper()
        {
            using (StandInServer server = new StandInServer())
            using (new StudentSignedOn("student1"))
            using (Teacher teacher = new Teacher(server))
            {
                HelperProgram interaction = HelperProgram.Start("dkInteraction.exe");
                ServiceInterface.DoStart();
                try
                {
                    Assert.True(Wait.For(() => teacher.Workstation("student1") != Guid.Empty, 45));
                    Assert.True(Wait.For(() => teacher.Received(m => m.nMCRCommand == MonitorCommand.WKS_UPDATE_STATE
                        && ((MonitorEventWksState)m.oData).sDuserId == "student1"), 15));
                }
                finally
                {
                    ServiceInterface.DoStop();
                }
                Assert.Equal(Guid.Empty, teacher.Workstation("student1"));
                Assert.True(interaction.Ended(10), "dkInteraction did not end");
            }
        }
    }

    /// <summary>
    /// A teacher who stops monitoring the class and starts again.
    /// </summary>
    [Collection("Monitor service")]
    public class MonitorRestartTests
    {
        [Fact]
        public void TheStudentsPCJoinsTheTeachersNextMonitorSessionItsStateArrivesAndFilesHandedInReachTheNewSession()
        {
            using (StandInServer server = new StandInServer())
            using (new StudentSignedOn("student1"))
            using (Teacher teacher = new Teacher(server))
            {
                HelperProgram interaction = HelperProgram.Start("dkInteraction.exe");
                MonitorFileTransfer request = new MonitorFileTransfer("Tess Teacher", "Biology", "Hand in your lab report", 1000000);
                string report = Path.Combine(server.DataDir, "report.txt");
                File.WriteAllText(report, "ATP is made in the mitochondria.");
                ServiceInterface.DoStart();
                try
                {
                    Assert.True(Wait.For(() => teacher.Workstation("student1") != Guid.Empty, 45));
                    // The first session's teacher is heard from (its thumbnail request, answered).
                    Guid wks = teacher.Workstation("student1");
                    Assert.Equal(0, teacher.Mcr.SendMessage(new MCRMessageData(wks, (int)MCRMessageData.MessageType.UPDATE_AGENT, null)));
                    Assert.True(Wait.For(() => teacher.Received(m => m.nMCRCommand == (int)MCR_COMMAND_TYPE.MCR_RETURN_THUMB), 30));
                    Assert.Equal(0, teacher.Mcr.StopMCR());
                    lock (teacher.Messages)
                        teacher.Messages.Clear();
                    teacher.StartsMonitoring();
                    Assert.Equal(0, teacher.Mcr.SetFileReceive(request, null));
                    Assert.True(Wait.For(() => teacher.Workstation("student1") != Guid.Empty, 30));
                    Assert.True(Wait.For(() => teacher.Received(m => m.nMCRCommand == MonitorCommand.WKS_UPDATE_STATE
                        && ((MonitorEventWksState)m.oData).sDuserId == "student1"), 15));

                    // Handed in before the new session's teacher is heard from: they go to it, not the first.
                    Assert.True(Wait.For(() => interaction.FileRequest() == request.UniqueID + " Hand in your lab report", 30));
                    interaction.StudentHandsIn(new[] { report });
                    interaction.StudentAnswers(DialogResult.Yes);
                    Assert.Equal(0, teacher.Mcr.SendMessage(new MCRMessageData(wks, (int)MCRMessageData.MessageType.UPDATE_AGENT, null)));
                    Assert.True(Wait.For(() => teacher.Received(m => m.nMCRCommand == MonitorCommand.SEND_FILEGROUP && m.gFromWho == wks
                        && ((MonitorEventFileGroup)m.oData).RequestID == request.UniqueID), 30));
                }
                finally
                {
                    ServiceInterface.DoStop();
                    Assert.True(interaction.Stop(), "dkInteraction did not end");
                }
            }
        }
    }

    /// <summary>
    /// A student PC that joins the monitor session after the teacher asked the class for files.
    /// </summary>
    [Collection("Monitor service")]
    public class LateWorkstationTests
    {
        [Fact]
        public void AFileRequestMadeBeforeThePCJoinedIsHandedInToTheTeacherOnceTheTeacherIsHeardFrom()
        {
            using (StandInServer server = new StandInServer())
            using (new StudentSignedOn("student1"))
            using (Teacher teacher = new Teacher(server))
            {
                HelperProgram interaction = HelperProgram.Start("dkInteraction.exe");
                MonitorFileTransfer request = new MonitorFileTransfer("Tess Teacher", "Biology", "Hand in your lab report", 1000000);
                string report = Path.Combine(server.DataDir, "report.txt");
                File.WriteAllText(report, "ATP is made in the mitochondria.");
                Assert.Equal(0, teacher.Mcr.SetFileReceive(request, null));
                ServiceInterface.DoStart();
                try
                {
                    // The request comes with the attach, before any message from the teacher.
                    Assert.True(Wait.For(() => interaction.FileRequest() == request.UniqueID + " Hand in your lab report", 45));
                    Guid wks = teacher.Workstation("student1");
                    interaction.StudentHandsIn(new[] { report });
                    interaction.StudentAnswers(DialogResult.Yes);

                    // The teacher's monitor asks its workstations for thumbnails every minute.
                    Assert.Equal(0, teacher.Mcr.SendMessage(new MCRMessageData(wks, (int)MCRMessageData.MessageType.UPDATE_AGENT, null)));
                    Assert.True(Wait.For(() => teacher.Received(m => m.nMCRCommand == MonitorCommand.SEND_FILEGROUP && m.gFromWho == wks
                        && ((MonitorEventFileGroup)m.oData).RequestID == request.UniqueID), 30));
                }
                finally
                {
                    ServiceInterface.DoStop();
                    Assert.True(interaction.Stop(), "dkInteraction did not end");
                }
            }
        }
    }

    /// <summary>
    /// A student PC monitored by the teacher: the service started as IntOnSrv starts it, its helper
    /// programs running in the student's session.
    /// </summary>
    public sealed class MonitoredWorkstation : IDisposable
    {
        public readonly StandInServer Server = new StandInServer();
        readonly StudentSignedOn student = new StudentSignedOn("student1");
        public readonly HelperProgram Interaction = HelperProgram.Start("dkInteraction.exe");
        public readonly HelperProgram ModernUI = HelperProgram.Start("fenvoRia.exe");
        public readonly Teacher Teacher;
        public readonly Guid Wks;

        public MonitoredWorkstation()
        {
            Teacher = new Teacher(Server);
            ServiceInterface.DoStart();
            Wait.For(() => Teacher.Workstation("student1") != Guid.Empty, 45);
            Wks = Teacher.Workstation("student1");
        }

        public void Dispose()
        {
            try
            {
                ServiceInterface.DoStop();
                Assert.True(Interaction.Stop(), "dkInteraction did not end");
                Assert.True(ModernUI.Stop(), "fenvoRia did not end");
            }
            finally
            {
                Teacher.Dispose();
                student.Dispose();
                Server.Dispose();
            }
        }
    }

    /// <summary>
    /// Teacher commands through NordeDorMonitor2 to the feature that carries them out.
    /// </summary>
    [Collection("Monitor service")]
    public class MonitorCommandTests : IClassFixture<MonitoredWorkstation>
    {
        readonly MonitoredWorkstation pc;

        public MonitorCommandTests(MonitoredWorkstation pc)
        {
            this.pc = pc;
            Assert.NotEqual(Guid.Empty, pc.Wks);
        }

        ArrayList ThisWorkstation()
        {
            return new ArrayList { pc.Wks };
        }

        [Fact]
        public void AUrlWhitelistForTheWorkstationReachesTheAgentsUrlController()
        {
            URLWhiteList list = new URLWhiteList();
            list.urls.Add(new UrlEntry { strUrlName = "example.org" });
            list.urls.Add(new UrlEntry { strUrlName = "*.example.org" });

            // Plan state 2: only the listed sites may be visited.
            Assert.Equal(0, pc.Teacher.Mcr.SetUrlBlocking("Research", (int)Definitions.URLFilter.Deny, list, ThisWorkstation(), new ProgramList()));

            Assert.True(Wait.For(() => pc.ModernUI.UrlWhitelist().SequenceEqual(new[] { "example.org", "*.example.org" }), 30));
        }

        [Fact]
        public void AFileRequestFromTheTeacherReachesTheStudentAndTheHandedInFileReachesTheTeacher()
        {
            MonitorFileTransfer request = new MonitorFileTransfer("Tess Teacher", "Biology", "Hand in your lab report", 1000000);
            string report = Path.Combine(pc.Server.DataDir, "report.txt");
            File.WriteAllText(report, "ATP is made in the mitochondria.");

            Assert.Equal(0, pc.Teacher.Mcr.SetFileReceive(request, ThisWorkstation()));
            Assert.True(Wait.For(() => pc.Interaction.FileRequest() == request.UniqueID + " Hand in your lab report", 30));

            pc.Interaction.StudentHandsIn(new[] { report });
            pc.Interaction.StudentAnswers(DialogResult.Yes);
            Assert.True(Wait.For(() => pc.Teacher.Received(m => m.nMCRCommand == MonitorCommand.SEND_FILEGROUP && m.gFromWho == pc.Wks
                && ((MonitorEventFileGroup)m.oData).RequestID == request.UniqueID && ((MonitorEventFileGroup)m.oData).DUserID == "student1"
                && ((MonitorEventFileGroup)m.oData).Files.Single().FileName == "report.txt"), 30));

            // The upload's progress reached the request window: it reports the files submitted and closes.
            pc.Interaction.StudentAnswers(DialogResult.OK);
            Assert.True(Wait.For(() => pc.Interaction.FileRequest() == null, 30));
        }

        [Fact]
        public void AChatMessageFromTheTeacherReachesTheStudentAndTheAnswerComesBack()
        {
            Assert.Equal(0, pc.Teacher.Mcr.MCRSetChatState(1));
            MonitorChat question = new MonitorChat("teacher", "", "Tess Teacher", "student1", pc.Wks.ToString(), "Sam Student",
                "Which organelle makes ATP?", "", true, SCode.Participant);
            Assert.True(Wait.For(() => pc.Interaction.ChatTexts().Count > 0, 30));

            Assert.Equal(0, pc.Teacher.Mcr.SendMessage(new MCRMessageData(pc.Wks, (int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE, question)));
            Assert.True(Wait.For(() => pc.Interaction.ChatTexts().Contains("Which organelle makes ATP?"), 30));

            pc.Interaction.StudentSays("The mitochondria");
            Assert.True(Wait.For(() => pc.Teacher.Received(m => m.nMCRCommand == (int)MCR_COMMAND_TYPE.MCR_CHAT_MESSAGE
                && ((MonitorChat)m.oData).ChatMessage == "The mitochondria" && ((MonitorChat)m.oData).SenderID == pc.Wks.ToString()), 30));
        }
    }
}

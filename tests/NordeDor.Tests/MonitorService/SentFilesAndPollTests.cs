using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Windows.Forms;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Monitor;
using Xunit;

namespace NordeDor.Tests.MonitorService
{
    /// <summary>
    /// Files the teacher sends and the teacher's monitor poll, through NordeDorMonitor2 to the
    /// student in dkInteraction and back to the teacher.
    /// </summary>
    [Collection("Monitor service")]
    public class SentFilesAndPollTests : IClassFixture<MonitoredWorkstation>
    {
        readonly MonitoredWorkstation pc;

        public SentFilesAndPollTests(MonitoredWorkstation pc)
        {
            this.pc = pc;
            Assert.NotEqual(Guid.Empty, pc.Wks);
        }

        [Fact]
        public void AFileTheTeacherSendsLandsWhereTheTeacherChoseAndTheStudentIsTold()
        {
            string handout = Path.Combine(pc.Server.DataDir, "handout.txt");
            File.WriteAllText(handout, "Cells divide by mitosis.");
            // The custom destination of frmFileTransfer.
            string folder = Path.Combine(pc.Server.DataDir, "From the teacher");
            MonitorEventFileGroup group = new MonitorEventFileGroup();
            group.Add(new MonitorEventFile("handout.txt", handout, folder, (int)new FileInfo(handout).Length));
            long sentBytes = 0;
            int sentFiles = 0;
            bool cancelled = false;

            Assert.Equal(0, pc.Teacher.Mcr.MCRSendFileGroup(group, new ArrayList { pc.Wks }, ref sentBytes, ref sentFiles, ref cancelled, 2, Guid.Empty));

            string received = Path.Combine(folder, "handout.txt");
            Assert.True(Wait.For(() => File.Exists(received) && File.ReadAllText(received) == "Cells divide by mitosis.", 30));
            pc.Interaction.StudentAnswers(DialogResult.OK);
        }

        [Fact]
        public void APollIsShownToTheStudentAndTheChosenAnswerReachesTheTeachersTally()
        {
            DPoll poll = new DPoll { Question = "Where is ATP made?" };
            poll.SetAnswer("A", "Nucleus");
            poll.SetAnswer("B", "Mitochondria");

            Assert.Equal(0, pc.Teacher.Mcr.SetPoll(new MonitorPoll { UniqueID = Guid.NewGuid(), Poll = poll }));
            Assert.True(Wait.For(() => string.Join("|", pc.Interaction.PollTexts()) == "Where is ATP made?|A )   Nucleus|B )   Mitochondria", 30));

            pc.Interaction.StudentPicks("B )   Mitochondria");
            DataTable tally = null;
            Assert.True(Wait.For(() =>
            {
                DataSet ds = new DataSet();
                tally = pc.Teacher.Mcr.GetPollAnswers50(ref ds) == 0 && ds.Tables.Count > 0 ? ds.Tables[0] : null;
                return tally != null && tally.Rows.Count > 0;
            }, 30));
            // What frmPollingBase reads: one row per answer with its Answer and Count.
            Assert.Equal("B", tally.Rows[0]["Answer"]);
            Assert.Equal("1", tally.Rows[0]["Count"].ToString());
            Assert.Equal(1, tally.Rows.Count);
        }
    }
}

using System;
using System.Collections;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using NordeDor.Common;
using NordeDor.Communication;
using Xunit;

namespace NordeDor.Tests.Communication
{
    /// <summary>
    /// Runs the central server stand-in (NordeDorServerStandIn.exe from the build's bin folder) on
    /// a free port of 127.0.0.1 with a fresh data folder, for as long as the tests of a class need
    /// it, and points the clients' settings file at it.
    /// </summary>
    public sealed class StandInServer : IDisposable
    {
        public readonly int Port;
        public readonly string DataDir = Path.Combine(Path.GetTempPath(), "ndsrv-tests-" + Guid.NewGuid().ToString("N"));
        public readonly string SettingsFile;
        readonly string otherSettingsFile = NordeDorSettings.FileName;
        readonly Process process;

        public StandInServer()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Directory.CreateDirectory(DataDir);
            SettingsFile = Path.Combine(DataDir, "dexter.dat");
            NordeDorSettings.FileName = SettingsFile;
            string address = "http://127.0.0.1:" + Port;
            new NordeDorSettings { Server = "127.0.0.1", Port = Port, ShortName = "demo",
                LogServiceUrl = address + "/dylogservice/NordeDorLogger.asmx", AppCatalogUrl = address + "/v1/" }.Save();

            string exe = Built("NordeDorServerStandIn.exe");
            string args = Port + " \"" + DataDir + "\"";
            bool mono = Type.GetType("Mono.Runtime") != null;
            process = Process.Start(new ProcessStartInfo(mono ? "mono" : exe, mono ? "\"" + exe + "\" " + args : args)
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
            process.OutputDataReceived += (s, e) => { };
            process.ErrorDataReceived += (s, e) => { };
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (new TcpClient("127.0.0.1", Port))
                        return;
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
            throw new InvalidOperationException("the server stand-in did not start");
        }

        /// <summary>
        /// The program of that name in the bin folder of the nearest folder above the tests.
        /// </summary>
        static string Built(string name)
        {
            for (DirectoryInfo d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); d != null; d = d.Parent)
            {
                string path = Path.Combine(Path.Combine(d.FullName, "bin"), name);
                if (File.Exists(path))
                    return path;
            }
            throw new FileNotFoundException("not built", name);
        }

        /// <summary>
        /// A client with the settings that point at the stand-in.
        /// </summary>
        public MessageClass Client()
        {
            NordeDorSettings.FileName = SettingsFile;
            return new MessageClass(NordeDorSettings.Load());
        }

        public void Dispose()
        {
            process.Kill();
            process.WaitForExit();
            NordeDorSettings.FileName = otherSettingsFile;
            Directory.Delete(DataDir, true);
        }
    }

    /// <summary>
    /// MessageClass requests against the server stand-in and the users and class of its data file.
    /// </summary>
    public class ServerRequestTests : IClassFixture<StandInServer>
    {
        readonly StandInServer server;

        public ServerRequestTests(StandInServer server)
        {
            this.server = server;
            NordeDorSettings.FileName = server.SettingsFile;
        }

        MessageClass SignOn(string user, string password, out UserInfo info)
        {
            MessageClass srv = server.Client();
            info = new UserInfo();
            UserPreferences prefs = null;
            string motd = "";
            Assert.Equal(0, srv.SignOn("demo", user, password, ref info, true, ref prefs, ref motd));
            return srv;
        }

        static Guid BiologyClass(MessageClass srv, UserInfo info)
        {
            DataSet ds = new DataSet();
            Assert.Equal(0, srv.GetCVActiveClasses(info.gNodeID, ref ds));
            return new Guid((string)ds.Tables["DEX"].Select("NAME = 'Biology'").Single()["DCLASSID"]);
        }

        [Fact]
        public void SignOnWithAUserOfTheDataFileSucceedsAndNoLicenceIsGranted()
        {
            UserInfo info;
            MessageClass srv = SignOn("teacher", "teacher1", out info);

            Assert.NotEqual(Guid.Empty, info.gNodeID);
            Assert.Equal("Tess", info.strFirstName);
            Assert.True(srv.ServerVersionNumber >= 5040100);
            Assert.False(srv.bVision || srv.bMonitor || srv.bMonitorPlus || srv.bAudioCapture);
            Assert.Equal(0, srv.SignOff(info.gNodeID, null));
        }

        [Fact]
        public void SignOnWithAWrongPasswordFailsWithTheServersCode()
        {
            UserInfo info = new UserInfo();
            UserPreferences prefs = null;
            string motd = "";
            Assert.Equal(Errors.WARN_INVALID_PASSWORD, server.Client().SignOn("demo", "student1", "wrong", ref info, true, ref prefs, ref motd));
        }

        [Fact]
        public void SignedUpUserSignsOnAndChangesThePassword()
        {
            Assert.Equal(0, server.Client().SignUpUser("demo", "newkid", "Kid", "New", "", "first1", "kid@school.example", "77", 0));
            UserInfo info;
            MessageClass srv = SignOn("newkid", "first1", out info);
            Assert.Equal(Errors.ERR_INVALID_OLD_ZFIELD, srv.ChangePassword(info.gNodeID, "wrong", "second2"));
            Assert.Equal(0, srv.ChangePassword(info.gNodeID, "first1", "second2"));
            SignOn("newkid", "second2", out info);
        }

        [Fact]
        public void NotebookSavedInChunksComesBackWhole()
        {
            UserInfo info;
            MessageClass srv = SignOn("student1", "student1", out info);
            Guid cls = BiologyClass(srv, info);
            string notebook = "<NORDEDOR_NB50>" + new string('x', 250000) + "\u00e9</NORDEDOR_NB50>";

            Assert.Equal(0, srv.SaveNoteBook(info.gNodeID, cls, "Cells", notebook, 0, null));
            string version = "", back = "";
            Assert.Equal(0, srv.GetNoteBook(info.gNodeID, cls, "Cells", false, ref version, ref back));
            Assert.Equal(notebook, back);
        }

        [Fact]
        public void ImageSavedInPacketsComesBackAndIsFoundByChecksum()
        {
            UserInfo info;
            MessageClass srv = SignOn("teacher", "teacher1", out info);
            byte[] image = Enumerable.Range(0, 250000).Select(i => (byte)i).ToArray();
            Guid id = Guid.NewGuid();

            Assert.Equal(0, srv.SaveImage(info.gNodeID, image, 1234, 20, 30, id));
            byte[] back = null;
            Assert.Equal(0, srv.GetImage(info.gNodeID, id, ref back));
            Assert.Equal(image, back);
            Guid found = Guid.Empty;
            bool exists = false;
            Assert.Equal(0, srv.DoesImageExist(info.gNodeID, 1234, 20, 30, image.Length, ref found, ref exists));
            Assert.True(exists);
            Assert.Equal(id, found);
        }

        [Fact]
        public void SessionItemSentByTheTeacherReachesAJoinedStudentOnly()
        {
            UserInfo t, s;
            MessageClass teacher = SignOn("teacher", "teacher1", out t);
            MessageClass student = SignOn("student2", "student2", out s);
            Guid cls = BiologyClass(teacher, t);
            int type = 0, role = 0, send = 0, receive = 0, mid = 0;
            Assert.Equal(0, teacher.SessionControl(t.gNodeID, cls, ref type, ref role, ref send, ref receive, ref mid, 16));
            Assert.Equal(UserType.TEACHER, type);
            Assert.Equal(0, student.SessionControl(s.gNodeID, cls, ref type, ref role, ref send, ref receive, ref mid, 17));

            Queue toTeacher = new Queue(), toStudent = new Queue();
            bool inSession = false;
            string err = "";
            int teacherMid = mid, studentMid = mid;
            Assert.Equal(0, teacher.SessionDataSend(t.gNodeID, cls, ref teacherMid, ref inSession, 1,
                new StringBuilder("<OBJ><SDAT PNUM=\"1\"><CHAT MESS=\"hello\" /></SDAT></OBJ>"), ref toTeacher, ref err, 0));
            Assert.Equal(0, student.SessionDataSend(s.gNodeID, cls, ref studentMid, ref inSession, 0, new StringBuilder(), ref toStudent, ref err, 0));

            Assert.True(inSession);
            Assert.Empty(toTeacher);
            Assert.Contains("MESS=\"hello\"", (string)Assert.Single(toStudent));
            Assert.Equal(teacherMid, studentMid);

            Assert.Equal(0, teacher.SessionControl(t.gNodeID, cls, ref type, ref role, ref send, ref receive, ref mid, 19));
            Assert.Equal(0, student.SessionDataSend(s.gNodeID, cls, ref studentMid, ref inSession, 0, new StringBuilder(), ref toStudent, ref err, 0));
            Assert.False(inSession);
        }

        [Fact]
        public void MonitorMessageFromTheTeacherReachesTheAttachedWorkstation()
        {
            UserInfo t;
            MessageClass teacher = SignOn("teacher", "teacher1", out t);
            Guid cls = BiologyClass(teacher, t);
            Guid who = Guid.Empty, mcr = Guid.Empty;
            string lab = "", cl = "", labName = "", className = "";
            int inst = 0, demo = 0, limit = 0, count = 0;
            Assert.Equal(0, teacher.StartMCRPull(t.gNodeID, t.gAuthToken, cls, 0, false, ref who, ref lab, ref cl, ref mcr,
                ref inst, ref demo, ref limit, ref count, ref labName, ref className));

            MessageClass wks = server.Client();
            Guid wid = Guid.Empty, offered = Guid.Empty;
            Assert.Equal(0, wks.GetFreeWksID("student1", "00-11-22-33-44-55", "10.0.0.5", "pc-5", inst, ref wid));
            int command = 0, reason, wksMid = 0, attn = 0, interval = 0;
            string user = "", name = "", full = "", desc = "", apps = "", urls = "", ports = "";
            Assert.Equal(0, wks.MCRControl(wid, Guid.Empty, "student1", "10.0.0.5", 3, 1, inst, ref offered, ref command, ref user, ref name, ref full, out reason));
            Assert.Equal(mcr, offered);
            Assert.Equal(0, wks.MCRAttach(wid, mcr, "student1", 3, 1, inst, ref wksMid, ref name, ref desc, ref attn, ref apps, ref urls, ref interval, ref full, ref ports));

            Queue toTeacher = new Queue(), toWks = new Queue();
            bool inMcr = false;
            int teacherMid = 0;
            Assert.Equal(0, teacher.MCRDataSend(who, t.gAuthToken, 1, mcr, ref teacherMid, ref inMcr, 1,
                "<OBJ TOWHOID=\"" + wid + "\"><MSG TEXT=\"eyes up\" /></OBJ>", ref toTeacher, inst));
            Assert.Equal(0, wks.MCRDataSend(wid, Guid.Empty, 3, mcr, ref wksMid, ref inMcr, 0, "", ref toWks, inst));

            Assert.True(inMcr);
            Assert.Empty(toTeacher);
            Assert.Equal("<MSG TEXT=\"eyes up\" />", (string)Assert.Single(toWks));
            Assert.Equal(0, teacher.StopMCRPull(t.gNodeID, t.gAuthToken, mcr, 0));
        }

        [Fact]
        public void AttendanceSavedOnceADayComesBackPerStudent()
        {
            UserInfo t;
            MessageClass teacher = SignOn("teacher", "teacher1", out t);
            Guid cls = BiologyClass(teacher, t);
            string data = "<ATTENDANCE><DETAIL DUSERID=\"student1\" STATUS=\"2\" /></ATTENDANCE>";

            Assert.Equal(0, teacher.SaveAttendanceDataSimple(t.gNodeID, cls, 0, "notes", data, 4));
            Assert.Equal(Errors.WARN_ATTENDANCE_SIMPLE_EXISTS, teacher.SaveAttendanceDataSimple(t.gNodeID, cls, 0, "notes", data, 4));
            DataSet ds = new DataSet();
            Assert.Equal(0, teacher.GetAttendanceDataSimple(t.gNodeID, cls, Guid.Empty, ref ds));

            DataTable dex = ds.Tables["DEX"];
            Assert.Equal(new[] { "student1", "student2" }, dex.Rows.Cast<DataRow>().Select(r => (string)r["DUSERID"]).OrderBy(u => u));
            Assert.Equal(2, (int)dex.Select("DUSERID = 'student1'")[0]["VISION"]);
            Assert.Equal(0, (int)dex.Select("DUSERID = 'student2'")[0]["VISION"]);
        }

        [Fact]
        public void LogServiceStoresTheChunksInTheOrderTheyCame()
        {
            NordeDorLogServer log = new NordeDorLogServer();
            foreach (string chunk in new[] { "first ", "second" })
            {
                string b64 = Convert.ToBase64String(Encoding.ASCII.GetBytes(chunk));
                string reply = log.NordeDorLog("<LOGDATA><sFileName>a.lyz</sFileName><sDirectory>srv__demo__1</sDirectory><nChunkBytesRead>"
                    + chunk.Length + "</nChunkBytesRead><sLogChunk>" + b64 + "</sLogChunk></LOGDATA>");
                Assert.Contains("<retCode>0</retCode>", reply);
            }
            Assert.Equal("first second", File.ReadAllText(Path.Combine(server.DataDir, "logs", "srv__demo__1", "a.lyz")));
        }

        [Fact]
        public void AppCatalogueListsTheBundlesMatchingTheTerm()
        {
            string json = new CloudApiClient().GetApplicationsFromCloud("calc", "127.0.0.1", "demo");
            Assert.Contains("\"calc.exe\"", json);
            Assert.DoesNotContain("writer.exe", json);
        }
    }
}

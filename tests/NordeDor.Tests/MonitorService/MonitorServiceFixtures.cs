using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Communication;
using NordeDor.ElviLio.Monitor;
using NordeDor.Monitor;
using NordeDor.Monitor.Controls;
using NordeDor.Monitor.Features.UrlBlock;
using NordeDor.Tests.Communication;
using Xunit;

namespace NordeDor.Tests.MonitorService
{
    /// <summary>
    /// The service, its helpers and the student's sign-on are machine-wide (registry, IPC port
    /// names), so these classes run alone.
    /// </summary>
    [CollectionDefinition("Monitor service", DisableParallelization = true)]
    public class MonitorServiceCollection
    {
    }

    static class Wait
    {
        public static bool For(Func<bool> done, int seconds)
        {
            for (DateTime end = DateTime.Now.AddSeconds(seconds); DateTime.Now < end; Thread.Sleep(250))
            {
                if (done())
                    return true;
            }
            return done();
        }
    }

    /// <summary>
    /// The student signed on in the client on this machine (NordeDorUser), as the agent reports it.
    /// </summary>
    public sealed class StudentSignedOn : IDisposable
    {
        readonly string before = new NordeDorUser().User;

        public StudentSignedOn(string user)
        {
            new NordeDorUser().User = user;
        }

        public void Dispose()
        {
            new NordeDorUser().User = before;
        }
    }

    /// <summary>
    /// The teacher's side: signed on to the stand-in, monitoring the class Biology through MCRClass,
    /// keeping the messages that reach it.
    /// </summary>
    public sealed class Teacher : IDisposable
    {
        public MCRClass Mcr;
        public readonly List<MCRMessageData> Messages = new List<MCRMessageData>();
        readonly MessageClass srv;
        readonly UserInfo info = new UserInfo();
        readonly Guid biology;

        public Teacher(StandInServer server)
        {
            srv = server.Client();
            UserPreferences prefs = null;
            string motd = "";
            Assert.Equal(0, srv.SignOn("demo", "teacher", "teacher1", ref info, true, ref prefs, ref motd));
            DataSet ds = new DataSet();
            Assert.Equal(0, srv.GetCVActiveClasses(info.gNodeID, ref ds));
            biology = new Guid((string)ds.Tables["DEX"].Select("NAME = 'Biology'").Single()["DCLASSID"]);
            StartsMonitoring();
        }

        /// <summary>
        /// Starts monitoring Biology with a new MCRClass, as frmMonitor2 does.
        /// </summary>
        public void StartsMonitoring()
        {
            Mcr = new MCRClass(Guid.Empty, info.gNodeID, info.gAuthToken, 1, srv);
            Mcr.MonitorEvent += e =>
            {
                if (e.EventType == (int)MonitorEventType.MESSAGE_FROM_SERVER)
                    lock (Messages)
                        Messages.Add((MCRMessageData)e.data);
            };
            string lab = "", cls = "", labName = "", clsName = "";
            Assert.Equal(0, Mcr.StartMCR(biology, 0, false, ref lab, ref cls, ref labName, ref clsName));
        }

        /// <summary>
        /// The id of the monitored workstation of that user, or Guid.Empty.
        /// </summary>
        public Guid Workstation(string user)
        {
            DataSet ds = new DataSet();
            if (Mcr.GetActiveWks(ref ds) != 0 || ds.Tables.Count == 0)
                return Guid.Empty;
            DataRow row = ds.Tables[0].Rows.Cast<DataRow>().FirstOrDefault(r => (string)r["DUSERID"] == user);
            return row == null ? Guid.Empty : new Guid((string)row["WHOID"]);
        }

        public bool Received(Func<MCRMessageData, bool> which)
        {
            lock (Messages)
                return Messages.Any(which);
        }

        public void Dispose()
        {
            Mcr.StopMCR();
            srv.SignOff(info.gNodeID, null, false);
        }
    }

    /// <summary>
    /// A helper program of the agent (dkInteraction.exe, fenvoRia.exe) run with the agent's launch
    /// arguments in an application domain of its own, as its own process would be (its own
    /// remoting channels and statics); it is looked into from there.
    /// </summary>
    public class HelperProgram : MarshalByRefObject
    {
        Thread main;

        public static HelperProgram Start(string exe)
        {
            NordeDor.Tests.Common.MachineKey.Make();
            AppDomain domain = AppDomain.CreateDomain(exe, null, AppDomain.CurrentDomain.SetupInformation);
            HelperProgram helper = (HelperProgram)domain.CreateInstanceAndUnwrap(typeof(HelperProgram).Assembly.FullName, typeof(HelperProgram).FullName);
            helper.Run(exe);
            return helper;
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        void Run(string exe)
        {
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe);
            main = new Thread(() => AppDomain.CurrentDomain.ExecuteAssembly(path, new[] { "cassiusclay", "True" }));
            main.SetApartmentState(ApartmentState.STA);
            main.IsBackground = true;
            main.Start();
            // Served once its window can take calls (OnUiThread invokes on it).
            Assert.True(Wait.For(() => RemotingServerObjAbstract.host is Control ui && ui.IsHandleCreated, 30), exe + " did not start serving");
        }

        /// <summary>
        /// True once the program has ended by itself, within that many seconds.
        /// </summary>
        public bool Ended(int seconds)
        {
            return main.Join(seconds * 1000);
        }

        /// <summary>
        /// Ends the program if the service's stop left it running (true once it has ended): a
        /// dialog a failed test left open holds its main thread, so open dialogs are cancelled,
        /// then the windows still open are closed, until the thread has ended.
        /// </summary>
        public bool Stop()
        {
            for (DateTime end = DateTime.Now.AddSeconds(30); !main.Join(500) && DateTime.Now < end; )
            {
                try
                {
                    List<Form> open = Application.OpenForms.Cast<Form>().Reverse().ToList();
                    Form modal = open.FirstOrDefault(f => f.Modal);
                    if (modal != null)
                        modal.BeginInvoke(new MethodInvoker(() => modal.DialogResult = DialogResult.Cancel));
                    else
                        open.ForEach(f => f.BeginInvoke(new MethodInvoker(f.Close)));
                }
                catch (Exception)
                {
                    // the windows changed meanwhile
                }
            }
            return !main.IsAlive;
        }

        static T OnUiThread<T>(Func<T> f)
        {
            Control ui = (Control)RemotingServerObjAbstract.host;
            return (T)ui.Invoke(f);
        }

        /// <summary>
        /// fenvoRia: the sites its URL controller lets through.
        /// </summary>
        public List<string> UrlWhitelist()
        {
            return new List<string>(UrlBlocker.Instance.Whitelist);
        }

        /// <summary>
        /// dkInteraction: the file request on the student's screen (id and message), or null.
        /// </summary>
        public string FileRequest()
        {
            return OnUiThread(() => frmFileTransferParticipant.instance == null ? null
                : frmFileTransferParticipant.instance.UniqueID + " " + frmFileTransferParticipant.instance.Message);
        }

        /// <summary>
        /// dkInteraction: the student puts the files in the request window's outbox and presses
        /// Submit.
        /// </summary>
        public void StudentHandsIn(string[] files)
        {
            frmFileTransferParticipant form = frmFileTransferParticipant.instance;
            OnUiThread(() => typeof(frmFileTransferParticipant).GetMethod("AddFiles", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(form, new object[] { files }));
            form.BeginInvoke(new MethodInvoker(() => ((Button)typeof(frmFileTransferParticipant)
                .GetField("btnSubmit", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form)).PerformClick()));
        }

        /// <summary>
        /// dkInteraction: the student answers the message box that comes up.
        /// </summary>
        public void StudentAnswers(DialogResult answer)
        {
            Form box = null;
            Assert.True(Wait.For(() => (box = OnUiThread(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal))) != null, 30));
            box.Invoke(new MethodInvoker(() => box.DialogResult = answer));
        }

        /// <summary>
        /// dkInteraction: the texts in the student's chat window.
        /// </summary>
        public List<string> ChatTexts()
        {
            return OnUiThread(() => frmMonitorChat.Instance == null ? new List<string>()
                : frmMonitorChat.Instance.ChatControl.ChatMessages.Select(m => m.ChatMessage).ToList());
        }

        /// <summary>
        /// dkInteraction: the student types a message in the chat window and presses Send.
        /// </summary>
        public void StudentSays(string text)
        {
            OnUiThread(() =>
            {
                MonitorChatWindow chat = frmMonitorChat.Instance.ChatControl;
                ((TextBox)typeof(MonitorChatWindow).GetField("txtMessage", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(chat)).Text = text;
                ((Button)typeof(MonitorChatWindow).GetField("btnSend", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(chat)).PerformClick();
                return 0;
            });
        }

        /// <summary>
        /// dkInteraction: the question and choices of the poll on the student's screen (none when
        /// no poll is up).
        /// </summary>
        public List<string> PollTexts()
        {
            return OnUiThread(() => frmMonitorPoll.instance == null ? new List<string>()
                : frmMonitorPoll.instance.Controls[0].Controls.Cast<Control>().Where(c => c is Label || c is RadioButton).Select(c => c.Text).ToList());
        }

        /// <summary>
        /// dkInteraction: the student picks the poll's choice with this text and presses Submit.
        /// </summary>
        public void StudentPicks(string choice)
        {
            OnUiThread(() =>
            {
                frmMonitorPoll poll = frmMonitorPoll.instance;
                ((RadioButton)poll.Controls[0].Controls.Cast<Control>().Single(c => c.Text == choice)).PerformClick();
                ((Button)typeof(frmMonitorPoll).GetField("btnSubmit", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(poll)).PerformClick();
                return 0;
            });
        }
    }
}

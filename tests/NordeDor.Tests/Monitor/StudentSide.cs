using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Runtime.Remoting;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Monitor;
using NordeDor.Monitor.ModernUI.exe;

namespace NordeDor.Tests.Monitor
{
    /// <summary>
    /// The student's session in its own AppDomain, as a helper program would run it: the host form
    /// (frmMonitorInteraction of dkInteraction, or frmModernUI of fenvoRia) with its IPC server on a
    /// UI thread, and the student's hands on the windows that open there.
    /// </summary>
    public class StudentSide : MarshalByRefObject
    {
        private Form host;

        public static StudentSide StartIn(string name, bool modern)
        {
            NordeDor.Tests.Common.MachineKey.Make();
            AppDomain domain = AppDomain.CreateDomain(name, null, AppDomain.CurrentDomain.SetupInformation);
            StudentSide side = (StudentSide)domain.CreateInstanceAndUnwrap(typeof(StudentSide).Assembly.FullName, typeof(StudentSide).FullName);
            side.Start(modern);
            return side;
        }

        /// <summary>
        /// Ends the helper program the service runs, as the service's stop ends it, so later
        /// tests' helpers get its port.
        /// </summary>
        public static void EndAsTheServiceStops<T>(AppManagerAbstract<T> service) where T : RemotingServerObjAbstract
        {
            RemotingServerObjAbstract helper = null;
            if (service.IsRunning() && service.PrepForLaunch(ref helper))
            {
                try
                {
                    helper.End();
                }
                catch (RemotingException)
                {
                    // the channel End closes is the one this call came in on
                }
            }
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        private void Start(bool modern)
        {
            ManualResetEvent shown = new ManualResetEvent(false);
            Thread ui = new Thread(() =>
            {
                host = modern ? (Form)new frmModernUI() : new frmMonitorInteraction();
                host.Shown += (s, e) => shown.Set();
                Application.Run(host);
            });
            ui.SetApartmentState(ApartmentState.STA);
            ui.IsBackground = true;
            ui.Start();
            if (!shown.WaitOne(20000))
                throw new TimeoutException("host form did not start");
        }

        private static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);
        }

        private static bool WaitFor(Func<bool> condition, int ms)
        {
            for (int waited = 0; !condition(); waited += 100)
            {
                if (waited > ms)
                    return false;
                Thread.Sleep(100);
            }
            return true;
        }

        /// <summary>
        /// Waits for the request's window, drops the files on it, presses Submit and answers the
        /// confirmation with Yes. Returns the request's message as the window shows it.
        /// </summary>
        public string SubmitFileRequest(Guid request, string[] files)
        {
            if (!WaitFor(() => frmFileTransferParticipant.instance != null && frmFileTransferParticipant.instance.UniqueID == request
                && frmFileTransferParticipant.instance.IsHandleCreated, 20000))
                throw new TimeoutException("no file request window");
            frmFileTransferParticipant form = frmFileTransferParticipant.instance;
            string message = (string)form.Invoke(new Func<string>(() => Field<Label>(form, "lblMessage").Text));
            form.Invoke(new MethodInvoker(() => typeof(frmFileTransferParticipant)
                .GetMethod("AddFiles", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { files })));
            form.BeginInvoke(new MethodInvoker(() => Field<Button>(form, "btnSubmit").PerformClick()));
            Form question = null;
            WaitFor(() => (question = OpenForm(f => f.Modal)) != null, 10000);
            question.Invoke(new MethodInvoker(() => question.DialogResult = DialogResult.Yes));
            return message;
        }

        private static Form OpenForm(Func<Form, bool> match)
        {
            List<Form> forms = new List<Form>();
            foreach (Form f in Application.OpenForms)
                forms.Add(f);
            return forms.Find(f => match(f));
        }

        /// <summary>
        /// The chat window's messages, once it shows at least count of them.
        /// </summary>
        public string[] ChatMessages(int count)
        {
            WaitFor(() => frmMonitorChat.Instance != null && frmMonitorChat.Instance.ChatControl.ChatMessages != null
                && frmMonitorChat.Instance.ChatControl.ChatMessages.Count >= count, 20000);
            if (frmMonitorChat.Instance == null)
                return new string[0];
            return (string[])frmMonitorChat.Instance.Invoke(new Func<string[]>(() =>
                frmMonitorChat.Instance.ChatControl.ChatMessages.ConvertAll(m => m.ChatMessage).ToArray()));
        }

        /// <summary>
        /// The size of the picture the demonstration window shows, once it shows one.
        /// </summary>
        public Size DemonstrationPicture()
        {
            Func<frmDMReceiverMonitor> window = () => clsDemonstrationModeMonitor.Instance == null ? null : clsDemonstrationModeMonitor.Instance.DMReceiver;
            if (!WaitFor(() => window() != null && window().theOnePic.Image != null, 20000))
                return Size.Empty;
            return (Size)window().Invoke(new Func<Size>(() => window().theOnePic.Image.Size));
        }

        /// <summary>
        /// Types the text into the chat window and presses Send.
        /// </summary>
        public void SendChat(string text)
        {
            frmMonitorChat chat = frmMonitorChat.Instance;
            chat.Invoke(new MethodInvoker(() =>
            {
                Field<TextBox>(chat.ChatControl, "txtMessage").Text = text;
                Field<Button>(chat.ChatControl, "btnSend").PerformClick();
            }));
        }
    }
}

using System;
using System.Threading;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Monitor;
using NordeDor.ModernUITools;
using NordeDor.Monitor.ModernUI.exe;

namespace NordeDor.Monitor
{
    /// <summary>
    /// The teacher's monitor poll on the student's screen: the question and one choice per answer
    /// (its short answer, then the full text when it has one). Submit closes it with the chosen
    /// short answer in Answer; Cancel or any other close leaves Answer null.
    /// </summary>
    public class frmMonitorPoll : Form
    {
        public static frmMonitorPoll instance;

        public string Answer;

        private readonly ManualResetEvent closed = new ManualResetEvent(false);

        public frmMonitorPoll(DPoll poll)
        {
            InitializeComponent();
            instance = this;
            lblQuestion.Text = poll.Question;
            // A flow panel sizes a label by its one-line height; the wrapped question keeps its lines.
            lblQuestion.MinimumSize = lblQuestion.GetPreferredSize(lblQuestion.MaximumSize);
            foreach (DPollAnswer answer in poll.CustomAnswers)
            {
                RadioButton choice = new RadioButton();
                choice.AutoSize = true;
                choice.Tag = answer.ShortAnswer;
                choice.Text = string.IsNullOrEmpty(answer.LongAnswer) ? answer.ShortAnswer : answer.ShortAnswer + " )   " + answer.LongAnswer;
                choice.CheckedChanged += delegate { btnSubmit.Enabled = true; };
                pnlPoll.Controls.Add(choice);
            }
            pnlPoll.Controls.Add(pnlButtons);
        }

        /// <summary>
        /// Takes down the poll still open and shows this one, if it holds a poll, on the thread of
        /// frmMonitorInteraction's label1; returns its Answer once it closes. The calling thread
        /// waits, so it must not be that one.
        /// </summary>
        public static string ShowMe(MonitorPoll poll)
        {
            frmMonitorPoll open = instance;
            if (open != null)
            {
                try
                {
                    open.Invoke(new voidMethodDel(open.Close));
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
            }
            if (poll == null || poll.Poll == null)
            {
                return null;
            }
            frmMonitorPoll frm = (frmMonitorPoll)frmMonitorInteraction.Instance.label1.Invoke(new Func<frmMonitorPoll>(delegate
            {
                frmMonitorPoll shown = new frmMonitorPoll(poll.Poll);
                shown.Show();
                return shown;
            }));
            frm.closed.WaitOne();
            return frm.Answer;
        }

        private void frmMonitorPoll_Load(object sender, EventArgs e)
        {
            // Raised above other windows as it appears, as the file request is; Shown lets go.
            this.BringToFront();
            this.TopMost = true;
            if (ModernUIManager.IsWin8AndLauncherVisible())
            {
                ModernUIManager.sendToast(Properties.Resources.NewMonitorPoll);
            }
        }

        private void frmMonitorPoll_Shown(object sender, EventArgs e)
        {
            this.TopMost = false;
        }

        private void btnSubmit_Click(object sender, EventArgs e)
        {
            foreach (Control c in pnlPoll.Controls)
            {
                RadioButton choice = c as RadioButton;
                if (choice != null && choice.Checked)
                {
                    Answer = (string)choice.Tag;
                }
            }
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void frmMonitorPoll_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (instance == this)
            {
                instance = null;
            }
            closed.Set();
        }

        private void InitializeComponent()
        {
            this.pnlPoll = new System.Windows.Forms.FlowLayoutPanel();
            this.lblQuestion = new System.Windows.Forms.Label();
            this.pnlButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlPoll.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPoll
            // 
            this.pnlPoll.AutoSize = true;
            this.pnlPoll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.pnlPoll.Controls.Add(this.lblQuestion);
            this.pnlPoll.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.pnlPoll.Location = new System.Drawing.Point(0, 0);
            this.pnlPoll.Name = "pnlPoll";
            this.pnlPoll.Padding = new System.Windows.Forms.Padding(12);
            this.pnlPoll.TabIndex = 0;
            this.pnlPoll.WrapContents = false;
            // 
            // lblQuestion
            // 
            this.lblQuestion.AutoSize = true;
            this.lblQuestion.MaximumSize = new System.Drawing.Size(400, 0);
            this.lblQuestion.Margin = new System.Windows.Forms.Padding(3, 3, 3, 9);
            this.lblQuestion.Name = "lblQuestion";
            // 
            // pnlButtons
            // 
            this.pnlButtons.AutoSize = true;
            this.pnlButtons.Controls.Add(this.btnSubmit);
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Margin = new System.Windows.Forms.Padding(0, 9, 0, 0);
            this.pnlButtons.Name = "pnlButtons";
            this.pnlButtons.WrapContents = false;
            // 
            // btnSubmit
            // 
            this.btnSubmit.Enabled = false;
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.Text = Properties.Resources.SubmitPollResponse;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Text = Properties.Resources.CancelSendPollResponse;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmMonitorPoll
            // 
            this.AcceptButton = this.btnSubmit;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlPoll);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmMonitorPoll";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = Properties.Resources.NewMonitorPoll;
            this.Load += new System.EventHandler(this.frmMonitorPoll_Load);
            this.Shown += new System.EventHandler(this.frmMonitorPoll_Shown);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmMonitorPoll_FormClosed);
            this.pnlButtons.ResumeLayout(false);
            this.pnlPoll.ResumeLayout(false);
            this.pnlPoll.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private FlowLayoutPanel pnlPoll;

        private Label lblQuestion;

        private FlowLayoutPanel pnlButtons;

        private Button btnSubmit;

        private Button btnCancel;
    }
}

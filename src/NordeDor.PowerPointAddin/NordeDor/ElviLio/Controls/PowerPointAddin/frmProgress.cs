/*
 * Shows the progress of a conversion as a small dialog that code on any thread can update.
 * StatusMessageUpdate, ProgressBarTick and ProgressBarMax check InvokeRequired and, from a
 * background thread, Invoke the matching handler on the UI thread. A status starting with "done",
 * the status "cancelled" or a click on Cancel starts a two-second timer. When it elapses, the
 * timer is stopped and disposed and the form is closed through the same marshalling pattern. The
 * Cancel button also raises CancelConversionEvent so subscribers can stop the work.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Timers;
using System.Windows.Forms;
using NordeDor.ElviLio.Controls.PowerPointAddin.Properties;

namespace NordeDor.ElviLio.Controls.PowerPointAddin
{
    public class frmProgress : Form
    {
        private delegate void CloseForm();
        /// <summary>
        /// The interval is 2000 ms. With no SynchronizingObject set, Elapsed runs on a thread-pool
        /// thread, so closing has to go through progressTimer_CloseForm.
        /// </summary>
        System.Timers.Timer progressTimer = new System.Timers.Timer(2000);
        private IContainer components = null;
        private ProgressBar progressBar1;
        private Label lblMsg;
        private Button btnCancel;
        public frmProgress()
        {
            InitializeComponent();
        }
        public delegate void UpdateStatusDel(string msg);
        public delegate void UpdatePbValDel(int value);
        public delegate void UpdatePbMaxDel(int value);
        public delegate void CancelPPtConversionEventHandler();
        public event CancelPPtConversionEventHandler CancelConversionEvent;
        /// <summary>
        /// Off the UI thread, this pumps pending messages and then blocks in Invoke until
        /// UpdateStatusHandler has run on the UI thread.
        /// </summary>
        public void StatusMessageUpdate(string msg)
        {
            if (lblMsg.InvokeRequired)
            {
                UpdateStatusDel del = new UpdateStatusDel(UpdateStatusHandler);
                Application.DoEvents();
                this.Invoke(del, new object[] { msg });
            }
            else
            {
                UpdateStatusHandler(msg);
            }
        }
        public void ProgressBarTick(int value)
        {
            if (progressBar1.InvokeRequired)
            {
                UpdatePbValDel del = new UpdatePbValDel(UpdatePbVal);
                Application.DoEvents();
                this.Invoke(del, new object[] { value });
            }
            else
            {
                progressBar1.Value = value;
            }
        }
        public void ProgressBarMax(int value)
        {
            if (progressBar1.InvokeRequired)
            {
                UpdatePbMaxDel del = new UpdatePbMaxDel(UpdatePbMax);
                Application.DoEvents();
                this.Invoke(del, new object[] { value });
            }
            else
            {
                progressBar1.Maximum = value;
            }
        }
        /// <summary>
        /// Only the "done" prefix is matched case-insensitively, so "DONE" counts as done. "cancel"
        /// and "cancelled" must match exactly. "cancel" only changes the label and never schedules
        /// closing. A null msg throws at StartsWith.
        /// </summary>
        public void UpdateStatusHandler(string msg)
        {
            if (msg.StartsWith("done", StringComparison.InvariantCultureIgnoreCase))
            {
                if (msg.Equals("done", StringComparison.InvariantCultureIgnoreCase))
                {
                    lblMsg.Text = Resources.ConversionDone;
                }
                else
                {
                    // Substring(4) drops the "done" prefix and keeps the rest. For example, "done
                    // (3 files)" shows ConversionDone followed by " (3 files)".
                    lblMsg.Text = String.Format("{0}{1}", Resources.ConversionDone, msg.Substring(4));
                }
                progressTimer.Elapsed += new ElapsedEventHandler(progressTimer_Elapsed);
                progressTimer.Start();
            }
            else if (msg == "cancel")
            {
                lblMsg.Text = Resources.ConversionCancel;
            }
            else if (msg == "cancelled")
            {
                lblMsg.Text = Resources.ConversionCancelled;
                progressTimer.Elapsed += new ElapsedEventHandler(progressTimer_Elapsed);
                progressTimer.Start();
            }
            else
            {
                lblMsg.Text = msg;
            }
        }
 
        public void UpdatePbMax(int value)
        {
            progressBar1.Maximum = value;
        }
        public void UpdatePbVal(int value)
        {
            progressBar1.Value = value;
        }
        /// <summary>
        /// On a foreign thread, this Invokes itself, so the second call takes the else branch on
        /// the UI thread and closes the form.
        /// </summary>
        public void progressTimer_CloseForm()
        {
            // InvokeRequired required compares the thread ID of the
            // calling thread to the thread ID of the creating thread.
            // If these threads are different, it returns true.
            if (this.InvokeRequired)
            {
                CloseForm d = new CloseForm(this.progressTimer_CloseForm);
                Application.DoEvents();
                this.Invoke(d);
            }
            else
            {
                Close();
            }
        }
        /// <summary>
        /// The timer is stopped and disposed before closing so it cannot fire again. Any exception
        /// from closing is caught here and not rethrown.
        /// </summary>
        private void progressTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                // After timer has elapsed close form
                progressTimer.Stop(); progressTimer.Dispose();
                progressTimer_CloseForm();
            }
            catch (Exception ex)
            {
                string errMsg = ex.Message;
            }
        }
        /// <summary>
        /// Subscribers run synchronously on the UI thread before the close timer starts. The form
        /// closes two seconds later whether or not anyone handled the event.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            lblMsg.Text = Resources.ConversionCancelled;
            if (CancelConversionEvent != null)
            {
                CancelConversionEvent();
            }
            progressTimer.Elapsed += new ElapsedEventHandler(progressTimer_Elapsed);
            progressTimer.Start();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Sizes, positions and texts come from the form's resources through ApplyResources. With
        /// ControlBox off, the user can only dismiss the dialog with Cancel, or it closes itself
        /// when the timer elapses.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmProgress));
            this.progressBar1 = new ProgressBar();
            this.lblMsg = new Label();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // progressBar1
            // 
            this.progressBar1.AccessibleDescription = null;
            this.progressBar1.AccessibleName = null;
            resources.ApplyResources(this.progressBar1, "progressBar1");
            this.progressBar1.BackgroundImage = null;
            this.progressBar1.Font = null;
            this.progressBar1.Name = "progressBar1";
            // 
            // lblMsg
            // 
            this.lblMsg.AccessibleDescription = null;
            this.lblMsg.AccessibleName = null;
            resources.ApplyResources(this.lblMsg, "lblMsg");
            this.lblMsg.BackColor = SystemColors.Control;
            this.lblMsg.Font = null;
            this.lblMsg.Name = "lblMsg";
            // 
            // btnCancel
            // 
            this.btnCancel.AccessibleDescription = null;
            this.btnCancel.AccessibleName = null;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.BackgroundImage = null;
            this.btnCancel.Font = null;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmProgress
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new SizeF(5F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.ControlBox = false;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lblMsg);
            this.Controls.Add(this.progressBar1);
            this.Font = null;
            this.Icon = null;
            this.Name = "frmProgress";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
        }
    }
}

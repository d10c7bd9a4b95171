/*
 * A modal dialog wraps a PollCreator control as a wizard for building a new DPoll or editing a
 * given one. Next and Back call ShowNextPanel and ShowPreviousPanel on the control, and the Next
 * button's label records whether the next click advances or returns the poll. The control's
 * WizardCanContinueChanged event turns Next on and off. On OK the caller reads NordeDorPoll, and
 * EditMode picks the title and the finishing label.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using NordeDor.ElviLio.Controls.PowerPointAddin.Properties;
using NordeDor.ElviLio;
namespace NordeDor.ElviLio.Controls.PowerPointAddin
{
    public class frmPowerPointPolling : Form
    {
        /// <summary>
        /// Only the EditMode setter should change this, since the setter also retitles the form.
        /// While it stays false, the title is whatever the form resources give.
        /// </summary>
        private bool b_EditMode = false;
        private DPoll m_NordeDorPoll;
        private IContainer components = null;
        private PollCreator pollCreator1;
        private GroupBox gbActionButtons;
        private Button btnNext;
        private Button btnBack;
        private Button btnStartOver;
        private Button btnClose;
        public DPoll NordeDorPoll { get { return m_NordeDorPoll; } }
        private bool EditMode
        {
            get { return b_EditMode; }
            set
            {
                if (value == true)
                {
                    Text = Resources.EditPoll;
                }
                else
                {
                    Text = Resources.InsertPoll;
                }
                b_EditMode = value;
            }
        }
        /// <summary>
        /// The poll constructor chains here. Used alone, this form never calls RestartWizard and
        /// leaves ShowSendLast true as the designer set it.
        /// </summary>
        public frmPowerPointPolling()
        {
            InitializeComponent();
            Load += new System.EventHandler(frmPowerPointPolling_Load);
        }
        /// <summary>
        /// A null poll opens a blank poll in insert mode. Any other poll is edited, and the title
        /// switches to EditPoll.
        /// </summary>
        public frmPowerPointPolling(DPoll poll)
            : this()
        {
            if (poll == null)
            {
                poll = new DPoll();
            }
            else
            {
                EditMode = true;
            }
            // RestartWizard always gets a non-null poll here, unlike Start Over, which passes
            // null.
            pollCreator1.RestartWizard(poll);
            pollCreator1.ShowSendLast = false;
        }
        private void frmPowerPointPolling_Load(object sender, EventArgs e)
        {
            // At 96 DPI or less the designer layout is kept unchanged.
            if (InkSpaceConversion.DPI > 96)
            {
                // Above 96 DPI the form is resized to fit the poll control with 20-pixel gaps. A
                // Bottom of 400 and a 50-high group give 400+20+50+20 = 490, and the group's Top
                // becomes 490-50-20 = 420.
                Height = pollCreator1.Bottom + 20 + gbActionButtons.Height + 20;
                gbActionButtons.Top = Height - gbActionButtons.Height - 20;
                // Keeps equal margins on both sides: the width minus twice the left offset.
                gbActionButtons.Width = Width - 2*gbActionButtons.Left;
            }
        }
        private void btnClose_Click(object sender, EventArgs e)
        {
            // With no control box, this button is the visible way to leave without a poll.
            DialogResult = DialogResult.Cancel;
            Close();
        }
        private void btnStartOver_Click(object sender, EventArgs e)
        {
            // Choosing No leaves the panels and the Next label untouched.
            var response = MessageBox.Show(Resources.ConfirmClear, Resources.Confirm, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
            if (response == DialogResult.Yes)
            {
                pollCreator1.RestartWizard(null);
                // Resetting the label makes the next click advance again rather than return the
                // poll. Edit mode is kept.
                btnNext.Text = Resources.Next;
            }
        }
        private void btnNext_Click(object sender, EventArgs e)
        {
            // The button's label doubles as the wizard state: Next advances a panel, while
            // InsertPoll or SavePoll returns the poll. These resource strings must differ, or a
            // click takes the wrong branch.
            if (btnNext.Text == Resources.Next)
            {
                // ShowNextPanel reports whether the poll control actually moved to another panel.
                bool showedNextPanel = pollCreator1.ShowNextPanel();
                if (showedNextPanel)
                {
                    // From the first panel, one successful Next relabels the button. The second
                    // click then returns the poll, so finishing takes two clicks.
                    if (EditMode)
                    {
                        btnNext.Text = Resources.SavePoll;
                    }
                    else
                    {
                        btnNext.Text = Resources.InsertPoll;
                    }
                    // Inside this branch showedNextPanel is true, so Back is enabled.
                    btnBack.Enabled = showedNextPanel;
                }
                else
                {
                    // A refused move leaves the label at Next, so the next click tries to advance
                    // again.
                    btnNext.Enabled = true;
                    btnBack.Enabled = true;
                }
            }
            else if (btnNext.Text == Resources.InsertPoll || btnNext.Text == Resources.SavePoll)
            {
                // NordeDorPoll is only set here, so it is null when the dialog ends with Cancel.
                m_NordeDorPoll = pollCreator1.GetPoll();
                DialogResult = DialogResult.OK;
                Close();
            }
        }
        private void btnBack_Click(object sender, EventArgs e)
        {
            bool showedPreviousPanel = pollCreator1.ShowPreviousPanel();
            if (showedPreviousPanel)
            {
                // After a successful move back, Next is enabled and Back is disabled.
                btnNext.Enabled = showedPreviousPanel;
                btnBack.Enabled = !showedPreviousPanel;

            }
            else
            {
                // If the control refuses to move back, both buttons are re-enabled.
                btnNext.Enabled = true;
                btnBack.Enabled = true;
            }
            // Any Back click resets the label, so the following Next click advances before it can
            // return the poll.
            btnNext.Text = Resources.Next;
        }
        /// <summary>
        /// The poll control decides whether Next is clickable on the current panel.
        /// </summary>
        private void pollCreator1_WizardCanContinueChanged(bool ActionButtonNextIsEnabled)
        {
            // This can disable Next even while it shows InsertPoll or SavePoll, which blocks
            // returning the poll.
            btnNext.Enabled = ActionButtonNextIsEnabled;
        }
        protected override void Dispose(bool disposing)
        {
            // Afterwards the base form disposes its child controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Layout and texts come from the form's resource file. btnNext's initial text must equal
        /// Resources.Next, InsertPoll or SavePoll, or btnNext_Click does nothing.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmPowerPointPolling));
            this.pollCreator1 = new PollCreator();
            this.gbActionButtons = new GroupBox();
            this.btnNext = new Button();
            this.btnBack = new Button();
            this.btnStartOver = new Button();
            this.btnClose = new Button();
            this.gbActionButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // pollCreator1
            // 
            this.pollCreator1.AccessibleDescription = null;
            this.pollCreator1.AccessibleName = null;
            resources.ApplyResources(this.pollCreator1, "pollCreator1");
            this.pollCreator1.BackgroundImage = null;
            this.pollCreator1.Font = null;
            this.pollCreator1.IsVisionPoll = true;
            this.pollCreator1.Name = "pollCreator1";
            this.pollCreator1.ShowSendLast = true;
            this.pollCreator1.WizardCanContinue = false;
            this.pollCreator1.WizardCanContinueChanged += new PollCreator.WizardCanContinueChangedHandler(this.pollCreator1_WizardCanContinueChanged);
            // 
            // gbActionButtons
            // 
            this.gbActionButtons.AccessibleDescription = null;
            this.gbActionButtons.AccessibleName = null;
            resources.ApplyResources(this.gbActionButtons, "gbActionButtons");
            this.gbActionButtons.BackgroundImage = null;
            this.gbActionButtons.Controls.Add(this.btnNext);
            this.gbActionButtons.Controls.Add(this.btnBack);
            this.gbActionButtons.Controls.Add(this.btnStartOver);
            this.gbActionButtons.Controls.Add(this.btnClose);
            this.gbActionButtons.Font = null;
            this.gbActionButtons.Name = "gbActionButtons";
            this.gbActionButtons.TabStop = false;
            // 
            // btnNext
            // 
            this.btnNext.AccessibleDescription = null;
            this.btnNext.AccessibleName = null;
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.BackgroundImage = null;
            this.btnNext.Font = null;
            this.btnNext.Name = "btnNext";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnBack
            // 
            this.btnBack.AccessibleDescription = null;
            this.btnBack.AccessibleName = null;
            resources.ApplyResources(this.btnBack, "btnBack");
            this.btnBack.BackgroundImage = null;
            this.btnBack.Font = null;
            this.btnBack.Name = "btnBack";
            this.btnBack.UseVisualStyleBackColor = true;
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // 
            // btnStartOver
            // 
            this.btnStartOver.AccessibleDescription = null;
            this.btnStartOver.AccessibleName = null;
            resources.ApplyResources(this.btnStartOver, "btnStartOver");
            this.btnStartOver.BackgroundImage = null;
            this.btnStartOver.Font = null;
            this.btnStartOver.Name = "btnStartOver";
            this.btnStartOver.UseVisualStyleBackColor = true;
            this.btnStartOver.Click += new System.EventHandler(this.btnStartOver_Click);
            // 
            // btnClose
            // 
            this.btnClose.AccessibleDescription = null;
            this.btnClose.AccessibleName = null;
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.BackgroundImage = null;
            this.btnClose.Font = null;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmPowerPointPolling
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new SizeF(5F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.ControlBox = false;
            this.Controls.Add(this.gbActionButtons);
            this.Controls.Add(this.pollCreator1);
            this.DoubleBuffered = true;
            this.Font = null;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPowerPointPolling";
            this.ShowInTaskbar = false;
            this.gbActionButtons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}

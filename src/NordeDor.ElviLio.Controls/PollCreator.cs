/*
 * Runs a two-step poll wizard: the first step chooses which answer sets the poll offers (letters
 * from A up to a chosen letter, T/F, Y/N, Z) and whether it is anonymous, and the second edits the
 * question and each answer's long text. Both steps share m_poll: GetPoll writes the active step's
 * controls into it, and ShowNextPanel passes that result to SetupCustomAnswersWizard, so choices
 * are saved before the second step is filled. w_currPanel records the step, and each step change
 * or answer-set toggle recomputes WizardCanContinue. The correct-answer list is rebuilt from the
 * checkboxes on every toggle and is shown only when IsVisionPoll is set.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using NordeDor.Common;
using System.Linq;

namespace NordeDor.ElviLio.Controls
{
    public partial class PollCreator : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Numbering starts at 1, so a zero value is not a named step and falls into showPanel's
        /// default branch.
        /// </summary>
        private enum WizardStep
        {
            SelectAnswers = 1,
            SelectCustom
        }

        /// <summary>
        /// Short-answer keys; the loops treat A through F as a character range, so the letter keys
        /// must stay single consecutive characters.
        /// </summary>
        private const string A = "A";
        private const string B = "B";
        private const string C = "C";
        private const string D = "D";
        private const string E = "E";
        private const string F = "F";
        private const string T = "T";
        private const string Y = "Y";
        private const string N = "N";
        private const string Z = "Z";
        private const string BlankLong = "<Blank>";

        /// <summary>
        /// Reassigned by RestartWizard, SetupCustomAnswersWizard and savePollFromSelectionUI;
        /// GetPoll returns whichever instance is current at that moment.
        /// </summary>
        internal DPoll m_poll = new DPoll();
        /// <summary>
        /// Maps a short answer to its text box on the second step. The false answer is keyed by the
        /// False resource string instead of F, because F is also the sixth letter; lookups switch F
        /// to that key when the poll has T/F.
        /// </summary>
        private Dictionary<string, TextBox> m_CustomAnswerDict = new Dictionary<string, TextBox>();

        public delegate void WizardCanContinueChangedHandler(bool CanContinue);
        /// <summary>
        /// Backing delegate for the explicitly implemented WizardCanContinueChanged event; null
        /// while nothing is subscribed.
        /// </summary>
        private WizardCanContinueChangedHandler WizardCanContinueChangedEvent;
        public delegate void SendLastPollClickedHandler(object sender, EventArgs e);
        private SendLastPollClickedHandler SendLastPollClickedEvent;

        private WizardStep w_currPanel = WizardStep.SelectAnswers;
        private bool b_wizardCanContinue;
        private bool b_showSentLast = true;
        private bool m_isVisionPoll;

        public PollCreator()
        {
            InitializeComponent();

            // Dictionary.Add throws on a duplicate key, so construction fails if the False
            // resource string equals any of the letter keys.
            m_CustomAnswerDict.Add(A, txt_A);
            m_CustomAnswerDict.Add(B, txt_B);
            m_CustomAnswerDict.Add(C, txt_C);
            m_CustomAnswerDict.Add(D, txt_D);
            m_CustomAnswerDict.Add(E, txt_E);
            m_CustomAnswerDict.Add(F, txt_F);
            m_CustomAnswerDict.Add(PowerPoint.Properties.Resources.False, txt_F2);
            m_CustomAnswerDict.Add(T, txt_T);
            m_CustomAnswerDict.Add(Y, txt_Y);
            m_CustomAnswerDict.Add(N, txt_N);
            m_CustomAnswerDict.Add(Z, txt_Z);

            // These run after the handlers wired in InitializeComponent, so each toggle first
            // updates the correct-answer list and then recomputes WizardCanContinue.
            cbxMultChoice.CheckedChanged += new EventHandler(answers_CheckedChanged);
            cbxTrueFalse.CheckedChanged += new EventHandler(answers_CheckedChanged);
            cbxYesNo.CheckedChanged += new EventHandler(answers_CheckedChanged);
            cbxDontKnow.CheckedChanged += new EventHandler(answers_CheckedChanged);
        }

        void answers_CheckedChanged(object sender, EventArgs e)
        {
            InvalidateWizardCanContinue();
        }

        /// <summary>
        /// Chains to the parameterless constructor so the dictionary and handlers exist before
        /// RestartWizard sets checkboxes and fires their events.
        /// </summary>
        public PollCreator(DPoll newPoll)
            : this()
        {
            m_poll = newPoll;
            RestartWizard(m_poll);
        }

        public event WizardCanContinueChangedHandler WizardCanContinueChanged
        {
            add { WizardCanContinueChangedEvent = (WizardCanContinueChangedHandler)System.Delegate.Combine(WizardCanContinueChangedEvent, value); }
            remove { WizardCanContinueChangedEvent = (WizardCanContinueChangedHandler)System.Delegate.Remove(WizardCanContinueChangedEvent, value); }
        }

        public event SendLastPollClickedHandler SendLastPollClicked
        {
            add { SendLastPollClickedEvent = (SendLastPollClickedHandler)System.Delegate.Combine(SendLastPollClickedEvent, value); }
            remove { SendLastPollClickedEvent = (SendLastPollClickedHandler)System.Delegate.Remove(SendLastPollClickedEvent, value); }
        }

        /// <summary>
        /// Loads a poll into the first step; a null poll becomes an empty one. Setting Checked
        /// fires CheckedChanged only on a change, so addMultiChoice is also called directly to
        /// rebuild the correct-answer list. An empty HighestRun unchecks multiple choice and shows
        /// D; HighestRun C checks it and selects C.
        /// </summary>
        public void RestartWizard(DPoll newPoll)
        {
            if (newPoll == null)
                newPoll = new DPoll();

            m_poll = newPoll;

            cbxMultChoice.Checked = !string.IsNullOrEmpty(m_poll.HighestRun);
            cbxTrueFalse.Checked = m_poll.HasTF;
            cbxYesNo.Checked = m_poll.HasYN;
            cbxDontKnow.Checked = m_poll.HasZ;
            cbxAnonymous.Checked = m_poll.Anonymous;
            cmbMultAnswers.SelectedItem = string.IsNullOrEmpty(m_poll.HighestRun) ? D : m_poll.HighestRun;

            addMultiChoice();

            // Set after the list is rebuilt, so the poll's correct answer can be found among the
            // items.
            cbCorrectAnswer.SelectedItem = m_poll.CorrectAnswer;

            showPanel(WizardStep.SelectAnswers);
        }

        /// <summary>
        /// Clears and disables every answer box, then enables and fills one per custom answer. With
        /// T/F, an F answer goes to txt_F2; without it, to txt_F. A short answer that is not a
        /// dictionary key throws KeyNotFoundException.
        /// </summary>
        public void SetupCustomAnswersWizard(DPoll newPoll)
        {
            if (newPoll == null)
                newPoll = new DPoll();

            m_poll = newPoll;
            foreach (TextBox tb in pnlCustomAnswers.Controls.OfType<TextBox>())
            {
                tb.Enabled = false;
                tb.Text = "";
            }

            foreach (DPollAnswer pollAnswer in m_poll.CustomAnswers)
            {
                string shortAnswer = pollAnswer.ShortAnswer;
                if (shortAnswer == F)
                {
                    if (m_poll.HasTF)
                        shortAnswer = PowerPoint.Properties.Resources.False;
                }

                m_CustomAnswerDict[shortAnswer].Enabled = true;
                m_CustomAnswerDict[shortAnswer].Text = pollAnswer.LongAnswer;
            }

            txt_Question.Text = m_poll.Question;

            // Fills defaults after loading, so an enabled answer whose long text is empty shows
            // the built-in text instead of a blank box.
            if (string.IsNullOrEmpty(txt_T.Text))
                txt_T.Text = PowerPoint.Properties.Resources.True;
            if (string.IsNullOrEmpty(txt_F2.Text))
                txt_F2.Text = PowerPoint.Properties.Resources.False;
            if (string.IsNullOrEmpty(txt_Y.Text))
                txt_Y.Text = PowerPoint.Properties.Resources.Yes;
            if (string.IsNullOrEmpty(txt_N.Text))
                txt_N.Text = PowerPoint.Properties.Resources.No;
            if (string.IsNullOrEmpty(txt_Z.Text))
                txt_Z.Text = PowerPoint.Properties.Resources.DontKnow;

            showPanel(WizardStep.SelectCustom);
        }

        /// <summary>
        /// Rebuilds the poll from the first step: copies m_poll, clears its answers, then re-adds
        /// each selected key with the answer m_poll already had, so long texts entered earlier
        /// survive going back and forth.
        /// </summary>
        internal void savePollFromSelectionUI()
        {
            DPoll poll = m_poll.Copy();
            poll.ClearAnswers();

            if (cbxMultChoice.Checked)
            {
                string highestRun = cmbMultAnswers.SelectedItem as string;
                if (highestRun != null)
                {
                    // Walks character codes from A to the first character of the selected item;
                    // selecting D gives 65 to 68, so A, B, C and D.
                    for (int i = highestRun[0], ch = A[0]; ch <= i; ch++)
                    {
                        string key = new string((char)ch, 1);
                        poll.SetAnswer(key, m_poll.GetAnswer(key));
                    }
                }
            }

            if (cbxTrueFalse.Checked)
            {
                poll.SetAnswer(T, m_poll.GetAnswer(T));
                poll.SetAnswer(F, m_poll.GetAnswer(F));
            }

            if (cbxYesNo.Checked)
            {
                poll.SetAnswer(Y, m_poll.GetAnswer(Y));
                poll.SetAnswer(N, m_poll.GetAnswer(N));
            }

            if (cbxDontKnow.Checked)
            {
                poll.SetAnswer(Z, m_poll.GetAnswer(Z));
            }

            poll.Anonymous = cbxAnonymous.Checked;
            m_poll = poll;
        }

        /// <summary>
        /// Writes the second step into m_poll in place: the question, then each custom answer's
        /// long text, translating F as SetupCustomAnswersWizard does so both read the same box.
        /// </summary>
        internal void savePollFromCustomizationUI()
        {
            m_poll.Question = txt_Question.Text;
            foreach (DPollAnswer pollAnswer in m_poll.CustomAnswers)
            {
                string shortAnswer = pollAnswer.ShortAnswer;
                if (shortAnswer == F)
                {
                    if (m_poll.HasTF)
                        shortAnswer = PowerPoint.Properties.Resources.False;
                }

                pollAnswer.LongAnswer = m_CustomAnswerDict[shortAnswer].Text;
            }
            m_poll.CorrectAnswer = cbCorrectAnswer.SelectedItem as string;
            // No selection in the correct-answer list is stored as an empty string, never null.
            if (m_poll.CorrectAnswer == null)
                m_poll.CorrectAnswer = string.Empty;
        }

        /// <summary>
        /// True only when a T, F, Y, N or Z answer still has its built-in resource text; letters A
        /// to E always give false.
        /// </summary>
        bool IsDefaultCustomAnswer(DPollAnswer dpa)
        {
            switch(dpa.ShortAnswer)
            {
                case T:
                    return dpa.LongAnswer == PowerPoint.Properties.Resources.True;
                case F:
                    return dpa.LongAnswer == PowerPoint.Properties.Resources.False;
                case Y:
                    return dpa.LongAnswer == PowerPoint.Properties.Resources.Yes;
                case N:
                    return dpa.LongAnswer == PowerPoint.Properties.Resources.No;
                case Z:
                    return dpa.LongAnswer == PowerPoint.Properties.Resources.DontKnow;
            }

            return false;
        }

        #region Wizard Logic

        /// <summary>
        /// Saves from whichever step is active, so the returned poll reflects what the user
        /// currently sees; on the first step this replaces m_poll.
        /// </summary>
        public DPoll GetPoll()
        {
            if (m_poll == null)
                m_poll = new DPoll();

            if (w_currPanel == WizardStep.SelectAnswers)
            {
                savePollFromSelectionUI();
            }
            else
            {
                savePollFromCustomizationUI();
            }
            return m_poll;
        }

        /// <summary>
        /// Only the first step has a successor; on the second step this returns false and changes
        /// nothing.
        /// </summary>
        public bool ShowNextPanel()
        {
            bool showedNextPanel = false;

            if (w_currPanel == WizardStep.SelectAnswers)
            {
                SetupCustomAnswersWizard(GetPoll());
                showedNextPanel = true;
            }

            return showedNextPanel;
        }

        /// <summary>
        /// Only the second step can go back; the first step returns false.
        /// </summary>
        public bool ShowPreviousPanel()
        {
            bool showedPreviousPanel = false;

            if (w_currPanel == WizardStep.SelectCustom)
            {
                showPanel(WizardStep.SelectAnswers);
                cbxMultChoice.Focus();
                showedPreviousPanel = true;
            }

            return showedPreviousPanel;
        }


        public void SelectMultipleChoiceCheckbox()
        {
            if (w_currPanel == WizardStep.SelectAnswers)
            {
                cbxMultChoice.Focus();
            }
        }

        /// <summary>
        /// Disables both panels first so only the chosen one ends enabled. wasAtCustom is read
        /// before w_currPanel is overwritten, so focus moves only when returning from the second
        /// step.
        /// </summary>
        private void showPanel(WizardStep newPanel)
        {
            gbPollType.Enabled = false;
            gbCustomPoll.Enabled = false;

            bool wasAtCustom = w_currPanel == WizardStep.SelectCustom;

            w_currPanel = newPanel;
            switch (w_currPanel)
            {
                case WizardStep.SelectAnswers:
                    gbPollType.Enabled = true;
                    gbPollType.BringToFront();

                    if (wasAtCustom)
                        cbxMultChoice.Focus();

                    lblStepInfo.Text = PowerPoint.Properties.Resources.SelectQuestionType;
                    break;
                case WizardStep.SelectCustom:
                    gbCustomPoll.Enabled = true;
                    gbCustomPoll.BringToFront();

                    lblStepInfo.Text = PowerPoint.Properties.Resources.SelectQuestionType;
                    break;
                default:
                    // An unknown step is logged and replaced by the first step, keeping
                    // w_currPanel and the panels consistent.
                    Log.WriteError(string.Format("Error in PollCreator.showPanel: {0} is not a valid panel number", newPanel));
                    w_currPanel = WizardStep.SelectAnswers;
                    gbPollType.Enabled = true;
                    gbPollType.BringToFront();
                    break;
            }

            InvalidateWizardCanContinue();
        }
        #endregion

        #region Events

        /// <summary>
        /// Only toggles visibility; the correct-answer list is maintained whether or not it is
        /// shown.
        /// </summary>
        public bool IsVisionPoll
        {
            get
            {
                return m_isVisionPoll;
            }
            set
            {
                m_isVisionPoll = value;
                cbCorrectAnswer.Visible = m_isVisionPoll;
                lblCorrectAnswer.Visible = m_isVisionPoll;
            }
        }

        /// <summary>
        /// Touches the button only when the value changes; the field starts true.
        /// </summary>
        public bool ShowSendLast
        {
            get
            {
                return b_showSentLast;
            }
            set
            {
                if (b_showSentLast != value)
                {
                    b_showSentLast = value;
                    btnSendLastPoll.Visible = b_showSentLast;
                }
            }
        }


        /// <summary>
        /// On the first step, continuing needs at least one answer set checked; on the second, it
        /// reads m_poll's answer count rather than the text boxes.
        /// </summary>
        void InvalidateWizardCanContinue()
        {
            if (w_currPanel == WizardStep.SelectAnswers)
                WizardCanContinue = cbxMultChoice.Checked || cbxTrueFalse.Checked || cbxYesNo.Checked || cbxDontKnow.Checked;

            else WizardCanContinue = m_poll != null && m_poll.Count > 0;
        }

        /// <summary>
        /// Raises WizardCanContinueChanged only when the value flips, so subscribers see
        /// transitions, not every recompute.
        /// </summary>
        public bool WizardCanContinue
        {
            get
            {
                return b_wizardCanContinue;
            }
            set
            {
                if (b_wizardCanContinue != value)
                {
                    b_wizardCanContinue = value;
                    if (WizardCanContinueChangedEvent != null)
                        WizardCanContinueChangedEvent(value);
                }
            }
        }

        /// <summary>
        /// Forwards the button's click with its original sender and arguments.
        /// </summary>
        private void btnSendLastPoll_Click(object sender, System.EventArgs e)
        {
            if (SendLastPollClickedEvent != null)
                SendLastPollClickedEvent(sender, e);
        }

        /// <summary>
        /// Adds or removes T and F as T/F toggles. F is left alone when the highest letter is F,
        /// because addMultiChoice already lists F as a letter.
        /// </summary>
        private void cbxTrueFalse_CheckedChanged(object sender, System.EventArgs e)
        {
            if (cbxTrueFalse.Checked)
            {
                cbCorrectAnswer.Items.Add(T);

                if (cmbMultAnswers.SelectedItem as string != F)
                    cbCorrectAnswer.Items.Add(F);
            }
            else
            {
                cbCorrectAnswer.Items.Remove(T);

                if (cmbMultAnswers.SelectedItem as string != F)
                    cbCorrectAnswer.Items.Remove(F);
            }

            cbCorrectAnswer.Sorted = true;
        }

        private void cbxYesNo_CheckedChanged(object sender, System.EventArgs e)
        {
            addMultiChoice();
        }

        private void cbxDontKnow_CheckedChanged(object sender, System.EventArgs e)
        {
            addMultiChoice();
        }

        private void cbxMultChoice_CheckedChanged(object sender, System.EventArgs e)
        {
            addMultiChoice();
        }

        /// <summary>
        /// Rebuilds the correct-answer list. Y and N are added as a pair, guarded by Y's presence.
        /// Letters are removed up to E when T/F is checked, keeping F as the false answer,
        /// otherwise up to F, then re-added from A to the highest letter. T/F checked with highest
        /// C leaves A, B, C, F, T after sorting.
        /// </summary>
        private void addMultiChoice()
        {
            if (cbxYesNo.Checked)
            {
                if (!cbCorrectAnswer.Items.Contains(Y))
                {
                    cbCorrectAnswer.Items.Add(Y);
                    cbCorrectAnswer.Items.Add(N);
                }
            }
            else
            {
                cbCorrectAnswer.Items.Remove(Y);
                cbCorrectAnswer.Items.Remove(N);
            }
            cbCorrectAnswer.Sorted = true;

            if (cbxDontKnow.Checked)
            {
                if (!cbCorrectAnswer.Items.Contains(Z))
                {
                    cbCorrectAnswer.Items.Add(Z);
                }
            }
            else
            {
                cbCorrectAnswer.Items.Remove(Z);
            }
            cbCorrectAnswer.Sorted = true;

            char lastRemovable = cbxTrueFalse.Checked ? 'E' : 'F';
            for (int ch = A[0]; ch <= lastRemovable; ch++)
            {
                cbCorrectAnswer.Items.Remove(((char)ch).ToString());
            }
            if (cbxMultChoice.Checked)
            {
                string highestRun = cmbMultAnswers.SelectedItem as string;
                if (highestRun != null)
                {
                    for (int i = highestRun[0], ch = A[0]; ch <= i; ch++)
                    {
                        string key = new string((char)ch, 1);

                        if (!cbCorrectAnswer.Items.Contains(key))
                        {
                            cbCorrectAnswer.Items.Add(key);
                        }
                    }
                }
            }
            cbCorrectAnswer.Sorted = true;
        }

        /// <summary>
        /// Changing the highest letter rebuilds the correct-answer list; WizardCanContinue is not
        /// recomputed, since it depends only on the checkboxes.
        /// </summary>
        private void cmbMultAnswers_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            addMultiChoice();
        }
        #endregion

    }
}

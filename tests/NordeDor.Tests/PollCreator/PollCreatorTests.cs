using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Controls;
using Xunit;

namespace NordeDor.Tests.PollCreatorTests
{
    /// <summary>
    /// The embedded-poll wizard as frmInsertPoll drives it: step one picks the answer types,
    /// step two the question, the answers' wording and the correct answer.
    /// </summary>
    public class PollCreatorTests
    {
        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).Single();
        }

        [Fact]
        public void Wizard_BuildsPollFromQuestionAnswersAndTypes()
        {
            using (PollCreator creator = new PollCreator { IsVisionPoll = true })
            {
                creator.RestartWizard(null);
                Find<CheckBox>(creator, "cbxMultChoice").Checked = true;
                Find<ComboBox>(creator, "cmbMultAnswers").SelectedItem = "C";
                Find<CheckBox>(creator, "cbxTrueFalse").Checked = true;
                Find<CheckBox>(creator, "cbxAnonymous").Checked = true;
                Assert.True(creator.ShowNextPanel());

                Find<TextBox>(creator, "txt_Question").Text = "2 + 2?";
                Find<TextBox>(creator, "txt_A").Text = "3";
                Find<TextBox>(creator, "txt_B").Text = "4";
                Find<TextBox>(creator, "txt_C").Text = "5";
                Find<TextBox>(creator, "txt_F2").Text = "Not so";
                Find<ComboBox>(creator, "cbCorrectAnswer").SelectedItem = "B";
                DPoll poll = creator.GetPoll();

                Assert.Equal("2 + 2?", poll.Question);
                Assert.Equal("ABCTF", poll.GetMCAnswersString());
                Assert.Equal("4", poll.GetAnswer("B"));
                Assert.Equal("True", poll.GetAnswer("T"));
                Assert.Equal("Not so", poll.GetAnswer("F"));
                Assert.Equal("B", poll.CorrectAnswer);
                Assert.True(poll.Anonymous);
            }
        }

        [Fact]
        public void Wizard_ContinuesOnlyOnceAnAnswerTypeIsChosen_QuestionMayStayEmpty()
        {
            using (PollCreator creator = new PollCreator())
            {
                List<bool> changes = new List<bool>();
                creator.WizardCanContinueChanged += canContinue => changes.Add(canContinue);
                creator.RestartWizard(null);
                Assert.False(creator.WizardCanContinue);

                CheckBox yesNo = Find<CheckBox>(creator, "cbxYesNo");
                yesNo.Checked = true;
                yesNo.Checked = false;
                yesNo.Checked = true;
                Assert.Equal(new[] { true, false, true }, changes);

                creator.ShowNextPanel();
                Assert.True(creator.WizardCanContinue);
                DPoll poll = creator.GetPoll();
                Assert.Equal("", poll.Question);
                Assert.Equal("YN", poll.GetMCAnswersString());
                Assert.Equal("", poll.CorrectAnswer);
            }
        }

        [Fact]
        public void Wizard_EditingAPoll_ShowsItAndGivesItBackUnchanged()
        {
            DPoll poll = new DPoll { Question = "Ready?", CorrectAnswer = "D" };
            foreach (string letter in new[] { "A", "B", "C", "D" })
                poll.SetAnswer(letter, "answer " + letter);
            poll.SetAnswer("Y", "Sure");
            poll.SetAnswer("N", "No");
            poll.SetAnswer("Z", "Don't know");

            using (PollCreator creator = new PollCreator { IsVisionPoll = true })
            {
                creator.RestartWizard(poll.Copy());
                Assert.True(Find<CheckBox>(creator, "cbxMultChoice").Checked);
                Assert.Equal("D", Find<ComboBox>(creator, "cmbMultAnswers").SelectedItem);
                Assert.False(Find<CheckBox>(creator, "cbxTrueFalse").Checked);

                creator.ShowNextPanel();
                Assert.Equal("Sure", Find<TextBox>(creator, "txt_Y").Text);
                Assert.False(Find<TextBox>(creator, "txt_T").Enabled);
                Assert.Equal(poll, creator.GetPoll());
            }
        }
    }
}

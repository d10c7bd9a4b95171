using System;
using System.Drawing;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Asks for one line of text; Result holds what was typed when the box closes with OK.
    /// </summary>
    public class InputBox : Form
    {
        private readonly TextBox txtInput = new TextBox();

        public InputBox(string title, string prompt, string defaultText)
            : this(title, prompt, defaultText, null)
        {
        }

        /// <summary>
        /// message, when given, is shown under the text box (what the entry will be used for).
        /// </summary>
        public InputBox(string title, string prompt, string defaultText, string message)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            int buttonsTop = string.IsNullOrEmpty(message) ? 75 : 100;
            ClientSize = new Size(360, buttonsTop + 35);

            Label lblPrompt = new Label { Text = prompt, Location = new Point(10, 10), Size = new Size(340, 30) };
            txtInput.Location = new Point(10, 45);
            txtInput.Width = 340;
            txtInput.Text = defaultText;
            Label lblMessage = new Label { Text = message, Location = new Point(10, 72), Size = new Size(340, 25) };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(190, buttonsTop) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(275, buttonsTop) };
            Controls.AddRange(new Control[] { lblPrompt, txtInput, lblMessage, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public string Result
        {
            get { return txtInput.Text; }
        }
    }
}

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
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(360, 110);

            Label lblPrompt = new Label { Text = prompt, Location = new Point(10, 10), Size = new Size(340, 30) };
            txtInput.Location = new Point(10, 45);
            txtInput.Width = 340;
            txtInput.Text = defaultText;
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(190, 75) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(275, 75) };
            Controls.AddRange(new Control[] { lblPrompt, txtInput, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public string Result
        {
            get { return txtInput.Text; }
        }
    }
}

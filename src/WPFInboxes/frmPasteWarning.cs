using System;
using System.Windows.Forms;
using NordeDor.ElviLio.Controls.Properties;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Asks before a copied panel is pasted. Ticking the box keeps the question away for the rest
    /// of the run (Supress).
    /// </summary>
    public class frmPasteWarning : Form
    {
        public static bool Supress;

        private readonly CheckBox chkDoNotShow = new CheckBox();

        public frmPasteWarning()
        {
            Text = Resources.NordeDor;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(360, 120);

            Label lblWarning = new Label() { Text = Resources.PasteWarning, Left = 12, Top = 12, Width = 336, Height = 40 };
            chkDoNotShow.Text = Resources.DoNotShowAgain;
            chkDoNotShow.SetBounds(12, 56, 336, 20);
            Button btnOK = new Button() { Text = Resources.OK, DialogResult = DialogResult.OK, Left = 192, Top = 84, Width = 75 };
            Button btnCancel = new Button() { Text = Resources.Cancel, DialogResult = DialogResult.Cancel, Left = 273, Top = 84, Width = 75 };
            Controls.AddRange(new Control[] { lblWarning, chkDoNotShow, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            FormClosed += frmPasteWarning_FormClosed;
        }

        private void frmPasteWarning_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (DialogResult == DialogResult.OK && chkDoNotShow.Checked)
                Supress = true;
        }
    }
}

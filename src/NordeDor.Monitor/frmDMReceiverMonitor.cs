using System;
using System.Drawing;
using System.Windows.Forms;
using NordeDor.Monitor.Properties;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Full-screen window on the student PC showing the teacher's broadcast screen: the last frame
    /// scaled to fit, with the teacher's mouse cursor drawn over it.
    /// </summary>
    public class frmDMReceiverMonitor : Form
    {
        public PictureBox theOnePic;
        private Panel pnlScreen;
        private int demoWidth = 1024;
        private int demoHeight = 768;
        private float zoom = 1f;
        private Cursor theCursor;
        private Point cursorLoc;

        public frmDMReceiverMonitor()
        {
            this.pnlScreen = new Panel();
            this.theOnePic = new PictureBox();
            this.pnlScreen.Dock = DockStyle.Fill;
            this.pnlScreen.BackColor = SystemColors.AppWorkspace;
            this.theOnePic.SizeMode = PictureBoxSizeMode.StretchImage;
            this.theOnePic.Paint += new PaintEventHandler(this.theOnePic_Paint);
            this.pnlScreen.Controls.Add(this.theOnePic);
            this.Controls.Add(this.pnlScreen);
            this.Text = Resources.BroadcastScreenReceiver;
            this.ShowInTaskbar = false;
            this.WindowState = FormWindowState.Maximized;
            this.Resize += (s, e) => ResizeAndReposition();
        }

        /// <summary>
        /// The broadcast's size; the current frame is kept until the next one arrives.
        /// </summary>
        public void InitScreen(int width, int height)
        {
            if (width > 0 && height > 0)
            {
                demoWidth = width;
                demoHeight = height;
            }
            ResizeAndReposition();
        }

        /// <summary>
        /// Shows the teacher's cursor at (x, y) in broadcast coordinates.
        /// </summary>
        public void MoveCursor(Cursor cursor, int x, int y)
        {
            theCursor = cursor;
            cursorLoc = new Point(x, y);
            theOnePic.Invalidate();
        }

        public void CloseDemonstrationReceiver()
        {
            this.Close();
        }

        private void ResizeAndReposition()
        {
            Size area = pnlScreen.ClientSize;
            if (area.Width <= 0 || area.Height <= 0)
                return;
            zoom = Math.Min((float)area.Width / demoWidth, (float)area.Height / demoHeight);
            theOnePic.Size = new Size((int)(demoWidth * zoom), (int)(demoHeight * zoom));
            theOnePic.Location = new Point((area.Width - theOnePic.Width) / 2, (area.Height - theOnePic.Height) / 2);
        }

        private void theOnePic_Paint(object sender, PaintEventArgs e)
        {
            if (theCursor != null)
                theCursor.DrawStretched(e.Graphics, new Rectangle((int)(cursorLoc.X * zoom), (int)(cursorLoc.Y * zoom),
                    (int)(theCursor.Size.Width * zoom), (int)(theCursor.Size.Height * zoom)));
        }
    }
}

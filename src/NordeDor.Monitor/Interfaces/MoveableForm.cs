using System.Windows.Forms;

namespace NordeDor.Monitor.Interfaces
{
    /// <summary>
    /// A form the modern blocker places over a screen region; a zero size parks it off screen.
    /// </summary>
    public class MoveableForm : Form
    {
        public virtual void MoveToDesktop(int x, int y, int width, int height)
        {
            this.Bounds = new System.Drawing.Rectangle(x, y, width, height);
            if (width > 0 && height > 0)
                this.BringToFront();
        }
    }
}

/*
 * Shows a tray balloon that cleans up after itself. The constructor shows a visible icon and its
 * balloon, then starts a WinForms timer with the same timeout, and the first tick disposes both.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace NordeDor.ElviLio.Controls
{
    public class NordeDorNotifyIcon
    {
        NotifyIcon ni;
        Timer t;

        public NordeDorNotifyIcon(int timeOut, string title, string body, ToolTipIcon icon)
        {
            t = new Timer();
            t.Interval = timeOut;
            t.Tick += new EventHandler(t_Tick);

            ni = new NotifyIcon();
            ni.Icon = SystemIcons.Information;
            ni.Visible = true;
            ni.ShowBalloonTip(timeOut, title, body, icon);

            t.Start();
        }

        void t_Tick(object sender, EventArgs e)
        {
            // The timer is stopped first so it cannot tick again and run this disposal a second
            // time.
            t.Stop();
            ni.Visible = false;
            ni.Dispose();
            t.Dispose();
        }
    }
}

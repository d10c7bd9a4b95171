using System.Collections.Generic;

using NordeDor.Monitor.Forms;
using NordeDor.Monitor.Interfaces;
using NordeDor.Common;
using NordeDor.Monitor.Util;

namespace NordeDor.Monitor.Features.AppBlock
{
    /// <summary>
    /// Owns the blocking forms for the modern UI; every form the pool creates is also kept in forms
    /// so it can be updated and closed.
    /// </summary>
    public class BlockerKeeper
    {
        private ModernBlocker blocker = null;
        private List<frmModernBlocker> forms = new List<frmModernBlocker>();

        public BlockerKeeper()
        {
            // The pool builds forms on demand through createForm, so forms grows as the blocker
            // asks for more windows.
            blocker = new ModernBlocker(new Pool<MoveableForm>(createForm, 2), new DesktopDetector());
        }

        private MoveableForm createForm()
        {
            frmModernBlocker blockerForm = new frmModernBlocker();
            // Tracked before showing so the later clear, allow and close loops reach every form
            // the pool ever built.
            forms.Add(blockerForm);
            blockerForm.Show();

            return blockerForm;
        }

        internal void clearApplications()
        {
            foreach (var form in forms)
                form.ClearApplications();
        }

        internal void setAllowedApplications(ProgramList appExceptionList, int appBlockRule)
        {
            foreach (var form in forms)
                form.SetAllowedApplications(appExceptionList, appBlockRule);
        }

        internal void reset()
        {
            foreach(var form in forms)
            {
                form.Refresh();
            }
        }

        public void EndBlocking()
        {
            Log.WriteFormatted("Blocker", "Ending blocking...");

            // The blocker is disposed first so detector events stop before the forms they would
            // move are closed.
            if (this.blocker != null)
            {
                this.blocker.Dispose();
                this.blocker = null;
            }
                
            foreach (var form in forms)
                form.Close();

            // Cleared after closing so a second call closes nothing twice.
            forms.Clear();

            Log.WriteFormatted("Blocker", "Ended blocking");
        }
    }
}

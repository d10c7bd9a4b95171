/*
 * Owns a ModernBlocker and every blocking form its pool creates. The pool builds forms through
 * createForm, which shows each one and records it, so the broadcast methods reach every form made
 * so far. EndBlocking tears everything down, and later broadcasts then find an empty list.
 */
using NordeDor.Common;
using NordeDor.Monitor.Util;
using System.Collections.Generic;

namespace NordeDor.Monitor.ModernUI.exe
{
    public class BlockerKeeper
    {
        private ModernBlocker blocker;
        /// <summary>
        /// Filled only by createForm and emptied by EndBlocking.
        /// </summary>
        private List<frmModernBlocker> forms = new List<frmModernBlocker>();

        public BlockerKeeper()
        {
            this.blocker = new ModernBlocker(new Pool<NordeDor.Monitor.Interfaces.MoveableForm>(() => createForm(), 2), new DesktopDetector());
        }

        private NordeDor.Monitor.Interfaces.MoveableForm createForm()
        {
            var myform = new frmModernBlocker();
            // Recorded here so broadcasts and EndBlocking reach it after the pool hands it out.
            forms.Add(myform);
            myform.Show();
            return myform;
        }

        internal void clearApplications()
        {
            foreach (var f in forms)
            {
                f.ClearApplications();
            }
        }

        internal void setAllowedApplications(ProgramList appExceptionList, int appBlockRule)
        {
            foreach (var f in forms)
            {
                f.SetAllowedApplications(appExceptionList, appBlockRule);
            }
        }

        internal void reset()
        {
            foreach (var f in forms)
            {
                f.Refresh();
            }
        }

        public void EndBlocking()
        {
            // Closing
            Log.WriteFormatted("Blocker", "Ending blocking...");
            // The null check makes a repeated EndBlocking skip a second Dispose.
            if (blocker != null)
            {
                blocker.Dispose();
                blocker = null;
            }
            foreach (var f in forms)
            {
                f.Close();
            }
            // Clearing keeps later broadcasts from touching closed forms.
            forms.Clear();

            Log.WriteFormatted("Blocker", "Ended blocking");
        }

    }
}

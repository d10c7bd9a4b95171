/*
 * Runs the periodic update check. The constructor wraps an Updater built from the update address
 * and customer token. Start picks a first delay from how the previous update ended, waits it out
 * through TimeLord, then hands OnElapsedTime to TimeLord.SetInterval with a 15-minute interval.
 * Each tick asks the Updater for an update unless Pause is set or one of the listed processes is
 * running. Any exception a tick throws is logged rather than passed on.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using NordeDor.Common;

namespace MeltaTro
{
    public class MonitorUpdater
    {
        const int ERRORWAIT = 3600000 * 5; //  5 hours
        const int CHECKWAIT = 900000;    // 15 minutes
        const int INITWAIT = 30000;      //  1/2 minute 

        public Updater _mUpdater = null;
        IErrorReporter Reporter;
        TimeLord TimeLord;

        /// <summary>
        /// A null timeLord is replaced by a new TimeLord, so only a caller that passes its own
        /// controls the waiting and the clock.
        /// </summary>
        public MonitorUpdater(string updateUrl, string customerToken, IErrorReporter reporter, TimeLord timeLord = null)
        {
            if (timeLord == null)
            {
                timeLord = new TimeLord();
            }
            _mUpdater = new Updater(updateUrl, customerToken);
            Reporter = reporter;
            TimeLord = timeLord;
        }
        public void Start()
        {
            int initialWait;
            if (_mUpdater.UpdateController.LastUpdateWasError)
            {
                Log.WriteFormatted("Updater", "Last update reported failed");
                Reporter.Report(_mUpdater.UpdateController.LastErrorText);
                // After a failed update, the first check is held back until five hours have passed
                // since that failure.
                initialWait = DetermineErrorWait();
            }
            else
            {
                Log.WriteFormatted("Updater", "Last update did not report failed");
                initialWait = INITWAIT;
            }
            TimeLord.Sleep(initialWait);
            TimeLord.SetInterval(OnElapsedTime, CHECKWAIT);
        }
        private int DetermineErrorWait()
        {
            int errorWait;
            var lastErrorTime = _mUpdater.UpdateController.LastErrorTimeUTC;
            var checkAfter = lastErrorTime.AddMilliseconds(ERRORWAIT);
            var now = TimeLord.UtcNow;
            if (checkAfter > now)
            {
                // Example: a failure two hours ago puts checkAfter three hours ahead, giving
                // 10,800,000 ms; once five hours have gone by, the half-minute INITWAIT is used
                // instead.
                errorWait = (int) (checkAfter - now).TotalMilliseconds;
            }
            else
            {
                errorWait = INITWAIT;
            }
            return errorWait;
        }

        private void OnElapsedTime()
        {
            try
            {
                bool knownExeIsActive = KnownExeIsActive();

                // When Pause is set and no listed process runs, the tick does nothing and logs
                // nothing.
                if (!Pause && !knownExeIsActive)
                {
                    _mUpdater.GetUpdate();
                }
                else if(knownExeIsActive)
                {
                    Log.WriteFormatted("Update", "Exe is active, snoozing update check");
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
        private bool KnownExeIsActive()
        {
            var exeList = new List<string>() { "nordedor", "applycomsettings", "dyknowlogsender", "monitorstatereader" };
            foreach (var exe in exeList)
            {
                // Process names are matched without the .exe extension, and the first running
                // match ends the search with true.
                var activeList = Process.GetProcessesByName(exe);
                if (activeList.Length > 0)
                {
                    return true;
                }
            }

            return false;
        }
        public bool Pause { get; set; }
    }
}

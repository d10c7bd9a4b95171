using System;

using System.Threading;
using System.Timers;

namespace NordeDor.Common {
    /// <summary>
    /// Encapsulation of the clock in the System.Utility codebase. Use this anywhere you need
    /// to tell time or wait a certain amount of time. Mocking this out in tests is likely 
    /// to be necessary at some point.
    /// </summary>
    public class TimeLord {
        /// <summary>
        /// This function waits for the given number of milliseconds.
        /// </summary>
        /// <param name="milliseconds"></param>
        public virtual void Sleep(Int32 milliseconds) {
            Log.WriteFormatted("TimeLord",
                string.Format("Sleeping for: {0}", milliseconds));
            Thread.Sleep(milliseconds);
        }

        /// <summary>
        /// One timer is shared by every SetInterval call on this instance.
        /// </summary>
        private System.Timers.Timer timer;
        public virtual DateTime UtcNow {
            get { return DateTime.UtcNow; }
        }

        /// <summary>
        /// Each call adds another Elapsed handler to the same timer and resets its interval, so
        /// earlier callbacks keep firing at the latest interval. Callbacks run on a thread-pool
        /// thread, not the UI thread.
        /// </summary>
        public virtual void SetInterval(Action callback, Int32 time) {
            Log.WriteFormatted("TimeLord",
                string.Format("SetInterval set to: {0}", time));

            if (timer == null) { timer = new System.Timers.Timer(); }
            timer.Elapsed += new ElapsedEventHandler((object sender, ElapsedEventArgs e) => {
                callback();
            });
            timer.Interval = time;
            timer.Enabled = true;
        }
    }
}

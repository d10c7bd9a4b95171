using System;
using System.Threading;
using NordeDor.Common;
using NordeDor.Interop;

namespace WinOSServices.Applications
{
    /// <summary>
    /// While at least one watcher is active, raises AppVisible about twice a second with the app
    /// whose window is in the foreground, on the watcher's own thread.
    /// </summary>
    public class AppWatcher
    {
        private static AppWatcher m_instance;
        private static readonly object m_instanceLock = new object();

        public static AppWatcher Instance
        {
            get
            {
                lock (m_instanceLock)
                {
                    if (m_instance == null)
                        m_instance = new AppWatcher();
                    return m_instance;
                }
            }
        }

        public const int PollInterval = 500;

        private readonly object _lock = new object();
        private int _watchers;
        private ManualResetEvent _stop;

        public event AppVisibleEventHandler AppVisible;

        /// <summary>
        /// Starts watching (or joins the watching already running). Watching stops once every
        /// token handed out has called Done.
        /// </summary>
        public AppWatcherCompletionToken StartWatching()
        {
            lock (_lock)
            {
                if (_watchers++ == 0)
                {
                    _stop = new ManualResetEvent(false);
                    Thread thread = new Thread(Watch);
                    thread.IsBackground = true;
                    thread.Name = "AppWatcher";
                    thread.Start(_stop);
                }
            }
            return new AppWatcherCompletionToken(StopWatching);
        }

        private void StopWatching()
        {
            lock (_lock)
            {
                if (--_watchers == 0)
                {
                    _stop.Set();
                    _stop = null;
                }
            }
        }

        private void Watch(object stopEvent)
        {
            ManualResetEvent stop = (ManualResetEvent)stopEvent;
            do
            {
                AppVisibleEventHandler handler = AppVisible;
                if (handler == null)
                    continue;
                try
                {
                    AppWindow app = GetVisibleApp();
                    if (app != null)
                        handler(app);
                }
                catch (Exception ex)
                {
                    Log.WriteFormatted("AppWatcher", "Exception while reporting the visible app.");
                    Log.WriteException(ex);
                }
            }
            while (!stop.WaitOne(PollInterval));
            stop.Close();
        }

        /// <summary>
        /// The app that owns the foreground window, or null when there is none.
        /// </summary>
        protected virtual AppWindow GetVisibleApp()
        {
            IntPtr hwnd = Win32.GetForegroundWindow();
            return hwnd == IntPtr.Zero ? null : AppWindowIterator.CreateApp(hwnd);
        }
    }

    /// <summary>
    /// Handed out by AppWatcher.StartWatching; Done ends this caller's watching (once).
    /// </summary>
    public class AppWatcherCompletionToken
    {
        private Action _onDone;

        internal AppWatcherCompletionToken(Action onDone)
        {
            _onDone = onDone;
        }

        public void Done()
        {
            Action onDone = Interlocked.Exchange(ref _onDone, null);
            if (onDone != null)
                onDone();
        }
    }
}

using System;
using System.Diagnostics;
using System.Threading;
using NordeDor.Common;
using WinOSServices.Applications;
using Xunit;

namespace NordeDor.Tests.WinOSServices
{
    public class AppWatcherTests
    {
        /// <summary>
        /// Reports the given app as the visible one, in place of the foreground window.
        /// </summary>
        private class FixedAppWatcher : AppWatcher
        {
            private readonly AppWindow _app;
            public FixedAppWatcher(AppWindow app) { _app = app; }
            protected override AppWindow GetVisibleApp() { return _app; }
        }

        [Fact]
        public void StartWatching_RaisesAppVisibleUntilEveryTokenIsDone()
        {
            Process p = Process.Start(new ProcessStartInfo("sleep", "30") { UseShellExecute = false });
            try
            {
                DesktopApp app = new DesktopApp(new ProgramListing { progInternalName = "sleep", progTitle = "sleep" }, p, IntPtr.Zero);
                FixedAppWatcher watcher = new FixedAppWatcher(app);
                AutoResetEvent raised = new AutoResetEvent(false);
                AppWindow seen = null;
                int calls = 0;
                watcher.AppVisible += a =>
                {
                    // The first handler failure must not end watching.
                    if (Interlocked.Increment(ref calls) == 1)
                        throw new InvalidOperationException("handler failure");
                    seen = a;
                    raised.Set();
                };

                AppWatcherCompletionToken first = watcher.StartWatching();
                AppWatcherCompletionToken second = watcher.StartWatching();
                Assert.True(raised.WaitOne(5000));
                Assert.Equal(p.Id.ToString(), ((DesktopApp)seen).ProcessId);

                // A token counts once, so watching goes on for the second one.
                first.Done();
                first.Done();
                raised.Reset();
                Assert.True(raised.WaitOne(5000));

                second.Done();
                Thread.Sleep(AppWatcher.PollInterval * 2);
                raised.Reset();
                Assert.False(raised.WaitOne(AppWatcher.PollInterval * 3));
            }
            finally
            {
                p.Kill();
                p.Dispose();
            }
        }
    }
}

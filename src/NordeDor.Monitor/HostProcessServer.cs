using System;
using System.Diagnostics;
using System.IO;
using NordeDor.Common;
using NordeDor.ElviLio.Monitor;
using NordeDor.Interop;
using NordeDor.Monitor.Features.CloseApps;

namespace NordeDor.Monitor
{
    /// <summary>
    /// Remoting object of a helper that runs in the student's session and opens and closes the
    /// student's applications there.
    /// </summary>
    public abstract class HostProcessServer : RemotingServerObjAbstract
    {
        /// <summary>
        /// Starts each app of the package (AppPath with its Arguments). Returns 0, or
        /// REMEX_APPMANAGER_OPENAPPS when an app could not be started (the others are still started).
        /// </summary>
        public int OpenApplications(MonitorEventAppPackage AppPkg)
        {
            int result = 0;
            foreach (ApplicationInfo app in AppPkg.Apps)
            {
                try
                {
                    using (new Wow64RedirectionBlocker())
                    {
                        ProcessStartInfo psi = new ProcessStartInfo(app.AppPath, app.Arguments ?? string.Empty);
                        if (!string.IsNullOrEmpty(app.WorkingDirectory) && Directory.Exists(app.WorkingDirectory))
                            psi.WorkingDirectory = app.WorkingDirectory;
                        Log.WriteFormatted(ClassName, "OpenApplications - starting " + app.AppPath);
                        Process.Start(psi);
                    }
                }
                catch (Exception ex)
                {
                    result = Errors.REMEX_APPMANAGER_OPENAPPS;
                    Log.WriteError(result, "OpenApplications - could not start " + app.AppPath);
                    Log.WriteException(ex);
                }
            }
            return result;
        }

        /// <summary>
        /// Closes (ForceClose: kills) the package's apps, or every visible app when it names none.
        /// </summary>
        public int CloseApplications(MonitorEventAppPackage AppPkg)
        {
            AppCloser closer = new AppCloser();
            if (AppPkg.Apps == null || AppPkg.Apps.Count == 0)
                return closer.CloseAllApplications(AppPkg.ForceClose);
            int result = 0;
            foreach (ApplicationInfo app in AppPkg.Apps)
            {
                int appResult = closer.CloseApplication(app, AppPkg.ForceClose);
                if (appResult != 0)
                    result = appResult;
            }
            return result;
        }
    }
}

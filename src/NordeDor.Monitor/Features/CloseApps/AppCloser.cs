/*
 * Closes top-level application windows found by AppWindowIterator: either every window of one
 * application, or every visible window except a fixed ignore list and some Explorer shell windows.
 * Each window gets Kill when forceclose is set and Close otherwise. Both methods return 0 on
 * success, or a fixed error code after logging the exception.
 */
using System;
using System.Collections.Generic;
using NordeDor.Common;
using WinOSServices.Applications;

namespace NordeDor.Monitor.Features.CloseApps
{
    public class AppCloser
    {
        /// <summary>
        /// Entries are compared against the lower-cased InternalName, so every entry must itself be
        /// lower case; the ToLowerInvariant calls keep the mixed-case spellings usable.
        /// </summary>
        private static List<string> visibleAppIgnores = new List<string>
        {
            "demo64_32.exe",
            "demo32_64.exe",
            "dkInteraction.exe".ToLowerInvariant(),
            "fenvoRia.exe".ToLowerInvariant(),
            "monitorstatereader.exe"
        };

        /// <summary>
        /// Windows are matched by exact, case-sensitive InternalName, so every open window of that
        /// application is acted on, not only the first.
        /// </summary>
        public int CloseApplication(ApplicationInfo appInfo, bool forceclose)
        {
            int result = 0;
            try
            {
                AppWindowIterator iterator = new AppWindowIterator();
                iterator.IterateApps(
                    (app) =>
                    {
                        if (app.InternalName == appInfo.InternalName)
                        {
                            if (forceclose)
                            {
                                Log.WriteFormatted("AppCloser", $"Sent Kill message to InternalName: {app.InternalName}, Text: {app.Text}");
                                app.Kill();
                            }
                            else
                            {
                                Log.WriteFormatted("AppCloser", $"Sent CLOSE message to InternalName: {app.InternalName}, Text: {app.Text}");
                                app.Close();
                            }
                        }
                    }
                );
            }
            catch (Exception ex)
            {
                // Any exception that escapes the iteration ends the run and is reported as this
                // code instead of being rethrown.
                result = 900006319;
                Log.WriteError(result, "An exception as occurred.");
                Log.WriteFormatted("RemServer", "CloseApplication - An exception occurred while attempting to close the process.");
                Log.WriteException(ex);
            }
            return result;
        }

        /**
         Method to close all visible Applications.
         */
        public int CloseAllApplications(bool forceclose)
        {
            int result = 0;
            try
            {
                AppWindowIterator iterator = new AppWindowIterator();
                iterator.IterateApps(
                    (app) =>
                    {
                        // Ignore-list entries and the Explorer shell windows checked below are
                        // left alone; every other window is closed or killed and logged.
                        if (visibleAppIgnores.Contains(app.InternalName.ToLowerInvariant()))
                            return;
                        else if (IsIgnoredExplorerWindow(app)) { return; }
                        else if (forceclose)
                        {
                            Log.WriteFormatted("AppCloser", $"Sent Kill message to InternalName: {app.InternalName}, Text: {app.Text}");
                            app.Kill();
                        }
                        else
                        {
                            Log.WriteFormatted("AppCloser", $"Sent CLOSE message to InternalName: {app.InternalName}, Text: {app.Text}");
                            app.Close();
                        }
                    }
                );
            }
            catch (Exception ex)
            {
                result = 900006322;
                Log.WriteError(result, "An exception as occurred.");
                Log.WriteFormatted("AppCloser", "CloseAllApplications - Exception occurred while attempting to close all visible processes.");
                Log.WriteException(ex);
            }

            return result;
        }

        private bool IsIgnoredExplorerWindow(AppWindow app)
        {
            // Only windows named explorer, with or without the .exe suffix, are considered. One
            // with empty text, or with a case-insensitive title of shut down windows, start or
            // program manager, counts as part of the shell and is kept.
            if (app.InternalName == "explorer" || app.InternalName == "explorer.exe")
            {
                if (app.WindowText.ToString().ToLower() == "shut down windows") { return true; }
                if (app.WindowText.ToString().ToLower() == "start") { return true; }
                if (app.WindowText.Length == 0) { return true; }
                if (app.WindowText.ToString().ToLower() == "program manager") { return true; }
            }

            return false;
        }
    }
}

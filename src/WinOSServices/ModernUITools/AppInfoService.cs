using System;
using System.IO;
using IWshRuntimeLibrary;
using NordeDor.Common;

namespace NordeDor.ModernUITools
{
    /// <summary>
    /// Describes the programs behind Start-menu shortcuts.
    /// </summary>
    public class AppInfoService
    {
        /// <summary>
        /// The program a shortcut (.lnk) starts, named after the shortcut; null when the file isn't
        /// a readable shortcut or its target is not an existing file (folders, web links).
        /// </summary>
        public ApplicationInfo AppInfoFromFileInfo(FileInfo shortcutFile)
        {
            try
            {
                IWshShortcut_Class link = (IWshShortcut_Class)new IWshShell_ClassClass().CreateShortcut(shortcutFile.FullName);
                if (string.IsNullOrEmpty(link.TargetPath) || !System.IO.File.Exists(link.TargetPath))
                    return null;

                ApplicationInfo app = new ApplicationInfo(Path.GetFileNameWithoutExtension(shortcutFile.Name), link.TargetPath);
                app.Arguments = link.Arguments;
                if (!string.IsNullOrEmpty(link.WorkingDirectory))
                    app.WorkingDirectory = link.WorkingDirectory;
                return app;
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("AppInfoService", "Could not read shortcut " + shortcutFile.FullName);
                Log.WriteException(ex);
                return null;
            }
        }
    }
}

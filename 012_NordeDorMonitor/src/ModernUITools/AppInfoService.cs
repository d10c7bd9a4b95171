using System;
using System.IO;
using IWshRuntimeLibrary;
using NordeDor.Common;

namespace NordeDor.ModernUITools
{
    /// <summary>
    /// Describes the program a Start-menu shortcut starts.
    /// </summary>
    public class AppInfoService
    {
        /// <summary>
        /// The program behind the shortcut, named as the shortcut is, or null when the file is no
        /// shortcut or its target is not on disk.
        /// </summary>
        public ApplicationInfo AppInfoFromFileInfo(FileInfo item)
        {
            try
            {
                if (!item.Extension.Equals(".lnk", StringComparison.OrdinalIgnoreCase))
                    return null;
                IWshShortcut_Class link = (IWshShortcut_Class)new IWshShell_ClassClass().CreateShortcut(item.FullName);
                if (string.IsNullOrEmpty(link.TargetPath) || !System.IO.File.Exists(link.TargetPath))
                    return null;
                ApplicationInfo app = new ApplicationInfo(Path.GetFileNameWithoutExtension(item.Name), link.TargetPath);
                app.Arguments = link.Arguments;
                if (!string.IsNullOrEmpty(link.WorkingDirectory))
                    app.WorkingDirectory = link.WorkingDirectory;
                return app;
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("AppInfoService", "Could not read shortcut " + item.FullName);
                Log.WriteException(ex);
                return null;
            }
        }
    }
}

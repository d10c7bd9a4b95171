using System;
using System.IO;
using NordeDor.Common;

namespace NordeDor.Tests.Common
{
    /// <summary>
    /// Points the settings file at a fresh temporary folder, and makes sure the program-data
    /// folder the log and its settings watcher use exists, as an installation leaves it.
    /// </summary>
    internal static class CommonTestFiles
    {
        internal static readonly string Folder;

        static CommonTestFiles()
        {
            Folder = Path.Combine(Path.GetTempPath(), "nordedor-tests-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(Folder);
            Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "NordeDor"));
            NordeDorSettings.FileName = Path.Combine(Folder, "dexter.dat");
        }

        internal static string NewFile(string name)
        {
            return Path.Combine(Folder, Guid.NewGuid().ToString("N") + "-" + name);
        }
    }
}

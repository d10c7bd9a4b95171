using System;
using System.IO;
using System.Text;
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

    /// <summary>
    /// The machine's data-protection key that log records are encrypted with. Windows has it from
    /// its install; Mono makes it at first use, and app domains starting together would each make
    /// and keep their own and read none of the others' records. So a test makes it before it
    /// starts a helper's app domain (the server stand-in's process writes no log).
    /// </summary>
    internal static class MachineKey
    {
        internal static void Make()
        {
            LogEncryption.Encrypt(new StringBuilder());
        }
    }
}

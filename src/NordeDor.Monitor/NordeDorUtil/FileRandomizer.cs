using System;
using System.IO;
using NordeDor.Common;

namespace NordeDor.Util
{
    /// <summary>
    /// Gives a helper program a fresh random file name for each launch: a copy of the program (and
    /// its .config) beside the original, so its dlls still resolve. Blocking matches the helpers by
    /// their internal name, which the copy keeps.
    /// </summary>
    public class FileRandomizer
    {
        private readonly string installDir;
        private readonly string exeName;
        private string lastCopy;

        public FileRandomizer(string installDir, string exeName)
        {
            this.installDir = installDir;
            this.exeName = exeName;
        }

        /// <summary>
        /// The path to start the helper from; the original path when no copy can be made.
        /// </summary>
        public string getRemServPath()
        {
            string source = Path.Combine(installDir, exeName);
            try
            {
                if (!File.Exists(source))
                {
                    Log.WriteFormatted("FileRandomizer", "Program not found: " + source);
                    return source;
                }
                // The copy made for the previous launch goes once that process has let go of it.
                if (lastCopy != null)
                {
                    try { File.Delete(lastCopy); File.Delete(lastCopy + ".config"); }
                    catch (Exception) { }
                }
                string target = Path.Combine(installDir, Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) + Path.GetExtension(exeName));
                File.Copy(source, target, true);
                if (File.Exists(source + ".config"))
                    File.Copy(source + ".config", target + ".config", true);
                lastCopy = target;
                return target;
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("FileRandomizer", "Could not copy " + source + ", using it as it is.");
                Log.WriteException(ex);
                return source;
            }
        }
    }
}

using System;
using System.IO;
using NordeDor.Common;
using Xunit;

namespace NordeDor.Tests.Common
{
    public class LogTests
    {
        [Fact]
        public void WrittenLinesCanBeReadBackFromTodaysLogFiles()
        {
            Assert.NotNull(CommonTestFiles.Folder);
            Log.MyLogType = LogType.DYKNOWCLIENT;
            string marker = "marker-" + Guid.NewGuid().ToString("N");

            Assert.True(Log.WriteFormatted("LogTests", marker), Log.Message);

            bool found = false;
            foreach (string file in Log.getFilesByDate(DateTime.Today, DateTime.Today))
            {
                // Read from a copy: the log folder is machine-wide, so another program may remove its files meanwhile.
                string copy = CommonTestFiles.NewFile(Path.GetFileName(file));
                try { File.Copy(file, copy); }
                catch (FileNotFoundException) { continue; }
                // Encrypted logs (.dat) are read the way NordeDorCompression reads them for upload.
                string plain = copy.EndsWith(".dat") ? LogEncryption.DecryptLogFile(copy) : copy;
                found |= File.ReadAllText(plain).Contains(marker);
            }
            Assert.True(found);
        }
    }
}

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
                // Encrypted logs (.dat) are read the way NordeDorCompression reads them for upload.
                string plain = file.EndsWith(".dat") ? LogEncryption.DecryptLogFile(file) : file;
                using (StreamReader reader = new StreamReader(new FileStream(plain, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                    found |= reader.ReadToEnd().Contains(marker);
                if (plain != file)
                    File.Delete(plain);
            }
            Assert.True(found);
        }
    }
}

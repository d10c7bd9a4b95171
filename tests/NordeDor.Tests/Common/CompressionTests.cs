using System.Collections.Generic;
using System.IO;
using System.Text;
using NordeDor.Common;
using Xunit;

namespace NordeDor.Tests.Common
{
    public class CompressionTests
    {
        [Fact]
        public void CompressedFilesDecompressToTheSameBytes()
        {
            string source = CommonTestFiles.NewFile("notes.txt");
            StringBuilder text = new StringBuilder();
            for (int i = 0; i < 1000; i++)
                text.Append("line ").Append(i).Append('\n');
            File.WriteAllText(source, text.ToString());
            string packed = CommonTestFiles.NewFile("packed") + Path.DirectorySeparatorChar;
            string unpacked = CommonTestFiles.NewFile("unpacked") + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(packed);
            Directory.CreateDirectory(unpacked);

            List<string> compressed = new NordeDorCompression(packed).Compress(new List<string> { source });
            List<string> restored = new NordeDorCompression(unpacked).Decompress(compressed);

            Assert.True(new FileInfo(Assert.Single(compressed)).Length < new FileInfo(source).Length);
            Assert.Equal(File.ReadAllBytes(source), File.ReadAllBytes(Assert.Single(restored)));
        }
    }
}

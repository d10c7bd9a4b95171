using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Graphics;
using Xunit;

namespace NordeDor.Tests.ElviLio
{
    /// <summary>
    /// The notebook file: NoteBook.Save writes it through NordeDorObject.Serialize and the file
    /// constructor reads it back through NordeDorObject.Load, gzip or plain, old root or new.
    /// </summary>
    public class NotebookFileTests : IDisposable
    {
        private const string Version = "5.4.0.0";
        private readonly string dir = Path.Combine(Path.GetTempPath(), "nbtest-" + Guid.NewGuid().ToString("N"));

        public NotebookFileTests()
        {
            Directory.CreateDirectory(dir);
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        private static NoteBook MakeNotebook()
        {
            NoteBook nb = new NoteBook(Version, Guid.Empty);
            nb.AudioID = Guid.NewGuid();
            nb.AddObject(1, new Line(Color.Red, 3, 1, new DPoint(10, 20), 1024, 768, Guid.NewGuid(), 96) { ptEnd = new DPoint(300, 200) });
            nb.AddObject(1, new NordeDor.ElviLio.Graphics.Pen(Guid.NewGuid(), 0, 1024, 768, new byte[] { 1, 2, 3, 250 }, true, 96));
            nb.AddObject(1, new Circle(Guid.NewGuid(), 1, new DPoint(40, 50), 1024, 768, Color.Blue, 2, 96));
            nb.AddObject(2, new NordeDor.ElviLio.Graphics.Rectangle(Guid.NewGuid(), 1, new DPoint(5, 6), 1024, 768, Color.Green, 4, 96));
            nb.AddObject(2, new Arrow(Guid.NewGuid(), 0, new DPoint(7, 8), 1024, 768, Color.Black, 1, 96));
            nb.AddObject(2, new Link(Guid.NewGuid(), 1, 1024, 768, 12, new DPoint(100, 120), "Photosynthesis", "https://example.org/leaf", Color.Black, true, false, 96));
            nb.ChatMessages.Add(new Chat("kim", "1", "Kim Lee", "", "", "", "hello", "", false, SCode.All));
            return nb;
        }

        private static List<string> PagesXml(NoteBook nb)
        {
            return nb.NBData.Select(p =>
            {
                NordeDorSerializeArgs args = new NordeDorSerializeArgs(NordeDorArgType.SerializeString);
                Assert.Equal(Errors.DK_ERR_NONE, p.Serialize(args));
                // Owner lists come back empty rather than absent.
                return args.Data.Replace("<ULST /><NLST />", "");
            }).ToList();
        }

        private static NoteBook Open(string path)
        {
            return new NoteBook(true, true, path, Version, Guid.Empty, false);
        }

        private static void AssertSameContent(NoteBook expected, NoteBook actual)
        {
            Assert.Equal(Errors.DK_ERR_NONE, actual.RetCode);
            Assert.Equal(PagesXml(expected), PagesXml(actual));
            Assert.Equal(new[] { typeof(Line), typeof(NordeDor.ElviLio.Graphics.Pen), typeof(Circle) }, actual.NBData[0].GetItems().Select(g => g.GetType()));
            Assert.Equal(NordeDorType.Pen, actual.NBData[0].GetItems()[1].MyType);
            Assert.Equal(expected.AudioID, actual.AudioID);
            Assert.Equal("hello", actual.ChatMessages.Single().ChatMessage);
        }

        [Fact]
        public void Save_WritesGzipFile_ThatLoadsBackEqual()
        {
            NoteBook nb = MakeNotebook();
            string path = Path.Combine(dir, "biology.dyz");
            Assert.Equal(Errors.DK_ERR_NONE, nb.Save(path));

            byte[] head = File.ReadAllBytes(path).Take(2).ToArray();
            Assert.Equal(new byte[] { 0x1f, 0x8b }, head);
            AssertSameContent(nb, Open(path));
        }

        [Fact]
        public void EmptyNotebook_TakesPagesAfterSave()
        {
            NoteBook nb = new NoteBook(Version, Guid.Empty);
            Assert.Equal(Errors.DK_ERR_NONE, nb.Save(Path.Combine(dir, "empty.dyz")));
            nb.AddObject(1, new Circle(Guid.NewGuid(), 1, new DPoint(40, 50), 1024, 768, Color.Blue, 2, 96));
            Assert.Single(nb.NBData);
        }

        [Fact]
        public void PlainXmlFile_LoadsBackEqual()
        {
            NoteBook nb = MakeNotebook();
            string gz = Path.Combine(dir, "a.dyz");
            nb.Save(gz);
            string plain = Path.Combine(dir, "plain.dyz");
            using (GZipStream zip = new GZipStream(File.OpenRead(gz), CompressionMode.Decompress))
            using (FileStream fs = File.Create(plain))
            {
                zip.CopyTo(fs);
            }
            Assert.StartsWith("<?xml", File.ReadAllText(plain));
            AssertSameContent(nb, Open(plain));
        }

        [Fact]
        public void LegacyRoot_IsConvertedToCurrentNotebook()
        {
            NoteBook nb = MakeNotebook();
            NordeDorSerializeArgs args = new NordeDorSerializeArgs(NordeDorArgType.SerializeString);
            nb.Serialize(args);
            string legacy = args.Data.Replace("NORDEDOR_NB50", "NORDEDOR_NOTEBOOK").Replace(" VRSN=\"" + Version + "\"", "");
            string path = Path.Combine(dir, "old.dyn");
            File.WriteAllText(path, legacy);

            NoteBook loaded = Open(path);

            Assert.Equal(Errors.DK_ERR_NONE, loaded.RetCode);
            Assert.False(loaded.NeedsConverted);
            Assert.Equal(Version, loaded.Version);
            Assert.Equal(nb.NBData.Select(p => p.UID), loaded.NBData.Select(p => p.UID));
            Assert.Equal(3, loaded.NBData[1].GetItems().Count);
        }

        [Fact]
        public void EmptyFile_IsNotOpened()
        {
            string path = Path.Combine(dir, "empty.dyz");
            File.WriteAllBytes(path, new byte[0]);
            NoteBook probe = new NoteBook();

            Assert.Null(probe.DecompressFile(path));
            Assert.Equal(Errors.DK_ERR_NBFILE_EMPTY, probe.RetCode);
            Assert.Equal(Errors.DK_ERR_INCOMPATIBLE, Open(path).RetCode);
        }

        [Fact]
        public void UnknownElementsAndAttributes_AreSkipped()
        {
            NoteBook nb = MakeNotebook();
            NordeDorSerializeArgs args = new NordeDorSerializeArgs(NordeDorArgType.SerializeString);
            nb.Serialize(args);
            string xml = args.Data.Replace("<DATA>", "<FUTURE KIND=\"x\"><X/></FUTURE><DATA>").Replace("<PAGE ", "<PAGE NEWATTR=\"1\" ");
            string path = Path.Combine(dir, "newer.dyz");
            File.WriteAllText(path, xml);

            AssertSameContent(nb, Open(path));
        }

        [Fact]
        public void NotANotebook_IsIncompatible()
        {
            string path = Path.Combine(dir, "other.xml");
            File.WriteAllText(path, "<?xml version=\"1.0\"?><SOMETHING/>");

            Assert.Equal(Errors.DK_ERR_INCOMPATIBLE, Open(path).RetCode);
        }
    }
}

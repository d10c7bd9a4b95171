using System;
using System.IO;
using System.Linq;
using System.Threading;
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Enums;
using NordeDor.PowerPointImport;
using Xunit;
using PowerPointImporter = NordeDor.PowerPointImport.PowerPointImport;
using NbImage = NordeDor.ElviLio.Graphics.Image;
using NbRichText = NordeDor.ElviLio.Graphics.RichText;

namespace NordeDor.Tests.PowerPoint
{
    public class PowerPointImportTests
    {
        static readonly string Folder = Path.Combine(Path.GetTempPath(), "nordedor-ppt-tests");

        static PowerPointImportTests()
        {
            // The notebook's image cache and the importer's work folder live under TEMP.
            Environment.SetEnvironmentVariable("TEMP", Folder);
            Environment.SetEnvironmentVariable("TMP", Folder);
            Directory.CreateDirectory(Path.Combine(Folder, "NordeDor", "img30"));
        }

        static PowerPointImporter Run(PowerPointImportType type, out string last, bool cancel = false)
        {
            string deck = Pptx.Make(Path.Combine(Folder, Guid.NewGuid().ToString()), "Hello title", "Picture caption");
            var importer = new PowerPointImporter(deck, Guid.Empty, 1, PowerPointImportParentType.NordeDor, type, true, true,
                PowerPointSlideHorizontalJustify.Center, PowerPointSlideVerticalJustify.Center);
            string status = null;
            var finished = new ManualResetEvent(false);
            importer.ppImportEvent += (s, e) =>
            {
                if (e.EventType != NordeDorPowerPointEventArgs.EventID.STATUSUPDATE) return;
                status = (string)e.Args[0];
                if (status == "done" || status == "cancelled" || status == "exception") finished.Set();
            };
            Assert.Equal(0, importer.InitializeImporter());
            importer.CancelConversion = cancel;
            importer.ImportPresentation();
            Assert.True(finished.WaitOne(60000));
            last = status;
            return importer;
        }

        [Fact]
        public void JpgImportGivesOnePageBackgroundPicturePerSlideWithTheSlideText()
        {
            string status;
            using (var importer = Run(PowerPointImportType.JPG, out status))
            {
                Assert.Equal("done", status);
                var pages = importer.ImportedNotebook.GetPages();
                Assert.Equal(2, pages.Count);
                var pictures = pages.Select(p => p.GetItems().OfType<NbImage>().Single()).ToList();
                Assert.All(pictures, i => Assert.Equal((int)ObjectUserType.Background, i.theUserType));
                Assert.All(pictures, i => Assert.True(i.RetCode == 0 && i.IsCached));
                Assert.Equal("Hello title", pictures[0].slideText);
                Assert.Equal("Picture caption", pictures[1].slideText);
                Assert.True(File.Exists(importer.SaveNotebook()));
            }
        }

        [Fact]
        public void AdvancedImportGivesTextAndPictureObjectsAndTheirAnimation()
        {
            string status;
            using (var importer = Run(PowerPointImportType.Advanced, out status))
            {
                Assert.Equal("done", status);
                var pages = importer.ImportedNotebook.GetPages();
                Assert.Equal(2, pages.Count);
                Assert.Equal("Hello title", pages[0].GetItems().OfType<NbRichText>().Single().theCaption);
                Assert.Contains("Picture caption", pages[1].GetItems().OfType<NbRichText>().Single().RTF);
                var picture = pages[1].GetItems().OfType<NbImage>().Single();
                // The text-less picture shape reaches the notebook with its exported picture.
                Assert.Equal(0, picture.RetCode);
                Assert.True(picture.IsCached);
                var animation = pages[1].AnimationList.Single();
                Assert.Equal(picture.UniqueID, animation.ObjectID);
                Assert.Equal(AnimationType.ONACTION, animation.AnimationType);
            }
        }

        [Fact]
        public void CancelledImportStopsWithoutANotebook()
        {
            string status;
            using (var importer = Run(PowerPointImportType.JPG, out status, cancel: true))
            {
                Assert.Equal("cancelled", status);
                Assert.Null(importer.ImportedNotebook);
            }
        }
    }
}

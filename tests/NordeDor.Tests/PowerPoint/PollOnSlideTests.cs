using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Interop.PowerPoint;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Controls.PowerPointAddin;
using Xunit;

namespace NordeDor.Tests.PowerPoint
{
    public class PollOnSlideTests
    {
        [Fact]
        public void InsertedPollIsAPictureTaggedWithThePollXml()
        {
            string folder = Path.Combine(Path.GetTempPath(), "nordedor-ppt-tests", Guid.NewGuid().ToString());
            Environment.SetEnvironmentVariable("TMP", folder);
            var addIn = new NordeDorAddIn();
            addIn.Load(new Application());
            Slide slide = new Application().Presentations.Open(Pptx.Make(folder, "Quiz", "Question")).Slides[1];
            var ribbon = (NordeDorRibbon)addIn.Ribbons.Single();
            var poll = new DPoll { Question = "Which gas do plants take in?" };
            var draw = typeof(NordeDorRibbon).GetMethods(BindingFlags.NonPublic | BindingFlags.Instance)
                .Single(m => m.Name == "DrawDPollOnSlide" && m.GetParameters().Length == 10);

            var shape = (Shape)draw.Invoke(ribbon, new object[] { slide, poll, 10f, 10f, 300, 300, 18f, "Navy", Guid.NewGuid(), true });

            Assert.Equal("NordeDorPoll", shape.Tags["NordeDorType"]);
            Assert.Equal(DPoll.xmlSerialize(poll), shape.Tags["NordeDorData"]);
            Assert.Equal(shape.Width.ToString(), shape.Tags["NordeDorPollWidth"]);
        }
    }
}

using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using NordeDor.Demonstration;
using Frame = NordeDor.ElviLio.Graphics.Frame;
using Xunit;

namespace NordeDor.Tests.Demonstration
{
    public class NordeDorDemonstrationTests
    {
        [Fact]
        public void BroadcastFrames_RebuildTheScreenOnTheReceiver()
        {
            NordeDorDemonstration broadcaster = new NordeDorDemonstration(DemoParent.NordeDor, new DemonstrationBaseFactory(), true);
            NordeDorDemonstration receiver = new NordeDorDemonstration(DemoParent.Receiver, new DemonstrationBaseFactory(), true);
            broadcaster.initBroadcasting();

            Frame high = broadcaster.createFrame(NordeDorDemonstration.BandwidthHigh);
            Image shown = receiver.handleFrame(ref high, null);
            Assert.Equal(Screen.PrimaryScreen.Bounds.Size, shown.Size);

            Frame low = broadcaster.createFrame(NordeDorDemonstration.BandwidthLow);
            shown = receiver.handleFrame(ref low, shown);
            Assert.Equal(new Size(NordeDorDemonstration.LowWidth, NordeDorDemonstration.LowHeight), shown.Size);
            Assert.Equal(Cursors.Default, receiver.GetCursorFromShort(low.mouseIcon));
            broadcaster.stopBroadcasting();
        }

        [Fact]
        public void HandleFrame_LaysARegionOverTheLastPictureAndKeepsItForCursorOnlyFrames()
        {
            NordeDorDemonstration receiver = new NordeDorDemonstration(DemoParent.Receiver, new DemonstrationBaseFactory(), true);
            Bitmap last = new Bitmap(100, 100);
            using (Graphics g = Graphics.FromImage(last))
                g.Clear(Color.White);

            Frame region = new Frame(1, 1, (short)MyCursorConst.HAND, 10, 20);
            using (Bitmap red = new Bitmap(5, 5))
            using (MemoryStream ms = new MemoryStream())
            {
                using (Graphics g = Graphics.FromImage(red))
                    g.Clear(Color.Red);
                red.Save(ms, ImageFormat.Png);
                region.theImage = ms.ToArray();
            }

            Bitmap shown = (Bitmap)receiver.handleFrame(ref region, last);
            Assert.Same(last, shown);
            Assert.Equal(Color.Red.ToArgb(), shown.GetPixel(12, 22).ToArgb());
            Assert.Equal(Color.White.ToArgb(), shown.GetPixel(9, 19).ToArgb());
            Assert.Equal(Color.White.ToArgb(), shown.GetPixel(15, 25).ToArgb());
            Assert.Equal(Cursors.Hand, receiver.GetCursorFromShort(region.mouseIcon));

            Frame cursorOnly = new Frame(5, 5, (short)MyCursorConst.ARROW, 0, 0);
            Assert.Same(last, receiver.handleFrame(ref cursorOnly, last));
        }
    }
}

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using NordeDor.Common;
using Frame = NordeDor.ElviLio.Graphics.Frame;
using NordeDor.Interop;

namespace NordeDor.Demonstration
{
    /// <summary>
    /// Screen demonstration frames. The broadcaster turns its primary screen into Frames (a whole
    /// screen, a changed region at X1/Y1, or only the cursor); a receiver rebuilds the picture
    /// from them and shows the broadcaster's cursor.
    /// </summary>
    public class NordeDorDemonstration
    {
        /// <summary>
        /// createFrame's bandwidth values (BandwidthMode.BandwidthType): High sends the screen at
        /// full size, Low sends it scaled to LowWidth x LowHeight.
        /// </summary>
        public const int BandwidthHigh = 0;
        public const int BandwidthLow = 1;
        public const int LowWidth = 800;
        public const int LowHeight = 600;

        private static readonly int[] PlainCursorIds = { 32512, 32513, 32514, 32515, 32516, 32642, 32643, 32644, 32645, 32646, 32648, 32649, 32650, 32651 };
        private static readonly Cursor[] PlainCursors =
        {
            Cursors.Arrow, Cursors.IBeam, Cursors.WaitCursor, Cursors.Cross, Cursors.UpArrow, Cursors.SizeNWSE, Cursors.SizeNESW,
            Cursors.SizeWE, Cursors.SizeNS, Cursors.SizeAll, Cursors.No, Cursors.Hand, Cursors.AppStarting, Cursors.Help
        };
        private static readonly Cursor[] NetCursors =
        {
            Cursors.AppStarting, Cursors.Arrow, Cursors.Cross, Cursors.Hand, Cursors.Help, Cursors.HSplit, Cursors.IBeam, Cursors.No,
            Cursors.NoMove2D, Cursors.NoMoveHoriz, Cursors.NoMoveVert, Cursors.PanEast, Cursors.PanNE, Cursors.PanNorth, Cursors.PanNW,
            Cursors.PanSE, Cursors.PanSouth, Cursors.PanSW, Cursors.PanWest, Cursors.SizeAll, Cursors.SizeNESW, Cursors.SizeNS,
            Cursors.SizeNWSE, Cursors.SizeWE, Cursors.UpArrow, Cursors.VSplit, Cursors.WaitCursor
        };

        private readonly DemoParent _parent;
        private readonly DemonstrationBaseFactory _factory;
        private IDemonstrationBase _capture;
        private bool _captureActive;
        private bool _fullFrameDue = true;
        private Rectangle _bounds;

        /// <param name="ownerWindowCreated">Whether the calling program's main window exists; the
        /// frames do not depend on it.</param>
        public NordeDorDemonstration(DemoParent parent, DemonstrationBaseFactory factory, bool ownerWindowCreated)
            : this(parent, factory, IntPtr.Zero, ownerWindowCreated)
        {
        }

        /// <param name="ownerHandle">The calling program's main window; the frames do not depend on
        /// it, since the whole primary screen is shared.</param>
        public NordeDorDemonstration(DemoParent parent, DemonstrationBaseFactory factory, IntPtr ownerHandle, bool ownerWindowCreated = true)
        {
            _parent = parent;
            _factory = factory;
            _bounds = Screen.PrimaryScreen.Bounds;
        }

        /// <summary>
        /// Starts capturing; the next frame carries the whole screen. Without a change source, or
        /// when it can't start (its native helper is missing), every frame carries the whole screen.
        /// </summary>
        public void initBroadcasting()
        {
            _bounds = Screen.PrimaryScreen.Bounds;
            _fullFrameDue = true;
            if (_capture == null && _factory != null)
                _capture = _factory.CreateDemonstrationBase();
            StartCapture();
            Log.WriteFormatted("Demonstration", string.Format("{0} broadcasting {1}, changed regions: {2}", _parent, _bounds, _captureActive));
        }

        public void stopBroadcasting()
        {
            if (_capture != null && _captureActive)
                _capture.ReleaseCapture();
            _captureActive = false;
        }

        private void StartCapture()
        {
            if (_capture == null)
                return;
            try
            {
                _captureActive = _capture.SetCapture(0, _bounds.Top, _bounds.Left, _bounds.Bottom, _bounds.Right);
            }
            catch (Exception ex)
            {
                // DllNotFoundException and the like: fall back to whole screens.
                Log.WriteException(ex);
                _capture = null;
                _captureActive = false;
            }
        }

        /// <summary>
        /// True when the primary screen's bounds differ from the ones being broadcast; the change
        /// source restarts and the next frame carries the whole screen.
        /// </summary>
        public bool DisplaySettingsChanged(Rectangle newBounds)
        {
            if (newBounds == _bounds)
                return false;
            _bounds = newBounds;
            _fullFrameDue = true;
            if (_captureActive)
            {
                _capture.ReleaseCapture();
                StartCapture();
            }
            return true;
        }

        public Image CaptureCurrentPrimaryScreen()
        {
            return Capture(Screen.PrimaryScreen.Bounds);
        }

        private static Bitmap Capture(Rectangle area)
        {
            Bitmap bmp = new Bitmap(area.Width, area.Height);
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.CopyFromScreen(area.Left, area.Top, 0, 0, area.Size);
            }
            return bmp;
        }

        private static byte[] Encode(Image img, ImageFormat format)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                img.Save(ms, format);
                return ms.ToArray();
            }
        }

        /// <summary>
        /// The next frame to send. bandwidth is BandwidthHigh or BandwidthLow.
        /// </summary>
        public Frame createFrame(int bandwidth)
        {
            Point mouse = Cursor.Position;
            int mouseX = mouse.X - _bounds.Left;
            int mouseY = mouse.Y - _bounds.Top;
            short cursor = CurrentCursorCode();

            if (bandwidth == BandwidthLow)
            {
                using (Bitmap screen = Capture(_bounds))
                using (Bitmap small = new Bitmap(LowWidth, LowHeight))
                {
                    using (Graphics g = Graphics.FromImage(small))
                    {
                        g.InterpolationMode = InterpolationMode.HighQualityBilinear;
                        g.DrawImage(screen, 0, 0, LowWidth, LowHeight);
                    }
                    return new Frame(Encode(small, ImageFormat.Jpeg), mouseX * LowWidth / _bounds.Width, mouseY * LowHeight / _bounds.Height, cursor);
                }
            }

            int top = 0, left = 0, bottom = 0, right = 0;
            bool changed = _captureActive && !_fullFrameDue
                && _capture.GetRectBounds(ref top, ref left, ref bottom, ref right) && right > left && bottom > top;

            // A region at 0,0 would read as a whole screen on the receiver, so the whole screen goes.
            if (!_captureActive || _fullFrameDue || (changed && left == 0 && top == 0))
            {
                _fullFrameDue = false;
                using (Bitmap screen = Capture(_bounds))
                    return new Frame(Encode(screen, ImageFormat.Png), mouseX, mouseY, cursor);
            }

            Frame frame;
            if (changed)
            {
                frame = new Frame(mouseX, mouseY, cursor, left, top);
                using (Bitmap region = Capture(new Rectangle(_bounds.Left + left, _bounds.Top + top, right - left, bottom - top)))
                    frame.theImage = Encode(region, ImageFormat.Png);
            }
            else
            {
                // Nothing changed: only the cursor goes out.
                frame = new Frame(mouseX, mouseY, cursor, 0, 0);
            }
            return frame;
        }

        /// <summary>
        /// The picture after this frame: the frame's own picture when it is a whole screen (X1 and
        /// Y1 both 0), lastFrame (drawn on) with the frame's region laid over it at X1/Y1, or
        /// lastFrame unchanged when the frame carries only the cursor.
        /// </summary>
        public Image handleFrame(ref Frame frame, Image lastFrame)
        {
            if (frame.theImage == null || frame.theImage.Length == 0)
                return lastFrame;

            Image img;
            using (MemoryStream ms = new MemoryStream(frame.theImage))
                img = new Bitmap(Image.FromStream(ms));

            if ((frame.X1 == 0 && frame.Y1 == 0) || lastFrame == null)
            {
                if (lastFrame != null)
                    lastFrame.Dispose();
                return img;
            }

            using (Graphics g = Graphics.FromImage(lastFrame))
                g.DrawImage(img, frame.X1, frame.Y1, img.Width, img.Height);
            img.Dispose();
            return lastFrame;
        }

        /// <summary>
        /// The cursor for a MyCursorConst code; the default cursor for UNKNOWN or any other value.
        /// </summary>
        public Cursor GetCursorFromShort(short code)
        {
            if (code >= (short)MyCursorConst.ARROW && code <= (short)MyCursorConst.HELP)
                return PlainCursors[code - (short)MyCursorConst.ARROW];
            if (code >= (short)MyCursorConst.NETAPPSTART && code <= (short)MyCursorConst.NETWAIT)
                return NetCursors[code - (short)MyCursorConst.NETAPPSTART];
            return Cursors.Default;
        }

        /// <summary>
        /// The MyCursorConst code of the cursor now shown on screen: a Windows system cursor, else
        /// one of the .NET cursors, else UNKNOWN (always UNKNOWN off Windows).
        /// </summary>
        private static short CurrentCursorCode()
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
                return (short)MyCursorConst.UNKNOWN;

            Win32.CURSORINFO info = new Win32.CURSORINFO();
            info.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(info);
            if (!Win32.GetCursorInfo(ref info) || info.hCursor == IntPtr.Zero)
                return (short)MyCursorConst.UNKNOWN;

            for (int i = 0; i < PlainCursorIds.Length; i++)
            {
                if (Win32.LoadCursor(IntPtr.Zero, PlainCursorIds[i]) == info.hCursor)
                    return (short)((short)MyCursorConst.ARROW + i);
            }
            for (int i = 0; i < NetCursors.Length; i++)
            {
                if (NetCursors[i].Handle == info.hCursor)
                    return (short)((short)MyCursorConst.NETAPPSTART + i);
            }
            return (short)MyCursorConst.UNKNOWN;
        }
    }
}

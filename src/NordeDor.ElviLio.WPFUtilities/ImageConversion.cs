using System.Windows.Media.Imaging;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Media;
using System.Windows;
using System.Windows.Controls;

namespace NordeDor.ElviLio.WPFUtilities
{
    public class ImageConversion
    {
        /// <summary>
        /// Goes through PNG in memory so transparency survives the conversion to System.Drawing.
        /// </summary>
        public static System.Drawing.Image ConvertFromBitmapSource(BitmapSource b)
        {
            System.Drawing.Image theImage = null;

            using (MemoryStream ms = new MemoryStream())
            {
                BitmapEncoder encoder = new PngBitmapEncoder();

                encoder.Frames.Add(BitmapFrame.Create(b));
                encoder.Save(ms);
                ms.Flush();

                // GDI+ keeps reading a Bitmap's stream after construction, so the Bitmap gets a
                // copy of the PNG bytes in its own stream, which stays open with it.
                theImage = new System.Drawing.Bitmap(new MemoryStream(ms.ToArray()));
            }

            return theImage;
        }

    }
}

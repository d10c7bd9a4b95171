/*
 * Converts between ink-space units, at 2540 per inch, and screen pixels using the screen's
 * horizontal DPI. That DPI is read once from a 1×1 bitmap's Graphics and cached, separately as a
 * double and as a float. The conversion methods catch any exception, log it, and return a fallback
 * based on 96 DPI or the input unchanged.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using NordeDor.Common;

namespace NordeDor.ElviLio
{
    public class InkSpaceConversion
    {
        /// <summary>
        /// -1 means not yet measured; the first read of DPI replaces it with the measured value.
        /// m_dpi_f uses the same sentinel for DPI_f.
        /// </summary>
        private static double m_dpi = -1;
        private static float m_dpi_f = -1;
        public static double DPI
        {
            get
            {
                if (m_dpi < 0)
                {
                    using (Bitmap b = new Bitmap(1, 1, PixelFormat.Format32bppArgb))
                    {
                        using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(b))
                        { 
                            m_dpi = g.DpiX; 
                        }
                    }
                }
                return m_dpi;
            }
        }

        public static float DPI_f
        {
            get
            {
                if (m_dpi_f < 0)
                {
                    using (Bitmap b = new Bitmap(1, 1, PixelFormat.Format32bppArgb))
                    {
                        using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(b))
                        {
                            m_dpi_f = g.DpiX;
                        }
                    }
                }
                return m_dpi_f;
            }
        }


        /// <summary>
        /// Computes ink × DPI / 2540, rounded to a whole number: 2540 at 96 DPI gives 96, and 1000
        /// gives 37.8, rounded to 38. On an exception it returns 96.0, whatever the input was.
        /// </summary>
        public static double InkSpaceToDIP(int inkSpaceIn)
        {
            // (inkSpace as float / 2540) * DPI
            double ret = 0.0;
            try
            {
                ret = Math.Round((float)inkSpaceIn * DPI / 2540f);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                ret = 96.0;
            }

            return ret;
        }
        /// <summary>
        /// Converts each coordinate as pixels × 2540 / DPI, so (48, 96) at 96 DPI becomes (1270,
        /// 2540). On an exception the input point is returned unchanged.
        /// </summary>
        public static Point PointToInkSpace(Point inPt) 
        {
            Point outPt = new Point();
            try
            {
                outPt.X = (int)Math.Round((inPt.X * 2540f / (float)DPI));
                outPt.Y = (int)Math.Round((inPt.Y * 2540f / (float)DPI));
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                outPt = inPt;
            }
            return outPt;
        }
        /// <summary>
        /// The inverse of InkSpaceToDIP: 96 pixels at 96 DPI gives 2540. Math.Round rounds halves
        /// to even by default. On an exception the result is computed as if the DPI were 96.
        /// </summary>
        public static int DIPToInkSpace(double pixelSpaceIn)
        {
            // (pixelSpace as float / DPI) * 2540
            double ret = 0;
            try
            {
                ret = (int)Math.Round((float)pixelSpaceIn * 2540f / (float)DPI);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                ret = Math.Round(pixelSpaceIn * 2540 / 96.0);
            }
            return (int)ret;
        }
    }
}

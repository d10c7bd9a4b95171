// Stand-in for PowerPoint's renderer: draws a slide or one shape with GDI+ (white page, pictures,
// then text in each shape's box) and writes it in the requested picture format. Metafile formats
// (EMF, WMF) are written as PNG data, since GDI+ here cannot record metafiles.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Linq;

    static class Renderer
    {
        static readonly Graphics measure = Graphics.FromImage(new Bitmap(1, 1));

        internal static SizeF Measure(string text, Run run, float width)
        {
            lock (measure)
                using (var font = MakeFont(run, 1f))
                {
                    measure.PageUnit = GraphicsUnit.Point;
                    return measure.MeasureString(text, font, new SizeF(Math.Max(1, width), 100000));
                }
        }

        static System.Drawing.Font MakeFont(Run run, float scale)
        {
            var style = (run.Bold ? FontStyle.Bold : 0) | (run.Italic ? FontStyle.Italic : 0) | (run.Underline ? FontStyle.Underline : 0);
            return new System.Drawing.Font(run.FontName, Math.Max(1, run.Size * scale), style, GraphicsUnit.Point);
        }

        internal static System.Drawing.Image LoadImage(byte[] data) { return System.Drawing.Image.FromStream(new MemoryStream(data)); }

        internal static Bitmap RenderSlide(SlideImpl slide, int width, int height)
        {
            var bmp = new Bitmap(width, height);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.ScaleTransform(width / slide.Presentation.SlideWidth, height / slide.Presentation.SlideHeight);
                foreach (var shape in slide.ShapeList) Draw(g, shape, shape.Left, shape.Top);
            }
            return bmp;
        }

        internal static Bitmap RenderShape(ShapeImpl shape, int width, int height)
        {
            var bmp = new Bitmap(Math.Max(1, width), Math.Max(1, height));
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(shape.Picture != null ? Color.White : Color.Transparent);
                g.ScaleTransform(width / Math.Max(1, shape.Width), height / Math.Max(1, shape.Height));
                Draw(g, shape, 0, 0);
            }
            return bmp;
        }

        /// <summary>Draws in points; the graphics transform maps points to pixels.</summary>
        static void Draw(Graphics g, ShapeImpl shape, float left, float top)
        {
            if (shape.Picture != null)
                using (var img = LoadImage(shape.Picture)) g.DrawImage(img, left, top, shape.Width, shape.Height);
            if (shape.Text == null) return;
            var frame = shape.Text;
            float y = top + frame.MarginTop;
            g.PageUnit = GraphicsUnit.Pixel;
            foreach (var para in frame.Paras)
            {
                var run = para.First;
                float x = left + frame.MarginLeft + frame.LevelIndent(para), w = Math.Max(1, shape.Width - frame.MarginLeft - frame.MarginRight - frame.LevelIndent(para));
                // A font in pixels at 96 dpi is 4/3 of its size in points; the transform already scales points.
                using (var font = new System.Drawing.Font(run.FontName, Math.Max(1, run.Size), FontStyle.Regular, GraphicsUnit.Pixel))
                using (var brush = new SolidBrush(Color.FromArgb(run.Rgb & 0xFF, (run.Rgb >> 8) & 0xFF, (run.Rgb >> 16) & 0xFF)))
                {
                    var format = new StringFormat { Alignment = para.Alignment == PpParagraphAlignment.ppAlignCenter ? StringAlignment.Center : para.Alignment == PpParagraphAlignment.ppAlignRight ? StringAlignment.Far : StringAlignment.Near };
                    var size = g.MeasureString(para.Text.Length > 0 ? para.Text : " ", font, new SizeF(w, 100000), format);
                    g.DrawString(para.Text, font, brush, new RectangleF(x, y, w, size.Height), format);
                    y += size.Height;
                }
            }
        }

        internal static void Save(Bitmap bmp, string path, string filter)
        {
            string f = (filter ?? "PNG").ToUpperInvariant();
            var format = f == "JPG" || f == "JPEG" ? ImageFormat.Jpeg : f == "BMP" ? ImageFormat.Bmp : f == "GIF" ? ImageFormat.Gif : ImageFormat.Png;
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write)) bmp.Save(fs, format);
        }
    }
}

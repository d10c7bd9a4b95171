// Stand-in for DevComponents DotNetBar: the style objects designers fill in (ElementStyle, ItemStyle, ColorScheme).
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;

namespace DevComponents.DotNetBar
{
    /// <summary>Background, border, padding and text settings of an element; Paint draws the background and borders.</summary>
    public class ElementStyle
    {
        public string Class { get; set; } = "";
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColor2 { get; set; } = Color.Empty;
        public eColorSchemePart BackColorSchemePart { get; set; }
        public eColorSchemePart BackColor2SchemePart { get; set; }
        public int BackColorGradientAngle { get; set; }
        public eStyleBackgroundImage BackgroundImagePosition { get; set; }
        public Color BorderColor { get; set; } = Color.Empty;
        public Color BorderColor2 { get; set; } = Color.Empty;
        public Color BorderColorLight { get; set; } = Color.Empty;
        public Color BorderColorLight2 { get; set; } = Color.Empty;
        public eColorSchemePart BorderColorSchemePart { get; set; }
        public eStyleBorderType BorderLeft { get; set; }
        public eStyleBorderType BorderRight { get; set; }
        public eStyleBorderType BorderTop { get; set; }
        public eStyleBorderType BorderBottom { get; set; }
        public int BorderLeftWidth { get; set; }
        public int BorderRightWidth { get; set; }
        public int BorderTopWidth { get; set; }
        public int BorderBottomWidth { get; set; }
        public eCornerType CornerType { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingRight { get; set; }
        public int PaddingTop { get; set; }
        public int PaddingBottom { get; set; }
        public eStyleTextAlignment TextAlignment { get; set; }
        public eStyleTextAlignment TextLineAlignment { get; set; }
        public Color TextColor { get; set; } = Color.Empty;
        public Color TextShadowColor { get; set; } = Color.Empty;
        public Point TextShadowOffset { get; set; }

        /// <summary>The rectangle left for content once borders and padding are taken off.</summary>
        internal Rectangle Content(Rectangle r)
        {
            int l = Width(BorderLeft, BorderLeftWidth) + PaddingLeft, t = Width(BorderTop, BorderTopWidth) + PaddingTop;
            int w = r.Width - l - Width(BorderRight, BorderRightWidth) - PaddingRight;
            int h = r.Height - t - Width(BorderBottom, BorderBottomWidth) - PaddingBottom;
            return new Rectangle(r.X + l, r.Y + t, Math.Max(0, w), Math.Max(0, h));
        }

        internal void Paint(Graphics g, Rectangle r)
        {
            if (r.Width <= 0 || r.Height <= 0) return;
            Color c1 = !BackColor.IsEmpty ? BackColor : ColorScheme.SchemeColor(BackColorSchemePart);
            Color c2 = !BackColor2.IsEmpty ? BackColor2 : ColorScheme.SchemeColor(BackColor2SchemePart);
            if (!c1.IsEmpty && !c2.IsEmpty)
                using (var b = new LinearGradientBrush(r, c1, c2, BackColorGradientAngle)) g.FillRectangle(b, r);
            else if (!c1.IsEmpty)
                using (var b = new SolidBrush(c1)) g.FillRectangle(b, r);
            Color bc = !BorderColor.IsEmpty ? BorderColor : ColorScheme.SchemeColor(BorderColorSchemePart);
            if (bc.IsEmpty) bc = SystemColors.ControlDark;
            using (var p = new Pen(bc))
            {
                for (int i = 0; i < Width(BorderLeft, BorderLeftWidth); i++) g.DrawLine(p, r.Left + i, r.Top, r.Left + i, r.Bottom - 1);
                for (int i = 0; i < Width(BorderRight, BorderRightWidth); i++) g.DrawLine(p, r.Right - 1 - i, r.Top, r.Right - 1 - i, r.Bottom - 1);
                for (int i = 0; i < Width(BorderTop, BorderTopWidth); i++) g.DrawLine(p, r.Left, r.Top + i, r.Right - 1, r.Top + i);
                for (int i = 0; i < Width(BorderBottom, BorderBottomWidth); i++) g.DrawLine(p, r.Left, r.Bottom - 1 - i, r.Right - 1, r.Bottom - 1 - i);
            }
        }

        static int Width(eStyleBorderType t, int w) => t == eStyleBorderType.None ? 0 : Math.Max(1, w);
    }

    /// <summary>A colour given either directly or as a part of the colour scheme.</summary>
    public class ColorEx
    {
        public Color Color { get; set; } = Color.Empty;
        public eColorSchemePart ColorSchemePart { get; set; }
        internal Color Resolve() => !Color.IsEmpty ? Color : ColorScheme.SchemeColor(ColorSchemePart);
    }

    /// <summary>Panel and title style: gradient background, border kind, text alignment.</summary>
    public class ItemStyle
    {
        public ColorEx BackColor1 { get; } = new ColorEx();
        public ColorEx BackColor2 { get; } = new ColorEx();
        public ColorEx BorderColor { get; } = new ColorEx();
        public ColorEx ForeColor { get; } = new ColorEx();
        public eBorderType Border { get; set; }
        public int GradientAngle { get; set; }
        public StringAlignment Alignment { get; set; }

        internal void Paint(Graphics g, Rectangle r)
        {
            if (r.Width <= 0 || r.Height <= 0) return;
            Color c1 = BackColor1.Resolve(), c2 = BackColor2.Resolve();
            if (!c1.IsEmpty && !c2.IsEmpty)
                using (var b = new LinearGradientBrush(r, c1, c2, GradientAngle)) g.FillRectangle(b, r);
            else if (!c1.IsEmpty)
                using (var b = new SolidBrush(c1)) g.FillRectangle(b, r);
            if (Border == eBorderType.None) return;
            Color bc = BorderColor.Resolve();
            using (var p = new Pen(bc.IsEmpty ? SystemColors.ControlDark : bc))
                g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
        }

        internal void DrawText(Graphics g, string text, Font font, Rectangle r)
        {
            Color fc = ForeColor.Resolve();
            using (var b = new SolidBrush(fc.IsEmpty ? SystemColors.ControlText : fc))
            using (var f = new StringFormat { Alignment = Alignment, LineAlignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter })
                g.DrawString(Markup.Plain(text), font, b, r, f);
        }
    }

    /// <summary>Named colours of a control plus the scheme parts that styles refer to.</summary>
    public class ColorScheme
    {
        public Color BarCaptionInactiveBackground { get; set; } = SystemColors.InactiveCaption;
        public Color BarCaptionInactiveText { get; set; } = SystemColors.InactiveCaptionText;
        public Color TabItemSelectedBackground { get; set; } = SystemColors.Window;
        public Color TabItemSelectedBackground2 { get; set; } = SystemColors.Window;

        /// <summary>Parses a colour written as hexadecimal RGB ("0E6D38") or ARGB.</summary>
        public static Color GetColor(string rgbHex)
        {
            int v = int.Parse(rgbHex.TrimStart('#'), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return rgbHex.TrimStart('#').Length > 6 ? Color.FromArgb(v) : Color.FromArgb(255, Color.FromArgb(v));
        }

        internal static Color SchemeColor(eColorSchemePart part)
        {
            switch (part)
            {
                case eColorSchemePart.BarBackground: case eColorSchemePart.PanelBackground: return SystemColors.Control;
                case eColorSchemePart.BarBackground2: case eColorSchemePart.PanelBackground2: return SystemColors.ControlLight;
                case eColorSchemePart.PanelBorder: return SystemColors.ControlDark;
                case eColorSchemePart.ItemText: case eColorSchemePart.PanelText: return SystemColors.ControlText;
                default: return Color.Empty;
            }
        }
    }

    /// <summary>Item texts may carry simple markup (&lt;b&gt;, &lt;span ...&gt;, &lt;br/&gt;); the stand-in shows the plain text.</summary>
    internal static class Markup
    {
        internal static string Plain(string text)
        {
            if (string.IsNullOrEmpty(text) || text.IndexOf('<') < 0) return text ?? "";
            string s = System.Text.RegularExpressions.Regex.Replace(text, @"<br\s*/?>", "\n", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            s = System.Text.RegularExpressions.Regex.Replace(s, @"<[^>]*>", "");
            return System.Net.WebUtility.HtmlDecode(s);
        }
    }
}

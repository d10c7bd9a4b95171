// Stand-in for DevComponents DotNetBar: the items NordeDor puts on bars, ribbons and menus (button, label, check box, combo box, slider, control container).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A button showing its image and text; checkable, with sub-items that open in a popup.</summary>
    public class ButtonItem : BaseItem
    {
        bool isChecked;
        Image image, imageSmall;

        public ButtonItem() { }
        public ButtonItem(string sName) : base(sName) { }
        public ButtonItem(string sName, string ItemText) : base(sName, ItemText) { }

        public Image Image { get => image; set { image = value; Invalidate(true); } }
        public Image ImageSmall { get => imageSmall; set { imageSmall = value; Invalidate(true); } }
        public Icon Icon { get; set; }
        public int ImageIndex { get; set; } = -1;
        public Size ImageFixedSize { get; set; }
        public int ImagePaddingHorizontal { get; set; } = 8;
        public int ImagePaddingVertical { get; set; } = 6;
        public eImagePosition ImagePosition { get; set; }
        public eButtonStyle ButtonStyle { get; set; }
        public eButtonColor ColorTable { get; set; }
        public eHotTrackingStyle HotTrackingStyle { get; set; }
        public bool UseSmallImage { get; set; }
        public bool AutoCheckOnClick { get; set; }
        public bool AutoExpandOnClick { get; set; }
        public bool SplitButton { get; set; }
        public int SubItemsExpandWidth { get; set; } = 12;
        public Size FixedSize { get => explicitSize; set { explicitSize = value; Invalidate(true); } }
        public List<eShortcut> Shortcuts { get; } = new List<eShortcut>();
        public int PulseSpeed { get; set; } = 12;

        public virtual bool Checked
        {
            get => isChecked;
            set { if (isChecked == value) return; isChecked = value; Invalidate(false); OnCheckedChanged(); }
        }
        internal virtual void OnCheckedChanged() { }

        /// <summary>Flashes the button's highlight the given number of times to draw the eye to it.</summary>
        public void Pulse(int count)
        {
            if (host == null || count <= 0) return;
            var t = new Timer { Interval = Math.Max(50, 1000 / Math.Max(1, PulseSpeed) * 4) };
            int ticks = count * 2;
            t.Tick += (s, e) => { pulseOn = !pulseOn; Invalidate(false); if (--ticks <= 0) { pulseOn = false; t.Dispose(); Invalidate(false); } };
            t.Start();
        }
        bool pulseOn;

        internal Image ShownImage(bool small)
        {
            Image i = small ? imageSmall ?? image : image ?? imageSmall;
            if (i == null && Icon != null) i = Icon.ToBitmap();
            return i;
        }
        bool Small => UseSmallImage || ImagePosition != eImagePosition.Top || host == null || host.MenuMode;
        Size ImageSize(Image i)
        {
            if (i == null) return Size.Empty;
            if (ImageFixedSize.Width > 0) return ImageFixedSize;
            return Small ? new Size(Math.Min(i.Width, 16), Math.Min(i.Height, 16)) : new Size(Math.Min(i.Width, 32), Math.Min(i.Height, 32));
        }
        bool ShowText(Image i) => host != null && host.MenuMode || ButtonStyle != eButtonStyle.Default || i == null || this is RibbonTabItem;
        bool ShowImage => ButtonStyle != eButtonStyle.TextOnlyAlways;
        bool Top => ImagePosition == eImagePosition.Top && !(host != null && host.MenuMode);
        int Arrow => CanExpand ? Math.Max(8, SubItemsExpandWidth) : 0;

        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            var img = ShowImage ? ShownImage(Small) : null;
            var isz = ImageSize(img);
            var tsz = ShowText(img) ? MeasureText(Text, owner?.Font ?? Control.DefaultFont) : Size.Empty;
            Size s = Top
                ? new Size(Math.Max(isz.Width, tsz.Width) + 8, isz.Height + tsz.Height + 8 + Arrow)
                : new Size(isz.Width + tsz.Width + (isz.Width > 0 && tsz.Width > 0 ? 4 : 0) + 8 + Arrow + (host != null && host.MenuMode ? 16 : 0), Math.Max(isz.Height, tsz.Height) + 6);
            if (explicitSize.Width > 0) s.Width = explicitSize.Width;
            if (explicitSize.Height > 0) s.Height = explicitSize.Height;
            return s;
        }

        internal override void Paint(Graphics g)
        {
            var r = bounds;
            ItemDraw.Background(g, r, Enabled && (Hot || Pressed || pulseOn), Checked || Expanded);
            var img = ShowImage ? ShownImage(Small) : null;
            var isz = ImageSize(img);
            bool text = ShowText(img);
            var content = new Rectangle(r.X + 4, r.Y + 3, r.Width - 8 - (Top ? 0 : Arrow), r.Height - 6 - (Top ? Arrow : 0));
            if (Top)
            {
                if (img != null) ItemDraw.Image(g, img, new Rectangle(content.X + (content.Width - isz.Width) / 2, content.Y + 1, isz.Width, isz.Height), Enabled);
                if (text) ItemDraw.Text(g, Text, host.Font, new Rectangle(content.X, content.Y + isz.Height + 2, content.Width, content.Height - isz.Height - 2), Enabled, TextFormatFlags.HorizontalCenter | TextFormatFlags.Top);
                if (Arrow > 0) ItemDraw.Arrow(g, new Rectangle(r.X, r.Bottom - Arrow - 2, r.Width, Arrow), Enabled);
            }
            else
            {
                int x = content.X;
                if (img != null) { ItemDraw.Image(g, img, new Rectangle(x, content.Y + (content.Height - isz.Height) / 2, isz.Width, isz.Height), Enabled); x += isz.Width + 4; }
                else if (host.MenuMode) x += 20;
                if (host.MenuMode && Checked && img == null) ItemDraw.Check(g, new Rectangle(content.X, content.Y, 16, content.Height));
                if (text) ItemDraw.Text(g, Text, host.Font, new Rectangle(x, content.Y, content.Right - x, content.Height), Enabled, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                if (Arrow > 0) ItemDraw.Arrow(g, new Rectangle(r.Right - Arrow - 2, r.Y, Arrow, r.Height), Enabled, host.MenuMode);
            }
        }

        internal override void ItemClick(Point p)
        {
            if (!Enabled) return;
            bool inArrow = Top ? p.Y >= bounds.Bottom - Arrow - 4 : p.X >= bounds.Right - Arrow - 4;
            if (CanExpand && (AutoExpandOnClick || inArrow || host != null && host.MenuMode)) { Expanded = !Expanded; return; }
            host?.CloseMenus();
            if (AutoCheckOnClick) Checked = !Checked;
            RaiseClick();
        }

        internal override void CopyTo(BaseItem c)
        {
            base.CopyTo(c);
            var b = (ButtonItem)c;
            b.image = image; b.imageSmall = imageSmall; b.Icon = Icon; b.isChecked = isChecked; b.ButtonStyle = ButtonStyle;
            b.AutoCheckOnClick = AutoCheckOnClick; b.AutoExpandOnClick = AutoExpandOnClick; b.SplitButton = SplitButton;
        }
    }

    /// <summary>A line of text (optionally boxed or underlined) on a bar or in a menu.</summary>
    public class LabelItem : BaseItem
    {
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public Color SingleLineColor { get; set; } = SystemColors.ControlDark;
        public eBorderType BorderType { get; set; }
        public eBorderSide BorderSide { get; set; } = eBorderSide.Left | eBorderSide.Right | eBorderSide.Top | eBorderSide.Bottom;
        public Font Font { get; set; }
        public StringAlignment TextAlignment { get; set; }
        public bool WordWrap { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingTop { get; set; }
        public int PaddingBottom { get; set; }

        Font F => Font ?? host?.Font ?? Control.DefaultFont;

        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            Size t = WordWrap && explicitSize.Width > 0
                ? TextRenderer.MeasureText(Markup.Plain(Text), F, new Size(explicitSize.Width - PaddingLeft - 4, 0), TextFormatFlags.WordBreak)
                : MeasureText(Text, F);
            var s = new Size(t.Width + PaddingLeft + 4, Math.Max(t.Height, F.Height) + PaddingTop + PaddingBottom + 4);
            if (explicitSize.Width > 0) s.Width = explicitSize.Width;
            if (explicitSize.Height > 0) s.Height = explicitSize.Height;
            return s;
        }

        internal override void Paint(Graphics g)
        {
            var r = bounds;
            if (!BackColor.IsEmpty) using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, r);
            if (BorderType != eBorderType.None)
                using (var p = new Pen(SingleLineColor))
                {
                    if ((BorderSide & eBorderSide.Bottom) != 0) g.DrawLine(p, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
                    if ((BorderSide & eBorderSide.Top) != 0) g.DrawLine(p, r.Left, r.Top, r.Right - 1, r.Top);
                    if ((BorderSide & eBorderSide.Left) != 0) g.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom - 1);
                    if ((BorderSide & eBorderSide.Right) != 0) g.DrawLine(p, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
                }
            var flags = TextFormatFlags.VerticalCenter | (WordWrap ? TextFormatFlags.WordBreak : TextFormatFlags.EndEllipsis)
                | (TextAlignment == StringAlignment.Center ? TextFormatFlags.HorizontalCenter : TextAlignment == StringAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left);
            var tr = new Rectangle(r.X + 2 + PaddingLeft, r.Y + 2 + PaddingTop, r.Width - 4 - PaddingLeft, r.Height - 4 - PaddingTop - PaddingBottom);
            ItemDraw.Text(g, Text, F, tr, Enabled, flags, ForeColor);
        }

        internal override void ItemClick(Point p) { if (Enabled) RaiseClick(); }
    }

    /// <summary>Arguments of CheckBoxItem.CheckedChanged.</summary>
    public class CheckBoxChangeEventArgs : EventArgs
    {
        internal CheckBoxChangeEventArgs() { }
    }

    /// <summary>A check box or radio button item; a click toggles it (a radio button unchecks its siblings).</summary>
    public class CheckBoxItem : BaseItem
    {
        bool isChecked;
        public eCheckBoxStyle CheckBoxStyle { get; set; }
        public event EventHandler<CheckBoxChangeEventArgs> CheckedChanged;

        public bool Checked
        {
            get => isChecked;
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                if (value && CheckBoxStyle == eCheckBoxStyle.RadioButton && Parent != null)
                    foreach (var s in Parent.SubItems.OfType<CheckBoxItem>().Where(s => s != this && s.CheckBoxStyle == eCheckBoxStyle.RadioButton)) s.Checked = false;
                Invalidate(false);
                CheckedChanged?.Invoke(this, new CheckBoxChangeEventArgs());
            }
        }
        public CheckState CheckState { get => Checked ? CheckState.Checked : CheckState.Unchecked; set => Checked = value != CheckState.Unchecked; }

        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            var t = MeasureText(Text, owner?.Font ?? Control.DefaultFont);
            return new Size(explicitSize.Width > 0 ? explicitSize.Width : t.Width + 24, Math.Max(t.Height, 16) + 6);
        }

        internal override void Paint(Graphics g)
        {
            var r = bounds;
            ItemDraw.Background(g, r, Enabled && Hot, false);
            var box = new Rectangle(r.X + 4, r.Y + (r.Height - 13) / 2, 13, 13);
            if (CheckBoxStyle == eCheckBoxStyle.RadioButton) ControlPaint.DrawRadioButton(g, box, Checked ? ButtonState.Checked : ButtonState.Normal);
            else ControlPaint.DrawCheckBox(g, box, (Checked ? ButtonState.Checked : ButtonState.Normal) | (Enabled ? 0 : ButtonState.Inactive));
            ItemDraw.Text(g, Text, host.Font, new Rectangle(r.X + 22, r.Y, r.Width - 22, r.Height), Enabled, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
        }

        internal override void ItemClick(Point p)
        {
            if (!Enabled) return;
            Checked = CheckBoxStyle == eCheckBoxStyle.RadioButton || !Checked;
            RaiseClick();
        }
    }

    /// <summary>An item that shows a real control (placed by the ItemControl showing the item).</summary>
    public class ControlContainerItem : BaseItem
    {
        Control control;
        public Control Control { get => control; set { control = value; Invalidate(true); } }
        public bool AllowItemResize { get; set; }
        public eMenuVisibility MenuVisibility { get; set; }
        internal override Control HostedControl => control;
        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; if (control != null) control.Enabled = value; } }

        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            var c = control;
            var s = c == null ? new Size(16, 16) : c.Size;
            if (explicitSize.Width > 0) s.Width = explicitSize.Width;
            if (explicitSize.Height > 0) s.Height = explicitSize.Height;
            return s;
        }
        internal override void Arrange(Rectangle r, ItemControl owner)
        {
            base.Arrange(r, owner);
            var c = control;
            if (c != null) owner.PlaceControl(c, AllowItemResize ? r : new Rectangle(r.Location, c.Size));
        }
        internal override void ItemClick(Point p) { }
    }

    /// <summary>A drop-down list item (a real ComboBox) with an optional caption; selecting raises SelectedIndexChanged and Click.</summary>
    public class ComboBoxItem : BaseItem
    {
        internal readonly ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 100 };

        public ComboBoxItem() { combo.SelectedIndexChanged += Combo_SelectedIndexChanged; combo.MouseMove += (s, e) => MouseMove?.Invoke(this, e); }

        public ComboBox.ObjectCollection Items => combo.Items;
        public int SelectedIndex { get => combo.SelectedIndex; set => combo.SelectedIndex = value; }
        public object SelectedItem { get => combo.SelectedItem; set => combo.SelectedItem = value; }
        public int ComboWidth { get => combo.Width; set { combo.Width = value; Invalidate(true); } }
        public int DropDownHeight { get => combo.DropDownHeight; set => combo.DropDownHeight = Math.Max(1, value); }
        public int DropDownWidth { get => combo.DropDownWidth; set => combo.DropDownWidth = Math.Max(1, value); }
        public int ItemHeight { get => combo.ItemHeight; set => combo.ItemHeight = Math.Max(1, value); }
        public bool AlwaysShowCaption { get; set; }
        /// <summary>Hint for an empty selection (stored).</summary>
        public string WatermarkText { get; set; } = "";
        /// <summary>When set, the next selection change raises no Click (then the flag clears): for selections made from code.</summary>
        public bool NordeDorClickIgnore { get; set; }
        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; combo.Enabled = value; } }

        public event EventHandler SelectedIndexChanged;
        public event MouseEventHandler MouseMove;
        internal override Control HostedControl => combo;

        void Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            SelectedIndexChanged?.Invoke(this, e);
            if (NordeDorClickIgnore) NordeDorClickIgnore = false; else RaiseClick();
        }

        bool Caption => AlwaysShowCaption && !string.IsNullOrEmpty(Text);
        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            var t = Caption ? MeasureText(Text, owner?.Font ?? Control.DefaultFont) : Size.Empty;
            return new Size(t.Width + (Caption ? 4 : 0) + combo.Width + 4, Math.Max(t.Height, combo.Height) + 4);
        }
        internal override void Arrange(Rectangle r, ItemControl owner)
        {
            base.Arrange(r, owner);
            owner.PlaceControl(combo, new Rectangle(r.Right - combo.Width - 2, r.Y + (r.Height - combo.Height) / 2, combo.Width, combo.Height));
        }
        internal override void Paint(Graphics g)
        {
            if (Caption) ItemDraw.Text(g, Text, host.Font, new Rectangle(bounds.X + 2, bounds.Y, bounds.Width - combo.Width - 6, bounds.Height), Enabled, TextFormatFlags.VerticalCenter);
        }
        internal override void ItemClick(Point p) { }
        internal override void CopyTo(BaseItem c)
        {
            base.CopyTo(c);
            var b = (ComboBoxItem)c;
            b.combo.Items.AddRange(combo.Items.Cast<object>().ToArray());
            b.ComboWidth = ComboWidth; b.combo.SelectedIndex = combo.SelectedIndex; b.AlwaysShowCaption = AlwaysShowCaption; b.WatermarkText = WatermarkText;
        }
    }

    /// <summary>A slider (a real TrackBar) with its text beside it; moving it raises ValueChanged.</summary>
    public class SliderItem : BaseItem
    {
        readonly TrackBar bar = new TrackBar { AutoSize = false, Height = 24, Width = 100, TickStyle = TickStyle.None };
        public SliderItem() { bar.ValueChanged += (s, e) => ValueChanged?.Invoke(this, e); }

        public int Minimum { get => bar.Minimum; set => bar.Minimum = value; }
        public int Maximum { get => bar.Maximum; set => bar.Maximum = value; }
        public int Value { get => bar.Value; set => bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, value)); }
        public eSliderLabelPosition LabelPosition { get; set; }
        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; bar.Enabled = value; } }
        public event EventHandler ValueChanged;
        internal override Control HostedControl => bar;

        int LabelWidth => Math.Max(24, MeasureText(Text, host?.Font ?? Control.DefaultFont).Width + 4);
        internal override Size Measure(ItemControl owner) { host = owner ?? host; return new Size(bar.Width + LabelWidth, bar.Height + 2); }
        internal override void Arrange(Rectangle r, ItemControl owner)
        {
            base.Arrange(r, owner);
            int x = LabelPosition == eSliderLabelPosition.Right ? r.X : r.Right - bar.Width;
            owner.PlaceControl(bar, new Rectangle(x, r.Y + 1, bar.Width, bar.Height));
        }
        internal override void Paint(Graphics g)
        {
            var tr = LabelPosition == eSliderLabelPosition.Right ? new Rectangle(bounds.X + bar.Width, bounds.Y, LabelWidth, bounds.Height) : new Rectangle(bounds.X, bounds.Y, LabelWidth, bounds.Height);
            ItemDraw.Text(g, Text, host.Font, tr, Enabled, TextFormatFlags.VerticalCenter);
        }
        internal override void ItemClick(Point p) { }
    }

    /// <summary>An item of a dock bar that shows a panel control.</summary>
    public class DockContainerItem : ControlContainerItem { }

    /// <summary>Drawing shared by the items.</summary>
    internal static class ItemDraw
    {
        internal static void Background(Graphics g, Rectangle r, bool hot, bool down)
        {
            if (!hot && !down) return;
            using (var b = new SolidBrush(down ? Color.FromArgb(255, 214, 156) : Color.FromArgb(255, 240, 200))) g.FillRectangle(b, r);
            using (var p = new Pen(Color.FromArgb(194, 160, 100))) g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
        }
        static readonly System.Drawing.Imaging.ImageAttributes Faded = Fade();
        static System.Drawing.Imaging.ImageAttributes Fade()
        {
            var a = new System.Drawing.Imaging.ImageAttributes();
            a.SetColorMatrix(new System.Drawing.Imaging.ColorMatrix(new[] {
                new[] { .3f, .3f, .3f, 0, 0 }, new[] { .59f, .59f, .59f, 0, 0 }, new[] { .11f, .11f, .11f, 0, 0 }, new[] { 0, 0, 0, .4f, 0 }, new[] { 0, 0, 0, 0, 1f } }));
            return a;
        }
        internal static void Image(Graphics g, Image img, Rectangle r, bool enabled)
        {
            if (enabled) g.DrawImage(img, r);
            else g.DrawImage(img, r, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, Faded);
        }
        internal static void Text(Graphics g, string text, Font f, Rectangle r, bool enabled, TextFormatFlags flags, Color color = default(Color))
        {
            if (string.IsNullOrEmpty(text) || r.Width <= 0 || r.Height <= 0) return;
            TextRenderer.DrawText(g, Markup.Plain(text), f, r, !enabled ? SystemColors.GrayText : color.IsEmpty ? SystemColors.ControlText : color, flags | TextFormatFlags.NoPrefix);
        }
        internal static void Arrow(Graphics g, Rectangle r, bool enabled, bool right = false)
        {
            int cx = r.X + r.Width / 2, cy = r.Y + r.Height / 2;
            var pts = right ? new[] { new Point(cx - 2, cy - 4), new Point(cx + 2, cy), new Point(cx - 2, cy + 4) }
                            : new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) };
            using (var b = new SolidBrush(enabled ? SystemColors.ControlText : SystemColors.GrayText)) g.FillPolygon(b, pts);
        }
        internal static void Check(Graphics g, Rectangle r)
        {
            using (var p = new Pen(SystemColors.ControlText, 2))
                g.DrawLines(p, new[] { new Point(r.X + 3, r.Y + r.Height / 2), new Point(r.X + 6, r.Y + r.Height / 2 + 3), new Point(r.X + 12, r.Y + r.Height / 2 - 4) });
        }
    }
}

// Stand-in for DevComponents DotNetBar: the X controls, the MDI tab strip, balloons and tooltips, the style manager, the combo item.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A push button.</summary>
    public class ButtonX : Button { }

    /// <summary>A label whose text may carry simple markup; it is shown as plain text, wrapped when WordWrap is set.</summary>
    public class LabelX : Label
    {
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public bool WordWrap { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            BackgroundStyle.Paint(e.Graphics, ClientRectangle);
            var flags = TextFormatFlags.NoPrefix | (WordWrap ? TextFormatFlags.WordBreak : TextFormatFlags.EndEllipsis | TextFormatFlags.VerticalCenter);
            if (TextAlign == ContentAlignment.TopCenter || TextAlign == ContentAlignment.MiddleCenter || TextAlign == ContentAlignment.BottomCenter) flags |= TextFormatFlags.HorizontalCenter;
            TextRenderer.DrawText(e.Graphics, Markup.Plain(Text), Font, BackgroundStyle.Content(ClientRectangle), Enabled ? ForeColor : SystemColors.GrayText, flags);
        }
    }

    /// <summary>A marker object the tab strip uses for one MDI child (its AttachedControl).</summary>
    public class TabItem : BaseItem
    {
        public Control AttachedControl { get; set; }
        /// <summary>Colour index of the tab; the strip tints the tab with it.</summary>
        public eTabItemColor PredefinedColor { get; set; }
    }

    /// <summary>
    /// A strip of tabs. With MdiTabbedDocuments it shows one tab per MDI child of MdiForm: children opening add a tab
    /// (TabItemOpen), closing removes it, a click on a tab activates its form, the close box closes it.
    /// </summary>
    public class TabStrip : Control
    {
        static readonly Color[] Palette = { SystemColors.Control, Color.FromArgb(221, 235, 247), Color.FromArgb(235, 241, 222), Color.FromArgb(253, 233, 217),
            Color.FromArgb(242, 220, 219), Color.FromArgb(229, 224, 236), Color.FromArgb(218, 238, 243), Color.FromArgb(255, 242, 204) };
        Form mdiForm;
        TabItem selected;

        public TabStrip() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true); Height = 24; }

        public List<TabItem> Tabs { get; } = new List<TabItem>();
        public ColorScheme ColorScheme { get; } = new ColorScheme();
        public Font SelectedTabFont { get; set; }
        public bool MdiTabbedDocuments { get; set; }
        public bool AutoHideSystemBox { get; set; }
        public bool AutoSelectAttachedControl { get; set; }
        public bool CanReorderTabs { get; set; }
        public bool CloseButtonOnTabsAlwaysDisplayed { get; set; }
        public bool CloseButtonOnTabsVisible { get; set; }
        public bool CloseButtonVisible { get; set; }
        public eTabCloseButtonPosition CloseButtonPosition { get; set; }
        public eTabStripStyle Style { get; set; }
        public eTabStripAlignment TabAlignment { get; set; }
        public eTabLayoutType TabLayoutType { get; set; }
        public event EventHandler TabItemOpen;

        public TabItem SelectedTab
        {
            get => selected;
            set { selected = value; Invalidate(); }
        }

        public Form MdiForm
        {
            get => mdiForm;
            set
            {
                if (mdiForm != null) mdiForm.MdiChildActivate -= MdiChildActivate;
                mdiForm = value;
                if (mdiForm != null) mdiForm.MdiChildActivate += MdiChildActivate;
            }
        }

        void MdiChildActivate(object sender, EventArgs e)
        {
            if (!MdiTabbedDocuments) return;
            var child = mdiForm.ActiveMdiChild;
            if (child == null) return;
            var tab = Tabs.FirstOrDefault(t => t.AttachedControl == child);
            if (tab == null)
            {
                tab = new TabItem { AttachedControl = child, Text = child.Text };
                Tabs.Add(tab);
                child.TextChanged += (s, a) => { tab.Text = child.Text; Invalidate(); };
                child.FormClosed += (s, a) => { Tabs.Remove(tab); if (selected == tab) selected = null; Invalidate(); };
                TabItemOpen?.Invoke(tab, EventArgs.Empty);
            }
            selected = tab;
            Invalidate();
        }

        Rectangle Close(Rectangle r) => new Rectangle(r.Right - 16, r.Y + (r.Height - 12) / 2, 12, 12);

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.Clear(BackColor);
            int x = 2;
            foreach (var t in Tabs)
            {
                var font = t == selected && SelectedTabFont != null ? SelectedTabFont : Font;
                int w = TextRenderer.MeasureText(Markup.Plain(t.Text), font).Width + 12 + (CloseButtonOnTabsVisible ? 16 : 0);
                var r = new Rectangle(x, 2, w, Height - 2);
                t.bounds = r;
                Color c1 = t == selected ? ColorScheme.TabItemSelectedBackground : Palette[Math.Abs((int)t.PredefinedColor) % Palette.Length];
                Color c2 = t == selected ? ColorScheme.TabItemSelectedBackground2 : c1;
                using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(r, c1, c2, 90f)) g.FillRectangle(b, r);
                g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
                TextRenderer.DrawText(g, Markup.Plain(t.Text), font, new Rectangle(r.X + 6, r.Y, r.Width - 6 - (CloseButtonOnTabsVisible ? 16 : 0), r.Height), ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
                if (CloseButtonOnTabsVisible && (t == selected || CloseButtonOnTabsAlwaysDisplayed))
                    TextRenderer.DrawText(g, "x", Font, Close(r), ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                x += w + 2;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            var t = Tabs.FirstOrDefault(x => x.bounds.Contains(e.Location));
            if (t == null || e.Button != MouseButtons.Left) return;
            var form = t.AttachedControl as Form;
            if (CloseButtonOnTabsVisible && t == selected && Close(t.bounds).Contains(e.Location)) { form?.Close(); return; }
            SelectedTab = t;
            if (form != null) form.Activate(); else if (AutoSelectAttachedControl) t.AttachedControl?.BringToFront();
        }
    }

    /// <summary>A small captioned message window that closes on its close box or after AutoCloseTimeOut seconds.</summary>
    public class Balloon : Form
    {
        readonly Timer closeTimer = new Timer();
        bool activate = true;

        public Balloon()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            TopMost = true;
            BackColor = SystemColors.Info;
            Size = new Size(250, 100);
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            closeTimer.Tick += (s, e) => { closeTimer.Stop(); Close(); };
        }

        public eBallonStyle Style { get; set; }
        public string CaptionText { get; set; } = "";
        public Font CaptionFont { get; set; }
        public bool AutoClose { get; set; }
        /// <summary>Seconds the balloon stays up when AutoClose is set.</summary>
        public int AutoCloseTimeOut { get; set; } = 5;
        public eAlertAnimation AlertAnimation { get; set; }
        public int AlertAnimationDuration { get; set; }
        public bool ShowCloseButton { get; set; } = true;
        public event EventHandler CloseButtonClick;

        Font Caption => CaptionFont ?? new Font(Font, FontStyle.Bold);
        Rectangle CloseBox => new Rectangle(Width - 20, 4, 16, 16);
        int TextTop => 8 + TextRenderer.MeasureText(CaptionText ?? "", Caption).Height + 4;

        protected override bool ShowWithoutActivation => !activate;

        /// <summary>Makes the balloon tall enough for its text at the current width.</summary>
        public void AutoResize()
        {
            var t = TextRenderer.MeasureText(Markup.Plain(Text), Font, new Size(Width - 16, 0), TextFormatFlags.WordBreak);
            Height = TextTop + t.Height + 10;
        }

        public void RecalcLayout() => Invalidate();

        public void Show(bool balloonFocus) { activate = balloonFocus; Start(); Show(); }

        /// <summary>Shows the balloon under the control.</summary>
        public void Show(Control referenceControl, bool balloonFocus)
        {
            var p = referenceControl.PointToScreen(new Point(0, referenceControl.Height));
            Location = p;
            Show(balloonFocus);
        }

        /// <summary>Shows the balloon under the item.</summary>
        public void Show(BaseItem item, bool balloonFocus)
        {
            if (item.host != null && item.host.IsHandleCreated) Location = item.host.PointToScreen(new Point(item.bounds.Left, item.bounds.Bottom));
            Show(balloonFocus);
        }

        void Start()
        {
            if (!AutoClose) return;
            closeTimer.Interval = Math.Max(1, AutoCloseTimeOut) * 1000;
            closeTimer.Start();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.DrawRectangle(SystemPens.WindowFrame, 0, 0, Width - 1, Height - 1);
            int x = 8;
            if (Icon != null && Style == eBallonStyle.Alert) { g.DrawIcon(new Icon(Icon, 16, 16), 8, 8); x = 28; }
            TextRenderer.DrawText(g, CaptionText, Caption, new Rectangle(x, 8, Width - x - 24, TextTop - 8), SystemColors.InfoText, TextFormatFlags.NoPrefix);
            TextRenderer.DrawText(g, Markup.Plain(Text), Font, new Rectangle(8, TextTop, Width - 16, Height - TextTop - 4), SystemColors.InfoText, TextFormatFlags.WordBreak | TextFormatFlags.NoPrefix);
            if (ShowCloseButton) TextRenderer.DrawText(g, "x", Font, CloseBox, SystemColors.InfoText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!ShowCloseButton || !CloseBox.Contains(e.Location)) return;
            CloseButtonClick?.Invoke(this, EventArgs.Empty);
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) closeTimer.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>Balloon tips for controls: a caption and text per control, shown on hover or by ShowBalloon.</summary>
    public class BalloonTip : Component
    {
        readonly Dictionary<Control, string[]> tips = new Dictionary<Control, string[]>();
        public eAlertAnimation AlertAnimation { get; set; }

        public void SetBalloonCaption(Control control, string caption) => Entry(control)[0] = caption ?? "";
        public void SetBalloonText(Control control, string text) => Entry(control)[1] = text ?? "";

        /// <summary>Shows the control's balloon under it; it closes by itself after a few seconds.</summary>
        public void ShowBalloon(Control control)
        {
            if (!tips.TryGetValue(control, out var t) || string.IsNullOrEmpty(t[1]) || !control.IsHandleCreated) return;
            var b = new Balloon { CaptionText = t[0], Text = t[1], AutoClose = true, AlertAnimation = AlertAnimation };
            b.AutoResize();
            b.Show(control, false);
        }

        string[] Entry(Control c)
        {
            if (!tips.TryGetValue(c, out var t))
            {
                tips[c] = t = new[] { "", "" };
                c.MouseHover += (s, e) => ShowBalloon(c);
            }
            return t;
        }
    }

    /// <summary>Rich tooltips component; the forms set only its licence key (stored, never checked).</summary>
    public class SuperTooltip : Component
    {
        public string LicenseKey { get; set; } = "";
    }

    /// <summary>Holds the application's visual style and Metro colours.</summary>
    public class StyleManager : Component
    {
        public static Metro.ColorTables.MetroColorGeneratorParameters MetroColorGeneratorParameters { get; set; }
        public eStyle ManagerStyle { get; set; }
        public Metro.ColorTables.MetroColorGeneratorParameters MetroColorParameters
        {
            get => MetroColorGeneratorParameters;
            set => MetroColorGeneratorParameters = value;
        }
    }
}

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>A text box with a stored border style and two optional custom buttons (their settings are kept).</summary>
    public class TextBoxX : TextBox
    {
        public ElementStyle Border { get; } = new ElementStyle();
        public TextBoxButton ButtonCustom { get; } = new TextBoxButton();
        public TextBoxButton ButtonCustom2 { get; } = new TextBoxButton();
    }

    /// <summary>Settings of a text box's custom button.</summary>
    public class TextBoxButton
    {
        public int DisplayPosition { get; set; }
        public Image Image { get; set; }
        public string Text { get; set; } = "";
    }
}

namespace DevComponents.DotNetBar.Metro.ColorTables
{
    /// <summary>The two colours Metro colour tables are generated from.</summary>
    public class MetroColorGeneratorParameters
    {
        public MetroColorGeneratorParameters(Color canvasColor, Color baseColor) { CanvasColor = canvasColor; BaseColor = baseColor; }
        public Color CanvasColor { get; }
        public Color BaseColor { get; }
    }
}

namespace DevComponents.DotNetBar.Metro
{
    /// <summary>A panel of Metro tiles (items laid out by containers).</summary>
    public class MetroTilePanel : ItemControl { }

    /// <summary>A Metro tile: a coloured square of TileSize with its image and title; a click raises Click.</summary>
    public class MetroTileItem : BaseItem
    {
        public MetroTileItem() { }
        public Image Image { get; set; }
        public Size TileSize { get; set; } = new Size(150, 150);
        public ElementStyle TileStyle { get; } = new ElementStyle();
        public string TitleText { get; set; } = "";
        public ContentAlignment TitleTextAlignment { get; set; } = ContentAlignment.BottomLeft;
        public ContentAlignment ImageTextAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public Point ImageIndent { get; set; }
        public Color SymbolColor { get; set; }
        public bool ThemeAware { get; set; } = true;

        internal override Size Measure(ItemControl owner) { host = owner ?? host; return TileSize; }

        internal override void Paint(Graphics g)
        {
            var r = bounds;
            if (TileStyle.BackColor.IsEmpty) using (var b = new SolidBrush(Color.FromArgb(43, 87, 154))) g.FillRectangle(b, r);
            TileStyle.Paint(g, r);
            if (Hot) using (var p = new Pen(Color.White, 2)) g.DrawRectangle(p, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2);
            if (Image != null)
            {
                var at = Align(ImageTextAlignment, r, Image.Size);
                g.DrawImage(Image, at.X + ImageIndent.X, at.Y + ImageIndent.Y, Image.Width, Image.Height);
            }
            string title = string.IsNullOrEmpty(TitleText) ? Text : TitleText;
            if (string.IsNullOrEmpty(title)) return;
            var inner = Rectangle.Inflate(r, -6, -4);
            var f = TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak
                | (TitleTextAlignment.ToString().StartsWith("Top") ? TextFormatFlags.Top : TitleTextAlignment.ToString().StartsWith("Middle") ? TextFormatFlags.VerticalCenter : TextFormatFlags.Bottom)
                | (TitleTextAlignment.ToString().EndsWith("Center") ? TextFormatFlags.HorizontalCenter : TitleTextAlignment.ToString().EndsWith("Right") ? TextFormatFlags.Right : TextFormatFlags.Left);
            TextRenderer.DrawText(g, Markup.Plain(title), host.Font, inner, TileStyle.TextColor.IsEmpty ? Color.White : TileStyle.TextColor, f);
        }

        static Point Align(ContentAlignment a, Rectangle r, Size s)
        {
            string n = a.ToString();
            int x = n.EndsWith("Left") ? r.X + 6 : n.EndsWith("Right") ? r.Right - s.Width - 6 : r.X + (r.Width - s.Width) / 2;
            int y = n.StartsWith("Top") ? r.Y + 6 : n.StartsWith("Bottom") ? r.Bottom - s.Height - 6 : r.Y + (r.Height - s.Height) / 2;
            return new Point(x, y);
        }
    }
}

namespace DevComponents.Editors
{
    /// <summary>An entry of a ComboBoxItem: its text (shown in the list) and image.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class ComboItem : Component
    {
        public string Text { get; set; } = "";
        public Image Image { get; set; }
        public override string ToString() => Text;
    }
}

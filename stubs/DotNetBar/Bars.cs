// Stand-in for DevComponents DotNetBar: bars, dock sites and their manager, item panels, styled panels.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A panel of items laid out in a row or column.</summary>
    public class ItemPanel : ItemControl
    {
        public ItemPanel() { BackColor = SystemColors.Window; }
        public bool ResizeItemsToFit { get; set; } = true;
    }

    /// <summary>Arguments of DotNetBarManager.BarClosing; setting Cancel keeps the bar open.</summary>
    public class BarClosingEventArgs : CancelEventArgs { }

    /// <summary>A toolbar or status bar; in a dock site it stretches along the site and sizes itself to its items.</summary>
    public class Bar : ItemControl, ISupportInitialize
    {
        const int CaptionHeight = 18;
        eDockSide dockSide;

        public Bar() { Dock = DockStyle.Top; }

        public bool Stretch { get; set; }
        public int DockLine { get; set; }
        public int DockOffset { get; set; }
        public eGrabHandleStyle GrabHandleStyle { get; set; }

        /// <summary>Moving the bar to another side puts it into the manager's toolbar dock site for that side.</summary>
        public eDockSide DockSide
        {
            get => dockSide;
            set { dockSide = value; Manager?.DockBar(this, value); }
        }

        internal DotNetBarManager Manager => (Parent as DockSite)?.Manager;

        public BaseItem GetItem(string name) => AllItems().FirstOrDefault(i => i.Name == name);

        public void BeginInit() { }
        public void EndInit() => RecalcLayout();

        bool Caption => GrabHandleStyle == eGrabHandleStyle.Caption;
        Rectangle CloseBox => new Rectangle(Width - CaptionHeight, 0, CaptionHeight, CaptionHeight);
        internal override Rectangle ItemArea => Caption ? new Rectangle(0, CaptionHeight, Width, Math.Max(0, Height - CaptionHeight)) : ClientRectangle;

        internal override void ArrangeItems()
        {
            if (Dock == DockStyle.Top || Dock == DockStyle.Bottom)
            {
                int h = Math.Max(ItemsSize().Height + 2, 22) + (Caption ? CaptionHeight : 0);
                if (Height != h) Height = h;
            }
            base.ArrangeItems();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            using (var b = new SolidBrush(BackColor)) e.Graphics.FillRectangle(b, ClientRectangle);
            if (Caption)
            {
                e.Graphics.FillRectangle(SystemBrushes.InactiveCaption, 0, 0, Width, CaptionHeight);
                TextRenderer.DrawText(e.Graphics, Text, Font, new Rectangle(4, 0, Width - CaptionHeight - 4, CaptionHeight), SystemColors.InactiveCaptionText, TextFormatFlags.VerticalCenter);
                TextRenderer.DrawText(e.Graphics, "x", Font, CloseBox, SystemColors.InactiveCaptionText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
            base.OnPaint(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (Caption && e.Button == MouseButtons.Left && CloseBox.Contains(e.Location)) { CloseBar(); return; }
            base.OnMouseUp(e);
        }

        /// <summary>Asks the manager (BarClosing) and hides the bar unless cancelled.</summary>
        internal void CloseBar()
        {
            var args = new BarClosingEventArgs();
            Manager?.OnBarClosing(this, args);
            if (!args.Cancel) Visible = false;
        }
    }

    /// <summary>A strip along one side of the form that holds bars and sizes itself to the visible ones.</summary>
    public class DockSite : Control
    {
        internal DotNetBarManager Manager { get; set; }
        bool Vertical => Dock == DockStyle.Left || Dock == DockStyle.Right;

        protected override void OnLayout(LayoutEventArgs e)
        {
            foreach (var b in Controls.OfType<Bar>()) b.Dock = Vertical ? DockStyle.Left : DockStyle.Top;
            base.OnLayout(e);
            if (Manager != null && Manager.SuspendLayout) return;
            var shown = Controls.OfType<Bar>().Where(b => b.Visible).ToList();
            if (Vertical) { int w = shown.Sum(b => b.Width); if (Width != w) Width = w; }
            else { int h = shown.Sum(b => b.Height); if (Height != h) Height = h; }
        }
    }

    /// <summary>Connects a form's dock sites: docks them, lists their bars, moves bars between sides and relays bar events.</summary>
    public class DotNetBarManager : Component
    {
        DockSite top, bottom, left, right, tTop, tBottom, tLeft, tRight;
        bool suspend;

        public DotNetBarManager() { }
        public DotNetBarManager(IContainer container) : this() { container?.Add(this); }

        public Form ParentForm { get; set; }
        public DockSite TopDockSite { get => top; set => top = Attach(value, DockStyle.Top); }
        public DockSite BottomDockSite { get => bottom; set => bottom = Attach(value, DockStyle.Bottom); }
        public DockSite LeftDockSite { get => left; set => left = Attach(value, DockStyle.Left); }
        public DockSite RightDockSite { get => right; set => right = Attach(value, DockStyle.Right); }
        public DockSite ToolbarTopDockSite { get => tTop; set => tTop = Attach(value, DockStyle.Top); }
        public DockSite ToolbarBottomDockSite { get => tBottom; set => tBottom = Attach(value, DockStyle.Bottom); }
        public DockSite ToolbarLeftDockSite { get => tLeft; set => tLeft = Attach(value, DockStyle.Left); }
        public DockSite ToolbarRightDockSite { get => tRight; set => tRight = Attach(value, DockStyle.Right); }
        public bool AllowUserBarCustomize { get; set; }
        public bool EnableFullSizeDock { get; set; }
        public bool MdiSystemItemVisible { get; set; }
        public bool ShowCustomizeContextMenu { get; set; }
        public eDotNetBarStyle Style { get; set; }
        /// <summary>Stored only; nothing checks it.</summary>
        public string LicenseKey { get; set; } = "";

        /// <summary>While True the dock sites keep their size; setting False lays them out again.</summary>
        public bool SuspendLayout
        {
            get => suspend;
            set { suspend = value; if (!value) foreach (var s in Sites) s.PerformLayout(); }
        }

        /// <summary>The bars in all dock sites.</summary>
        public List<Bar> Bars => Sites.SelectMany(s => s.Controls.OfType<Bar>()).ToList();

        public event EventHandler<BarClosingEventArgs> BarClosing;
        public event EventHandler ExpandedChange;

        IEnumerable<DockSite> Sites => new[] { tTop, tBottom, tLeft, tRight, top, bottom, left, right }.Where(s => s != null).Distinct();

        DockSite Attach(DockSite site, DockStyle dock)
        {
            if (site != null) { site.Manager = this; site.Dock = dock; }
            return site;
        }

        internal void DockBar(Bar bar, eDockSide side)
        {
            DockSite s = side == eDockSide.Top ? tTop : side == eDockSide.Bottom ? tBottom : side == eDockSide.Left ? tLeft : side == eDockSide.Right ? tRight : null;
            if (s != null && bar.Parent != s) s.Controls.Add(bar);
        }

        internal void OnBarClosing(Bar bar, BarClosingEventArgs e) => BarClosing?.Invoke(bar, e);
        internal void OnExpandedChange(BaseItem item) => ExpandedChange?.Invoke(item, EventArgs.Empty);
    }

    /// <summary>A panel painted with an ItemStyle (gradient, border) that shows its Text.</summary>
    public class PanelEx : Panel
    {
        public PanelEx() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); }
        public ItemStyle Style { get; } = new ItemStyle();
        public Color CanvasColor { get; set; } = SystemColors.Control;
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public ColorScheme ColorScheme { get; } = new ColorScheme();

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Style.Paint(e.Graphics, ClientRectangle);
            if (!string.IsNullOrEmpty(Text)) Style.DrawText(e.Graphics, Text, Font, ClientRectangle);
        }
    }

    /// <summary>A panel shown as a tab of a dock bar.</summary>
    public class PanelDockContainer : PanelEx { }

    /// <summary>Arguments of ExpandablePanel.ExpandedChanging/ExpandedChanged.</summary>
    public class ExpandedChangeEventArgs : EventArgs { }

    /// <summary>A panel with a title bar; collapsing shrinks it to the title bar, clicking the title toggles it.</summary>
    public class ExpandablePanel : PanelEx
    {
        const int TitleHeight = 26;
        bool expanded = true;
        int savedSize;
        string title = "";

        public ItemStyle TitleStyle { get; } = new ItemStyle();
        public string TitleText { get => title; set { title = value ?? ""; Invalidate(); } }
        public eCollapseDirection CollapseDirection { get; set; }
        public event EventHandler<ExpandedChangeEventArgs> ExpandedChanging;
        public event EventHandler<ExpandedChangeEventArgs> ExpandedChanged;

        bool Sideways => CollapseDirection == eCollapseDirection.LeftToRight || CollapseDirection == eCollapseDirection.RightToLeft;

        public bool Expanded
        {
            get => expanded;
            set
            {
                if (expanded == value) return;
                ExpandedChanging?.Invoke(this, new ExpandedChangeEventArgs());
                expanded = value;
                if (!value) { savedSize = Sideways ? Width : Height; if (Sideways) Width = TitleHeight; else Height = TitleHeight; }
                else if (savedSize > 0) { if (Sideways) Width = savedSize; else Height = savedSize; }
                ExpandedChanged?.Invoke(this, new ExpandedChangeEventArgs());
            }
        }

        public override Rectangle DisplayRectangle
        {
            get { var r = base.DisplayRectangle; return new Rectangle(r.X, r.Y + TitleHeight, r.Width, Math.Max(0, r.Height - TitleHeight)); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Style.Paint(e.Graphics, ClientRectangle);
            var t = new Rectangle(0, 0, Width, TitleHeight);
            TitleStyle.Paint(e.Graphics, t);
            TitleStyle.DrawText(e.Graphics, TitleText, Font, t);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Left && e.Y < TitleHeight) Expanded = !Expanded;
        }
    }
}

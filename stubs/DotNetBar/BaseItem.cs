// Stand-in for DevComponents DotNetBar: BaseItem, the item collection and ItemContainer (the layout of items).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>
    /// An item shown by an ItemControl (bar, ribbon bar, item panel, popup). The control measures, arranges and paints
    /// its items; the item raises Click when used and opens its sub-items in a popup when expanded.
    /// </summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class BaseItem : Component
    {
        string text = "";
        bool visible = true, enabled = true, expanded;
        internal Size explicitSize { get; set; }
        internal Rectangle bounds { get; set; }
        internal ItemControl host;
        internal BaseItem copySource;
        internal ItemPopup popup;
        EventHandler click, expandChange;

        public BaseItem() { SubItems = new SubItemsCollection(this); }
        protected BaseItem(string sName) : this() { Name = sName; }
        protected BaseItem(string sName, string ItemText) : this(sName) { Text = ItemText; }

        public string Name { get; set; } = "";
        public virtual string Text { get => text; set { text = value ?? ""; Invalidate(true); } }
        public object Tag { get; set; }
        public string Tooltip { get; set; } = "";
        public string Description { get; set; } = "";
        public string KeyTips { get; set; } = "";
        public string GlobalName { get; set; } = "";
        public bool GlobalItem { get; set; } = true;
        public bool CanCustomize { get; set; } = true;
        public bool BeginGroup { get; set; }
        public bool Stretch { get; set; }
        public eItemAlignment ItemAlignment { get; set; }
        public eOrientation Orientation { get; set; }
        public bool ShowSubItems { get; set; } = true;
        public SubItemsCollection SubItems { get; }
        internal BaseItem Parent { get; set; }
        /// <summary>Where the item was last laid out, in the coordinates of the control that shows it.</summary>
        public Rectangle DisplayRectangle => bounds;
        /// <summary>Screen position (relative to the showing control) for the sub-item popup; empty places it next to the item.</summary>
        public Point PopupLocation { get; set; }
        public ePopupSide PopupSide { get; set; }
        public ePopupAnimation PopupAnimation { get; set; }

        public virtual bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; Invalidate(true); VisibleChanged?.Invoke(this, EventArgs.Empty); }
        }

        public virtual bool Enabled
        {
            get => enabled;
            set { if (enabled == value) return; enabled = value; Invalidate(false); EnabledChanged?.Invoke(this, EventArgs.Empty); }
        }

        public Size Size
        {
            get => bounds.Size != Size.Empty ? bounds.Size : Measure(null);
            set { explicitSize = value; Invalidate(true); }
        }
        public int Width { get => Size.Width; set => Size = new Size(value, explicitSize.Height); }
        public int Height { get => Size.Height; set => Size = new Size(explicitSize.Width, value); }

        /// <summary>True while the item's sub-items are shown. Setting it raises ExpandChange and opens or closes the popup.</summary>
        public virtual bool Expanded
        {
            get => expanded;
            set
            {
                if (expanded == value) return;
                expanded = value;
                OnExpandChange(EventArgs.Empty);
                if (value) ItemPopup.Open(this); else popup?.Close();
            }
        }

        /// <summary>Click handlers; a copy (on the quick access toolbar) raises its source's handlers with itself as sender.</summary>
        public event EventHandler Click
        {
            add { if (copySource != null) copySource.Click += value; else click += value; }
            remove { if (copySource != null) copySource.Click -= value; else click -= value; }
        }
        public event EventHandler ExpandChange
        {
            add { if (copySource != null) copySource.ExpandChange += value; else expandChange += value; }
            remove { if (copySource != null) copySource.ExpandChange -= value; else expandChange -= value; }
        }
        public event EventHandler EnabledChanged;
        public event EventHandler VisibleChanged;

        public void RaiseClick() => OnClick(EventArgs.Empty);
        void OnClick(EventArgs e) => (copySource ?? this).click?.Invoke(this, e);
        void OnExpandChange(EventArgs e)
        {
            (copySource ?? this).expandChange?.Invoke(this, e);
            (host as Bar)?.Manager?.OnExpandedChange(this);
        }

        /// <summary>The control that shows the item.</summary>
        public object GetOwner() => host;
        public virtual void RecalcSize() => Invalidate(true);
        public void Refresh() => Invalidate(false);

        internal void Invalidate(bool layout)
        {
            ItemControl c = null;
            for (var i = this; i != null && c == null; i = i.Parent) if (i.host != null && !i.host.IsDisposed) c = i.host;
            if (c == null) return;
            if (layout) c.RecalcLayout(); else c.Invalidate();
        }

        internal bool Hot => host != null && host.hot == this;
        internal bool Pressed => host != null && host.pressed == this;
        internal virtual bool CanExpand => ShowSubItems && PopupItems.Cast<BaseItem>().Any(i => i.Visible);
        /// <summary>What the popup shows and how: the sub-items as a menu, unless an item says otherwise.</summary>
        internal virtual SubItemsCollection PopupItems => SubItems;
        internal virtual eOrientation PopupOrientation => eOrientation.Vertical;

        // Layout protocol used by ItemControl.
        internal virtual Size Measure(ItemControl owner) => new Size(Math.Max(explicitSize.Width, 16), Math.Max(explicitSize.Height, 16));
        internal virtual void Arrange(Rectangle r, ItemControl owner) { bounds = r; host = owner; }
        internal virtual void Paint(Graphics g) { }
        /// <summary>The real control an item shows (combo box, slider, contained control), placed by the ItemControl.</summary>
        internal virtual Control HostedControl => null;
        internal virtual BaseItem HitTest(Point p) => Visible && bounds.Contains(p) ? this : null;
        internal virtual void ItemClick(Point p)
        {
            if (!Enabled) return;
            if (CanExpand && !(this is ButtonItem)) { Expanded = !Expanded; return; }
            host?.CloseMenus();
            RaiseClick();
        }

        /// <summary>Copy shown on the quick access toolbar: same look and names, raising the source's events.</summary>
        internal virtual BaseItem Copy()
        {
            var c = (BaseItem)Activator.CreateInstance(GetType());
            c.copySource = copySource ?? this;
            CopyTo(c);
            foreach (BaseItem s in SubItems) c.SubItems.Add(s.Copy());
            return c;
        }
        internal virtual void CopyTo(BaseItem c)
        {
            c.Name = Name; c.text = text; c.Tag = Tag; c.Tooltip = Tooltip; c.Description = Description; c.GlobalName = GlobalName;
            c.visible = visible; c.enabled = enabled; c.CanCustomize = CanCustomize; c.BeginGroup = BeginGroup; c.ShowSubItems = ShowSubItems;
            c.explicitSize = explicitSize;
        }

        internal static Size MeasureText(string s, Font f) => string.IsNullOrEmpty(s) ? Size.Empty : TextRenderer.MeasureText(Markup.Plain(s), f);
    }

    /// <summary>An ordered list of items owned by an item or a control.</summary>
    public class SubItemsCollection : IEnumerable
    {
        readonly List<BaseItem> list = new List<BaseItem>();
        readonly BaseItem owner;
        internal SubItemsCollection(BaseItem owner) { this.owner = owner; }

        public int Count => list.Count;
        public BaseItem this[int index] => list[index];
        public BaseItem this[string name] => list.FirstOrDefault(i => i.Name == name);
        public int Add(BaseItem item) { Insert(list.Count, item); return list.IndexOf(item); }
        public int Add(BaseItem item, int position) { Insert(Math.Min(position, list.Count), item); return list.IndexOf(item); }
        public void AddRange(BaseItem[] items) { foreach (var i in items) Add(i); }
        /// <summary>Items form a tree: an item added here leaves the collection it was in.</summary>
        public void Insert(int index, BaseItem item)
        {
            int at = list.IndexOf(item);
            if (at >= 0) { list.RemoveAt(at); if (at < index) index--; }
            else if (item.Parent != null && item.Parent != owner) item.Parent.SubItems.Remove(item);
            list.Insert(Math.Min(index, list.Count), item);
            item.Parent = owner;
            Changed();
        }
        public void Remove(BaseItem item) { if (list.Remove(item)) Detach(item); }
        public void Remove(string name) { var i = this[name]; if (i != null) Remove(i); }
        public void Remove(int index) => RemoveAt(index);
        public void RemoveAt(int index) { var i = list[index]; list.RemoveAt(index); Detach(i); }
        public void RemoveRange(BaseItem[] items) { foreach (var i in items) Remove(i); }
        public void Clear() { var old = list.ToArray(); list.Clear(); foreach (var i in old) Detach(i); }
        public bool Contains(BaseItem item) => list.Contains(item);
        public bool Contains(string name) => list.Any(i => i.Name == name);
        public int IndexOf(BaseItem item) => list.IndexOf(item);
        public void CopyTo(BaseItem[] array, int index) => list.CopyTo(array, index);
        public IEnumerator GetEnumerator() => list.ToArray().GetEnumerator();

        void Detach(BaseItem item)
        {
            if (item.Parent == owner) item.Parent = null;
            item.host?.Forget(item);
            Changed();
        }
        void Changed() => owner.Invalidate(true);
    }

    /// <summary>Spacing before a container's items.</summary>
    public class ItemMargin
    {
        public int Left { get; set; }
    }

    /// <summary>Lays its sub-items out in a row or a column (wrapping when MultiLine and a size is fixed).</summary>
    public class ItemContainer : BaseItem
    {
        internal SubItemsCollection source;
        eOrientation layout;

        public ItemContainer() { }
        public eOrientation LayoutOrientation { get => layout; set { layout = value; Invalidate(true); } }
        public bool MultiLine { get; set; }
        public int ItemSpacing { get; set; }
        public eHorizontalItemsAlignment HorizontalItemAlignment { get; set; }
        public eVerticalItemsAlignment VerticalItemAlignment { get; set; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public ItemMargin Margin { get; } = new ItemMargin();
        public Size MinimumSize { get; set; }
        public Size FixedSize { get => explicitSize; set { explicitSize = value; Invalidate(true); } }

        internal SubItemsCollection Items => source ?? SubItems;
        internal override bool CanExpand => false;
        bool Vertical => layout == eOrientation.Vertical;
        IEnumerable<BaseItem> Shown => Items.Cast<BaseItem>().Where(i => i.Visible);

        internal override Size Measure(ItemControl owner)
        {
            var lines = Lines(owner, Limit());
            int main = 0, cross = 0;
            foreach (var l in lines) { main = Math.Max(main, l.main); cross += l.cross; }
            cross += Math.Max(0, lines.Count - 1) * ItemSpacing;
            var s = Vertical ? new Size(cross, main) : new Size(main, cross);
            var pad = Pad();
            s = new Size(s.Width + pad.Width, s.Height + pad.Height);
            if (explicitSize.Width > 0) s.Width = explicitSize.Width;
            if (explicitSize.Height > 0) s.Height = explicitSize.Height;
            return new Size(Math.Max(s.Width, MinimumSize.Width), Math.Max(s.Height, MinimumSize.Height));
        }

        internal override void Arrange(Rectangle r, ItemControl owner)
        {
            base.Arrange(r, owner);
            var c = BackgroundStyle.Content(r);
            c = new Rectangle(c.X + Margin.Left, c.Y, Math.Max(0, c.Width - Margin.Left), c.Height);
            var lines = Lines(owner, Vertical ? c.Height : c.Width);
            int crossPos = Vertical ? c.X : c.Y;
            foreach (var l in lines)
            {
                int avail = Vertical ? c.Height : c.Width;
                int free = Math.Max(0, avail - l.main);
                int pos = (Vertical ? c.Y : c.X) + (Vertical ? 0 : HorizontalItemAlignment == eHorizontalItemsAlignment.Center ? free / 2 : HorizontalItemAlignment == eHorizontalItemsAlignment.Right ? free : 0);
                int farPos = (Vertical ? c.Bottom : c.Right);
                int lineCross = lines.Count == 1 ? (Vertical ? c.Width : c.Height) : l.cross;
                for (int k = 0; k < l.items.Count; k++)
                {
                    var it = l.items[k]; var s = l.sizes[k];
                    if (it.BeginGroup && k > 0) pos += 6;
                    int len = Vertical ? s.Height : s.Width, thick = Vertical ? s.Width : s.Height;
                    if (Vertical || it.Stretch && it is ItemContainer) thick = lineCross;
                    int off = Vertical ? 0 : VerticalItemAlignment == eVerticalItemsAlignment.Middle ? (lineCross - thick) / 2 : VerticalItemAlignment == eVerticalItemsAlignment.Bottom ? lineCross - thick : 0;
                    int at = pos;
                    if (it.ItemAlignment == eItemAlignment.Far && !Vertical) { farPos -= len; at = farPos; }
                    else pos += len + ItemSpacing;
                    if (!Vertical && it.Stretch && !(it is ItemContainer) && k == l.items.Count - 1) len = Math.Max(len, farPos - at);
                    it.Arrange(Vertical ? new Rectangle(crossPos, at, thick, len) : new Rectangle(at, crossPos + Math.Max(0, off), len, thick), owner);
                }
                crossPos += l.cross + ItemSpacing;
            }
        }

        internal override void Paint(Graphics g)
        {
            BackgroundStyle.Paint(g, bounds);
            BaseItem prev = null;
            foreach (var it in Shown)
            {
                if (it.BeginGroup && prev != null)
                    using (var p = new Pen(SystemColors.ControlDark))
                        if (Vertical) g.DrawLine(p, it.bounds.Left + 2, it.bounds.Top - 3, it.bounds.Right - 2, it.bounds.Top - 3);
                        else g.DrawLine(p, it.bounds.Left - 3, it.bounds.Top + 2, it.bounds.Left - 3, it.bounds.Bottom - 2);
                it.Paint(g);
                prev = it;
            }
        }

        internal override BaseItem HitTest(Point p)
        {
            if (!Visible || !bounds.Contains(p)) return null;
            foreach (var it in Shown) { var h = it.HitTest(p); if (h != null) return h; }
            return null;
        }

        internal override void ItemClick(Point p) { }

        int Limit()
        {
            if (!MultiLine) return 0;
            int v = Vertical ? explicitSize.Height : explicitSize.Width;
            return v > 0 ? v - (Vertical ? Pad().Height : Pad().Width) : 0;
        }

        Size Pad()
        {
            var c = BackgroundStyle.Content(new Rectangle(0, 0, 1000, 1000));
            return new Size(1000 - c.Width + Margin.Left, 1000 - c.Height);
        }

        sealed class Line { public List<BaseItem> items = new List<BaseItem>(); public List<Size> sizes = new List<Size>(); public int main, cross; }

        List<Line> Lines(ItemControl owner, int limit)
        {
            var lines = new List<Line> { new Line() };
            foreach (var it in Shown)
            {
                var s = it.Measure(owner);
                int len = Vertical ? s.Height : s.Width, thick = Vertical ? s.Width : s.Height;
                var l = lines[lines.Count - 1];
                int add = len + (l.items.Count > 0 ? ItemSpacing + (it.BeginGroup ? 6 : 0) : 0);
                if (MultiLine && limit > 0 && l.items.Count > 0 && l.main + add > limit) { l = new Line(); lines.Add(l); add = len; }
                l.items.Add(it); l.sizes.Add(s); l.main += add; l.cross = Math.Max(l.cross, thick);
            }
            return lines;
        }
    }
}

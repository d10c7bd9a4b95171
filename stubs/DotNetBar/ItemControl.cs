// Stand-in for DevComponents DotNetBar: the control that lays out, paints and clicks items, and the popup for sub-items.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Base of every control that shows items (Bar, RibbonBar, ItemPanel, MetroTilePanel, popups).</summary>
    [ToolboxItem(false)]
    public class ItemControl : Control
    {
        internal readonly ItemContainer root = new ItemContainer();
        internal BaseItem hot, pressed;
        readonly ToolTip tip = new ToolTip();
        HashSet<Control> placed = new HashSet<Control>();
        bool inLayout, released;

        public ItemControl()
        {
            root.host = this;
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        public SubItemsCollection Items => root.SubItems;
        public eOrientation LayoutOrientation { get => root.LayoutOrientation; set => root.LayoutOrientation = value; }
        public ElementStyle BackgroundStyle => root.BackgroundStyle;
        public bool ContainerControlProcessDialogKey { get; set; }
        /// <summary>Stored only; nothing checks it.</summary>
        public string LicenseKey { get; set; } = "";
        public virtual eDotNetBarStyle Style { get; set; }

        internal virtual bool MenuMode => false;
        internal virtual Rectangle ItemArea
        {
            get { var r = ClientRectangle; var p = Padding; return new Rectangle(r.X + p.Left, r.Y + p.Top, Math.Max(0, r.Width - p.Horizontal), Math.Max(0, r.Height - p.Vertical)); }
        }

        public void RecalcLayout() { if (!IsDisposed) { PerformLayout(); Invalidate(); } }
        public virtual void RecalcSize() => RecalcLayout();

        /// <summary>Size the items need, borders and padding included.</summary>
        internal Size ItemsSize() => root.Measure(this);

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (inLayout || released) return;
            inLayout = true;
            try
            {
                var before = placed;
                placed = new HashSet<Control>();
                ArrangeItems();
                var shown = AllItems().Select(i => i.HostedControl).Where(c => c != null && c.Parent == this);
                foreach (var c in before.Concat(shown).Where(c => !placed.Contains(c)).ToList()) c.Visible = false;
            }
            finally { inLayout = false; }
        }

        internal virtual void ArrangeItems() { root.Measure(this); root.Arrange(ItemArea, this); }

        internal void PlaceControl(Control c, Rectangle r)
        {
            if (c.Parent != this) Controls.Add(c);
            c.Bounds = r;
            c.Visible = true;
            placed.Add(c);
        }

        /// <summary>Hands the items' controls back (a closing popup must not dispose them).</summary>
        internal void ReleaseHosted()
        {
            released = true;
            foreach (var c in placed) if (c.Parent == this) Controls.Remove(c);
            placed.Clear();
        }

        internal void Forget(BaseItem item)
        {
            if (hot == item) hot = null;
            if (pressed == item) pressed = null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            root.Paint(e.Graphics);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var it = root.HitTest(e.Location);
            if (it == hot) return;
            hot = it;
            Invalidate();
            tip.SetToolTip(this, it?.Tooltip ?? "");
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (hot == null) return;
            hot = null;
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            var it = root.HitTest(e.Location);
            if (e.Button == MouseButtons.Left) { pressed = it; Invalidate(); }
            else if (e.Button == MouseButtons.Right) OnItemRightClick(it, e.Location);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            var it = pressed;
            pressed = null;
            Invalidate();
            if (e.Button == MouseButtons.Left && it != null && it == root.HitTest(e.Location)) it.ItemClick(e.Location);
        }

        /// <summary>Right click on an item: the ribbon offers its quick access toolbar menu.</summary>
        internal virtual void OnItemRightClick(BaseItem item, Point p) => FindRibbon()?.ShowCustomizeMenu(item, this, p);

        internal RibbonControl FindRibbon()
        {
            for (Control c = this; c != null; c = c.Parent) if (c is RibbonControl r) return r;
            return (this as PopupPanel)?.Popup.OwnerItemControl?.FindRibbon();
        }

        /// <summary>Closes the popup chain this control is shown in (after a sub-item was clicked).</summary>
        internal virtual void CloseMenus() { }

        /// <summary>Every item shown here, containers and sub-items included.</summary>
        internal IEnumerable<BaseItem> AllItems() => Walk(root.Items);
        internal static IEnumerable<BaseItem> Walk(SubItemsCollection items)
        {
            foreach (BaseItem i in items)
            {
                yield return i;
                foreach (var s in Walk(i is ItemContainer c ? c.Items : i.SubItems)) yield return s;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tip.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>The drop-down that shows an item's sub-items as a menu.</summary>
    internal sealed class ItemPopup : ToolStripDropDown
    {
        readonly BaseItem owner;
        readonly PopupPanel panel;
        readonly ToolStripControlHost hostItem;
        internal ItemPopup child;
        Form form;

        ItemPopup(BaseItem owner)
        {
            this.owner = owner;
            panel = new PopupPanel(this);
            panel.root.source = owner.PopupItems;
            panel.root.LayoutOrientation = owner.PopupOrientation;
            hostItem = new ToolStripControlHost(panel) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false };
            Padding = new Padding(1);
            Items.Add(hostItem);
        }

        internal ItemControl OwnerItemControl => owner.host;

        internal static void Open(BaseItem item)
        {
            var ctl = item.host;
            if (ctl == null || ctl.IsDisposed || !ctl.IsHandleCreated || !item.PopupItems.Cast<BaseItem>().Any(i => i.Visible)) return;
            var p = new ItemPopup(item);
            var size = p.panel.ItemsSize();
            size = new Size(Math.Max(size.Width, 120), Math.Max(size.Height, 8));
            p.panel.Size = size;
            p.hostItem.Size = size;
            Point at;
            if (item.PopupLocation != Point.Empty) at = item.PopupLocation;
            else if (ctl.MenuMode) at = new Point(item.bounds.Right, item.bounds.Top);
            else if (item.PopupSide == ePopupSide.Top) at = new Point(item.bounds.Left, item.bounds.Top - size.Height - 2);
            else at = new Point(item.bounds.Left, item.bounds.Bottom);
            if (ctl is PopupPanel pp)
            {
                p.OwnerItem = pp.Popup.hostItem;
                pp.Popup.child = p;
            }
            else if ((p.form = ctl.FindForm()) != null) p.form.FormClosed += p.FormClosed;
            item.popup = p;
            p.Show(ctl, at);
        }

        protected override void OnClosed(ToolStripDropDownClosedEventArgs e)
        {
            base.OnClosed(e);
            child?.Close(e.CloseReason);
            if (owner.popup == this) owner.popup = null;
            if (owner.Expanded) owner.Expanded = false;
            if (OwnerItemControl is PopupPanel pp && pp.Popup.child == this) pp.Popup.child = null;
            if (form != null) form.FormClosed -= FormClosed;
            panel.ReleaseHosted();
            if (IsHandleCreated) BeginInvoke((Action)Dispose); else Dispose();
        }

        void FormClosed(object sender, FormClosedEventArgs e) => Close();

        internal void CloseChain()
        {
            var top = this;
            while (top.OwnerItemControl is PopupPanel pp) top = pp.Popup;
            top.Close(ToolStripDropDownCloseReason.ItemClicked);
        }
    }

    /// <summary>The item control inside a popup: a vertical menu of the owner's sub-items.</summary>
    internal sealed class PopupPanel : ItemControl
    {
        internal readonly ItemPopup Popup;
        internal PopupPanel(ItemPopup popup) { Popup = popup; BackColor = SystemColors.Window; }
        internal override bool MenuMode => root.LayoutOrientation == eOrientation.Vertical;
        internal override void CloseMenus() => Popup.CloseChain();
    }
}

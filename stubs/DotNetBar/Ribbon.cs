// Stand-in for DevComponents DotNetBar: the ribbon (tabs, panels, ribbon bars, quick access toolbar, start button) and the ribbon form.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevComponents.DotNetBar.Ribbon;

namespace DevComponents.DotNetBar
{
    /// <summary>A form that hosts a ribbon; item keyboard shortcuts of its ribbons work anywhere in the form.</summary>
    public class Office2007RibbonForm : Form
    {
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            var sc = (eShortcut)keyData;
            bool textKey = (keyData & Keys.Control) != 0 && (keyData & ~Keys.Modifiers) is var k && (k == Keys.C || k == Keys.V || k == Keys.X || k == Keys.Z);
            if (!(textKey && Focused(this) is TextBoxBase))
                foreach (var ribbon in Ribbons(this))
                {
                    var item = ribbon.AllRibbonItems().OfType<ButtonItem>().FirstOrDefault(b => b.Shortcuts.Contains(sc) && b.Enabled && b.Visible);
                    if (item != null) { item.RaiseClick(); return true; }
                }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        static Control Focused(ContainerControl c)
        {
            Control a = c.ActiveControl;
            while (a is ContainerControl cc && cc.ActiveControl != null) a = cc.ActiveControl;
            return a;
        }

        static IEnumerable<RibbonControl> Ribbons(Control c)
        {
            foreach (Control x in c.Controls)
                if (x is RibbonControl r) yield return r;
                else foreach (var y in Ribbons(x)) yield return y;
        }
    }

    /// <summary>Arguments of the ribbon's quick access toolbar events: the item concerned and the menu about to show.</summary>
    public class RibbonCustomizeEventArgs : EventArgs
    {
        internal RibbonCustomizeEventArgs(object contextObject, BaseItem popupMenu) { ContextObject = contextObject; PopupMenu = popupMenu; }
        public bool Cancel { get; set; }
        public object ContextObject { get; }
        public BaseItem PopupMenu { get; }
    }

    /// <summary>Arguments of BeforeQatCustomizeDialog: a handler may put its own dialog in Dialog.</summary>
    public class QatCustomizeDialogEventArgs : EventArgs
    {
        public Form Dialog { get; set; }
    }

    /// <summary>Texts the ribbon shows in its own menus and dialog.</summary>
    public class RibbonSystemText
    {
        public string MaximizeRibbonText { get; set; } = "Maximize the Ribbon";
        public string MinimizeRibbonText { get; set; } = "Minimize the Ribbon";
        public string QatAddItemText { get; set; } = "Add to Quick Access Toolbar";
        public string QatRemoveItemText { get; set; } = "Remove from Quick Access Toolbar";
        public string QatCustomizeMenuLabel { get; set; } = "Customize Quick Access Toolbar";
        public string QatCustomizeText { get; set; } = "Customize Quick Access Toolbar...";
        public string QatPlaceAboveRibbonText { get; set; } = "Place Quick Access Toolbar above the Ribbon";
        public string QatPlaceBelowRibbonText { get; set; } = "Place Quick Access Toolbar below the Ribbon";
        public string QatDialogCaption { get; set; } = "Customize Quick Access Toolbar";
        public string QatDialogCategoriesLabel { get; set; } = "Choose commands from:";
        public string QatDialogAddButton { get; set; } = "Add >>";
        public string QatDialogRemoveButton { get; set; } = "Remove";
        public string QatDialogOkButton { get; set; } = "OK";
        public string QatDialogCancelButton { get; set; } = "Cancel";
        public string QatDialogPlacementCheckbox { get; set; } = "Place Quick Access Toolbar below the Ribbon";
    }

    /// <summary>
    /// The ribbon: a strip of tabs (with the quick access toolbar) over the panel of the selected tab. Collapsed
    /// (Expanded False) it shows the strip only and opens a tab's panel on click.
    /// </summary>
    public class RibbonControl : Control
    {
        public const string SysQatAddToItemName = "sysQatAddToItem";
        internal const string SysQatRemoveItemName = "sysQatRemoveItem";
        readonly RibbonStrip strip;
        bool expanded = true, popupMode, qatBelow;
        int expandedHeight;
        RibbonTabItem selected;

        public RibbonControl()
        {
            strip = new RibbonStrip(this) { Dock = DockStyle.Top };
            Controls.Add(strip);
            Dock = DockStyle.Top;
            Size = new Size(400, 124);
        }

        public SubItemsCollection Items => strip.Items;
        public SubItemsCollection QuickToolbarItems => strip.qat.Items;
        public RibbonStrip RibbonStrip => strip;
        public List<RibbonTabItemGroup> TabGroups { get; } = new List<RibbonTabItemGroup>();
        public RibbonSystemText SystemText { get; } = new RibbonSystemText();
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public bool CaptionVisible { get; set; }
        public eCategorizeMode CategorizeMode { get; set; }
        public Font KeyTipsFont { get; set; }
        public bool MdiSystemItemVisible { get; set; }
        public eDotNetBarStyle Style { get; set; }
        public int TabGroupHeight { get; set; }
        public bool TabGroupsVisible { get; set; }
        public SizeF AutoScaleDimensions { get; set; }
        public AutoScaleMode AutoScaleMode { get; set; }
        /// <summary>Set when the user changed the quick access toolbar; the form saves QatLayout then.</summary>
        public bool QatLayoutChanged { get; set; }
        public bool IsPopupMode => popupMode;

        public event EventHandler SelectedRibbonTabChanged;
        public event EventHandler<RibbonCustomizeEventArgs> BeforeAddItemToQuickAccessToolbar;
        public event EventHandler<RibbonCustomizeEventArgs> BeforeRemoveItemFromQuickAccessToolbar;
        public event EventHandler<RibbonCustomizeEventArgs> BeforeCustomizeMenuPopup;
        public event EventHandler<QatCustomizeDialogEventArgs> BeforeQatCustomizeDialog;

        public RibbonTabItem SelectedRibbonTabItem => selected;

        /// <summary>False shows the tab strip only; a tab click then opens its panel until CloseRibbonMenu.</summary>
        public bool Expanded
        {
            get => expanded;
            set
            {
                if (expanded == value) return;
                popupMode = false;
                if (!value) expandedHeight = Height;
                expanded = value;
                Height = value ? Math.Max(expandedHeight, strip.Height + 60) : strip.Height;
                ShowPanels();
            }
        }

        public void CloseRibbonMenu()
        {
            if (!popupMode) return;
            popupMode = false;
            Height = strip.Height;
            ShowPanels();
        }

        public void RecalcLayout() { strip.RecalcLayout(); ShowPanels(); PerformLayout(); }

        public void SelectFirstVisibleRibbonTab()
        {
            var t = Tabs.FirstOrDefault(x => x.Visible);
            if (t != null) t.Checked = true;
        }

        internal IEnumerable<RibbonTabItem> Tabs => Items.OfType<RibbonTabItem>();

        internal void Select(RibbonTabItem tab)
        {
            if (selected == tab) return;
            selected = tab;
            foreach (var t in Tabs.Where(t => t != tab)) t.Checked = false;
            if (!expanded) OpenPopup();
            ShowPanels();
            strip.Invalidate();
            SelectedRibbonTabChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Collapsed ribbon: shows the selected tab's panel until CloseRibbonMenu.</summary>
        internal void OpenPopup()
        {
            popupMode = true;
            Height = Math.Max(expandedHeight, strip.Height + 60);
            BringToFront();
            ShowPanels();
        }

        internal void ShowPanels()
        {
            foreach (var t in Tabs)
                if (t.Panel != null)
                {
                    if (t.Panel.Parent != this) Controls.Add(t.Panel);
                    t.Panel.Dock = DockStyle.Fill;
                    t.Panel.Visible = t == selected && t.Visible && (expanded || popupMode);
                    if (t.Panel.Visible) t.Panel.BringToFront();
                }
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            if (selected == null) selected = Tabs.FirstOrDefault(t => t.Checked);
            base.OnLayout(e);
        }

        protected override void OnCreateControl() { base.OnCreateControl(); ShowPanels(); }

        /// <summary>Every item the ribbon holds: tabs, their panels' bars, the quick access toolbar and the menus below them.</summary>
        internal IEnumerable<BaseItem> AllRibbonItems()
        {
            var all = ItemControl.Walk(Items).Concat(ItemControl.Walk(QuickToolbarItems));
            foreach (var t in Tabs.Where(t => t.Panel != null))
                foreach (var bar in Descendants(t.Panel).OfType<ItemControl>()) all = all.Concat(ItemControl.Walk(bar.Items));
            return all.Distinct();
        }

        static IEnumerable<Control> Descendants(Control c)
        {
            foreach (Control x in c.Controls) { yield return x; foreach (var y in Descendants(x)) yield return y; }
        }

        static bool IsSystem(BaseItem i) => i is Office2007StartButton || i is QatCustomizeItem;

        /// <summary>Puts a copy of the item on the quick access toolbar unless BeforeAddItemToQuickAccessToolbar cancels.</summary>
        public void AddItemToQuickAccessToolbar(BaseItem item)
        {
            var copy = item.Copy();
            var e = new RibbonCustomizeEventArgs(copy, null);
            BeforeAddItemToQuickAccessToolbar?.Invoke(this, e);
            if (e.Cancel) return;
            var custom = QuickToolbarItems.Cast<BaseItem>().FirstOrDefault(i => i is QatCustomizeItem);
            QuickToolbarItems.Insert(custom == null ? QuickToolbarItems.Count : QuickToolbarItems.IndexOf(custom), copy);
            QatLayoutChanged = true;
            RecalcLayout();
        }

        internal void RemoveItemFromQuickAccessToolbar(BaseItem item)
        {
            var e = new RibbonCustomizeEventArgs(item, null);
            BeforeRemoveItemFromQuickAccessToolbar?.Invoke(this, e);
            if (e.Cancel) return;
            QuickToolbarItems.Remove(item);
            QatLayoutChanged = true;
            RecalcLayout();
        }

        /// <summary>"0" or "1" (toolbar above or below the ribbon) followed by the names of the toolbar's items, comma separated.</summary>
        public string QatLayout
        {
            get => string.Join(",", new[] { qatBelow ? "1" : "0" }.Concat(QuickToolbarItems.Cast<BaseItem>().Where(i => !IsSystem(i)).Select(i => i.Name)));
            set
            {
                var parts = (value ?? "").Split(',');
                var byName = new Dictionary<string, BaseItem>();
                foreach (var i in QuickToolbarItems.Cast<BaseItem>().Select(q => q.copySource ?? q).Concat(AllRibbonItems()))
                    if (!string.IsNullOrEmpty(i.Name) && !byName.ContainsKey(i.Name)) byName[i.Name] = i;
                foreach (var i in QuickToolbarItems.Cast<BaseItem>().Where(i => !IsSystem(i)).ToList()) QuickToolbarItems.Remove(i);
                QatBelow = parts[0].Trim() == "1";
                foreach (var n in parts.Skip(1))
                    if (byName.TryGetValue(n.Trim(), out var item) && !QuickToolbarItems.Contains(item.Name)) AddItemToQuickAccessToolbar(item);
                QatLayoutChanged = false;
            }
        }

        internal bool QatBelow
        {
            get => qatBelow;
            set { qatBelow = value; strip.PlaceQat(); }
        }

        /// <summary>Makes the toolbar what the customize panel shows.</summary>
        public void ApplyQatCustomizePanelChanges(QatCustomizePanel panel)
        {
            var wanted = panel.Chosen;
            foreach (var i in QuickToolbarItems.Cast<BaseItem>().Where(i => !IsSystem(i) && !wanted.Contains(i)).ToList()) RemoveItemFromQuickAccessToolbar(i);
            foreach (var i in wanted.Where(i => !QuickToolbarItems.Contains(i))) AddItemToQuickAccessToolbar(i);
            QatBelow = panel.PlaceBelow;
            QatLayoutChanged = true;
        }

        internal void ShowQatDialog()
        {
            var e = new QatCustomizeDialogEventArgs();
            BeforeQatCustomizeDialog?.Invoke(this, e);
            if (e.Dialog != null) { using (e.Dialog) e.Dialog.ShowDialog(FindForm()); return; }
            using (var f = new Form { Text = SystemText.QatDialogCaption, Size = new Size(520, 380), StartPosition = FormStartPosition.CenterParent, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false })
            {
                var panel = new QatCustomizePanel { Dock = DockStyle.Fill };
                var ok = new Button { Text = SystemText.QatDialogOkButton, DialogResult = DialogResult.OK, Dock = DockStyle.Right };
                var cancel = new Button { Text = SystemText.QatDialogCancelButton, DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
                buttons.Controls.Add(ok); buttons.Controls.Add(cancel);
                f.Controls.Add(panel); f.Controls.Add(buttons);
                f.AcceptButton = ok; f.CancelButton = cancel;
                panel.LoadItems(this);
                if (f.ShowDialog(FindForm()) == DialogResult.OK && panel.DataChanged) ApplyQatCustomizePanelChanges(panel);
            }
        }

        /// <summary>The right-click menu of an item: add to / remove from the toolbar, customize, placement, minimize.</summary>
        internal void ShowCustomizeMenu(BaseItem item, ItemControl where, Point p)
        {
            var menu = new ButtonItem("sysCustomizeMenu");
            bool onQat = item != null && QuickToolbarItems.Contains(item);
            if (item != null && !IsSystem(item) && !(item is RibbonTabItem))
            {
                if (onQat) menu.SubItems.Add(Entry(SysQatRemoveItemName, SystemText.QatRemoveItemText, () => RemoveItemFromQuickAccessToolbar(item)));
                else
                {
                    var add = Entry(SysQatAddToItemName, SystemText.QatAddItemText, () => AddItemToQuickAccessToolbar(item));
                    add.Enabled = item.CanCustomize && !QuickToolbarItems.Contains(item.Name);
                    menu.SubItems.Add(add);
                }
            }
            menu.SubItems.Add(Entry("sysQatCustomize", SystemText.QatCustomizeText, ShowQatDialog));
            menu.SubItems.Add(Entry("sysQatPlace", qatBelow ? SystemText.QatPlaceAboveRibbonText : SystemText.QatPlaceBelowRibbonText, () => { QatBelow = !qatBelow; QatLayoutChanged = true; }));
            menu.SubItems.Add(Entry("sysMinimize", expanded ? SystemText.MinimizeRibbonText : SystemText.MaximizeRibbonText, () => Expanded = !expanded));
            var e = new RibbonCustomizeEventArgs(item, menu);
            BeforeCustomizeMenuPopup?.Invoke(this, e);
            if (e.Cancel) return;
            menu.host = where;
            menu.PopupLocation = p;
            menu.Expanded = true;
        }

        internal static ButtonItem Entry(string name, string text, Action action)
        {
            var b = new ButtonItem(name, text);
            b.Click += (s, e) => action();
            return b;
        }
    }

    /// <summary>The ribbon's top strip: its tabs and other items, with the quick access toolbar at the left.</summary>
    public class RibbonStrip : ItemControl
    {
        internal readonly RibbonControl ribbon;
        internal readonly QatToolbar qat;

        internal RibbonStrip(RibbonControl ribbon)
        {
            this.ribbon = ribbon;
            qat = new QatToolbar { Dock = DockStyle.Left };
            Controls.Add(qat);
            Height = 28;
            BackColor = Color.FromArgb(219, 232, 247);
        }

        internal void PlaceQat()
        {
            if (ribbon.QatBelow) { qat.Dock = DockStyle.Bottom; ribbon.Controls.Add(qat); qat.SendToBack(); }
            else { qat.Dock = DockStyle.Left; Controls.Add(qat); }
            qat.RecalcLayout();
            ribbon.ShowPanels();
        }

        internal override Rectangle ItemArea => qat.Parent == this ? new Rectangle(qat.Width + 4, 0, Math.Max(0, Width - qat.Width - 4), Height) : ClientRectangle;

        /// <summary>Items of the ribbon with this name.</summary>
        public ArrayList GetItems(string name) => new ArrayList(ribbon.AllRibbonItems().Where(i => i.Name == name).ToList());

        /// <summary>Items of the ribbon of the given type whose global name (or name) matches, toolbar copies included.</summary>
        public ArrayList GetItems(string name, Type itemType, bool useGlobalName)
            => new ArrayList(ribbon.AllRibbonItems().Where(i => (useGlobalName ? i.GlobalName : i.Name) == name && itemType.IsInstanceOfType(i)).ToList());

        public BaseItem GetItem(string name) => ribbon.AllRibbonItems().FirstOrDefault(i => i.Name == name);

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (root.HitTest(e.Location) is RibbonTabItem) ribbon.Expanded = !ribbon.Expanded;
        }
    }

    /// <summary>The quick access toolbar (its items are the ribbon's QuickToolbarItems).</summary>
    public class QatToolbar : ItemControl
    {
        internal QatToolbar() { BackColor = Color.FromArgb(219, 232, 247); Width = 60; }
        internal override void ArrangeItems()
        {
            int w = ItemsSize().Width + 4;
            if (Dock == DockStyle.Left && Width != w) Width = w;
            if (Dock == DockStyle.Bottom && Height != 26) Height = 26;
            base.ArrangeItems();
        }
    }

    /// <summary>The drop-down at the end of the quick access toolbar: customize, placement and minimize entries.</summary>
    public class QatCustomizeItem : BaseItem
    {
        public QatCustomizeItem() { }
        internal override bool CanExpand => SubItems.Count > 0;
        internal override Size Measure(ItemControl owner) { host = owner ?? host; return new Size(14, 22); }
        internal override void Paint(Graphics g)
        {
            ItemDraw.Background(g, bounds, Hot, Expanded);
            ItemDraw.Arrow(g, bounds, Enabled);
        }
        internal override void ItemClick(Point p)
        {
            var ribbon = host?.FindRibbon();
            if (ribbon == null) return;
            SubItems.Clear();
            SubItems.Add(new LabelItem { Text = ribbon.SystemText.QatCustomizeMenuLabel });
            SubItems.Add(RibbonControl.Entry("sysQatCustomize", ribbon.SystemText.QatCustomizeText, ribbon.ShowQatDialog));
            SubItems.Add(RibbonControl.Entry("sysQatPlace", ribbon.QatBelow ? ribbon.SystemText.QatPlaceAboveRibbonText : ribbon.SystemText.QatPlaceBelowRibbonText,
                () => { ribbon.QatBelow = !ribbon.QatBelow; ribbon.QatLayoutChanged = true; }));
            SubItems.Add(RibbonControl.Entry("sysMinimize", ribbon.Expanded ? ribbon.SystemText.MinimizeRibbonText : ribbon.SystemText.MaximizeRibbonText, () => ribbon.Expanded = !ribbon.Expanded));
            Expanded = true;
        }
    }

    /// <summary>The application button at the start of the quick access toolbar; a click opens its menu.</summary>
    public class Office2007StartButton : ButtonItem
    {
        public Office2007StartButton() { }
        internal override bool CanExpand => SubItems.Cast<BaseItem>().Any(i => i.Visible);
    }

    /// <summary>A contextual group of ribbon tabs; its tabs are tinted with the group's style.</summary>
    public class RibbonTabItemGroup : Component
    {
        public string Name { get; set; } = "";
        public eRibbonTabGroupColor Color { get; set; }
        public ElementStyle Style { get; } = new ElementStyle();
    }

    /// <summary>A ribbon tab: selecting it (a click, Select, Checked) shows its panel.</summary>
    public class RibbonTabItem : ButtonItem
    {
        RibbonPanel panel;

        public RibbonPanel Panel { get => panel; set { panel = value; Ribbon?.ShowPanels(); } }
        public RibbonTabItemGroup Group { get; set; }
        public void Select() => Checked = true;

        internal RibbonControl Ribbon => (Parent?.host as RibbonStrip)?.ribbon ?? (host as RibbonStrip)?.ribbon;
        internal override bool CanExpand => false;

        internal override void OnCheckedChanged()
        {
            var r = Ribbon;
            if (Checked) r?.Select(this);
        }

        public override bool Visible
        {
            get => base.Visible;
            set { base.Visible = value; Ribbon?.ShowPanels(); }
        }

        internal override Size Measure(ItemControl owner)
        {
            host = owner ?? host;
            var t = MeasureText(Text, owner?.Font ?? Control.DefaultFont);
            return new Size(t.Width + 20, Math.Max(24, t.Height + 8));
        }

        internal override void Paint(Graphics g)
        {
            var r = bounds;
            var tint = Group?.Style.BackColor ?? System.Drawing.Color.Empty;
            if (!tint.IsEmpty) using (var b = new SolidBrush(System.Drawing.Color.FromArgb(80, tint))) g.FillRectangle(b, r);
            if (Checked)
            {
                g.FillRectangle(SystemBrushes.Window, r.X, r.Y + 2, r.Width, r.Height - 2);
                g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y + 2, r.Width - 1, r.Height - 2);
            }
            else if (Hot) ItemDraw.Background(g, new Rectangle(r.X, r.Y + 2, r.Width, r.Height - 2), true, false);
            ItemDraw.Text(g, Text, host.Font, r, Enabled, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }

        internal override void ItemClick(Point p)
        {
            if (!Enabled) return;
            var r = Ribbon;
            if (Checked && r != null && !r.Expanded) r.OpenPopup(); else Checked = true;
            RaiseClick();
        }
    }

    /// <summary>The area under a tab that holds its ribbon bars (docked left to right).</summary>
    public class RibbonPanel : Control
    {
        public RibbonPanel() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); BackColor = Color.FromArgb(223, 236, 247); }
        public ElementStyle Style { get; } = new ElementStyle();
        public ElementStyle StyleMouseOver { get; } = new ElementStyle();
        public ElementStyle StyleMouseDown { get; } = new ElementStyle();
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public bool DefaultLayout { get; set; }

        protected override void OnPaint(PaintEventArgs e) { base.OnPaint(e); Style.Paint(e.Graphics, ClientRectangle); }
        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is RibbonBar && e.Control.Dock == DockStyle.None) e.Control.Dock = DockStyle.Left;
        }
    }

    /// <summary>A group of ribbon items with its title under them; too narrow, it folds into one button that opens its items.</summary>
    public class RibbonBar : ItemControl
    {
        const int TitleHeight = 17;
        readonly OverflowButton overflow;
        bool folded;

        public RibbonBar()
        {
            overflow = new OverflowButton(this);
            BackColor = Color.FromArgb(223, 236, 247);
            Width = 100;
        }

        public bool AutoOverflowEnabled { get; set; }
        public ElementStyle BackgroundMouseOverStyle { get; } = new ElementStyle();
        public ElementStyle TitleStyle { get; } = new ElementStyle();
        public ElementStyle TitleStyleMouseOver { get; } = new ElementStyle();
        public bool CanCustomize { get; set; } = true;
        public int ResizeOrderIndex { get; set; }
        public bool UseSpecKeyTipsPositioning { get; set; }
        public SizeF AutoScaleDimensions { get; set; }
        public AutoScaleMode AutoScaleMode { get; set; }
        public eHorizontalItemsAlignment HorizontalItemAlignment { get => root.HorizontalItemAlignment; set { root.HorizontalItemAlignment = value; RecalcLayout(); } }
        public eVerticalItemsAlignment VerticalItemAlignment { get => root.VerticalItemAlignment; set { root.VerticalItemAlignment = value; RecalcLayout(); } }

        internal override Rectangle ItemArea => new Rectangle(2, 2, Math.Max(0, Width - 4), Math.Max(0, Height - TitleHeight - 3));

        internal override void ArrangeItems()
        {
            var need = root.Measure(this);
            folded = AutoOverflowEnabled && need.Width > ItemArea.Width && Items.Count > 0;
            if (!folded) { root.Arrange(ItemArea, this); return; }
            overflow.Text = Text;
            overflow.Measure(this);
            overflow.Arrange(ItemArea, this);
        }

        internal override void CloseMenus() => overflow.popup?.CloseChain();

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            BackgroundStyle.Paint(g, ClientRectangle);
            if (folded) overflow.Paint(g); else root.Paint(g);
            var title = new Rectangle(0, Height - TitleHeight, Width, TitleHeight);
            TitleStyle.Paint(g, title);
            TextRenderer.DrawText(g, Text, Font, title, SystemColors.GrayText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            g.DrawLine(SystemPens.ControlDark, Width - 1, 4, Width - 1, Height - 4);
        }

        protected override void OnMouseMove(MouseEventArgs e) { if (folded) { hot = overflow.bounds.Contains(e.Location) ? overflow : null; Invalidate(); } else base.OnMouseMove(e); }
        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (folded && e.Button == MouseButtons.Left && overflow.bounds.Contains(e.Location)) { overflow.Expanded = !overflow.Expanded; return; }
            base.OnMouseUp(e);
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            int w = root.Measure(this).Width + 6;
            if (Width < w && !AutoOverflowEnabled) Width = w;
        }

        /// <summary>The single button a folded bar shows; its popup lays the bar's items out in a row.</summary>
        sealed class OverflowButton : ButtonItem
        {
            readonly RibbonBar bar;
            internal OverflowButton(RibbonBar bar) { this.bar = bar; ImagePosition = eImagePosition.Top; ButtonStyle = eButtonStyle.ImageAndText; }
            internal override SubItemsCollection PopupItems => bar.Items;
            internal override eOrientation PopupOrientation => eOrientation.Horizontal;
            internal override bool CanExpand => true;
            internal override Size Measure(ItemControl owner)
            {
                Image = bar.Items.Cast<BaseItem>().OfType<ButtonItem>().Select(b => b.ShownImage(false)).FirstOrDefault(i => i != null);
                return base.Measure(owner);
            }
        }
    }
}

namespace DevComponents.DotNetBar.Ribbon
{
    /// <summary>A styled panel shown in a ribbon's client area.</summary>
    public class RibbonClientPanel : Panel
    {
        public Color CanvasColor { get; set; } = SystemColors.Control;
        public ElementStyle Style { get; } = new ElementStyle();
        public ElementStyle StyleMouseOver { get; } = new ElementStyle();
        public ElementStyle StyleMouseDown { get; } = new ElementStyle();
        protected override void OnPaint(PaintEventArgs e) { base.OnPaint(e); Style.Paint(e.Graphics, ClientRectangle); }
    }

    /// <summary>
    /// Lets the user pick the quick access toolbar's commands: a category (ribbon tab) list, the commands of the
    /// category, the toolbar's commands, add/remove buttons and the placement check box.
    /// </summary>
    public class QatCustomizePanel : UserControl
    {
        public ComboBox comboCategories = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        readonly ListBox available = new ListBox(), chosen = new ListBox();
        readonly Button add = new Button(), remove = new Button();
        readonly CheckBox below = new CheckBox();
        readonly Label categoriesLabel = new Label { AutoSize = true };
        readonly Dictionary<string, List<BaseItem>> byCategory = new Dictionary<string, List<BaseItem>>();

        public QatCustomizePanel()
        {
            categoriesLabel.SetBounds(4, 4, 200, 16);
            comboCategories.SetBounds(4, 22, 200, 21);
            available.SetBounds(4, 48, 200, 220);
            add.SetBounds(210, 100, 80, 24);
            remove.SetBounds(210, 130, 80, 24);
            chosen.SetBounds(296, 48, 200, 220);
            below.SetBounds(4, 274, 400, 20);
            available.DisplayMember = chosen.DisplayMember = "Text";
            Controls.AddRange(new Control[] { categoriesLabel, comboCategories, available, add, remove, chosen, below });
            comboCategories.SelectedIndexChanged += (s, e) => ShowCategory();
            add.Click += (s, e) => { if (available.SelectedItem is Entry en && !chosen.Items.Cast<Entry>().Any(c => c.Item.Name == en.Item.Name)) { chosen.Items.Add(en); DataChanged = true; } };
            remove.Click += (s, e) => { if (chosen.SelectedItem != null) { chosen.Items.Remove(chosen.SelectedItem); DataChanged = true; } };
            below.CheckedChanged += (s, e) => DataChanged = true;
        }

        /// <summary>True once the user changed the list or the placement.</summary>
        public bool DataChanged { get; set; }

        internal List<BaseItem> Chosen => chosen.Items.Cast<Entry>().Select(e => e.Item).ToList();
        internal bool PlaceBelow => below.Checked;

        /// <summary>Fills the panel from the ribbon: one category per tab with the commands of its bars, and the toolbar's commands.</summary>
        public void LoadItems(RibbonControl ribbon)
        {
            var st = ribbon.SystemText;
            categoriesLabel.Text = st.QatDialogCategoriesLabel; add.Text = st.QatDialogAddButton; remove.Text = st.QatDialogRemoveButton; below.Text = st.QatDialogPlacementCheckbox;
            byCategory.Clear(); comboCategories.Items.Clear(); chosen.Items.Clear();
            foreach (var tab in ribbon.Tabs.Where(t => t.Panel != null && !string.IsNullOrEmpty(t.Text)))
            {
                var items = tab.Panel.Controls.OfType<ItemControl>().SelectMany(b => ItemControl.Walk(b.Items))
                    .Where(i => i.CanCustomize && !(i is ItemContainer) && !(i is LabelItem) && !string.IsNullOrEmpty(i.Text)).ToList();
                if (byCategory.ContainsKey(tab.Text)) continue;
                byCategory[tab.Text] = items;
                comboCategories.Items.Add(tab.Text);
            }
            foreach (BaseItem i in ribbon.QuickToolbarItems)
                if (!(i is Office2007StartButton) && !(i is QatCustomizeItem)) chosen.Items.Add(new Entry(i));
            below.Checked = ribbon.QatBelow;
            if (comboCategories.Items.Count > 0) comboCategories.SelectedIndex = 0;
            DataChanged = false;
        }

        void ShowCategory()
        {
            available.Items.Clear();
            if (comboCategories.SelectedItem is string c && byCategory.TryGetValue(c, out var items))
                foreach (var i in items) available.Items.Add(new Entry(i));
        }

        sealed class Entry
        {
            internal readonly BaseItem Item;
            internal Entry(BaseItem item) { Item = item; }
            public string Text => Markup.Plain(Item.Text);
            public override string ToString() => Text;
        }
    }
}

// Stand-in for the VSTO runtime pieces an Office add-in builds on (Microsoft.Office.Tools): the add-in
// base the host loads, the ribbon base classes and the ribbon controls the host draws. The ribbon
// interfaces themselves are the ones kept in NordeDor.PowerPointAddin (compiled into this assembly).
namespace Microsoft.Office.Tools
{
    using System.Linq;
    using Microsoft.Office.Tools.Ribbon;

    /// <summary>Base of an add-in. The host calls Load with its application object.</summary>
    public abstract class AddInBase
    {
        /// <summary>The add-in the host has loaded last.</summary>
        public static AddInBase Current { get; private set; }
        public object HostApplication { get; private set; }
        public RibbonFactory RibbonFactory { get; } = new RibbonFactoryImpl();
        public IRibbonExtension[] Ribbons { get; private set; } = new IRibbonExtension[0];

        protected virtual void Initialize() { }
        protected virtual IRibbonExtension[] CreateRibbonObjects() { return new IRibbonExtension[0]; }

        /// <summary>Starts the add-in in the host: Initialize, build its ribbons, then raise each ribbon's Load.</summary>
        public void Load(object hostApplication)
        {
            Current = this;
            HostApplication = hostApplication;
            Initialize();
            Ribbons = CreateRibbonObjects();
            foreach (RibbonBase ribbon in Ribbons.OfType<RibbonBase>())
                ribbon.RaiseLoad();
        }
    }
}

namespace Microsoft.Office.Tools.Ribbon
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using Microsoft.Office.Core;

    /// <summary>Marks an object the host shows as a ribbon.</summary>
    public interface IRibbonExtension { }

    public interface RibbonSeparator : RibbonControl { }

    public class RibbonControlEventArgs : EventArgs
    {
        public RibbonControlEventArgs(RibbonControl control) { Control = control; }
        public RibbonControl Control { get; }
    }

    public class RibbonUIEventArgs : EventArgs { }

    /// <summary>Base of a designed ribbon: its tabs, built through the host's factory.</summary>
    public abstract class RibbonBase : Component, IRibbonExtension
    {
        protected RibbonBase(RibbonFactory factory) { Factory = factory; }
        public RibbonFactory Factory { get; }
        public IList<RibbonTab> Tabs { get; } = new List<RibbonTab>();
        public string RibbonType { get; set; }
        public string Name { get; set; }
        public event RibbonUIEventHandler Load;
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        internal void RaiseLoad() { Load?.Invoke(this, new RibbonUIEventArgs()); }
    }

    /// <summary>Read-only list of the loaded add-in's ribbons.</summary>
    public abstract class RibbonCollectionBase : ReadOnlyCollection<IRibbonExtension>
    {
        protected RibbonCollectionBase()
            : base(AddInBase.Current != null ? AddInBase.Current.Ribbons.ToList() : new List<IRibbonExtension>()) { }

        protected T GetRibbon<T>() where T : IRibbonExtension { return this.OfType<T>().FirstOrDefault(); }
        protected IRibbonExtension GetRibbon(Type ribbonType) { return this.FirstOrDefault(r => ribbonType.IsInstanceOfType(r)); }
        /// <summary>The host has one window, so every ribbon of the type belongs to the context.</summary>
        protected IList<IRibbonExtension> GetRibbonContextCollection(object context, Type ribbonType)
        {
            return this.Where(r => ribbonType.IsInstanceOfType(r)).ToList();
        }
    }

    /// <summary>The host's factory for ribbon controls.</summary>
    public class RibbonFactoryImpl : RibbonFactory
    {
        public RibbonButton CreateRibbonButton() { return new RibbonButtonImpl(); }
        public RibbonGroup CreateRibbonGroup() { return new RibbonGroupImpl(); }
        public RibbonSeparator CreateRibbonSeparator() { return new RibbonSeparatorImpl(); }
        public RibbonTab CreateRibbonTab() { return new RibbonTabImpl(); }
        public RibbonDropDown CreateRibbonDropDown() { return new RibbonDropDownImpl(); }
        public RibbonDropDownItem CreateRibbonDropDownItem() { return new RibbonDropDownItemImpl(); }
        public RibbonGallery CreateRibbonGallery() { return new RibbonGalleryImpl(); }
    }

    /// <summary>Common part of the host's ribbon controls; the host draws the layout, so layout calls do nothing.</summary>
    public class RibbonComponentImpl : Component, RibbonControl
    {
        public string Name { get; set; }
        public string Label { get; set; }
        public bool Enabled { get; set; } = true;
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
        public void SuspendLayout() { }
    }

    public class RibbonSeparatorImpl : RibbonComponentImpl, RibbonSeparator { }

    public class RibbonButtonImpl : RibbonComponentImpl, RibbonButton
    {
        public event RibbonControlEventHandler Click;
        public Image Image { get; set; }
        public bool ShowImage { get; set; }
        public RibbonControlSize ControlSize { get; set; }
        /// <summary>What the host does when the user clicks the button.</summary>
        public void PerformClick() { if (Enabled) Click?.Invoke(this, new RibbonControlEventArgs(this)); }
    }

    public class RibbonGroupImpl : RibbonComponentImpl, RibbonGroup
    {
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
    }

    public class RibbonTabImpl : RibbonComponentImpl, RibbonTab
    {
        public IList<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
    }

    public class RibbonDropDownItemImpl : RibbonDropDownItem
    {
        public string Label { get; set; }
        public Image Image { get; set; }
        public override string ToString() { return Label; }
    }

    public class RibbonDropDownImpl : RibbonComponentImpl, RibbonDropDown
    {
        public event RibbonControlEventHandler SelectionChanged;
        public IList<RibbonDropDownItem> Items { get; } = new List<RibbonDropDownItem>();
        public RibbonDropDownItem SelectedItem { get; set; }
        public bool ShowItemImage { get; set; }
        /// <summary>What the host does when the user picks an item.</summary>
        public void Select(RibbonDropDownItem item) { SelectedItem = item; SelectionChanged?.Invoke(this, new RibbonControlEventArgs(this)); }
    }

    public class RibbonGalleryImpl : RibbonComponentImpl, RibbonGallery
    {
        public event RibbonControlEventHandler Click;
        public int ColumnCount { get; set; }
        public Size ItemImageSize { get; set; }
        public IList<RibbonDropDownItem> Items { get; } = new List<RibbonDropDownItem>();
        public int RowCount { get; set; }
        public RibbonDropDownItem SelectedItem { get; set; }
        public bool ShowItemSelection { get; set; }
        public void Select(RibbonDropDownItem item) { SelectedItem = item; Click?.Invoke(this, new RibbonControlEventArgs(this)); }
    }
}

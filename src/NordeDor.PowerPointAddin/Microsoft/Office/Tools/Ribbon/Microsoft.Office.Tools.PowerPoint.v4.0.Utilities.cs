/*
 * Declares the COM-imported ribbon contract that the add-in and its host share. A factory hands
 * out tabs, groups, buttons, separators, drop-downs, drop-down items and galleries, which the
 * add-in then nests: a tab's Groups hold groups, a group's Items hold controls, and drop-downs and
 * galleries hold RibbonDropDownItem entries. Tabs, groups, buttons, drop-downs and galleries all
 * derive from RibbonComponent, which adds a Name and layout calls to IComponent. Each interface is
 * matched to the host's implementation by its Guid attribute, so the GUIDs and member order must
 * stay as the host expects.
 */
namespace Microsoft.Office.Tools.Ribbon
{
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System;
    using System.Collections;
    using Microsoft.Office.Core;
    using System.Runtime.CompilerServices;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Security.Permissions;
    
    
    /// <summary>
    /// These are the host's own ribbon types (compiled into the PowerPoint stand-in, which implements
    /// them), so the add-in and the host share one definition of each.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("1012BDD2-303F-4464-A64B-3026BD91C31E")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface RibbonFactory
    {
        
        /// <summary>
        /// InterfaceIsIUnknown makes the declaration order of these seven methods their vtable slot
        /// order after IUnknown, so inserting or reordering a method shifts every later slot and
        /// calls would land on the wrong host method.
        /// </summary>
        RibbonButton CreateRibbonButton();
        
        RibbonGroup CreateRibbonGroup();
        
        RibbonSeparator CreateRibbonSeparator();
        
        RibbonTab CreateRibbonTab();
        
        RibbonDropDown CreateRibbonDropDown();
        
        RibbonDropDownItem CreateRibbonDropDownItem();
        
        RibbonGallery CreateRibbonGallery();
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("c3b587bc-42bc-401b-a1e7-f85777d5156a")]
    public interface RibbonReadOnlyCollection : System.Collections.Generic.IList<IRibbonExtension> {
        
        /// <summary>
        /// Returns a single extension looked up by the custom ribbon's System.Type, while
        /// GetRibbonContextCollection also takes a context window and returns a list.
        /// </summary>
        IRibbonExtension GetRibbon(System.Type customRibbonType);
        
        System.Collections.Generic.IList<IRibbonExtension> GetRibbonContextCollection(object contextWindow, System.Type customRibbonType);
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("19509b89-9091-4063-a495-f688299c8c3a")]
    public interface RibbonControl : RibbonComponent {
        
        /// <summary>
        /// Enabled is the only member RibbonControl adds, so buttons, drop-downs and galleries
        /// inherit it, but groups and tabs, which derive straight from RibbonComponent, do not.
        /// </summary>
        bool Enabled {
            get;
            set;
        }
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("09b06894-74de-44ff-9d48-9661ae639f41")]
    public interface RibbonComponent : IComponent {

        string Name
        {
            get;
            set;
        }
        
        /// <summary>
        /// For a COM interface, declaration order fixes slot order, so these three layout methods
        /// must keep the order they are written in.
        /// </summary>
        void ResumeLayout(bool performLayout);

        void PerformLayout();

        void SuspendLayout();
    }

    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("b57e6217-33f2-46bf-9625-c313526de60c")]
    public interface RibbonButton : RibbonControl {

        /// <summary>
        /// Event add and remove accessors occupy interface slots too, so Click comes before the
        /// Image, ShowImage and ControlSize accessors in the layout.
        /// </summary>
        event RibbonControlEventHandler Click;

        Image Image
        {
            get;
            set;
        }
        
        bool ShowImage
        {
            get;
            set;
        }
        
        RibbonControlSize ControlSize
        {
            get;
            set;
        }
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("5d8ffee9-0105-497d-af15-6dcc5cc78310")]
    public interface RibbonGroup : RibbonComponent, System.ComponentModel.IComponent {

        /// <summary>
        /// Items is get-only, so controls are added to the list it returns rather than by assigning
        /// a new list.
        /// </summary>
        IList<RibbonControl> Items {
            get;
        }
    }

    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("e715f92b-e5a0-434e-b8d2-9c43f4a6c0c2")]
    public interface RibbonDropDownItem {

        string Label
        {
            get;
            set;
        }
        
        Image Image
        {
            get;
            set;
        }
    }

    /// <summary>
    /// A delegate has no GUID of its own; the host raises the add-in's handlers through this type.
    /// </summary>
    public delegate void RibbonControlEventHandler(object sender, RibbonControlEventArgs e);

    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("b2c81178-b119-41af-b358-46460ae005d9")]
    public interface RibbonTab : RibbonComponent {

        /// <summary>
        /// Groups is get-only like RibbonGroup.Items, so a tab is filled by adding factory-made
        /// groups to this list.
        /// </summary>
        IList<RibbonGroup> Groups {
            get;
        }        
    }

    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("dbee9dd2-d9b1-4d37-bb31-099fd6d64a68")]
    public interface RibbonDropDown : RibbonControl {

        /// <summary>
        /// Drop-downs report a new pick through SelectionChanged, whereas RibbonGallery raises
        /// Click over the same kind of item list.
        /// </summary>
        event RibbonControlEventHandler SelectionChanged;

        IList<RibbonDropDownItem> Items {
            get;
        }
        
        RibbonDropDownItem SelectedItem
        {
            get;
            set;
        }
        
        bool ShowItemImage
        {
            get;
            set;
        }
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("c1cff037-81e7-44a0-8f9d-150237dfd312")]
    public interface RibbonGallery : RibbonControl {

        int ColumnCount
        {
            get;
            set;
        }
        
        Size ItemImageSize
        {
            get;
            set;
        }
        
        IList<RibbonDropDownItem> Items{
            get;
        }
        
        int RowCount
        {
            get;
            set;
        }
        
        RibbonDropDownItem SelectedItem
        {
            get;
            set;
        }
        
        /// <summary>
        /// Click sits between SelectedItem and ShowItemSelection, and its accessors take slots
        /// there, so moving it would shift the slots of the members after it.
        /// </summary>
        event RibbonControlEventHandler Click;
        
        bool ShowItemSelection
        {
            get;
            set;
        }
    }

    /// <summary>
    /// The host raises a ribbon's Load event through this type.
    /// </summary>
    public delegate void RibbonUIEventHandler(object sender, RibbonUIEventArgs e);
}

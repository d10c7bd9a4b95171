/*
 * Browses folders, drives and the Windows network in a ListView, with a breadcrumb combo box and
 * an Up / New Folder / view toolbar, and reports selection and activation to its host through
 * FileChanged and FileDoubleClicked. Navigation goes through ShowFiles, which compares the path
 * with the My Computer and My Network Places strings and hands off to ShowTopLevel,
 * ShowNetworkPlaces or ShowNormalFiles. Each of these rebuilds the columns when the mode tag
 * changes, fills rows whose Tag holds a path, drive root or NETRESOURCE, and rebuilds the combo.
 * Current folder and sort settings are static and shared by all instances. Nothing is listed until
 * the Load event clears _bLoading.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using NordeDor.Common;
using System.Windows.Forms;
using System.Collections;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using NordeDor.ElviLio.Properties;
using System.ComponentModel.Design;
using System.ComponentModel;

namespace NordeDor.ElviLio.Controls
{
    public partial class FileManager2 : System.Windows.Forms.UserControl
    {
        #region PInvoke declarations

        /// <summary>
        /// Win32 list-view and header-control message codes and header item flags used by
        /// SetSortIcon. The derived ones add an offset to their FIRST base, so LVM_GETHEADER is
        /// 0x1000 + 31 = 0x101F and HDM_SETITEM is 0x1200 + 4 = 0x1204.
        /// </summary>
        private const int LVM_FIRST = 0x1000;
        private const int LVM_GETHEADER = (LVM_FIRST + 31);
        private const int HDI_IMAGE = 0x0020;
        private const int HDI_FORMAT = 0x0004;
        private const int HDF_BITMAP_ON_RIGHT = 0x1000;
        private const int HDF_IMAGE = 0x0800;
        private const int HDF_STRING = 0x4000;
        private const int HDM_FIRST = 0x1200;
        private const int HDM_SETITEM = (HDM_FIRST + 4);
        private const int HDF_LEFT = 0x0000;
        private const int HDF_RIGHT = 0x0001;
        private const int HDF_CENTER = 0x0002;
        private const int HDM_SETIMAGELIST = (HDM_FIRST + 8);

        /// <summary>
        /// Sequential layout mirrors the native header item record field by field, so the order of
        /// the fields below must not change. SetSortIcon fills only mask, fmt and iImage and passes
        /// the struct by reference to SendMessage.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct HDITEM
        {
            internal int mask;
            internal int cxy;
            [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)]
            internal string pszText;
            internal int hbm;
            internal int cchTextMax;
            internal int fmt;
            internal int lParam;
            internal int iImage;
            internal int iOrder;
        }

        [DllImport("Shell32.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
        public static extern int ExtractIconEx(string sFile, int iIndex, out IntPtr piLargeVersion, out IntPtr piSmallVersion, int amountIcons);

        /// <summary>
        /// Returns the raw drive type code for a root such as "C:\". GetVolumeInfo uses it directly
        /// as an index into its seven-entry name arrays, and later it indexes the drive image
        /// lists.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern int GetDriveType(string nDrive);

        /// <summary>
        /// Fills the volume label and file system name buffers for a root path that ends in a
        /// backslash. GetVolumeInfo passes both buffers with the same capacity that it gives as
        /// their sizes.
        /// </summary>
        [DllImport("kernel32", SetLastError = true)]
        public static extern int GetVolumeInformation(
            [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)] string lpRootPathName,
            StringBuilder lpVolumeNameBuffer,
            int nVolumeNameSize,
            ref int lpVolumeSerialNumber,
            ref int lpMaximumComponentLength,
            ref int lpFileSystemFlags,
            StringBuilder lpFileSystemNameBuffer,
            int nFileSystemNameSize);

        /// <summary>
        /// Two overloads of the same user32 entry point: one marshals an HDITEM by reference for
        /// HDM_SETITEM, the other passes a raw handle such as the sort image list, or zero.
        /// </summary>
        [DllImport("user32", SetLastError = true)]
        private static extern IntPtr SendMessage(IntPtr hwnd, uint Msg, int wParam, ref HDITEM HD);
        [DllImport("user32", SetLastError = true)]
        private static extern IntPtr SendMessage(IntPtr hwnd, uint Msg, int wParam, IntPtr lParam);

        //Network api calls
        [DllImport("mpr.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern int WNetEnumResource(IntPtr hEnum, ref int lpcCount, IntPtr lpBuffer, ref int lpBufferSize);
        /// <summary>
        /// Together with WNetEnumResource and WNetCloseEnum this forms one enumeration session in
        /// GetNetworkData. The session opens on a null or NETRESOURCE container, reads batches into
        /// a caller buffer until no entries come back, then closes the handle.
        /// </summary>
        [DllImport("mpr.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern int WNetOpenEnum(RESOURCE_SCOPE dwScope, RESOURCE_TYPE dwType, RESOURCE_USAGE dwUsage, [MarshalAs(UnmanagedType.AsAny), In] object lpNetResource, out IntPtr lphEnum);
        [DllImport("mpr.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern int WNetCloseEnum(IntPtr hEnum);

        /// <summary>
        /// Values mirror the native WNet scope, type, usage and display constants. GetNetworkData
        /// opens with global scope, any type and RESOURCEUSAGE_ALL.
        /// </summary>
        public enum RESOURCE_SCOPE
        {
            RESOURCE_CONNECTED = 0x00000001,
            RESOURCE_GLOBALNET = 0x00000002,
            RESOURCE_REMEMBERED = 0x00000003,
            RESOURCE_RECENT = 0x00000004,
            RESOURCE_CONTEXT = 0x00000005
        }

        public enum RESOURCE_TYPE
        {
            RESOURCETYPE_ANY = 0x00000000,
            RESOURCETYPE_DISK = 0x00000001,
            RESOURCETYPE_PRINT = 0x00000002,
            RESOURCETYPE_RESERVED = 0x00000008
        }

        public enum RESOURCE_USAGE
        {
            RESOURCEUSAGE_CONNECTABLE = 0x00000001,
            RESOURCEUSAGE_CONTAINER = 0x00000002,
            RESOURCEUSAGE_NOLOCALDEVICE = 0x00000004,
            RESOURCEUSAGE_SIBLING = 0x00000008,
            RESOURCEUSAGE_ATTACHED = 0x00000010,
            /// <summary>
            /// Combines connectable, container and attached: 0x01 | 0x02 | 0x10 = 0x13.
            /// </summary>
            RESOURCEUSAGE_ALL = RESOURCEUSAGE_CONNECTABLE | RESOURCEUSAGE_CONTAINER | RESOURCEUSAGE_ATTACHED
        }

        /// <summary>
        /// ShowNetworkPlaces and rePopulateComboBox switch on these to choose the label and icon
        /// index of each network entry. Only SHARE entries are opened as folders.
        /// </summary>
        public enum RESOURCE_DISPLAYTYPE
        {
            RESOURCEDISPLAYTYPE_GENERIC = 0x00000000,
            RESOURCEDISPLAYTYPE_DOMAIN = 0x00000001,
            RESOURCEDISPLAYTYPE_SERVER = 0x00000002,
            RESOURCEDISPLAYTYPE_SHARE = 0x00000003,
            RESOURCEDISPLAYTYPE_FILE = 0x00000004,
            RESOURCEDISPLAYTYPE_GROUP = 0x00000005,
            RESOURCEDISPLAYTYPE_NETWORK = 0x00000006,
            RESOURCEDISPLAYTYPE_ROOT = 0x00000007,
            RESOURCEDISPLAYTYPE_SHAREADMIN = 0x00000008,
            RESOURCEDISPLAYTYPE_DIRECTORY = 0x00000009,
            RESOURCEDISPLAYTYPE_TREE = 0x0000000a,
            RESOURCEDISPLAYTYPE_NDSCONTAINER = 0x0000000b
        }

        #endregion


        #region fields

        /// <summary>
        /// Container for the image lists created in InitializeComponent; Dispose releases it
        /// together with the control.
        /// </summary>
        IContainer components;

        /// <summary>
        /// One entry per logical drive, built by GetVolumeInfo. strDrive is the root as returned by
        /// GetLogicalDrives (for example "C:\"). intType is the raw drive type code, which doubles
        /// as the icon index. strVolName is the display label.
        /// </summary>
        internal struct DriveData
        {
            internal string strDrive;
            internal int intType;
            internal string strDriveType;
            internal string strVolName;
        }

        #endregion


        #region constructors

        /// <summary>
        /// xOpenType is set before InitializeComponent and only affects whether shortcuts to
        /// document files are listed. Only the first instance created in the process moves the
        /// shared current folder to the Personal folder; later instances open wherever the previous
        /// one left it.
        /// </summary>
        public FileManager2(DLG_OPENTYPE myType)
        {
            xOpenType = myType;
            InitializeComponent();
            // Keeps SetFilter and SetCurrentFolder from listing anything until ctlFileManager_Load
            // clears the flag.
            _bLoading = true;
            try
            {
                if (_bFirstRun)
                {
                    _strCurrentFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    _bFirstRun = false;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Same as the other constructor but defaults to save mode, in which shortcuts to document
        /// files are not listed.
        /// </summary>
        public FileManager2()
        {
            xOpenType = DLG_OPENTYPE.SAVETYPE;
            InitializeComponent();
            _bLoading = true;
            try
            {
                if (_bFirstRun)
                {
                    _strCurrentFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    _bFirstRun = false;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        #endregion

        #region Dispose
        /// <summary>
        /// Releases the designer container and with it the image lists; child controls in Controls
        /// are disposed by the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region  Windows Form Designer generated code

        /// <summary>
        /// Designer-built setup. It loads the toolbar, sort and drive image lists from resources,
        /// wires the list, toolbar, menu and combo handlers, and leaves mnuDetails checked.
        /// lvExplorer's Tag starts as a quoted empty string that matches no mode tag, so the first
        /// Show call always builds columns. Each drive image list carries 19 images, addressed by
        /// drive type code and by the fixed network icon numbers used later.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileManager2));
            this.lvExplorer = new System.Windows.Forms.ListView();
            this.imlSortIcons = new System.Windows.Forms.ImageList(this.components);
            this.toolBar1 = new System.Windows.Forms.ToolBar();
            this.tbFolderUp = new System.Windows.Forms.ToolBarButton();
            this.tbNewFolder = new System.Windows.Forms.ToolBarButton();
            this.tbViewMenu = new System.Windows.Forms.ToolBarButton();
            this.cmViewMenu = new System.Windows.Forms.ContextMenu();
            this.mnuIcons = new System.Windows.Forms.MenuItem();
            this.mnuList = new System.Windows.Forms.MenuItem();
            this.mnuDetails = new System.Windows.Forms.MenuItem();
            this.imlTBButtons = new System.Windows.Forms.ImageList(this.components);
            this.imlDriveIconsSmall = new System.Windows.Forms.ImageList(this.components);
            this.imlDriveIconsLarge = new System.Windows.Forms.ImageList(this.components);
            this.cbPath = new NordeDor.ElviLio.Controls.NordeDorComboBox();
            this.SuspendLayout();
            // 
            // lvExplorer
            // 
            resources.ApplyResources(this.lvExplorer, "lvExplorer");
            this.lvExplorer.HideSelection = false;
            this.lvExplorer.MultiSelect = false;
            this.lvExplorer.Name = "lvExplorer";
            this.lvExplorer.Tag = "\"\"";
            this.lvExplorer.UseCompatibleStateImageBehavior = false;
            this.lvExplorer.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvMain_ColumnClick);
            this.lvExplorer.ItemActivate += new System.EventHandler(this.lvMain_ItemActivate);
            this.lvExplorer.SelectedIndexChanged += new System.EventHandler(this.lvExplorer_SelectedIndexChanged);
            // 
            // imlSortIcons
            // 
            this.imlSortIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlSortIcons.ImageStream")));
            this.imlSortIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imlSortIcons.Images.SetKeyName(0, "");
            this.imlSortIcons.Images.SetKeyName(1, "");
            // 
            // toolBar1
            // 
            resources.ApplyResources(this.toolBar1, "toolBar1");
            this.toolBar1.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbFolderUp,
            this.tbNewFolder,
            this.tbViewMenu});
            this.toolBar1.Divider = false;
            this.toolBar1.ImageList = this.imlTBButtons;
            this.toolBar1.Name = "toolBar1";
            this.toolBar1.ButtonClick += new ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
            // 
            // tbFolderUp
            // 
            resources.ApplyResources(this.tbFolderUp, "tbFolderUp");
            this.tbFolderUp.Name = "tbFolderUp";
            // 
            // tbNewFolder
            // 
            resources.ApplyResources(this.tbNewFolder, "tbNewFolder");
            this.tbNewFolder.Name = "tbNewFolder";
            // 
            // tbViewMenu
            // 
            this.tbViewMenu.DropDownMenu = this.cmViewMenu;
            resources.ApplyResources(this.tbViewMenu, "tbViewMenu");
            this.tbViewMenu.Name = "tbViewMenu";
            this.tbViewMenu.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
            // 
            // cmViewMenu
            // 
            this.cmViewMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuIcons,
            this.mnuList,
            this.mnuDetails});
            resources.ApplyResources(this.cmViewMenu, "cmViewMenu");
            // 
            // mnuIcons
            // 
            resources.ApplyResources(this.mnuIcons, "mnuIcons");
            this.mnuIcons.Index = 0;
            this.mnuIcons.Click += new System.EventHandler(this.ChangeView);
            // 
            // mnuList
            // 
            resources.ApplyResources(this.mnuList, "mnuList");
            this.mnuList.Index = 1;
            this.mnuList.Click += new System.EventHandler(this.ChangeView);
            // 
            // mnuDetails
            // 
            this.mnuDetails.Checked = true;
            resources.ApplyResources(this.mnuDetails, "mnuDetails");
            this.mnuDetails.Index = 2;
            this.mnuDetails.Click += new System.EventHandler(this.ChangeView);
            // 
            // imlTBButtons
            // 
            this.imlTBButtons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlTBButtons.ImageStream")));
            this.imlTBButtons.TransparentColor = System.Drawing.Color.Transparent;
            this.imlTBButtons.Images.SetKeyName(0, "");
            this.imlTBButtons.Images.SetKeyName(1, "");
            this.imlTBButtons.Images.SetKeyName(2, "");
            this.imlTBButtons.Images.SetKeyName(3, "");
            this.imlTBButtons.Images.SetKeyName(4, "");
            this.imlTBButtons.Images.SetKeyName(5, "");
            this.imlTBButtons.Images.SetKeyName(6, "");
            this.imlTBButtons.Images.SetKeyName(7, "");
            this.imlTBButtons.Images.SetKeyName(8, "");
            // 
            // imlDriveIconsSmall
            // 
            this.imlDriveIconsSmall.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlDriveIconsSmall.ImageStream")));
            this.imlDriveIconsSmall.TransparentColor = System.Drawing.Color.Transparent;
            this.imlDriveIconsSmall.Images.SetKeyName(0, "");
            this.imlDriveIconsSmall.Images.SetKeyName(1, "");
            this.imlDriveIconsSmall.Images.SetKeyName(2, "");
            this.imlDriveIconsSmall.Images.SetKeyName(3, "");
            this.imlDriveIconsSmall.Images.SetKeyName(4, "");
            this.imlDriveIconsSmall.Images.SetKeyName(5, "");
            this.imlDriveIconsSmall.Images.SetKeyName(6, "");
            this.imlDriveIconsSmall.Images.SetKeyName(7, "");
            this.imlDriveIconsSmall.Images.SetKeyName(8, "");
            this.imlDriveIconsSmall.Images.SetKeyName(9, "");
            this.imlDriveIconsSmall.Images.SetKeyName(10, "");
            this.imlDriveIconsSmall.Images.SetKeyName(11, "");
            this.imlDriveIconsSmall.Images.SetKeyName(12, "");
            this.imlDriveIconsSmall.Images.SetKeyName(13, "");
            this.imlDriveIconsSmall.Images.SetKeyName(14, "");
            this.imlDriveIconsSmall.Images.SetKeyName(15, "");
            this.imlDriveIconsSmall.Images.SetKeyName(16, "");
            this.imlDriveIconsSmall.Images.SetKeyName(17, "");
            this.imlDriveIconsSmall.Images.SetKeyName(18, "");
            // 
            // imlDriveIconsLarge
            // 
            this.imlDriveIconsLarge.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlDriveIconsLarge.ImageStream")));
            this.imlDriveIconsLarge.TransparentColor = System.Drawing.Color.Transparent;
            this.imlDriveIconsLarge.Images.SetKeyName(0, "");
            this.imlDriveIconsLarge.Images.SetKeyName(1, "");
            this.imlDriveIconsLarge.Images.SetKeyName(2, "");
            this.imlDriveIconsLarge.Images.SetKeyName(3, "");
            this.imlDriveIconsLarge.Images.SetKeyName(4, "");
            this.imlDriveIconsLarge.Images.SetKeyName(5, "");
            this.imlDriveIconsLarge.Images.SetKeyName(6, "");
            this.imlDriveIconsLarge.Images.SetKeyName(7, "");
            this.imlDriveIconsLarge.Images.SetKeyName(8, "");
            this.imlDriveIconsLarge.Images.SetKeyName(9, "");
            this.imlDriveIconsLarge.Images.SetKeyName(10, "");
            this.imlDriveIconsLarge.Images.SetKeyName(11, "");
            this.imlDriveIconsLarge.Images.SetKeyName(12, "");
            this.imlDriveIconsLarge.Images.SetKeyName(13, "");
            this.imlDriveIconsLarge.Images.SetKeyName(14, "");
            this.imlDriveIconsLarge.Images.SetKeyName(15, "");
            this.imlDriveIconsLarge.Images.SetKeyName(16, "");
            this.imlDriveIconsLarge.Images.SetKeyName(17, "");
            this.imlDriveIconsLarge.Images.SetKeyName(18, "");
            // 
            // cbPath
            // 
            resources.ApplyResources(this.cbPath, "cbPath");
            this.cbPath.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this.cbPath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPath.Name = "cbPath";
            this.cbPath.SelectedIndexChanged += new System.EventHandler(this.cbPath_SelectedIndexChanged);
            // 
            // FileManager2
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.toolBar1);
            this.Controls.Add(this.cbPath);
            this.Controls.Add(this.lvExplorer);
            this.Name = "FileManager2";
            this.Load += new System.EventHandler(this.ctlFileManager_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region structures
        /// <summary>
        /// Managed copy of the native network resource record, which GetNetworkData reads out of
        /// the enumeration buffer with PtrToStructure. Its marshalled size sets the stride between
        /// records, so the fields must keep this order and string marshalling.
        /// </summary>
        public struct NETRESOURCE
        {
            public FileManager2.RESOURCE_SCOPE dwScope;
            public FileManager2.RESOURCE_TYPE dwType;
            public FileManager2.RESOURCE_DISPLAYTYPE dwDisplayType;
            public FileManager2.RESOURCE_USAGE dwUsage;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpLocalName;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpRemoteName;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpComment;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpProvider;
        }

        #endregion

        #region Data_Field_Declarations
        /// <summary>
        /// Chooses whether the control is used for opening or saving. In OPENTYPE mode, shortcuts
        /// whose target ends in .dyn, .dyz, .ppt or .pptx are listed as well.
        /// </summary>
        public enum DLG_OPENTYPE
        {
            SAVETYPE = 0,
            OPENTYPE
        }

        /// <summary>
        /// Static state shared by all instances. _bFirstRun lets only the first constructor pick
        /// the Personal folder. The sort column and the order (0 or 1) persist across instances and
        /// navigation.
        /// </summary>
        private static bool _bFirstRun = true;
        private static int _SortColumn = 0;
        private static int _SortOrder = 0;
        /// <summary>
        /// Starts as the My Computer resource string, which ShowFiles treats as a sentinel for the
        /// drive list rather than as a real path.
        /// </summary>
        private static string _strCurrentFolder = Properties.Resources.MyComputer;

        /// <summary>
        /// Stored in lvExplorer.Tag to record which column layout is shown. The Show methods
        /// rebuild columns only when the tag differs, and column clicks sort only when it equals
        /// m_cstrNormal.
        /// </summary>
        private const string m_cstrNormal = "NORMAL";
        private const string m_cstrTopNode = "TOPNODE";
        private const string m_cstrNetworkPlaces = "NETWORKPLACES";

        public ImageList imlSortIcons;
        public ToolBar toolBar1;
        public ToolBarButton tbFolderUp;
        public ToolBarButton tbNewFolder;
        public ToolBarButton tbViewMenu;
        public ImageList imlTBButtons;
        public ContextMenu cmViewMenu;
        public MenuItem mnuIcons;
        public MenuItem mnuList;
        public MenuItem mnuDetails;
        public ListView lvExplorer;
        public NordeDorComboBox cbPath;
        public ImageList imlDriveIconsSmall;
        public ImageList imlDriveIconsLarge;

        /// <summary>
        /// Opening mode passed to the constructor; only GetDirectoryData reads it, when it lists
        /// shortcuts.
        /// </summary>
        public DLG_OPENTYPE xOpenType;
        private FilterTypes _Filter;
        /// <summary>
        /// Set around every programmatic cbPath.SelectItem so that cbPath_SelectedIndexChanged
        /// ignores the change this causes instead of navigating again.
        /// </summary>
        private bool ChangingPathValue = false;
        /// <summary>
        /// Set by cbPath_SelectedIndexChanged while it assigns FilePath, so the setter keeps the
        /// network breadcrumb trail instead of clearing it.
        /// </summary>
        private bool _DontResetNetworkTree = false;
        /// <summary>
        /// Filled by ShowFiles when empty, then reused for the drive list and for every combo
        /// rebuild.
        /// </summary>
        private ArrayList _DriveData = new ArrayList();
        private System.Collections.ArrayList _FileData = new System.Collections.ArrayList();
        private System.Collections.ArrayList _FolderData = new System.Collections.ArrayList();
        private System.Collections.ArrayList _NetworkData = new System.Collections.ArrayList();
        /// <summary>
        /// Breadcrumb stack of the network containers opened so far, oldest first.
        /// ShowNetworkPlaces pushes each container, including a null for the root, and FolderUp and
        /// the combo box pop it.
        /// </summary>
        private System.Collections.ArrayList _NetworkTree = new System.Collections.ArrayList();
        private bool _bLoading = true;

        /// <summary>
        /// Column captions for the three list modes. Each array must have as many entries as the
        /// sub-items the matching Show method adds per row.
        /// </summary>
        private string[] _strNormalHeadings = { Properties.Resources.Name, Properties.Resources.Size, Properties.Resources.Type, Properties.Resources.DateModified, Properties.Resources.Attributes };
        private string[] _strMyComputerHeadings = { Properties.Resources.Name, Properties.Resources.Type, Properties.Resources.TotalSize, Properties.Resources.FreeSpace };
        private string[] _strNetworkPlacesHeadings = { Properties.Resources.Name, Properties.Resources.Comments };
        #endregion

        #region Events

        /// <summary>
        /// NewValue is the selected file's name when a single existing file is selected, otherwise
        /// an empty string. isFolder is true when a single selection is not an existing file.
        /// </summary>
        public delegate void event_FileChanged(string NewValue, bool isFolder);

        public event FileManager2.event_FileChanged FileChanged;

        /// <summary>
        /// Invokes subscribers only when at least one is attached.
        /// </summary>
        protected virtual void On_FileChanged(string NewValue, bool isFolder)
        {
            if (this.FileChanged != null)
            {
                this.FileChanged(NewValue, isFolder);
            }
        }

        /// <summary>
        /// Raised by LVItemActivate when the activated item resolves to an existing file rather
        /// than a folder or drive.
        /// </summary>
        public delegate void event_FileDoubleClicked();

        public event FileManager2.event_FileDoubleClicked FileDoubleClicked;

        protected virtual void On_FileDoubleClicked()
        {
            if (this.FileDoubleClicked != null)
            {
                this.FileDoubleClicked();
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Asks for a folder name with InputBox, creates it under strRoot, then relists the current
        /// folder. If a folder with that name already exists, nothing happens and no message is
        /// shown. A cancelled dialog does nothing. Any error from Path.Combine or CreateDirectory
        /// is logged and shown to the user.
        /// </summary>
        private void CreateFolder(string strRoot)
        {
            DirectoryInfo i;
            string s = "";

            try
            {
                using (InputBox iX = new InputBox(Properties.Resources.CreateNewFolder, String.Format(Properties.Resources.NewFolderPrompt, strRoot), String.Empty))
                if (iX.ShowDialog(this) == DialogResult.OK)
                {
                    s = Path.Combine(strRoot, iX.Result);
                    i = new DirectoryInfo(s);
                    if (!i.Exists)
                    {
                        Directory.CreateDirectory(s);
                        RefreshMe();
                    }
                }
            }
            catch (Exception e)
            {
                NordeDor.Common.Log.WriteException(e);
                MessageBox.Show(this.TopLevelControl, e.Message, Properties.Resources.NordeDor);
            }
        }

        /// <summary>
        /// Rebuilds _DriveData from scratch, with one DriveData per logical drive in the order
        /// GetLogicalDrives returns them. GetVolumeInfo overwrites every field of i on each pass.
        /// </summary>
        private void GetDriveData()
        {
            DriveData i;

            i.strDrive = "";
            System.String[] strDrives = System.Environment.GetLogicalDrives();
            _DriveData = new System.Collections.ArrayList();

            foreach (string strDrive in strDrives)
            {
                DirectoryInfo di = new System.IO.DirectoryInfo(strDrive);

                GetVolumeInfo(strDrive, out i);
                _DriveData.Add(i);

            }
        }
        /// <summary>
        /// Adds the entries of strPath to lvExplorer, which the caller has already cleared.
        /// Non-hidden folders are always listed; files are listed according to Filter. Icon indices
        /// come from SysIcon and refer to the system image lists that ShowNormalFiles assigned, in
        /// large or small size to match the current view. dInfo returns the DirectoryInfo for
        /// strPath. GetFileSystemInfos throws for a missing or unreadable folder, and the caller
        /// handles that.
        /// </summary>
        private void GetDirectoryData(string strPath, out DirectoryInfo dInfo)
        {
            ListViewItem item;

            int _iFileIcon = -1;
            int _iFolderIcon = -1;
            int _iFolderIconSel = -1;
            int _iQuickFolder = -1;

            Boolean _doingFolders = true;
            string strPathFromImage = "";

            _FolderData = new ArrayList();
            _FileData = new ArrayList();

            dInfo = new DirectoryInfo(strPath);

            FileSystemInfo[] dInfos;
            dInfos = dInfo.GetFileSystemInfos();
            // Sorting is done on the raw array before any rows are added, because the list view's
            // own Sorting is set to None.
            Sort.SortDirectory(ref dInfos, _SortOrder, _SortColumn);

            foreach (FileSystemInfo info in dInfos)
            {
                if (info.GetType().ToString() == "System.IO.DirectoryInfo")
                {
                    DirectoryInfo d = info as DirectoryInfo;

                    // Hidden folders are skipped; files are not checked for the hidden attribute.
                    if ((d.Attributes & System.IO.FileAttributes.Hidden) == 0)
                    {
                        // Once a folder icon lookup gets slow, stop looking them up
                        // and just use the stock folder icon
                        if (_doingFolders == true)
                        {
                            try
                            {
                                // Times each folder icon lookup. When one lookup takes over 25 ms
                                // and the OS major version is above 5, _doingFolders turns off,
                                // and every later folder in this listing uses the stock folder
                                // index held in _iFolderIconSel.
                                DateTime dtTotal = DateTime.Now;
                                if (lvExplorer.View == View.LargeIcon)
                                {
                                    _iFolderIcon = SysIcon.GetLargeSystemImageIndex(d.FullName, (uint)16, false, false, out strPathFromImage);
                                }
                                else
                                {
                                    _iFolderIcon = SysIcon.GetSmallSystemImageIndex(d.FullName, (uint)16, false, false, out strPathFromImage);
                                }
                                DateTime dtNow = DateTime.Now;
                                TimeSpan ts = dtNow.Subtract(dtTotal);

                                if (ts.TotalMilliseconds > 25)
                                {
                                    if (Environment.OSVersion.Version.Major > 5)
                                    {
                                        _doingFolders = false;
                                        if (this.View == View.LargeIcon)
                                        {
                                            _iFolderIconSel = SysIcon.GetStockSystemIcon(SysIcon.SHSTOCKICONID.SIID_FOLDER, SysIcon.SHGSI.SHGSI_SYSICONINDEX);
                                        }
                                        else
                                        {
                                            _iFolderIconSel = SysIcon.GetStockSystemIcon(SysIcon.SHSTOCKICONID.SIID_FOLDER, SysIcon.SHGSI.SHGSI_SYSICONINDEX | SysIcon.SHGSI.SHGSI_SMALLICON);
                                        }
                                    }
                                }
                                // Writes one log line per looked-up folder with its lookup time in
                                // milliseconds.
                                string l = "DEBUG-DOCUMENTS";
                                string t = "GetImage  took {0}ms";
                                DateTime tD = DateTime.Now;
                                TimeSpan tT = tD.Subtract(dtTotal);
                                Log.WriteFormatted(l, string.Format(t, tT.TotalMilliseconds));
                            }
                            catch (Exception ex)
                            {
                                NordeDor.Common.Log.WriteException(ex);
                            }

                        }

                        // Folder rows leave the size column empty; the five values follow the
                        // normal column headings in order.
                        string[] arrDirInfo = new string[5] { d.Name, "", "FileFolder", d.LastWriteTime.ToString(), Functions.FormatAttributes(d.Attributes.ToString()) };

                        if (_doingFolders == true)
                        {
                            item = new ListViewItem(arrDirInfo, _iFolderIcon);
                        }
                        else
                        {
                            item = new ListViewItem(arrDirInfo, _iFolderIconSel);
                        }

                        item.Tag = d.FullName;
                        lvExplorer.Items.Add(item);
                    }
                }
                else if (info.GetType().ToString() == "System.IO.FileInfo")
                {
                    FileInfo f = info as FileInfo;
                    // .dyn and .dyz files are shown under the AllFiles, NordeDor, DyKnowdyn and
                    // DyKnowdyz filters. Their icon is looked up for the first such file and
                    // reused for the rest.
                    if ((f.Extension.ToLower() == ".dyn" || f.Extension.ToLower() == ".dyz") && (Filter == FilterTypes.AllFiles || Filter == FilterTypes.NordeDor || Filter == FilterTypes.DyKnowdyn || Filter == FilterTypes.DyKnowdyz))
                    {
                        if (_iQuickFolder == -1)
                        {
                            if (lvExplorer.View == View.LargeIcon)
                            {
                                _iQuickFolder = SysIcon.GetLargeSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                            }
                            else
                            {
                                _iQuickFolder = SysIcon.GetSmallSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                            }
                        }
                        // Size is in whole kilobytes by integer division, with a floor of 1. A
                        // 500-byte file gives 500 / 1024 = 0 and shows "1 KB"; a 5000-byte file
                        // shows "4 KB".
                        string[] arrFileInfo = new string[5] { f.Name, System.Convert.ToString(((f.Length / 1024) == 0 ? 1 : f.Length / 1024)) + " KB", "NordeDor", f.LastWriteTime.ToString(), Functions.FormatAttributes(f.Attributes.ToString()) };
                        item = new ListViewItem(arrFileInfo, _iQuickFolder);
                        item.Tag = f.FullName;
                        lvExplorer.Items.Add(item);
                    }
                    else if ((f.Extension.ToLower() == ".ppt" || f.Extension.ToLower() == ".pptx") && (Filter == FilterTypes.AllFiles || Filter == FilterTypes.PowerPoint))
                    {
                        // PowerPoint files appear under AllFiles and PowerPoint. The icon is
                        // fetched only while _iFileIcon is still -1, and the AllFiles branch below
                        // assigns the same variable for each other file.
                        if (_iFileIcon == -1)
                        {
                            if (lvExplorer.View == View.LargeIcon)
                            {
                                _iFileIcon = SysIcon.GetLargeSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                            }
                            else
                            {
                                _iFileIcon = SysIcon.GetSmallSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                            }
                        }
                        string[] arrFileInfo = new string[5] { f.Name, System.Convert.ToString(((f.Length / 1024) == 0 ? 1 : f.Length / 1024)) + " KB", "Microsoft PowerPoint Presentation", f.LastWriteTime.ToString(), Functions.FormatAttributes(f.Attributes.ToString()) };
                        item = new ListViewItem(arrFileInfo, _iFileIcon);
                        item.Tag = f.FullName;
                        lvExplorer.Items.Add(item);
                    }
                    else if (f.Extension == ".lnk")
                    {
                        // The extension test for shortcuts is case-sensitive, unlike the others. A
                        // shortcut is listed when its target is an existing folder, or, in
                        // OPENTYPE mode only, when the target ends in .dyn, .dyz, .ppt or .pptx.
                        // Shortcuts with an empty or other target are left out. The icon shown is
                        // that of the shortcut file itself.
                        try
                        {
                            // Link file
                            String linkPath = ShortcutFollower.ResolveShortcut(f.FullName);

                            if (linkPath != String.Empty)
                            {
                                int iFileIcon = -1;
                                if (lvExplorer.View == View.LargeIcon)
                                {
                                    iFileIcon = SysIcon.GetLargeSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                                }
                                else
                                {
                                    iFileIcon = SysIcon.GetSmallSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                                }

                                if (new System.IO.DirectoryInfo(linkPath).Exists)
                                {
                                    string[] arrFileInfo = new string[5] { f.Name, System.Convert.ToString(((f.Length / 1024) == 0 ? 1 : f.Length / 1024)) + " KB", "Link", f.LastWriteTime.ToString(), Functions.FormatAttributes(f.Attributes.ToString()) };
                                    item = new ListViewItem(arrFileInfo, iFileIcon);
                                    item.Tag = f.FullName;
                                    lvExplorer.Items.Add(item);
                                }
                                else if (linkPath.ToLower().EndsWith(".dyn") || linkPath.ToLower().EndsWith(".dyz") || linkPath.ToLower().EndsWith(".ppt") || linkPath.ToLower().EndsWith(".pptx"))
                                {
                                    if (this.xOpenType == DLG_OPENTYPE.OPENTYPE)
                                    {
                                        string[] arrFileInfo = new string[5] { f.Name, System.Convert.ToString(((f.Length / 1024) == 0 ? 1 : f.Length / 1024)) + " KB", "Link", f.LastWriteTime.ToString(), Functions.FormatAttributes(f.Attributes.ToString()) };
                                        item = new ListViewItem(arrFileInfo, iFileIcon);
                                        item.Tag = f.FullName;
                                        lvExplorer.Items.Add(item);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            NordeDor.Common.Log.WriteException(ex);
                        }
                    }
                    else if (Filter == FilterTypes.AllFiles)
                    {
                        // Any other file is listed only under AllFiles, typed by its extension:
                        // "report.txt" shows as ".TXT File".
                        if (lvExplorer.View == View.LargeIcon)
                        {
                            _iFileIcon = SysIcon.GetLargeSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                        }
                        else
                        {
                            _iFileIcon = SysIcon.GetSmallSystemImageIndex(f.FullName, 128, false, false, out strPathFromImage);
                        }
                        string[] arrFileInfo = new string[5] { f.Name, System.Convert.ToString(((f.Length / 1024) == 0 ? 1 : f.Length / 1024)) + " KB", f.Extension.ToUpper() + " File", f.LastWriteTime.ToString(), Functions.FormatAttributes(f.Attributes.ToString()) };
                        item = new ListViewItem(arrFileInfo, _iFileIcon);
                        item.Tag = f.FullName;
                        lvExplorer.Items.Add(item);
                    }
                }
            }
        }
        /// <summary>
        /// Enumerates one level of the network into _NetworkData. o is null for the top of the
        /// network, or a boxed NETRESOURCE container that is marshalled as-is to WNetOpenEnum. If
        /// opening fails, the list stays empty and nothing else happens.
        /// </summary>
        private void GetNetworkData(Object o)
        {
            _NetworkData = new ArrayList();

            int retVal;
            IntPtr pEnum;
            pEnum = new IntPtr(0);
            try
            {
                retVal = WNetOpenEnum(RESOURCE_SCOPE.RESOURCE_GLOBALNET, RESOURCE_TYPE.RESOURCETYPE_ANY, RESOURCE_USAGE.RESOURCEUSAGE_ALL, o, out pEnum);
                if (retVal != 0) return;
                // The 16384-byte buffer is reused for every batch. iEntries = -1 asks for as many
                // records as fit, and the size is reset on each pass because the call can change
                // it.
                int iSize = 16384;
                IntPtr pBuffer = Marshal.AllocHGlobal(iSize);
                int iEntries;
                while (true)
                {
                    iEntries = -1;
                    iSize = 16384;
                    retVal = WNetEnumResource(pEnum, ref iEntries, pBuffer, ref iSize);
                    // Any nonzero result, including the end-of-enumeration code, ends the loop; so
                    // does an empty batch.
                    if (retVal != 0 || iEntries < 1) break;
                    NETRESOURCE tmpNet;
                    // Records sit back to back in the buffer, so the pointer advances by the
                    // marshalled size of NETRESOURCE after each one.
                    int nPtr = (int)pBuffer;
                    for (int i = 0; i < iEntries; i++)
                    {
                        tmpNet = (NETRESOURCE)Marshal.PtrToStructure((IntPtr)nPtr, typeof(NETRESOURCE));
                        nPtr += Marshal.SizeOf(tmpNet);
                        _NetworkData.Add(tmpNet);
                    }
                }

                Marshal.FreeHGlobal(pBuffer);
                retVal = WNetCloseEnum(pEnum);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        /// <summary>
        /// Builds a DriveData for one root. The type code indexes strTypes and strDriveTypes, which
        /// hold the same seven names. A volume with a label gets "Data (D:)" style; without one it
        /// gets the type name, as "Local Disk (C:)"; a network drive gets the share-and-server form
        /// built below. If GetDriveType throws, type 0 is used; if GetVolumeInformation throws, the
        /// type-name label is used.
        /// </summary>
        private void GetVolumeInfo(string strDrive, out DriveData DriveData)
        {
            int intType = 0;
            int MAX_PATH = 100;

            string VolumeName = strDrive;
            // Removes the backslash to get the bare letter used in labels: "C:\" becomes "C:".
            VolumeName = VolumeName.Replace("\\", "");
            string strNormDrive = strDrive;

            StringBuilder maxFs = new StringBuilder(MAX_PATH);
            StringBuilder strVolName = new StringBuilder(MAX_PATH);

            string[] strTypes = new string[] { "Unknown", "Unknown", "Removable Media", "Local Disk", "Network Drive", "CD Drive", "RAM Disk" };
            string[] strDriveTypes = new string[] { "Unknown", "Unknown", "Removable Media", "Local Disk", "Network Drive", "CD Drive", "RAM Disk" };

            // GetVolumeInformation is given the root with a trailing backslash.
            if (!strNormDrive.EndsWith("\\"))
            {
                strNormDrive += "\\";
            }

            DriveData.strDrive = strDrive;
            try
            {
                intType = GetDriveType(strDrive);
            }
            catch
            {
                intType = 0;
            }
            try
            {
                int intSerial = 0, intMaxLen = 0, intFlags = 0;
                GetVolumeInformation(strNormDrive, strVolName, MAX_PATH, ref intSerial, ref intMaxLen, ref intFlags, maxFs, MAX_PATH);
                if (strVolName.ToString() != "")
                {
                    DriveData.strVolName = strVolName + " (" + VolumeName + ")";
                }
                else
                {
                    DriveData.strVolName = strDriveTypes[intType] + " (" + VolumeName + ")";
                }
            }
            catch
            {
                DriveData.strVolName = strDriveTypes[intType] + " (" + VolumeName + ")";
            }

            try
            {
                // Reads the remote path stored under the current user's Network\<letter> key, for
                // example Network\Z for "Z:". A value "\\srv\docs" splits on '\' into "", "",
                // "srv", "docs" and gives the label "docs on 'srv' (Z:)". An empty value keeps the
                // earlier label; a value without a backslash leaves an empty label.
                if (intType == 4) // Network Drive
                {
                    string strLookUp = @"Network\" + VolumeName[0];
                    // We have to convert the letter to an actual \\server\\share
                    string strVal = NordeDor.Common.HTTPRegistry.GetRegEntString(Registry.CurrentUser, "RemotePath", strLookUp);
                    if (strVal != string.Empty)
                    {
                        char[] delimiterChars = { '\\' };
                        string[] words = strVal.Split(delimiterChars);
                        string strDisplayName = string.Empty;
                        if (words.Length > 1)
                        {
                            strDisplayName = words[words.Length - 1] + " on '" + words[2] + "' (" + VolumeName + ")";
                        }
                        DriveData.strVolName = strDisplayName;
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }

            DriveData.intType = intType;
            DriveData.strDriveType = strTypes[intType];
        }
        /// <summary>
        /// Navigates to strPath through ShowFiles. Before Load, and for a null or empty path, the
        /// value is discarded rather than stored.
        /// </summary>
        private void SetCurrentFolder(string strPath)
        {
            if (_bLoading == true) return;

            if (strPath != null && strPath != "")
            {
                _strCurrentFolder = strPath;
                ShowFiles(_strCurrentFolder, true);
            }
        }
        /// <summary>
        /// After Load, every filter change relists the current folder at once.
        /// </summary>
        private void SetFilter(FilterTypes fltr)
        {
            // Before Load the filter is only stored. Load calls this with the current filter
            // to produce the first listing.
            _Filter = fltr;
            if (_bLoading == true) return;
            ShowFiles(_strCurrentFolder, true);
        }
        /// <summary>
        /// Switches lvExplorer to the five-column folder layout with fixed widths and alignments,
        /// and clears all rows. The Tag records the mode so that ShowNormalFiles skips this on
        /// later calls.
        /// </summary>
        private void SetListViewToNormal()
        {
            lvExplorer.BeginUpdate();
            lvExplorer.Items.Clear();
            lvExplorer.Columns.Clear();
            lvExplorer.Columns.Add(_strNormalHeadings[0], 170, HorizontalAlignment.Left);
            lvExplorer.Columns.Add(_strNormalHeadings[1], 75, HorizontalAlignment.Right);
            lvExplorer.Columns.Add(_strNormalHeadings[2], 90, HorizontalAlignment.Left);
            lvExplorer.Columns.Add(_strNormalHeadings[3], 110, HorizontalAlignment.Right);
            lvExplorer.Columns.Add(_strNormalHeadings[4], 45, HorizontalAlignment.Right);
            lvExplorer.Sorting = SortOrder.None;
            lvExplorer.Tag = m_cstrNormal;
            lvExplorer.EndUpdate();
        }
        /// <summary>
        /// Four-column drive layout; only local-disk rows fill the two size columns.
        /// </summary>
        private void SetListViewToMyComputer()
        {
            lvExplorer.BeginUpdate();
            lvExplorer.Items.Clear();
            lvExplorer.Columns.Clear();
            lvExplorer.Columns.Add(_strMyComputerHeadings[0], 180, HorizontalAlignment.Left);
            lvExplorer.Columns.Add(_strMyComputerHeadings[1], 100, HorizontalAlignment.Left);
            lvExplorer.Columns.Add(_strMyComputerHeadings[2], 80, HorizontalAlignment.Right);
            lvExplorer.Columns.Add(_strMyComputerHeadings[3], 100, HorizontalAlignment.Right);
            lvExplorer.Sorting = SortOrder.None;
            lvExplorer.Tag = m_cstrTopNode;
            lvExplorer.EndUpdate();
        }
        /// <summary>
        /// Two-column layout for network entries: name and comment.
        /// </summary>
        private void SetListViewToNetworkPlaces()
        {
            lvExplorer.BeginUpdate();
            lvExplorer.Items.Clear();
            lvExplorer.Columns.Clear();
            lvExplorer.Columns.Add(_strNetworkPlacesHeadings[0], 180, HorizontalAlignment.Left);
            lvExplorer.Columns.Add(_strNetworkPlacesHeadings[1], 180, HorizontalAlignment.Left);
            lvExplorer.Sorting = SortOrder.None;
            lvExplorer.Tag = m_cstrNetworkPlaces;
            lvExplorer.EndUpdate();
        }
        /// <summary>
        /// Draws the sort marker in the header. It hands imlSortIcons to the header control, clears
        /// the image flag on every column, then sets the image flag on intWhichColumn with iImage =
        /// _SortOrder. Order 0 picks the first image of imlSortIcons and order 1 the second.
        /// </summary>
        private void SetSortIcon(int intWhichColumn)
        {
            HDITEM iNewSortColumn = new HDITEM();
            int i;
            IntPtr iHeader = SendMessage(this.lvExplorer.Handle, LVM_GETHEADER, 0, System.IntPtr.Zero);
            SendMessage(iHeader, HDM_SETIMAGELIST, 0, this.imlSortIcons.Handle);
            iNewSortColumn.mask = (HDI_FORMAT | HDI_IMAGE);
            iNewSortColumn.fmt = (HDF_STRING | HDF_BITMAP_ON_RIGHT);
            for (i = 0; i < this.lvExplorer.Columns.Count; i++)
            {
                SendMessage(iHeader, HDM_SETITEM, i, ref (iNewSortColumn));
            }
            iNewSortColumn.mask = (HDI_FORMAT | HDI_IMAGE);
            iNewSortColumn.fmt = (HDF_STRING | HDF_BITMAP_ON_RIGHT);
            iNewSortColumn.fmt |= HDF_IMAGE;
            iNewSortColumn.iImage = _SortOrder;
            SendMessage(iHeader, HDM_SETITEM, intWhichColumn, ref (iNewSortColumn));
        }
        /// <summary>
        /// Single entry point for navigation. The drive list is read lazily, once. The My Computer
        /// string shows drives, the My Network Places string starts a network listing at the root,
        /// and anything else is treated as a folder. On any exception the control falls back to the
        /// drive list. FileChanged(empty, false) is raised afterwards in every case, because the
        /// old selection is gone.
        /// </summary>
        private void ShowFiles(string strPath, bool blnRefresh)
        {
            if (_DriveData.Count < 1) GetDriveData();

            try
            {
                if (strPath == Properties.Resources.MyComputer)
                {
                    ShowTopLevel(strPath);
                }
                else if (strPath == Properties.Resources.MyNetworkPlaces)
                {
                    ShowNetworkPlaces(null);
                }
                else
                {
                    ShowNormalFiles(strPath, blnRefresh);
                }
                // Recorded only after the view succeeded; a failure leaves My Computer as the
                // current folder.
                _strCurrentFolder = strPath;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
                _strCurrentFolder = Properties.Resources.MyComputer;
                ShowTopLevel(_strCurrentFolder);
            }

            On_FileChanged(String.Empty, false);
        }
        /// <summary>
        /// Fills the list from _DriveData. A drive's type code is its icon index in the drive image
        /// lists. Total and free size are read only for type 3, which strTypes names "Local Disk".
        /// Up and New Folder are disabled because this is the top level.
        /// </summary>
        private void ShowTopLevel(string strPath)
        {
            ulong lngTotBytes = 0;
            ulong lngTotFreeBytes = 0;

            if (((string)lvExplorer.Tag) != m_cstrTopNode)
            {
                SetListViewToMyComputer();
            }

            tbFolderUp.Tag = "";
            tbFolderUp.Enabled = false;

            lvExplorer.SmallImageList = imlDriveIconsSmall;
            lvExplorer.LargeImageList = imlDriveIconsLarge;
            lvExplorer.Items.Clear();

            lvExplorer.BeginUpdate();
            foreach (DriveData DriveData in _DriveData)
            {
                ListViewItem item = new ListViewItem(DriveData.strVolName, DriveData.intType);
                item.Tag = DriveData.strDrive;
                item.SubItems.Add(DriveData.strDriveType);
                if (DriveData.intType == 3)
                {
                    lngTotBytes = Functions.GetDriveSize(DriveData.strDrive, ref lngTotFreeBytes);
                    item.SubItems.Add(Functions.FormatSize(lngTotBytes, Functions.Sizes.GB));
                    item.SubItems.Add(Functions.FormatSize(lngTotFreeBytes, Functions.Sizes.GB));
                }
                lvExplorer.Items.Add(item);
            }
            tbNewFolder.Enabled = false;
            rePopulateComboBox(strPath);
            this.ChangingPathValue = true;
            cbPath.SelectItem(strPath);
            this.ChangingPathValue = false;
            lvExplorer.EndUpdate();
        }
        /// <summary>
        /// Shows one level of the network. A SHARE entry is pushed onto _NetworkTree and opened as
        /// a normal folder by its UNC name. Anything else, including null for the root, is
        /// enumerated with GetNetworkData and pushed, so the tree ends with the container now
        /// shown. Up is enabled except at the root, and its Tag is the My Network Places string,
        /// which FolderUp reads to pop the tree.
        /// </summary>
        private void ShowNetworkPlaces(object nr)
        {
            if (nr != null && ((NETRESOURCE)nr).dwDisplayType == RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SHARE)
            {
                _NetworkTree.Add(nr);
                ShowFiles(((NETRESOURCE)nr).lpRemoteName, true);
                return;
            }
            GetNetworkData(nr);
            _NetworkTree.Add(nr);
            if (((string)lvExplorer.Tag) != m_cstrNetworkPlaces)
            {
                SetListViewToNetworkPlaces();
            }
            this.tbFolderUp.Tag = Properties.Resources.MyNetworkPlaces;
            this.tbFolderUp.Enabled = (nr != null);

            this.lvExplorer.SmallImageList = this.imlDriveIconsSmall;
            this.lvExplorer.LargeImageList = this.imlDriveIconsLarge;
            this.lvExplorer.Items.Clear();

            lvExplorer.BeginUpdate();
            {
                foreach (NETRESOURCE r in this._NetworkData)
                {
                    switch (r.dwDisplayType)
                    {
                        case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_NETWORK:
                            ListViewItem networkItem = new ListViewItem(r.lpProvider, 17);
                            networkItem.SubItems.Add(r.lpComment);
                            networkItem.Tag = r;
                            lvExplorer.Items.Add(networkItem);
                            break;
                        case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SERVER:
                            // Server names arrive as "\\srv"; dropping the first two characters
                            // shows "srv".
                            ListViewItem serverItem = new ListViewItem(r.lpRemoteName.Substring(2, r.lpRemoteName.Length - 2), 15);
                            serverItem.SubItems.Add(r.lpComment);
                            serverItem.Tag = r;
                            lvExplorer.Items.Add(serverItem);
                            break;
                        case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_DOMAIN:
                            ListViewItem domainItem = new ListViewItem(r.lpRemoteName, 16);
                            domainItem.SubItems.Add(r.lpComment);
                            domainItem.Tag = r;
                            lvExplorer.Items.Add(domainItem);
                            break;
                        case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SHARE:
                            // A share name such as "\\srv\docs" splits into "", "", "srv", "docs",
                            // and element 3 is the share.
                            ListViewItem shareItem = new ListViewItem(r.lpRemoteName.Split(new char[] { '\\' })[3], 18);
                            shareItem.SubItems.Add(r.lpComment);
                            shareItem.Tag = r;
                            lvExplorer.Items.Add(shareItem);
                            break;
                        default:
                            ListViewItem otherItem = new ListViewItem(r.lpProvider, 1);
                            otherItem.SubItems.Add(r.lpComment);
                            otherItem.Tag = r;
                            lvExplorer.Items.Add(otherItem);
                            break;
                    }
                }

                // An empty path adds no drive breadcrumbs; the network crumbs come from
                // _NetworkTree.
                rePopulateComboBox(String.Empty);
                String currentSelection = Properties.Resources.MyNetworkPlaces;
                if (nr != null)
                {
                    currentSelection = ((NETRESOURCE)nr).lpRemoteName;
                }
                this.ChangingPathValue = true;
                cbPath.SelectItem(currentSelection);
                this.ChangingPathValue = false;

                lvExplorer.EndUpdate();
            }
        }
        /// <summary>
        /// Lists a real folder. The list's image lists are replaced with the system image lists
        /// because GetDirectoryData stores system icon indices. The Up button's Tag gets the parent
        /// folder, or a sentinel from pathHelper when there is no parent or reading it throws. If
        /// listing fails, the error is shown and Up leads to My Computer. The sort marker is
        /// redrawn last, after EndUpdate.
        /// </summary>
        private void ShowNormalFiles(string strPath, bool blnRefresh)
        {
            DirectoryInfo dInfo = null;
            ulong lngTotFreeBytes = 0;
            string strRoot = "";
            string strUpOne = "";
            string strUpOneTag = "";

            _strCurrentFolder = strPath;
            if (((string)lvExplorer.Tag) != m_cstrNormal)
            {
                SetListViewToNormal();
            }

            this.lvExplorer.SmallImageList = null;
            this.lvExplorer.LargeImageList = null;
            SysIcon.AssignSmallSystemImageList(lvExplorer);
            SysIcon.AssignLargeSystemImageList(lvExplorer);

            lvExplorer.BeginUpdate();
            lvExplorer.Items.Clear();
            if (strPath != "")
            {
                try
                {
                    GetDirectoryData(strPath, out dInfo);
                    DirectoryInfo d = new DirectoryInfo(strPath);
                    strRoot = d.Root.ToString();
                    try
                    {
                        if (d.Parent != null)
                        {
                            strUpOneTag = d.Parent.FullName;
                            strUpOne = d.Parent.Name;
                        }
                        else
                        {
                            pathHelper(strPath, out strUpOne, out strUpOneTag);
                        }
                    }
                    catch
                    {
                        pathHelper(strPath, out strUpOne, out strUpOneTag);
                    }

                    tbFolderUp.Tag = strUpOneTag;
                    tbFolderUp.Enabled = true;
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                    MessageBox.Show(this.TopLevelControl, ex.Message, Properties.Resources.NordeDor);
                    strUpOne = Properties.Resources.MyComputer;
                    strUpOneTag = strUpOne;
                    tbFolderUp.Tag = strUpOneTag;
                    tbFolderUp.Enabled = true;
                }
                rePopulateComboBox(strPath);
                this.ChangingPathValue = true;
                cbPath.SelectItem(strPath);
                this.ChangingPathValue = false;
                Functions.GetDriveSize(strRoot, ref lngTotFreeBytes);
                tbNewFolder.Enabled = true;

                lvExplorer.EndUpdate();
                SetSortIcon(_SortColumn);
            }
        }
        /// <summary>
        /// Chooses where Up goes when a folder has no readable parent. A UNC share root such as
        /// "\\srv\docs" splits into four parts, so Up leads to My Network Places. Other UNC paths
        /// lead to themselves, and local paths lead to My Computer.
        /// </summary>
        static private void pathHelper(string strPath, out string strUpOne, out string strTag)
        {
            if (strPath.StartsWith(@"\\"))
            {
                if (strPath.Split(new char[] { '\\' }).Length == 4)
                {
                    strUpOne = Properties.Resources.MyNetworkPlaces;
                    strTag = strUpOne;
                }
                else
                {
                    strUpOne = strPath;
                    strTag = strUpOne;
                }
            }
            else
            {
                strUpOne = Properties.Resources.MyComputer;
                strTag = strUpOne;
            }
        }
        /// <summary>
        /// Rebuilds the path combo from scratch, in this order: Desktop and My Documents; My
        /// Computer; each drive, with the folders of strPath under its own drive; My Network
        /// Places; the network crumbs; then UNC sub-folders. The fourth argument is the indent
        /// level. The last argument is the NETRESOURCE that cbPath_SelectedIndexChanged uses to
        /// tell network crumbs from plain paths. Errors are logged and leave a partial list.
        /// </summary>
        private void rePopulateComboBox(string strPath)
        {
            try
            {
                cbPath.BeginUpdate();
                cbPath.Items.Clear();
                NordeDorComboItem comboItem;
                // The two special folders are guarded separately, so a failure there still leaves
                // the rest of the list.
                try
                {
                    comboItem = new NordeDorComboItem(Properties.Resources.Desktop, imlTBButtons.Images[5], Environment.GetFolderPath(Environment.SpecialFolder.Desktop), 0, null);
                    cbPath.Items.Add(comboItem);

                    comboItem = new NordeDorComboItem(Properties.Resources.MyDocuments, imlTBButtons.Images[4], Environment.GetFolderPath(Environment.SpecialFolder.Personal), 1, null);
                    cbPath.Items.Add(comboItem);
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }

                comboItem = new NordeDorComboItem(Properties.Resources.MyComputer, imlTBButtons.Images[3], Properties.Resources.MyComputer, 1, null);
                cbPath.Items.Add(comboItem);

                foreach (DriveData DriveData in _DriveData)
                {
                    comboItem = new NordeDorComboItem(DriveData.strVolName, imlDriveIconsSmall.Images[DriveData.intType], DriveData.strDrive, 2, null);
                    cbPath.Items.Add(comboItem);

                    // Breadcrumbs appear under a drive when its root occurs in strPath.
                    // "C:\Data\Reports" splits into "C:", "Data", "Reports". The drive word is
                    // skipped, which gives "Data" at C:\Data with indent 3 and image 7, then
                    // "Reports" at C:\Data\Reports with indent 4 and image 6.
                    int i = strPath.IndexOf(DriveData.strDrive);
                    if (i != -1)
                    {
                        string[] words = strPath.Split(new char[] { '\\' });
                        string stamp;
                        int intImg;
                        int idx = 3;
                        stamp = DriveData.strDrive.Substring(0, 2);
                        Boolean openF = true;
                        for (int j = 0; j < words.Length; j++)
                        {
                            if (words[j] != string.Empty && words[j] != DriveData.strDrive.Substring(0, 2))
                            {
                                if (openF)
                                {
                                    intImg = 7;
                                    openF = false;
                                }
                                else
                                {
                                    intImg = 6;
                                }
                                stamp = stamp + "\\" + words[j];
                                comboItem = new NordeDorComboItem(words[j], imlTBButtons.Images[intImg], stamp, idx, null);
                                cbPath.Items.Add(comboItem);
                                idx++;
                            }
                        }
                    }
                }
                comboItem = new NordeDorComboItem(Properties.Resources.MyNetworkPlaces, imlTBButtons.Images[8], Properties.Resources.MyNetworkPlaces, 1, null);
                cbPath.Items.Add(comboItem);
                {
                    // Index 0 of _NetworkTree is the root, already represented by the My Network
                    // Places item, so crumbs start at 1 with indent np + 1. The labels follow
                    // ShowNetworkPlaces, and the icons come from the small drive image list.
                    for (int np = 1; np < this._NetworkTree.Count; np++)
                    {
                        if (_NetworkTree[np] != null)
                        {
                            NETRESOURCE r = (NETRESOURCE)(_NetworkTree[np]);
                            switch (r.dwDisplayType)
                            {
                                case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_NETWORK:
                                    comboItem = new NordeDorComboItem(r.lpProvider, imlDriveIconsSmall.Images[17], r.lpRemoteName, np + 1, r);
                                    cbPath.Items.Add(comboItem);
                                    break;
                                case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SERVER:
                                    comboItem = new NordeDorComboItem(r.lpRemoteName.Substring(2, r.lpRemoteName.Length - 2), imlDriveIconsSmall.Images[15], r.lpRemoteName, np + 1, r);
                                    cbPath.Items.Add(comboItem);
                                    break;
                                case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_DOMAIN:
                                    comboItem = new NordeDorComboItem(r.lpRemoteName, imlDriveIconsSmall.Images[16], r.lpRemoteName, np + 1, r);
                                    cbPath.Items.Add(comboItem);
                                    break;
                                case RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SHARE:
                                    comboItem = new NordeDorComboItem(r.lpRemoteName.Split(new char[] { '\\' })[3], imlDriveIconsSmall.Images[18], r.lpRemoteName, np + 1, r);
                                    cbPath.Items.Add(comboItem);
                                    break;
                                default:
                                    comboItem = new NordeDorComboItem(r.lpProvider, imlDriveIconsSmall.Images[1], r.lpRemoteName, np + 1, r);
                                    cbPath.Items.Add(comboItem);
                                    break;
                            }
                        }
                    }
                    // Remote mapped drive to sub folder return correct value
                    {
                        // "\\srv\docs\a\b" splits into six parts, so it qualifies. The stamp
                        // starts at "\\srv\docs" and adds "\\srv\docs\a" and then
                        // "\\srv\docs\a\b", with indents continuing after the network crumbs.
                        if (strPath.Split(new char[] { '\\' }).Length > 4)
                        {
                            string[] words = strPath.Split(new char[] { '\\' });
                            string stamp;
                            int intImg;
                            int idx;
                            idx = this._NetworkTree.Count + 1;
                            Boolean openF = true;
                            stamp = @"\\" + words[2] + @"\" + words[3];
                            for (int j = 4; j < words.Length; j++)
                            {
                                if (words[j] != string.Empty)
                                {
                                    if (openF)
                                    {
                                        intImg = 7;
                                    }
                                    else
                                    {
                                        intImg = 6;
                                        openF = false;
                                    }
                                    stamp = stamp + @"\" + words[j];
                                    comboItem = new NordeDorComboItem(words[j], imlTBButtons.Images[intImg], stamp, idx, null);
                                    cbPath.Items.Add(comboItem);
                                    idx++;
                                }
                            }
                        }
                    }

                    cbPath.EndUpdate();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        #region Button_Press_Calls
        private void NewFolder()
        {
            CreateFolder(_strCurrentFolder);
        }
        /// <summary>
        /// CreateFolder calls this so that the new folder appears in the list.
        /// </summary>
        private void RefreshMe()
        {
            ShowFiles(_strCurrentFolder, true);
        }
        /// <summary>
        /// Goes up one level to the target stored in tbFolderUp.Tag. An empty Tag, as on the drive
        /// list, does nothing.
        /// </summary>
        private void FolderUp()
        {
            try
            {
                if (tbFolderUp.Tag == null || tbFolderUp.Tag.ToString() == "") return;
                string tmpFolder = tbFolderUp.Tag.ToString();
                // Inside the network, the last tree entry is the container shown and the one
                // before it is the parent. With three or more entries, the parent is taken and
                // both top entries are removed, since ShowNetworkPlaces pushes the parent again.
                // For example, null, N, S becomes null, and showing N gives null, N. With two or
                // fewer entries, the tree is emptied and the root is shown.
                if (tmpFolder == Properties.Resources.MyNetworkPlaces)
                {
                    object iXNET = null;
                    if (_NetworkTree.Count <= 2)
                    {
                        _NetworkTree = new ArrayList();
                    }
                    else
                    {
                        iXNET = _NetworkTree[_NetworkTree.Count - 2];
                        _NetworkTree.RemoveAt(_NetworkTree.Count - 1);
                        _NetworkTree.RemoveAt(_NetworkTree.Count - 1);
                    }
                    ShowNetworkPlaces(iXNET);
                }
                else if (tmpFolder.StartsWith(@"\"))
                {
                    // A four-part UNC tag is a share root. The last recorded entry is removed and
                    // shown again, which pushes it back onto the tree. With two or fewer entries,
                    // the tree is emptied and the root is shown.
                    if (tmpFolder.Split(new char[] { '\\' }).Length == 4)
                    {
                        object iXNET = null;
                        if (_NetworkTree.Count <= 2)
                        {
                            _NetworkTree = new ArrayList();
                        }
                        else
                        {
                            iXNET = _NetworkTree[_NetworkTree.Count - 1];
                            _NetworkTree.RemoveAt(_NetworkTree.Count - 1);
                        }
                        ShowNetworkPlaces(iXNET);
                    }
                    else
                    {
                        ShowFiles(tmpFolder, true);
                    }
                }
                else
                {
                    ShowFiles(tmpFolder, true);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        #endregion

        #region Control_Click_Calls
        /// <summary>
        /// Shared handler for the three view menu items. It checks only the clicked item, then
        /// picks the view by comparing the item's text with the localized Icons, List and Details
        /// strings, ignoring case.
        /// </summary>
        private void ChangeView(object sender, EventArgs e)
        {
            MenuItem menuClicked = (MenuItem)sender;
            mnuDetails.Checked = sender.Equals(mnuDetails);
            mnuList.Checked = sender.Equals(mnuList);
            mnuIcons.Checked = sender.Equals(mnuIcons);
            if (menuClicked.Text.Equals(NordeDor.ElviLio.Properties.Resources.Icons, StringComparison.OrdinalIgnoreCase))
            {
                lvExplorer.View = View.LargeIcon;
            }
            else if (menuClicked.Text.Equals(Properties.Resources.List, StringComparison.OrdinalIgnoreCase))
            {
                lvExplorer.View = View.List;
            }
            else if (menuClicked.Text.Equals(Properties.Resources.Details, StringComparison.OrdinalIgnoreCase))
            {
                lvExplorer.View = View.Details;
            }
        }
        /// <summary>
        /// Tags hold file paths, drive roots or NETRESOURCE values. Only a Tag naming an existing
        /// file counts as a file; anything else in a single selection is reported as a folder with
        /// an empty name.
        /// </summary>
        private void lvExplorer_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (lvExplorer.SelectedItems.Count != 1)
            {
                On_FileChanged(String.Empty, false);
                return;
            }
            String path = lvExplorer.SelectedItems[0].Tag.ToString();

            System.IO.FileInfo fi = new System.IO.FileInfo(path);
            if (fi.Exists)
            {
                On_FileChanged(lvExplorer.SelectedItems[0].Text, false);
            }
            else
            {
                On_FileChanged(String.Empty, true);
            }
        }
        /// <summary>
        /// Opens the single selected item. Network entries navigate by their NETRESOURCE, and a
        /// shortcut is resolved to its target first. Folders and drives that exist are opened. A
        /// three-character path such as "A:\" that does not exist is reported as a device that is
        /// not ready. An existing file raises FileDoubleClicked.
        /// </summary>
        private void LVItemActivate()
        {
            try
            {
                if (lvExplorer.SelectedItems.Count != 1) return;
                if (((string)lvExplorer.Tag) == m_cstrNetworkPlaces)
                {
                    ShowNetworkPlaces(lvExplorer.SelectedItems[0].Tag);

                    return;
                }
                String sNext;
                String path = lvExplorer.SelectedItems[0].Tag.ToString();
                if (path.EndsWith(".lnk"))
                {
                    FileInfo f = new FileInfo(path);
                    path = ShortcutFollower.ResolveShortcut(f.FullName);
                }

                if (path == Properties.Resources.MyComputer)
                {
                    this.ShowFiles(path, true);
                    return;
                }
                System.IO.DirectoryInfo di = new System.IO.DirectoryInfo(path);
                if (di.Exists)
                {
                    path = di.FullName;
                    sNext = path;
                    this.ShowFiles(sNext, true);
                }
                else
                {
                    if (path.Length == 3)
                    {
                        MessageBox.Show(this.TopLevelControl, (Properties.Resources.DeviceNotReady), Properties.Resources.NordeDor);
                        return;
                    }

                    // Could be a file
                    System.IO.FileInfo fi = new System.IO.FileInfo(path);
                    if (fi.Exists)
                    {
                        try
                        {
                            On_FileDoubleClicked();
                        }
                        catch (Exception ex)
                        {
                            NordeDor.Common.Log.WriteException(ex);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        #endregion

        #region Form_Events
        /// <summary>
        /// The first listing happens here rather than in the constructor, and is skipped at design
        /// time. A Filter set before Load is applied now; a FilePath set before Load has already
        /// been discarded.
        /// </summary>
        private void ctlFileManager_Load(object sender, System.EventArgs e)
        {
            if (!DesignMode)
            {
                _bLoading = false;
                SetFilter(_Filter);
            }
        }
        /// <summary>
        /// Sorting happens only in folder mode. Clicking a new column starts at order 0; clicking
        /// the same column again flips between 0 and 1. The folder is then relisted, because
        /// sorting is done in GetDirectoryData.
        /// </summary>
        private void lvMain_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            ListView xList = this.lvExplorer;
            //Ignore Drives, Network Places and Domains
            //Only Sort when clicking on folders, files, subfolders, servers and shares
            if (((string)xList.Tag) != m_cstrNormal) return;
            this.Cursor = Cursors.WaitCursor;
            if (_SortColumn != e.Column)
            {
                _SortOrder = 0;
            }
            else
            {
                if (_SortOrder == 0) _SortOrder = 1;
                else _SortOrder = 0;
            }
            _SortColumn = e.Column;

            this.ShowFiles(_strCurrentFolder, false);
            SetSortIcon(_SortColumn);
            this.Cursor = Cursors.Default;
        }
        private void lvMain_ItemActivate(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            LVItemActivate();
            this.Cursor = Cursors.Default;
        }
        /// <summary>
        /// Toolbar positions 0 and 1 are Up and New Folder. The view button at position 2 works
        /// through its drop-down menu, so clicking it changes nothing here.
        /// </summary>
        private void toolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            Int32 iPanel = toolBar1.Buttons.IndexOf(e.Button);
            switch (iPanel)
            {
                case 0:
                    FolderUp(); //Up One Level 
                    break;
                case 1:
                    NewFolder(); //Create New Folder
                    break;
            }
            this.Cursor = Cursors.Default;
        }
        /// <summary>
        /// Navigates from the path combo unless the change was made in code. A plain path item goes
        /// through FilePath with the network trail kept. A network crumb removes itself and
        /// everything after it from _NetworkTree, and ShowNetworkPlaces then pushes it back as the
        /// last entry.
        /// </summary>
        private void cbPath_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            if (!ChangingPathValue)
            {
                if (((NordeDorComboItem)cbPath.SelectedItem).oNetResource == null)
                {
                    this._DontResetNetworkTree = true;
                    FilePath = ((NordeDorComboItem)cbPath.SelectedItem).FullPath;
                    this._DontResetNetworkTree = false;
                }
                else
                {
                    int ixNetStart = _NetworkTree.IndexOf(((NordeDorComboItem)cbPath.SelectedItem).oNetResource);
                    for (int i = _NetworkTree.Count - 1; i >= ixNetStart; i--)
                    {
                        _NetworkTree.RemoveAt(i);
                    }
                    ShowNetworkPlaces(((NordeDorComboItem)cbPath.SelectedItem).oNetResource);
                }
            }
            this.Cursor = Cursors.Default;
        }
        #endregion

        #endregion

        #region Public_Methods
        /// <summary>
        /// Lets the host open the current selection the same way as activating it in the list.
        /// </summary>
        public void OpenSelectedItem()
        {
            LVItemActivate();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Getting returns the shared current folder, which may be a path or a sentinel string.
        /// Setting from outside clears the network breadcrumb trail, then navigates.
        /// </summary>
        [Category("Data"),
           Description("Name of the currently selected folder")]
        public string FilePath
        {
            get
            {
                return _strCurrentFolder;
            }
            set
            {
                if (this._DontResetNetworkTree == false)
                    _NetworkTree.Clear();
                SetCurrentFolder(value);
            }
        }
        /// <summary>
        /// Setting relists the current folder once loaded; before Load the value is only stored.
        /// </summary>
        [Category("Data"),
        Description("The current file filter")]
        public FilterTypes Filter
        {
            get { return _Filter; }
            set { SetFilter(value); }
        }
        /// <summary>
        /// Passes straight through to lvExplorer; the current rows are not rebuilt.
        /// </summary>
        [Category("Data"),
        Description("The View to be used by the ListView")]
        public View View
        {
            get
            {
                return lvExplorer.View;
            }
            set
            {
                lvExplorer.View = value;
            }
        }
        #endregion
    }
}

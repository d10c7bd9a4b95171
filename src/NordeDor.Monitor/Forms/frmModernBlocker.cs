/*
 * Builds a borderless, topmost tile launcher that shows Start Menu applications, filtered by a
 * block rule, next to a fixed Desktop shortcut tile. The constructor starts a background STA
 * thread that reads the Start Menu, waits for the window handle, then hands the list to the UI
 * thread through SetApps. Every Layout, SizeChanged, data arrival or rule change calls
 * loadApplications, which disposes the old tile images and rebuilds the whole tile tree. Tiles are
 * appended to whatever container the itemContainer field points at, so the column builders move
 * that field before adding tiles and restore it afterwards.
 */
using DevComponents.DotNetBar;
using NordeDor.Common;
using NordeDor.Interop;
using NordeDor.Monitor.Properties;
using NordeDor.ModernUITools;
using NordeDor.Monitor.Interfaces;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DevComponents.DotNetBar.Metro;

namespace NordeDor.Monitor.Forms
{
    public class frmModernBlocker : MoveableForm
    {
        public static string TITLETEXT = "Application List";
        /// <summary>
        /// Tile sizes in pixels: AppTileSize also drives column widths and the column threshold,
        /// and ShortCutTileSize is the double-width Desktop tile.
        /// </summary>
        private Size AppTileSize = new Size(120, 120);
        private Size ShortCutTileSize = new Size(240, 120);
        /// <summary>
        /// Null until the loader thread completes, and loadApplications skips app tiles while it is
        /// null.
        /// </summary>
        private List<ApplicationInfo> _installedApplications;
        /// <summary>
        /// InternalName values from the last SetAllowedApplications call, read together with
        /// _appBlockRule by the filter in addInstalledApplications.
        /// </summary>
        private List<string> _appExceptionList = new List<string>();
        private int _appBlockRule;
        /// <summary>
        /// The container that addWin8Icon and addSnappedShortcuts append to: addNewColumn replaces
        /// it, and addFirstColumnInternal swaps it for a while.
        /// </summary>
        private ItemContainer itemContainer;
        /// <summary>
        /// How many app tiles fit vertically in the tile panel. It is computed once in the
        /// constructor and used as the width multiplier for every column.
        /// </summary>
        private int columnThreshold;
        public SetAppsDelegate SetApps;
        public delegate void SetAppsDelegate(List<ApplicationInfo> apps);
        /// <summary>
        /// Layout counts that each loadApplications call recomputes from the panel height, so these
        /// starting values are overwritten before use.
        /// </summary>
        private int columnsPerBlock = 16;
        private int firstColumnMiniBlock = 6;
        private int tileSpacing = 5;
        /// <summary>
        /// Set by the Load event, so the loader thread can stop waiting even before IsHandleCreated
        /// reports true.
        /// </summary>
        private bool loadcalled = false;
        private IContainer components;
        private Panel panel1;
        private MetroTilePanel metroTilePanel1;
        private ItemContainer itemContainer1;
        private Label label1;
        private StyleManager styleManager1;

        public frmModernBlocker()
        {
            // Set on the shared StyleManager before the designer controls are created.
            StyleManager.MetroColorGeneratorParameters = new DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(ColorScheme.GetColor("0E6D38"), ColorScheme.GetColor("0E6D38"));
            this.InitializeComponent();
            SetApps = apploader_Completed;
            // Starts far off-screen, and no code in this class moves it back into view.
            this.Location = new Point(-9999, -9999);
            panel1.Height = this.Height - panel1.Location.Y;
            panel1.Width = this.Width;
            // Uses the designer panel height, e.g. 500 / (120 + 5) = 4.
            columnThreshold = GetColumnThreshold();
            this.Layout += new LayoutEventHandler(frmModernBlocker_Layout);
            this.SizeChanged += new EventHandler(frmModernBlocker_SizeChanged);
            this.Load += new EventHandler(frmModernBlocker_Load);
            // TrySetApartmentState is called before Start because a thread's apartment state can
            // only be set before it runs.
            var threadApp = new Thread(apploader_DoWork);
            threadApp.TrySetApartmentState(ApartmentState.STA);
            threadApp.Start();
            
        }

        void frmModernBlocker_Load(object sender, EventArgs e)
        {
            loadcalled = true;
        }
        
        void frmModernBlocker_SizeChanged(object sender, EventArgs e)
        {
            loadApplications();
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams neededParams = base.CreateParams;
                // Adds an extended window style bit to the base form's styles each time the handle
                // is created.
                neededParams.ExStyle |= 0x80;
                return neededParams;
            }
        }

        /// <summary>
        /// Runs on the UI thread through Invoke from apploader_DoWork, stores the list and rebuilds
        /// the tiles.
        /// </summary>
        private void apploader_Completed(List<ApplicationInfo> apps)
        {
            _installedApplications = apps;
            Log.WriteFormatted("Blocker", "Apps loaded: " + _installedApplications.Count);
            loadApplications();
            this.SuspendLayout();
            this.ResumeLayout();
            this.Refresh();
        }

        private void apploader_DoWork()
        {
            try
            {
                Log.WriteFormatted("Blocker", "Loading apps...");
                var startMenu = ApplicationInfo.GetStartMenuInfo();
                var appInfoService = new AppInfoService();
                // Deferred query: AppInfoFromFileInfo runs during ToList below, still on this
                // worker thread, and entries that come back null are dropped.
                var apps = from item in startMenu
                           select appInfoService.AppInfoFromFileInfo(item) into app
                           where app != null
                           select app;
                // Invoke needs a window handle, so the thread polls every 100 ms until the handle
                // exists or Load has fired.
                while (!(IsHandleCreated || loadcalled))
                {
                    Log.WriteFormatted("Modern Blocker", "Handle not yet created, sleeping");
                    Thread.Sleep(100);
                }
                // Blocks until apploader_Completed has finished on the UI thread.
                this.Invoke(SetApps, apps.ToList());
            }
            catch (Exception ex)
            {
                // Any failure, including one in Invoke, is only logged; the list then stays null
                // and only the Desktop tile is built.
                Log.WriteException(ex);
            }
        }
        
        private void frmModernBlocker_Layout(object sender, LayoutEventArgs e)
        {
            Log.WriteFormatted("frmModernBlocker","frmModernBlocker_Layout Called");
            loadApplications();
        }
        private int GetColumnThreshold()
        {
            try
            {
                // Integer division: a 500 px panel gives 500 / 125 = 4, and an exception falls
                // back to 1.
                return this.metroTilePanel1.Size.Height/(AppTileSize.Height + tileSpacing);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return 1;
            }
        }
       
        /// <summary>
        /// Recomputes the layout counts from the panel height, then rebuilds the tile tree from
        /// nothing.
        /// </summary>
        private void loadApplications(){
            var tileScreenArea = this.metroTilePanel1.Size.Height;
            var topOffset = 10;
            var tileWidth = 125;
            // Example with a 500 px panel and a window under 900 px: tilesPerScreen = 490 / 125 =
            // 3, firstColumnMiniBlock = (3 - 1) * 2 = 4, and columnsPerBlock = min(3 * 4, 20) =
            // 12. Windows 900 px or taller use a fixed 8 and 20.
            var tilesPerScreen = (tileScreenArea - topOffset) / tileWidth;
            firstColumnMiniBlock = this.Height >= 900 ? 8 : ((tileScreenArea - topOffset) / tileWidth - 1) * 2;
            columnsPerBlock = this.Height >= 900 ? 20 : (tilesPerScreen * 4 < 20) ? tilesPerScreen*4 : 20;
            // A panel under 135 px gives zero here, which would make the modulo in
            // addInstalledApplications divide by zero.
            if (columnsPerBlock == 0)
            {
                columnsPerBlock = 1;
            }
            try
            {
                // Only windows wider than 400 px show installed apps, and narrower ones get just
                // the Desktop tile.
                if (this.Width > 400 )
                {
                    // Images are disposed before Clear, because once cleared the tiles can no
                    // longer be reached from here.
                    disposeTileImages(this.metroTilePanel1.Items);
                    this.metroTilePanel1.Items.Clear();
                    addNewColumn(true);
                    addSnappedShortcuts();
                    if (_installedApplications != null)
                    {
                        addInstalledApplications();
                    }
                }
                else if (this.metroTilePanel1.Items.Count > 0) 
                {
                    disposeTileImages(this.metroTilePanel1.Items);
                    this.metroTilePanel1.Items.Clear();
                    addNewColumn();
                    addSnappedShortcuts();
                }
                else
                {
                    // First narrow build, with no earlier tiles to discard.
                    addNewColumn();
                    addSnappedShortcuts();
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        private void disposeTileImages(System.Collections.IEnumerable items)
        {
            // Recurses into SubItems because app tiles sit inside nested mini columns, not
            // directly in the panel.
            foreach (BaseItem item in items)
            {
                var tile = item as MetroTileItem;
                if (tile != null && tile.Image != null)
                {
                    tile.Image.Dispose();
                }
                disposeTileImages(item.SubItems);
            }
        }

        private void addInstalledApplications()
        {
            // With _appBlockRule 2, only apps named in the exception list pass. With any other
            // rule the listed apps are hidden and the rest pass, so an empty list with rule 0
            // shows every app.
            var allowedApps = from app in _installedApplications
                           where ((_appBlockRule == 2) == _appExceptionList.Contains(app.InternalName))
                           select app;
            // The first firstColumnMiniBlock apps go into the two mini columns below the Desktop
            // tile.
            addFirstColumnInternal(allowedApps);
            var iterator = firstColumnMiniBlock+1; //plus one for shortcut tile
            var maxIteratorInColumn = columnsPerBlock - 1;
            // With firstColumnMiniBlock 4 and columnsPerBlock 12, iterator starts at 5 and a new
            // column opens at 11, then at 23, 35 and so on. So the first column takes six more
            // tiles and each later column takes twelve.
            foreach (var item in allowedApps.Skip(firstColumnMiniBlock))
            {
                if (iterator == maxIteratorInColumn || (iterator >= columnsPerBlock && (iterator - maxIteratorInColumn) % columnsPerBlock == 0))
                {
                    addNewColumn();
                }
                OutputLink(item);
                iterator++;
            }
            this.Refresh();
        }

        private void addNewColumn(bool first = false){
            itemContainer = new DevComponents.DotNetBar.ItemContainer();
            itemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            itemContainer.Orientation = DevComponents.DotNetBar.eOrientation.Vertical;
            itemContainer.MultiLine = true;
            itemContainer.ItemSpacing = 5;
            // The width is columnThreshold tiles plus spacing, e.g. 4 * (5 + 120) = 500, and the
            // height fills the panel.
            itemContainer.Size = new System.Drawing.Size(columnThreshold * (tileSpacing + AppTileSize.Width), metroTilePanel1.Size.Height);
            if (this.Height > 900)
            {
                // On tall windows the column is capped at 500 by 700 px.
                itemContainer.FixedSize = new Size(Math.Min(itemContainer.Size.Width,500), Math.Min(this.metroTilePanel1.Size.Height, 700));
            }
            if (first)
            {
                // Only the first column gets the extra left margin.
                itemContainer.Margin.Left = 98;
            }
            this.metroTilePanel1.Items.Add(this.itemContainer);
        }

        private void addFirstColumnInternal(IEnumerable<ApplicationInfo> items)
        {
            // OutputLink always adds to the itemContainer field, so the field is pointed at each
            // mini column in turn and reset to parent at the end. Because of that reset,
            // addInstalledApplications keeps adding its next tiles to parent.
            ItemContainer parent = itemContainer;
            var column1 = smallColumn();
            column1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal;
            var column2 = smallColumn();
            var column3 = smallColumn();
            parent.SubItems.Add(column1);
            // column1 lays column2 and column3 side by side and comes after the Desktop tile
            // already in parent.
            column1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] { column2, column3 });
            var iterator = 0;
            foreach (var item in items.Take(firstColumnMiniBlock))
            {
                // Even indexes go to column2 and odd ones to column3, so with 4 items each mini
                // column gets two.
                if ((iterator % 2) == 0)
                {
                    itemContainer = column2;
                }
                else
                {
                    itemContainer = column3;
                }
                OutputLink(item);
                iterator++;
            }
            itemContainer = parent;
        }       

        private ItemContainer smallColumn()
        {
            ItemContainer column = new DevComponents.DotNetBar.ItemContainer();
            column.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            column.Orientation = DevComponents.DotNetBar.eOrientation.Vertical;
            column.MultiLine = true;
            column.ItemSpacing = 5;
            // Shorter than a full column by the Desktop tile height, since the mini columns share
            // the first column with that tile.
            column.Size = new Size(columnThreshold * (tileSpacing + AppTileSize.Width), this.metroTilePanel1.Size.Height - ShortCutTileSize.Height); 
            return column;
        }

        private void addSnappedShortcuts() {
            MetroTileItem wrmp = new MetroTileItem();
            // Tag holds the command that tile_click passes to Process.Start.
            wrmp.Tag = "explorer";
            wrmp.Image = Resources.WinDesktop;
            wrmp.TileSize = ShortCutTileSize;
            wrmp.SymbolColor = Color.Empty;
            wrmp.Text = "Desktop";
            wrmp.TitleTextAlignment = ContentAlignment.TopLeft;
            wrmp.TitleText = "Desktop";
            wrmp.TileStyle.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            wrmp.Click += new EventHandler(tile_click);
            
            this.itemContainer.SubItems.Add(wrmp);
        }

        private void addWin8Icon(string name, Image icon, string filePath)
        {
            MetroTileItem tmp = new MetroTileItem();
            // The application path, which tile_click launches.
            tmp.Tag = filePath;
            tmp.ImageTextAlignment = ContentAlignment.MiddleCenter;
			tmp.TitleTextAlignment = ContentAlignment.BottomLeft;
			tmp.ThemeAware = false;
			tmp.TileStyle.BackColor = Color.FromArgb(58,47,176);
			tmp.TileStyle.BackColor2 = Color.FromArgb(68, 52, 192);
			tmp.ImageIndent = new Point(0, -6);
			tmp.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Near;
            tmp.Image = icon;
            tmp.Text = name;
            tmp.Click += new EventHandler(tile_click);

            this.itemContainer.SubItems.Add(tmp);
            tmp.TileSize = new Size(120, 120);
        }

        /// <summary>
        /// Handles clicks on both app tiles and the Desktop tile, and a failed launch is only
        /// logged.
        /// </summary>
        private void tile_click(object sender, EventArgs e)
        {
            try
            {
                // The launch runs inside a Wow64RedirectionBlocker scope, which is disposed once
                // Process.Start returns.
                using (new Wow64RedirectionBlocker())
                {
                    var metroTile = (MetroTileItem)sender;
                    var filePath = metroTile.Tag.ToString();
                    Log.WriteFormatted("Blocker", "Launching app from click..." + filePath);
                    Process.Start(filePath);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        private void OutputLink(ApplicationInfo item)
        {
            // The temporary bitmap is disposed here. The 45 x 45 copy from ResizeImage stays with
            // the tile until disposeTileImages frees it.
            using (var iconBitmap = item.AppIcon.ToBitmap())
            {
                addWin8Icon(item.Name, ResizeImage(new Size(Convert.ToInt32(45), Convert.ToInt32(45)), iconBitmap), item.AppPath);
            }
        }

        private Image ResizeImage(Size newSize, Image image)
        {
            // The caller owns the returned bitmap, and the source image is left untouched.
            Bitmap newImage = new Bitmap(newSize.Width, newSize.Height);
            using (Graphics gr = Graphics.FromImage(newImage))
            {
                gr.SmoothingMode = SmoothingMode.HighQuality;
                gr.InterpolationMode = InterpolationMode.HighQualityBicubic;
                gr.PixelOffsetMode = PixelOffsetMode.HighQuality;
                gr.DrawImage(image, new Rectangle(0, 0, newSize.Width, newSize.Height));
            }
            return newImage;
        }

        public void ClearApplications()
        {
            // Rule 0 with an empty list makes the filter pass every app on the next rebuild, and
            // this method does not start that rebuild itself.
            _appBlockRule = 0;
            _appExceptionList.Clear();
            this.metroTilePanel1.Items.Clear();
            this.itemContainer.SubItems.Clear();
        }

        public void SetAllowedApplications(ProgramList appExceptionList, int appBlockRule)
        {
            Log.WriteFormatted("Blocker", "Start Allowed Applications");
            _appBlockRule = appBlockRule;
            _appExceptionList.Clear();
            // Only InternalName is kept, because that is what addInstalledApplications compares
            // against.
            foreach (ProgramListing exceptionApp in appExceptionList.programs)
            {
                _appExceptionList.Add(exceptionApp.InternalName);
            }
            // Rebuilds at once so the new rule shows straight away.
            loadApplications();
            Log.WriteFormatted("Blocker", "Set applications");
        }
        #region designer code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.metroTilePanel1 = new DevComponents.DotNetBar.Metro.MetroTilePanel();
            this.itemContainer1 = new DevComponents.DotNetBar.ItemContainer();
            this.label1 = new System.Windows.Forms.Label();
            this.styleManager1 = new DevComponents.DotNetBar.StyleManager();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.metroTilePanel1);
            this.panel1.Location = new System.Drawing.Point(0, 180);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(978, 664);
            this.panel1.TabIndex = 0;
            // 
            // metroTilePanel1
            // 
            this.metroTilePanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.metroTilePanel1.ContainerControlProcessDialogKey = true;
            this.metroTilePanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.metroTilePanel1.Location = new System.Drawing.Point(0, 0);
            this.metroTilePanel1.Name = "metroTilePanel1";
            this.metroTilePanel1.Size = new System.Drawing.Size(978, 500);
            this.metroTilePanel1.TabIndex = 0;
            this.metroTilePanel1.Text = "metroTilePanel1";
            this.metroTilePanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.metroTilePanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Horizontal;
            this.metroTilePanel1.Padding = new System.Windows.Forms.Padding(98, 0, 0, 0);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Segoe UI Semilight", 40F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(98, 50);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(148, 72);
            this.label1.TabIndex = 1;
            this.label1.Text = "Apps";
            // 
            // styleManager1
            // 
            this.styleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro;
            this.styleManager1.MetroColorParameters = new DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.FromArgb(((int)(((byte)(25)))), ((int)(((byte)(0)))), ((int)(((byte)(85))))), System.Drawing.Color.FromArgb(((int)(((byte)(43)))), ((int)(((byte)(87)))), ((int)(((byte)(154))))));
            // 
            // frmModernBlocker
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label1);
            this.BackColor = System.Drawing.Color.FromArgb(25,0,85);
            this.ClientSize = new System.Drawing.Size(1088, 605);
            this.Controls.Add(this.panel1);
            this.ShowIcon = true;
            this.ShowInTaskbar = false;
            this.TopMost = true;
            this.ControlBox = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Text = TITLETEXT;
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        #endregion
    }
}

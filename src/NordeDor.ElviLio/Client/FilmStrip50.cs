/*
 * Shows an ordered list of page thumbnails as a scrolling strip, drawn into an off-screen bitmap
 * that is painted as the control's background. Callers add, insert, replace or remove cells
 * through the addImage overloads and removeImage, which marshal to the UI thread, and move the
 * current cell with MoveNext, AddWithoutMoving or SetCurrentPanel. These share ImageList,
 * visStartIndex and the scroll bars; ReDraw lays out cells from visStartIndex until the working
 * area is full and records each cell's DrawingRect, which the click handlers later hit-test.
 * Context-menu commands are passed on as events carrying the cell under the last right-click.
 * While ignoreLayoutChanges is true, layout and drawing only set hasChanged, and clearing it
 * replays that work once.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.IO;
using NordeDor.ElviLio.Properties;
using NordeDor.Common;

namespace NordeDor.ElviLio.Client
{
    public partial class FilmStrip50 : UserControl
    {
        #region RaiseEventsandDelegates

        /// <summary>
        /// Each event built here carries the affected FilmCell inside a FilmStripViewerEventArgs2.
        /// </summary>
        public delegate void FilmStripViewerEventHandler(object sender, FilmStripViewerEventArgs2 e);

        /// <summary>
        /// SetScrollDirection lays out a bar only for HORIZONTAL_ONLY and VERTICAL_ONLY and hides
        /// both for NONE; setImgAndWorkingHeightAndWidth uses the horizontal sizing for every value
        /// except VERTICAL_ONLY, and NeedToScroll treats BOTH like VERTICAL_ONLY.
        /// </summary>
        public enum ScrollDirection : int
        {
            HORIZONTAL_ONLY = 0,
            VERTICAL_ONLY = 1,
            BOTH = 2,
            NONE = 3,
            /// <summary>The prepared-notes strip, which follows the current panel.</summary>
            sdTrackCurrent = VERTICAL_ONLY,
        }

        /// <summary>
        /// Raised by OnDoubleClick, and only on a prepared-notes strip.
        /// </summary>
        public event FilmStripViewerEventHandler raise_dClick;
        /// <summary>
        /// Raised by a non-right click that lands on a drawn cell.
        /// </summary>
        public event FilmStripViewerEventHandler raise_sClick;
        /// <summary>
        /// Raised by the append-prepared-panel menu item after the clicked cell has been made
        /// current and selected.
        /// </summary>
        public event FilmStripViewerEventHandler raise_PNInsertPanel;
        /// <summary>
        /// Raised by the cut menu item; the cell's flags are left as they are.
        /// </summary>
        public event FilmStripViewerEventHandler raise_CutPanelAt;
        /// <summary>
        /// Raised by the copy menu item; afterwards the cell is deselected and written back at
        /// PageNum - 1.
        /// </summary>
        public event FilmStripViewerEventHandler raise_Copy;
        public event FilmStripViewerEventHandler raise_Paste;
        public event FilmStripViewerEventHandler raise_InsertPanelBefore;
        public event FilmStripViewerEventHandler raise_InsertPanelAfter;
        public event FilmStripViewerEventHandler raise_ClearPanel;
        /// <summary>
        /// Raised by the delete menu item; the strip does not change the list itself.
        /// </summary>
        public event FilmStripViewerEventHandler raise_Delete;
                
        #endregion #RaiseEventsandDelegates

        #region Variables

        /// <summary>
        /// One menu is shared by every cell; cmFilmCell records which cell it was opened over.
        /// </summary>
        private ContextMenu myContextMenu = new ContextMenu();
        private MenuItem cmPNInsertPanel = new MenuItem();
        private MenuItem cmCutPanel = new MenuItem();
        private MenuItem cmCopyPanel = new MenuItem();
        private MenuItem cmDeletePanel = new MenuItem();
        private MenuItem cmPastePanel = new MenuItem();
        private MenuItem cmSpacer2 = new MenuItem();
        private MenuItem cmInsertPanelBefore = new MenuItem();
        private MenuItem cmInsertPanelAfter = new MenuItem();
        private MenuItem cmSpacer3 = new MenuItem();
        private MenuItem cmClearPanel = new MenuItem();
        private MenuItem cmSpacer4 = new MenuItem();
        private MenuItem cmRemovePanelHistory = new MenuItem();

        /// <summary>
        /// Set by the right-click hit test in OnClick; every menu handler reads it, so the handlers
        /// depend on a right-click having landed on a cell first.
        /// </summary>
        private FilmCell cmFilmCell;
        /// <summary>
        /// Switches the current-cell border to blue, enables the green added bar, click-to-select
        /// and double-click events, and selects the prepared-notes menu layout.
        /// </summary>
        private bool isPreparedNotes = false;
        /// <summary>
        /// Window handle of the owner; it is only stored and returned by FilmStripOwner.
        /// </summary>
        private IntPtr myNotebook;

        ToolTip nextIn = new ToolTip();
        /// <summary>
        /// Cells in page order; after UpdatePageNums the cell at index i has PageNum i + 1, which
        /// the menu handlers and addImage rely on when they index by PageNum - 1.
        /// </summary>
        private List<FilmCell> ImageList = new List<FilmCell>();

        /// <summary>
        /// The cell last made current; the ignoreLayoutChanges and scrolling setters scroll back to
        /// it after a layout change.
        /// </summary>
        private FilmCell _activePanel = null;
        /// <summary>
        /// When true, ReDraw does nothing and, unlike _ignoreLayoutChanges, does not record
        /// hasChanged, so clearing it does not repaint.
        /// </summary>
        private bool _supressRedraw = false;
        /// <summary>
        /// When true, SetScrollDirection, ReDraw, MakeActivePanelVisible and the size handler skip
        /// their work and set hasChanged instead.
        /// </summary>
        private bool _ignoreLayoutChanges = false;
        /// <summary>
        /// Marks deferred layout work; the ignoreLayoutChanges setter replays it once and resets
        /// it.
        /// </summary>
        private bool hasChanged = false;

        /// <summary>
        /// Offset of the thumbnails across the scroll axis: 10 by default, widened by
        /// setImgAndWorkingHeightAndWidth to centre an image whose size is limited by the other
        /// dimension.
        /// </summary>
        private int MARGIN = 10;
        /// <summary>
        /// Index of the first cell drawn; the scroll handlers, the mouse wheel, NeedToScroll and
        /// MakeActivePanelVisible move it, and ReDraw starts from it.
        /// </summary>
        private int visStartIndex = 0;
        /// <summary>
        /// Index of the last cell ReDraw drew; the click handlers scan visStartIndex to visEndIndex
        /// inclusive.
        /// </summary>
        private int visEndIndex = 0;
        
        /// <summary>
        /// Control size minus the scroll bar's thickness on the scrolling side; also the size of
        /// each new bgImage.
        /// </summary>
        private int workingHeight;
        private int workingWidth;

        /// <summary>
        /// Running offset along the scroll axis during ReDraw, starting at 8 and advancing one
        /// pitch per cell.
        /// </summary>
        private int imgStart;
        /// <summary>
        /// Thumbnail size, recomputed from the control size by setImgAndWorkingHeightAndWidth;
        /// pitch is imgHeight + 25 vertically and imgWidth + 20 horizontally.
        /// </summary>
        private int imgHeight;
        private int imgWidth;
        private const int IMG_WIDTH = 112;
        private const int IMG_HGT = 84;

        /// <summary>
        /// A field used as the loop counter by AddWithoutMoving, MoveNext, SetCurrentPanel,
        /// UpdatePageNums and the right-click branch of OnClick; no method reads it after its loop
        /// ends.
        /// </summary>
        private int index;
        /// <summary>
        /// Starts at 2, so MoveNext and AddWithoutMoving take their isCurrent-based branch unless
        /// this becomes 0.
        /// </summary>
        private int _dockStyle = 2;

        /// <summary>
        /// Session and moderator flags read by SetContextMenuSessionState to decide which menu
        /// items are enabled or visible.
        /// </summary>
        private bool inSes;
        private bool isMod;

        private FilmStrip50.ScrollDirection _scrolling;
        
        /// <summary>
        /// A fresh Guid per instance, exposed read-only through ID.
        /// </summary>
        private Guid _id;

        /// <summary>
        /// Off-screen picture of the strip, rebuilt by each ReDraw and drawn by OnPaintBackground;
        /// the previous bitmap is disposed when replaced.
        /// </summary>
        private Bitmap bgImage;

        #endregion

        #region Design Goodies

        #region Properties

        /// <summary>
        /// Only stores and returns the owner handle; nothing else here uses it.
        /// </summary>
        public IntPtr FilmStripOwner
        {
            get { return myNotebook; }
            set { myNotebook = value; }
        }
        /// <summary>
        /// Setting this does not rebuild the context menu; SetContextMenuSessionState reads it, so
        /// call that again after changing this flag, since the constructor applies the menu state
        /// before any caller can set it.
        /// </summary>
        public bool IsPreparedNotes
        {
            get { return isPreparedNotes; }
            set { isPreparedNotes = value; }
        }
        /// <summary>
        /// Clearing this does not repaint; call ForceRedraw afterwards.
        /// </summary>
        public bool SupressRedraw
        {
            get { return _supressRedraw; }
            set { _supressRedraw = value; }
        }
        public FilmCell ActivePanel
        {
            get { return _activePanel; }
            set { _activePanel = value; }
        }
        /// <summary>
        /// Setting false while hasChanged is set replays the skipped work: sizes, scroll bars,
        /// scrolling the active cell into view and a redraw.
        /// </summary>
        public bool ignoreLayoutChanges
        {
            get { return _ignoreLayoutChanges; }
            set
            {
                _ignoreLayoutChanges = value;
                // Sizes are recomputed before the bars so their Maximum uses the new pitch, and
                // MakeActivePanelVisible runs before ReDraw so drawing starts at the adjusted
                // visStartIndex.
                if (!_ignoreLayoutChanges && hasChanged)
                {
                    setImgAndWorkingHeightAndWidth();
                    SetScrollDirection();
                    MakeActivePanelVisible(_activePanel);
                    ReDraw();
                    hasChanged = false;
                }
            }
        }
        /// <summary>
        /// The setter only stores the flag; SetContextMenuSessionState both stores and applies it
        /// to the menu.
        /// </summary>
        public bool InSession
        {
            get { return inSes; }
            set { inSes = value; }
        }
        public bool IsModerator
        {
            get { return isMod; }
            set { isMod = value; }
        }
        /// <summary>
        /// Re-lays out only when a cell is active; otherwise the new direction takes effect on the
        /// next SetScroll or ReDraw.
        /// </summary>
        public FilmStrip50.ScrollDirection scrolling
        {
            get { return _scrolling; }
            set
            {
                _scrolling = value;
                if (_activePanel != null)
                {
                    SetScrollDirection();
                    MakeActivePanelVisible(_activePanel);
                }
            }
        }
        public Guid ID { get { return _id; } }

        /// <summary>
        /// Returns the live list, so changes a caller makes to it affect drawing and the PageNum -
        /// 1 indexing used here.
        /// </summary>
        public List<FilmCell> MyFilmCells { get { return ImageList; } }
        #endregion #properties

        #region Variables
        #endregion

        #region Method Stubs
        #region ConstructorStuffYouJustHaveToDo

        /// <summary>
        /// Runs only the designer setup and creates the ID: no scroll handlers, context menu or
        /// initial background bitmap are set up, and OnPaintBackground skips the null bgImage until
        /// the first ReDraw.
        /// </summary>
        public FilmStrip50()
        {
            InitializeComponent();
            _id = Guid.NewGuid();
        }
        /// <summary>
        /// Builds a working strip: background bitmap, owner and session flags, size and scroll
        /// handlers, vertical scrolling filling the parent, and the context menu in its display
        /// order.
        /// </summary>
        public FilmStrip50(IntPtr parentNB, bool inS, bool isM)
        {
            InitializeComponent();
            // A placeholder at the designer size; the first ReDraw replaces it with one sized to
            // the working area.
            bgImage = new Bitmap(this.Width, this.Height);

            _id = Guid.NewGuid();

            this.FilmStripOwner = parentNB;

            this.InSession = inS;
            this.IsModerator = isM;
            // Size changes re-lay out and redraw, or are deferred while layout changes are
            // ignored.
            this.SizeChanged += new System.EventHandler(Filmstrip50_SizeChanged);

            this.vScrollBar1.Scroll += new ScrollEventHandler(vScrollBar1_Scroll);
            this.hScrollBar1.Scroll += new ScrollEventHandler(hScrollBar1_Scroll);
            // No cell is active yet, so this only stores the direction.
            this.scrolling = FilmStrip50.ScrollDirection.VERTICAL_ONLY;
            this.Dock = DockStyle.Fill;
            this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
            // Computes sizes and bar settings for the still empty list.
            this.SetScroll();

            //Context Menu
            cmPNInsertPanel.Text = Resources.AppendPreparedPanel;
            // Items appear in the order they are added here, the spacers included.
            myContextMenu.MenuItems.Add(cmPNInsertPanel);
            cmPNInsertPanel.Click += new EventHandler(this.cmPNInsertPanel_Click);

            cmCutPanel.Text = Resources.CutPanel;
            myContextMenu.MenuItems.Add(cmCutPanel);
            cmCutPanel.Click += new EventHandler(this.cmCutPanel_Click);

            cmCopyPanel.Text = Resources.CopyPanel;
            myContextMenu.MenuItems.Add(cmCopyPanel);
            cmCopyPanel.Click += new EventHandler(this.cmCopyPanel_Click);

            cmDeletePanel.Text = Resources.DeletePanel;
            myContextMenu.MenuItems.Add(cmDeletePanel);
            cmDeletePanel.Click += new EventHandler(this.cmDeletePanel_Click);

            cmPastePanel.Text = Resources.PastePanel;
            myContextMenu.MenuItems.Add(cmPastePanel);
            cmPastePanel.Click += new EventHandler(this.cmPastePanel_Click);

            cmSpacer2.Text = Resources.ContextMenuSpacer;
            myContextMenu.MenuItems.Add(cmSpacer2);

            cmInsertPanelBefore.Text = Resources.InsertPanelBefore;
            myContextMenu.MenuItems.Add(cmInsertPanelBefore);
            cmInsertPanelBefore.Click += new EventHandler(this.cmInsertPanelBefore_Click);

            cmInsertPanelAfter.Text = Resources.InsertPanelAfter;
            myContextMenu.MenuItems.Add(cmInsertPanelAfter);
            cmInsertPanelAfter.Click += new EventHandler(this.cmInsertPanelAfter_Click);

            cmSpacer3.Text = Resources.ContextMenuSpacer;
            myContextMenu.MenuItems.Add(cmSpacer3);

            cmClearPanel.Text = Resources.ClearPanel;
            myContextMenu.MenuItems.Add(cmClearPanel);
            cmClearPanel.Click += new EventHandler(this.cmClearPanel_Click);

            // Applies the session and moderator state to the menu items just created.
            SetContextMenuSessionState(inS, isM);
        }
        #endregion #ConstructorStuffYouJustHaveToDo
        #region ContextMenuStuffYouJustHaveToDo
        /// <summary>
        /// After subscribers handle the clear, the cell is deselected and written back at the slot
        /// given by its PageNum, which must still match its list position.
        /// </summary>
        private void cmClearPanel_Click(object sender, EventArgs e)
        {
            this.raise_ClearPanel(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.cmFilmCell.isSelected = false;
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        /// <summary>
        /// Same sequence as clearing: raise, deselect, write back at PageNum - 1.
        /// </summary>
        private void cmInsertPanelAfter_Click(object sender, EventArgs e)
        {
            this.raise_InsertPanelAfter(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.cmFilmCell.isSelected = false;
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        /// <summary>
        /// Subscribers get the cell under the right-click; the strip itself inserts nothing here.
        /// </summary>
        private void cmInsertPanelBefore_Click(object sender, EventArgs e)
        {
            this.raise_InsertPanelBefore(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.cmFilmCell.isSelected = false;
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        /// <summary>
        /// Raises the paste event, then deselects the cell and writes it back at PageNum - 1.
        /// </summary>
        private void cmPastePanel_Click(object sender, EventArgs e)
        {
            this.raise_Paste(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.cmFilmCell.isSelected = false;
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        /// <summary>
        /// Only forwards the event; unlike copy or paste it neither clears isSelected nor writes
        /// the cell back.
        /// </summary>
        private void cmDeletePanel_Click(object sender, EventArgs e)
        {
            this.raise_Delete(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
        }
        private void cmCopyPanel_Click(object sender, EventArgs e)
        {
            this.raise_Copy(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.cmFilmCell.isSelected = false;
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        /// <summary>
        /// Only forwards the event, leaving the cell's flags and the list untouched.
        /// </summary>
        private void cmCutPanel_Click(object sender, EventArgs e)
        {
            this.raise_CutPanelAt(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
        }
        /// <summary>
        /// Moves the current and selected flags from the old active cell to the menu's cell before
        /// raising the event, so subscribers see it as the active cell.
        /// </summary>
        private void cmPNInsertPanel_Click(object sender, EventArgs e)
        {
            if (this._activePanel != null)
            {
                this._activePanel.isCurrent = false;
                this._activePanel.isSelected = false;
            }
            this._activePanel = this.cmFilmCell;
            this._activePanel.isCurrent = true;
            this._activePanel.isSelected = true;
            this.raise_PNInsertPanel(this, new FilmStripViewerEventArgs2(this.cmFilmCell));
            this.ImageList[this.cmFilmCell.PageNum - 1] = this.cmFilmCell;
        }
        #endregion #ContextMenuStuffYouJustHaveToDo
        #region Scrolling

        /// <summary>
        /// Public entry point for recomputing sizes and scroll bar settings.
        /// </summary>
        public void SetScroll()
        {
            this.SetScrollDirection();
        }
        /// <summary>
        /// Recomputes thumbnail sizes, then sets the bar for the current direction. Example,
        /// vertical, control 200 by 600 with a 16-wide bar: imgWidth 164, imgHeight 123, pitch 148;
        /// with 10 cells Maximum is 10 * 148 + 8 = 1488, LargeChange is 148 * (600 / 148 = 4) + 8 =
        /// 600 and SmallChange is 148.
        /// </summary>
        private void SetScrollDirection()
        {
            try
            {
                if (!this._ignoreLayoutChanges)
                {
                    this.setImgAndWorkingHeightAndWidth();
                    switch (this.scrolling)
                    {
                        // Horizontal example: control 500 wide, thumbnails 98 wide, pitch 118; 500
                        // / 118 = 4 cells per page, so LargeChange is 4 * 118 + 8 = 480.
                        case FilmStrip50.ScrollDirection.HORIZONTAL_ONLY:
                            this.vScrollBar1.Visible = false;
                            this.hScrollBar1.Height = 16;
                            this.hScrollBar1.Location = new Point(0, this.Bottom - 16);
                            this.hScrollBar1.Width = this.Width;
                            this.hScrollBar1.Dock = DockStyle.Bottom;
                            // NeedToScroll also sets Visible itself and may reset visStartIndex
                            // and the bar's Value.
                            this.hScrollBar1.Visible = this.NeedToScroll();
                            this.hScrollBar1.Maximum = ImageList.Count * (imgWidth + 20) + 8;
                            this.hScrollBar1.LargeChange = (imgWidth + 20) * (this.Width / (imgWidth + 20)) + 8;
                            this.hScrollBar1.SmallChange = this.imgWidth + 20;
                            break;

                        case FilmStrip50.ScrollDirection.VERTICAL_ONLY:
                            this.hScrollBar1.Visible = false;
                            this.vScrollBar1.Width = 16;
                            this.vScrollBar1.Location = new Point(this.Right-17, 0);
                            this.vScrollBar1.Height = this.Height;
                            this.vScrollBar1.Dock = DockStyle.Right;
                            
                            this.vScrollBar1.Visible = this.NeedToScroll();
                            // The extra 8 matches the 8-pixel start offset ReDraw leaves before
                            // the first cell.
                            this.vScrollBar1.Maximum = ImageList.Count * (imgHeight + 25) + 8;
                            // LargeChange minus 8 is a whole number of pitches, which the scroll
                            // handlers divide back into cells per page.
                            this.vScrollBar1.LargeChange = (imgHeight + 25) * (this.Height / (imgHeight + 25)) + 8;
                            this.vScrollBar1.SmallChange = this.imgHeight + 25;

                            break;
                        case FilmStrip50.ScrollDirection.NONE:
                            this.hScrollBar1.Visible = false;
                            this.vScrollBar1.Visible = false;
                            break;

                    }
                }
                else
                    this.hasChanged = true;
            }
            catch (Exception e)
            {
                // A failure is logged and the bars keep whatever was already set.
                Log.WriteException(e);
            }
        }
        /// <summary>
        /// Compares the length the cells need, pitch * count + 8, with the control's size. Vertical
        /// example with pitch 148 and height 600: 10 cells need 1488 and scrolling is needed; 4
        /// cells need exactly 600, which is not more than 600, so no bar is shown and the strip
        /// goes back to the first cell.
        /// </summary>
        private bool NeedToScroll()
        {
            if (scrolling == FilmStrip50.ScrollDirection.BOTH || scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
            {
                int vAvailMin = this.Height;
                int vReqSpaceMin = (imgHeight + 25) * ImageList.Count + 8;
                if (vReqSpaceMin > vAvailMin)
                {
                    vScrollBar1.Visible = true;
                    return true;
                }
                else
                {
                    vScrollBar1.Visible = false;
                    // Without a bar the view starts from the first cell again, so visStartIndex
                    // and Value are reset together.
                    visStartIndex = 0;
                    vScrollBar1.Value = 0;
                    return false;
                }
            }
            else if (scrolling == FilmStrip50.ScrollDirection.BOTH || scrolling == FilmStrip50.ScrollDirection.HORIZONTAL_ONLY)
            {
                int hAvailMin = this.Width;
                int hReqSpaceMin = (imgWidth + 20) * ImageList.Count + 8; 
                if (hReqSpaceMin > hAvailMin)
                {
                    hScrollBar1.Visible = true;
                    return true;
                }
                else
                {
                    this.vScrollBar1.Visible = false;
                    visStartIndex = 0;
                    hScrollBar1.Value = 0;
                    return false;
                }
            }
            else
                return false;
        }
        /// <summary>
        /// Turns horizontal bar events into whole-cell moves of visStartIndex, with the pitch
        /// imgWidth + 20 as the unit, then redraws.
        /// </summary>
        private void hScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            try
            {
                int vmax = imgWidth + 20;
                switch (e.Type)
                {
                    case ScrollEventType.ThumbPosition:
                        // The bar takes NewValue after the handler returns, so the thumb snaps to
                        // whole cells. With pitch 118, a drop at 80 is under 118 - 32 = 86 and
                        // snaps to 0, while 300 snaps to 300 / 118 * 118 = 236.
                        if (e.NewValue != 0)
                        {
                            int tmp = e.NewValue;
                            if (tmp < vmax - 32)
                            {
                                e.NewValue = 0;
                            }
                            else
                                e.NewValue = e.NewValue / vmax * vmax;
                        }
                        visStartIndex = hScrollBar1.Value / vmax;
                        this.ReDraw();
                        break;
                    case ScrollEventType.SmallIncrement:
                        // (LargeChange - 8) / vmax is the number of whole cells per page. With 4
                        // per page and 10 cells, start 5 gives 5 + 1 + 4 = 10, allowed, so start
                        // becomes 6; from 6 the sum is 11 and the start stays.
                        if (visStartIndex + 1 + (hScrollBar1.LargeChange - 8) / vmax <= ImageList.Count)
                        {
                            visStartIndex++;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.LargeIncrement:
                        // Clamps the jump so the last page ends at the last cell: with 4 per page
                        // and 10 cells, start 4 would go to 8 but is held at 10 - 4 = 6; start 1
                        // moves to 5.
                        if (visStartIndex + (hScrollBar1.LargeChange - 8) / vmax > ImageList.Count - (hScrollBar1.LargeChange - 8) / vmax)
                        {
                            visStartIndex = ImageList.Count - (hScrollBar1.LargeChange - 8) / vmax;
                        }
                        else
                        {
                            visStartIndex += (hScrollBar1.LargeChange - 8) / vmax;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.SmallDecrement:
                        if (visStartIndex != 0)
                        {
                            visStartIndex--;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.LargeDecrement:
                        // A page back from start 2 with 4 per page would be negative, so it stops
                        // at 0.
                        if (visStartIndex - (hScrollBar1.LargeChange - 8) / vmax < 0)
                        {
                            visStartIndex = 0;
                        }
                        else
                        {
                            visStartIndex -= (hScrollBar1.LargeChange - 8) / vmax;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.First:
                        visStartIndex = 0;
                        this.ReDraw();
                        break;
                    case ScrollEventType.Last:
                        // Places the last full page of cells at the end of the strip.
                        visStartIndex = ImageList.Count - (hScrollBar1.LargeChange - 8) / vmax;
                        this.ReDraw();
                        break;
                }
            }
            catch (Exception se)
            {
                Log.WriteException(se);
            }
        }
        /// <summary>
        /// Same mapping for the vertical bar, using the pitch imgHeight + 25. With pitch 148, a
        /// thumb drop at 100 is under 148 - 29 = 119 and snaps to 0, and one at 400 snaps to 296.
        /// </summary>
        private void vScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            try
            {
                int vmax = imgHeight + 25;
                switch (e.Type)
                {
                    case ScrollEventType.ThumbPosition:
                        if (e.NewValue != 0)
                        {
                            int tmp = e.NewValue;
                            if (tmp < vmax - 29)
                            {
                                e.NewValue = 0;
                            }
                            else
                                e.NewValue = e.NewValue / vmax * vmax;
                        }
                        visStartIndex = vScrollBar1.Value / vmax;
                        this.ReDraw();
                        break;
                    case ScrollEventType.SmallIncrement:
                        if (visStartIndex + 1 + (vScrollBar1.LargeChange - 8) / vmax <= ImageList.Count)
                        {
                            visStartIndex++;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.LargeIncrement:
                        if (visStartIndex + (vScrollBar1.LargeChange - 8) / vmax > ImageList.Count - (vScrollBar1.LargeChange - 8) / vmax)
                        {
                            visStartIndex = ImageList.Count - (vScrollBar1.LargeChange - 8) / vmax;
                        }
                        else
                        {
                            visStartIndex += (vScrollBar1.LargeChange - 8) / vmax;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.SmallDecrement:
                        if (visStartIndex != 0)
                        {
                            visStartIndex--;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.LargeDecrement:
                        if (visStartIndex - (vScrollBar1.LargeChange - 8) / vmax < 0)
                        {
                            visStartIndex = 0;
                        }
                        else
                        {
                            visStartIndex -= (vScrollBar1.LargeChange - 8) / vmax;
                        }
                        this.ReDraw();
                        break;
                    case ScrollEventType.First:
                        visStartIndex = 0;
                        this.ReDraw();
                        break;
                    case ScrollEventType.Last:
                        visStartIndex = ImageList.Count - (vScrollBar1.LargeChange - 8) / vmax;
                        this.ReDraw();
                        break;
                }
            }
            catch (Exception se)
            {
                Log.WriteException(se);
            }
        }
        #endregion #Scrolling
        #endregion #MethodStubs
        #region Methods
        
        #region ContextMenuStuffYouDoOnce

        /// <summary>
        /// Stores the flags and enables or hides menu items. In a session, clear, delete, cut and
        /// paste are disabled; a non-moderator also loses both inserts and the append item. A
        /// moderator on a prepared-notes strip sees only the append item, while another moderator
        /// strip hides it and re-enables paste. Out of session the append item is hidden and the
        /// edit items are enabled.
        /// </summary>
        public void SetContextMenuSessionState(bool inSession, bool isMod)
        {
            try
            {
                this.inSes = inSession;
                this.isMod = isMod;
                
                if (this.inSes)
                {
                    this.cmClearPanel.Enabled = false;
                    this.cmDeletePanel.Enabled = false;
                    this.cmCutPanel.Enabled = false;
                    this.cmPastePanel.Enabled = false;
                    if (!this.isMod)
                    {
                        this.cmInsertPanelAfter.Enabled = false;
                        this.cmInsertPanelBefore.Enabled = false;
                        this.cmPNInsertPanel.Visible = false;
                    }
                    else if (isPreparedNotes)
                    {
                        // No branch sets the items hidden below visible again.
                        this.cmPNInsertPanel.Visible = true;
                        this.cmClearPanel.Visible = false;
                        this.cmCopyPanel.Visible = false;
                        this.cmDeletePanel.Visible = false;
                        this.cmInsertPanelAfter.Visible = false;
                        this.cmPastePanel.Visible = false;
                        this.cmSpacer2.Visible =
                            this.cmSpacer3.Visible = this.cmSpacer4.Visible = false;
                        this.cmRemovePanelHistory.Visible = false;
                        this.cmInsertPanelBefore.Visible = false;
                        this.cmCutPanel.Visible = false;
                    }
                    else
                    {
                        this.cmPNInsertPanel.Visible = false;
                        this.cmPastePanel.Enabled = true;
                    }
                }
                else//out of session
                {
                    this.cmPNInsertPanel.Visible = false;
                    this.cmInsertPanelAfter.Enabled = true;
                    this.cmInsertPanelBefore.Enabled = true ;
                    this.cmClearPanel.Enabled = true;
                    this.cmDeletePanel.Enabled = true;
                    this.cmCutPanel.Enabled = true;
                }
            }
            catch (Exception e)
            {
                // A failure is logged and the remaining items keep their earlier state.
                Log.WriteException(e);
            }
        }

        #endregion #ContextMenuStuffYouDoOnce
        #region Scrolling

        /// <summary>
        /// Empties the list and repaints, which leaves an empty background.
        /// </summary>
        public void ClearViewer()
        {
            try
            {
                this.ImageList.Clear();
                this.ReDraw();
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        #endregion #Scrolling
        #region MovingThroughPanels

        /// <summary>
        /// Marks the current cell as added, current and selected, makes it active and scrolls it
        /// into view without moving to the next cell, then redraws.
        /// </summary>
        public void AddWithoutMoving()
        {
            try
            {
                if (this._dockStyle != 0)
                {
                    for (index = 0; index < this.ImageList.Count; index++)
                    {
                        // Only the first current cell found is updated.
                        if (this.ImageList[index].isCurrent)
                        {
                            FilmCell tmp = this.ImageList[index];
                            tmp.HasBeenAdded = true;
                            tmp.isCurrent = true;
                            tmp.isSelected = true;
                            this._activePanel = tmp;
                            this.MakeActivePanelVisible(tmp);
                            break;
                        }
                    }
                    this.ReDraw();
                }
                else
                {
                    for (index = 0; index < ImageList.Count; index++)
                    {
                        if (ImageList[index].isSelected)
                        {
                            FilmCell fc = ImageList[index];
                            fc.HasBeenAdded = false;
                            fc.isSelected = true;
                            fc.isCurrent = true;
                            this._activePanel = fc;
                            this.MakeActivePanelVisible(fc);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        /// <summary>
        /// Marks the current cell as added and no longer current, then makes the next one current,
        /// selected and active and scrolls it into view. For example, with 5 cells and index 3
        /// current, index 4 becomes current.
        /// </summary>
        public void MoveNext()
        {
            try
            {
                if (this._dockStyle != 0)
                {
                    for (index = 0; index < ImageList.Count; index++)
                    {
                        if (ImageList[index].isCurrent)
                        {
                            FilmCell fc = ImageList[index];
                            fc.isCurrent = false;
                            fc.HasBeenAdded = true;
                            if (index < ImageList.Count - 1)
                            {
                                fc = ImageList[(index + 1)];
                                fc.isCurrent = true;
                                fc.isSelected = true;
                                this._activePanel = fc;
                                this.MakeActivePanelVisible(fc);
                                break;
                            }
                            else
                            {
                                // On the last cell nothing becomes current and _activePanel keeps
                                // pointing at that last cell.
                                break;
                            }
                        }
                    }
                    this.ReDraw();
                }
                else
                {
                    for (index = 0; index < ImageList.Count; index++)
                    {
                        if (ImageList[index].isSelected)
                        {
                            FilmCell fc = ImageList[index];
                            fc.isSelected = false;
                            fc.HasBeenAdded = false;
                            ImageList[index] = fc;
                            if (index < ImageList.Count - 1)
                            {
                                fc = ImageList[(index + 1)];
                                fc.isSelected = true;
                                fc.isCurrent = true;
                                this._activePanel = fc;
                                ImageList[(index + 1)] = fc;
                                this.MakeActivePanelVisible(fc);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        #endregion #MovingThroughPanels
        #region EventHandlers

        /// <summary>
        /// Re-lays out and redraws on resize, or defers that while layout changes are ignored.
        /// </summary>
        protected void Filmstrip50_SizeChanged(object sender, EventArgs e)
        {
            // A zero height would give zero or negative image sizes and a zero-high bitmap, which
            // new Bitmap rejects, so the event is skipped.
            if (this.Height == 0)
            {
                return;
            }
            if (!_ignoreLayoutChanges)
            {
                SetScroll();
                ReDraw();
            }
            else
            {
                hasChanged = true;
            }
        }

        #endregion #EventHandlers
        #region Drawing

        /// <summary>
        /// Derives the working area and a 4:3 thumbnail size from the control size, shrinking the
        /// thumbnail when it would not fit the other dimension.
        /// </summary>
        private void setImgAndWorkingHeightAndWidth()
        {
            if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
            {
                //Use ratio to calculate MARGIN to draw img 4:3 ratio
                MARGIN = 10;
                int MAR2 = 2 * MARGIN;
                this.workingHeight = this.Height;
                // Example: width 200 and a 16-wide bar give workingWidth 184, imgWidth 164 and
                // imgHeight 164 * 3 / 4 = 123.
                this.workingWidth = this.Width - this.vScrollBar1.Width;
                //Do the math for image size
                this.imgHeight = (this.workingWidth - MAR2) * 3 / 4;
                this.imgWidth = this.workingWidth - MAR2;
                // Clamped when one thumbnail plus 25 would overflow the height. Example: 400 by
                // 200 gives a first imgHeight of 273; it drops to 175, imgWidth to 233, and MARGIN
                // becomes (384 - 233) / 2 = 75 to centre it.
                if (this.imgHeight + 25 > this.Height)
                {
                    this.imgHeight = this.Height - 25;
                    this.imgWidth = imgHeight * 4 / 3;
                    MARGIN = (this.workingWidth - imgWidth) / 2;
                }
            }
            else
            {
                this.workingHeight = this.Height - this.hScrollBar1.Height;
                this.workingWidth = this.Width;
                MARGIN = 10;
                // The extra 10 leaves room below each thumbnail for the page number. Example:
                // height 120 with a 16-high bar gives workingHeight 104, imgHeight 74 and imgWidth
                // 98.
                int MAR2 = 2 * MARGIN + 10;
                this.imgHeight = (this.workingHeight - MAR2);
                this.imgWidth = (this.workingHeight - MAR2) * 4 / 3;
                // Example: width 80 is below 98 + 20, so imgWidth becomes 60, imgHeight 45 and
                // MARGIN (104 - 45) / 2 = 29.
                if (this.imgWidth + 20 > this.Width)
                {
                    this.imgWidth = this.Width - 20;
                    this.imgHeight = imgWidth * 3 / 4;
                    MARGIN = (this.workingHeight - imgHeight) / 2;
                }
            }
        }

        /// <summary>
        /// Public entry point for a redraw, for example after SupressRedraw is cleared.
        /// </summary>
        public void ForceRedraw()
        {
            ReDraw();
        }
        /// <summary>
        /// Rebuilds bgImage from scratch: refreshes layout, draws each cell from visStartIndex with
        /// its border, current-cell frame and page number, records each DrawingRect, then
        /// invalidates the control so OnPaintBackground shows the result.
        /// </summary>
        protected void ReDraw()
        {
            try
            {
                if (!this._supressRedraw && !this._ignoreLayoutChanges)
                {
                    SetScroll();
                    setImgAndWorkingHeightAndWidth();

                    // The old bitmap is disposed only after the new one is assigned.
                    Bitmap oldBgImage = bgImage;
                    bgImage = new Bitmap(this.workingWidth, this.workingHeight, PixelFormat.Format32bppArgb);
                    if (oldBgImage != null)
                        oldBgImage.Dispose();
                    this.imgStart = 8;

                    // Draws until the offset reaches the working extent or the list ends; a partly
                    // fitting last cell is still drawn and clipped. Example: pitch 148 and working
                    // height 600 draw at 8, 156, 304 and 452 and stop at 600, so 4 cells.
                    for (int i = visStartIndex; (this.imgStart < ((this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY) ? this.workingHeight : this.workingWidth)
                        && i < ImageList.Count); i++)
                    {
                        this.visEndIndex = i;
                        FilmCell tmp = this.ImageList[i];
                        Bitmap tmpBitmap;
                        // This location string selects the built-in refresh image instead of a
                        // file.
                        if (tmp.ImageLocation.Equals("Resources.Refresh"))
                        {
                            tmpBitmap = global::NordeDor.ElviLio.Properties.Resources.filmstrip_refresh;
                        }
                        else if (File.Exists(tmp.ImageLocation))
                        {
                            // Calling a Bitmap constructor results in the locking of the file handle indefinitely
                            // We thus ask the Bitmap constructor to create a temporary clone of the image, store it 
                            // in another variable and dispose of the one constructed from the file-based image.
                            // This approach frees the file handle and allows subsequent modification to the file.
                            try
                            {
                                using (Bitmap tmpImage = new Bitmap(tmp.ImageLocation))
                                {
                                    // The helper's result, not tmpImage, is drawn, so the
                                    // file-based bitmap can be disposed at the end of the using
                                    // block.
                                    tmpBitmap = Utilities.SquishSignature(this.imgWidth, this.imgHeight, tmpImage);
                                }
                            }
                            catch (ArgumentException)
                            {
                                tmpBitmap = global::NordeDor.ElviLio.Properties.Resources.filmstrip_refresh;
                            }
                        }
                        else
                        {
                            // A missing file shows as a blank white thumbnail of the current size.
                            tmpBitmap = new Bitmap(this.imgWidth, this.imgHeight);
                            using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(tmpBitmap))
                            {
                                g.FillRectangle(Brushes.White, new RectangleF(0, 0, imgWidth, imgHeight));
                            }
                        }

                        // DrawingRect is stored in control coordinates so clicks can be matched
                        // later; cells outside the drawn range keep their old rectangles.
                        if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                            tmp.DrawingRect = new Rectangle(this.MARGIN, this.imgStart, this.imgWidth, this.imgHeight);
                        else
                            tmp.DrawingRect = new Rectangle(this.imgStart, this.MARGIN, this.imgWidth, this.imgHeight);

                        ImageList[i] = tmp;
                        using (System.Drawing.Graphics countG = System.Drawing.Graphics.FromImage(bgImage))
                        {
                            countG.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
                            #region CurrentPanelEmphasis
                            Pen wideBluePen;
                            // The frame extends 22 pixels below the image so it also encloses the
                            // page number; blue on prepared-notes strips, gray otherwise.
                            if (tmp.isCurrent)
                            {
                                if (isPreparedNotes)
                                {
                                    wideBluePen = new Pen(Brushes.Blue, 3);
                                }
                                else
                                {
                                    wideBluePen = new Pen(Brushes.Gray, 3);
                                }
                                if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                {
                                    countG.DrawRectangle(wideBluePen, new Rectangle(MARGIN - 5, this.imgStart - 3,
                                        this.imgWidth + 10, this.imgHeight + 22));
                                }
                                else
                                {
                                    countG.DrawRectangle(wideBluePen, new Rectangle(this.imgStart - 5, this.MARGIN - 5,
                                        this.imgWidth + 8, this.imgHeight + 22));
                                }
                                wideBluePen.Dispose();
                            }
                            #endregion
                            // The image is drawn first and the 1-pixel border over its edge.
                            countG.DrawImage(tmpBitmap, tmp.DrawingRect);
                            Pen borderPen = new Pen(Brushes.DarkGray, 1);
                            if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                            {
                                countG.DrawRectangle(borderPen, new Rectangle(this.MARGIN, this.imgStart,
                                    this.imgWidth, this.imgHeight));
                            }
                            else
                            {
                                countG.DrawRectangle(borderPen, new Rectangle(this.imgStart, this.MARGIN,
                                    this.imgWidth, this.imgHeight));
                            }
                            borderPen.Dispose();
                            #region page counter circle
                            SizeF strLen;
                            using (Font countFont = new Font("Arial", 10))
                            {
                                strLen = countG.MeasureString(string.Format(Resources.FilmstripPanelCount, (i + 1), ImageList.Count), countFont);
                            }
                            // On a prepared-notes strip an added cell gets a 16-pixel dark green
                            // bar under its image with its number in white; other cells get the
                            // number in black.
                            if (this.isPreparedNotes && tmp.HasBeenAdded)
                            {
                                using (Pen thickGreenPen = new Pen(Color.DarkGreen, 16))
                                {
                                    countG.DrawLine(thickGreenPen, tmp.DrawingRect.Left, tmp.DrawingRect.Bottom + 8,
                                        tmp.DrawingRect.Right, tmp.DrawingRect.Bottom + 8);
                                }
                                using (Font smallFont = new Font("Times New Roman", 14, FontStyle.Regular, GraphicsUnit.Pixel))
                                {
                                    // The page number is placed about 15 pixels left of the
                                    // image's centre offset, just below the image.
                                    countG.DrawString((i + 1).ToString(), smallFont, Brushes.White, tmp.DrawingRect.Left + (tmp.DrawingRect.Width - 15) / 2 + 1, tmp.DrawingRect.Bottom,
                                        System.Drawing.StringFormat.GenericDefault);
                                }
                            }
                            else
                            {
                                Font smallFont = new Font("Times New Roman", 14, FontStyle.Regular, GraphicsUnit.Pixel);
                                try
                                {
                                    countG.DrawString((i + 1).ToString(), smallFont, Brushes.Black, tmp.DrawingRect.Left + (tmp.DrawingRect.Width - 15) / 2 + 1, tmp.DrawingRect.Bottom,
                                        System.Drawing.StringFormat.GenericDefault);
                                }
                                finally
                                {
                                    if (smallFont != null)
                                        (smallFont as IDisposable).Dispose();
                                }
                            }
                            #endregion
                        }
                        tmpBitmap.Dispose();
                        // Advances by one pitch, the same spacing the scroll bar Maximum and
                        // scroll handlers assume.
                        if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                            this.imgStart += this.imgHeight + 25;
                        else
                            this.imgStart += this.imgWidth + 20;
                    }
                    // Invalidation triggers a paint, and OnPaintBackground copies bgImage onto the
                    // control.
                    this.Invalidate();
                }
                else if (this._ignoreLayoutChanges)
                {
                    this.hasChanged = true;
                }
            }
            catch(Exception e)
            {
                Log.WriteException(e);
            }
        }
        /// <summary>
        /// Paints the normal background, then the prepared strip bitmap at the top-left corner.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            Point origin = new Point(0, 0);
            if (bgImage != null)
            {
                e.Graphics.DrawImage(bgImage, origin);
            }

        }

        #endregion #Drawing
        #region MousePlay
        /// <summary>
        /// WinForms passes MouseEventArgs for mouse clicks, which the casts rely on. A right click
        /// over a drawn cell remembers that cell and opens the menu at the pointer; a click on a
        /// gap opens nothing. Another button raises raise_sClick for the matching cell and, on
        /// prepared-notes strips, makes it the only current and selected cell.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            try
            {
                if (((MouseEventArgs)e).Button == MouseButtons.Right)
                {
                    bool popShow = false;
                    // Only the cells ReDraw last drew are tested; the first whose rectangle holds
                    // the point wins.
                    for (index = visStartIndex; index <= visEndIndex; index++)
                    {
                        if (ImageList[index].DrawingRect.Contains(((MouseEventArgs)e).Location))
                        {
                            this.cmFilmCell = ImageList[index];
                            popShow = true;
                            break;
                        }
                    }
                    if (popShow)
                    {
                        myContextMenu.Show(this, ((MouseEventArgs)e).Location);
                    }
                }
                else
                {
                    bool singleClickShow = false;
                    int match = -1;
                    // Every drawn cell is tested and the last match is kept.
                    for (int i = visStartIndex; i <= visEndIndex; i++)
                    {
                        if (ImageList[i].DrawingRect.Contains(((MouseEventArgs)e).Location))
                        {
                            singleClickShow = true;
                            match = i;
                        }
                    }
                    if (singleClickShow)
                    {
                        if (match != -1)
                        {
                            FilmCell fc = ImageList[match];
                            raise_sClick(this, new FilmStripViewerEventArgs2(fc));
                            if (this.IsPreparedNotes)
                            {
                                // Clearing every cell first keeps exactly one current and selected
                                // cell on a prepared-notes strip.
                                foreach (FilmCell tmp in ImageList)
                                {
                                    tmp.isCurrent = false;
                                    tmp.isSelected = false;
                                }
                                fc.isCurrent = true;
                                fc.isSelected = true;
                                this._activePanel = fc;
                            }
                        }
                        this.ReDraw();
                    }
                }
            }
            catch(Exception ex)
            {
                Log.WriteException(ex);
            }
        }
        /// <summary>
        /// Only prepared-notes strips react: the first drawn cell under the pointer is sent with
        /// raise_dClick.
        /// </summary>
        protected override void OnDoubleClick(EventArgs e)
        {
            try
            {
                if (isPreparedNotes)
                {
                    for (int i = visStartIndex; i <= visEndIndex; i++)
                    {
                        if (ImageList[i].DrawingRect.Contains(((MouseEventArgs)e).Location))
                        {
                            raise_dClick(this, new FilmStripViewerEventArgs2(ImageList[i]));
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
        /// <summary>
        /// Scrolls one cell per 120 wheel units, one standard notch, always using the vertical bar
        /// and the vertical pitch. A delta of 240 moves back two cells when visStartIndex allows; a
        /// delta of -120 moves forward one only while visStartIndex plus the cells that fit in
        /// workingHeight is below the count.
        /// </summary>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            int vMax = imgHeight + 25;
            int placeHolder = 120;
            int tmp = 0;
            tmp += e.Delta;
            try
            {
                while (tmp >= placeHolder)
                {
                    if (visStartIndex >= 1)
                    {
                        visStartIndex--;
                        // The new Value is clamped to the bar's range because setting Value
                        // outside Minimum..Maximum throws.
                        vScrollBar1.Value = Math.Max(vScrollBar1.Minimum, Math.Min(vScrollBar1.Maximum, vScrollBar1.Value - vMax));
                        this.ReDraw();
                    }
                    tmp -= placeHolder;
                }
                while (tmp <= -120)
                {
                    int numToShow = workingHeight / vMax;
                    if (visStartIndex + numToShow < ImageList.Count)
                    {
                        visStartIndex++;
                        imgHeight -= 25;
                        vScrollBar1.Value = Math.Max(vScrollBar1.Minimum, Math.Min(vScrollBar1.Maximum, vScrollBar1.Value + vMax));
                        this.ReDraw();
                        // Recomputes the image sizes so imgHeight is derived from the control size
                        // again.
                        setImgAndWorkingHeightAndWidth();
                    }
                    tmp += placeHolder;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        #endregion #MousePlay
        #region FilmStripViewerEvents

        /// <summary>
        /// Lets addImage re-invoke itself on the UI thread through Control.Invoke when called from
        /// another thread.
        /// </summary>
        delegate void AddImageHandler(Guid imageID, string imageLocal);
        /// <summary>
        /// Appends a cell numbered Count + 1 and grows whichever bar is visible by one pitch; it
        /// does not redraw, so the caller triggers ReDraw.
        /// </summary>
        public void addImage(Guid imageID, string imageLocal)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    AddImageHandler aih = new AddImageHandler(addImage);
                    this.Invoke(aih, new object[] { imageID, imageLocal });
                }
                else
                {
                    FilmCell tmp = new FilmCell();
                    tmp.ID = imageID;
                    tmp.ImageLocation = imageLocal;
                    // Sizes are refreshed first so the pitch added to Maximum matches the current
                    // layout.
                    setImgAndWorkingHeightAndWidth();
                    tmp.PageNum = ImageList.Count + 1;
                    ImageList.Add(tmp);
                    if (vScrollBar1.Visible)
                    {
                        vScrollBar1.Maximum += imgHeight + 25;
                    }
                    else if (hScrollBar1.Visible)
                    {
                        hScrollBar1.Maximum += imgWidth + 20;
                    }

                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        delegate void AddImageHandler2(Guid imageID, string imageLocal, int pageNum);
        /// <summary>
        /// Inserts at page pageNum, so pageNum 1 puts the cell first, then renumbers every cell. A
        /// pageNum beyond Count + 1 makes Insert throw, which is logged. No redraw follows.
        /// </summary>
        public void addImage(Guid imageID, string imageLocal, int pageNum)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    AddImageHandler2 aih = new AddImageHandler2(addImage);
                    this.Invoke(aih, new object[] { imageID, imageLocal, pageNum });
                }
                else
                {
                    FilmCell tmp = new FilmCell();
                    tmp.ID = imageID;
                    tmp.ImageLocation = imageLocal;
                    tmp.PageNum = pageNum;
                    setImgAndWorkingHeightAndWidth();
                    ImageList.Insert(pageNum - 1, tmp);
                    this.UpdatePageNums();
                    if (vScrollBar1.Visible)
                    {
                        vScrollBar1.Maximum += imgHeight + 25;
                    }
                    else if (hScrollBar1.Visible)
                    {
                        hScrollBar1.Maximum += imgWidth + 20;
                    }

                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        delegate void AddImageHandler3(Guid imageID, string imageLocal, int pageNum, bool isNew);
        /// <summary>
        /// With isNew false, replaces the image location and ID of the existing cell at pageNum.
        /// With isNew true, inserts a new cell there, or appends it when pageNum lies more than one
        /// past the end; either way the strip is redrawn.
        /// </summary>
        public void addImage(Guid imageID, string imageLocal, int pageNum, bool isNew)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    AddImageHandler3 aih = new AddImageHandler3(addImage);
                    this.Invoke(aih, new object[] { imageID, imageLocal, pageNum, isNew});
                }
                else
                {
                    if (!isNew)
                    {
                        ImageList[pageNum - 1].ImageLocation = imageLocal;
                        ImageList[pageNum - 1].ID = imageID;
                    }
                    else
                    {
                        FilmCell tmp = new FilmCell();
                        tmp.ID = imageID;
                        tmp.ImageLocation = imageLocal;
                        tmp.PageNum = pageNum;
                        setImgAndWorkingHeightAndWidth();
                        // With 5 cells, pageNum 6 still goes to Insert at index 5, which appends;
                        // pageNum 9 is appended by Add, and UpdatePageNums then renumbers it to 6.
                        if (pageNum - 1 > ImageList.Count)
                        {
                            ImageList.Add(tmp);
                        }
                        else
                        {
                            ImageList.Insert(pageNum - 1, tmp);
                        }
                        this.UpdatePageNums();
                        if (vScrollBar1.Visible)
                        {
                            vScrollBar1.Maximum += imgHeight + 25;
                        }
                        else if (hScrollBar1.Visible)
                        {
                            hScrollBar1.Maximum += imgWidth + 20;
                        }
                    }
                    ReDraw();
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Lets removeImage re-invoke itself on the UI thread.
        /// </summary>
        delegate void RemoveImageHandler(Guid imageID);
        /// <summary>
        /// Removes the first cell with a matching ID, renumbers the rest and redraws; with an
        /// unknown ID nothing is removed but the renumber and redraw still run.
        /// </summary>
        public void removeImage(Guid imageID)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    RemoveImageHandler rih = new RemoveImageHandler(removeImage);
                    this.Invoke(rih, new object[] { imageID });
                }
                else
                {
                    foreach (FilmCell tmpFC in ImageList)
                    {
                        if (tmpFC.ID == imageID)
                        {
                            ImageList.Remove(tmpFC);
                            // Leaving the loop right after Remove matters, because a List
                            // enumerator throws on its next step once the list has changed.
                            break;
                        }

                    }
                    this.UpdatePageNums();
                    ReDraw();
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        /// <summary>
        /// Takes a 1-based page number: clears the first current cell found, then marks page pNum
        /// current and active, scrolls it into view and redraws. With 5 cells, pNum 3 uses index 2
        /// and pNum 5 uses index 4; pNum 6 leaves no cell current. isSelected is not changed.
        /// </summary>
        public void SetCurrentPanel(int pNum)
        {
            try
            {
                for (index = 0; index < ImageList.Count; index++)
                {
                    if (ImageList[index].isCurrent)
                    {
                        FilmCell tmp = ImageList[index];
                        tmp.isCurrent = false;
                        ImageList[index] = tmp;
                        break;
                    }
                }
                if (ImageList.Count > 0 && ImageList.Count > pNum)
                {
                    FilmCell tmp = ImageList[pNum - 1];
                    tmp.isCurrent = true;
                    ImageList[pNum - 1] = tmp;
                    this.ActivePanel = tmp;
                    MakeActivePanelVisible(tmp);
                    ReDraw();
                }
                else if (ImageList.Count > 0 && ImageList.Count == pNum)
                {
                    FilmCell tmp = ImageList[ImageList.Count - 1];
                    tmp.isCurrent = true;
                    ImageList[ImageList.Count - 1] = tmp;
                    this.ActivePanel = tmp;
                    MakeActivePanelVisible(tmp);
                    ReDraw();
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        /// <summary>
        /// Returns the cell for 1-based page pNum; a value outside 1..Count throws
        /// ArgumentOutOfRangeException to the caller.
        /// </summary>
        public FilmCell GetFilmCell(int pNum)
        {
            return ImageList[pNum - 1];
        }
        /// <summary>
        /// Unlike GetFilmCell, an out-of-range page is logged rather than thrown.
        /// </summary>
        public void UpdateFilmCellID(int pNum, Guid idIn)
        {
            try
            {
                ImageList[pNum - 1].ID = idIn;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Restores the rule that each cell's PageNum equals its index plus one; needed after every
        /// insert or removal.
        /// </summary>
        private void UpdatePageNums()
        {
            try
            {
                for (index = 0; index < this.ImageList.Count; index++)
                {
                    FilmCell fc = ImageList[index];
                    fc.PageNum = index + 1;
                    ImageList[index] = fc;
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }
        
        /// <summary>
        /// Adjusts visStartIndex and the bar Value so the given cell falls inside the drawn range.
        /// Example, vertical pitch 148, height 600 and 10 cells: 4 cells fit and Maximum is 1488.
        /// Making page 10 active sets Value to 1488 - 600 = 888 and visStartIndex to 6; page 7
        /// outside the range starts the view at index 6 with Value 740; page 9 would overrun the
        /// end, so Value becomes 880 and visStartIndex 6.
        /// </summary>
        private void MakeActivePanelVisible(FilmCell fc)
        {
            try
            {
                if (!this._ignoreLayoutChanges)
                {
                    int scrollSize, incrSize;
                    if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                    {
                        scrollSize = this.Height;
                        incrSize = imgHeight + 25;
                    }
                    else//horizontal
                    {
                        scrollSize = this.Width;
                        incrSize = imgWidth + 20;
                    }
                    int numPanelsToDraw = scrollSize / incrSize;

                    int maxScroll;
                    if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                    {
                        // The vertical Maximum is only raised to fit the cells, while the
                        // horizontal one below is set to exactly the needed length.
                        if (this.vScrollBar1.Maximum < this.ImageList.Count * incrSize + 8)
                        {
                            this.vScrollBar1.Maximum = this.ImageList.Count * incrSize + 8;
                        }
                        maxScroll = this.vScrollBar1.Maximum;
                    }
                    else
                    {
                        if (this.hScrollBar1.Maximum != this.ImageList.Count * incrSize + 8)
                        {
                            this.hScrollBar1.Maximum = this.ImageList.Count * incrSize + 8;
                        }
                        maxScroll = this.hScrollBar1.Maximum;
                    }

                    // Acts when the cell's index is at or before the first drawn index, or at or
                    // after the last one.
                    if (visStartIndex >= ImageList.IndexOf(fc) || ImageList.IndexOf(fc) >= visEndIndex)
                    {
                        if (fc.PageNum - 1 >= 0)
                        {
                            // The last cell scrolls to the end so the final page is full; with
                            // only one cell, or no room to scroll, the view goes back to the top.
                            if (fc.PageNum == this.ImageList.Count)
                            {
                                if (fc.PageNum > 1 && (maxScroll - scrollSize >= 0))
                                {
                                    if (maxScroll >= ImageList.Count * incrSize + 8)
                                    {
                                        if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                        {
                                            vScrollBar1.Value = maxScroll - scrollSize;
                                        }
                                        else
                                        {
                                            hScrollBar1.Value = maxScroll - scrollSize;
                                        }
                                        visStartIndex = this.ImageList.Count - numPanelsToDraw;
                                    }
                                }
                                else
                                {
                                    if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                    {
                                        vScrollBar1.Value = 0;
                                    }
                                    else
                                    {
                                        hScrollBar1.Value = 0;
                                    }
                                    visStartIndex = 0;
                                }
                            }
                            else if (fc.PageNum - 2 > 0)
                            {
                                if ((fc.PageNum - 1 < visStartIndex) || (fc.PageNum - 1) > visEndIndex)
                                {
                                    if (fc.PageNum - 2 + numPanelsToDraw > this.ImageList.Count)
                                    {
                                        if (maxScroll - 8 - scrollSize >= 0)
                                        {
                                            if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                                vScrollBar1.Value = maxScroll - 8 - scrollSize;
                                            else
                                                hScrollBar1.Value = maxScroll - 8 - scrollSize;
                                        }
                                        else if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                            vScrollBar1.Value = 0;
                                        else
                                            hScrollBar1.Value = 0;
                                        visStartIndex = ImageList.Count - numPanelsToDraw;

                                    }
                                    else
                                    {
                                        visStartIndex = (fc.PageNum - 1);
                                        if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                            vScrollBar1.Value = (fc.PageNum - 2) * incrSize;
                                        else
                                            hScrollBar1.Value = (fc.PageNum - 2) * incrSize;
                                    }
                                }
                                else if (fc.PageNum < visStartIndex)
                                {
                                    visStartIndex = fc.PageNum;
                                }
                                else if (fc.PageNum > visEndIndex)
                                {
                                    visStartIndex += fc.PageNum - visEndIndex;
                                    if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                        vScrollBar1.Value = (visStartIndex) * incrSize;
                                    else
                                        hScrollBar1.Value = (visStartIndex) * incrSize;
                                }
                            }
                            else
                            {
                                // Pages 1 and 2 return the view to the top.
                                visStartIndex = 0;
                                if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                                    vScrollBar1.Value = 0;
                                else
                                    hScrollBar1.Value = 0;
                            }
                        }
                        else
                            visStartIndex = 0;

                    }
                    else if (this.scrolling == FilmStrip50.ScrollDirection.VERTICAL_ONLY)
                    {
                        // A cell inside the range whose bottom reaches past the control's Bottom
                        // moves the view by one cell.
                        if (fc.DrawingRect.Bottom > this.Bottom)
                        {
                            visStartIndex++;
                            vScrollBar1.Value += incrSize;
                        }
                    }
                    else
                    {
                        if (fc.DrawingRect.Right > this.Right)
                        {
                            visStartIndex++;
                            hScrollBar1.Value += incrSize;
                        }
                    }
                }
                else
                    this.hasChanged = true;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        #endregion #FilmStripViewerEvents

        #endregion #Methods

        #endregion #DesignGoodies
    }
}

/*
 * Shows a strip of thumbnail items in one column or one row, each a FilmStripViewerItem placed as
 * a child control with iPadding pixels between them. Items are appended or inserted through
 * addImage, with add and PopulateFilmStrip routing calls onto the UI thread first, and each new
 * item is positioned next to the last child and numbered by its place in Controls. HookItem
 * subscribes the viewer to every item event, so the item handlers re-raise the viewer's own events
 * with the same sender and arguments. The _scrolling value picks the layout axis for PlaceFirst,
 * PlaceAfter, redraw and MakeActivePanelVisible. Selection and current marks live on the items,
 * and MoveNext and SetCurrentPanel move them and scroll the view.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using NordeDor.ElviLio.Properties;

namespace NordeDor.ElviLio.Client
{
    public partial class FilmStripViewer : Panel
    {
        /// <summary>
        /// A parameterless bool delegate with the same shape as the abort callback that
        /// Image.GetThumbnailImage takes; the callback field below is typed with the System.Drawing
        /// delegate instead.
        /// </summary>
        [System.SerializableAttribute()]
        public delegate bool GetThumbnailImageAbort();

        /// <summary>
        /// Matches add(Image, string, Guid, bool), so Invoke can run that same method again on the
        /// UI thread.
        /// </summary>
        private delegate void addInvoke(System.Drawing.Image img,
            string caption, System.Guid id, bool isPN);
        /// <summary>
        /// Has the shape of the four-argument addImage overload, returning the item it creates.
        /// </summary>
        private delegate FilmStripViewerItem addImageInvoke(System.Drawing.Image img,
            string caption, System.Guid id, bool isPN);
        /// <summary>
        /// Matches the indexed addImage overload; add(int, ...) wraps that method in this delegate
        /// when isThreaded is true.
        /// </summary>
        private delegate FilmStripViewerItem addImageAtInvoke(int index, System.Drawing.Image img,
            string caption, System.Guid id, bool isNew);

        /// <summary>
        /// A new Guid per instance, readable through ID and never reassigned after construction.
        /// </summary>
        private Guid _id;
        /// <summary>
        /// Chooses the layout axis; only horizontalOnly and verticalOnly make redraw move items,
        /// and every value other than verticalOnly makes PlaceFirst and PlaceAfter lay items out in
        /// a row.
        /// </summary>
        private DScrollType _scrolling;
        /// <summary>
        /// Kept apart from the control's own Dock property; MoveNext reads it through MyDockStyle
        /// to pick how far ahead to scroll.
        /// </summary>
        private DockStyle _dockStyle;
        /// <summary>
        /// Gap in pixels between items and before the first item in redraw; each constructor sets
        /// it to 5.
        /// </summary>
        public int iPadding;
        /// <summary>
        /// HookItem passes inSes and isMod to each new item's context menu;
        /// SetContextMenuSessionState updates both and pushes them to existing items.
        /// </summary>
        public bool inSes;
        public bool isMod;
        /// <summary>
        /// Passed into each new item's constructor and copied onto it in HookItem; when true, a
        /// single click keeps exactly one item selected.
        /// </summary>
        private bool _isPreparedNotes;
        /// <summary>
        /// While true, MakeActivePanelVisible returns without scrolling.
        /// </summary>
        private bool _removingPanelHistory;
        /// <summary>
        /// Handed to GetThumbnailImage as its abort callback in PopulateFilmStrip.
        /// </summary>
        public System.Drawing.Image.GetThumbnailImageAbort callback;

        public FilmStripViewer()
        {
            InitializeComponent();
            _id = Guid.NewGuid();
            // With UserPaint, AllPaintingInWmPaint and DoubleBuffer set, the control draws itself
            // in WM_PAINT without a separate background erase and through an off-screen buffer,
            // which cuts flicker while items move.
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
            // Set after InitializeComponent, so it replaces the White background chosen there.
            BackColor = Color.LightGray;
            // Assigns the field rather than the scrolling property, so no scrollbar switching or
            // redraw runs during construction.
            _scrolling = DScrollType.verticalOnly;
            iPadding = 5;
            AutoScroll = true;
        }

        /// <summary>
        /// Same setup as the default constructor, plus storing the owner handle, which nothing here
        /// reads except the FilmStripOwner getter.
        /// </summary>
        public FilmStripViewer(IntPtr fsOwner)
        {
            InitializeComponent();
            _id = Guid.NewGuid();
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
            FilmStripOwner = fsOwner;
            BackColor = Color.LightGray;
            _scrolling = DScrollType.verticalOnly;
            iPadding = 5;
            AutoScroll = true;
        }

        /// <summary>
        /// Also seeds inSes and isMod, so items added later get these context menu states through
        /// HookItem.
        /// </summary>
        public FilmStripViewer(IntPtr fsOwner, bool inSession, bool isMod)
        {
            InitializeComponent();
            _id = Guid.NewGuid();
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
            FilmStripOwner = fsOwner;
            inSes = inSession;
            this.isMod = isMod;
            BackColor = Color.LightGray;
            _scrolling = DScrollType.verticalOnly;
            iPadding = 5;
            AutoScroll = true;
        }

        public DScrollType scrolling
        {
            get { return _scrolling; }
            set
            {
                _scrolling = value;
                switch (_scrolling)
                {
                    // With noScroll, AutoScroll and both bars are turned off, and redraw has no
                    // case for it, so items keep their current positions.
                    case DScrollType.noScroll:
                        AutoScroll = false;
                        VScroll = false;
                        HScroll = false;
                        break;
                    case DScrollType.horizontalOnly:
                        VScroll = false;
                        HScroll = true;
                        AutoScroll = true;
                        break;
                    case DScrollType.verticalOnly:
                        HScroll = false;
                        VScroll = true;
                        AutoScroll = true;
                        break;
                    // Any other value leaves the bar flags as they were and only keeps AutoScroll
                    // on.
                    default:
                        AutoScroll = true;
                        break;
                }
                // Lays every item out again along the newly chosen axis.
                redraw();
            }
        }

        public Guid ID
        {
            get { return _id; }
        }

        /// <summary>
        /// The item MakeActivePanelVisible measures; before anything assigns it, it holds the
        /// unattached item created with the field.
        /// </summary>
        public FilmStripViewerItem ActivePanel
        {
            get { return _activePanel; }
            set { _activePanel = value; }
        }

        public bool IsPreparedNotes
        {
            get { return _isPreparedNotes; }
            set { _isPreparedNotes = value; }
        }

        public bool removingPanelHistory
        {
            get { return _removingPanelHistory; }
            set { _removingPanelHistory = value; }
        }

        public IntPtr FilmStripOwner
        {
            get { return _filmStripOwner; }
            set { _filmStripOwner = value; }
        }

        /// <summary>
        /// Affects only items created afterwards and thumbnails made by PopulateFilmStrip; existing
        /// items keep their size. The starting size is 115 by 90.
        /// </summary>
        public Size imgSize
        {
            get { return new Size(_nImgWidth, _nImgHeight); }
            set
            {
                _nImgHeight = value.Height;
                _nImgWidth = value.Width;
            }
        }

        public DockStyle MyDockStyle
        {
            get { return _dockStyle; }
            set { _dockStyle = value; }
        }

        /// <summary>
        /// renumbers the captions in display order
        /// </summary>
        private void UpdateCaptions()
        {
            // Caption is the child index plus one, so captions follow Controls order: after an
            // insert at index 1 among three items, the four captions read 1 to 4.
            for (int i = 0; i < Controls.Count; ++i)
                ((FilmStripViewerItem)Controls[i]).Caption = Convert.ToString(i + 1);
        }

        /// <summary>
        /// marks the panel with the given number as current
        /// </summary>
        /// <param name="pNum"></param>
        public void SetCurrentPanel(short pNum)
        {
            // Clears only the first item found marked current, then stops.
            foreach (FilmStripViewerItem item in Controls)
            {
                if (item.isCurrent)
                {
                    item.isCurrent = false;
                    break;
                }
            }

            // pNum is compared with caption text, so it is a one-based number. With 5 items, pNum
            // 3 marks the item captioned "3", pNum 5 falls to the branch below and marks the last
            // child, and pNum 6 or more marks nothing.
            if (Controls.Count > 0 && Controls.Count > pNum)
            {
                foreach (FilmStripViewerItem item in Controls)
                {
                    if (item.Caption == pNum.ToString())
                    {
                        item.isCurrent = true;
                        _activePanel = item;
                        // Setting _activePanel before this call matters, since
                        // MakeActivePanelVisible scrolls using that item's bounds.
                        MakeActivePanelVisible(int.Parse(item.Caption));
                        break;
                    }
                }
            }
            else if (Controls.Count > 0 && Controls.Count == pNum)
            {
                FilmStripViewerItem last = (FilmStripViewerItem)Controls[Controls.Count - 1];
                last.isCurrent = true;
                _activePanel = last;
                MakeActivePanelVisible(Controls.Count - 1);
            }
        }

        /// <summary>
        /// Both short overloads pass Guid.Empty, so items added through them all share that id.
        /// </summary>
        public FilmStripViewerItem addImage(Image img, bool isPN)
        {
            return addImage(img, string.Empty, Guid.Empty, isPN);
        }

        public FilmStripViewerItem addImage(Image img, string caption, bool isPN)
        {
            return addImage(img, caption, Guid.Empty, isPN);
        }

        /// <summary>
        /// appends an image to the end of the filmstrip
        /// </summary>
        public FilmStripViewerItem addImage(Image img, string caption, Guid id, bool isPN)
        {
            // The item gets the current thumbnail size, and its position is set before it is added
            // to Controls.
            FilmStripViewerItem item = new FilmStripViewerItem(new Size(_nImgWidth, _nImgHeight), img, caption, IsPreparedNotes);
            // The new caption is the last caption plus one, so the last caption must parse as an
            // integer: a last caption of "4" gives "5". Only an item added to an empty strip
            // starts selected.
            if (Controls.Count > 0)
            {
                FilmStripViewerItem last = (FilmStripViewerItem)Controls[Controls.Count - 1];
                PlaceAfter(item, last);
                item.Caption = (int.Parse(last.Caption) + 1).ToString();
                item.Selected = false;
            }
            else
            {
                PlaceFirst(item);
                item.Caption = Resources.Number1;
                item.Selected = true;
            }
            // Added after its position is set, so it appears in place rather than at the origin.
            Controls.Add(item);
            item.id = id;
            item.Visible = true;
            // Without this the viewer would not re-raise the item's events.
            HookItem(item);
            return item;
        }

        /// <summary>
        /// replaces or inserts an image at a one based position, or appends it
        /// </summary>
        public FilmStripViewerItem addImage(int indx, Image img, string caption, Guid id, bool isNew)
        {
            FilmStripViewerItem item = new FilmStripViewerItem(new Size(_nImgWidth, _nImgHeight), img, caption, IsPreparedNotes);
            item.id = id;
            // indx is one-based. Within the count, isNew false replaces the image and id of the
            // item at indx - 1, throws away the fresh item and returns the existing one, which
            // needs no new hook. isNew true inserts the new item at that place. An indx past the
            // count appends, like the four-argument overload.
            if (indx <= Controls.Count)
            {
                if (!isNew)
                {
                    FilmStripViewerItem existing = (FilmStripViewerItem)Controls[indx - 1];
                    existing.Image = img;
                    existing.id = id;
                    item.Dispose();
                    return existing;
                }
                else
                {
                    // Add puts the item last, SetChildIndex moves it to indx - 1, redraw then
                    // places every item by child order and UpdateCaptions renumbers them all. With
                    // 3 items and indx 2, the new item becomes the second and captions run 1 to 4.
                    Controls.Add(item);
                    Controls.SetChildIndex(item, indx - 1);
                    redraw();
                    UpdateCaptions();
                }
            }
            else
            {
                if (Controls.Count > 0)
                {
                    FilmStripViewerItem last = (FilmStripViewerItem)Controls[Controls.Count - 1];
                    PlaceAfter(item, last);
                    item.Caption = (int.Parse(last.Caption) + 1).ToString();
                }
                else
                {
                    PlaceFirst(item);
                    item.Caption = Resources.Number1;
                }
                Controls.Add(item);
            }
            item.id = id;
            // Unlike the four-argument overload, even an item placed first here starts unselected.
            item.Selected = false;
            item.Visible = true;
            HookItem(item);
            return item;
        }

        /// <summary>
        /// Uses last's current location, which already includes the scroll offset. For a column,
        /// last at Top 95 with Height 90 and padding 5 puts the new item at Top 190 with the same
        /// Left.
        /// </summary>
        private void PlaceAfter(FilmStripViewerItem item, FilmStripViewerItem last)
        {
            if (scrolling == DScrollType.verticalOnly)
            {
                item.Top = last.Top + last.Height + iPadding;
                item.Left = last.Location.X;
            }
            else
            {
                item.Left = last.Left + last.Width + iPadding;
                item.Top = last.Location.Y;
            }
        }

        /// <summary>
        /// A column starts at (5, 0) and a row at (0, 5); resetting the scroll keeps later items
        /// aligned from the origin.
        /// </summary>
        private void PlaceFirst(FilmStripViewerItem item)
        {
            if (scrolling == DScrollType.verticalOnly)
            {
                item.Top = 0;
                item.Left = 5;
            }
            else
            {
                item.Left = 0;
                item.Top = 5;
            }
            AutoScrollPosition = new Point(0, 0);
        }

        /// <summary>
        /// Called once for each newly created item; the replace path of the indexed addImage
        /// returns before reaching it, so an existing item is never subscribed twice.
        /// </summary>
        private void HookItem(FilmStripViewerItem item)
        {
            item.ContextMenuSessionState(inSes, isMod);
            item.raise_dClick += new FilmStripViewerEventHandler(item_dClick);
            item.raise_sClick += new FilmStripViewerEventHandler(item_sClick);
            item.raise_PNInsertPanel += new FilmStripViewerEventHandler(item_PNInsertPanel);
            item.raise_CutPanelAt += new FilmStripViewerEventHandler(item_CutPanelAt);
            item.raise_Copy += new FilmStripViewerEventHandler(item_Copy);
            item.raise_Paste += new FilmStripViewerEventHandler(item_Paste);
            item.raise_InsertPanelBefore += new FilmStripViewerEventHandler(item_InsertPanelBefore);
            item.raise_InsertPanelAfter += new FilmStripViewerEventHandler(item_InsertPanelAfter);
            item.raise_ClearPanel += new FilmStripViewerEventHandler(item_ClearPanel);
            item.raise_Delete += new FilmStripViewerEventHandler(item_Delete);
            item.IsPreparedNotes = IsPreparedNotes;
        }

        /// <summary>
        /// adds an image, marshalling to the UI thread when needed
        /// </summary>
        public void add(Image img, string caption, Guid id, bool isPN)
        {
            // InvokeRequired is true when called from a thread other than the one that created the
            // control. Invoke then runs add again on the UI thread and waits, and that second pass
            // reaches addImage. The item addImage returns is not passed back.
            if (InvokeRequired)
            {
                Invoke(new addInvoke(add), new object[] { img, caption, id, isPN });
                return;
            }
            addImage(img, caption, id, isPN);
        }

        public void add(int index, Image img, string caption, Guid id, bool isNew, bool isThreaded)
        {
            // The caller decides: isThreaded true always goes through Invoke without checking
            // InvokeRequired, and the created item is not returned.
            if (isThreaded)
            {
                object[] args = new object[] { index, img, caption, id, isNew };
                Invoke(new addImageAtInvoke(addImage), args);
                return;
            }
            addImage(index, img, caption, id, isNew);
        }

        /// <summary>
        /// removes the item with the given id, unless it is the only one
        /// </summary>
        /// <param name="itemId"></param>
        public void removeImage(string itemId)
        {
            // When exactly one item exists, nothing is removed. Ids are compared in their default
            // string form, and only the first match is removed and disposed.
            if (Controls.Count != 1)
            {
                ResumeLayout(false);
                for (int i = 0; i < Controls.Count; ++i)
                {
                    FilmStripViewerItem item = (FilmStripViewerItem)Controls[i];
                    if (item.id.ToString() == itemId)
                    {
                        Controls.Remove(item);
                        item.Dispose();
                        break;
                    }
                }
                // redraw closes the gap left by the removed item, then the captions are renumbered
                // so they stay consecutive.
                redraw();
                ResumeLayout(true);
                UpdateCaptions();
            }
        }

        /// <summary>
        /// Returns the first item whose id matches and leaves item unchanged when none does; with
        /// Guid.Empty, the first item added without an id is returned.
        /// </summary>
        public bool getFilmStripViewerItem(Guid id, ref FilmStripViewerItem item)
        {
            foreach (FilmStripViewerItem candidate in Controls)
            {
                if (candidate.id == id)
                {
                    item = candidate;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// lays the items out again
        /// </summary>
        public void redraw()
        {
            // Places items in child order, starting one padding in and adding AutoScrollPosition,
            // which is zero or negative, so positions are in visible client coordinates. In a
            // column scrolled by 100 with padding 5 and heights 90, the tops come out -95, 0 and
            // 95.
            int x = 0;
            int y = 0;
            foreach (FilmStripViewerItem item in Controls)
            {
                switch (_scrolling)
                {
                    case DScrollType.horizontalOnly:
                        item.Top = y + iPadding + AutoScrollPosition.Y;
                        item.Left = x + iPadding + AutoScrollPosition.X;
                        x += iPadding + item.Width;
                        break;
                    case DScrollType.verticalOnly:
                        item.Top = y + iPadding + AutoScrollPosition.Y;
                        item.Left = x + iPadding + AutoScrollPosition.X;
                        // Resetting x keeps a column at the same left edge.
                        x = 0;
                        y += item.Height + iPadding;
                        break;
                }
            }
        }

        public void clearViewer()
        {
            // Disposing a child control also removes it from its parent's Controls, so counting
            // down keeps the remaining indexes valid.
            for (int i = Controls.Count - 1; i >= 0; --i)
                Controls[i].Dispose();
            Controls.Clear();
            redraw();
        }

        /// <summary>
        /// event code for the FilViewItem
        /// </summary>
        #region items events call the viewers events with the same args
        void item_dClick(object sender, FilmStripViewerEventArgs e)
        {
            // Forwards the double click, then leaves the clicked item unselected.
            if (raise_dClick != null)
                raise_dClick(sender, e);
            ((FilmStripViewerItem)sender).Selected = false;
        }

        void item_sClick(object sender, FilmStripViewerEventArgs e)
        {
            // In prepared-notes mode a click leaves exactly one item selected; otherwise the
            // clicked item is left unselected. Listeners are told after the selection changes.
            if (IsPreparedNotes)
            {
                foreach (FilmStripViewerItem item in Controls)
                {
                    if (item.Selected)
                        item.Selected = false;
                }
                ((FilmStripViewerItem)sender).Selected = true;
            }
            else
                ((FilmStripViewerItem)sender).Selected = false;
            if (raise_sClick != null)
                raise_sClick(sender, e);
        }

        /// <summary>
        /// This and the handlers below re-raise the item's request unchanged, so subscribers to the
        /// viewer do the actual work.
        /// </summary>
        void item_PNInsertPanel(object sender, FilmStripViewerEventArgs e)
        {
            raise_PNInsertPanel(sender, e);
        }

        void item_CutPanelAt(object sender, FilmStripViewerEventArgs e)
        {
            raise_CutPanelAt(sender, e);
        }

        void item_Copy(object sender, FilmStripViewerEventArgs e)
        {
            raise_Copy(sender, e);
        }

        void item_Paste(object sender, FilmStripViewerEventArgs e)
        {
            raise_Paste(sender, e);
        }

        void item_InsertPanelBefore(object sender, FilmStripViewerEventArgs e)
        {
            raise_InsertPanelBefore(sender, e);
        }

        void item_InsertPanelAfter(object sender, FilmStripViewerEventArgs e)
        {
            raise_InsertPanelAfter(sender, e);
        }

        void item_ClearPanel(object sender, FilmStripViewerEventArgs e)
        {
            raise_ClearPanel(sender, e);
        }

        void item_Delete(object sender, FilmStripViewerEventArgs e)
        {
            raise_Delete(sender, e);
        }
        #endregion items events call the viewers events with the same args
#pragma warning restore 1591

        /// <summary>
        /// menu sensitive 
        /// </summary>
        /// <param name="inSession"></param>
        /// <param name="isMod"></param>
        public void SetContextMenuSessionState(bool inSession, bool isMod)
        {
            // Stored for items created later, and applied at once to every existing item.
            inSes = inSession;
            this.isMod = isMod;
            foreach (FilmStripViewerItem item in Controls)
                item.ContextMenuSessionState(inSession, isMod);
        }

        /// <summary>
        /// what is current?
        /// </summary>
        /// <param name="_WksID"></param>
        public void isCurrent(Guid _WksID)
        {
            // Unlike SetCurrentPanel, this leaves any other current mark and ActivePanel as they
            // are, and marks only the first item with the matching id.
            foreach (FilmStripViewerItem item in Controls)
            {
                if (item.id == _WksID)
                {
                    item.isCurrent = true;
                    break;
                }
            }
        }

        /// <summary>
        /// adds another image
        /// </summary>
        /// <param name="theBmp"></param>
        /// <param name="myGuid"></param>
        public void PopulateFilmStrip(Bitmap theBmp, Guid myGuid)
        {
            // The thumbnail is made at the current imgSize; the empty caption is replaced by the
            // sequence number when addImage places the item.
            Image thbImg = theBmp.GetThumbnailImage(this._nImgWidth, this._nImgHeight, callback, IntPtr.Zero);
            add(thbImg, "", myGuid, _isPreparedNotes);
        }

        /// <summary>
        /// moves the next panel over
        /// </summary>
        public void MoveNext()
        {
            // Takes the first selected item, unselects it, marks it HasBeenAdded, and selects the
            // next one with a tooltip. With 10 items and index 4 selected, index 5 is selected and
            // indexes 4 then 7 are scrolled into view; with index 8 selected, index 9 is selected
            // and scrolled to. When the last item is selected, it is only unselected.
            if (MyDockStyle != System.Windows.Forms.DockStyle.None)
            {
                #region Z-Order UP/DOWN
                for (int i = 0; i < Controls.Count; ++i)
                {
                    if (((FilmStripViewerItem)Controls[i]).Selected)
                    {
                        ((FilmStripViewerItem)Controls[i]).Selected = false;
                        ((FilmStripViewerItem)Controls[i]).HasBeenAdded = true;
                        if (i < (Controls.Count - 1))
                        {
                            ((FilmStripViewerItem)Controls[i + 1]).Selected = true;
                            nextIn.SetToolTip(((FilmStripViewerItem)Controls[i + 1]), Resources.NextPanel);
                            // Keeps the tooltip shown for 5000 milliseconds.
                            nextIn.AutoPopDelay = 5000;

                            ScrollableControl sctl = this as ScrollableControl;
                            if (i + 3 < Controls.Count)
                            {
                                sctl.SuspendLayout();
                                sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i]));
                                sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i + 3]));
                                sctl.ResumeLayout();
                            }
                            else
                            {
                                sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[Controls.Count - 1]));
                            }
                        }
                        break;
                    }
                }
                #endregion Z-Order UP/DOWN
            }   
            else
            { 
                // When the control is undocked and shorter than this height, it scrolls only the
                // old and the new item into view; otherwise it does the same three-ahead scrolling
                // as the docked branch.
                if (this.Height < 379)
                {
                    #region Z-Order UP/DOWN
                    for (int i = 0; i < Controls.Count; ++i)
                    {
                        if (((FilmStripViewerItem)Controls[i]).Selected)
                        {
                            ((FilmStripViewerItem)Controls[i]).Selected = false;
                            ((FilmStripViewerItem)Controls[i]).HasBeenAdded = true;
                            if (i < (Controls.Count - 1))
                            {
                                ((FilmStripViewerItem)Controls[i + 1]).Selected = true;
                                nextIn.SetToolTip(((FilmStripViewerItem)Controls[i + 1]), Resources.NextPanel);
                                nextIn.AutoPopDelay = 5000;
                                ScrollableControl sctl = this as ScrollableControl;
                                sctl.SuspendLayout();
                                sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i]));
                                sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i + 1]));
                                sctl.ResumeLayout();
                            }
                            break;
                        }
                    }
                    #endregion Z-Order UP/DOWN
                }
                else
                {
                    #region Z-Order UP/DOWN
                    for (int i = 0; i < Controls.Count; ++i)
                    {
                        if (((FilmStripViewerItem)Controls[i]).Selected)
                        {
                            ((FilmStripViewerItem)Controls[i]).Selected = false;
                            ((FilmStripViewerItem)Controls[i]).HasBeenAdded = true;
                            if (i < (Controls.Count - 1))
                            {
                                ((FilmStripViewerItem)Controls[i + 1]).Selected = true;
                                nextIn.SetToolTip(((FilmStripViewerItem)Controls[i + 1]), Resources.NextPanel);
                                nextIn.AutoPopDelay = 5000;

                                ScrollableControl sctl = this as ScrollableControl;
                                if (i + 3 < Controls.Count)
                                {
                                    sctl.SuspendLayout();
                                    sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i]));
                                    sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[i + 3]));
                                    sctl.ResumeLayout();
                                }
                                else
                                {
                                    sctl.ScrollControlIntoView(((FilmStripViewerItem)Controls[Controls.Count - 1]));
                                }
                            }
                            break;
                        }
                    }
                    #endregion Z-Order UP/DOWN
                }
            }
        }

        /// <summary>
        /// makes the active panel show in the visible part of the filmstrip
        /// </summary>
        /// <param name="pNum"></param>
        public void MakeActivePanelVisible(int pNum)
        {
            // Works from _activePanel's present bounds: the view scrolls only when that item
            // reaches past the far edge or starts before the near edge, and is left alone when the
            // item is already fully shown.
            if (!_removingPanelHistory)
            {
                int height = 0;

                ScrollableControl sctl = this as ScrollableControl;
                if (scrolling == DScrollType.verticalOnly)
                {
                    height = this.Height;
                    int scoller = sctl.Height;

                    int startingPos = _activePanel.Top;
                    int endPos = _activePanel.Bottom;

                    if (endPos > height)
                    {
                        // Adding minus AutoScrollPosition.Y turns the item's bottom into content
                        // coordinates. When that equals the full content height, the item is the
                        // last one, and the scroll is set to that value, which the control limits
                        // to its maximum.
                        if ((endPos + (sctl.AutoScrollPosition.Y * -1)) == sctl.DisplayRectangle.Height)
                        {

                            sctl.AutoScrollPosition = new Point(0, endPos + (sctl.AutoScrollPosition.Y * -1));
                        }
                        else
                        {
                            // DisplayRectangle.Height minus DisplayRectangle.Bottom is the current
                            // scroll offset, so this scrolls on by the overshoot. A 300 high view
                            // scrolled 100 with the item's bottom at 350 scrolls to 150.
                            sctl.AutoScrollPosition = new Point(0, (sctl.DisplayRectangle.Height - sctl.DisplayRectangle.Bottom) + (endPos - height));
                        }
                        return;
                    }

                    if (startingPos < 0)
                    {
                        // DisplayRectangle.Top is minus the offset, so this sets the offset plus
                        // the item's top. An offset of 200 with the top at -40 scrolls to 160,
                        // putting the item at the top edge.
                        sctl.AutoScrollPosition = new Point(0, (sctl.DisplayRectangle.Top - startingPos) * -1);
                        return;
                    }
                }
                else
                {
                    // The same steps along the horizontal axis, using widths and X positions in
                    // place of heights and Y.
                    height = this.Width;
                    int scoller = sctl.Width;

                    int startingPos = _activePanel.Left;
                    int endPos = _activePanel.Right;

                    if (endPos > height)
                    {
                        if ((endPos + (sctl.AutoScrollPosition.X * -1)) == sctl.DisplayRectangle.Width)
                            sctl.AutoScrollPosition = new Point(endPos + (sctl.AutoScrollPosition.X * -1), 0);
                        else
                            sctl.AutoScrollPosition = new Point(((sctl.DisplayRectangle.Width - sctl.DisplayRectangle.Right) + (endPos - height)), 0);
                        return;
                    }

                    if (startingPos < 0)
                    {
                        sctl.AutoScrollPosition = new Point((sctl.DisplayRectangle.Left - startingPos) * -1, 0);
                        return;
                    }
                }
            }
        }
    }
}

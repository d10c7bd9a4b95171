/*
 * Shows a scrollable strip or wrapping grid of image items, each tagged with a Guid, and keeps a
 * selection list that follows mouse clicks with Ctrl, Shift and right-button rules. Items enter
 * through addImage or the add wrapper, which runs it on the UI thread, and each new item's click,
 * mouse-down and resort events are routed back into this control. Every add, remove, resort and
 * clear re-sorts or re-lays out the items through redraw. redraw places them one after another in
 * list order and moves two thin spacer panels so that AutoScroll leaves padding past the last
 * item. The selectedValues list and each item's selected flag are updated together, and
 * SelectedValueChanged is raised after most selection changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NordeDor.Common;
using System.Drawing;
using System.Threading;
namespace NordeDor.ElviLio.Monitor
{
    public class ImageViewer : System.Windows.Forms.UserControl
    {
           /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Assigned directly in the constructor, so the property setter's VScroll and HScroll
        /// changes only happen when a caller sets scrolling.
        /// </summary>
        private ScrollType _scrolling;
        /// <summary>
        /// Kept in sorted order; its index order is the layout order used by redraw and the range
        /// used by Shift-click selection.
        /// </summary>
        private List<ImageViewerItem> _images;
        /// <summary>
        /// Scroll position recorded by the Scroll and MouseWheel handlers and reapplied in Paint.
        /// </summary>
        private Point _lastautoScrollPosition = new Point(0, 0);
        /// <summary>
        /// Also sizes the spacer panels, but only in the constructor, so a later change affects
        /// layout gaps and not the spacers' size.
        /// </summary>
        public int  iPadding;//distance between images both in height and width
        /// <summary>
        /// Holds the Guids of selected items, kept alongside each item's selected flag by the
        /// selection methods.
        /// </summary>
        public List<Guid> selectedValues;
        /// <summary>
        /// A 1-pixel-high spacer placed just past the last item so the horizontal scroll range
        /// includes trailing padding.
        /// </summary>
        private Panel _padRight;
        /// <summary>
        /// A 1-pixel-wide spacer placed below the last row so the vertical scroll range includes
        /// bottom padding.
        /// </summary>
        private Panel _padDown;
        /// <summary>
        /// Subscribed to an empty handler in the constructor, so raising it without a null check
        /// does not fail on a null delegate.
        /// </summary>
        public event ImageViewerEventHandler raise_click;
        public event ImageViewerEventHandler raise_dClick;

        public event EventHandler SelectedValueChanged;

        private int _nImgHeight;
        private int _nImgWidth;
        /// <summary>
        /// Anchor index for Shift-click range selection; it starts at 0 and is set by plain left
        /// clicks and Ctrl-left clicks.
        /// </summary>
        private int _lastSelectedIndex;
        public ImageViewer()
        {

            InitializeComponent();
            _images = new List<ImageViewerItem>();
            selectedValues = new List<Guid>();
            _scrolling = ScrollType.horizontalOnly;
            iPadding = 20;
            // The spacers are real child controls so that AutoScroll counts them when it works out
            // the scrollable area.
            _padRight = new Panel();
            _padDown = new Panel();
            _padDown.Height = iPadding;
            _padDown.Width = 1;
            _padRight.Width = iPadding;
            _padRight.Height = 1;
            this.Controls.Add(_padDown);
            this.Controls.Add(_padRight);
            _padRight.Location = new Point(0,0);
            _padDown.Location = new Point(0,0);
            this.AutoScroll = true;
            this.KeyDown += new KeyEventHandler(ImageViewer_KeyDown);
            this.MouseDown += new MouseEventHandler(ImageViewer_MouseDown);
            // These empty subscriptions keep both events non-null for the Invoke calls made
            // without checks.
            this.raise_click += new ImageViewerEventHandler(ImageViewer__click);
            this.raise_dClick += new ImageViewerEventHandler(ImageViewer__dClick);
            this.Scroll += new ScrollEventHandler(ImageViewer_Scroll);
            this.Paint += new PaintEventHandler(ImageViewer_Paint);
            this.MouseWheel += new MouseEventHandler(ImageViewer_MouseWheel);
        }

        /// <summary>
        /// Besides storing the mode, toggles the scroll bars: noScroll turns AutoScroll off, the
        /// single-axis modes hide the other bar, and any other value only turns AutoScroll on.
        /// </summary>
        public ScrollType scrolling
        {
            get { return _scrolling; }
            set 
            { 
                _scrolling = value;
                switch (_scrolling)
                {
                    case ScrollType.noScroll:
                        this.AutoScroll = false;
                        break;
                    case ScrollType.horizontalOnly:
                        this.VScroll = false;
                        this.HScroll = true;
                        this.AutoScroll = true;
                        break;
                    case ScrollType.verticalOnly:
                        this.HScroll = false;
                        this.VScroll = true;
                        this.AutoScroll = true;
                        break;
                    default:
                        this.AutoScroll = true;
                        break;

                }
            }
        }

        /// <summary>
        /// Read only when a new item is created, so changing it leaves existing items at their old
        /// size.
        /// </summary>
        public Size imgSize
        {
            get { return new Size(_nImgWidth, _nImgHeight);}
            set 
            { 
                _nImgHeight = value.Height;
                _nImgWidth = value.Width;
            }
        }

        public int Count
        {
            get { return _images.Count;}
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /*-------------------------------------------------------------
           ImageViewerItem AddImage
        ---------------------------------------------------------------
            Adds a new Image with its value and caption to the display
            Precondition:
                Image /Caption
            Postcondition:
                Image is added to the display and is returned
        -------------------------------------------------------------*/
        public ImageViewerItem addImage(Image img, string caption,Guid id,ContextMenu mnu)
        {
            // New items are created unselected and at the current imgSize; the Guid becomes their
            // Value used by every lookup and selection list.
            ImageViewerItem thumb = new ImageViewerItem(new Size(_nImgWidth, _nImgHeight), img, caption);
            this._images.Add(thumb);
            this.Controls.Add(thumb);
            thumb.Value = id;
            thumb.selected = false;
            thumb.Visible = true;
            thumb.raise_dClick += new ImageViewerEventHandler(item_dClick);
            thumb.raise_sClick +=new ImageViewerEventHandler(item_sClick);
            thumb.rasie_mDown +=new ImageViewerEventHandler(item_mDown);
            thumb.ContextMenu = mnu;
            // A resort request from an item re-sorts the list and lays it out again through
            // item_resortWks.
            thumb.resortWks+=new WksChanged(item_resortWks);
            // Uses the default comparer of ImageViewerItem, so the new item may land anywhere in
            // the list, which shifts later indexes including the Shift-click anchor.
            _images.Sort();
            this.redraw();
            return thumb;
        }

        private delegate ImageViewerItem AddImageCallback(Image img, string caption, Guid id, ContextMenu mnu);
        

        /*-------------------------------------------------------------
           void removeImage
        ---------------------------------------------------------------
            Remove an image from the display
            Precondition:
                itemId is a valid GUID string
            Postcondition:
                Image with that id is removed from the display
        -------------------------------------------------------------*/
        public void removeImage(string itemId)
        {
            int i;
            lock (_images)
            {
                // The loop stops right after a removal, so it never goes on indexing the shortened
                // list.
                for (i = 0; i < this._images.Count; i++)
                {
                    //convert each key to a GUID
                    ImageViewerItem thumb = this._images[i];
                    Guid key = thumb.Value;

                    //check if its a match
                    if (key.ToString() == itemId)
                    {
                        this._images.Remove(thumb);
                        this.selectedValues.Remove(thumb.Value);
                        this.Controls.Remove(thumb);
                        // The item is taken out of the list, the selection and the child controls
                        // before it is disposed, so no later layout or selection pass touches it.
                        thumb.Dispose();
                        break;
                    }
                }
            }
            redraw();
        }

        private delegate void RemoveImageCallback(string itemId);

        /*-------------------------------------------------------------
           void add
        ---------------------------------------------------------------
            Redefinition of addImage for the invoke method
        -------------------------------------------------------------*/
       
        public void add(Image img, string caption, Guid id, ContextMenu mnu)
        {
            object[] objArr = new object[] { img, caption, id, mnu };
            // Invoke runs addImage on the control's UI thread, blocks the caller until it finishes
            // and hands back nothing from the created item.
            this.Invoke(new AddImageCallback(this.addImage), objArr);

        }

        /*-------------------------------------------------------------
           void remove
        ---------------------------------------------------------------
            Redefinition of removeImage for the invoke method
        -------------------------------------------------------------*/
        public void remove(string strID)
        {
            object[] objArr = new object[] { strID };
            // Same blocking hand-off to the UI thread as add, for removeImage.
            this.Invoke(new RemoveImageCallback(this.removeImage), objArr);
        }

        /*-------------------------------------------------------------
           bool getImageViewerItem
        ---------------------------------------------------------------
            Retrieve image with a specific id
            Precondition:
                id is a valid GUID
            Postcondition:
                ImageViewerItem is found based on the id and returned,
                or the default ImageViewerItem, returns true if found,
                otherwise returns false
        -------------------------------------------------------------*/
        public bool getImageViewerItem(Guid id, out ImageViewerItem item)
        {
            // Returns the first item whose Value equals id; item stays null when none matches.
            item = null;
            foreach (var info in _images)
            {
                if (info.Value == id)
                {
                    item = info;
                    return true;
                }

            }
            return false;
        }

        /*-------------------------------------------------------------
           List<Guid> getImagesRefreshedBefore
        ---------------------------------------------------------------
            Find visible images whose last refresh time was before
                the dtCutoff 
            Precondition:
                DateTime
            Postcondition:
                Returns list of GUIDs which were last refreshed before
                the given cutoff, and are currently visible
        -------------------------------------------------------------*/
        public List<Guid> getImagesRefreshedBefore(DateTime dtCutoff,bool bGetOnlyVisible)
        {
            List<Guid> lsIDsRefreshedBeforeCutoff = new List<Guid>();
            foreach (var image in _images)
            {
                // Only items strictly older than the cutoff qualify; an item refreshed exactly at
                // dtCutoff is left out.
                if (image.LastRefreshed.CompareTo(dtCutoff) < 0)
                {
                    //if its in the visible area, add it to the list
                    if (!bGetOnlyVisible || (image.Bottom > 0 && image.Top < this.Height))
                    {
                        lsIDsRefreshedBeforeCutoff.Add(image.Value);
                    }
                    
                }

            }
            return lsIDsRefreshedBeforeCutoff;
        }
        
        /*-------------------------------------------------------------
           void redraw
        ---------------------------------------------------------------
            Redraws the images in the display
            Precondition:
                none
            Postcondition:
                Redraws the images that are in the display
        -------------------------------------------------------------*/
        public void redraw()
        {
            // lastRight and lastDown are the running right and bottom edges in unscrolled
            // coordinates; the AutoScrollPosition offset, which is zero or negative, is added only
            // when setting control positions.
            int lastRight = 0;
            int lastDown = 0;
            

            foreach (ImageViewerItem img in _images)
            {
                switch (_scrolling)
                {
                    case ScrollType.horizontalOnly:
                        // Items sit in one row, centred vertically; with iPadding 20 and items 100
                        // wide, Lefts are 20 and 140, and lastRight ends at 240 for two items.
                        img.Top = ((this.Height - img.Height) / 2) + lastDown;
                        img.Left = lastRight + this.iPadding + AutoScrollPosition.X;
                        lastRight = iPadding + lastRight + img.Width;
                        // Moving the spacer to the end of the row makes the scroll range reach
                        // past the last item, by the spacer's own width.
                        _padRight.Location = new Point(lastRight + this.AutoScrollPosition.X,0);
                        break;

                    case ScrollType.verticalOnly:
                        img.Top = lastDown + iPadding + AutoScrollPosition.Y;
                        img.Left = lastRight + iPadding + AutoScrollPosition.X;
                        _padDown.Top = lastDown + this.AutoScrollPosition.Y+ img.Height + iPadding;
                        _padRight.Left = lastRight + iPadding + img.Width;
                        // Wraps when one more item of the same width plus two paddings would reach
                        // the control's width: with Width 300, iPadding 20 and items 100 wide, the
                        // first item gives 120+100+40=260 and stays on the row, the second gives
                        // 240+140=380 and starts a new row.
                        if ((img.Right + img.Width + 2 * iPadding) >= this.Width)
                        {
                            lastRight = 0;
                            // Each row advances by the current item's height plus padding, so rows
                            // of items with different heights use the height of the item that
                            // ended the row.
                            lastDown = lastDown + img.Height + iPadding;
                        }
                        else
                            lastRight = iPadding + lastRight + img.Width;
                        break;

                    // noScroll and any other mode leave item positions as they are.
                    default:
                        break;
                }

            }
        }
        /*-------------------------------------------------------------
           void clearViewer
        ---------------------------------------------------------------
            Removes all images from the viewer
            Precondition:
                none
            Postcondition:
                Removes all images from the screen
        -------------------------------------------------------------*/
        public void clearViewer()
        {
            //remove all existing items

            try
            {
                 // Without a window handle the viewer is left untouched, since the UI-thread calls
                 // below need one.
                 if (IsHandleCreated)
                {
                    if (InvokeRequired)
                    {
                        // From a worker thread the whole clear is run again on the UI thread, and
                        // this call returns without doing anything itself.
                        this.Invoke(new System.Threading.ThreadStart(clearViewer));
                        return;
                    }
                    // Removes every child control except the spacers from the form first. The item
                    // objects are then disposed from the list one by one.
                    this.Invoke(new System.Threading.ThreadStart(clearControls));
                    // The items are already gone from Controls, so this loop only empties the list
                    // and disposes each item.
                    while (_images.Count > 0)
                    {
                        // get pointer to item
                        ImageViewerItem img = _images[0];

                        // remove from collections
                        _images.Remove(img);

                        // clear item from forms and all of its memory
                        img.Dispose();
                    }

                    _images.Clear();
                    selectedValues.Clear();

                    this.redraw();
                    
                }
            }
            catch (Exception error)
            {
                // Any exception ends the clear here and is not logged or passed on.
                error.ToString();
            }
        }

        //double click event
        private void item_dClick(object sender, ImageViewerEventArgs e)
        {
            // Outside listeners hear the double click before the selection changes, so they still
            // see the old selection.
            if (raise_dClick != null)
                raise_dClick.Invoke(sender, e);

            // A double click always leaves the clicked item as the only selection.
            this.ClearSelection();
            ((ImageViewerItem)sender).selected = true;
            selectedValues.Add(((ImageViewerItem)sender).Value);
            if (SelectedValueChanged != null)
                SelectedValueChanged.Invoke(this, new EventArgs());
        }

        //single click event
        private void item_sClick(object sender, ImageViewerEventArgs e){}

        //clear all controls
        private void clearControls()
        {
            // Clearing Controls also drops the spacers, so they are added back to keep the scroll
            // padding.
            this.Controls.Clear();
            this.Controls.Add(_padDown);
            this.Controls.Add(_padRight);
        }


        //mouse down event
        private void item_mDown(object sender, ImageViewerEventArgs e)
        {
            // The click is passed to listeners before the selection changes below.
            raise_click.Invoke((ImageViewerItem)sender, e);

            ImageViewerItem clickedThumb = (ImageViewerItem)sender;
            int itemIndex = this._images.IndexOf(clickedThumb);
            bool bSelectionChanged = false;
            // Matches Ctrl alone: Ctrl with Shift falls through to the right-button or plain-click
            // branches.
            if (e.modKeys == Keys.Control)
            {
                if (e.buttons == MouseButtons.Left)
                {
                    bSelectionChanged = true;
                    // Ctrl-left toggles just this item and makes it the new anchor, keeping the
                    // rest of the selection.
                    clickedThumb.selected = !clickedThumb.selected;
                    if (clickedThumb.selected)
                        selectedValues.Add(clickedThumb.Value);
                    else
                        selectedValues.Remove(clickedThumb.Value);
                    _lastSelectedIndex = itemIndex;
                }

            } else if (e.modKeys == Keys.Shift)
            {
                if (e.buttons == MouseButtons.Left)
                {
                    // Shift-left replaces the selection with the inclusive range between the
                    // anchor and the clicked index; with anchor 2 and a click on 5, items 2 to 5
                    // are selected, and the anchor stays at 2.
                    ClearSelection();

                    int endIndex = 0;
                    int startIndex = 0;

                    if (itemIndex == this._lastSelectedIndex)
                    {
                        startIndex = itemIndex;
                        endIndex = itemIndex;
                        bSelectionChanged = true;
                    }
                    else if (itemIndex < _lastSelectedIndex)
                    {
                        startIndex = itemIndex;
                        endIndex = _lastSelectedIndex;
                        bSelectionChanged = true;
                    }
                    else
                    {
                        startIndex = _lastSelectedIndex;
                        endIndex = itemIndex;
                        bSelectionChanged = true;
                    }

                    // The anchor may point past the end after items were removed, so the range is
                    // cut to the last index.
                    if (endIndex > this._images.Count - 1)
                        endIndex = _images.Count - 1;

                    if (bSelectionChanged)
                    {
                        for (int i = startIndex; i <= endIndex; i++)
                        {
                            if (i > this._images.Count - 1) break;

                            this._images[i].selected = true;
                            selectedValues.Add(this._images[i].Value);
                        }                     
                    }
                }
            }   
            else if (e.buttons == MouseButtons.Right)
            { 
                // Right-clicking an item that is already selected keeps the current
                // multi-selection, so a context menu applies to all of it.
                if (!clickedThumb.selected)
		        {			
                    ClearSelection();
                    clickedThumb.selected = true;
                    selectedValues.Add(clickedThumb.Value);
                    bSelectionChanged = true;
		        }
            }
            else
            {
                //if left click on an item that isn't the only selected item
                if ((selectedValues.Count != 1) || !clickedThumb.selected)
                {
                    ClearSelection();
                    clickedThumb.selected = true;
                    selectedValues.Add(clickedThumb.Value);
                    bSelectionChanged = true;
                    this._lastSelectedIndex = itemIndex;                        
                }
            }

            if (bSelectionChanged)
            {
                if (SelectedValueChanged != null)
                    SelectedValueChanged.Invoke(this, new EventArgs());
            }
        }
  
        /// <summary>
        /// Does nothing when the list is empty, so item flags are only reset when at least one Guid
        /// is recorded; raises no event itself.
        /// </summary>
        public void ClearSelection()
        {
            if (this.selectedValues.Count != 0)
            {
                this.selectedValues.Clear();
                foreach (ImageViewerItem sti in _images)
                {
                    sti.selected = false;
                }
            }
        }

        /// <summary>
        /// Rebuilds the selection from scratch in list order and always raises
        /// SelectedValueChanged, even for an empty viewer.
        /// </summary>
        public void SelectAll() 
        {
            this.selectedValues.Clear();
            foreach (ImageViewerItem sti in _images)
            {
                sti.selected = true;
                this.selectedValues.Add(sti.Value);
            }
            if (SelectedValueChanged != null)
                SelectedValueChanged.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// Adds to the current selection without clearing it; Contains keeps the Guid from being
        /// listed twice, and the event fires only when an item matched.
        /// </summary>
        public void SelectItem(Guid _WksID)
        {
            bool foundIt = false;
            foreach (ImageViewerItem sti in _images) 
            {
                if (sti.Value == _WksID)
                {
                    sti.selected = true;
                    if (!this.selectedValues.Contains(sti.Value))
                        this.selectedValues.Add(sti.Value);
                    foundIt = true;
                }

            }
            if (foundIt && SelectedValueChanged != null)
                SelectedValueChanged.Invoke(this, new EventArgs());
        }

        private void InitializeComponent()
        {
            // 
            // ImageViewer
            // 
            this.BackColor = System.Drawing.Color.White;
            this.Name = "ImageViewer";
            this.Click +=new EventHandler(ImageViewer_Click);
        }

        /// <summary>
        /// A click on the background without Ctrl or Shift clears the selection and raises
        /// SelectedValueChanged even if nothing had been selected.
        /// </summary>
        void ImageViewer_Click(object sender, EventArgs e)
        {
            if (Control.ModifierKeys != Keys.Control &&
                Control.ModifierKeys != Keys.Shift)
            {
                ClearSelection();
                if (SelectedValueChanged != null)
                    SelectedValueChanged.Invoke(this, new EventArgs());
            }

            // Passes the current modifier keys and mouse buttons, read at the time of the click,
            // to listeners.
            raise_click.Invoke(this, new ImageViewerEventArgs(ModifierKeys, MouseButtons));
        }

        void ImageViewer_KeyDown(object sender, KeyEventArgs e)
        {
        }

        void ImageViewer_MouseDown(object sender, MouseEventArgs e)
        {
            // A right click on the background clears the selection and reports the change.
            if (e.Button == MouseButtons.Right)
            {
                if(this.selectedValues != null)
                {
                    this.ClearSelection();
                    if (this.selectedValues != null && SelectedValueChanged != null)
                    {
                        this.SelectedValueChanged.Invoke(this, new EventArgs());
                    }
                }
            }
        }

        void ImageViewer__click(object sender, ImageViewerEventArgs e)
        { }

        void ImageViewer__dClick(object sender, ImageViewerEventArgs e)
        { }

        /// <summary>
        /// An item asked for a new position, so the list is re-sorted and laid out again.
        /// </summary>
        void item_resortWks(object sender, EventArgs e)
        {
            _images.Sort();
            redraw();
        }
        
        void ImageViewer_Paint(object sender, PaintEventArgs e)
        { 
            // When the current position differs from the recorded one, it is set back, so position
            // changes not made by the scroll bars or wheel are undone on the next paint.
            if(_lastautoScrollPosition != AutoScrollPosition)
                AutoScrollPosition = _lastautoScrollPosition;
        }

        void ImageViewer_Scroll(object sender, ScrollEventArgs e)
        {
            try
            {
                // Records the bar values as the position to restore in Paint; an exception is
                // logged and the old position is kept.
                _lastautoScrollPosition = new Point(this.HorizontalScroll.Value, this.VerticalScroll.Value);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return;
            }
        }

        void ImageViewer_MouseWheel(object sender, MouseEventArgs e)
        {
            try
            {
                // The wheel moves the view without a Scroll event here, so the position is
                // recorded in the same way.
                _lastautoScrollPosition = new Point(this.HorizontalScroll.Value,this.VerticalScroll.Value);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return;
            }
        }


    }
}

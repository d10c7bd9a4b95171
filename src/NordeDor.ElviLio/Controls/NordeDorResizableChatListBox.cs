/*
 * Displays a list of chat messages as an owner-drawn, scrolling panel, lets the user select and
 * copy them, and lays them out for printing. OnPaint asks OnMeasureItem for the height of any item
 * that lacks a valid one. It then sends only the items that overlap the client area to OnDrawItem
 * and sums all heights into AutoScrollMinSize. Both methods word-wrap the bold sender label, the
 * italic quote and the message line by line with MeasureString. When the parent window is not
 * active, a single gray notice replaces the whole list. Auto-scrolling relies on _lastVisible,
 * written while drawing and read by addingScroll and resizingScroll, together with a
 * needScrollToBottom flag that the next paint turns into a one-shot ForceScroll tick. Printing
 * repeats the same wrapping: calculatePages counts pages, and PrintChatList is called once per
 * page with ref state so a chat cut off at a page bottom resumes on the next page.
 */
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Properties;
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Controls
{
    public class NordeDorResizableChatListBox : Panel
    {
        /// <summary>
        /// Win32 vertical scroll message number, kept beside SB_VERT for the scroll-bar interop
        /// below.
        /// </summary>
        private const int WM_VSCROLL = 277;

        /// <summary>
        /// Bar selector for the vertical scroll bar, the value GetScrollPos expects in nBar for
        /// that bar.
        /// </summary>
        private const uint SB_VERT = 1u;

        /// <summary>
        /// Holds whether Ctrl was down at the most recent key down or key up on this control.
        /// </summary>
        private bool _ctrlPress;

        /// <summary>
        /// One-shot timer started by setScroll. Its tick stops it first and then moves the vertical
        /// scroll bar to its maximum if a bottom scroll is pending.
        /// </summary>
        private System.Windows.Forms.Timer TimerScroll;

        /// <summary>
        /// One-shot timer started from OnPaint when a bottom scroll is pending. Its tick stops it
        /// and jumps AutoScrollPosition to the end of the content.
        /// </summary>
        private System.Windows.Forms.Timer ForceScroll;

        /// <summary>
        /// Set by addingScroll only when _lastVisible is true, and cleared by the next OnPaint,
        /// which starts ForceScroll. While it is set, OnDrawItem leaves _lastVisible unchanged, so
        /// drawing during the scroll cannot cancel it.
        /// </summary>
        private bool needScrollToBottom;

        /// <summary>
        /// Right-click menu. The constructor gives it a Copy item, and InitializeModeratorCopyAll
        /// may add Copy All and Save All. OnMouseDown shows it over the clicked item.
        /// </summary>
        private ContextMenu CopyMenu;

        /// <summary>
        /// Owns both timers, so disposing it in Dispose also disposes TimerScroll and ForceScroll.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// user32 import that returns the current position of the bar chosen by nBar for the window
        /// hWnd.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern int GetScrollPos(IntPtr hWnd, int nBar);

        /// <summary>
        /// Notice painted and measured in place of every chat while the parent window reports
        /// IsActive as false.
        /// </summary>
        private string _nonSessMsg = "The moderator has disabled the viewing of non-Session notebooks.";

        /// <summary>
        /// Raised only through OnSelectedIndexChanged from mouse clicks. Assigning SelectedIndex or
        /// SelectedChat does not raise it.
        /// </summary>
        public event EventHandler SelectedIndexChanged;

        /// <summary>
        /// Declared with the same name as Control.KeyUp, so it hides the inherited event for code
        /// that uses this type. OnKeyUp raises it with a new plain object as the sender, not this
        /// control.
        /// </summary>
        public event KeyEventHandler KeyUp;

        /// <summary>
        /// Builds the timers, paint styles and the Copy menu. Wrapping depends on the control
        /// width, so sizes and scroll range are recomputed on the paint that ResizeRedraw forces.
        /// </summary>
        public NordeDorResizableChatListBox()
        {
            this.InitializeComponent();
            // UserPaint and Opaque make OnPaint fully responsible for the background,
            // AllPaintingInWmPaint skips the separate erase step, and DoubleBuffer draws
            // off-screen so the full-list repaint does not flicker.
            this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.Opaque | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.DoubleBuffer, true);
            this.BackColor = System.Drawing.Color.White;
            // AutoScroll makes the panel show scroll bars sized from the AutoScrollMinSize value
            // that OnPaint sets after each full layout.
            this.AutoScroll = true;
            this.HScroll = false;
            this.CopyMenu = new ContextMenu();
            // Copy acts on the current selection through mnuCopy_Click, so it is the one item
            // every list gets.
            MenuItem item = new MenuItem(Resources.Copy);
            item.Click += new EventHandler(mnuCopy_Click);
            this.CopyMenu.MenuItems.Add(item);
        }

        /// <summary>
        /// Creates both timers under components, leaves their Interval at the WinForms default,
        /// hooks their Tick handlers, and sets a 300 by 50 minimum and a 300 by 100 starting size.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.TimerScroll = new System.Windows.Forms.Timer(this.components);
            this.ForceScroll = new System.Windows.Forms.Timer(this.components);
            base.SuspendLayout();
            this.TimerScroll.Tick += new EventHandler(this.TimerScroll_Tick);
            this.ForceScroll.Tick += new EventHandler(this.ForceScroll_Tick);
            this.MinimumSize = new System.Drawing.Size(300, 50);
            this.Size = new System.Drawing.Size(300, 100);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Adds the moderator-only Copy All and Save All items. It must run after the control has a
        /// parent, because with no parent nothing is added. Each call appends both items again, so
        /// a second call gives duplicates.
        /// </summary>
        public void InitializeModeratorCopyAll()
        {
            if (base.Parent != null && ((NordeDorChatWindow2)base.Parent).IsMonitorChat && ((NordeDorChatWindow2)base.Parent).Moderator)
            {
                // Copy All puts every chat on the clipboard in the same text form that Save All
                // writes to a file.
                MenuItem copyAllItem = new MenuItem(Resources.CopyAll);
                copyAllItem.Click += new EventHandler(mnuCopyAll_Click);
                this.CopyMenu.MenuItems.Add(copyAllItem);
                MenuItem saveAllItem = new MenuItem(Resources.SaveAllToFile);
                saveAllItem.Click += new EventHandler(this.mnuSaveToText_Click);
                this.CopyMenu.MenuItems.Add(saveAllItem);
            }
        }

        /// <summary>
        /// Releases the timers through components, then the three fonts and the context menu, which
        /// are created outside InitializeComponent and not owned by components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            if (disposing)
            {
                this.fontUserID.Dispose();
                this.fontMessage.Dispose();
                this.fontQuote.Dispose();
                this.CopyMenu.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Handles selection by mouse. A left click on the selected item clears the selection. A
        /// right click on it keeps the selection and opens the menu. A click on any other
        /// selectable item selects it, raises SelectedIndexChanged and, for a right click, opens
        /// the menu. Any exception is logged and shown in a message box.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            try
            {
                base.OnMouseDown(e);
                // Taking focus lets later key presses reach OnKeyDown and OnKeyUp on this control.
                this.Focus();
                int itemHit = this.GetItemHit(e.X, e.Y);
                // A click below the last item gives -1 from GetItemHit, so selection and menu are
                // left unchanged.
                if (itemHit == -1)
                {
                    return;
                }
                // Items with SendCode NoSend, drawn in blue, can never become selected and open no
                // menu.
                if (this.ChatList[itemHit].SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    return;
                }
                if (itemHit < 0)
                {
                    return;
                }
                // A second click on the item that is already selected toggles it off with the left
                // button only.
                if (this._selectedIndex == itemHit)
                {
                    if (e.Button == MouseButtons.Left)
                    {
                        this._selectedIndex = -1;
                        this.OnSelectedIndexChanged(new EventArgs());
                    }
                    // Repaints so the highlight follows the new selection state. With the right
                    // button the item stays selected while the menu is open.
                    this.Invalidate();
                    if (e.Button == MouseButtons.Right)
                    {
                        this.CopyMenu.Show(this, new System.Drawing.Point(e.X, e.Y));
                    }
                    return;
                }
                // Selecting a new item always raises SelectedIndexChanged, whichever mouse button
                // was used.
                this._selectedIndex = itemHit;
                this.OnSelectedIndexChanged(new EventArgs());
                this.Invalidate();
                if (e.Button == MouseButtons.Right)
                {
                    this.CopyMenu.Show(this, new System.Drawing.Point(e.X, e.Y));
                }
            }
            catch (Exception ex)
            {
                Common.Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// Raises the hidden KeyUp event before recording Ctrl, so handlers see _ctrlPress as it
        /// was before this key release.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            if (this.KeyUp != null)
            {
                this.KeyUp(new object(), e);
            }
            this._ctrlPress = e.Control;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            this._ctrlPress = e.Control;
        }

        /// <summary>
        /// Finds the item under a point by adding stored MessageHeight values, starting from
        /// AutoScrollPosition.Y, which is zero or negative once scrolled. Example: scrolled down 40
        /// pixels (start -40) with heights 30 and 50, the bottoms are -10 and 40, so y = 20 hits
        /// index 1. Only y is checked. The heights are those that OnMeasureItem stored during
        /// painting.
        /// </summary>
        private int GetItemHit(int x, int y)
        {
            int itemBottom = base.AutoScrollPosition.Y;
            for (int i = 0; i < this._myMessageList.Count; i++)
            {
                itemBottom += this._myMessageList[i].MessageHeight;
                if (y < itemBottom)
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Paints either the list or the inactive notice. Each pass also measures items that need
        /// it and resets the scroll range from the total height.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                // The pending bottom scroll is consumed once here. Starting ForceScroll defers the
                // jump until after this paint has set AutoScrollMinSize from the current heights,
                // so the jump uses the new range.
                if (this.needScrollToBottom)
                {
                    this.needScrollToBottom = false;
                    this.ForceScroll.Start();
                }
                base.OnPaint(e);
                // The parent is cast to NordeDorChatWindow2 here and in drawing, measuring and
                // copying; hosting the control in any other parent makes the cast throw.
                if (((NordeDorChatWindow2)base.Parent).IsActive)
                {
                    // bounds is reused for each visible item. itemTop begins at the scroll offset,
                    // so the first item may start above the client area.
                    Rectangle bounds = default(Rectangle);
                    int itemTop = this.AutoScrollPosition.Y;
                    int totalHeight = 0;
                    using (Brush brush = new SolidBrush(this.BackColor))
                    {
                        e.Graphics.FillRectangle(brush, base.ClientRectangle);
                    }
                    for (int i = 0; i < this._myMessageList.Count; i++)
                    {
                        // Heights are measured lazily with this paint's Graphics, and stored on
                        // the item by OnMeasureItem, before the item's height is read.
                        if (!this._myMessageList[i].HeightIsValid)
                        {
                            this.OnMeasureItem(new MeasureItemEventArgs(e.Graphics, i));
                        }
                        int messageHeight = this._myMessageList[i].MessageHeight;
                        // An item is drawn if any part of it overlaps the client area. Example:
                        // itemTop -10 with height 30 ends at 20, which is at least 0, so it is
                        // drawn even though it starts above the top edge.
                        if (itemTop + messageHeight >= 0 && itemTop < base.ClientRectangle.Height)
                        {
                            // The horizontal scroll offset shifts each item's left edge while its
                            // width stays the full client width.
                            bounds.Location = new System.Drawing.Point(this.AutoScrollPosition.X, itemTop);
                            bounds.Size = new System.Drawing.Size(base.ClientRectangle.Right, messageHeight);
                            DrawItemState state = (this._selectedIndex == i) ? DrawItemState.Selected : DrawItemState.Default;
                            this.OnDrawItem(new DrawItemEventArgs(e.Graphics, this.Font, bounds, i, state, this.ForeColor, this.BackColor));
                        }
                        // itemTop and totalHeight grow for every item, including those off screen,
                        // so layout below a skipped item stays right and the scroll range covers
                        // the whole list.
                        itemTop += messageHeight;
                        totalHeight += messageHeight;
                    }
                    // Content width is the control width minus 30 and content height is the sum of
                    // all item heights. The panel derives its scroll bars from this value.
                    this.AutoScrollMinSize = new System.Drawing.Size(this.Width - 30, totalHeight);
                    return;
                }
                // Inactive branch: the whole client area turns gray and one item of client size is
                // drawn at index 0. The inactive branch of OnDrawItem draws the notice and does
                // not read any chat.
                Rectangle noticeBounds = default(Rectangle);
                int noticeTop = this.AutoScrollPosition.Y;
                int noticeIndex = 0;
                using (Brush grayBrush = new SolidBrush(Color.LightGray))
                {
                    e.Graphics.FillRectangle(grayBrush, base.ClientRectangle);
                }
                noticeBounds.Location = new System.Drawing.Point(this.AutoScrollPosition.X, noticeTop);
                noticeBounds.Size = new System.Drawing.Size(base.ClientRectangle.Right, base.ClientRectangle.Height);
                DrawItemState noticeState = (this._selectedIndex == noticeIndex) ? DrawItemState.Selected : DrawItemState.Default;
                this.OnDrawItem(new DrawItemEventArgs(e.Graphics, this.Font, noticeBounds, noticeIndex, noticeState, this.ForeColor, this.BackColor));
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// Setting replaces the list the control draws from, without repainting or resetting
        /// _selectedIndex.
        /// </summary>
        public MessageList ChatList
        {
            get
            {
                return this._myMessageList;
            }
            set
            {
                this._myMessageList = value;
            }
        }

        /// <summary>
        /// Returns the chat at _selectedIndex. Any exception from the indexer is logged and shown
        /// in a message box, and a new Chat is returned instead.
        /// </summary>
        public Chat SelectedChat
        {
            get
            {
                try
                {
                    return this._myMessageList[this._selectedIndex];
                }
                catch (Exception ex)
                {
                    Common.Log.WriteException(ex);
                    MessageBox.Show(this, ex.Message, "Error");
                }
                return new Chat();
            }
            // Selects value by its position from IndexOf. A chat not in the list leaves the
            // selection unchanged. Neither case repaints or raises SelectedIndexChanged.
            set
            {
                try
                {
                    int index = this._myMessageList.IndexOf(value);
                    if (index >= 0)
                    {
                        this._selectedIndex = index;
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    MessageBox.Show(this, ex.Message, Resources.Error);
                }
            }
        }

        /// <summary>
        /// Raw access to the selection with no range check, no repaint and no event. -1 means
        /// nothing is selected.
        /// </summary>
        public int SelectedIndex
        {
            get
            {
                return this._selectedIndex;
            }
            set
            {
                this._selectedIndex = value;
            }
        }

        /// <summary>
        /// -1 means no selection. OnMouseDown, SelectedIndex and the SelectedChat setter change it.
        /// OnPaint compares it to each index to pick the selected draw state.
        /// </summary>
        private int _selectedIndex = -1;

        private MessageList _myMessageList = new MessageList();

        /// <summary>
        /// The three fonts are shared by screen drawing, measuring and printing, and are disposed
        /// in Dispose.
        /// </summary>
        private System.Drawing.Font fontUserID = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Bold);

        private System.Drawing.Font fontMessage = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Regular);

        private System.Drawing.Font fontQuote = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Italic);

        /// <summary>
        /// True when the item most recently drawn was within the last six of the list, which means
        /// the view is at or near the bottom. addingScroll and resizingScroll only scroll to the
        /// bottom when it is true.
        /// </summary>
        private bool _lastVisible = true;

        /// <summary>
        /// Draws one item. The sender label goes at the top left of the bounds. The quote lines,
        /// then the message lines, are drawn to its right, starting at the bounds' top, one font
        /// height per line. Any exception is logged and shown in a message box.
        /// </summary>
        protected void OnDrawItem(DrawItemEventArgs e)
        {
            try
            {
                if (((NordeDorChatWindow2)base.Parent).IsActive)
                {
                    if (!this.needScrollToBottom)
                    {
                        // OnPaint draws items from top to bottom, so after a paint this reflects
                        // the lowest visible item. Example: with 20 items the threshold is 14, so
                        // drawing item 15 last sets true and drawing item 10 last sets false.
                        this._lastVisible = ((e.Index >= this._myMessageList.Count - 6) ? true : false);
                    }
                    e.DrawBackground();
                    e.DrawFocusRectangle();
                    StringFormat typographic = StringFormat.GenericTypographic;
                    Rectangle bounds = e.Bounds;
                    Chat chat = this._myMessageList[e.Index];
                    // Selected items get a Highlight fill over the default background before any
                    // text is drawn.
                    if (e.State == DrawItemState.Selected)
                    {
                        using (Brush brush = new SolidBrush(SystemColors.Highlight))
                        {
                            e.Graphics.FillRectangle(brush, e.Bounds);
                        }
                    }
                    // Name colour rules: NoSend is blue. The user's own name is salmon when
                    // selected, otherwise red, except in monitor chat where it is red only if
                    // SenderID matches this node. Moderators are white when selected, otherwise
                    // black. Everyone else is sky blue when selected, otherwise blue.
                    Brush nameBrush;
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                    {
                        nameBrush = Brushes.Blue;
                    }
                    else if (chat.SenderName == ((NordeDorChatWindow2)base.Parent).UserName && e.State == DrawItemState.Selected)
                    {
                        nameBrush = Brushes.Salmon;
                    }
                    else if (chat.SenderName == ((NordeDorChatWindow2)base.Parent).UserName)
                    {
                        if (((NordeDorChatWindow2)base.Parent).IsMonitorChat)
                        {
                            // In monitor chat another node may send under the same user name, so
                            // only chats whose SenderID equals this window's NodeID get the
                            // own-message red.
                            if (chat.SenderID == ((NordeDorChatWindow2)base.Parent).NodeID.ToString())
                            {
                                nameBrush = Brushes.Red;
                            }
                            else
                            {
                                nameBrush = Brushes.Blue;
                            }
                        }
                        else
                        {
                            nameBrush = Brushes.Red;
                        }
                    }
                    else if (chat.Moderator && e.State == DrawItemState.Selected)
                    {
                        nameBrush = Brushes.White;
                    }
                    else if (chat.Moderator)
                    {
                        nameBrush = Brushes.Black;
                    }
                    else if (e.State == DrawItemState.Selected)
                    {
                        nameBrush = Brushes.SkyBlue;
                    }
                    else
                    {
                        nameBrush = Brushes.Blue;
                    }
                    // Text is blue for NoSend items, white on the highlight when selected, and
                    // black otherwise.
                    Brush textBrush;
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                    {
                        textBrush = Brushes.Blue;
                    }
                    else if (e.State == DrawItemState.Selected)
                    {
                        textBrush = Brushes.White;
                    }
                    else
                    {
                        textBrush = Brushes.Black;
                    }
                    string senderText = string.Empty;
                    // Target chats show both sender and receiver through MessageSenderName, and
                    // other chats show only the sender through MessageSenderShort. useFullName
                    // picks full or short names. OnMeasureItem and serializeMessage pick the name
                    // the same way.
                    if (((NordeDorChatWindow2)base.Parent).useFullName)
                    {
                        if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                        {
                            senderText = string.Format(Resources.MessageSenderName, chat.SenderFullName, chat.ReceiverFullName);
                        }
                        else
                        {
                            senderText = string.Format(Resources.MessageSenderShort, chat.SenderFullName);
                        }
                    }
                    else if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                    {
                        senderText = string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName);
                    }
                    else
                    {
                        senderText = string.Format(Resources.MessageSenderShort, chat.SenderName);
                    }
                    // The label is drawn into the whole item rectangle with typographic
                    // formatting. Its measured width then sets the left edge of the text column.
                    e.Graphics.DrawString(senderText, this.fontUserID, nameBrush, e.Bounds, typographic);
                    int nameWidth = Convert.ToInt32(e.Graphics.MeasureString(senderText, this.fontUserID).Width);
                    // The text column is the control width minus the label width and a 35 pixel
                    // margin, one message line high, so MeasureString fits exactly one line.
                    // Example: width 300 and label 80 give a 185 pixel column.
                    System.Drawing.Size layoutArea = new System.Drawing.Size(this.Width - (nameWidth + 35), this.fontMessage.Height);
                    int linesFilled = 0;
                    int charsFitted = 0;
                    int lineStart = 0;
                    int remainingLength = 0;
                    int lineLength = 0;
                    int lineTop = bounds.Top;
                    StringBuilder remainingText;
                    string lineText;
                    // The quote is drawn only when it differs from the empty string. A null quote
                    // passes this test, but the StringBuilder built from it is empty, so its loop
                    // does not run.
                    if (chat.Quote != "")
                    {
                        remainingText = new StringBuilder(chat.Quote);
                        while (remainingText.Length > 0)
                        {
                            remainingLength = remainingText.Length;
                            lineLength = remainingLength;
                            lineText = remainingText.ToString();
                            // When the column width is not positive, nothing is drawn. The whole
                            // remaining text counts as one line, so the loop ends after one pass
                            // that still moves lineTop down one quote line.
                            if (layoutArea.Width > 0)
                            {
                                // MeasureString in a one-line layout gives the characters that fit
                                // (charsFitted). If some do not fit, the line ends after the last space
                                // among them. "hello world again" with 13 fitting characters
                                // becomes "hello world " (12 chars), and "again" wraps to the next
                                // line. With no space, the word is cut at the fitted count.
                                e.Graphics.MeasureString(lineText, this.fontQuote, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                                if (charsFitted < remainingLength)
                                {
                                    int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                                    if (lastSpace != -1)
                                    {
                                        lineLength = lastSpace + 1;
                                    }
                                    else
                                    {
                                        lineLength = charsFitted;
                                    }
                                    lineText = remainingText.ToString(lineStart, lineLength - lineStart);
                                }
                                e.Graphics.DrawString(lineText, this.fontQuote, textBrush, (float)(bounds.Left + nameWidth), (float)lineTop);
                            }
                            else
                            {
                                lineStart = 0;
                                lineLength = remainingText.Length;
                            }
                            lineTop += this.fontQuote.Height;
                            // lineStart stays 0 here, so each pass removes the line just drawn from the
                            // front of the text.
                            remainingText = remainingText.Remove(lineStart, lineLength);
                        }
                        // The wrap counters are reset so the message loop starts fresh, directly
                        // below the last quote line.
                        linesFilled = 0;
                        charsFitted = 0;
                        lineStart = 0;
                        remainingLength = 0;
                        lineLength = 0;
                        lineText = string.Empty;
                    }
                    remainingText = null;
                    // The message wraps by the same rule in the regular font and continues from
                    // lineTop, where the quote lines ended.
                    remainingText = new StringBuilder(chat.ChatMessage);
                    while (remainingText.Length > 0)
                    {
                        remainingLength = remainingText.Length;
                        lineLength = remainingLength;
                        lineText = remainingText.ToString();
                        if (layoutArea.Width > 0)
                        {
                            e.Graphics.MeasureString(lineText, this.fontMessage, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                            if (charsFitted < remainingLength)
                            {
                                int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                                if (lastSpace != -1)
                                {
                                    lineLength = lastSpace + 1;
                                }
                                else
                                {
                                    lineLength = charsFitted;
                                }
                                lineText = remainingText.ToString(lineStart, lineLength - lineStart);
                            }
                            e.Graphics.DrawString(lineText, this.fontMessage, textBrush, (float)(bounds.Left + nameWidth), (float)lineTop);
                        }
                        else
                        {
                            lineStart = 0;
                            lineLength = remainingText.Length;
                        }
                        // lineTop moves down once per pass, even in the zero-width case where
                        // nothing was drawn.
                        lineTop += this.fontMessage.Height;
                        remainingText = remainingText.Remove(lineStart, lineLength);
                    }
                    remainingText = null;
                    lineText = null;
                    return;
                }
                // Inactive branch: the item is filled gray and the notice text is wrapped to the
                // control width minus 30 and drawn in maroon from the item's top, with no sender
                // label.
                e.DrawBackground();
                e.DrawFocusRectangle();
                StringFormat noticeFormat = StringFormat.GenericTypographic;
                Rectangle noticeBounds = e.Bounds;
                Brush grayBrush = new SolidBrush(Color.LightGray);
                e.Graphics.FillRectangle(grayBrush, e.Bounds);
                grayBrush.Dispose();
                // The notice column ignores any label width, so only the fixed 30 pixel margin is
                // removed from the control width.
                System.Drawing.Size noticeLayoutArea = new System.Drawing.Size(this.Width - 30, this.fontMessage.Height);
                StringBuilder noticeRemaining = new StringBuilder(this._nonSessMsg);
                string noticeLine;
                int noticeLinesFilled = 0;
                int noticeCharsFitted = 0;
                int noticeLineStart = 0;
                int noticeRemainingLength = 0;
                int noticeLineLength = 0;
                int noticeLineTop = noticeBounds.Top;
                while (noticeRemaining.Length > 0)
                {
                    noticeRemainingLength = noticeRemaining.Length;
                    noticeLineLength = noticeRemainingLength;
                    noticeLine = noticeRemaining.ToString();
                    if (noticeLayoutArea.Width > 0)
                    {
                        e.Graphics.MeasureString(noticeLine, this.fontMessage, noticeLayoutArea, StringFormat.GenericDefault, out noticeCharsFitted, out noticeLinesFilled);
                        if (noticeCharsFitted < noticeRemainingLength)
                        {
                            int lastSpace = noticeLine.LastIndexOf(' ', noticeCharsFitted - 1, noticeCharsFitted);
                            if (lastSpace != -1)
                            {
                                noticeLineLength = lastSpace + 1;
                            }
                            else
                            {
                                noticeLineLength = noticeCharsFitted;
                            }
                            noticeLine = noticeRemaining.ToString(noticeLineStart, noticeLineLength - noticeLineStart);
                        }
                        e.Graphics.DrawString(noticeLine, this.fontMessage, Brushes.Maroon, (float)noticeBounds.Left, (float)noticeLineTop, noticeFormat);
                    }
                    else
                    {
                        noticeLineStart = 0;
                        noticeLineLength = noticeRemaining.Length;
                    }
                    noticeLineTop += this.fontMessage.Height;
                    noticeRemaining = noticeRemaining.Remove(noticeLineStart, noticeLineLength);
                }
                noticeRemaining = null;
                noticeLine = null;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// Gets an item's height from the private overload and stores it on the item, where OnPaint
        /// and GetItemHit read it. That overload sets ItemHeight in both of its branches, so the
        /// Font.Height default is always replaced unless it throws.
        /// </summary>
        protected virtual void OnMeasureItem(MeasureItemEventArgs e)
        {
            e.ItemHeight = this.Font.Height;
            this.OnMeasureItem(this, e);
            this._myMessageList.Messages[e.Index].MessageHeight = e.ItemHeight;
        }

        /// <summary>
        /// Raises SelectedIndexChanged with this control as the sender, if anyone subscribed.
        /// </summary>
        protected virtual void OnSelectedIndexChanged(EventArgs e)
        {
            if (this.SelectedIndexChanged != null)
            {
                this.SelectedIndexChanged(this, e);
            }
        }

        /// <summary>
        /// Computes an item's height by wrapping its quote and message with the same greedy rule
        /// that OnDrawItem uses. It adds the line counts times each font's height, plus 6. Example:
        /// if both fonts are 13 pixels high, 2 quote lines and 3 message lines give 26 + 39 + 6 =
        /// 71.
        /// </summary>
        private void OnMeasureItem(object sender, MeasureItemEventArgs e)
        {
            int textHeight = 0;
            if (((NordeDorChatWindow2)base.Parent).IsActive)
            {
                Chat chat = this._myMessageList.Messages[e.Index];
                int linesFilled = 0;
                int charsFitted = 0;
                int nameWidth;
                // The label width is measured from the same label text that OnDrawItem draws, plus
                // 5 pixels, and it narrows the wrap column below.
                if (((NordeDorChatWindow2)base.Parent).useFullName)
                {
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                    {
                        nameWidth = Convert.ToInt32(e.Graphics.MeasureString(string.Format(Resources.MessageSenderName, chat.SenderFullName, chat.ReceiverFullName), this.fontUserID).Width) + 5;
                    }
                    else
                    {
                        nameWidth = Convert.ToInt32(e.Graphics.MeasureString(string.Format(Resources.MessageSenderShort, chat.SenderFullName), this.fontUserID).Width) + 5;
                    }
                }
                else if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    nameWidth = Convert.ToInt32(e.Graphics.MeasureString(string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName), this.fontUserID).Width) + 5;
                }
                else
                {
                    nameWidth = Convert.ToInt32(e.Graphics.MeasureString(string.Format(Resources.MessageSenderShort, chat.SenderName), this.fontUserID).Width) + 5;
                }
                System.Drawing.Size layoutArea = new System.Drawing.Size(this.Width - (nameWidth + 35), this.fontQuote.Height);
                int lineStart = 0;
                int remainingLength = 0;
                int lineLength = 0;
                int lineCount = 0;
                StringBuilder remainingText;
                string lineText;
                if (chat.Quote != "")
                {
                    remainingText = new StringBuilder(chat.Quote);
                    while (remainingText.Length > 0)
                    {
                        remainingLength = remainingText.Length;
                        lineLength = remainingLength;
                        lineText = remainingText.ToString();
                        if (lineText != string.Empty)
                        {
                            if (layoutArea.Width > 0)
                            {
                                // A one-line layout makes linesFilled 1 for each pass that
                                // measures text, so lineCount counts wrapped lines.
                                e.Graphics.MeasureString(lineText, this.fontQuote, layoutArea, System.Drawing.StringFormat.GenericDefault, out charsFitted, out linesFilled);
                                if (charsFitted < remainingLength)
                                {
                                    int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                                    if (lastSpace != -1)
                                    {
                                        lineLength = lastSpace + 1;
                                    }
                                    else
                                    {
                                        lineLength = charsFitted;
                                    }
                                }
                            }
                            else
                            {
                                // With no usable width, the whole rest of the text counts as a
                                // single line, matching the one pass that drawing makes in that
                                // case.
                                linesFilled = 1;
                                lineStart = 0;
                                lineLength = remainingText.Length;
                            }
                        }
                        lineCount += linesFilled;
                        remainingText = remainingText.Remove(lineStart, lineLength);
                    }
                    remainingText = null;
                    lineText = null;
                    // The quote height is assigned, and the message height below is added to it,
                    // so a chat with no quote is measured from the message alone.
                    textHeight = lineCount * this.fontQuote.Height;
                    lineText = string.Empty;
                    lineStart = 0;
                    remainingLength = 0;
                    lineLength = 0;
                    lineCount = 0;
                }
                remainingText = new StringBuilder(chat.ChatMessage);
                while (remainingText.Length > 0)
                {
                    remainingLength = remainingText.Length;
                    lineLength = remainingLength;
                    lineText = remainingText.ToString();
                    if (lineText != string.Empty)
                    {
                        if (layoutArea.Width > 0)
                        {
                            e.Graphics.MeasureString(lineText, this.fontMessage, layoutArea, System.Drawing.StringFormat.GenericDefault, out charsFitted, out linesFilled);
                            if (charsFitted < remainingLength)
                            {
                                int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                                if (lastSpace != -1)
                                {
                                    lineLength = lastSpace + 1;
                                }
                                else
                                {
                                    lineLength = charsFitted;
                                }
                            }
                        }
                        else
                        {
                            linesFilled = 1;
                            lineStart = 0;
                            lineLength = remainingText.Length;
                        }
                    }
                    lineCount += linesFilled;
                    remainingText = remainingText.Remove(lineStart, lineLength);
                }
                remainingText = null;
                lineText = null;
                textHeight += lineCount * this.fontMessage.Height;
                // The extra 6 pixels pad each item below its last text line, and this total
                // becomes the item's stored MessageHeight.
                e.ItemHeight = textHeight + 6;
                e.ItemWidth = layoutArea.Width;
                return;
            }
            // While the parent is inactive, each measured item gets the height of the wrapped
            // notice, at the same width minus 30 used when drawing it.
            System.Drawing.Size noticeLayoutArea = new System.Drawing.Size(this.Width - 30, this.fontMessage.Height);
            int noticeLinesFilled = 0;
            int noticeCharsFitted = 0;
            StringBuilder noticeRemaining = new StringBuilder(this._nonSessMsg);
            string noticeLine;
            int noticeLineStart = 0;
            int noticeRemainingLength = 0;
            int noticeLineLength = 0;
            int noticeLineCount = 0;
            while (noticeRemaining.Length > 0)
            {
                noticeRemainingLength = noticeRemaining.Length;
                noticeLineLength = noticeRemainingLength;
                noticeLine = noticeRemaining.ToString();
                if (noticeLine != string.Empty)
                {
                    if (noticeLayoutArea.Width > 0)
                    {
                        e.Graphics.MeasureString(noticeLine, this.fontMessage, noticeLayoutArea, System.Drawing.StringFormat.GenericDefault, out noticeCharsFitted, out noticeLinesFilled);
                        if (noticeCharsFitted < noticeRemainingLength)
                        {
                            int lastSpace = noticeLine.LastIndexOf(' ', noticeCharsFitted - 1, noticeCharsFitted);
                            if (lastSpace != -1)
                            {
                                noticeLineLength = lastSpace + 1;
                            }
                            else
                            {
                                noticeLineLength = noticeCharsFitted;
                            }
                        }
                    }
                    else
                    {
                        noticeLinesFilled = 1;
                        noticeLineStart = 0;
                        noticeLineLength = noticeRemaining.Length;
                    }
                }
                noticeLineCount += noticeLinesFilled;
                noticeRemaining = noticeRemaining.Remove(noticeLineStart, noticeLineLength);
            }
            noticeRemaining = null;
            noticeLine = null;
            textHeight = noticeLineCount * this.fontMessage.Height;
            e.ItemHeight = textHeight + 6;
            e.ItemWidth = noticeLayoutArea.Width;
        }

        /// <summary>
        /// Defers the scroll-to-bottom check by one TimerScroll tick, giving pending layout time to
        /// run first.
        /// </summary>
        public void setScroll()
        {
            this.TimerScroll.Start();
        }

        /// <summary>
        /// One-shot: the timer is stopped before anything else. It only scrolls if a bottom scroll
        /// is still pending, and skips a vertical scroll bar whose Maximum is -1.
        /// </summary>
        public void TimerScroll_Tick(object sender, EventArgs e)
        {
            this.TimerScroll.Stop();
            if (this.needScrollToBottom)
            {
                if (base.VerticalScroll.Maximum == -1)
                {
                    return;
                }
                base.VerticalScroll.Value = base.VerticalScroll.Maximum;
            }
        }

        /// <summary>
        /// One-shot jump to the end: a vertical position far past any content is clamped by the
        /// panel to its scroll range, so this lands on the bottom.
        /// </summary>
        public void ForceScroll_Tick(object sender, EventArgs e)
        {
            this.ForceScroll.Stop();
            this.AutoScrollPosition = new System.Drawing.Point(0, 999999);
        }

        /// <summary>
        /// Call after a message is added. The scroll only becomes pending when the view was near
        /// the bottom, so a user reading older messages is not moved. TimerScroll starts in both
        /// cases.
        /// </summary>
        public void addingScroll()
        {
            if (this._lastVisible)
            {
                this.needScrollToBottom = true;
            }
            this.setScroll();
        }

        /// <summary>
        /// Call after a resize. If the view was near the bottom, it jumps straight to the end,
        /// because wrapping at the new width changes the total height.
        /// </summary>
        public void resizingScroll()
        {
            if (this._lastVisible)
            {
                this.AutoScrollPosition = new System.Drawing.Point(0, 999999);
            }
        }

        /// <summary>
        /// Counts the pages PrintChatList will need by repeating its wrapping with short names and
        /// skipping NoSend chats. lineTop carries across chats, and a new page starts when the next
        /// line would pass pageSize.Bottom. Example: Top 0, Bottom 100, 13 pixel lines: after 7
        /// lines lineTop is 91, and 91 + 13 &gt; 100 starts page 2.
        /// </summary>
        public int calculatePages(System.Drawing.Graphics grfx, Rectangle pageSize)
        {
            int pageCount = 0;
            int linesFilled = 0;
            int lineStart = 0;
            int charsFitted = 0;
            int remainingLength = 0;
            int lineLength = 0;
            int lineTop = pageSize.Top;
            // A non-empty list starts at one page. An empty list returns 0.
            if (this.ChatList.Count > 0)
            {
                pageCount++;
            }
            string lineText;
            StringBuilder remainingText;
            for (int i = 0; i < this.ChatList.Count; i++)
            {
                Chat chat = this.ChatList[i];
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    continue;
                }
                string senderText = string.Empty;
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    senderText = string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName);
                }
                else
                {
                    senderText = string.Format(Resources.MessageSenderShort, chat.SenderName);
                }
                int nameWidth = Convert.ToInt32(grfx.MeasureString(senderText, this.fontUserID).Width);
                // The wrap column comes from the page width minus the label width and 35, matching
                // what DrawChatItem uses when printing.
                System.Drawing.Size layoutArea = new System.Drawing.Size(pageSize.Width - (nameWidth + 35), this.fontMessage.Height);
                if (!string.IsNullOrEmpty(chat.Quote))
                {
                    remainingText = new StringBuilder(chat.Quote);
                    while (remainingText.Length > 0)
                    {
                        if (lineTop + this.fontQuote.Height > pageSize.Bottom)
                        {
                            pageCount++;
                            lineTop = pageSize.Top;
                        }
                        remainingLength = remainingText.Length;
                        lineLength = remainingLength;
                        lineText = remainingText.ToString();
                        if (layoutArea.Width > 0)
                        {
                            grfx.MeasureString(lineText, this.fontQuote, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                            if (charsFitted < remainingLength)
                            {
                                int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                                lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                                lineText = remainingText.ToString(lineStart, lineLength - lineStart);
                            }
                        }
                        else
                        {
                            lineStart = 0;
                            lineLength = remainingText.Length;
                        }
                        lineTop += this.fontQuote.Height;
                        remainingText = remainingText.Remove(lineStart, lineLength);
                    }
                }
                remainingText = null;
                remainingText = new StringBuilder(chat.ChatMessage);
                while (remainingText.Length > 0)
                {
                    if (lineTop + this.fontQuote.Height > pageSize.Bottom)
                    {
                        pageCount++;
                        lineTop = pageSize.Top;
                    }
                    remainingLength = remainingText.Length;
                    lineLength = remainingLength;
                    lineText = remainingText.ToString();
                    if (layoutArea.Width > 0)
                    {
                        grfx.MeasureString(lineText, this.fontMessage, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                        if (charsFitted < remainingLength)
                        {
                            int lastSpace = lineText.LastIndexOf(' ', charsFitted - 1, charsFitted);
                            lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                            lineText = remainingText.ToString(lineStart, lineLength - lineStart);
                        }
                    }
                    else
                    {
                        lineStart = 0;
                        lineLength = remainingText.Length;
                    }
                    lineTop += this.fontMessage.Height;
                    remainingText = remainingText.Remove(lineStart, lineLength);
                }
            }
            remainingText = null;
            lineText = null;
            return pageCount;
        }

        public bool PrintChatList(System.Drawing.Graphics grfx, Rectangle printArea, string UserName, ref int currentChatIndex, ref bool currentChatIsSplit, ref int currentChatNextLine)
        {
            int nextLine = 0;
            bool isSplit = false;
            int chatIndex = currentChatIndex;
            if (chatIndex >= this.ChatList.Count)
            {
                return false;
            }
            // A chat cut off on the previous page is finished first. If it still does not fit and
            // some of it has been printed, the state is saved and this page ends.
            if (currentChatIsSplit)
            {
                this.DrawSplitChatItem(this.ChatList[chatIndex], currentChatNextLine, grfx, ref printArea, ref isSplit, ref nextLine);
                if (isSplit && nextLine != 0)
                {
                    currentChatIsSplit = isSplit;
                    currentChatNextLine = nextLine;
                    currentChatIndex = chatIndex;
                    return true;
                }
                chatIndex++;
            }
            nextLine = 0;
            isSplit = false;
            // Whole chats are drawn while they fit. DrawChatItem moves printArea's top below each
            // chat, so the next one follows directly.
            while (chatIndex < this.ChatList.Count && !isSplit)
            {
                this.DrawChatItem(this.ChatList[chatIndex], UserName, grfx, ref printArea, ref isSplit, ref nextLine);
                if (isSplit)
                {
                    // nextLine 0 means none of the chat fit on this page, so it starts again from
                    // the top on the next page. A nonzero value means it resumes at that wrapped
                    // line.
                    if (nextLine != 0)
                    {
                        currentChatIsSplit = isSplit;
                        currentChatNextLine = nextLine;
                    }
                    else
                    {
                        currentChatIsSplit = false;
                        currentChatNextLine = 0;
                    }
                    currentChatIndex = chatIndex;
                    return true;
                }
                chatIndex++;
            }
            currentChatIndex = chatIndex;
            // Every chat has been drawn, so no further page is requested.
            if (chatIndex == this.ChatList.Count)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Continues a chat cut off at a page end. It wraps the quote and message again from the
        /// start, numbering lines with one counter shared by both. Only lines numbered at or after
        /// line are drawn, at the top of area, in black and without the sender label. Skipped lines
        /// do not move lineTop.
        /// </summary>
        private void DrawSplitChatItem(Chat msg, int line, System.Drawing.Graphics grfx, ref Rectangle area, ref bool isSplit, ref int nextLine)
        {
            isSplit = false;
            nextLine = 0;
            int usedHeight = 0;
            int lineNumber = 0;
            Brush brush = Brushes.Black;
            string senderText = string.Empty;
            if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
            {
                senderText = string.Format(Resources.MessageSenderName, msg.SenderName, msg.ReceiverName);
            }
            else
            {
                senderText = string.Format(Resources.MessageSenderShort, msg.SenderName);
            }
            int nameWidth = Convert.ToInt32(grfx.MeasureString(senderText, this.fontUserID).Width);
            System.Drawing.Size layoutArea = new System.Drawing.Size(area.Width - (nameWidth + 35), this.fontMessage.Height);
            int linesFilled = 0;
            int charsFitted = 0;
            int lineStart = 0;
            int remainingLength = 0;
            int lineLength = 0;
            int lineTop = area.Top;
            string quoteLine;
            if (msg.Quote != "")
            {
                StringBuilder remainingQuote = new StringBuilder(msg.Quote);
                while (remainingQuote.Length > 0)
                {
                    // The page-full check runs before each line. nextLine records the first line
                    // that did not fit, so a later call can resume there.
                    if (lineTop + this.fontQuote.Height > area.Bottom)
                    {
                        isSplit = true;
                        nextLine = lineNumber;
                        return;
                    }
                    remainingLength = remainingQuote.Length;
                    lineLength = remainingLength;
                    quoteLine = remainingQuote.ToString();
                    grfx.MeasureString(quoteLine, this.fontQuote, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                    if (charsFitted < remainingLength)
                    {
                        int lastSpace = quoteLine.LastIndexOf(' ', charsFitted - 1, charsFitted);
                        lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                        quoteLine = remainingQuote.ToString(lineStart, lineLength - lineStart);
                    }
                    // Lines printed on earlier pages are wrapped only to keep the numbering in
                    // step and are not drawn.
                    if (lineNumber >= line)
                    {
                        grfx.DrawString(quoteLine, this.fontQuote, brush, new RectangleF((float)(area.Left + nameWidth), (float)lineTop, (float)area.Width, (float)(area.Height - (lineTop - area.Top))));
                        lineTop += this.fontQuote.Height;
                    }
                    lineNumber++;
                    remainingQuote = remainingQuote.Remove(lineStart, lineLength);
                }
                linesFilled = 0;
                charsFitted = 0;
                lineStart = 0;
                remainingLength = 0;
                lineLength = 0;
                quoteLine = string.Empty;
            }
            StringBuilder remainingMessage = new StringBuilder(msg.ChatMessage);
            while (remainingMessage.Length > 0)
            {
                if (lineTop + this.fontQuote.Height > area.Bottom)
                {
                    isSplit = true;
                    nextLine = lineNumber;
                    return;
                }
                remainingLength = remainingMessage.Length;
                lineLength = remainingLength;
                string messageLine = remainingMessage.ToString();
                grfx.MeasureString(messageLine, this.fontMessage, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                if (charsFitted < remainingLength)
                {
                    int lastSpace = messageLine.LastIndexOf(' ', charsFitted - 1, charsFitted);
                    lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                    messageLine = remainingMessage.ToString(lineStart, lineLength - lineStart);
                }
                if (lineNumber >= line)
                {
                    grfx.DrawString(messageLine, this.fontMessage, brush, new System.Drawing.PointF((float)(area.Left + nameWidth), (float)lineTop));
                    lineTop += this.fontMessage.Height;
                }
                lineNumber++;
                remainingMessage = remainingMessage.Remove(lineStart, lineLength);
            }
            // Once the chat is finished, area shrinks to start below its last line, ready for the
            // next chat on this page.
            usedHeight = lineTop - area.Top;
            area = new Rectangle(area.Left, lineTop, area.Width, area.Height - usedHeight);
        }

        /// <summary>
        /// Prints one whole chat at the top of area, or as much as fits. NoSend chats draw nothing
        /// and leave area and the flags unchanged. If the page fills, isSplit is set and nextLine
        /// gives the count of lines already printed, which DrawSplitChatItem uses as its resume
        /// point. Otherwise area shrinks below the chat.
        /// </summary>
        private void DrawChatItem(Chat msg, string UserName, System.Drawing.Graphics grfx, ref Rectangle area, ref bool isSplit, ref int nextLine)
        {
            if (msg.SendCode != NordeDor.ElviLio.Commands.SCode.NoSend)
            {
                int linesFilled = 0;
                int charsFitted = 0;
                int remainingLength = 0;
                int lineLength = 0;
                int lineStart = 0;
                int lineTop = area.Top;
                isSplit = false;
                nextLine = 0;
                if (lineTop + this.fontQuote.Height > area.Bottom)
                {
                    isSplit = true;
                    nextLine = 0;
                    return;
                }
                int usedHeight = 0;
                int linesPrinted = 0;
                StringFormat typographic = StringFormat.GenericTypographic;
                Brush nameBrush;
                if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    nameBrush = Brushes.Blue;
                }
                else if (msg.SenderName == UserName)
                {
                    nameBrush = Brushes.Red;
                }
                else if (msg.Moderator)
                {
                    nameBrush = Brushes.Black;
                }
                else
                {
                    nameBrush = Brushes.Blue;
                }
                Brush textBrush = Brushes.Black;
                string senderText = string.Empty;
                if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    senderText = string.Format(Resources.MessageSenderName, msg.SenderName, msg.ReceiverName);
                }
                else
                {
                    senderText = string.Format(Resources.MessageSenderShort, msg.SenderName);
                }
                grfx.DrawString(senderText, this.fontUserID, nameBrush, area, typographic);
                int nameWidth = Convert.ToInt32(grfx.MeasureString(senderText, this.fontUserID).Width);
                System.Drawing.Size layoutArea = new System.Drawing.Size(area.Width - (nameWidth + 35), this.fontMessage.Height);
                string quoteLine;
                if (msg.Quote != "")
                {
                    StringBuilder remainingQuote = new StringBuilder(msg.Quote);
                    while (remainingQuote.Length > 0)
                    {
                        if (lineTop + this.fontQuote.Height > area.Bottom)
                        {
                            isSplit = true;
                            nextLine = linesPrinted;
                            return;
                        }
                        remainingLength = remainingQuote.Length;
                        lineLength = remainingLength;
                        quoteLine = remainingQuote.ToString();
                        grfx.MeasureString(quoteLine, this.fontQuote, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                        if (charsFitted < remainingLength)
                        {
                            int lastSpace = quoteLine.LastIndexOf(' ', charsFitted - 1, charsFitted);
                            lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                            quoteLine = remainingQuote.ToString(lineStart, lineLength - lineStart);
                        }
                        // Quote lines are drawn into a rectangle bounded by what is left of the
                        // area, so a line cannot extend below the page area.
                        grfx.DrawString(quoteLine, this.fontQuote, textBrush, new RectangleF((float)(area.Left + nameWidth), (float)lineTop, (float)area.Width, (float)(area.Height - (lineTop - area.Top))));
                        linesPrinted++;
                        lineTop += this.fontQuote.Height;
                        remainingQuote = remainingQuote.Remove(lineStart, lineLength);
                    }
                    linesFilled = 0;
                    charsFitted = 0;
                    remainingLength = 0;
                    lineLength = 0;
                    lineStart = 0;
                    quoteLine = string.Empty;
                }
                StringBuilder remainingMessage = null;
                remainingMessage = new StringBuilder(msg.ChatMessage);
                string messageLine;
                while (remainingMessage.Length > 0)
                {
                    if (lineTop + this.fontQuote.Height > area.Bottom)
                    {
                        isSplit = true;
                        nextLine = linesPrinted;
                        return;
                    }
                    remainingLength = remainingMessage.Length;
                    lineLength = remainingLength;
                    messageLine = remainingMessage.ToString();
                    grfx.MeasureString(messageLine, this.fontMessage, layoutArea, StringFormat.GenericDefault, out charsFitted, out linesFilled);
                    if (charsFitted < remainingLength)
                    {
                        int lastSpace = messageLine.LastIndexOf(' ', charsFitted - 1, charsFitted);
                        lineLength = ((lastSpace != -1) ? (lastSpace + 1) : charsFitted);
                        messageLine = remainingMessage.ToString(lineStart, lineLength - lineStart);
                    }
                    grfx.DrawString(messageLine, this.fontMessage, textBrush, (float)(area.Left + nameWidth), (float)lineTop);
                    linesPrinted++;
                    lineTop += this.fontMessage.Height;
                    remainingMessage = remainingMessage.Remove(lineStart, lineLength);
                }
                remainingMessage = null;
                messageLine = null;
                usedHeight = lineTop - area.Top;
                area = new Rectangle(area.Left, lineTop, area.Width, area.Height - usedHeight);
            }
        }

        /// <summary>
        /// True only if at least one chat is not NoSend, the same chats that calculatePages and
        /// DrawChatItem print.
        /// </summary>
        public bool ContainsPrintItems
        {
            get
            {
                if (this.ChatList.Count == 0)
                {
                    return false;
                }
                for (int i = 0; i < this.ChatList.Count; i++)
                {
                    if (this.ChatList.Messages[i].SendCode != NordeDor.ElviLio.Commands.SCode.NoSend)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Copies the selected chat in serializeMessage's format. If nothing valid is selected, the
        /// SelectedChat getter has already shown its error and returned a new Chat, which is copied
        /// instead.
        /// </summary>
        private void mnuCopy_Click(object sender, EventArgs e)
        {
            try
            {
                Chat selectedChat = this.SelectedChat;
                StringBuilder stringBuilder = new StringBuilder();
                this.serializeMessage(stringBuilder, selectedChat);
                // Passing true asks Windows to keep the text on the clipboard after the
                // application exits.
                Clipboard.SetDataObject(stringBuilder.ToString(), true);
            }
            catch (Exception ex)
            {
                Common.Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        private void mnuCopyAll_Click(object sender, EventArgs e)
        {
            try
            {
                Clipboard.SetDataObject(this.serializeAllMessages().ToString(), true);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// Builds the Copy All and Save All text: every chat in Messages, NoSend ones included,
        /// each followed by a newline.
        /// </summary>
        protected StringBuilder serializeAllMessages()
        {
            StringBuilder stringBuilder = new StringBuilder();
            foreach (Chat chat in this.ChatList.Messages)
            {
                this.serializeMessage(stringBuilder, chat);
                stringBuilder.Append(Environment.NewLine);
            }
            return stringBuilder;
        }

        /// <summary>
        /// Writes one chat as "Name (Receiver): message", with the receiver part only for Target
        /// chats. A non-empty quote comes right after the colon, and the message follows on the
        /// next line after a tab. Example: sender S, receiver R, quote q, message m gives "S (R):
        /// q", a newline, then a tab and "m".
        /// </summary>
        private void serializeMessage(StringBuilder sb, Chat chat)
        {
            if (((NordeDorChatWindow2)base.Parent).useFullName)
            {
                sb.Append(chat.SenderFullName);
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    sb.Append(" (" + chat.ReceiverFullName + ")");
                }
            }
            else
            {
                sb.Append(chat.SenderName);
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    sb.Append(" (" + chat.ReceiverName + ")");
                }
            }
            sb.Append(": ");
            if (!string.IsNullOrEmpty(chat.Quote))
            {
                sb.Append(chat.Quote + Environment.NewLine + "\t");
            }
            sb.Append(chat.ChatMessage);
        }

        private void mnuSaveToText_Click(object sender, EventArgs e)
        {
            // Only a successful save tells the parent window, through RaiseMonitorChatsSaved. A
            // cancelled or failed save tells it nothing.
            if (this.SaveChatsToFile())
            {
                ((NordeDorChatWindow2)this.Parent).RaiseMonitorChatsSaved();
            }
        }

        /// <summary>
        /// Asks for a text file and writes all chats to it with File.WriteAllText, which replaces
        /// an existing file and uses UTF-8. Returns true only if the write succeeded. A cancel or
        /// empty file name returns false with no message, and a write error is shown and then
        /// logged.
        /// </summary>
        public bool SaveChatsToFile()
        {
            bool result = false;
            using (SaveFileDialog saveFileDialog = new SaveFileDialog())
            {
                saveFileDialog.Filter = Resources.TextDocumentFilter;
                saveFileDialog.Title = Resources.SaveMonitorChat;
                if (saveFileDialog.ShowDialog() == DialogResult.OK && saveFileDialog.FileName != string.Empty)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    StringBuilder stringBuilder = this.serializeAllMessages();
                    try
                    {
                        try
                        {
                            File.WriteAllText(saveFileDialog.FileName, stringBuilder.ToString());
                            result = true;
                        }
                        catch (Exception ex)
                        {
                            MessageBox.Show(this, string.Format(Resources.FailedToSaveChat, ex.Message), Resources.ErrorSaving);
                            Log.WriteException(ex);
                        }
                    }
                    finally
                    {
                        // The wait cursor is restored in finally, so it is reset even though the
                        // write's own error handler also catches failures.
                        Cursor.Current = Cursors.Default;
                    }
                }
            }
            return result;
        }
    }
}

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
    /// <summary>
    /// Owner-drawn chat list on a scrollable panel. Each message stores its own measured height,
    /// and all hit testing, painting and scrolling is laid out from those heights.
    /// </summary>
    public class NordeDorResizableChatListBox : Panel
    {
        private const int WM_VSCROLL = 277;

        private const uint SB_VERT = 1u;

        private bool _ctrlPress;

        private System.Windows.Forms.Timer TimerScroll;

        private System.Windows.Forms.Timer ForceScroll;

        private bool needScrollToBottom;

        private ContextMenu CopyMenu;

        private IContainer components;

        [DllImport("user32.dll")]
        public static extern int GetScrollPos(IntPtr hWnd, int nBar);

        private string _nonSessMsg = "The moderator has disabled the viewing of non-Session notebooks.";

        public event EventHandler SelectedIndexChanged;

        /// <summary>
        /// This KeyUp hides Control.KeyUp. Handlers attached through a Control reference go to the
        /// base event, which base.OnKeyUp raises. Handlers here receive a new object as sender, not
        /// this control.
        /// </summary>
        public event KeyEventHandler KeyUp;

        public NordeDorResizableChatListBox()
        {
            this.InitializeComponent();
            // Opaque and full double-buffered painting prevent flicker because OnPaint fills the
            // whole background itself. ResizeRedraw repaints on resize so text rewraps to the new
            // width.
            this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.Opaque | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.DoubleBuffer, true);
            this.BackColor = System.Drawing.Color.White;
            this.AutoScroll = true;
            this.HScroll = false;
            this.CopyMenu = new ContextMenu();
            MenuItem item = new MenuItem(Resources.Copy);
            item.Click += new EventHandler(mnuCopy_Click);
            this.CopyMenu.MenuItems.Add(item);
        }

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
        /// Adds Copy All and Save All only for a moderator in a monitor chat. Nothing is added
        /// while the control has no parent, and each qualifying call appends the two items again,
        /// so call it once after the control is placed in its window.
        /// </summary>
        public void InitializeModeratorCopyAll()
        {
            if (base.Parent != null && ((NordeDorChatWindow2)(object)base.Parent).IsMonitorChat && ((NordeDorChatWindow2)(object)base.Parent).Moderator)
            {
                MenuItem item = new MenuItem(Resources.CopyAll);
                item.Click += new EventHandler(mnuCopyAll_Click);
                this.CopyMenu.MenuItems.Add(item);
                MenuItem item2 = new MenuItem(Resources.SaveAllToFile);
                item2.Click += new EventHandler(this.mnuSaveToText_Click);
                this.CopyMenu.MenuItems.Add(item2);
            }
        }

        /// <summary>
        /// components owns both scroll timers, so they are disposed with the control.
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
        /// Clicking a selected message with the left button clears the selection. A right click
        /// keeps it and opens the copy menu. NoSend messages and empty space below the list cannot
        /// be selected. Errors are logged and shown rather than thrown.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            try
            {
                base.OnMouseDown(e);
                this.Focus();
                int itemHit = this.GetItemHit(e.X, e.Y);
                if (itemHit == -1)
                {
                    return;
                }
                if (this.ChatList[itemHit].SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    return;
                }
                if (itemHit < 0)
                {
                    return;
                }
                if (this._selectedIndex == itemHit)
                {
                    if (e.Button == MouseButtons.Left)
                    {
                        this._selectedIndex = -1;
                        this.OnSelectedIndexChanged(new EventArgs());
                    }
                    this.Invalidate();
                    if (e.Button == MouseButtons.Right)
                    {
                        this.CopyMenu.Show(this, new System.Drawing.Point(e.X, e.Y));
                    }
                    return;
                }
                this._selectedIndex = itemHit;
                this.OnSelectedIndexChanged(new EventArgs());
                this.Invalidate();
                if (e.Button == MouseButtons.Right)
                {
                    this.CopyMenu.Show(this, new System.Drawing.Point(e.X, e.Y));
                }
            }
            catch (Exception ex_C6)
            {
                Common.Log.WriteException(ex_C6);
                MessageBox.Show(this, ex_C6.Message, Resources.Error);
            }
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            if (this.KeyUp != null)
            {
                this.KeyUp(new object(), e);
            }
            // Records whether Ctrl was held at the last key event.
            this._ctrlPress = e.Control;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            this._ctrlPress = e.Control;
        }

        /// <summary>
        /// Returns the index of the message under y, or -1 below the last one; x is ignored.
        /// Heights add up from AutoScrollPosition.Y, which is zero or negative when scrolled. With
        /// a scroll of 40 and two 30 px messages, the bottoms fall at -10 and 20, so y = 5 hits
        /// index 1 and y = 25 gives -1.
        /// </summary>
        private int GetItemHit(int x, int y)
        {
            int num = base.AutoScrollPosition.Y;
            for (int i = 0; i < this._myMessageList.Count; i++)
            {
                num += this._myMessageList[i].MessageHeight;
                if (y < num)
                {
                    return i;
                }
            }
            return -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                // The scroll request is consumed here and the move runs after this paint, when
                // AutoScrollMinSize has been updated to the new total height.
                if (this.needScrollToBottom)
                {
                    this.needScrollToBottom = false;
                    this.ForceScroll.Start();
                }
                base.OnPaint(e);
                // The parent is cast to NordeDorChatWindow2 here and in drawing, measuring and
                // copying; hosting the control in any other parent makes the cast throw.
                if (((NordeDorChatWindow2)(object)base.Parent).IsActive)
                {
                    Rectangle bounds = default(Rectangle);
                    int num = this.AutoScrollPosition.Y;
                    int num2 = 0;
                    using (Brush brush = new SolidBrush(this.BackColor))
                    {
                        e.Graphics.FillRectangle(brush, base.ClientRectangle);
                    }
                    for (int i = 0; i < this._myMessageList.Count; i++)
                    {
                        if (!this._myMessageList[i].HeightIsValid)
                        {
                            MeasureItemEventArgs e2 = new MeasureItemEventArgs(e.Graphics, i);
                            this.OnMeasureItem(e2);
                        }
                        int messageHeight = this._myMessageList[i].MessageHeight;
                        // Only messages that overlap the client area are drawn; the rest still add
                        // to the running offset and the total height.
                        if (num + messageHeight >= 0 && num < base.ClientRectangle.Height)
                        {
                            bounds.Location = new System.Drawing.Point(this.AutoScrollPosition.X, num);
                            bounds.Size = new System.Drawing.Size(base.ClientRectangle.Right, messageHeight);
                            DrawItemState state = (this._selectedIndex == i) ? DrawItemState.Selected : DrawItemState.Default;
                            DrawItemEventArgs e3 = new DrawItemEventArgs(e.Graphics, this.Font, bounds, i, state, this.ForeColor, this.BackColor);
                            this.OnDrawItem(e3);
                        }
                        num += messageHeight;
                        num2 += messageHeight;
                    }
                    // The scroll height is the sum of all message heights. The width is kept under
                    // the control width so no horizontal scrolling appears.
                    this.AutoScrollMinSize = new System.Drawing.Size(this.Width - 30, num2);
                    return;
                }
                // When the parent window is not active, the whole area is gray and one item shows
                // the notice text instead of the messages.
                Rectangle bounds2 = default(Rectangle);
                int num3 = this.AutoScrollPosition.Y;
                int num4 = 0;
                using (Brush brush2 = new SolidBrush(Color.LightGray))
                {
                    e.Graphics.FillRectangle(brush2, base.ClientRectangle);
                }
                bounds2.Location = new System.Drawing.Point(this.AutoScrollPosition.X, num3);
                bounds2.Size = new System.Drawing.Size(base.ClientRectangle.Right, base.ClientRectangle.Height);
                DrawItemState state2 = (this._selectedIndex == num4) ? DrawItemState.Selected : DrawItemState.Default;
                DrawItemEventArgs e4 = new DrawItemEventArgs(e.Graphics, this.Font, bounds2, num4, state2, this.ForeColor, this.BackColor);
                this.OnDrawItem(e4);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        public MessageList ChatList
        {
            get
            {
                return this._myMessageList;
            }
            // Replacing the list keeps the current selected index and does not repaint.
            set
            {
                this._myMessageList = value;
            }
        }

        /// <summary>
        /// On failure the error is logged and shown, and an empty Chat is returned instead of
        /// throwing.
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
            set
            {
                try
                {
                    int num = this._myMessageList.IndexOf(value);
                    if (num >= 0)
                    {
                        this._selectedIndex = num;
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    MessageBox.Show(this, ex.Message, Resources.Error);
                }
            }
        }

        public int SelectedIndex
        {
            get
            {
                return this._selectedIndex;
            }
            // Setting this does not raise SelectedIndexChanged or repaint; the caller must
            // invalidate.
            set
            {
                this._selectedIndex = value;
            }
        }

        /// <summary>
        /// -1 means no message is selected.
        /// </summary>
        private int _selectedIndex = -1;

        private MessageList _myMessageList = new MessageList();

        private System.Drawing.Font fontUserID = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Bold);

        private System.Drawing.Font fontMessage = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Regular);

        private System.Drawing.Font fontQuote = new System.Drawing.Font("Microsoft Sans Serif", 8f, FontStyle.Italic);

        private bool _lastVisible = true;

        protected void OnDrawItem(DrawItemEventArgs e)
        {
            try
            {
                if (((NordeDorChatWindow2)(object)base.Parent).IsActive)
                {
                    if (!this.needScrollToBottom)
                    {
                        // Items are drawn top to bottom, so the last visible one decides this.
                        // With 20 messages the view counts as at the end once index 14 or later is
                        // on screen, and addingScroll then follows new messages.
                        this._lastVisible = ((e.Index >= this._myMessageList.Count - 6) ? true : false);
                    }
                    e.DrawBackground();
                    e.DrawFocusRectangle();
                    StringFormat typographic = StringFormat.GenericTypographic;
                    Rectangle bounds = e.Bounds;
                    Chat chat = this._myMessageList[e.Index];
                    if (e.State == DrawItemState.Selected)
                    {
                        using (Brush brush = new SolidBrush(SystemColors.Highlight))
                        {
                            e.Graphics.FillRectangle(brush, e.Bounds);
                        }
                    }
                    // Name colours: NoSend blue, own message salmon when selected and red
                    // otherwise, moderator white when selected and black otherwise, everyone else
                    // sky blue when selected and blue otherwise.
                    Brush brush2;
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                    {
                        brush2 = Brushes.Blue;
                    }
                    else if (chat.SenderName == ((NordeDorChatWindow2)(object)base.Parent).UserName && e.State == DrawItemState.Selected)
                    {
                        brush2 = Brushes.Salmon;
                    }
                    else if (chat.SenderName == ((NordeDorChatWindow2)(object)base.Parent).UserName)
                    {
                        // In a monitor chat the same user name can come from another node; only
                        // messages whose SenderID matches this NodeID are red.
                        if (((NordeDorChatWindow2)(object)base.Parent).IsMonitorChat)
                        {
                            if (chat.SenderID == ((NordeDorChatWindow2)(object)base.Parent).NodeID.ToString())
                            {
                                brush2 = Brushes.Red;
                            }
                            else
                            {
                                brush2 = Brushes.Blue;
                            }
                        }
                        else
                        {
                            brush2 = Brushes.Red;
                        }
                    }
                    else if (chat.Moderator && e.State == DrawItemState.Selected)
                    {
                        brush2 = Brushes.White;
                    }
                    else if (chat.Moderator)
                    {
                        brush2 = Brushes.Black;
                    }
                    else if (e.State == DrawItemState.Selected)
                    {
                        brush2 = Brushes.SkyBlue;
                    }
                    else
                    {
                        brush2 = Brushes.Blue;
                    }
                    Brush brush3;
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                    {
                        brush3 = Brushes.Blue;
                    }
                    else if (e.State == DrawItemState.Selected)
                    {
                        brush3 = Brushes.White;
                    }
                    else
                    {
                        brush3 = Brushes.Black;
                    }
                    string text = string.Empty;
                    if (((NordeDorChatWindow2)(object)base.Parent).useFullName)
                    {
                        if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                        {
                            text = string.Format(Resources.MessageSenderName, chat.SenderFullName, chat.ReceiverFullName);
                        }
                        else
                        {
                            text = string.Format(Resources.MessageSenderShort, chat.SenderFullName);
                        }
                    }
                    else if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                    {
                        text = string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName);
                    }
                    else
                    {
                        text = string.Format(Resources.MessageSenderShort, chat.SenderName);
                    }
                    e.Graphics.DrawString(text, this.fontUserID, brush2, e.Bounds, typographic);
                    int num = Convert.ToInt32(e.Graphics.MeasureString(text, this.fontUserID).Width);
                    // The text area starts right of the sender name, so quote and message begin on
                    // the same line as the name.
                    System.Drawing.Size layoutArea = new System.Drawing.Size(this.Width - (num + 35), this.fontMessage.Height);
                    int num2 = 0;
                    int num3 = 0;
                    int num4 = 0;
                    int num5 = 0;
                    int num6 = 0;
                    int num7 = bounds.Top;
                    StringBuilder stringBuilder;
                    string text2;
                    if (chat.Quote != "")
                    {
                        stringBuilder = new StringBuilder(chat.Quote);
                        while (stringBuilder.Length > 0)
                        {
                            num5 = stringBuilder.Length;
                            num6 = num5;
                            text2 = stringBuilder.ToString();
                            if (layoutArea.Width > 0)
                            {
                                // MeasureString in a one-line layout gives the characters that fit
                                // (num3). If some do not fit, the line ends after the last space
                                // among them. "hello world again" with 13 fitting characters
                                // becomes "hello world " (12 chars), and "again" wraps to the next
                                // line. With no space, the word is cut at the fitted count.
                                e.Graphics.MeasureString(text2, this.fontQuote, layoutArea, StringFormat.GenericDefault, out num3, out num2);
                                if (num3 < num5)
                                {
                                    int num8 = text2.LastIndexOf(' ', num3 - 1, num3);
                                    if (num8 != -1)
                                    {
                                        num6 = num8 + 1;
                                    }
                                    else
                                    {
                                        num6 = num3;
                                    }
                                    text2 = stringBuilder.ToString(num4, num6 - num4);
                                }
                                e.Graphics.DrawString(text2, this.fontQuote, brush3, (float)(bounds.Left + num), (float)num7);
                            }
                            else
                            {
                                num4 = 0;
                                num6 = stringBuilder.Length;
                            }
                            num7 += this.fontQuote.Height;
                            // num4 stays 0 here, so each pass removes the line just drawn from the
                            // front of the text.
                            stringBuilder = stringBuilder.Remove(num4, num6);
                        }
                        num2 = 0;
                        num3 = 0;
                        num4 = 0;
                        num5 = 0;
                        num6 = 0;
                        text2 = string.Empty;
                    }
                    stringBuilder = null;
                    stringBuilder = new StringBuilder(chat.ChatMessage);
                    while (stringBuilder.Length > 0)
                    {
                        num5 = stringBuilder.Length;
                        num6 = num5;
                        text2 = stringBuilder.ToString();
                        if (layoutArea.Width > 0)
                        {
                            e.Graphics.MeasureString(text2, this.fontMessage, layoutArea, StringFormat.GenericDefault, out num3, out num2);
                            if (num3 < num5)
                            {
                                int num9 = text2.LastIndexOf(' ', num3 - 1, num3);
                                if (num9 != -1)
                                {
                                    num6 = num9 + 1;
                                }
                                else
                                {
                                    num6 = num3;
                                }
                                text2 = stringBuilder.ToString(num4, num6 - num4);
                            }
                            e.Graphics.DrawString(text2, this.fontMessage, brush3, (float)(bounds.Left + num), (float)num7);
                        }
                        else
                        {
                            num4 = 0;
                            num6 = stringBuilder.Length;
                        }
                        num7 += this.fontMessage.Height;
                        stringBuilder = stringBuilder.Remove(num4, num6);
                    }
                    stringBuilder = null;
                    text2 = null;
                    return;
                }
                e.DrawBackground();
                e.DrawFocusRectangle();
                StringFormat typographic2 = StringFormat.GenericTypographic;
                Rectangle bounds2 = e.Bounds;
                Brush brush4 = new SolidBrush(Color.LightGray);
                e.Graphics.FillRectangle(brush4, e.Bounds);
                brush4.Dispose();
                // The notice wraps to the control width less 30 px and is drawn from the left
                // edge.
                System.Drawing.Size layoutArea2 = new System.Drawing.Size(this.Width - 30, this.fontMessage.Height);
                StringBuilder stringBuilder2 = new StringBuilder(this._nonSessMsg);
                string text3;
                int num10 = 0;
                int num11 = 0;
                int num12 = 0;
                int num13 = 0;
                int num14 = 0;
                int num15 = bounds2.Top;
                while (stringBuilder2.Length > 0)
                {
                    num13 = stringBuilder2.Length;
                    num14 = num13;
                    text3 = stringBuilder2.ToString();
                    if (layoutArea2.Width > 0)
                    {
                        e.Graphics.MeasureString(text3, this.fontMessage, layoutArea2, StringFormat.GenericDefault, out num11, out num10);
                        if (num11 < num13)
                        {
                            int num16 = text3.LastIndexOf(' ', num11 - 1, num11);
                            if (num16 != -1)
                            {
                                num14 = num16 + 1;
                            }
                            else
                            {
                                num14 = num11;
                            }
                            text3 = stringBuilder2.ToString(num12, num14 - num12);
                        }
                        e.Graphics.DrawString(text3, this.fontMessage, Brushes.Maroon, (float)bounds2.Left, (float)num15, typographic2);
                    }
                    else
                    {
                        num12 = 0;
                        num14 = stringBuilder2.Length;
                    }
                    num15 += this.fontMessage.Height;
                    stringBuilder2 = stringBuilder2.Remove(num12, num14);
                }
                stringBuilder2 = null;
                text3 = null;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// The height is cached on the message so OnPaint measures only messages whose height is
        /// not yet valid.
        /// </summary>
        protected virtual void OnMeasureItem(MeasureItemEventArgs e)
        {
            e.ItemHeight = this.Font.Height;
            this.OnMeasureItem(this, e);
            this._myMessageList.Messages[e.Index].MessageHeight = e.ItemHeight;
        }

        protected virtual void OnSelectedIndexChanged(EventArgs e)
        {
            if (this.SelectedIndexChanged != null)
            {
                this.SelectedIndexChanged(this, e);
            }
        }

        /// <summary>
        /// Computes a message height as quote lines times the quote font height, plus message lines
        /// times the message font height, plus 6. With 2 quote lines, 3 message lines and 13 px
        /// lines that is 26 + 39 + 6 = 71.
        /// </summary>
        private void OnMeasureItem(object sender, MeasureItemEventArgs e)
        {
            int num = 0;
            if (((NordeDorChatWindow2)(object)base.Parent).IsActive)
            {
                Chat chat = this._myMessageList.Messages[e.Index];
                int num2 = 0;
                int num3 = 0;
                int num4;
                if (((NordeDorChatWindow2)(object)base.Parent).useFullName)
                {
                    if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                    {
                        SizeF sizeF = e.Graphics.MeasureString(string.Format(Resources.MessageSenderName, chat.SenderFullName, chat.ReceiverFullName), this.fontUserID);
                        // The name width is padded by 5 px here but not in OnDrawItem, so
                        // measuring wraps 5 px narrower than drawing.
                        num4 = Convert.ToInt32(sizeF.Width) + 5;
                    }
                    else
                    {
                        SizeF sizeF2 = e.Graphics.MeasureString(string.Format(Resources.MessageSenderShort, chat.SenderFullName), this.fontUserID);
                        num4 = Convert.ToInt32(sizeF2.Width) + 5;
                    }
                }
                else if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    SizeF sizeF3 = e.Graphics.MeasureString(string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName), this.fontUserID);
                    num4 = Convert.ToInt32(sizeF3.Width) + 5;
                }
                else
                {
                    SizeF sizeF4 = e.Graphics.MeasureString(string.Format(Resources.MessageSenderShort, chat.SenderName), this.fontUserID);
                    num4 = Convert.ToInt32(sizeF4.Width) + 5;
                }
                System.Drawing.Size layoutArea = new System.Drawing.Size(this.Width - (num4 + 35), this.fontQuote.Height);
                int num5 = 0;
                int num6 = 0;
                int num7 = 0;
                int num8 = 0;
                StringBuilder stringBuilder;
                string text;
                if (chat.Quote != "")
                {
                    stringBuilder = new StringBuilder(chat.Quote);
                    while (stringBuilder.Length > 0)
                    {
                        num6 = stringBuilder.Length;
                        num7 = num6;
                        text = stringBuilder.ToString();
                        if (text != string.Empty)
                        {
                            if (layoutArea.Width > 0)
                            {
                                e.Graphics.MeasureString(text, this.fontQuote, layoutArea, System.Drawing.StringFormat.GenericDefault, out num3, out num2);
                                if (num3 < num6)
                                {
                                    int num9 = text.LastIndexOf(' ', num3 - 1, num3);
                                    if (num9 != -1)
                                    {
                                        num7 = num9 + 1;
                                    }
                                    else
                                    {
                                        num7 = num3;
                                    }
                                }
                            }
                            else
                            {
                                // With no width left, the rest of the text counts as one line so
                                // the height stays above the 6 px padding.
                                num2 = 1;
                                num5 = 0;
                                num7 = stringBuilder.Length;
                            }
                        }
                        num8 += num2;
                        stringBuilder = stringBuilder.Remove(num5, num7);
                    }
                    stringBuilder = null;
                    text = null;
                    num = num8 * this.fontQuote.Height;
                    text = string.Empty;
                    num5 = 0;
                    num6 = 0;
                    num7 = 0;
                    num8 = 0;
                }
                stringBuilder = new StringBuilder(chat.ChatMessage);
                while (stringBuilder.Length > 0)
                {
                    num6 = stringBuilder.Length;
                    num7 = num6;
                    text = stringBuilder.ToString();
                    if (text != string.Empty)
                    {
                        if (layoutArea.Width > 0)
                        {
                            e.Graphics.MeasureString(text, this.fontMessage, layoutArea, System.Drawing.StringFormat.GenericDefault, out num3, out num2);
                            if (num3 < num6)
                            {
                                int num10 = text.LastIndexOf(' ', num3 - 1, num3);
                                if (num10 != -1)
                                {
                                    num7 = num10 + 1;
                                }
                                else
                                {
                                    num7 = num3;
                                }
                            }
                        }
                        else
                        {
                            num2 = 1;
                            num5 = 0;
                            num7 = stringBuilder.Length;
                        }
                    }
                    num8 += num2;
                    stringBuilder = stringBuilder.Remove(num5, num7);
                }
                stringBuilder = null;
                text = null;
                num += num8 * this.fontMessage.Height;
                e.ItemHeight = num + 6;
                e.ItemWidth = layoutArea.Width;
                return;
            }
            System.Drawing.Size layoutArea2 = new System.Drawing.Size(this.Width - 30, this.fontMessage.Height);
            int num11 = 0;
            int num12 = 0;
            StringBuilder stringBuilder2 = new StringBuilder(this._nonSessMsg);
            string text2;
            int num13 = 0;
            int num14 = 0;
            int num15 = 0;
            int num16 = 0;
            while (stringBuilder2.Length > 0)
            {
                num14 = stringBuilder2.Length;
                num15 = num14;
                text2 = stringBuilder2.ToString();
                if (text2 != string.Empty)
                {
                    if (layoutArea2.Width > 0)
                    {
                        e.Graphics.MeasureString(text2, this.fontMessage, layoutArea2, System.Drawing.StringFormat.GenericDefault, out num12, out num11);
                        if (num12 < num14)
                        {
                            int num17 = text2.LastIndexOf(' ', num12 - 1, num12);
                            if (num17 != -1)
                            {
                                num15 = num17 + 1;
                            }
                            else
                            {
                                num15 = num12;
                            }
                        }
                    }
                    else
                    {
                        num11 = 1;
                        num13 = 0;
                        num15 = stringBuilder2.Length;
                    }
                }
                num16 += num11;
                stringBuilder2 = stringBuilder2.Remove(num13, num15);
            }
            stringBuilder2 = null;
            text2 = null;
            num = num16 * this.fontMessage.Height;
            e.ItemHeight = num + 6;
            e.ItemWidth = layoutArea2.Width;
        }

        public void setScroll()
        {
            this.TimerScroll.Start();
        }

        /// <summary>
        /// One-shot timer. It acts only while the request is still pending, that is, no paint has
        /// cleared the flag since addingScroll.
        /// </summary>
        public void TimerScroll_Tick(object sender, EventArgs e)
        {
            this.TimerScroll.Stop();
            if (this.needScrollToBottom)
            {
                // A Maximum of -1 is taken here as no scroll range yet, so nothing is moved.
                if (base.VerticalScroll.Maximum == -1)
                {
                    return;
                }
                base.VerticalScroll.Value = base.VerticalScroll.Maximum;
            }
        }

        public void ForceScroll_Tick(object sender, EventArgs e)
        {
            this.ForceScroll.Stop();
            // AutoScrollPosition is clamped to the scroll range, so a large Y lands at the bottom.
            this.AutoScrollPosition = new System.Drawing.Point(0, 999999);
        }

        /// <summary>
        /// Follows new messages only when the view was already near the end, so reading older
        /// messages is not interrupted.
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
        /// Unlike addingScroll, this jumps to the bottom at once without waiting for a paint.
        /// </summary>
        public void resizingScroll()
        {
            if (this._lastVisible)
            {
                this.AutoScrollPosition = new System.Drawing.Point(0, 999999);
            }
        }

        /// <summary>
        /// Counts printed pages by running the same line layout as the print methods without
        /// drawing. A new page starts whenever the next line would pass pageSize.Bottom. The sender
        /// name shares the first text line and adds no height. An empty list gives 0 pages. Short
        /// names are measured, as in DrawChatItem.
        /// </summary>
        public int calculatePages(System.Drawing.Graphics grfx, Rectangle pageSize)
        {
            int num = 0;
            int num2 = 0;
            int num3 = 0;
            int num4 = 0;
            int num5 = 0;
            int num6 = 0;
            int num7 = pageSize.Top;
            if (this.ChatList.Count > 0)
            {
                num++;
            }
            string text;
            StringBuilder stringBuilder;
            for (int i = 0; i < this.ChatList.Count; i++)
            {
                Chat chat = this.ChatList[i];
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    continue;
                }
                string empty = string.Empty;
                if (chat.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    empty = string.Format(Resources.MessageSenderName, chat.SenderName, chat.ReceiverName);
                }
                else
                {
                    empty = string.Format(Resources.MessageSenderShort, chat.SenderName);
                }
                int num8 = Convert.ToInt32(grfx.MeasureString(empty, this.fontUserID).Width);
                // Wrap width is the page width minus the name indent and a 35 px margin. The
                // one-line height makes MeasureString report only what fits on a single line.
                System.Drawing.Size layoutArea = new System.Drawing.Size(pageSize.Width - (num8 + 35), this.fontMessage.Height);
                if (!string.IsNullOrEmpty(chat.Quote))
                {
                    stringBuilder = new StringBuilder(chat.Quote);
                    while (stringBuilder.Length > 0)
                    {
                        if (num7 + this.fontQuote.Height > pageSize.Bottom)
                        {
                            num++;
                            num7 = pageSize.Top;
                        }
                        num5 = stringBuilder.Length;
                        num6 = num5;
                        text = stringBuilder.ToString();
                        if (layoutArea.Width > 0)
                        {
                            grfx.MeasureString(text, this.fontQuote, layoutArea, StringFormat.GenericDefault, out num4, out num2);
                            if (num4 < num5)
                            {
                                int num9 = text.LastIndexOf(' ', num4 - 1, num4);
                                num6 = ((num9 != -1) ? (num9 + 1) : num4);
                                text = stringBuilder.ToString(num3, num6 - num3);
                            }
                        }
                        else
                        {
                            num3 = 0;
                            num6 = stringBuilder.Length;
                        }
                        num7 += this.fontQuote.Height;
                        stringBuilder = stringBuilder.Remove(num3, num6);
                    }
                }
                stringBuilder = null;
                stringBuilder = new StringBuilder(chat.ChatMessage);
                while (stringBuilder.Length > 0)
                {
                    if (num7 + this.fontQuote.Height > pageSize.Bottom)
                    {
                        num++;
                        num7 = pageSize.Top;
                    }
                    num5 = stringBuilder.Length;
                    num6 = num5;
                    text = stringBuilder.ToString();
                    if (layoutArea.Width > 0)
                    {
                        grfx.MeasureString(text, this.fontMessage, layoutArea, StringFormat.GenericDefault, out num4, out num2);
                        if (num4 < num5)
                        {
                            int num10 = text.LastIndexOf(' ', num4 - 1, num4);
                            num6 = ((num10 != -1) ? (num10 + 1) : num4);
                            text = stringBuilder.ToString(num3, num6 - num3);
                        }
                    }
                    else
                    {
                        num3 = 0;
                        num6 = stringBuilder.Length;
                    }
                    num7 += this.fontMessage.Height;
                    stringBuilder = stringBuilder.Remove(num3, num6);
                }
            }
            stringBuilder = null;
            text = null;
            return num;
        }

        /// <summary>
        /// Prints as many chats as fit into printArea and returns true while another page is
        /// needed. The caller keeps the three ref values between pages, starting them at 0, false
        /// and 0. DrawChatItem moves the top of printArea down as each chat is drawn.
        /// </summary>
        public bool PrintChatList(System.Drawing.Graphics e, Rectangle printArea, string UserName, ref int currentChatIndex, ref bool currentChatIsSplit, ref int currentChatNextLine)
        {
            int nextLine = 0;
            bool isSplit = false;
            int num = currentChatIndex;
            if (num >= this.ChatList.Count)
            {
                return false;
            }
            // The last page stopped inside this chat, so its remaining lines come first, without
            // the sender name.
            if (currentChatIsSplit)
            {
                this.DrawSplitChatItem(this.ChatList[num], currentChatNextLine, e, ref printArea, ref isSplit, ref nextLine);
                // The rest still does not fit, so stay on this chat and save the new resume line
                // for the next page.
                if (isSplit && nextLine != 0)
                {
                    currentChatIsSplit = isSplit;
                    currentChatNextLine = nextLine;
                    currentChatIndex = num;
                    return true;
                }
                num++;
            }
            nextLine = 0;
            isSplit = false;
            while (num < this.ChatList.Count && !isSplit)
            {
                this.DrawChatItem(this.ChatList[num], UserName, e, ref printArea, ref isSplit, ref nextLine);
                if (isSplit)
                {
                    // nextLine 0 means not even the first line fitted. The whole chat, sender name
                    // included, is printed from the start on the next page.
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
                    currentChatIndex = num;
                    return true;
                }
                num++;
            }
            currentChatIndex = num;
            if (num == this.ChatList.Count)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Redraws one chat from wrapped line number line onward, at the top of area. Lines are
        /// counted through the quote and then the message. With a 2-line quote and line = 3, both
        /// quote lines and the first message line are skipped. Skipped lines are measured but not
        /// drawn and do not move the pen down. The text keeps the sender-name indent so it lines up
        /// with the part on the earlier page.
        /// </summary>
        private void DrawSplitChatItem(Chat msg, int line, System.Drawing.Graphics grfx, ref Rectangle area, ref bool isSplit, ref int nextLine)
        {
            isSplit = false;
            nextLine = 0;
            int num = 0;
            int num2 = 0;
            Brush brush = Brushes.Black;
            string empty = string.Empty;
            if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
            {
                empty = string.Format(Resources.MessageSenderName, msg.SenderName, msg.ReceiverName);
            }
            else
            {
                empty = string.Format(Resources.MessageSenderShort, msg.SenderName);
            }
            int num3 = Convert.ToInt32(grfx.MeasureString(empty, this.fontUserID).Width);
            System.Drawing.Size layoutArea = new System.Drawing.Size(area.Width - (num3 + 35), this.fontMessage.Height);
            int num4 = 0;
            int num5 = 0;
            int num6 = 0;
            int num7 = 0;
            int num8 = 0;
            int num9 = area.Top;
            string text;
            if (msg.Quote != "")
            {
                StringBuilder stringBuilder = new StringBuilder(msg.Quote);
                while (stringBuilder.Length > 0)
                {
                    if (num9 + this.fontQuote.Height > area.Bottom)
                    {
                        isSplit = true;
                        // nextLine is the line count reached so far, including the lines skipped
                        // at the start.
                        nextLine = num2;
                        return;
                    }
                    num7 = stringBuilder.Length;
                    num8 = num7;
                    text = stringBuilder.ToString();
                    grfx.MeasureString(text, this.fontQuote, layoutArea, StringFormat.GenericDefault, out num5, out num4);
                    if (num5 < num7)
                    {
                        int num10 = text.LastIndexOf(' ', num5 - 1, num5);
                        num8 = ((num10 != -1) ? (num10 + 1) : num5);
                        text = stringBuilder.ToString(num6, num8 - num6);
                    }
                    if (num2 >= line)
                    {
                        grfx.DrawString(text, this.fontQuote, brush, new RectangleF((float)(area.Left + num3), (float)num9, (float)area.Width, (float)(area.Height - (num9 - area.Top))));
                        num9 += this.fontQuote.Height;
                    }
                    num2++;
                    stringBuilder = stringBuilder.Remove(num6, num8);
                }
                num4 = 0;
                num5 = 0;
                num6 = 0;
                num7 = 0;
                num8 = 0;
                text = string.Empty;
            }
            StringBuilder stringBuilder2 = new StringBuilder(msg.ChatMessage);
            while (stringBuilder2.Length > 0)
            {
                if (num9 + this.fontQuote.Height > area.Bottom)
                {
                    isSplit = true;
                    nextLine = num2;
                    return;
                }
                num7 = stringBuilder2.Length;
                num8 = num7;
                string text2 = stringBuilder2.ToString();
                grfx.MeasureString(text2, this.fontMessage, layoutArea, StringFormat.GenericDefault, out num5, out num4);
                if (num5 < num7)
                {
                    int num11 = text2.LastIndexOf(' ', num5 - 1, num5);
                    num8 = ((num11 != -1) ? (num11 + 1) : num5);
                    text2 = stringBuilder2.ToString(num6, num8 - num6);
                }
                if (num2 >= line)
                {
                    grfx.DrawString(text2, this.fontMessage, brush, new System.Drawing.PointF((float)(area.Left + num3), (float)num9));
                    num9 += this.fontMessage.Height;
                }
                num2++;
                stringBuilder2 = stringBuilder2.Remove(num6, num8);
            }
            // Move the top of area below the drawn lines so the next chat starts there.
            num = num9 - area.Top;
            area = new Rectangle(area.Left, num9, area.Width, area.Height - num);
        }

        /// <summary>
        /// Draws one whole chat at the top of area: the sender name on the first line, then the
        /// wrapped quote and message indented by the name width. NoSend chats draw nothing and
        /// leave area and the split values unchanged. When room runs out it sets isSplit and
        /// returns with nextLine set to the lines already printed, leaving area unchanged.
        /// </summary>
        private void DrawChatItem(Chat msg, string UserName, System.Drawing.Graphics grfx, ref Rectangle area, ref bool isSplit, ref int nextLine)
        {
            if (msg.SendCode != NordeDor.ElviLio.Commands.SCode.NoSend)
            {
                int num = 0;
                int num2 = 0;
                int num3 = 0;
                int num4 = 0;
                int num5 = 0;
                int num6 = area.Top;
                isSplit = false;
                nextLine = 0;
                // If not even one line fits, nothing is drawn and nextLine stays 0, so the caller
                // moves the whole chat to the next page.
                if (num6 + this.fontQuote.Height > area.Bottom)
                {
                    isSplit = true;
                    nextLine = 0;
                    return;
                }
                int num7 = 0;
                int num8 = 0;
                StringFormat typographic = StringFormat.GenericTypographic;
                Brush brush;
                if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.NoSend)
                {
                    brush = Brushes.Blue;
                }
                else if (msg.SenderName == UserName)
                {
                    brush = Brushes.Red;
                }
                else if (msg.Moderator)
                {
                    brush = Brushes.Black;
                }
                else
                {
                    brush = Brushes.Blue;
                }
                Brush brush2 = Brushes.Black;
                string text = string.Empty;
                if (msg.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    text = string.Format(Resources.MessageSenderName, msg.SenderName, msg.ReceiverName);
                }
                else
                {
                    text = string.Format(Resources.MessageSenderShort, msg.SenderName);
                }
                grfx.DrawString(text, this.fontUserID, brush, area, typographic);
                int num9 = Convert.ToInt32(grfx.MeasureString(text, this.fontUserID).Width);
                System.Drawing.Size layoutArea = new System.Drawing.Size(area.Width - (num9 + 35), this.fontMessage.Height);
                string text2;
                if (msg.Quote != "")
                {
                    StringBuilder stringBuilder2 = new StringBuilder(msg.Quote);
                    while (stringBuilder2.Length > 0)
                    {
                        if (num6 + this.fontQuote.Height > area.Bottom)
                        {
                            isSplit = true;
                            nextLine = num8;
                            return;
                        }
                        num3 = stringBuilder2.Length;
                        num4 = num3;
                        text2 = stringBuilder2.ToString();
                        grfx.MeasureString(text2, this.fontQuote, layoutArea, StringFormat.GenericDefault, out num2, out num);
                        if (num2 < num3)
                        {
                            int num10 = text2.LastIndexOf(' ', num2 - 1, num2);
                            num4 = ((num10 != -1) ? (num10 + 1) : num2);
                            text2 = stringBuilder2.ToString(num5, num4 - num5);
                        }
                        grfx.DrawString(text2, this.fontQuote, brush2, new RectangleF((float)(area.Left + num9), (float)num6, (float)area.Width, (float)(area.Height - (num6 - area.Top))));
                        num8++;
                        num6 += this.fontQuote.Height;
                        stringBuilder2 = stringBuilder2.Remove(num5, num4);
                    }
                    num = 0;
                    num2 = 0;
                    num3 = 0;
                    num4 = 0;
                    num5 = 0;
                    text2 = string.Empty;
                }
                StringBuilder stringBuilder3 = null;
                stringBuilder3 = new StringBuilder(msg.ChatMessage);
                string text3;
                while (stringBuilder3.Length > 0)
                {
                    if (num6 + this.fontQuote.Height > area.Bottom)
                    {
                        isSplit = true;
                        nextLine = num8;
                        return;
                    }
                    num4 = stringBuilder3.Length;
                    num5 = num4;
                    text3 = stringBuilder3.ToString();
                    grfx.MeasureString(text3, this.fontMessage, layoutArea, StringFormat.GenericDefault, out num2, out num);
                    if (num2 < num4)
                    {
                        int num11 = text3.LastIndexOf(' ', num2 - 1, num2);
                        num5 = ((num11 != -1) ? (num11 + 1) : num2);
                        text3 = stringBuilder3.ToString(num3, num5 - num3);
                    }
                    grfx.DrawString(text3, this.fontMessage, brush2, (float)(area.Left + num9), (float)num6);
                    num8++;
                    num6 += this.fontMessage.Height;
                    stringBuilder3 = stringBuilder3.Remove(num3, num5);
                }
                stringBuilder3 = null;
                text3 = null;
                num7 = num6 - area.Top;
                area = new Rectangle(area.Left, num6, area.Width, area.Height - num7);
            }
        }

        /// <summary>
        /// True when at least one message is not NoSend, the kind that DrawChatItem prints; an
        /// empty list gives false.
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

        private void mnuCopy_Click(object sender, EventArgs e)
        {
            try
            {
                Chat selectedChat = this.SelectedChat;
                StringBuilder stringBuilder = new StringBuilder();
                this.serializeMessage(stringBuilder, selectedChat);
                // Passing true keeps the text on the clipboard after the application exits.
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
                StringBuilder stringBuilder = this.serializeAllMessages();
                Clipboard.SetDataObject(stringBuilder.ToString(), true);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                MessageBox.Show(this, ex.Message, Resources.Error);
            }
        }

        /// <summary>
        /// Every message is included, NoSend ones too, each followed by a newline.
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
        /// Writes one message as "Ann (Bob): text" for a targeted message, or "Ann: text"
        /// otherwise. A quote is placed before the message, which continues on a new line after a
        /// tab. Full or short names follow the parent's useFullName setting.
        /// </summary>
        private void serializeMessage(StringBuilder sb, Chat sC)
        {
            if (((NordeDorChatWindow2)(object)base.Parent).useFullName)
            {
                sb.Append(sC.SenderFullName);
                if (sC.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    sb.Append(" (" + sC.ReceiverFullName + ")");
                }
            }
            else
            {
                sb.Append(sC.SenderName);
                if (sC.SendCode == NordeDor.ElviLio.Commands.SCode.Target)
                {
                    sb.Append(" (" + sC.ReceiverName + ")");
                }
            }
            sb.Append(": ");
            if (!string.IsNullOrEmpty(sC.Quote))
            {
                sb.Append(sC.Quote + Environment.NewLine + "\t");
            }
            sb.Append(sC.ChatMessage);
        }

        private void mnuSaveToText_Click(object sender, EventArgs e)
        {
            // The parent is told only after a successful save.
            bool flag = this.SaveChatsToFile();
            if (flag)
            {
                ((NordeDorChatWindow2)(object)this.Parent).RaiseMonitorChatsSaved();
            }
        }

        /// <summary>
        /// Returns true only when a file name was chosen and the write succeeded. A cancelled
        /// dialog gives false with no message.
        /// </summary>
        public bool SaveChatsToFile()
        {
            bool result = false;
            using (SaveFileDialog saveFileDialog = new SaveFileDialog())
            {
                saveFileDialog.Filter = Resources.TextDocumentFilter;
                saveFileDialog.Title = Resources.SaveMonitorChat;
                DialogResult dialogResult = saveFileDialog.ShowDialog();
                if (dialogResult == DialogResult.OK && saveFileDialog.FileName != string.Empty)
                {
                    // The wait cursor is reset in the finally block even when the write fails.
                    Cursor.Current = Cursors.WaitCursor;
                    StringBuilder stringBuilder = this.serializeAllMessages();
                    try
                    {
                        try
                        {
                            // Overwrites any existing file, writing UTF-8 without a byte order
                            // mark.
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
                        Cursor.Current = Cursors.Default;
                    }
                }
            }
            return result;
        }
    }
}

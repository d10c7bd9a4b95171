using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Monitor;

namespace NordeDor.Monitor.Controls
{
    /// <summary>
    /// The monitor chat's message history, in arrival order.
    /// </summary>
    public class MonitorMessageList
    {
        private List<MonitorChat> _messages = new List<MonitorChat>();

        public List<MonitorChat> Messages
        {
            get { return _messages; }
            set { _messages = value ?? new List<MonitorChat>(); }
        }

        public int Count
        {
            get { return _messages.Count; }
        }

        public MonitorChat this[int index]
        {
            get { return _messages[index]; }
        }

        /// <summary>
        /// Returns the new count.
        /// </summary>
        public int Add(MonitorChat chat)
        {
            _messages.Add(chat);
            return _messages.Count;
        }
    }

    /// <summary>
    /// Scrolling list that draws each monitor chat message with its sender, an optional quote and
    /// the wrapped text; a click selects a message (status lines cannot be selected). Heights are
    /// kept on the messages (MessageHeight, HeightIsValid) and measured again when the width changes.
    /// </summary>
    public class MonitorResizableChatListBox : Panel
    {
        private const int Pad = 3;

        private readonly MonitorMessageList _list = new MonitorMessageList();
        private int _selectedIndex = -1;
        private bool _scrollToBottom;

        private readonly Font fontSender = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold);
        private readonly Font fontMessage = new Font("Microsoft Sans Serif", 8f, FontStyle.Regular);
        private readonly Font fontQuote = new Font("Microsoft Sans Serif", 8f, FontStyle.Italic);

        public event EventHandler SelectedIndexChanged;

        public MonitorResizableChatListBox()
        {
            this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer, true);
            this.BackColor = Color.White;
            this.AutoScroll = true;
            this.MinimumSize = new Size(300, 50);
            this.Size = new Size(300, 100);
        }

        public MonitorMessageList ChatList
        {
            get { return _list; }
        }

        /// <summary>
        /// -1 when nothing is selected. Setting it neither raises SelectedIndexChanged nor repaints.
        /// </summary>
        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set { _selectedIndex = value; }
        }

        public MonitorChat SelectedChat
        {
            get
            {
                if (_selectedIndex >= 0 && _selectedIndex < _list.Count)
                    return _list[_selectedIndex];
                return new MonitorChat();
            }
        }

        /// <summary>
        /// Measures again at the current width and keeps the scroll position.
        /// </summary>
        public void setScroll()
        {
            InvalidateHeights();
            Invalidate();
        }

        /// <summary>
        /// The width changed: text is wrapped again and the view stays at the bottom if it was there.
        /// </summary>
        public void resizingScroll()
        {
            bool atBottom = VerticalScroll.Value + ClientSize.Height >= AutoScrollMinSize.Height;
            InvalidateHeights();
            if (atBottom)
                _scrollToBottom = true;
            Invalidate();
        }

        /// <summary>
        /// A message was added: the next paint scrolls to the last one.
        /// </summary>
        public void addingScroll()
        {
            _scrollToBottom = true;
            Invalidate();
        }

        private void InvalidateHeights()
        {
            foreach (MonitorChat chat in _list.Messages)
                chat.HeightIsValid = false;
        }

        private string Header(MonitorChat chat)
        {
            if (chat.SendCode == SCode.StatusMessage)
                return string.Empty;
            string header = chat.SenderName;
            if (chat.SendCode == SCode.Participant && !string.IsNullOrEmpty(chat.ReceiverName))
                header += " (" + chat.ReceiverName + ")";
            return header + ":";
        }

        private int TextWidth
        {
            get { return Math.Max(20, ClientSize.Width - 2 * Pad - SystemInformation.VerticalScrollBarWidth); }
        }

        private void Measure(Graphics g, MonitorChat chat)
        {
            int width = TextWidth;
            float height = 2 * Pad;
            string header = Header(chat);
            if (header.Length > 0)
                height += g.MeasureString(header, fontSender, width).Height;
            if (!string.IsNullOrEmpty(chat.Quote))
                height += g.MeasureString(chat.Quote, fontQuote, width).Height;
            height += g.MeasureString(chat.ChatMessage ?? string.Empty, chat.SendCode == SCode.StatusMessage ? fontQuote : fontMessage, width).Height;
            chat.MessageHeight = (int)Math.Ceiling(height);
            chat.HeightIsValid = true;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            int total = 0;
            foreach (MonitorChat chat in _list.Messages)
            {
                if (!chat.HeightIsValid)
                    Measure(g, chat);
                total += chat.MessageHeight;
            }
            Size wanted = new Size(0, total);
            if (AutoScrollMinSize != wanted)
                AutoScrollMinSize = wanted;
            if (_scrollToBottom)
            {
                _scrollToBottom = false;
                AutoScrollPosition = new Point(0, total);
            }

            int y = AutoScrollPosition.Y;
            int width = TextWidth;
            for (int i = 0; i < _list.Count; i++)
            {
                MonitorChat chat = _list[i];
                if (y + chat.MessageHeight >= 0 && y < ClientSize.Height)
                {
                    if (i == _selectedIndex)
                        g.FillRectangle(SystemBrushes.Highlight, 0, y, ClientSize.Width, chat.MessageHeight);
                    Brush textBrush = i == _selectedIndex ? SystemBrushes.HighlightText : Brushes.Black;
                    float top = y + Pad;
                    string header = Header(chat);
                    if (header.Length > 0)
                    {
                        g.DrawString(header, fontSender, chat.Moderator && i != _selectedIndex ? Brushes.DarkBlue : textBrush, new RectangleF(Pad, top, width, ClientSize.Height));
                        top += g.MeasureString(header, fontSender, width).Height;
                    }
                    if (!string.IsNullOrEmpty(chat.Quote))
                    {
                        g.DrawString(chat.Quote, fontQuote, i == _selectedIndex ? textBrush : Brushes.Gray, new RectangleF(Pad + 8, top, width - 8, ClientSize.Height));
                        top += g.MeasureString(chat.Quote, fontQuote, width).Height;
                    }
                    bool status = chat.SendCode == SCode.StatusMessage;
                    g.DrawString(chat.ChatMessage ?? string.Empty, status ? fontQuote : fontMessage, status && i != _selectedIndex ? Brushes.Gray : textBrush, new RectangleF(Pad, top, width, ClientSize.Height));
                }
                y += chat.MessageHeight;
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            int hit = -1;
            int y = AutoScrollPosition.Y;
            for (int i = 0; i < _list.Count; i++)
            {
                y += _list[i].MessageHeight;
                if (e.Y < y)
                {
                    hit = i;
                    break;
                }
            }
            if (hit == -1 || _list[hit].SendCode == SCode.StatusMessage)
                return;
            // Clicking the selected message again clears the selection.
            _selectedIndex = hit == _selectedIndex ? -1 : hit;
            if (SelectedIndexChanged != null)
                SelectedIndexChanged(this, EventArgs.Empty);
            Invalidate();
        }

        protected override void OnResize(EventArgs eventargs)
        {
            base.OnResize(eventargs);
            InvalidateHeights();
        }
    }
}

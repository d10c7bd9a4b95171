using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// A details ListView that hosts controls in its cells (status labels, icon rows, check
    /// boxes). Each hosted control belongs to a ListViewItem, so it follows its row through
    /// sorting; the controls are laid over their cells whenever the list paints.
    /// </summary>
    public class SessionListView : ListView
    {
        private const int WM_PAINT = 0x000F;

        public class EmbeddedControl
        {
            public Control Control;
            public int Column;
            public ListViewItem Item;
            public DockStyle Dock;
        }

        private readonly List<EmbeddedControl> m_Embedded = new List<EmbeddedControl>();
        private readonly Dictionary<int, int> m_MinWidths = new Dictionary<int, int>();
        private bool m_SuppressPaint;

        public List<EmbeddedControl> EmbeddedControls
        {
            get { return m_Embedded; }
        }

        /// <summary>
        /// While true the list does not redraw, so a batch of changes shows at once.
        /// </summary>
        public bool SuppressPaint
        {
            get { return m_SuppressPaint; }
            set
            {
                if (value == m_SuppressPaint)
                    return;
                m_SuppressPaint = value;
                if (value)
                {
                    BeginUpdate();
                }
                else
                {
                    EndUpdate();
                    UpdateControlRows();
                }
            }
        }

        /// <summary>
        /// The last row that can be seen.
        /// </summary>
        public ListViewItem BottomItem
        {
            get
            {
                if (Items.Count == 0)
                    return null;
                ListViewItem item = GetItemAt(4, ClientSize.Height - 4);
                return item ?? Items[Items.Count - 1];
            }
        }

        public void AddEmbeddedControl(Control c, int col, int row)
        {
            AddEmbeddedControl(c, col, row, DockStyle.Fill);
        }

        public void AddEmbeddedControl(Control c, int col, int row, DockStyle dock)
        {
            if (c == null)
                throw new ArgumentNullException("c");
            if (col < 0 || col >= Columns.Count || row < 0 || row >= Items.Count)
                throw new ArgumentOutOfRangeException();
            m_Embedded.Add(new EmbeddedControl { Control = c, Column = col, Item = Items[row], Dock = dock });
            c.Click += EmbeddedControl_Click;
            Controls.Add(c);
            UpdateControlRows();
        }

        public Control GetEmbeddedControl(int col, int row)
        {
            foreach (EmbeddedControl ec in m_Embedded)
            {
                if (ec.Column == col && ec.Item.Index == row)
                    return ec.Control;
            }
            return null;
        }

        public Control GetEmbeddedControl(ListViewItem item)
        {
            foreach (EmbeddedControl ec in m_Embedded)
            {
                if (ec.Item == item)
                    return ec.Control;
            }
            return null;
        }

        public void RemoveEmbeddedControl(Control c)
        {
            for (int i = m_Embedded.Count - 1; i >= 0; i--)
            {
                if (m_Embedded[i].Control == c)
                {
                    c.Click -= EmbeddedControl_Click;
                    Controls.Remove(c);
                    m_Embedded.RemoveAt(i);
                }
            }
        }

        public void ClearEmbeddedControls()
        {
            foreach (EmbeddedControl ec in m_Embedded)
            {
                ec.Control.Click -= EmbeddedControl_Click;
                Controls.Remove(ec.Control);
            }
            m_Embedded.Clear();
        }

        /// <summary>
        /// The column never gets narrower than width.
        /// </summary>
        public void SetMinimumWidth(int col, int width)
        {
            m_MinWidths[col] = width;
            if (col < Columns.Count && Columns[col].Width < width)
                Columns[col].Width = width;
        }

        /// <summary>
        /// Lays every hosted control over its cell again, after rows moved or the list scrolled.
        /// Controls of removed or hidden rows are hidden.
        /// </summary>
        public void UpdateControlRows()
        {
            if (m_SuppressPaint)
                return;
            foreach (EmbeddedControl ec in m_Embedded)
            {
                if (ec.Item.ListView != this || ec.Column >= Columns.Count)
                {
                    ec.Control.Visible = false;
                    continue;
                }
                Rectangle cell = ec.Item.SubItems.Count > ec.Column ? ec.Item.SubItems[ec.Column].Bounds : ec.Item.Bounds;
                if (ec.Column == 0)
                    cell.Width = Columns[0].Width;
                Rectangle r = cell;
                switch (ec.Dock)
                {
                    case DockStyle.Left:
                        r.Width = Math.Min(ec.Control.Width, cell.Width);
                        break;
                    case DockStyle.None:
                        r.Size = new Size(Math.Min(ec.Control.Width, cell.Width), Math.Min(ec.Control.Height, cell.Height));
                        r.Offset((cell.Width - r.Width) / 2, (cell.Height - r.Height) / 2);
                        break;
                }
                ec.Control.Bounds = r;
                ec.Control.Visible = cell.Bottom > 0 && cell.Top < ClientSize.Height;
            }
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_PAINT)
                UpdateControlRows();
        }

        protected override void OnColumnWidthChanged(ColumnWidthChangedEventArgs e)
        {
            int min;
            if (m_MinWidths.TryGetValue(e.ColumnIndex, out min) && Columns[e.ColumnIndex].Width < min)
                Columns[e.ColumnIndex].Width = min;
            base.OnColumnWidthChanged(e);
            UpdateControlRows();
        }

        /// <summary>
        /// A click on a hosted control selects its row.
        /// </summary>
        private void EmbeddedControl_Click(object sender, EventArgs e)
        {
            foreach (EmbeddedControl ec in m_Embedded)
            {
                if (ec.Control == sender && ec.Item.ListView == this)
                {
                    if ((ModifierKeys & Keys.Control) == 0)
                        SelectedItems.Clear();
                    ec.Item.Selected = true;
                    break;
                }
            }
        }
    }

    /// <summary>
    /// The on-task list of NordeDorOnTaskStatus, whose icon column holds one icon row per user.
    /// </summary>
    public class OnTaskListView : SessionListView
    {
    }

    /// <summary>
    /// Sorts the on-task list by the clicked column's text; the icon column (1) sorts by the
    /// on-task state that each row's icon control keeps in its Tag.
    /// </summary>
    public class OtamListViewColumnSorter : System.Collections.IComparer
    {
        private readonly List<SessionListView.EmbeddedControl> m_Embedded;

        public int SortColumn;
        public SortOrder Order = SortOrder.None;

        public OtamListViewColumnSorter(List<SessionListView.EmbeddedControl> embedded)
        {
            m_Embedded = embedded;
        }

        public int Compare(object x, object y)
        {
            ListViewItem a = (ListViewItem)x;
            ListViewItem b = (ListViewItem)y;
            int result = SortColumn == 1
                ? string.Compare(StateOf(a), StateOf(b), StringComparison.OrdinalIgnoreCase)
                : string.Compare(TextOf(a), TextOf(b), StringComparison.CurrentCultureIgnoreCase);
            if (Order == SortOrder.Descending)
                return -result;
            return Order == SortOrder.Ascending ? result : 0;
        }

        private string TextOf(ListViewItem item)
        {
            return SortColumn < item.SubItems.Count ? item.SubItems[SortColumn].Text : string.Empty;
        }

        private string StateOf(ListViewItem item)
        {
            foreach (SessionListView.EmbeddedControl ec in m_Embedded)
            {
                if (ec.Item == item && ec.Column == 1)
                    return Convert.ToString(ec.Control.Tag);
            }
            return string.Empty;
        }
    }
}

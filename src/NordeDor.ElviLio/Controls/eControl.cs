namespace NordeDor.ElviLio.Controls
{
    using System.Windows.Forms;

    /// <summary>
    /// A control placed in a cell of a list view item.
    /// </summary>
    public struct eControl
    {
        /// <summary>
        /// The cell is given by Column and Row within Item, and Dock sets how the control fills it.
        /// </summary>
        public Control Control;
        public int Column;
        public int Row;
        public DockStyle Dock;
        public ListViewItem Item;
    }
}

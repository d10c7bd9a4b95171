/*
 * Owner-drawn drop-down list in which each item shows an icon and text, and carries a path key, an
 * indent level and an attached object. Measuring items records the widest icon-plus-text width,
 * and opening the list sets the drop-down width from it. Drawing paints the icon, then a
 * background and the text to its right, indented only while the list is open. SelectItem finds an
 * item by its path, and every method casts items to NordeDorComboItem.
 */
using System.Drawing;
using System.Windows.Forms;
using NordeDor.ElviLio;

namespace NordeDor.ElviLio.Controls
{
	public class NordeDorComboBox : ComboBox
	{
		/// <summary>
		/// Widest measured item in pixels: text width plus icon width plus a 3-pixel gap. It only
		/// grows, so removing items never narrows the drop-down.
		/// </summary>
		int maxwid = 0;
		public NordeDorComboBox()
		{
			this.Sorted = false;
			this.DropDownStyle = ComboBoxStyle.DropDownList;
			this.DrawMode = DrawMode.OwnerDrawVariable;
			this.IntegralHeight = true;
            this.ItemHeight = 16;
		}

        public void SelectItem(string strPath)
        {
            foreach (object oItem in Items)
            {
                // Every item must be a NordeDorComboItem or this cast throws. The first exact,
                // case-sensitive match wins. With no match, the selection stays unchanged.
                if (((NordeDorComboItem)oItem).FullPath == strPath)
                {
                    this.SelectedItem = oItem;
                    break;
                }
            }
        }
		protected override void OnMeasureItem(MeasureItemEventArgs e)
		{
			if (e.Index > -1)
			{
				string strText = ((NordeDorComboItem)this.Items[e.Index]).Text;
				System.Drawing.Graphics g = this.CreateGraphics();
				e.ItemHeight = (int)g.MeasureString(strText, new Font(strText, 10)).Height;
				int iTestWidth = 0;
				iTestWidth = (int)g.MeasureString(strText, new Font(strText, 10)).Width;
				iTestWidth += ((NordeDorComboItem)this.Items[e.Index]).myIcon.Width + 3;
				if (iTestWidth > maxwid)
					maxwid = iTestWidth;
				// Heights above 20 pixels are capped at 20.
				if (e.ItemHeight > 20)
				{
					e.ItemHeight = 20;
				}
			}
			else
			{
				base.OnMeasureItem(e);
			}
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			if (e.Index > -1)
			{
				string strText = ((NordeDorComboItem)this.Items[e.Index]).Text;
				Font myFont = new Font("Microsoft Sans Serif", 8);
				int iIndent = 0;
				// Indent applies only in the open list, so the closed box shows the item flush
				// left; Indent 2 shifts it by 28 pixels.
				if (this.DroppedDown)
				{
					iIndent = ((NordeDorComboItem)this.Items[e.Index]).Indent * 14;
				}
				// The background fill starts right of the icon, so the icon area keeps its own
				// look when highlighted.
				if ((e.State & DrawItemState.Focus) == 0)
				{
					e.Graphics.FillRectangle(new SolidBrush(SystemColors.Window), e.Bounds.X + ((NordeDorComboItem)this.Items[e.Index]).myIcon.Width + iIndent, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);
					e.Graphics.DrawString(strText, myFont, new SolidBrush(SystemColors.WindowText), e.Bounds.X + ((NordeDorComboItem)this.Items[e.Index]).myIcon.Width + 3 + iIndent, e.Bounds.Y);
				}
				else
				{
					e.Graphics.FillRectangle(new SolidBrush(SystemColors.Highlight), e.Bounds.X + ((NordeDorComboItem)this.Items[e.Index]).myIcon.Width + iIndent, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);
					e.Graphics.DrawString(strText, myFont, new SolidBrush(SystemColors.HighlightText), e.Bounds.X + ((NordeDorComboItem)this.Items[e.Index]).myIcon.Width + 3 + iIndent, e.Bounds.Y);
				}
				e.Graphics.DrawImage(((NordeDorComboItem)this.Items[e.Index]).myIcon, new Point(e.Bounds.X + iIndent, e.Bounds.Y));
			}
			base.OnDrawItem(e);
		}

		protected override void OnDropDown(System.EventArgs e)
		{
			// The 30-pixel margin turns a maxwid of 120 into a 150-pixel drop-down.
			this.DropDownWidth = maxwid + 30;
			base.OnDropDown(e);
		}

    }

	public class NordeDorComboItem
	{
        public object oNetResource;
        /// <summary>
        /// Arguments are stored as given, and drawing and measuring read the icon's Width, so a
        /// null icon throws there.
        /// </summary>
        public NordeDorComboItem(string text, Image ico, string FullPath, int indent, object NetResource)
		{
			this.Text = text;
			this.myIcon = ico;
			this.FullPath = FullPath;
			this.Indent = indent;
            this.oNetResource = NetResource;
		}

		public string Text;
		public Image myIcon;
		public string FullPath;
		public int Indent;
	}
	
}

/*
 * A user control that lays out a horizontal row of picture boxes and labels, placing each at its
 * slot index times 1.3 icon widths. AddIcon, AddCount and AddGroupNum each append one child, tag
 * it with the current numIcons as its slot index, and wire its double-click, mouse-up and click to
 * shared handlers. Double-clicks are re-raised as IconDoubleClicked carrying that slot index,
 * mouse-ups as IconMouseUp, and clicks as the row's own Click. RemoveIcons disposes every child
 * and resets the counter, so the next item starts again at slot zero.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using NordeDor.ElviLio.Properties;

namespace NordeDor.ElviLio.Controls
{
	public class NordeDorIconRow : System.Windows.Forms.UserControl
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private int numIcons;
		/// <summary>
		/// With the parameterless constructor this stays zero, so added icons get zero size and
		/// every slot sits at x = 0.
		/// </summary>
		private System.Drawing.Size iconSize = new System.Drawing.Size(0, 0);
		public delegate void IconDoubleClickedDelegate(object sender, int iconIndex);
		private IconDoubleClickedDelegate IconDoubleClickedEvent;
		public event IconDoubleClickedDelegate IconDoubleClicked
		{
			add
			{
				IconDoubleClickedEvent = (IconDoubleClickedDelegate)System.Delegate.Combine(IconDoubleClickedEvent, value);
			}
			remove
			{
				IconDoubleClickedEvent = (IconDoubleClickedDelegate)System.Delegate.Remove(IconDoubleClickedEvent, value);
			}
		}
		private MouseEventHandler IconMouseUpEvent;
		public event MouseEventHandler IconMouseUp
		{
			add
			{
				IconMouseUpEvent = (MouseEventHandler)MouseEventHandler.Combine(IconMouseUpEvent, value);
			}
			remove
			{
				IconMouseUpEvent = (MouseEventHandler)MouseEventHandler.Remove(IconMouseUpEvent, value);
			}
		}
		public NordeDorIconRow()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		public NordeDorIconRow(Size inSize)
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			iconSize = inSize;
		}

		public void RemoveIcons()
		{
			// Walking backward keeps the remaining indices valid even if a disposed child leaves
			// the collection.
			for (int i = Controls.Count - 1; i >= 0; i--)
			{
				Controls[i].Dispose();
			}
			Controls.Clear();
			numIcons = 0;
		}

		public void AddIcon(Image inIcon)
		{
			PictureBox P = new PictureBox();
			P.Image = inIcon;
			P.Size = iconSize;
			// With 32-pixel icons, 32 * 1.3 = 41.6 truncates to 41, so slot 2 starts at x = 82.
			P.Location = new Point((int)(iconSize.Width * 1.3) * numIcons, 0);
			// P_DoubleClick reads this tag back, so it must hold the index from before numIcons is
			// incremented.
			P.Tag = numIcons;
			numIcons++;
			P.DoubleClick += new System.EventHandler(this.P_DoubleClick);
			P.MouseUp += new MouseEventHandler(this.P_MouseUp);
			P.Click += new EventHandler(P_Click);
			// The width spans all slots so far: three 32-pixel icons give 41 * 3 = 123.
			Size = new Size((int)(iconSize.Width * 1.3) * numIcons, iconSize.Height);
			Controls.Add(P);
		}

		public void AddCount(int CountVal)
		{
			Label L = new Label();
			L.Text = string.Format(Resources.TextInsideParens, CountVal.ToString());
			L.AutoSize = true;
			L.Location = new Point((int)(iconSize.Width * 1.3) * numIcons, 0);
			L.Tag = numIcons;
			numIcons++;
			L.DoubleClick += new System.EventHandler(this.P_DoubleClick);
			L.MouseUp += new MouseEventHandler(this.P_MouseUp);
			L.Click += new EventHandler(this.P_Click);
			// The label's text width isn't known here, so the width is left as is and AutoSize
			// lets the row grow to fit.
			Size = new Size(Width, iconSize.Height);
			AutoSize = true;
			Controls.Add(L);
		}
		/// <summary>
		/// Adds the group num to the row of icons.
		/// </summary>
		public void AddGroupNum(int groupNum)
		{
			try
			{
				Label groupNumLabel = new Label();
				groupNumLabel.Text = groupNum.ToString();
				groupNumLabel.AutoSize = true;
				groupNumLabel.Location = new Point((int)(iconSize.Width * 1.3) * numIcons, 0);
				groupNumLabel.Tag = numIcons;
				numIcons++;
				groupNumLabel.DoubleClick += new System.EventHandler(this.P_DoubleClick);
				groupNumLabel.MouseUp += new MouseEventHandler(this.P_MouseUp);
				groupNumLabel.Click += new EventHandler(this.P_Click);
				Size = new Size(Width, iconSize.Height);
				AutoSize = true;
				Controls.Add(groupNumLabel);
			}
			catch (System.Exception ex)
			{
				// The exception is logged and swallowed, so the row may be left without this
				// label.
				NordeDor.Common.Log.WriteException(ex);
			}
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Name = "NordeDorIconRow";
			this.Size = new System.Drawing.Size(0, 0);
		}
		#endregion

		private void P_DoubleClick(object sender, System.EventArgs e)
		{
			if (IconDoubleClickedEvent != null)
			{
				// This cast relies on every child getting an int Tag from one of the Add methods.
				int curIconIndex = (int)((Control)sender).Tag;
				IconDoubleClickedEvent(this, curIconIndex);
            }
        }
        private void P_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (IconMouseUpEvent != null)
			{
				// The row becomes the sender, but the event args keep their coordinates relative
				// to the child that raised them.
				IconMouseUpEvent(this, e);
			}
		}

		private void P_Click(object sender, System.EventArgs e)
		{
			OnClick(e);
		}
	}
}

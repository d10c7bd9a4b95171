/*
 * Builds a WinForms thumbnail tile for a film strip: a picture box above a caption, with a context
 * menu of panel commands. Clicks on the tile, the picture or the caption, and choices from the
 * menu, are turned into FilmStripViewerEventHandler events that carry the modifier keys and mouse
 * buttons. The Selected, isCurrent and HasBeenAdded flags set the tile's look; _Paint reads them
 * on each redraw and also tells a parent FilmStripViewer which tile is active. Prepared-notes mode
 * must be set before BuildContextMenus runs, because it decides which menu is built and which
 * events get a placeholder handler.
 */
namespace NordeDor.ElviLio.Client
{
	#region Required Libraries
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Drawing;
	#endregion

	/// <summary>
	/// Event data for every tile event: the modifier keys held and the mouse buttons, read when the
	/// event is raised.
	/// </summary>
	public class FilmStripViewerEventArgs : EventArgs
	{
		public Keys modKeys;
		public MouseButtons buttons;
		public FilmStripViewerEventArgs(Keys mKeys, MouseButtons btn)
		{
			modKeys = mKeys;
			buttons = btn;
		}
	}
	public class FilmStripViewerItem : UserControl
	{
		#region myStuffz!
		#region Member Variables
		private Guid _myGuid = Guid.Empty;
        /// <summary>
        /// Lets the isCurrent setter repaint through Invoke when it is set from a thread other than
        /// the one that owns the control.
        /// </summary>
        private delegate void delInvalidate();
		private ContextMenu cmFilmPanel;
		private Container components;
		#endregion

		#region Events and Declarations
		public delegate void fsMoveTo(object sender);
		/// <summary>
		/// Backing delegates for the public raise_* events; the handlers below call them directly
		/// rather than testing for null first.
		/// </summary>
		private FilmStripViewerEventHandler dClick = null;
		private FilmStripViewerEventHandler sClick = null;
		private FilmStripViewerEventHandler mDown = null;
		private FilmStripViewerEventHandler MoveToClick = null;
		private FilmStripViewerEventHandler CutPanelAt = null;
		private FilmStripViewerEventHandler Copy = null;
		private FilmStripViewerEventHandler Paste = null;
		private FilmStripViewerEventHandler InsertPanelBefore = null;
		private FilmStripViewerEventHandler InsertPanelAfter = null;
		private FilmStripViewerEventHandler ClearPanel = null;
		private FilmStripViewerEventHandler Delete = null;
		private FilmStripViewerEventHandler PNInsertPanel = null;
		#endregion

		#region Event Delegators
		public event FilmStripViewerEventHandler raise_dClick
		{
			add { this.dClick += value;}
			remove { this.dClick -= value;}
		}
		public event FilmStripViewerEventHandler raise_sClick
		{
			add { this.sClick += value;}
			remove { this.sClick -= value;}
		}
		public event FilmStripViewerEventHandler raise_mDown
		{
			add {this.mDown += value;}
			remove { this.mDown -= value;}
		}
		public event FilmStripViewerEventHandler raise_MoveToClick
		{
			add { this.MoveToClick += value;}
			remove { this.MoveToClick -= value;}
		}
		public event FilmStripViewerEventHandler raise_CutPanelAt
		{
			add { this.CutPanelAt += value;}
			remove { this.CutPanelAt -= value;}
		}
		public event FilmStripViewerEventHandler raise_Copy
		{
			add { this.Copy += value;}
			remove { this.Copy -= value;}
		}
		public event FilmStripViewerEventHandler raise_Paste
		{
			add { this.Paste += value;}
			remove { this.Paste -= value;}
		}
		public event FilmStripViewerEventHandler raise_InsertPanelBefore
		{
			add { this.InsertPanelBefore += value;}
			remove { this.InsertPanelBefore -= value;}
		}
		public event FilmStripViewerEventHandler raise_InsertPanelAfter
		{
			add { this.InsertPanelAfter += value;}
			remove { this.InsertPanelAfter -= value;}
		}
		public event FilmStripViewerEventHandler raise_ClearPanel
		{
			add { this.ClearPanel += value;}
			remove { this.ClearPanel -= value;}
		}
		public event FilmStripViewerEventHandler raise_Delete
		{
			add { this.Delete += value;}
			remove { this.Delete -= value;}
		}
		public event FilmStripViewerEventHandler raise_PNInsertPanel
		{
			add { this.PNInsertPanel += value;}
			remove { this.PNInsertPanel -= value;}
		}

		#endregion
		#endregion

		#region you're so controlboxed. (sorry, it's an SNL line...remember them?!)
		/// <summary>
		/// _pictureBox and _caption are the two child controls; InitializeComponent wires their
		/// clicks to the same handlers as the tile itself.
		/// </summary>
		private PictureBox _pictureBox;
		private Label _caption;
        /// <summary>
        /// Holds the measured height of a placeholder caption string; only the four-argument
        /// constructor sets it.
        /// </summary>
        private int _nCaptionHeight;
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
		/// When this is true and the parent is in prepared-notes mode, _Paint draws a dark green
		/// band and turns the caption white.
		/// </summary>
		private bool _hasBeenInserted = false;
		private bool _isPreparedNotes = false;
		private bool _isCurrent = false;
		private bool isSelected;
		/// <summary>
		/// Records the button from the last MouseDown, because Click only carries plain EventArgs;
		/// it starts as Left so a click that had no MouseDown still reports a button.
		/// </summary>
		private MouseButtons _mouseButton = System.Windows.Forms.MouseButtons.Left;
		#endregion

		/// <summary>
		/// Builds a tile at 120x90 with the regular editing menu, since _isPreparedNotes is still
		/// false when BuildContextMenus runs.
		/// </summary>
		public FilmStripViewerItem()
		{
			InitializeComponent();
			BuildContextMenus();
			this.Size = new Size(120,90);
			// The empty handlers keep these three delegates non-null, so the click and mouse-down
			// handlers can raise them before any outside code subscribes.
			raise_mDown += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			raise_sClick += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			raise_dClick += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			SizeAndPlace();		
		}

		/// <summary>
		/// Out of a session, all five editing items are enabled. In a session they are disabled;
		/// with isMod true, the two insert items are left in whatever state they already had. Copy
		/// and paste are never changed here.
		/// </summary>
		public void ContextMenuSessionState(bool inSession, bool isMod)
		{
			if(inSession == true)
			{
				if(isMod == false)
				{
					cmInsertPanelAfter.Enabled = false;
					cmInsertPanelBefore.Enabled = false;
					cmClearPanel.Enabled = false;
					cmDeletePanel.Enabled = false;
					cmCutPanel.Enabled = false;
				}
				else
				{
					cmClearPanel.Enabled = false;
					cmDeletePanel.Enabled = false;
					cmCutPanel.Enabled = false;
				}
			}
			else
			{
				cmInsertPanelAfter.Enabled = true;
				cmInsertPanelBefore.Enabled = true;
				cmClearPanel.Enabled = true;
				cmDeletePanel.Enabled = true;
				cmCutPanel.Enabled = true;
			}
		}

		/// <summary>
		/// Chooses the menu from _isPreparedNotes: a single default item, or the cut, copy, paste,
		/// delete, insert and clear items split by spacer items. Each call adds items and Click
		/// handlers again, so it should run only once per tile.
		/// </summary>
		private void BuildContextMenus()
		{
			if(_isPreparedNotes)
			{
				cmPNInsertPanel.Text = NordeDor.ElviLio.Properties.Resources.AppendPreparedPanel;
				cmPNInsertPanel.DefaultItem = true;
				cmPNInsertPanel.Click +=new EventHandler(cmPNInsertPanel_Click);
				cmFilmPanel.MenuItems.Add(cmPNInsertPanel);
			}
			else
			{
				cmCutPanel.Text = NordeDor.ElviLio.Properties.Resources.CutPanel;
				cmCutPanel.Click +=new EventHandler(cmCutPanel_Click);
				cmCopyPanel.Text = NordeDor.ElviLio.Properties.Resources.CopyPanel;
				cmCopyPanel.Click +=new EventHandler(cmCopyPanel_Click);
				cmDeletePanel.Text = NordeDor.ElviLio.Properties.Resources.DeletePanel;
				cmDeletePanel.Click +=new EventHandler(cmDeletePanel_Click);
				cmPastePanel.Text = NordeDor.ElviLio.Properties.Resources.PastePanel;
				cmPastePanel.Click +=new EventHandler(cmPastePanel_Click);
				cmSpacer2.Text = NordeDor.ElviLio.Properties.Resources.ContextMenuSpacer;
				cmInsertPanelBefore.Text = NordeDor.ElviLio.Properties.Resources.InsertPanelBefore;
				cmInsertPanelBefore.Click +=new EventHandler(cmInsertPanelBefore_Click);
				cmInsertPanelAfter.Text = NordeDor.ElviLio.Properties.Resources.InsertPanelAfter;
				cmInsertPanelAfter.Click +=new EventHandler(cmInsertPanelAfter_Click);
				cmSpacer3.Text = NordeDor.ElviLio.Properties.Resources.ContextMenuSpacer;
				cmClearPanel.Text = NordeDor.ElviLio.Properties.Resources.ClearPanel;
				cmClearPanel.Click +=new EventHandler(cmClearPanel_Click);

				cmFilmPanel.MenuItems.AddRange(new MenuItem[] {cmCutPanel,cmCopyPanel,cmPastePanel,cmDeletePanel,cmSpacer2,cmInsertPanelBefore,cmInsertPanelAfter,cmSpacer3,cmClearPanel});
			}
		}

		public bool HasBeenAdded{
			get{
				return _hasBeenInserted;
			}
			set{
				_hasBeenInserted = value;
			}
		}
		/// <summary>
		/// Changing the value invalidates the tile and its children, so the blue border is drawn or
		/// removed at the next paint.
		/// </summary>
		public bool Selected
		{
			get{return isSelected;}
			set
			{
				isSelected = value;
				this.Invalidate(true);
			}
		}
		public Guid id{
			get{ return _myGuid;}
			set{ _myGuid = value;}
		}
		/// <summary>
		/// Repaints after each change, so _Paint can draw or clear the gray border and update the
		/// parent's active panel; off the UI thread the repaint is sent through Invoke.
		/// </summary>
		public bool isCurrent{
			get{return _isCurrent;}
			set{ _isCurrent = value;
                if (InvokeRequired)
                {
                    delInvalidate del = new delInvalidate(DoInvalidate);
                    this.Invoke(del);
                }
                else
                {
                    this.Invalidate(true);
                }
                
            }
		}
		public bool IsPreparedNotes{
			get{return _isPreparedNotes;}
			set{_isPreparedNotes = value;}
		 }
		public Image Image{
			get{return _pictureBox.Image;}
			set{
                   _pictureBox.Image = value;
				}
		}
		/// <summary>
		/// The caption gets a fixed 36-pixel width and is centred: for a 130-wide tile, Left = (130
		/// - 36) / 2 = 47. Its Top sits 6 pixels under the picture box, while SizeAndPlace uses 2.
		/// </summary>
		public string Caption{
			get{return _caption.Text;}
			set{_caption.Height = 15;
				_caption.Width = 36;
				_caption.Text = value;
				_caption.Top = this._pictureBox.Height + 6;
				_caption.TextAlign = ContentAlignment.TopCenter;
				int x = (this.Width - _caption.Width)/2;
				_caption.Left = x;}
		}
		/// <summary>
		/// The tile is the image size plus 10 in width and plus 30 in height, for the 5-pixel
		/// margins and the caption: a 100x75 image gives a 110x105 tile. isPN is stored before
		/// BuildContextMenus so the right menu is built.
		/// </summary>
		public FilmStripViewerItem(Size sz, Image img, string caption, bool isPN)
		{
			InitializeComponent();
			this._isPreparedNotes = isPN;
			BuildContextMenus();
			using (Graphics gMeasure = this.CreateGraphics())
				_nCaptionHeight = (int)gMeasure.MeasureString(NordeDor.ElviLio.Properties.Resources.CaptionHeightPlaceHolder, _caption.Font).Height;
			int newHeight = sz.Height + 10 + 20; 
			int newWidth = sz.Width + 10;
			this.Size = new Size(newWidth,newHeight);
			this._pictureBox.Height = sz.Height;
			this._pictureBox.Width = sz.Width;
			this._caption.Text = caption;
			this.Image = img;
			this.Selected = false;
			raise_mDown += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			raise_sClick += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			raise_dClick += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			// Only the events of the menu that was built get a placeholder handler, to match the
			// items that can raise them.
			if(!IsPreparedNotes)
			{
				raise_MoveToClick +=new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_CutPanelAt += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_Copy += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_Paste += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_InsertPanelBefore += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_InsertPanelAfter += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_ClearPanel += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
				raise_Delete += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			}
			else
			{
				raise_PNInsertPanel += new FilmStripViewerEventHandler(this._dummyHandlerForSelfEvents);
			}
			// Runs last so the picture box is at (5,5) and the caption is placed from the final
			// sizes: for 110x105, caption Top = 77 and Left = 37.
			SizeAndPlace();
		}

        private void DoInvalidate()
        {
            this.Invalidate();
        }

		/// <summary>
		/// Overwrites the designer positions. It sets the caption width, so any caption text is
		/// clipped to 36 pixels.
		/// </summary>
		private void SizeAndPlace()
		{
			_caption.Height = 15;
			_caption.Width = 36;
			_pictureBox.Location = new Point(5,5);
			_caption.Top = this._pictureBox.Height + 2;
			_caption.TextAlign = ContentAlignment.TopCenter;
			int x = (this.Width - _caption.Width)/2;
			_caption.Left = x;	

		}

		/// <summary>
		/// Disposes the designer container, then lets the base class dispose the child controls.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing)
			{
				if(components!= null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Designer generated code
		/// <summary>
		/// Every Click, DoubleClick and MouseDown on the tile, picture or caption goes to the same
		/// three handlers, so the tile acts as one target.
		/// </summary>
		private void InitializeComponent() 
		{
			this._pictureBox = new System.Windows.Forms.PictureBox();
			this._caption = new System.Windows.Forms.Label();
			this.cmFilmPanel = new System.Windows.Forms.ContextMenu();
			this.SuspendLayout();
			// 
			// _pictureBox
			// 
			this._pictureBox.BackColor = System.Drawing.Color.Transparent;
			this._pictureBox.Location = new System.Drawing.Point(16, 8);
			this._pictureBox.Name = "_pictureBox";
			this._pictureBox.Size = new System.Drawing.Size(105, 105);
			this._pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this._pictureBox.TabIndex = 0;
			this._pictureBox.TabStop = false;
			this._pictureBox.Click += new System.EventHandler(this._click);
			this._pictureBox.DoubleClick += new System.EventHandler(this._doubleClick);
			this._pictureBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this._mouseDown);
			// 
			// _caption
			// 
			this._caption.BackColor = System.Drawing.Color.Transparent;
			this._caption.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._caption.Location = new System.Drawing.Point(16, 120);
			this._caption.Name = "_caption";
			this._caption.Size = new System.Drawing.Size(35, 16);
			this._caption.TabIndex = 1;
			this._caption.Text = "";
			this._caption.Click += new System.EventHandler(this._click);
			this._caption.DoubleClick += new System.EventHandler(this._doubleClick);
			this._caption.MouseDown += new System.Windows.Forms.MouseEventHandler(this._mouseDown);
			// 
			// FilmStripViewerItem
			// 
			this.BackColor = System.Drawing.Color.LightGray;
			this.ContextMenu = this.cmFilmPanel;
			this.Controls.Add(this._caption);
			this.Controls.Add(this._pictureBox);
			this.Name = "FilmStripViewerItem";
			this.Size = new System.Drawing.Size(130, 130);
			this.Click += new System.EventHandler(this._click);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this._Paint);
			this.DoubleClick += new System.EventHandler(this._doubleClick);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this._mouseDown);
			this.ResumeLayout(false);
		}
		#endregion
		#region private stuffz!
		/// <summary>
		/// Draws a 2-pixel black shadow along the right and bottom edges of the picture. Next comes
		/// the gray current-tile border, then the blue selection border on top, then the
		/// prepared-notes band. The casts require the parent to be a FilmStripViewer.
		/// </summary>
		private void _Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Pen p = new Pen(Brushes.Black, 2);
            Pen pGray = new Pen(Brushes.Gray, 4);
            g.DrawLine(p,
                _pictureBox.Right + 1,
                _pictureBox.Top + 2,
                _pictureBox.Right + 1,
                _pictureBox.Bottom + 2);

            g.DrawLine(p,
                _pictureBox.Left + 2,
                _pictureBox.Bottom + 1,
                _pictureBox.Right + 1,
                _pictureBox.Bottom + 1);
            p.Dispose();

            // For a current tile outside prepared-notes mode, this also makes it the parent's
            // active panel and scrolls to it. The caption must parse as an integer, or Int32.Parse
            // throws during painting.
            if (this.Parent != null && !((FilmStripViewer)this.Parent).IsPreparedNotes && _isCurrent == true)
            {
                g.DrawRectangle(pGray, 2, 2, this.Width - 4, this.Height - 4);
                ((FilmStripViewer)this.Parent).ActivePanel = this;
                ((FilmStripViewer)this.Parent).MakeActivePanelVisible(Int32.Parse(this.Caption));
            }
            pGray.Dispose();
            if (Selected == true)
            {
                Pen pBlue = new Pen(Brushes.Blue, 3);
                g.DrawRectangle(pBlue, 2, 2, this.Width - 4, this.Height - 4);
                pBlue.Dispose();
            }
            if (_hasBeenInserted == true && ((FilmStripViewer)this.Parent).IsPreparedNotes)
            {
                // The band is 12 pixels wide and sits 17 pixels above the bottom edge, behind the
                // caption, which is why the caption is turned white.
                Pen pDGreen = new Pen(Brushes.DarkGreen, 12);
                g.DrawLine(pDGreen, 5, this.Height - 17, this.Width - 3, this.Height - 17);
                pDGreen.Dispose();
                ((Label)_caption).ForeColor = Color.White;
            }
        }
		/// <summary>
		/// Raises the double-click event first, then, in prepared-notes mode, marks the tile as
		/// added and repaints so the green band appears.
		/// </summary>
		private void _doubleClick(object sender, System.EventArgs e)
		{
			this.dClick(this, new FilmStripViewerEventArgs(Control.ModifierKeys,Control.MouseButtons));
			if(((FilmStripViewer)this.Parent).IsPreparedNotes)
				this.HasBeenAdded = true;
			this.Invalidate();
		}
		private void _click(object sender, System.EventArgs e)
		{
			if(_caption.Height > 0)
			{
				//dummy statement, just to "touch" the caption. Touching it makes MouseUp work.
			}
			// Reports the button saved by _mouseDown, because WinForms raises MouseDown before
			// Click.
			this.sClick(this,new FilmStripViewerEventArgs(Control.ModifierKeys, _mouseButton));
		}
		private void _mouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
            _mouseButton = e.Button;
			// Saves the button before raising the event, so the Click that follows reports the
			// same button.
			this.mDown(this,new FilmStripViewerEventArgs(Control.ModifierKeys, e.Button));
		}
		private void _dummyHandlerForSelfEvents(object sender, FilmStripViewerEventArgs e){}


		private void cmCutPanel_Click(object sender, System.EventArgs e)
		{
			this.CutPanelAt(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
		}
		private void cmInsertPanelBefore_Click(object sender, System.EventArgs e)
		{
			// Each menu handler raises its event with the current keys and buttons, and most then
			// clear the selection, which also repaints the tile.
			this.InsertPanelBefore(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}
		private void cmInsertPanelAfter_Click(object sender, System.EventArgs e)
		{
			this.InsertPanelAfter(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));	
			this.Selected = false;
		}
		private void cmCopyPanel_Click(object sender, System.EventArgs e)
		{
			this.Copy(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}
		private void cmPastePanel_Click(object sender, System.EventArgs e)
		{
			this.Paste(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}

		private void cmClearPanel_Click(object sender, System.EventArgs e)
		{
			this.ClearPanel(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}
		private void cmDeletePanel_Click(object sender, System.EventArgs e)
		{
			this.Delete(this,new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}
		private void cmPNInsertPanel_Click(object sender, System.EventArgs e)
		{
			this.PNInsertPanel(this, new FilmStripViewerEventArgs(Control.ModifierKeys, Control.MouseButtons));
			this.Selected = false;
		}

		#endregion

	}
}

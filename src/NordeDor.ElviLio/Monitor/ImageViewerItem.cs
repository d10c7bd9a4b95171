using System;
using System.Windows.Forms;
using System.Drawing;
using NordeDor.Common;
namespace NordeDor.ElviLio.Monitor
{
	//this is the arguments emited to all image viewer item events
	public class ImageViewerEventArgs : EventArgs
	{
		public Keys modKeys;
		public MouseButtons buttons;
		public ImageViewerEventArgs(Keys mKeys, MouseButtons btn)
		{
			modKeys = mKeys;
			buttons = btn;
		}
	}
	
	/// <summary>
	/// Item used in an MonitorImageViewer
	/// </summary>
	public class ImageViewerItem : System.Windows.Forms.UserControl, IComparable
	{
		private PictureBox _pictureBox;
		private Label _caption;
		private int _nCaptionHeight;
		public System.Guid Value;
		private bool isSelected;
		private Pen selectedPen;
		private System.Drawing.Graphics savedGraphics;
		private Label lblOutdated;
		private System.ComponentModel.Container components;
		public event ImageViewerEventHandler raise_dClick;
		public event ImageViewerEventHandler raise_sClick;
		public event ImageViewerEventHandler rasie_mDown;
		//Event associated with resorting the workstations in the viewer
		public event WksChanged resortWks;
		// Internal value to determine if item is outdated
		private bool b_IsOutdated;
		// Internal value to determine when image was last refreshed
		private DateTime _LastRefreshed = DateTime.MinValue;
			

		//default constructor
		public ImageViewerItem()
		{
			
			selectedPen = new Pen(Brushes.Blue,4);
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			this.Size = new System.Drawing.Size(100,100);
			savedGraphics = this.CreateGraphics();
			sizeAndPlace();

		}

		public bool selected
		{
			get{return isSelected;}
			// Passing true also repaints the child controls, so the outline and its contents
			// refresh together.
			set{isSelected = value; this.Invalidate(true);}
		}
		public ImageViewerItem(Size sz, Image img, string caption)
		{
			InitializeComponent();
			savedGraphics = this.CreateGraphics();
			selectedPen = new Pen(Brushes.Blue,4);
			_nCaptionHeight = (int)savedGraphics.MeasureString(Properties.Resources.CaptionHeightPlaceHolder,_caption.Font).Height;
			
			// redefine size to account for captions
			int ht = sz.Height + 15 + 30;
			// Five pixels of padding on each side, matching the picture box placed at x = 5.
			int wth = sz.Width + 10;
			this.Size = new System.Drawing.Size(wth,ht);
			
			//redefine _pictureBox size to ACTUALL add padding
			_pictureBox.Height = sz.Height;
			_pictureBox.Width = sz.Width;
			
			//the picture and caption for the pictureBox
			_caption.Text = caption;
			Image = img;
			selected = false;

			//event -defult contructor
			rasie_mDown += new ImageViewerEventHandler(_dummyHandlerForSelfEvents);
			raise_sClick += new ImageViewerEventHandler(_dummyHandlerForSelfEvents);
			raise_dClick +=  new ImageViewerEventHandler(_dummyHandlerForSelfEvents);
			lblOutdated.DoubleClick += new System.EventHandler(lblOutdated_DoubleClick);

			//Size and place caption
			sizeAndPlace();
		}

		private void lblOutdated_DoubleClick(object sender, System.EventArgs e)
		{
			// The message appears only while the item is flagged as outdated.
			if (IsOutdated)
			{
				MessageBox.Show(Properties.Resources.MonitorChatOutdatedVer);
			}
		}

		public ImageViewerItem(Size sz, Image img)
			: this(sz, img, string.Empty)
		{
		}
		/// <summary>
		/// With the default 200x200 size, the tile is 210x245.
		/// </summary>
		public ImageViewerItem(Image img, string caption):this(new Size(200,200),img,caption)
		{
		}

		/// <summary>
		/// This method happents 2x because the _caption size needs to be changed in accordance with the pictureboxes size.
		/// and this the captioes size is altered by the width of the picturebox.
		/// </summary>
		private void sizeAndPlace()
		{
			//Add picturebox padding
			_caption.Height = (int)savedGraphics.MeasureString(_caption.Text, _caption.Font).Height;
			_caption.Width = (int)savedGraphics.MeasureString(_caption.Text, _caption.Font).Width + 5 ;
			// Layout depends on the picture box size, so this must run after the picture box has
			// been sized.
			_pictureBox.Location = new System.Drawing.Point(5,5);
			// This leaves a 5 pixel gap between the bottom of the picture (top 5 plus its height)
			// and the caption.
			_caption.Top = _pictureBox.Height + 10;
			_caption.TextAlign = ContentAlignment.TopLeft;
			_caption.Left = 5;

			//Position the lblOutdated label
			lblOutdated.Location = new System.Drawing.Point(_pictureBox.Right - lblOutdated.Width, _pictureBox.Bottom);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing && _pictureBox != null && _pictureBox.Image != null)
			{
				Image lastImg = _pictureBox.Image;
				_pictureBox.Image = null;
				lastImg.Dispose();
			}
			if(disposing && components != null) 
			{
				components.Dispose();
			}
			if(selectedPen!=null)
			{
				selectedPen.Dispose();
			}
			if(savedGraphics!=null)
			{
				savedGraphics.Dispose();
			}
			base.Dispose( disposing );

			try
			{
				if(disposing && components != null) 
				{
					components.Dispose();
				}
			}
			catch(Exception ex)
			{
				Log.WriteFormatted("ImageViewerItem", "Dispose() - An error occurred while disposing components");
				Log.WriteException(ex);
			}

			// destroy the pen
			try
			{
				if(selectedPen!=null)
				{
					selectedPen.Dispose();
				}
			}
			catch(Exception ex)
			{
				Log.WriteFormatted("ImageViewerItem", "Dispose() - An error occurred while disposing selectedPen object");
				Log.WriteException(ex);
			}
			
			//destory the graphic
			try
			{
				if(savedGraphics!=null)
				{
					savedGraphics.Dispose();
				}
			}
			catch(Exception ex)
			{
				Log.WriteFormatted("ImageViewerItem", "Dispose() - An error occurred while disposing savedGraphics object");
				Log.WriteException(ex);
			}

			try
			{
				base.Dispose( disposing );
			}
			catch(Exception ex)
			{
				Log.WriteFormatted("ImageViewerItem", "Dispose() - An error occurred while calliong dispose on base");
				Log.WriteException(ex);
			}
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this._pictureBox = new System.Windows.Forms.PictureBox();
			this._caption = new System.Windows.Forms.Label();
			this.lblOutdated = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this._pictureBox)).BeginInit();
			this.SuspendLayout();
			// 
			// pictureBox
			// 
			this._pictureBox.BackColor = System.Drawing.Color.Transparent;
			this._pictureBox.Location = new System.Drawing.Point(16, 8);
			this._pictureBox.Name = "_pictureBox";
			this._pictureBox.Size = new System.Drawing.Size(112, 112);
			this._pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this._pictureBox.TabIndex = 0;
			this._pictureBox.TabStop = false;
			this._pictureBox.DoubleClick += new System.EventHandler(_doubleClick);
			this._pictureBox.Click += new System.EventHandler(_click);
			this._pictureBox.MouseDown += new System.Windows.Forms.MouseEventHandler(_mouseDown);
			// 
			// _caption
			// 
			this._caption.BackColor = System.Drawing.Color.Transparent;
			this._caption.Location = new System.Drawing.Point(16, 120);
			this._caption.Name = "_caption";
			this._caption.Size = new System.Drawing.Size(35, 16);
			this._caption.TabIndex = 1;
			this._caption.Text = string.Empty;
			this._caption.DoubleClick += new System.EventHandler(this._doubleClick);
			this._caption.Click += new System.EventHandler(this._click);
			this._caption.MouseDown += new System.Windows.Forms.MouseEventHandler(this._mouseDown);
			// 
			// lblOutdated
			// 
			this.lblOutdated.AutoSize = true;
			this.lblOutdated.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblOutdated.ForeColor = System.Drawing.Color.Black;
			this.lblOutdated.Location = new System.Drawing.Point(82, 123);
			this.lblOutdated.Name = "lblOutdated";
			this.lblOutdated.Size = new System.Drawing.Size(25, 13);
			this.lblOutdated.TabIndex = 2;
			this.lblOutdated.Text = Properties.Resources.Ver52;
			this.lblOutdated.Visible = false;
			// 
			// ImageViewerItem
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.lblOutdated);
			this.Controls.Add(this._caption);
			this.Controls.Add(this._pictureBox);
			this.Name = "ImageViewerItem";
			this.Size = new System.Drawing.Size(150, 152);
			this.DoubleClick += new System.EventHandler(this._doubleClick);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this._Paint);
			this.Click += new System.EventHandler(this._click);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this._mouseDown);
			((System.ComponentModel.ISupportInitialize)(this._pictureBox)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		//properties
		public Image Image
		{
			get{return  _pictureBox.Image;}
			set
			{
				// The old image is read before the new one is assigned, so the picture box never
				// holds a disposed image; a caller must not reuse an image after replacing it
				// here.
				Image origImg = _pictureBox.Image;

				_pictureBox.Image = value;
				if (origImg != null && !object.ReferenceEquals(origImg, value))
				{
					origImg.Dispose();
					origImg = null;
				}
				// Set the _LastRefreshed time to now
				_LastRefreshed = DateTime.Now;
			}
		}
		public string Caption
		{
			get { return _caption.Text; }
			set 
			{
				// Only a real change remeasures the caption and asks the host to resort, so
				// setting the same text does not trigger a reorder.
				if(_caption.Text != value)
				{
					// Sizing uses the new text before it is assigned, so the label never shows
					// text clipped to the old width.
					_caption.Height = (int)savedGraphics.MeasureString(value, _caption.Font).Height;
					_caption.Width = (int)savedGraphics.MeasureString(value, _caption.Font).Width + 5 ;

					_caption.Text = value;
					_caption.Top = _pictureBox.Height + 10;
					_caption.TextAlign = ContentAlignment.TopLeft;
					_caption.Left = 5;

					//call the event sender incase the pic changed it's size.
					this.raiseWksUpdatedEvent();
				}	
			}
		}
		
		/// <summary>
		/// Exposes the LastRefreshed date to display in MonitorImageViewer
		/// </summary>
		public DateTime LastRefreshed
		{
			get
			{
				return _LastRefreshed;
			}
		}

		/// <summary>
		/// Exposes IsOutdated to client and uses labels visible attribute to set itself
		/// </summary>
		public bool IsOutdated
		{
			get
			{
				return b_IsOutdated;
			}
			set 
			{
				if (value != b_IsOutdated)
				{
					// State has changed, save state
					b_IsOutdated = value;

					// Show/hide label
					lblOutdated.Visible = value;
				}
			}
		}

		//handle raising the selected outline box
		private void _Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{

			if (!this.IsDisposed && selected && selectedPen!=null)
			{
				try
				{
					// A 4 pixel pen is centred on its line, so an inset of 2 keeps the whole
					// stroke inside the control's bounds.
					e.Graphics.DrawRectangle(selectedPen,2,2,this.Width-4,this.Height-4);
				}
				catch(Exception ex)
				{
					Log.WriteFormatted("MonitorImageViewerItem", "An error occurred when drawing selection box.");
					Log.WriteException(ex);
				}
			}

		}
		
		// redirect the control events to the user control events
		private void _doubleClick(object sender, System.EventArgs e)
		{
			if (raise_dClick != null)
			{
				// Modifier keys and buttons are read at the moment the event fires, not from the
				// original click arguments.
				raise_dClick(this,new ImageViewerEventArgs(ModifierKeys,MouseButtons));
			}
		}
		private void _click(object sender, System.EventArgs e)
		{
			if (raise_sClick != null)
			{
				raise_sClick(this, new ImageViewerEventArgs(ModifierKeys, MouseButtons));
			}
		}
		private void _mouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (rasie_mDown != null)
			{
				// The button comes from the event itself, so right or middle presses are passed on
				// as they were.
				rasie_mDown(this, new ImageViewerEventArgs(ModifierKeys, e.Button));
			}
		}

		//do nothing with these events for now...- for hosting parent options
		private void _dummyHandlerForSelfEvents(object sender, ImageViewerEventArgs e){}

		//Notify its container that something major has changed that requires a reorder
		private void raiseWksUpdatedEvent()
		{
			if(resortWks!=null)
			{
				// The host receives null arguments and must not read them.
				resortWks(this, null);
			}
		}

		//used for IComparable
		public int CompareTo(object obj)
		{
			// Only the exact type is compared, so a subclass, or any other object, ranks equal to
			// every item.
			if (obj.GetType() != typeof(ImageViewerItem))
			{
				return 0;
			}
			ImageViewerItem iviOther = (ImageViewerItem) obj;
			// Tiles are ordered by caption text using the current culture's string comparison.
			return
			this.Caption.CompareTo(iviOther.Caption);
		}
	}
}

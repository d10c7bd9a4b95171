using System;
using System.Collections.Generic;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Graphics;
using System.Windows.Controls;
using NordeDor.ElviLio.Commands;

namespace NordeDor.ElviLio.Controls
{
	/// <summary>
	/// Holds a NoteBook and the 1-based number of the displayed page. Page inserts and removals
	/// adjust that number so it keeps pointing at the same page. PageChanging fires before a move
	/// and PageChanged after it.
	/// </summary>
	public class clsScroll : IDisposable
	{
		#region Public Declarations

		public delegate void ModifiedEventHandler();
		public delegate void PageChangingEventHandler();
		public delegate void PageChangedEventHandler();
		public delegate void PageAddedEventHandler();
		public delegate void SpecialPasteEventHandler();

		#endregion

		#region Private Declarations

		private bool disposed;
		private ModifiedEventHandler ModifiedEvent;
		private PageChangingEventHandler PageChangingEvent;
		private PageChangedEventHandler PageChangedEventEvent;
		private PageAddedEventHandler PageAddedEvent;
		private SpecialPasteEventHandler SpecialPasteEvent;

		#endregion

		#region Constructors

		public clsScroll(ref WPFInbox pubBox)
		{
			// The notebook starts with exactly one versioned page. isModified is cleared so that
			// this starting page does not count as an unsaved change.
			Book = new NoteBook(System.Windows.Forms.Application.ProductVersion, new Guid());
						
			_MyInbox = pubBox;

			Page newPg = new Page();
			newPg.setVersion();
			Book.AddPage(newPg);
			Book.isModified = false;
			pub_ActiveBox = 1;
			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		/// <summary>
		/// No inbox is kept here, so members that go through theInbox or _MyInbox need the WPFInbox
		/// constructor.
		/// </summary>
		public clsScroll(ref PrintBox pubBox)
		{
			Book = new NoteBook(System.Windows.Forms.Application.ProductVersion, new Guid());

			Page newPg = new Page();
			newPg.setVersion();
			Book.AddPage(newPg);
			Book.isModified = false;
			pub_ActiveBox = 1;
		}

		#endregion

		#region Dispose

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// The disposed flag makes a second Dispose call do nothing.
		/// </summary>
		private void Dispose(bool disposing)
		{
			if (!disposed)
			{
				Book.Dispose();
				_MyInbox = null;
			}
			disposed = true;
		}

		#endregion

		#region Events

		public event ModifiedEventHandler Modified
		{
			add
			{
				// Lock-free subscribe: if another thread replaced the delegate between the read
				// and the swap, CompareExchange returns the newer value and the loop retries with
				// it.
				ModifiedEventHandler l_ModifiedEvent = ModifiedEvent; 
				ModifiedEventHandler check;
				do
				{
					check = l_ModifiedEvent;
					l_ModifiedEvent = System.Threading.Interlocked.CompareExchange(ref ModifiedEvent, check + value, check);
				}
				while (l_ModifiedEvent != check);
			}
			remove
			{
				ModifiedEventHandler l_ModifiedEvent = ModifiedEvent; 
				ModifiedEventHandler check;
				do
				{
					check = l_ModifiedEvent;
					l_ModifiedEvent = System.Threading.Interlocked.CompareExchange(ref ModifiedEvent, check - value, check);
				}
				while (l_ModifiedEvent != check);
			}
		}
	
		public event PageChangingEventHandler PageChanging
		{
			add
			{
				PageChangingEventHandler l_PageChangingEvent = PageChangingEvent; 
				PageChangingEventHandler check;
				do
				{
					check = l_PageChangingEvent;
					l_PageChangingEvent = System.Threading.Interlocked.CompareExchange(ref PageChangingEvent, check + value, check);
				}
				while (l_PageChangingEvent != check);
			}
			remove
			{
				PageChangingEventHandler l_PageChangingEvent = PageChangingEvent; 
				PageChangingEventHandler check;
				do
				{
					check = l_PageChangingEvent;
					l_PageChangingEvent = System.Threading.Interlocked.CompareExchange(ref PageChangingEvent, check - value, check);
				}
				while (l_PageChangingEvent != check);
			}
		}
	

		public event PageChangedEventHandler PageChanged
		{
			add
			{
				PageChangedEventHandler l_PageChangedEvent = PageChangedEventEvent; 
				PageChangedEventHandler check;
				do
				{
					check = l_PageChangedEvent;
					l_PageChangedEvent = System.Threading.Interlocked.CompareExchange(ref PageChangedEventEvent, check + value, check);
				}
				while (l_PageChangedEvent != check);
			}
			remove
			{
				PageChangedEventHandler l_PageChangedEvent = PageChangedEventEvent; 
				PageChangedEventHandler check;
				do
				{
					check = l_PageChangedEvent;
					l_PageChangedEvent = System.Threading.Interlocked.CompareExchange(ref PageChangedEventEvent, check - value, check);
				}
				while (l_PageChangedEvent != check);
			}
		}

		public event PageAddedEventHandler PageAdded
		{
			add
			{
				PageAddedEventHandler l_PageAddedEvent = PageAddedEvent; 
				PageAddedEventHandler check;
				do
				{
					check = l_PageAddedEvent;
					l_PageAddedEvent = System.Threading.Interlocked.CompareExchange(ref PageAddedEvent, check + value, check);
				}
				while (l_PageAddedEvent != check);
			}
			remove
			{
				PageAddedEventHandler l_PageAddedEvent = PageAddedEvent; 
				PageAddedEventHandler check;
				do
				{
					check = l_PageAddedEvent;
					l_PageAddedEvent = System.Threading.Interlocked.CompareExchange(ref PageAddedEvent, check - value, check);
				}
				while (l_PageAddedEvent != check);
			}
		}
	
		public event SpecialPasteEventHandler SpecialPaste
		{
			add
			{
				SpecialPasteEventHandler l_SpecialPasteEvent = SpecialPasteEvent; 
				SpecialPasteEventHandler check;
				do
				{
					check = l_SpecialPasteEvent;
					l_SpecialPasteEvent = System.Threading.Interlocked.CompareExchange(ref SpecialPasteEvent, check + value, check);
				}
				while (l_SpecialPasteEvent != check);
			}
			remove
			{
				SpecialPasteEventHandler l_SpecialPasteEvent = SpecialPasteEvent; 
				SpecialPasteEventHandler check;
				do
				{
					check = l_SpecialPasteEvent;
					l_SpecialPasteEvent = System.Threading.Interlocked.CompareExchange(ref SpecialPasteEvent, check - value, check);
				}
				while (l_SpecialPasteEvent != check);
			}
		}
	
		#endregion

		#region Private Declarations

		NoteBook m_book;
		internal bool syncObjects;
		internal DateTime syncStart;
		private WPFInbox _MyInbox;
		/// <summary>
		/// 1-based page number, valid from 1 to PageCount. NBData and GetPages() lists are indexed
		/// with this value minus 1.
		/// </summary>
		private int pub_ActiveBox;
		private bool isSessionScroll;
		private Guid backgroundAll;
		private Guid _privateNotesBG = new Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7");
		private bool _followMeLock = false;
		private bool useModTimeStmp = true;

		#endregion

		#region Public Properties

		public NoteBook Book
		{
			get
			{
				return m_book;
			}
			set
			{
				// Undo limits are reset only when a different notebook is assigned. Each page
				// records the object count it had when it was assigned.
				if (m_book != value)
				{
					m_book = value;
					if (m_book != null)
					{
						foreach (Page p in m_book.NBData)
						{
							p.UndoLimit = p.iList.Count;
						}
					}
				}
			}
		}

		public bool LockNav
		{
			get { return _followMeLock; }
			set { _followMeLock = value; }
		}

		/// <summary>
		/// Return Page object of current displayed page
		/// </summary>
		public Page CurrentPage
		{
			get { return Book.GetPages(activePage); }
		}

		public bool InSession
		{
			get
			{
				return isSessionScroll;
			}
			set
			{ 
				isSessionScroll = value;
				if (_MyInbox != null)
				{
					_MyInbox.setLinkCM(isSessionScroll);
					_MyInbox.ActivePointerCMD = null;
					_MyInbox.ResetEmbeddedPolls(isSessionScroll);
				}
			}
		}

		public int activePage
		{
			get {
				return pub_ActiveBox; 
			}
		}

		public bool currentlySyncingObjects
		{
			get
			{
				return syncObjects;
			}
		}

		public DateTime audioStartTime
		{
			get
			{
				return syncStart;
			}
			set
			{
				syncStart = value;
			}
		}

		public bool useTheModeratorTime
		{
			get
			{
				return useModTimeStmp;
			}
			set
			{
				useModTimeStmp = value;
			}
		}

		/// <summary>
		/// Returns the number of pages in the scroll
		/// </summary>
		public int PageCount
		{
			get
			{
				return Book.Count();
			}
		}

		private WPFInbox theInbox
		{
			get { return _MyInbox; }
		}

		/// <summary>
		/// Find last page containing content
		/// </summary>
		public int LastPageWithData
		{
			get 
			{ 
				// Stays 0 when no page has content. The loop scans every page and keeps the
				// highest match, so empty pages after the last filled one are ignored.
				int index = 0;

				for (int i = 1; i <= PageCount; i++)
				{
					if (this.Book.GetPages(i).Count != 0 ||
						!string.IsNullOrEmpty(this.Book.GetPages(i).TextModeContentsMod) ||
						!string.IsNullOrEmpty(this.Book.GetPages(i).TextModeContentsPart) ||
						!this.Book.GetPages(i).Background.Equals(Guid.Empty) ||
						(this.Book.GetPages(i).margin != null && (this.Book.GetPages(i).margin.Count != 0 ||
							!string.IsNullOrEmpty(this.Book.GetPages(i).margin.TextModeContentsMod) ||
							!string.IsNullOrEmpty(this.Book.GetPages(i).margin.TextModeContentsPart))))
					{
						index = i;
					}
				}

				return index; 
			}
		}

		public bool onlyContainsAudioStart
		{
			get
			{
				// The count check comes before the cast, and && stops there, so iList[0] is read
				// only when exactly one object exists.
				return this.PageCount == 1 && this.Book.GetPages(1).Count == 1 && ((NordeDorObject)this.Book.GetPages(1).iList[0]).MyType == NordeDorType.MBAudio && this.Book.GetPages(1).TextModeContentsPart == string.Empty && this.Book.GetPages(1).TextModeContentsMod == string.Empty;
			}
		}

		//Returns true if this is a blank salvo notebook
		public bool isVirginNotebook
		{
			get
			{
				return Book.isVirginNotebook;
			}
		}

		/// <summary>
		/// Get/set the header on page 1
		/// </summary>
		public Margin Margin
		{
			get
			{ 
				Page p = Book.GetPages(1);
				return (new Margin(Book.GetPages(1).iList, p.TextModeContentsPart, p.TextModeContentsPartXaml, p.TextModeContentsMod, p.TextModeContentsModXaml, p.Background)
						{ ContainsClearObj = p.ContainsClearObj });
			}
			set
			{
				Book.GetPages().RemoveAt(0);
				// A margin with content becomes a full page. An empty margin that has a background
				// becomes a background-only page. Anything else, null included, becomes a blank
				// page.
				if (value != null && !value.IsEmpty)
				{
					Book.InsertPage(1, new Page(value.iList, value.TextModeContentsPart, value.TextModeContentsMod, value.TextModeContentsPartXaml, value.TextModeContentsModXaml, value.Background));
				}
				else if ((value != null) && (value.Background != Guid.Empty))
					Book.InsertPage(1, new Page(value.Background));
				else
				{
					Book.InsertPage(1, new Page());
				}
				redrawbox(1);
			}
		}

		/// <summary>
		/// Get/set the background for all pages
		/// </summary>
		public Guid BackgroundForAll
		{
			get
			{ 
				return backgroundAll; 
			}
			set
			{ 
				backgroundAll = value; 
			}
		}

		public Guid PrivateNotesBG
		{
			get
			{
				return _privateNotesBG;
			}
			set
			{
				// The value is stored before the inbox call, so a failure there is logged and the
				// new background is kept anyway.
				_privateNotesBG = value;

				try
				{
					theInbox.insertBackground(value.ToString());
				}
				catch (Exception ex)
				{
                    NordeDor.Common.Log.WriteException(ex);
				}
			}
		}
		#endregion

		#region Sync Methods

		/// <summary>
		/// Set the NordeDorObject's internal time stamp based (if necessary) 
		/// </summary>
		/// <param name="theObject">NordeDor Object from which to set the time stamp</param>
		private void SetTimeOffset(GraphicsObject theObject)
		{
			// Only runs while syncing. Objects still at position 0 are left alone, as are all
			// objects when moderator time is used. A clock earlier than syncStart gives a negative
			// difference, which is dropped. Example: syncStart 10:00:00 and now 10:01:30 gives 90
			// seconds.
			if (syncObjects)
			{
				if (theObject.syncAudioPosition == 0 || useModTimeStmp) return;

				TimeSpan diff = new TimeSpan();
				diff = DateTime.Now.Subtract(syncStart);
				if (diff.TotalSeconds >= 0)
				{
					theObject.syncAudioPosition = diff.TotalSeconds;
				}
			}
		}

		public void addPageNavigations(bool lateJoin, int pageOne, int pageTwo, double modTime)
		{
			if (!syncObjects)
				return;

			// Each nav object names the other page. The outgoing one goes on pageOne with
			// direction 0, and the incoming one goes on pageTwo with direction 1.
			PageNav outgoing = new PageNav(Guid.NewGuid(), Book.GetPages(pageTwo).UniqueID, (short)0);
			PageNav incoming = new PageNav(Guid.NewGuid(), Book.GetPages(pageOne).UniqueID, (short)1);

			if (!lateJoin)
			{
				addObject(outgoing, pageOne);
				addObject(incoming, pageTwo);
			}
			else
			{
				// A late joiner takes the given moderator time. The objects go straight into Book,
				// which skips SetTimeOffset so the time is not restamped. Modified is raised once
				// for both pages.
				outgoing.syncAudioPosition = modTime;
				incoming.syncAudioPosition = modTime;

				Book.AddObject(pageOne, outgoing);
				Book.AddObject(pageTwo, incoming);

				Book.NBData[pageOne - 1].IsDirty = true;
				Book.NBData[pageTwo - 1].IsDirty = true;

				if (ModifiedEvent != null)
					ModifiedEvent();
			}
		}

		public void setSyncOffset(ref MBSync syncCmd)
		{
			if (syncObjects)
			{
				TimeSpan diff = new TimeSpan();
				diff = DateTime.Now.Subtract(syncStart);
				// Seconds since the audio start. actualTime is left untouched when not syncing.
				syncCmd.actualTime = diff.TotalSeconds;
			}
		}

		#endregion

		#region Scroll Interface Methods (Data Model Methods)

		/// <summary>
		/// Add NordeDorObject to Notebook and raise ModifiedEvent
		/// </summary>
		/// <param name="theObject">NordeDor Object to be added to Notebook</param>
		public void addObject(GraphicsObject theObject, int pNum)
		{
			// pNum is 1-based. The page's dirty flag is at NBData index pNum - 1.
			SetTimeOffset(theObject);

			Book.AddObject(pNum, theObject);

			Book.NBData[pNum - 1].IsDirty = true;

			if (ModifiedEvent != null)
				ModifiedEvent();
		}

		/// <summary>
		/// Add list of NordeDorObjects to Notebook and raise ModifiedEvent
		/// </summary>
		/// <param name="arrList">List collection of NordeDorObject to be added to Notebook</param>
		public void addObject(List<GraphicsObject> arrList, int pNum)
		{
			foreach (GraphicsObject theObject in arrList)
			{
				SetTimeOffset(theObject);

				Book.AddObject(pNum, theObject);
			}

			// The dirty flag and Modified are set once per batch, and still fire for an empty
			// list.
			Book.NBData[pNum - 1].IsDirty = true;

			if (ModifiedEvent != null)
				ModifiedEvent();
		}

		/// <summary>
		/// Add page to the end of the Scroll
		/// </summary>
		/// <param name="p">Page to add to the end of the Scroll</param>
		public void AddPage(Page p)
		{
			// A page without a Version gets its text re-laid against a 1024x768 page, then gets
			// stamped so this runs only once per page.
			if (string.IsNullOrEmpty(p.Version))
			{
				p.TextModeContentsMod = RichText.stripTabs(p.TextModeContentsMod, BaseBox.DEFAULT_WIDTH, BaseBox.DEFAULT_HEIGHT, false, 1);
				p.TextModeContentsPart = RichText.stripTabs(p.TextModeContentsPart, BaseBox.DEFAULT_WIDTH, BaseBox.DEFAULT_HEIGHT, false, 1);
				p.Version = System.Windows.Forms.Application.ProductVersion;
			}

			List<GraphicsObject> gObjs = p.GetItems();
			
			foreach (GraphicsObject gObj in gObjs)
			{
				if (gObj is RichText && ((RichText)gObj).Version == null)
				{
				RichText text = (RichText)gObj;
					if (string.IsNullOrEmpty(text.Version))
					{
						// The scale is integer division. A pWidth of 512 gives 2, a pWidth above
						// 1024 gives 0, and a pWidth of 0 throws DivideByZeroException.
						text.RTF = RichText.stripTabs(text.RTF, text.Width, text.Height, true, 1024 / (gObj.pWidth));
						text.Version = System.Windows.Forms.Application.ProductVersion;
					}
				}
				if (gObj is EditObj)
				{
					EditObj eo = (EditObj)gObj;
					foreach (EditDet ed in eo.EditList)
					{
						if (string.IsNullOrEmpty(ed.Version))
						{
							// Removable edit objects are laid out against the whole page. Others
							// use their own box, ptEnd minus ptStart.
							if (eo.isRemovable)
							{
								ed.Rtf = RichText.stripTabs(ed.Rtf, BaseBox.DEFAULT_WIDTH, BaseBox.DEFAULT_HEIGHT, false, 1);
							}
							else
							{
								ed.Rtf = RichText.stripTabs(ed.Rtf, eo.ptEnd.X - eo.ptStart.X, eo.ptEnd.Y - eo.ptStart.Y, true, 1024 / (gObj.pWidth));
							}
							ed.Version = System.Windows.Forms.Application.ProductVersion;
						}
					}
				}
			}

			// The shared background is applied before the page enters the book.
			chkBackgroundForAll(ref p);
			Book.AddPage(p);

			if (PageAddedEvent != null)
				PageAddedEvent();
			if (ModifiedEvent != null)
				ModifiedEvent();
		}

		/// <summary>
		/// Progress current page to next page
		/// </summary>
		/// <returns>True if no error occurs.</returns>
		public bool NextPanel()
		{
			// At the last page this returns false and raises no events.
			if (this.activePage >= Book.Count())
				return false;

			if (PageChangingEvent != null)
				PageChangingEvent();

			// The number changes only after PageChanging, so its listeners still see the old page.
			pub_ActiveBox++;
			//update picture canvas
			redrawbox(this.activePage);

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
			return true;
		}

		/// <summary>
		///  Progress current page to previous page
		/// </summary>
		/// <returns>True if no error occurs.</returns>
		public bool PreviousPanel()
		{
			if (this.activePage <= 1)
				return false;

			if (PageChangingEvent != null)
				PageChangingEvent();

			pub_ActiveBox--;
			//update picture canvas
			redrawbox(this.activePage);

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
			return true;
		}

		/// <summary>
		/// Set the page number of active page
		/// </summary>
		/// <param name="pNum">Page Number to progress to</param>
		/// <returns>True if no error occurs.</returns>
		public bool JumpToPanel(int pNum)
		{
			// Returns false, with no events, for the current page or a number outside
			// 1..PageCount.
			if (pNum == this.activePage)
				return false;

			if (pNum <= 0 || pNum > Book.Count())
				return false;

			if (PageChangingEvent != null)
				PageChangingEvent();

			pub_ActiveBox = pNum;

			//update picture canvas
			if (!_MyInbox.localTool.activeReplay)
			{
				redrawbox(this.activePage); 
			}

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();

			return true;
		}

		public void refresh()
		{
			theInbox.Commit();
			redrawbox(this.activePage);
		}

		public void init()
		{
			redrawbox(this.activePage);
			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		public void redrawbox(int pNum)
		{
			theInbox.DrawPage(Book.GetPages(pNum), pNum, isSessionScroll);
		}
		/// <summary>
		/// Remove most recent object from the Notebook for undo
		/// </summary>
		/// <returns>The last object from the Notebook</returns>
		public GraphicsObject undoLastObj()
		{
			// Acts only on the displayed page. An empty page gives null and raises no event.
			Page p = Book.GetPages(this.activePage);
			if (p.GetItems().Count > 0)
			{
				GraphicsObject tempObj = p.GetItems()[p.GetItems().Count - 1];
				p.GetItems().RemoveAt(p.GetItems().Count - 1);

				Book.isModified = true;

				if (ModifiedEvent != null)
					ModifiedEvent();

				return tempObj;
			}
			else
			{
				p = null;
				return null;
			}
		}

		/// <summary>
		/// Clear the current Page
		/// </summary>
		private void clearCurrentPanel()
		{
			// The page is emptied but stays in the book, so PageCount and the active number do not
			// change.
			Page p = Book.GetPages(this.activePage);
			p.GetItems().Clear();
			p.Background = Guid.Empty;
			p.FootNotes = string.Empty;
			p.margin = null;
			p.TextModeContentsPart = string.Empty;
			p.TextModeContentsMod = string.Empty;
			p.TextModeContentsModXaml = string.Empty;
			p.TextModeContentsPartXaml = string.Empty;
			p.AnimationList.Clear();
			p = null;

			Book.isModified = true;

			if (ModifiedEvent != null)
				ModifiedEvent();

			refresh();
		}

		/// <summary>
		/// Delete the current Page and move to new page
		/// </summary>
		public void deleteCurrentPanel()
		{
			// A notebook always keeps at least one page: the only page is cleared instead of
			// removed.
			if (Book.GetPages().Count == 1)
			{
				if (PageChangingEvent != null)
				PageChangingEvent();

			clearCurrentPanel();
				this.theInbox.dScroll.Book.GetPages(theInbox.ActivePage).IsDirty = true;
				if (PageChangedEventEvent != null)
					PageChangedEventEvent();
			}
			else
			{
				theInbox.dScroll.Book.GetPages(theInbox.ActivePage).IsDirty = false;

				if (PageChangingEvent != null)
					PageChangingEvent();

				// Deleting the last page moves the display back one page. Otherwise the next page
				// slides into the same number.
				if (Book.GetPages().Count == this.activePage)
				{
					Book.GetPages().RemoveAt(this.activePage - 1);
					pub_ActiveBox--;
				}
				else
				{
					Book.GetPages().RemoveAt(this.activePage - 1);
				}

				Book.isModified = true;

				if (ModifiedEvent != null)
					ModifiedEvent();

				refresh();

				if (PageChangedEventEvent != null)
					PageChangedEventEvent();
			}
		}

		/// <summary>
		/// Deletes selected page
		/// </summary>
		/// <param name="pNum">Page number of page to be deleted</param>
		public void deletePanel(int pNum)
		{
			if (pNum == this.activePage)
			{
				deleteCurrentPanel();
				return;
			}

			Book.GetPages().RemoveAt(pNum - 1);
			// Removing a page before the active one shifts the active number down, so the same
			// page stays shown. For example, with active 5, deleting page 2 gives active 4.
			if (pNum < pub_ActiveBox)
				pub_ActiveBox--;

			Book.isModified = true;

			refresh();

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}
		#endregion

		#region Cut, Copy, Paste Functions

		/// <summary>
		/// Get a copy of the current Page pended with configure changes then delete the current Page and move to new page 
		/// </summary>
		/// <returns>Current Page</returns>
		public Page cutCurrentPanel()
		{
			// The copy is taken before removal, so the returned page outlives the deletion.
			Page p = (Page)((ControlsObject)this.Book.GetPages(this.activePage)).Copy();

			if (this.Book.GetPages().Count == 1)
			{
				clearCurrentPanel();
				if (PageChangedEventEvent != null)
					PageChangedEventEvent();
			}
			else
			{
				if (PageChangingEvent != null)
					PageChangingEvent();

				if (Book.GetPages().Count == this.activePage)
				{
					Book.GetPages().RemoveAt(this.activePage - 1);
					pub_ActiveBox--;
				}
				else
				{
					Book.GetPages().RemoveAt(this.activePage - 1);
				}

				Book.isModified = true;

				if (ModifiedEvent != null)
					ModifiedEvent();

				refresh();

				if (PageChangedEventEvent != null)
					PageChangedEventEvent();
			}
			return (p);
		}

		/// <summary>
		/// Get a copy the Page at pNum pended with configure changes then delete the Page and make appropriate changes to the current Page
		/// </summary>
		/// <param name="pnlNumber">Page number of page to cut</param>
		/// <returns>Copy of Page at pNum</returns>
		public Page cutPanelByPanelNumber(int pnlNumber)
		{
			Page p;

			if (pnlNumber == this.pub_ActiveBox)
			{
				p = cutCurrentPanel();
				return p;
			}
			else
			{
				p = (Page)((ControlsObject)Book.GetPages(pnlNumber)).Copy();

				Book.GetPages().RemoveAt(pnlNumber - 1);
				// Same shift as in deletePanel.
				if (pnlNumber < pub_ActiveBox)
					pub_ActiveBox--;

				Book.isModified = true;

				if (ModifiedEvent != null)
					ModifiedEvent();

				refresh();

				if (PageChangedEventEvent != null)
					PageChangedEventEvent();
			}
			return (p);
		}

		/// <summary>
		/// Insert a new Page before the current Page and make appropriate changes to current Page
		/// </summary>
		public void insertNewPanelBefore()
		{
			if (PageChangingEvent != null)
				PageChangingEvent();

			Page newPg = new Page();
			newPg.setVersion();
			chkBackgroundForAll(ref newPg);
			// List index activePage - 1 puts the new page at the active number. The number is
			// unchanged, so the new blank page becomes the displayed one.
			Book.GetPages().Insert(activePage - 1, newPg);

			Book.isModified = true;

			if (PageAddedEvent != null)
				PageAddedEvent();
			if (ModifiedEvent != null)
				ModifiedEvent();
			refresh();

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		/// <summary>
		/// Insert a new Page before Page number pNum and make appropriate changes to the current Page
		/// </summary>
		/// <param name="pNum">Page number of page to insert before</param>
		public void insertNewPanelBefore(int pNum)
		{
			if (PageChangingEvent != null)
				PageChangingEvent();

			Page pg = new Page();
			pg.setVersion();
			chkBackgroundForAll(ref pg);
			Book.GetPages().Insert(pNum - 1, pg);

			// Unlike the parameterless overload, inserting at the active number keeps the old page
			// shown. For example, with active 3, inserting before 3 gives active 4.
			if (pNum <= pub_ActiveBox)
				pub_ActiveBox++;
			
			Book.isModified = true;

			if (PageAddedEvent != null)
				PageAddedEvent();
			if (ModifiedEvent != null)
				ModifiedEvent();
			refresh();

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		/// <summary>
		/// Insert a new Page after the current Page and make appropriate changes to the current Page
		/// </summary>
		public void insertNewPanelAfter()
		{
			if (PageChangingEvent != null)
				PageChangingEvent();

			Page pg = new Page();
			pg.setVersion();
			chkBackgroundForAll(ref pg);
			// InsertPage takes a 1-based position. The increment that follows moves the display
			// onto the new page.
			Book.InsertPage(activePage + 1, pg);
			Book.isModified = true;
			pub_ActiveBox++;

			if (PageAddedEvent != null)
				PageAddedEvent();
			if (ModifiedEvent != null)
				ModifiedEvent();
			refresh();

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		/// <summary>
		/// Insert a new Page after Page number pNum and make appropriate changes to the current Page
		/// </summary>
		/// <param name="pNum">Page number of page to insert after</param>
		public void insertNewPanelAfter(int pNum)
		{
			if (PageChangingEvent != null)
				PageChangingEvent();

			Page pg = new Page();
			pg.setVersion();
			chkBackgroundForAll(ref pg);
			Book.InsertPage(pNum + 1, pg);
			Book.isModified = true;
			// Inserting after the active page leaves the display alone. For example, with active
			// 3, inserting after 2 creates a new page 3 and sets active to 4.
			if (pNum < pub_ActiveBox)
				pub_ActiveBox++;

			if (PageAddedEvent != null)
				PageAddedEvent();
			if (ModifiedEvent != null)
				ModifiedEvent();
			refresh();

			if (PageChangedEventEvent != null)
				PageChangedEventEvent();
		}

		/// <summary>
		/// Return the current Page
		/// </summary>
		/// <returns>Current Page</returns>
		public Page copyCurrentPanel()
		{
			// No copy is made here. The page object held by the notebook is returned, unlike the
			// cut methods, which return Copy().
			return Book.GetPages(activePage);
		}

		/// <summary>
		/// Paste Page to current Page pended with configure changes
		/// </summary>
		/// <param name="p">Page to paste to current Page</param>
		public void PastePageToActivePanel(Page p)
		{
			if (syncObjects)
			{
				TimeSpan diff = new TimeSpan();
				diff = DateTime.Now.Subtract(syncStart);
				// Pasted objects are stamped with the elapsed time here even when moderator time
				// is in use. PastePage skips the stamp in that case.
				p.setAllObjectTimeStamps(diff.TotalSeconds);
			}
			Book.PastePage(activePage, p);

			if (ModifiedEvent != null)
				ModifiedEvent();

			refresh();
		}

		/// <summary>
		/// Return the Page at pNum
		/// </summary>
		/// <param name="pNum">Page number of page to return</param>
		/// <returns>Page at pNum</returns>
		public Page CopyPanelAt(int pNum)
		{
			return Book.GetPages(pNum);
		}

		/// <summary>
		/// Paste Page to the Page at pNum pended with configure changes
		/// </summary>
		/// <param name="p">Page to paste to current Page</param>
		/// <param name="pNum">Page number of page to paste to</param>
		public void PastePage(Page p, int pNum, bool specialPaste = false)
		{
			// A special paste keeps the timestamps the page already carries.
			if (syncObjects && !specialPaste)
			{
				TimeSpan diff = new TimeSpan();
				diff = DateTime.Now.Subtract(syncStart);
				if(!useTheModeratorTime)
					p.setAllObjectTimeStamps(diff.TotalSeconds);
			}
			Book.PastePage(pNum, p);

			if (ModifiedEvent != null)
				ModifiedEvent();

			if (specialPaste && SpecialPasteEvent != null)
				SpecialPasteEvent();

			// Other pages are not redrawn because they are not on screen.
			if (pNum == this.activePage)
				refresh();
		}

		public void chkBackgroundForAll(ref Page p)
		{
			// Guid.Empty means no shared background, and the page keeps its own.
			if (!BackgroundForAll.Equals(Guid.Empty))
				p.Background = BackgroundForAll;
		}

		#endregion

		#region Web Viewer Helper Methods

		public void CheckWebPanels()
		{
			foreach (NordeDorObject obj in Book.GetPages(this.activePage).GetItems())
			{
				if (obj.MyType == NordeDorType.MBWebViewer)
				{
					refresh();
					// One refresh is enough however many web viewers the page holds.
					break;
				}
			}
		}

		#endregion
	}
}

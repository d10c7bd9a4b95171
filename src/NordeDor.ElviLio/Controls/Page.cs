/*
 * Holds one page of a document: an ordered list of drawing and event objects, text-mode contents
 * in RTF and XAML form, a margin, animations and ownership data, all mapped to a compact XML form
 * through XmlSerializer attributes. Boolean and optional values are exposed through string wrapper
 * properties whose getters return null for default values, so XmlSerializer leaves those
 * attributes out and the field defaults apply on load. Much of the class walks the item list, the
 * two XAML strings and the margin together to find, list, rewrite or strip image references,
 * equation objects, clear objects, undo markers and private objects. Several of these walks also
 * change the item list while they scan it, so a call can both report and remove.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using NordeDor.Common;
using System.Windows.Forms;
using System.Text;
using NordeDor.ElviLio.Graphics;
using System.Text.RegularExpressions;
using System.IO;

namespace NordeDor.ElviLio.Controls
{	
	[XmlRoot("PAGE")]
	public class Page : ControlsObject
	{
		/// <summary>
		/// Order matters here: group start and stop markers, clear objects and undo markers are
		/// read by their position, and GetItem takes a 1-based index into this list.
		/// </summary>
		private List<GraphicsObject> ItemsList = new List<GraphicsObject>();
		private string m_Owner = string.Empty;
		private string m_OwnerName = string.Empty;
        private List<string> m_OwnerList;
        private List<string> m_OwnerNameList;
        private string m_TextModeContentsMod = string.Empty;
		private string m_TextModeContentsPart = string.Empty;
		private string m_TextModeContentsModXaml = string.Empty;
		private string m_TextModeContentsPartXaml = string.Empty;
		private string m_FootNotes;
		private Margin m_Margin;
		private bool m_isTextModePrivate;
		private bool m_ContainsClearObj;
		private bool m_NoImageCache;
		private string m_Version;
		protected Guid m_UniqueID = System.Guid.NewGuid();
        private List<Animation> m_AnimationList = new List<Animation>();
        private int i_undolimit;
        private bool m_canResizeFontMod = true;
        private bool m_canResizeFontPart = true;
		private string m_SubmitDate = string.Empty;

		/// <summary>
		/// Starts true and is set again whenever UniqueID is assigned.
		/// </summary>
		[XmlIgnore]
		public bool IsDirty = true;
		[XmlIgnore]
		public Guid Background = Guid.Empty;
		[XmlIgnore]
		public bool IsAnonymous;
        
		/// <summary>
		/// XmlSerializer needs this parameterless constructor; Version stays unset until setVersion
		/// is called.
		/// </summary>
		public Page()
		{
			MyType = NordeDorType.Page;
        }

		public Page(List<GraphicsObject> iList)
        {
			MyType = NordeDorType.Page;
            this.ItemsList = iList;
        }

        public Page(Guid bGround)
        {
			MyType = NordeDorType.Page;
			this.Background = bGround;
        }

        /// <summary>
        /// Only this constructor stamps the running product version; the other constructors leave
        /// Version null.
        /// </summary>
        public Page(List<GraphicsObject> iList, string txtContentsPart, string txtContentsMod, string txtContentsPartXaml, string txtContentsModXaml, Guid bGround)
        {
			MyType = NordeDorType.Page;
            this.ItemsList = iList;
			TextModeContentsMod = txtContentsMod;
			TextModeContentsModXaml = txtContentsModXaml;
			TextModeContentsPart = txtContentsPart;
			TextModeContentsPartXaml = txtContentsPartXaml;
			Background = bGround;
			setVersion();
        }

		public List<GraphicsObject> GetItems()
		{
			return ItemsList;
		}

		public void SetItems(List<GraphicsObject> NewItems)
		{
			ItemsList = NewItems;
		}

		/// <summary>
		/// Takes a 1-based position, so GetItem(1) returns the first item; 0 or a value above Count
		/// throws from the list indexer.
		/// </summary>
		public GraphicsObject GetItem(int iNum)
		{
			return ItemsList[iNum - 1];
		}

		[XmlIgnore]
		public bool IsEmpty
		{
			get
			{
				// The text getters never return null, so only the empty string counts here; a page
				// with any item, text, non-empty margin or owner is not empty.
				return iList.Count == 0 && string.IsNullOrEmpty(TextModeContentsMod)
					   && string.IsNullOrEmpty(TextModeContentsPart)
					   && (margin == null || margin.IsEmpty) && string.IsNullOrEmpty(Owner);
			}
		}

		[XmlAttribute(AttributeName = "VRSN")]
		public string Version
		{
			get { return m_Version; }
			set { m_Version = value; }
		}

		[XmlAttribute(AttributeName = "UID")]
		public string UID
		{
			get { return m_UniqueID != new Guid("{00000000-0000-0000-0000-000000000000}") ? m_UniqueID.ToString() : null; }
			set { UniqueID = new Guid(value); }
		}

		[XmlIgnore]
		public Guid UniqueID
		{
			get
			{
				return m_UniqueID;
			}
			set
			{
				m_UniqueID = value;
				IsDirty = true;
			}
		}

		/// <See cref="m_AnimationList" />
		/// <remarks> getter and setter are available for serialzation purposes only </remarks>
		[XmlArray(ElementName = "ANIMLIST")]
		[XmlArrayItem(typeof(Animation), ElementName = "A")]
		public List<Animation> AnimationList
		{
			get { return m_AnimationList; }
			set { m_AnimationList = value; }
		}

		[XmlIgnore]
		public int AnimationCount
		{
			get { return m_AnimationList.Count; }
		}

		[XmlIgnore]
		public bool ContainsClearObj
		{
			get { return m_ContainsClearObj; }
		}

		[XmlIgnore]
		public bool ContainsUndo
		{
			get
			{
				foreach (GraphicsObject g in iList)
					if (g is UndoAnimation)
						return true;

				return false;
			}
		}

		[XmlIgnore]
        public int UndoLimit
        {
            get { return i_undolimit; }
            set { i_undolimit = value; }
        }

		[XmlIgnore]
		public bool canResizeFontMod
        {
            get { return m_canResizeFontMod; }
            set { m_canResizeFontMod = value; }
        }
        [XmlIgnore]
		public bool canResizeFontPart
        {
            get { return m_canResizeFontPart; }
            set { m_canResizeFontPart = value; }
        }

		[XmlIgnore]
		public bool IgnoreImageCaching
		{
			get { return m_NoImageCache; }
			set { m_NoImageCache = value;  }
		}

		/// <summary>
		/// Returns null while the flag is true, so the attribute is written only as "False"; when
		/// it is absent on load the field keeps its default of true.
		/// </summary>
		[XmlAttribute(AttributeName = "CFSM")]
		public string canResizeFontModStr
        {
            get
            {
				return m_canResizeFontMod != true ? m_canResizeFontMod.ToString() : null;
            }

            set
            {
				m_canResizeFontMod = Convert.ToBoolean(value);
            }
        }

		[XmlAttribute(AttributeName = "CFSP")]
		public string canResizeFontPartStr
        {
            get
            {
				return m_canResizeFontPart != true ? m_canResizeFontPart.ToString() : null;
            }
            set
            {
				m_canResizeFontPart = Convert.ToBoolean(value);
            }
        }

		[XmlAttribute(AttributeName = "ANMS")]
		public string AnnonymousStr
		{
			// Only true is written; absence on load leaves IsAnonymous false.
			get {return IsAnonymous ? IsAnonymous.ToString() : null;} 
			set {IsAnonymous = Convert.ToBoolean(value);}
		}		

		[XmlIgnore]
		public bool isTextModePrivate
		{
			get { return m_isTextModePrivate; }
			set { m_isTextModePrivate = value; }
		}

		[XmlAttribute(AttributeName = "TXTPRV")]
		public string isTextModePrivateString
		{
			// As with the anonymous flag, the attribute appears only when the page text is
			// private.
			get { return isTextModePrivate ? isTextModePrivate.ToString() : null; }
			set { isTextModePrivate = Convert.ToBoolean(value); }
		}

		[XmlElement("TXTMODECONTENTSMOD")]
		public string TextModeContentsMod
		{
			// Returns an empty string in place of an empty value, so reading never yields a
			// different value than what an empty field holds.
			get { return m_TextModeContentsMod != string.Empty ? m_TextModeContentsMod : ""; }
			set { m_TextModeContentsMod = value; }
		}

		[XmlElement("TXTMODECONTENTSPART")]
		public string TextModeContentsPart
		{
			get { return m_TextModeContentsPart != string.Empty ? m_TextModeContentsPart : ""; }
			set { m_TextModeContentsPart = value; }
		}

		[XmlElement("TXTMODEMODXAML")]
		public string TextModeContentsModXaml
		{
			get { return m_TextModeContentsModXaml != string.Empty ? m_TextModeContentsModXaml : ""; }
			set { m_TextModeContentsModXaml = value; }
		}

		[XmlElement("TXTMODEPARTXAML")]
		public string TextModeContentsPartXaml
		{
			get { return m_TextModeContentsPartXaml != string.Empty ? m_TextModeContentsPartXaml : ""; }
			set { m_TextModeContentsPartXaml = value; }
		}

		[XmlElement("TYPEDNOTES")]
		public string FootNotes
		{
			get { return m_FootNotes; }
			// Every character above 127 becomes a space, so the stored notes are plain ASCII of
			// the same length; input that is null or only whitespace after this pass is stored as
			// null, which keeps the element out of the XML.
			set
			{
				//TYPEDNOTES
				string t;
				if (value != null)
				{
					t = value;
				}
				else
				{
					t = string.Empty;
				}
				string cleanString = string.Empty;
				for (int i = 0; i < t.Length; i++)
				{
					if (t[i] > 127)
					{
						cleanString += " ";
					}
					else
					{
						cleanString += t[i];
					}
				}

				if (cleanString.Trim() == string.Empty)
				{
					m_FootNotes = null;
				}
				else
				{
					m_FootNotes = cleanString;
				}
			}
		}

		/// <summary>
		/// Each item type gets its own short element name inside OLST; an item whose runtime type
		/// is not listed here cannot be serialized by XmlSerializer.
		/// </summary>
		[XmlArray(ElementName = "OLST")]
		[XmlArrayItem(typeof(AnswerBox), ElementName = "ABOX")]
		[XmlArrayItem(typeof(Arrow), ElementName = "AROW")]
		[XmlArrayItem(typeof(Circle), ElementName = "CRLE")]
		[XmlArrayItem(typeof(Rectangle), ElementName = "RECT")]
		[XmlArrayItem(typeof(Image), ElementName = "IMG")]
		[XmlArrayItem(typeof(Line), ElementName = "LINE")]
		[XmlArrayItem(typeof(Link), ElementName = "LINK")]
		[XmlArrayItem(typeof(Pen), ElementName = "PEN")]
		[XmlArrayItem(typeof(RichText), ElementName = "RTEXT")]
		[XmlArrayItem(typeof(Table), ElementName = "TBLE")]
		[XmlArrayItem(typeof(WebPanel), ElementName = "WEBPNL")]
		[XmlArrayItem(typeof(ClrObj), ElementName = "CEOB")]
		[XmlArrayItem(typeof(NordeDor.ElviLio.Graphics.Group), ElementName = "GRP")]
		[XmlArrayItem(typeof(EditObj), ElementName = "EDOB")]
		[XmlArrayItem(typeof(EditDet), ElementName = "EDDE")]
		[XmlArrayItem(typeof(DelObj), ElementName = "DEOB")]
		[XmlArrayItem(typeof(PageNav), ElementName = "PGNAV")]
		[XmlArrayItem(typeof(AdvanceAnimation), ElementName = "ADVANI")]
		[XmlArrayItem(typeof(UndoAnimation), ElementName = "UNDOANI")]
		[XmlArrayItem(typeof(NordeDorEmbeddedPoll), ElementName = "EPOLL")]
		[XmlArrayItem(typeof(TimeStamp), ElementName = "TSTMP")]
		public List<GraphicsObject> iList { get { return ItemsList; } set { ItemsList = value; } }

		public int Count
		{
			get { return ItemsList.Count; }
		}

		[XmlIgnore]
		public string Owner
		{
			get { return m_Owner; }
			set { m_Owner = value; }
		}

		[XmlIgnore]
		public string OwnerName
		{
			get { return m_OwnerName; }
			set { m_OwnerName = value; }
		}

		[XmlAttribute(AttributeName = "ONER")]
		public string XMLOwner
		{
			// An empty owner becomes null so the ONER attribute is omitted.
			get { return m_Owner == string.Empty ? null : m_Owner; }
			set { m_Owner = value; }
		}

		[XmlAttribute(AttributeName = "ONERN")]
		public string XMLOwnerN
		{
			get { return m_OwnerName == string.Empty ? null : m_OwnerName;}
			set { m_OwnerName = value; }
		}

        [XmlArray(ElementName = "ULST")]
        [XmlArrayItem(typeof(string), ElementName = "UN")]
        public List<string> OwnerList
        {
            get { return m_OwnerList; }
            set { m_OwnerList = value; }
        }

        [XmlArray(ElementName = "NLST")]
        [XmlArrayItem(typeof(string), ElementName = "FN")]
        public List<string> OwnerNameList
        {
            get { return m_OwnerNameList; }
            set { m_OwnerNameList = value; }
        }
		

		[XmlAttribute(AttributeName = "BKGR")]
		public string SerialBackground
		{
			get { return Background.Equals(Guid.Empty) ? null : Background.ToString(); }
			set { Background = new Guid(value); }
		}
		
		[XmlElement("MRGN", typeof(Margin))]
		public Margin margin
		{
			get { return m_Margin; }
			set { m_Margin = value; }
		}

        [XmlIgnore]
        public bool GroupOwned
        {
            // True only when a non-null owner list holds at least one entry; a single Owner string
            // does not count.
            get { return m_OwnerList != null && m_OwnerList.Count > 0; }
        }

		[XmlIgnore]
		public string SubmitDate
		{
			get { return m_SubmitDate; }
			set { m_SubmitDate = value; }
		}

		[XmlAttribute(AttributeName = "SDATE")]
		public string XMLSubmitDate
		{
			// Returns the field as is, so an empty date is still written as an empty attribute;
			// only null would leave it out.
			get { return m_SubmitDate; }
			set { m_SubmitDate = value; }
		}		

		/// <summary>
		/// When the new item is a clear object and a group is currently open, the object is wrapped
		/// in its own StartGroup and StopGroup pair, e.g. an open group [Start, A] becomes [Start,
		/// A, Start, Clr, Stop]; other items are simply appended.
		/// </summary>
		public void AddItem(GraphicsObject o)
		{
			bool startgroup = false;
			if (o.GetType() == typeof(ClrObj))
			{
				// The flag is never cleared here, and RemoveClearObjs checks it before scanning.
				m_ContainsClearObj = true;
				if (GroupingOn())
				{
					startgroup = true;
					ItemsList.Add(new NordeDor.ElviLio.Graphics.Group(GroupType.StartGroup));
				}
			}
			ItemsList.Add(o);
			if (startgroup)
				ItemsList.Add(new NordeDor.ElviLio.Graphics.Group(GroupType.StopGroup));
		}

		public void AddItem(List<GraphicsObject> iList)
		{
			ItemsList.AddRange(iList);
		}

		public void AddAnimationItem(Animation a)
		{
			AnimationList.Add(a);
		}

		public void AddAnimationItem(List<Animation> aList)
		{
			AnimationList.AddRange(aList);
		}

		public bool GroupingOn()
		{
			// Only the last group marker in the list decides the result: [Start, A, Stop] gives
			// false, [Start, A] gives true, and a list with no markers gives false.
			bool foundon = false;
			for (int i = 0; i < ItemsList.Count; i++)
				if (ItemsList[i].MyType == NordeDorType.Group)
					foundon = ((NordeDor.ElviLio.Graphics.Group)ItemsList[i]).myGroupType == GroupType.StartGroup ? true : false;

			return foundon;
		}

		/// <summary>
		/// Copies the run from index through the first StopGroup at or after it into objs and moves
		/// index onto that StopGroup, so a caller's loop increment steps past the group.
		/// </summary>
		public void FindEndGroup(ref int index, ref List<GraphicsObject> objs)
		{
			int end = index;
			for (; end < ItemsList.Count; end++)
				if (ItemsList[end].MyType == NordeDorType.Group && ((NordeDor.ElviLio.Graphics.Group)ItemsList[end]).myGroupType == GroupType.StopGroup)
				{
					// Moves end one past the stop marker so GetRange includes it; e.g. for [A,
					// Start, B, Stop, C] and index 1, end becomes 4, objs is [Start, B, Stop] and
					// index ends at 3.
					end++;
					break;
				}

			objs = new List<GraphicsObject>();
			objs.AddRange(ItemsList.GetRange(index, end - index));

			// If no StopGroup follows, end equals Count, objs holds the rest of the list and index
			// lands on the last item.
			index = end - 1;
		}

		/// <summary>
		/// Checks the two text-mode XAML strings, then the items, then the margin, returning at the
		/// first image found; each stage has its own try so a failure is logged and the search goes
		/// on.
		/// </summary>
		public bool ContainsImage()
		{
			try
			{
				if (this.m_TextModeContentsModXaml.Contains("<Image") || this.m_TextModeContentsPartXaml.Contains("<Image"))
				{
					return true;
				}
			}
			catch(Exception e)
			{
				Log.WriteException(e);
			}
			for (int i = 0; i < ItemsList.Count; i++)
			{
				try
				{
					if (ItemsList[i].MyType == NordeDorType.Image)
					{
						return true;
					}
					else if (ItemsList[i].MyType == NordeDorType.WebPanel)
					{
						// A web panel counts only when it holds a captured image.
						if (((WebPanel)ItemsList[i]).IsCapture)
						{
							return true;
						}
					}
					else if (ItemsList[i].MyType == NordeDorType.RichText)
					{
						if (((RichText)ItemsList[i]).Xaml.Contains("<Image"))
						{
							return true;
						}
					}
					else if (ItemsList[i].MyType == NordeDorType.EditObj)
					{
						// Each edit detail's XAML is checked, since an edit object can carry
						// several versions of text.
						foreach (EditDet e in ((EditObj)ItemsList[i]).EditList)
						{
							if (e.Xaml.Contains("<Image"))
							{
								return true;
							}
						}
					}
				}
				catch (Exception e)
				{
					Log.WriteException(e);
				}
			}
			try
			{
				if (this.m_Margin != null && this.m_Margin.ContainsImage())
				{
					return true;
				}
			}
			catch(Exception e)
			{
				Log.WriteException(e);
			}
			return false;
		}

		/// <summary>
		/// Looks only at delete and edit objects and compares each detail's object id as a string
		/// against the Guid's default string form.
		/// </summary>
		public bool hasImageEdit(Guid imageID)
		{
			for (int i = 0; i < ItemsList.Count; i++)
			{
				switch (ItemsList[i].MyType)
				{
					case NordeDorType.DelObj:
						if (searchListForId(((DelObj)ItemsList[i]).EditList, imageID))
						{
							return true;
						}
						break;
					case NordeDorType.EditObj:
						if (searchListForId(((EditObj)ItemsList[i]).EditList, imageID))
						{
							return true;
						}
						break;
				}
			}
			return false;
		}

		private bool searchListForId(List<EditDet> editItems, Guid imageid)
		{
			foreach (EditDet edit in editItems)
			{
				if (edit.ObjectID_String == imageid.ToString())
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Rewrites image references in XAML by replacing any id from oldID with the id at the same
		/// position in newID, so the two lists must be parallel and newID at least as long as
		/// oldID.
		/// </summary>
		public static void UpdateImageString(ref string xaml, List<Guid> oldID, List<Guid> newID)
		{
			if (!string.IsNullOrEmpty(xaml))
			{
				try
				{
					XmlDocument xamlDoc = new XmlDocument();
					// No resolver, so the parser does not fetch external resources named in the
					// XAML.
					xamlDoc.XmlResolver = null;
					xamlDoc.LoadXml(xaml);
					XmlNodeList imageList = xamlDoc.GetElementsByTagName("Image");
					foreach (XmlNode image in imageList)
					{
						foreach (XmlAttribute attribute in image.Attributes)
						{
							if (attribute.Name == "Source")
							{
								// Only the first old id found in the Source value is replaced,
								// then the search stops.
								for (int i = 0; i < oldID.Count; i++)
								{
									if (attribute.Value.Contains(oldID[i].ToString()))
									{
										attribute.Value = attribute.Value.Replace(oldID[i].ToString(), newID[i].ToString());
										break;
									}
								}
								// Stops at the first Source attribute, so other attributes of the
								// Image are not examined.
								break;
							}
						}
						if (image.HasChildNodes)
						{
							foreach (XmlNode imageChild in image.ChildNodes)
							{
								// Handles the property-element form, where the image source is
								// given by the first child of Image.Source.
								if (imageChild.Name == "Image.Source")
								{
									string value = null;
									foreach (XmlAttribute bitmapAttribute in imageChild.FirstChild.Attributes)
									{
										if (bitmapAttribute.Name == "BaseUri")
										{
											// The first of BaseUri or UriSource that contains an
											// old id gets the replaced text; once value is set,
											// the next of these attributes is overwritten with
											// that same full value and the loop ends.
											if (string.IsNullOrEmpty(value))
											{
												for (int i = 0; i < oldID.Count; i++)
												{
													if (bitmapAttribute.Value.Contains(oldID[i].ToString()))
													{
														value = bitmapAttribute.Value.Replace(oldID[i].ToString(), newID[i].ToString());
														bitmapAttribute.Value = value;
														break;
													}
												}
											}
											else
											{
												bitmapAttribute.Value = value;
												break;
											}
										}
										else if (bitmapAttribute.Name == "UriSource")
										{
											if (string.IsNullOrEmpty(value))
											{
												for (int i = 0; i < oldID.Count; i++)
												{
													if (bitmapAttribute.Value.Contains(oldID[i].ToString()))
													{
														value = bitmapAttribute.Value.Replace(oldID[i].ToString(), newID[i].ToString());
														bitmapAttribute.Value = value;
														break;
													}
												}
											}
											else
											{
												bitmapAttribute.Value = value;
												break;
											}
										}
									}
								}
							}
						}
					}

					StringBuilder sb = new StringBuilder();
					// Saves without an XML declaration so the result can go back where the XAML
					// fragment came from; on any parse or write error the exception is logged and
					// xaml keeps its input value.
					using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings() { OmitXmlDeclaration = true }))
					{
						xamlDoc.Save(writer);
						xaml = sb.ToString();
					}
				}
				catch (Exception e)
				{
					Log.WriteException(e);
				}
			}
		}
		/// <summary>
		/// Uses the same order and error handling as ContainsImage, but looks at RTF rather than
		/// XAML: text-mode RTF, rich text items, edit details, then the margin.
		/// </summary>
		public bool ContainsMathType()
		{
			try
			{
				if (ContainsMathType(this.m_TextModeContentsMod) || ContainsMathType(this.m_TextModeContentsPart))
				{
					return true;
				}
			}
			catch (Exception e)
			{
				Log.WriteException(e);
			}
			for (int i = 0; i < ItemsList.Count; i++)
			{
				try
				{
					if (ItemsList[i].MyType == NordeDorType.RichText)
					{
						if (ContainsMathType(((RichText)ItemsList[i]).RTF))
						{
							return true;
						}
					}
					else if (ItemsList[i].MyType == NordeDorType.EditObj)
					{
						foreach (EditDet e in ((EditObj)ItemsList[i]).EditList)
						{
							if (ContainsMathType(e.Rtf))
							{
								return true;
							}
						}
					}
				}
				catch (Exception e)
				{
					Log.WriteException(e);
				}
			}
			try
			{
				if (this.m_Margin != null && this.m_Margin.ContainsMathType())
				{
					return true;
				}
			}
			catch (Exception e)
			{
				Log.WriteException(e);
			}
			return false;
		}

		/// <summary>
		/// Looks for either of two RTF equation object class markers; null input gives false rather
		/// than an exception.
		/// </summary>
		public static bool ContainsMathType(string rtf)
		{
			if (rtf == null)
			{
				return false;
			}
			return rtf.Contains(@"{\*\objclass Equation.DSMT4}") || rtf.Contains(@"{\*\objclass Equation.3}");
		}

		/// <summary>
		/// Replaces image ids across the text-mode XAML, the items and the margin, and drops image
		/// or captured web panel items whose id ends up Guid.Empty; the return value is always 0.
		/// </summary>
		public int UpdateImageObject(List<Guid> oldID, List<Guid> newID)
		{
			List<int> imageIndicesToRemove = new List<int>();
			if (!string.IsNullOrEmpty(this.m_TextModeContentsModXaml))
			{
				UpdateImageString(ref m_TextModeContentsModXaml, oldID, newID);
			}
			if (!string.IsNullOrEmpty(this.m_TextModeContentsPartXaml))
			{
				UpdateImageString(ref m_TextModeContentsPartXaml, oldID, newID);
			}
			for (int i = 0; i < ItemsList.Count; i++)
			{
				if (ItemsList[i].MyType == NordeDorType.Image)
				{
					Guid iid = ((Image)ItemsList[i]).ImageID;
					for (int j = 0; j < oldID.Count; j++)
					{
						if (iid.Equals(oldID[j]))
						{
							// Assigns only when the id really changes; the break below then leaves
							// any non-empty id in place.
							if (!oldID[j].Equals(newID[j]))
							{
								((Image)ItemsList[i]).ImageID = newID[j];
							}
							if (!((Image)ItemsList[i]).ImageID.Equals(Guid.Empty))
							{
								break;
							}
							// Queues the position instead of removing it, which would shift the
							// list while the loop is still walking it.
							imageIndicesToRemove.Add(i);
							break;
						}
					}
				}
				else if (ItemsList[i].MyType == NordeDorType.WebPanel)
				{
					WebPanel wp = (WebPanel)ItemsList[i];
					if (wp.IsCapture)
					{
						Guid iid = wp.CapturedImage.ImageID;
						for (int j = 0; j < oldID.Count; j++)
						{
							if (iid.Equals(oldID[j]))
							{
								if (!oldID[j].Equals(newID[j]))
								{
									wp.CapturedImage.ImageID = newID[j];
								}
								if (!wp.CapturedImage.ImageID.Equals(Guid.Empty))
								{
									break;
								}
								imageIndicesToRemove.Add(i);
								break;
							}
						}
					}
				}
				else if (ItemsList[i].MyType == NordeDorType.RichText)
				{
					string xaml = ((RichText)ItemsList[i]).Xaml;
					UpdateImageString(ref xaml, oldID, newID);
					((RichText)ItemsList[i]).Xaml = xaml;
				}
				else if (ItemsList[i].MyType == NordeDorType.EditObj)
				{
					foreach (EditDet edit in ((EditObj)ItemsList[i]).EditList)
					{
						string xaml = edit.Xaml;
						UpdateImageString(ref xaml, oldID, newID);
						edit.Xaml = xaml;
					}
				}
			}
			for (int i = 0; i < imageIndicesToRemove.Count; i++)
			{
				// Positions were queued in rising order and each earlier removal moves later items
				// down by one, hence the minus i; e.g. queued [2, 5] removes index 2 and then
				// index 4.
				ItemsList.RemoveAt(Convert.ToInt32(imageIndicesToRemove[i]) - i);
			}
			if (this.m_Margin != null)
			{
				this.m_Margin.UpdateImageObject(oldID, newID);
			}
			return 0;
		}

		private static string ImageGuidRexStr = @"(file:///)?[a-zA-Z0-9]:/([^/]+/)*NordeDor/img30/(?<guid>[a-zA-Z0-9]{8}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{12})";

		/// <summary>
		/// Collects one id for each BitmapImage whose BaseUri matches the image path pattern;
		/// values that don't match are logged and skipped, and a parse failure returns whatever was
		/// found so far.
		/// </summary>
		public static List<Guid> GetImageGuids(string xaml)
		{
			List<Guid> retVal = new List<Guid>();
			if (!string.IsNullOrEmpty(xaml))
			{
				try
				{
					XmlDocument xamlDoc = new XmlDocument();
					xamlDoc.XmlResolver = null;
					xamlDoc.LoadXml(xaml);
					XmlNodeList imageList = xamlDoc.GetElementsByTagName("BitmapImage");
					foreach (XmlNode image in imageList)
					{
						foreach (XmlAttribute attribute in image.Attributes)
						{
							if (attribute.Name == "BaseUri")
							{
								try
								{
									string value = attribute.Value;
									Regex rgx = new Regex(ImageGuidRexStr);
									if (rgx.IsMatch(value))
									{
										try
										{
											string guid = rgx.Match(value).Result("${guid}");
											Guid g = new Guid(guid);
											retVal.Add(g);
										}
										catch (Exception px)
										{
											Log.WriteException(px);
										}
									}
									else
									{
										Log.WriteError(String.Format("Error in GetImageGuids: image was not matched properly at image: {0} \r\nFor text {1}", value, xaml));
									}
									// After the first BaseUri of an element is handled, the
									// remaining attributes of that element are skipped.
									break;
								}
								catch (Exception e)
								{
									Log.WriteException(e);
								}
							}
						}
					}
				}
				catch (Exception e)
				{
					Log.WriteException(e);
				}
			}
			return retVal;
		}


		#region Xaml preprocess for printing

		/// <summary>
		/// Points each matched image reference of a BitmapImage at the local image cache
		/// as a file:/// path.
		/// </summary>
		public static string FixImageGuids(string xaml)
		{	
			if (!string.IsNullOrEmpty(xaml))
			{
				try
				{
					XmlDocument xamlDoc = new XmlDocument();
					xamlDoc.XmlResolver = null;
					xamlDoc.LoadXml(xaml);
					XmlNodeList imageList = xamlDoc.GetElementsByTagName("BitmapImage");
					foreach (XmlNode image in imageList)
					{
						foreach (XmlAttribute attribute in image.Attributes)
						{
							if (attribute.Name == "BaseUri")
							{
								try
								{
									string value = attribute.Value;
									Regex rgx = new Regex(ImageGuidRexStr);
									if (rgx.IsMatch(value))
									{
										try
										{
											string guid = rgx.Match(value).Result("${guid}");
											if (!string.IsNullOrEmpty(guid))
											{
												attribute.Value = @"file:///" + Environment.GetEnvironmentVariable("TEMP").Replace(@"\", "/") + "/NordeDor/img30/" + guid;
											}
										}
										catch (Exception px)
										{
											Log.WriteException(px);
										}
									}
									else
									{
										Log.WriteError(String.Format("Error in GetImageGuids: image was not matched properly at image: {0} \r\nFor text {1}", value, xaml));
									}
								}
								catch (Exception e)
								{
									Log.WriteException(e);
								}								
							}
							else if (attribute.Name == "UriSource")
							{
								try
								{
									string value = attribute.Value;
									Regex rgx = new Regex(ImageGuidRexStr);
									if (rgx.IsMatch(value))
									{
										try
										{
											string guid = rgx.Match(value).Result("${guid}");
											if (!string.IsNullOrEmpty(guid))
											{
												attribute.Value = @"file:///" + Environment.GetEnvironmentVariable("TEMP").Replace(@"\", "/") + "/NordeDor/img30/" + guid;
											}
										}
										catch (Exception px)
										{
											Log.WriteException(px);
										}
									}
									else
									{
										Log.WriteError(String.Format("Error in GetImageGuids: image was not matched properly at image: {0} \r\nFor text {1}", value, xaml));
									}
								}
								catch (Exception e)
								{
									Log.WriteException(e);
								}
							}
						}
					}
					
					StringBuilder sb = new StringBuilder();
					// The writer is closed in finally so it is released even when Save throws; the
					// return inside try runs after the finally block.
					XmlWriter writer = null;
					try
					{
						XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
						xmlWriterSettings.OmitXmlDeclaration = true;
						writer = XmlWriter.Create(sb, xmlWriterSettings);
						xamlDoc.Save(writer);
						return sb.ToString();
					}
					finally
					{
						if (writer != null)
						{
							writer.Close();
						}
					}
				}
				catch (Exception e)
				{
					Log.WriteException(e);
				}
			}
			// Reached for null or empty input and after any logged failure, returning the XAML
			// unchanged.
			return xaml;
		}


		/// <summary>
		/// Gathers image ids from text-mode XAML, items and the margin without removing duplicates,
		/// and as a side effect removes image items whose id is Guid.Empty.
		/// </summary>
		public List<Guid> GetImageGuids()
		{
			List<Guid> retVal = new List<Guid>();
			List<GraphicsObject> badImages = new List<GraphicsObject>();
			if (!string.IsNullOrEmpty(this.m_TextModeContentsModXaml))
			{
				retVal.AddRange(GetImageGuids(this.m_TextModeContentsModXaml));
			}
			if (!string.IsNullOrEmpty(this.m_TextModeContentsPartXaml))
			{
				retVal.AddRange(GetImageGuids(this.m_TextModeContentsPartXaml));
			}

			for (int i = 0; i < ItemsList.Count; i++)
			{
				if (ItemsList[i].MyType == NordeDorType.Image)
				{
					if (!((Image)ItemsList[i]).ImageID.Equals(Guid.Empty))
					{
						retVal.Add(((Image)ItemsList[i]).ImageID);
					}
					else
					{
						// Bad items are collected first and removed after the loop so the index
						// walk is not disturbed.
						badImages.Add(ItemsList[i]);
					}
				}
				else if (ItemsList[i].MyType == NordeDorType.WebPanel)
				{
					if (((WebPanel)ItemsList[i]).IsCapture)
					{
						retVal.Add(((WebPanel)ItemsList[i]).CapturedImage.ImageID);
					}
				}
				else if (ItemsList[i].MyType == NordeDorType.RichText)
				{
					retVal.AddRange(GetImageGuids(((RichText)ItemsList[i]).Xaml));
				}
				else if (ItemsList[i].MyType == NordeDorType.EditObj)
				{
					foreach (EditDet edit in ((EditObj)ItemsList[i]).EditList)
					{
						retVal.AddRange(GetImageGuids(edit.Xaml));
					}
				}
			}
			for(int i = 0; i < badImages.Count; i++)
			{
				ItemsList.Remove(badImages[i]);
			}
			// The margin's ids are added only when it reports that it contains an image.
			if (this.m_Margin != null && this.m_Margin.ContainsImage())
			{
				retVal.AddRange(this.m_Margin.GetImageGuids());
			}
			return retVal;
        }
        
		#endregion

		/// <summary>
		/// Clears the audio sync position on every item and removes page navigation and advance
		/// animation events, which exist only as timed playback actions.
		/// </summary>
		public void RemoveAudioReferences()
		{
			for (int i = 0; i < ItemsList.Count; i++)
			{
				ItemsList[i].syncAudioPosition = -1;
				if (ItemsList[i].MyType == NordeDorType.PageNav || ItemsList[i].MyType == NordeDorType.AdvanceAnimation)
				{
					ItemsList.RemoveAt(i);
					// Steps back so the item that moved into position i is not skipped.
					i--;
				}
			}
		}

		/// <summary>
		/// Finds the last clear object and removes it together with everything before it, e.g. [A,
		/// Clr, B, Clr, C] leaves [C]; nothing changes if the flag was never set.
		/// </summary>
		public void RemoveClearObjs()
		{
			if (m_ContainsClearObj)
			{
				int index = -1;
				for (int i = 0; i < ItemsList.Count; i++)
				{
					if (ItemsList[i].GetType() == typeof(ClrObj))
					{
						index = i;
					}
				}

				if (index >= 0)
				{
					ItemsList.RemoveRange(0, index + 1);
				}
			}
		}

		public void RemoveUndos()
		{
			for (int i = 0; i < ItemsList.Count; i++)
			{
				UndoAnimation ua;
				if ((ua = ItemsList[i] as UndoAnimation) != null)
				{
					// Remove takes out the first matching entry, which is this item unless the
					// same object appears twice; i-- then rechecks the new item at this index.
					ItemsList.Remove(ua);
					i--;
				}
			}
		}

		/// <summary>
		/// Works on the page's own list in place, so SetItems hands back the same list object.
		/// </summary>
		public static void RemovePrivateObjectsFromPage(ref Page p)
		{
			List<GraphicsObject> ObjectList = p.GetItems();

			for (int i = 0; i < ObjectList.Count; i++)
			{
				GraphicsObject g = ObjectList[i];
				// Every delete object is marked before its privacy is checked, so kept delete
				// objects are marked too.
				if (g.MyType == NordeDorType.DelObj)
				{
					((DelObj)g).ignoreStartIndex = true;
				}
				if (g.isPrivate)
				{
					ObjectList.RemoveAt(i);
					i--;
				}
			}

			p.SetItems(ObjectList);
		}

		/// <summary>
		/// Removes the same navigation and advance events as RemoveAudioReferences but gives every
		/// remaining item the given audio offset instead of -1.
		/// </summary>
		public void setAllObjectTimeStamps(double offset)
		{
			for (int i = 0; i < ItemsList.Count; i++)
			{
				if (ItemsList[i].MyType == NordeDorType.PageNav || ItemsList[i].MyType == NordeDorType.AdvanceAnimation)
				{
					ItemsList.RemoveAt(i);
					i--;
				}
				else
				{
					ItemsList[i].syncAudioPosition = offset;
				}
			}
		}

		
		public void setVersion()
		{
			this.Version = Application.ProductVersion;
		}

		/// <summary>
		/// MemberwiseClone copies value fields and strings, including UniqueID and Background, so
		/// the copy keeps the same id; items, margin, animations and owner lists are then rebuilt
		/// so the copy shares no list with this page.
		/// </summary>
		public override ControlsObject Copy()
		{
			Page p = (Page)this.MemberwiseClone();
			// Each item is copied through its own Copy, so later edits to the copy's items leave
			// this page unchanged.
			p.ItemsList = new List<GraphicsObject>();
			for (int i = 0; i < this.ItemsList.Count; i++)
			{
				p.ItemsList.Add(this.ItemsList[i].Copy());
			}

			if (this.margin != null)
			{
				p.margin = (Margin)this.margin.Copy();
			}

			if (this.AnimationList != null)
			{
				p.AnimationList = new List<Animation>();
				for (int i = 0; i < this.AnimationList.Count; i++)
				{
					p.AnimationList.Add((Animation)this.AnimationList[i].Copy());
				}
			}

			if (this.OwnerList != null)
			{
				p.OwnerList = new List<string>();
				for (int i = 0; i < this.OwnerList.Count; i++)
				{
					p.OwnerList.Add(this.OwnerList[i]);
				}
			}

			if (this.OwnerNameList != null)
			{
				p.OwnerNameList = new List<string>();
				for (int i = 0; i < this.OwnerNameList.Count; i++)
				{
					p.OwnerNameList.Add(this.OwnerNameList[i]);
				}
			}

			return p;
		}
	}
}

/*
 * Holds one margin's content: a list of graphics objects, two RTF and two XAML text-mode strings,
 * and a background Guid, all written to XML under short element and attribute names. Callers fill
 * and read the list through the property or the item methods. The image and math scans read the
 * text-mode strings first and then walk the list by item kind. UpdateImageObject and GetImageGuids
 * walk the same kinds (Image, captured WebPanel, RichText, EditObj details), and both can remove
 * items from the list as a side effect. Copy gives a clone whose list holds copies of each item.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using NordeDor.ElviLio.Graphics;
using System.Windows.Forms;
using NordeDor.Common;
using System.Drawing;
using NordeDor.Interop;
using System.Xml;
using System.Linq;

namespace NordeDor.ElviLio.Controls
{
    [XmlRoot(ElementName = "MRGN")]
    public class Margin : ControlsObject
    {
        /// <summary>
        /// Backing list shared by iList, GetItems, SetItems and the full constructor, which all
        /// store or hand out this same instance. Changes made through a returned list show up here.
        /// </summary>
        private List<GraphicsObject> ItemsList = new List<GraphicsObject>();

        /// <summary>
        /// Only RemoveClearObjs reads this flag; while it is false that method does nothing. It is
        /// not serialized.
        /// </summary>
        private bool m_ContainsClearObj;
        [XmlIgnore]
        public bool ContainsClearObj
        {
            get { return m_ContainsClearObj; }
            set 
            {   
                 m_ContainsClearObj= value;
            }
        }

        [XmlIgnore]
        public bool IsEmpty
        {
            get
            {
                // A throwaway RichTextBox turns the RTF into plain text. Mod is read first and
                // Part only when Mod yields no text, so a Mod with text such as "abc" (length 3)
                // makes the margin non-empty whatever Part holds.
                using (RichTextBox rTxt = new RichTextBox())
                {
                    rTxt.Rtf = TextModeContentsMod;
                    if (rTxt.Text.Length == 0)
                    {
                        rTxt.Rtf = TextModeContentsPart;
                    }
                    return (iList.Count == 0 && rTxt.Text.Length == 0);
                }
            }
        }


        /// <summary>
        /// XmlSerializer only recognizes the derived types listed here. A new GraphicsObject
        /// subtype needs its own XmlArrayItem entry, or serializing a list that holds it fails.
        /// </summary>
        [XmlArray(ElementName = "OLST")]
        [XmlArrayItem(typeof(WebPanel), ElementName = "WEBPNL")]
        [XmlArrayItem(typeof(Table), ElementName = "TBLE")]
        [XmlArrayItem(typeof(Arrow), ElementName = "AROW")]
        [XmlArrayItem(typeof(Circle), ElementName = "CRLE")]
        [XmlArrayItem(typeof(NordeDor.ElviLio.Graphics.Image), ElementName = "IMG")]
        [XmlArrayItem(typeof(Line), ElementName = "LINE")]
        [XmlArrayItem(typeof(Link), ElementName = "LINK")]
        [XmlArrayItem(typeof(NordeDor.ElviLio.Graphics.Pen), ElementName = "PEN")]
        [XmlArrayItem(typeof(PageNav), ElementName = "PGNAV")]
        [XmlArrayItem(typeof(NordeDor.ElviLio.Graphics.Rectangle), ElementName = "RECT")]
        [XmlArrayItem(typeof(DelObj), ElementName = "DEOB")]
        [XmlArrayItem(typeof(NordeDorEmbeddedPoll), ElementName = "EPOLL")]
        [XmlArrayItem(typeof(RichText), ElementName = "RTEXT")]
        [XmlArrayItem(typeof(Group), ElementName = "GRP")]
        [XmlArrayItem(typeof(EditObj), ElementName = "EDOB")]
        [XmlArrayItem(typeof(AnswerBox), ElementName = "ABOX")]
        [XmlArrayItem(typeof(EditDet), ElementName = "EDDE")]
        [XmlArrayItem(typeof(TimeStamp), ElementName = "TSTMP")]
        [XmlArrayItem(typeof(ClrObj), ElementName = "CEOB")]
        public List<GraphicsObject> iList
        {
            get { return this.ItemsList; }
            set { this.ItemsList = value; }
        }

        /// <summary>
        /// Being get-only, this is skipped by XmlSerializer and not written to the XML.
        /// </summary>
        public int Count
        {
            get
            {
                return ItemsList.Count;
            }
        }

        /// <summary>
        /// Not serialized directly; SerialBackground carries it as the BKGR attribute. The
        /// parameterless constructor sets the same default again.
        /// </summary>
        [XmlIgnore]
        public Guid Background = new Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7");

        [XmlAttribute(AttributeName = "BKGR")]
        public string SerialBackground
        {
            get
            {
                // An empty Guid returns null, which leaves the BKGR attribute out of the XML.
                if (Background.Equals(Guid.Empty))
                {
                    return null;
                }
                return Background.ToString();
            }
            set
            {
                // new Guid throws FormatException when the attribute text is not a Guid.
                Background = new Guid(value);
            }
        }

        #region TextModeVariables
        /// <summary>
        /// Backing fields for the text-mode strings. The Mod/Part RTF pair feeds IsEmpty and
        /// ContainsMathType, and the XAML pair feeds the image methods.
        /// </summary>
        private string m_TextModeContentsMod = string.Empty;
        private string m_TextModeContentsPart = string.Empty;
        private string m_TextModeContentsModXaml = string.Empty;
        private string m_TextModeContentsPartXaml = string.Empty;



        [XmlElement("TXTMODECONTENTSMOD")]
        public string TextModeContentsMod
        {
            get
            {
                // In effect this returns the stored value: empty gives "", and a stored null comes
                // back as null. The same holds for the other three getters.
                if (m_TextModeContentsMod != string.Empty)
                    return m_TextModeContentsMod;
                return "";
            }
            set
            {
                m_TextModeContentsMod = value;
            }
        }

        [XmlElement("TXTMODECONTENTSPART")]
        public string TextModeContentsPart
        {
            get
            {
                if (m_TextModeContentsPart != string.Empty)
                    return m_TextModeContentsPart;
                return "";
            }
            set
            {
                m_TextModeContentsPart = value;
            }
        }

        [XmlElement("TXTMODEMODXAML")]
        public string TextModeContentsModXaml
        {
            get
            {
                if (m_TextModeContentsModXaml != string.Empty)
                    return m_TextModeContentsModXaml;
                return "";
            }
            set
            {
                m_TextModeContentsModXaml = value;
            }
        }

        [XmlElement("TXTMODEPARTXAML")]
        public string TextModeContentsPartXaml
        {
            get
            {
                if (m_TextModeContentsPartXaml != string.Empty)
                    return m_TextModeContentsPartXaml;
                return "";
            }
            set
            {
                m_TextModeContentsPartXaml = value;
            }
        }
        #endregion

        /// <summary>
        /// Parameterless constructor that XmlSerializer uses when reading, before it assigns the
        /// serialized members.
        /// </summary>
        public Margin()
        {
            this.MyType = NordeDorType.Margin;
            this.Background = new Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7");
        }

        public Margin(Guid bGround)
        {
            this.MyType = NordeDorType.Margin;
            this.Background = bGround;
        }

        /// <summary>
        /// The list argument is kept by reference, so the caller and this margin share it.
        /// </summary>
        public Margin(List<GraphicsObject> iList, string txtPartRTF, string txtPartXaml, string txtModRTF, string txtModXaml, Guid bGround)
        {
            this.MyType = NordeDorType.Margin;
            this.TextModeContentsMod = txtModRTF;
            this.TextModeContentsModXaml = txtModXaml;
            this.TextModeContentsPart = txtPartRTF;
            this.TextModeContentsPartXaml = txtPartXaml;
            this.ItemsList = iList;
            this.Background = bGround;
        }

        //Item stuff
        public List<GraphicsObject> GetItems()
        {
            return this.ItemsList;
        }

        public void SetItems(List<GraphicsObject> NewItems)
        {
            this.ItemsList = NewItems;
        }

        /// <summary>
        /// Uses a 1-based position: 1 returns the first item. 0 or a value above Count throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public object GetItem(int iNum)
        {
            return this.ItemsList[iNum - 1];
        }

        public void AddItem(GraphicsObject o)
        {
            ItemsList.Add(o);
        }

        /// <summary>
        /// Appends the given items in order after the existing ones. The parameter hides the iList
        /// property inside this method.
        /// </summary>
        public void AddItem(List<GraphicsObject> iList)
        {
            this.ItemsList.AddRange(iList);
        }

        /// <summary>
        /// Scans every item, and the last Group item found decides the result: StartGroup gives
        /// true, any other group type gives false. Example: Start, End, Start gives true; Start,
        /// End gives false; no Group items gives false.
        /// </summary>
        public bool GroupingOn()
        {
            bool grouping = false;
            for (int i = 0; i < ItemsList.Count; i++)
            {
                if (this.ItemsList[i].MyType == NordeDorType.Group)
                {
                    if (((Group)this.ItemsList[i]).myGroupType == GroupType.StartGroup)
                    {
                        grouping = true;
                    }
                    else
                    {
                        grouping = false;
                    }
                }
            }
            return grouping;
        }

        /// <summary>
        /// The XAML fields are read directly. An exception there, such as from a null field, is
        /// logged and the item scan still runs, though the Part check is skipped when Mod throws.
        /// </summary>
        public bool ContainsImage()
        {
            try
            {
                if (m_TextModeContentsModXaml.Contains("<Image") || m_TextModeContentsPartXaml.Contains("<Image"))
                {
                    return true;
                }
            }
            catch (Exception e) 
            {
                Log.WriteException(e);
            }
            // Each item is checked in its own try, so one bad item is logged and skipped without
            // ending the scan.
            for (int i = 0; i < ItemsList.Count; i++)
            {
                try
                {
                    if (this.ItemsList[i].MyType == NordeDorType.Image)
                    {
                        return true;
                    }
                    // A WebPanel counts only while IsCapture is true. RichText and EditObj count
                    // when their XAML contains the "<Image" substring.
                    if (this.ItemsList[i].MyType == NordeDorType.WebPanel)
                    {
                        if (((WebPanel)ItemsList[i]).IsCapture == true)
                        {
                            return true;
                        }
                    }
                    else if (this.ItemsList[i].MyType == NordeDorType.RichText)
                    {
                        if (((RichText)ItemsList[i]).Xaml.Contains("<Image"))
                            return true;
                    }
                    else if (ItemsList[i].MyType == NordeDorType.EditObj)
                    {
                        foreach (EditDet ed in ((EditObj)ItemsList[i]).EditList)
                        {
                            if (ed.Xaml.Contains("<Image"))
                            {
                                return true;
                            }
                        }
                    }
                }
                catch (Exception ex) { Log.WriteException(ex); }
            }
            return false;
        }

        /// <summary>
        /// Same two-stage scan as ContainsImage, but it passes the RTF strings (not XAML) to
        /// Page.ContainsMathType.
        /// </summary>
        public bool ContainsMathType()
        {
            try
            {
                if (Page.ContainsMathType(m_TextModeContentsMod) || Page.ContainsMathType(m_TextModeContentsPart))
                {
                    return true;
                }
            }
            catch (Exception exc){Log.WriteException(exc);}
            for (int i = 0; i < ItemsList.Count; i++)
            {
                try
                {
                    if (this.ItemsList[i].MyType == NordeDorType.RichText)
                    {
                        if (Page.ContainsMathType(((RichText)ItemsList[i]).RTF))
                            return true;
                    }
                    else if (ItemsList[i].MyType == NordeDorType.EditObj)
                    {
                        foreach (EditDet ed in ((EditObj)ItemsList[i]).EditList)
                        {
                            if (Page.ContainsMathType(ed.Rtf))
                                 return true;
                        }
                    }
                }
                catch(Exception exc){Log.WriteException(exc);}
            }
            return false;
        }

        /// <summary>
        /// Updates the image ids held by the margin's contents with the given values
        /// </summary>
        public int UpdateImageObject(List<Guid> oldID, List<Guid> newID)
        {
            // Indices are added as j rises, so this list stays in ascending order. The removal
            // loop at the end depends on that.
            List<int> remove = new List<int>();
            #region TextModeRTF
            // Page.UpdateImageString rewrites the field in place through ref. Null or empty XAML
            // is skipped.
            if (!String.IsNullOrEmpty(this.m_TextModeContentsModXaml))
            {
                Page.UpdateImageString(ref m_TextModeContentsModXaml, oldID, newID);
            }


            if (!String.IsNullOrEmpty(this.m_TextModeContentsPartXaml))
            {
                Page.UpdateImageString(ref m_TextModeContentsPartXaml, oldID, newID);
            }
            #endregion
            for (int j = 0; j < ItemsList.Count; j++)
            {
                if (ItemsList[j].MyType == NordeDorType.Image)
                {
                    Guid id = ((NordeDor.ElviLio.Graphics.Image)ItemsList[j]).ImageID;
                    // oldID and newID are parallel: oldID[i] maps to newID[i], and the first match
                    // wins. Example: ImageID A, oldID [B, A], newID [C, Empty]. Index 1 matches,
                    // the ImageID becomes Empty, and the item is queued for removal.
                    for (int i = 0; i < oldID.Count; i++)
                    {
                        if (id.Equals(oldID[i]))
                        {
                            if (!oldID[i].Equals(newID[i]))
                            {
                                ((NordeDor.ElviLio.Graphics.Image)ItemsList[j]).ImageID = newID[i];
                            }
                            if (((NordeDor.ElviLio.Graphics.Image)ItemsList[j]).ImageID.Equals(Guid.Empty))
                            {
                                remove.Add(j);
                            }
                            break;
                        }
                    }
                }
                else if (ItemsList[j].MyType == NordeDorType.WebPanel)
                {
                    // A captured panel whose image id maps to Guid.Empty queues the whole WebPanel
                    // for removal, not just its image.
                    WebPanel wp = (WebPanel)ItemsList[j];
                    if (wp.IsCapture)
                    {
                        Guid id = wp.CapturedImage.ImageID;
                        for (int i = 0; i < oldID.Count; i++)
                        {
                            if (id.Equals(oldID[i]))
                            {
                                if (!oldID[i].Equals(newID[i]))
                                {
                                    wp.CapturedImage.ImageID = newID[i];
                                }
                                if (wp.CapturedImage.ImageID.Equals(Guid.Empty))
                                {
                                    remove.Add(j);
                                }
                                break;
                            }
                        }
                    }
                }
                else if (ItemsList[j].MyType == NordeDorType.RichText)
                {
                    // The XAML is copied to a local because a property cannot be passed by ref.
                    // The result is then written back.
                    string xaml = ((RichText)ItemsList[j]).Xaml;
                    Page.UpdateImageString(ref xaml, oldID, newID);
                    ((RichText)ItemsList[j]).Xaml = xaml;
                }
                else if (ItemsList[j].MyType == NordeDorType.EditObj)
                {
                    
                    // Each EditDet's XAML goes through the same copy, rewrite and write-back step.
                    foreach(EditDet ed in ((EditObj)ItemsList[j]).EditList)
                    {
                        string xaml = ed.Xaml;
                        Page.UpdateImageString(ref xaml, oldID, newID);
                        ed.Xaml = xaml;
                    }
                }
            }
            // Each earlier removal shifts later items down by one, so subtracting i keeps the
            // index correct. Example: remove [2, 5] calls RemoveAt(2), then RemoveAt(4) for the
            // item that was at 5.
            for (int i = 0; i < remove.Count; i++)
            {
                ItemsList.RemoveAt(remove[i] - i);
            }
            // The return value is 0 on every path.
            return 0;
        }

        /// <summary>
        /// Gathers image ids from both XAML strings and from each item kind; duplicates are kept.
        /// Image items whose ImageID is Guid.Empty are left out of the result and removed from the
        /// list afterwards. A captured WebPanel's id is added without that Empty check.
        /// </summary>
        public List<Guid> GetImageGuids()
        {
            List<Guid> ids = new List<Guid>();
            List<GraphicsObject> notReal = new List<GraphicsObject>();
            if (!String.IsNullOrEmpty(this.m_TextModeContentsModXaml))
            {
                ids.AddRange(NordeDor.ElviLio.Controls.Page.GetImageGuids(this.m_TextModeContentsModXaml));
            }
            if (!String.IsNullOrEmpty(this.m_TextModeContentsPartXaml))
            {
                ids.AddRange(NordeDor.ElviLio.Controls.Page.GetImageGuids(this.m_TextModeContentsPartXaml));
            }
            for (int j = 0; j < ItemsList.Count; j++)
            {
                if (ItemsList[j].MyType == NordeDorType.Image)
                {
                    if (!((NordeDor.ElviLio.Graphics.Image)ItemsList[j]).ImageID.Equals(Guid.Empty))
                    {
                        ids.Add(((NordeDor.ElviLio.Graphics.Image)ItemsList[j]).ImageID);
                    }
                    else
                    {
                        notReal.Add(ItemsList[j]);
                    }
                }
                else if (ItemsList[j].MyType == NordeDorType.WebPanel)
                {
                    if (((WebPanel)ItemsList[j]).IsCapture == true)
                    {
                        ids.Add(((WebPanel)ItemsList[j]).CapturedImage.ImageID);

                    }
                }
                else if (ItemsList[j].MyType == NordeDorType.RichText)
                {
                    ids.AddRange(NordeDor.ElviLio.Controls.Page.GetImageGuids(((RichText)ItemsList[j]).Xaml));
                }
                else if (ItemsList[j].MyType == NordeDorType.EditObj)
                {
                    foreach (EditDet ed in ((EditObj)ItemsList[j]).EditList)
                    {
                        ids.AddRange((NordeDor.ElviLio.Controls.Page.GetImageGuids(ed.Xaml)));
                    }
                }
            }
            // Removal waits until the scan ends so the index loop above sees a stable list.
            // List.Remove matches by Equals and removes the first match.
            for (int i = 0; i < notReal.Count; i++)
            {
                ItemsList.Remove(notReal[i]);
            }
            return ids;

        }

        /// <summary>
        /// Finds the last item whose exact type is ClrObj (subclasses do not match). It then
        /// removes that item and everything before it. Example: a, Clr, b, Clr, c gives lastLoc 3,
        /// and RemoveRange(0, 4) leaves only c. The flag is not reset afterwards.
        /// </summary>
        public void RemoveClearObjs()
        {
            if (m_ContainsClearObj)
            {
                int lastLoc = -1;
                for (int i = 0; i < ItemsList.Count; i++)
                {
                    if (ItemsList[i].GetType() == typeof(ClrObj))
                    {
                        lastLoc = i;
                    }
                }
                if (lastLoc >= 0)
                {
                    ItemsList.RemoveRange(0, lastLoc + 1);
                }
            }
        }

        public override ControlsObject Copy()
        {

            // MemberwiseClone copies the field values, so the clone would share this list.
            // Replacing it below with per-item Copy() results keeps edits to the clone's items off
            // the original.
            Margin o = (Margin)this.MemberwiseClone();
            o.ItemsList = new List<GraphicsObject>();
            for (int i = 0; i < ItemsList.Count; i++)
            {
                o.ItemsList.Add(ItemsList[i].Copy());
            }
            return o;
        }

    }
}

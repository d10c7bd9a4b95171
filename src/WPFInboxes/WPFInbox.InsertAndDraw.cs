/*
 * Puts new objects such as hyperlinks, timestamps, images, backgrounds and embedded polls onto the
 * ink canvas, and draws graphics objects loaded for a page by handing each type to its own drawing
 * routine. Most insert methods work the same way: they pick a start point, convert it to ink
 * space, build the object, draw it, and try to select it. If the canvas does not end up selecting
 * the new element, the matching Finish routine runs. A single static owner value and a static
 * browser flag are shared by every inbox and raise events when they change. The file also hosts an
 * embedded web page and adds and removes animations on the current page.
 */
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Ink;
using System.Windows.Input;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Properties

        /// <summary>
        /// True while any of the eight shape, table, answer-box or delete tools on localTool has an
        /// unfinished object.
        /// </summary>
        private bool ActiveInProgressObject
        {
            get
            {
                return localTool.activeAnswerBox ||
                       localTool.activeArrow ||
                       localTool.activeCircle ||
                       localTool.activeDelObj ||
                       localTool.activeLine ||
                       localTool.activeRectangle ||
                       localTool.activeStraightLine ||
                       localTool.activeTable;
            }
        }

        #endregion Properties

        #region HelperFunctions

        /// <summary>
        /// True only for the five inserted kinds (image, rich text, link, timestamp, embedded
        /// poll); every other graphics object returns false.
        /// </summary>
        private bool IsInsertedObject(GraphicsObject o)
        {
            return o is NordeDor.ElviLio.Graphics.Image ||
                   o is RichText ||
                   o is Link ||
                   o is TimeStamp ||
                   o is NordeDorEmbeddedPoll;
        }

        #endregion HelperFunctions

        #region insert methods

        /// <summary>
        /// Returns a start point in DIP units, which callers then convert to ink space. With no
        /// embedded page host the result is always (512, 384).
        /// </summary>
        private Point GetOpenPointToInsert()
        {
            Point loc = new Point(0, 0);

            if (this.EmbeddedPageHost != null)
            {
                // Starts from the host's own left and top. For every named position this point
                // stays unless the palette is inactive and the web panel is active.
                loc = new Point((double)this.EmbeddedPageHost.GetValue(InkCanvas.LeftProperty),
                       (double)this.EmbeddedPageHost.GetValue(InkCanvas.TopProperty));

                // Each named position swaps in a fixed point only under that palette and web panel
                // condition. Positions with no case of their own fall to the default, which sets
                // (512, 384) whatever those flags are.
                switch (this.BrowPointToPos(loc, this.EmbeddedPageHost.Width, this.EmbeddedPageHost.Height))
                {
                    case BrowserPos.Left:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(512, 434);
                        }
                        break;

                    case BrowserPos.Right:
                    case BrowserPos.UpperLeftSplit:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(562, 434);
                        }
                        break;

                    case BrowserPos.FullScreen:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(462, 334);
                        }
                        break;

                    case BrowserPos.FullRight:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(50, 384);
                        }
                        break;

                    case BrowserPos.LeftSplit:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(462, 434);
                        }
                        break;

                    case BrowserPos.RightSplit:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(462, 334);
                        }
                        break;

                    case BrowserPos.Middle:
                        if (!clsDrawingTool.activePalette && localTool.activeWebPanel)
                        {
                            loc = new Point(462, 142);
                        }
                        break;

                    default:
                        loc = new Point(512, 384);
                        break;
                }
            }
            else
            {
                loc = new Point(512, 384);
            }
            return loc;
        }

        /// <summary>
        /// Same as the five-argument overload with no point given, so the position comes from
        /// GetOpenPointToInsert.
        /// </summary>
        public bool insertHyperLink(string fAlias, string fCaption, bool useToolTip, System.Drawing.Color theColor)
        {
            return insertHyperLink(fAlias, fCaption, useToolTip, theColor, null);
        }

        /// <summary>
        /// Returns false when the inbox is inactive or when any step throws (the exception is
        /// logged). A null pt means the start point is chosen automatically.
        /// </summary>
        public bool insertHyperLink(string fAlias, string fCaption, bool useToolTip, System.Drawing.Color theColor, Point? pt)
        {
            try
            {
                if (!this.Active)
                {
                    return false;
                }

                Point loc;
                if (pt == null)
                {
                    loc = GetOpenPointToInsert();
                }
                else
                {
                    loc = pt.Value;
                }
                loc = new Point((double)InkSpaceConversion.DIPToInkSpace(loc.X), (double)InkSpaceConversion.DIPToInkSpace(loc.Y));

                // offsetMulitpler and lastLoc persist between calls and shift repeated inserts at
                // the same spot by 661 ink units per step, counted from the first point. Trace for
                // one fixed point: call 1 stores lastLoc, adds no offset and sets the multiplier
                // to 1. Calls 2 to 5 add 661, 1322, 1983 and 2644. After call 5 the multiplier is
                // 5, which is over 4, so both values reset and call 6 starts the cycle again.
                if (offsetMulitpler == 0)
                {
                    lastLoc = loc;
                }
                // lastLoc holds the point without the offset, so the comparison matches each
                // repeated request for the same spot. A different point resets the multiplier to 0
                // with no offset, and the next call at that new point records it.
                if ((lastLoc.X == loc.X) && (lastLoc.Y == loc.Y))
                {
                    if (offsetMulitpler != 0)
                    {
                        loc.X += 661 * offsetMulitpler;
                        loc.Y += 661 * offsetMulitpler;
                        offsetMulitpler++;
                        if (offsetMulitpler > 4)
                        {
                            lastLoc = new Point(0, 0);
                            offsetMulitpler = 0;
                        }
                    }
                    else
                    {
                        offsetMulitpler++;
                    }
                }
                else
                {
                    offsetMulitpler = 0;
                }
                _bOpenControls = true;

                // The selection tool is set before the link is drawn so the new element can be
                // selected and moved at once.
                this.localTool.currentTool = toolType.SelectionTool;
                this.localTool.activeHyperLink = true;
                // When the colour equals Purple, the bool after useToolTip is passed as true. The
                // location is truncated to integers for DPoint.
                this.localTool.theHyperLink = new Link(Guid.NewGuid(), (int)m_UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT, this.localTool.FontSize, new DPoint((int)loc.X, (int)loc.Y), fCaption, fAlias, theColor, useToolTip, theColor.Equals(System.Drawing.Color.Purple), (float)dpi.X);

                // DrawHyperText gets the field by reference and returns the UIElement that is then
                // kept as the active element.
                localTool.theActiveElement = DrawHyperText(ref this.localTool.theHyperLink);

                try
                {
                    this.MyCanvas.Select(new UIElement[] { localTool.theActiveElement });
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                finally
                {
                    // This runs in finally, so it runs even when Select threw. If the link did not
                    // end up selected, it is finished straight away.
                    if (!this.MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement))
                    {
                        this.FinishActiveHyperlink(false);
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return false;
            }
        }

        /// <summary>
        /// Follows the hyperlink path but always uses GetOpenPointToInsert, applies no repeat
        /// offset and leaves the current tool as it is. It returns false when the inbox is inactive
        /// or when an exception is logged.
        /// </summary>
        public bool insertTimestamp(string strStamp)
        {
            try
            {
                if (!this.Active)
                {
                    return false;
                }

                Point curLoc = GetOpenPointToInsert();

                curLoc = new Point((double)InkSpaceConversion.DIPToInkSpace(curLoc.X), (double)InkSpaceConversion.DIPToInkSpace(curLoc.Y));

                _bOpenControls = true;

                this.localTool.activeTimeStamp = true;

                this.localTool.theTimeStamp = new TimeStamp(Guid.NewGuid(), (int)this.m_UserType, new DPoint((int)curLoc.X, (int)curLoc.Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, strStamp, (float)this.dpi.X);
                localTool.theActiveElement = this.DrawTimeStamp(ref this.localTool.theTimeStamp);

                try
                {
                    this.MyCanvas.Select(new UIElement[] { localTool.theActiveElement });
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                finally
                {
                    // If the timestamp is not selected after the attempt, including when Select
                    // threw, it is finished at once.
                    if (!this.MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement))
                    {
                        this.FinishActiveTimeStamp(false);
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return false;
            }
        }

        /// <summary>
        /// Returns the new image, or null when the inbox is inactive or anything throws. A NaN or
        /// negative coordinate in loc means that axis is centred.
        /// </summary>
        public NordeDorImage insertImageBox(string fileName, Point loc)
        {
            try
            {
                if (!this.Active)
                {
                    return null;
                }

                // This is read before the tool is switched to SelectionTool below. In palette mode
                // the image is neither selected nor finished here.
                bool paletteMode = this.localTool.currentTool == toolType.PaletteTool;

                this.localTool.activeGraphic = false;

                NordeDorImage theImage = new NordeDorImage(Guid.NewGuid(), this.m_UserType, fileName);
                Size sz = new Size(theImage.Width, theImage.Height);
                double scale = 1;
                // sz and scale are passed by reference so the helper can change them. The image is
                // then sized to sz times scale, after it has been added to the list.
                findScaleFactorHelper(ref sz, ref scale, .925);

                this.localTool.currentTool = toolType.SelectionTool;

                _bOpenControls = true;
                this.localTool.activeGraphic = true;
                this.localTool.theActiveElement = theImage;
                this.addElementToList(theImage);

                theImage.Width = sz.Width * scale;
                theImage.Height = sz.Height * scale;

                // double.Equals treats NaN as equal to NaN, which == would not. Example: a
                // 200-wide image with X = NaN gets X = 512 - 100 = 412.
                if (loc.X.Equals(double.NaN) || loc.X < 0)
                {
                    loc.X = 512 - (theImage.Width / 2);
                }
                if (loc.Y.Equals(double.NaN) || loc.Y < 0)
                {
                    loc.Y = 384 - (theImage.Height / 2);
                }

                theImage.SetValue(InkCanvas.LeftProperty, loc.X);
                theImage.SetValue(InkCanvas.TopProperty, loc.Y);

                try
                {
                    if (!paletteMode)
                    {
                        this.MyCanvas.Select(new UIElement[] { theImage });
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                finally
                {
                    // Only outside palette mode does an unselected image get finished; in palette
                    // mode it is left active.
                    if (!this.MyCanvas.GetSelectedElements().Contains(theImage) && !paletteMode)
                    {
                        this.FinishActiveGraphic(false);
                    }
                }

                // The z-index is set after selection so the image always sits at the Image layer
                // of ZOrder.
                Panel.SetZIndex(theImage, (int)ZOrder.Image);

                return theImage;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return null;
            }
        }

        /// <summary>
        /// Removes every image on the canvas whose user type is Background, then stores the new
        /// background id on the current page. An empty strID clears it to Guid.Empty.
        /// </summary>
        public void insertBackground(string strID)
        {
            try
            {
                if (!this.Active)
                {
                    return;
                }

                // The matches are copied into a separate list before deleting, so the canvas
                // children are not changed while the query is still being enumerated.
                var bgImages = MyCanvas.Children.OfType<NordeDorImage>().Where(x => x.UserType == ObjectUserType.Background);
                List<UIElement> objToRemove = new List<UIElement>();
                foreach (NordeDorImage bgImage in bgImages)
                {
                    objToRemove.Add(bgImage);
                }
                if (objToRemove.Count > 0)
                {
                    bool modified;
                    // The empty StrokeCollection means only elements are deleted. The animation
                    // list is refreshed only when DeleteObjects reports a change.
                    this.DeleteObjects(out modified, objToRemove, new StrokeCollection());
                    if (modified)
                    {
                        this.UpdateAnimationList();
                    }
                }

                // A non-empty string that is not a valid GUID makes the Guid constructor throw.
                // Control then reaches the catch after the old background images have already been
                // removed.
                if (strID != "")
                {
                    this.dScroll.CurrentPage.Background = new Guid(strID);
                }
                else
                {
                    this.dScroll.CurrentPage.Background = Guid.Empty;
                }

                // Both the book and the page are marked changed so the new background is treated
                // as unsaved.
                this.dScroll.Book.isModified = true;
                this.dScroll.CurrentPage.IsDirty = true;

                if (InboxBackgroundChangedEvent != null)
                {
                    InboxBackgroundChangedEvent.Invoke();
                }

                // A BackSet command is raised only during a session and only when a listener
                // exists.
                if (this.dScroll.InSession && NewCommandEvent != null)
                {
                    NewCommandEvent(new BackSet(this.dScroll.activePage, this.dScroll.CurrentPage.Background));
                }

                // The refresh is skipped in projector mode.
                if (this.MyBoxType != BoxType.ProjectorMode)
                {
                    this.dScroll.refresh();
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Has no outer try, so exceptions outside the selection block reach the caller. The start
        /// point is halved and not converted to ink space, so the default (512, 384) becomes (256,
        /// 192).
        /// </summary>
        public void insertEmbeddedPoll(DPoll poll, int textSize)
        {
            if (!this.Active)
            {
                return;
            }
            Point curLoc = GetOpenPointToInsert();
            curLoc.X = curLoc.X / 2;
            curLoc.Y = curLoc.Y / 2;

            _bOpenControls = true;

            this.localTool.currentTool = toolType.SelectionTool;
            this.localTool.activeEmbeddedPoll = true;

            // A Purple drawing colour is swapped for Black on the poll. Any other colour is used
            // as it is.
            bool useBlack = localTool.drawingColor == System.Drawing.Color.Purple;

            this.localTool.theEmbeddedPoll = new NordeDorEmbeddedPoll(poll, Guid.NewGuid(), (int)this.m_UserType,
                new DPoint((int)curLoc.X, (int)curLoc.Y),
                DEFAULT_WIDTH,
                DEFAULT_HEIGHT,
                useBlack ? System.Drawing.Color.Black : localTool.drawingColor,
                textSize, (float)dpi.X,
                false);
            localTool.theActiveElement = DrawEmbeddedPoll(ref this.localTool.theEmbeddedPoll);

            try
            {
                this.MyCanvas.Select(new UIElement[] { localTool.theActiveElement });
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
            finally
            {
                // If the poll is not selected, editing and font changes are turned off and
                // DoNotBypass is set from the current tool before the poll is finished.
                if (!this.MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement))
                {
                    ((EmbeddedPoll)localTool.theActiveElement).EditAllowed = false;
                    ((EmbeddedPoll)localTool.theActiveElement).FontChangeAllowed = false;
                    ((EmbeddedPoll)localTool.theActiveElement).DoNotBypass = localTool.currentTool == toolType.SelectionBox || localTool.currentTool == toolType.SelectionTool;
                    this.FinishActiveEmbeddedPoll(false);
                }
            }
        }

        #endregion insert methods

        /// <summary>
        /// False while ink is being collected, while a replay is active, while the open rich text
        /// box has focus, or when no strokes or elements are selected. It also returns false if the
        /// check throws, after logging.
        /// </summary>
        public bool CanMoveSelection
        {
            get
            {
                try
                {
                    if (_bCollectingInk || localTool.activeReplay || (isTextBoxOpen && this.activeRichTextBox != null && this.activeRichTextBox.IsFocused) || (MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements().Count == 0))
                    {
                        return false;
                    }

                    return true;
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                return false;
            }
        }

        #region ActiveInboxOrderHelpers

        private void EmbeddedPageHost_GotFocus(object sender, RoutedEventArgs e)
        {
            this.SetActiveInboxOwner();
        }

        /// <summary>
        /// Makes this inbox's box type the owner shared by all inboxes.
        /// </summary>
        private void SetActiveInboxOwner()
        {
            SetAIO(MyBoxType);
        }

        /// <summary>
        /// Sets the shared owner back to Document, which raises the change event only if the owner
        /// was something else.
        /// </summary>
        public static void ResetActiveInboxOwner()
        {
            SetAIO(BoxType.Document);
        }

        public static BoxType ActiveInboxOwner { get { return _bActiveInboxOwner; } }

        /// <summary>
        /// Only a PrivateNotes inbox can take ownership this way; for any other type it returns
        /// false and changes nothing.
        /// </summary>
        public bool SetPNAsAIO()
        {
            if (MyBoxType != BoxType.PrivateNotes) return false;
            SetActiveInboxOwner();
            return true;
        }

        /// <summary>
        /// Moves logical focus within the text box's focus scope to the canvas, which takes focus
        /// away from the text box. Nothing happens when there is no active text box.
        /// </summary>
        public void UnfocusActiveRichtTextBox()
        {
            if (this.activeRichTextBox != null)
                FocusManager.SetFocusedElement(FocusManager.GetFocusScope(this.activeRichTextBox),
                    this.MyCanvas);
        }

        //static befcause it works on static data
        internal static void SetAIO(BoxType newType)
        {
            // The old value is kept so ActiveInboxOwnerChangedEvent fires only on a real change.
            // Setting the same type twice raises it once.
            BoxType oldType = ActiveInboxOwner;
            _bActiveInboxOwner = newType;
            if (oldType != ActiveInboxOwner)
                if (ActiveInboxOwnerChangedEvent != null) ActiveInboxOwnerChangedEvent();
        }

        /// <summary>
        /// Static, so every inbox shares it. The setter raises BrowserFlagChangedEvent only when
        /// the value actually changes.
        /// </summary>
        public static BrowserFlag BrowserFlag
        {
            get
            {
                return bf_BrowserFlag;
            }
            set
            {
                if (bf_BrowserFlag != value)
                {
                    bf_BrowserFlag = value;

                    if (BrowserFlagChangedEvent != null)
                    {
                        BrowserFlagChangedEvent();
                    }
                }
            }
        }

        #endregion ActiveInboxOrderHelpers

        /// <summary>
        /// Allow and Display both let the new window open. Every other flag value cancels it.
        /// </summary>
        private void EmbeddedPage_NewWindow(object sender, CancelEventArgs e)
        {
            if (BrowserFlag != BrowserFlag.Allow)
            {
                if (BrowserFlag == BrowserFlag.Display)
                {
                    return;
                }
                e.Cancel = true;
            }
        }

        #region WebPill

        /// <summary>
        /// A captured panel removes the live page and draws its stored image. Otherwise the browser
        /// is shown live and placed from the panel's position.
        /// </summary>
        private void DrawWebPanel(ref NordeDor.ElviLio.Graphics.WebPanel o)
        {
            try
            {

                if (o.IsCapture)
                {
                    this.removeEmbeddedPage();
                    this.localTool.activeWebPanel = false;
                    this.localTool.theWebPanel = o;
                    this.DrawImage(o.CapturedImage);
                }
                else
                {
                    this.localTool.activeWebPanel = true;
                    this.localTool.theWebPanel = o;

                    // The host and the browser are created lazily and reused. Handlers are
                    // attached and the host is added to the canvas only when the browser is first
                    // created.
                    if (this.EmbeddedPageHost == null)
                    {
                        this.EmbeddedPageHost = new WindowsFormsHost();
                    }

                    if (this.EmbeddedPage == null)
                    {
                        this.EmbeddedPage = new System.Windows.Forms.WebBrowser();

                        this.EmbeddedPageHost.Child = this.EmbeddedPage;

                        this.MyCanvas.Children.Add(this.EmbeddedPageHost);
                        EmbeddedPage.DocumentCompleted += EmbeddedPage_DocumentCompleted;
                        EmbeddedPage.NewWindow += this.EmbeddedPage_NewWindow;
                        EmbeddedPageHost.GotFocus += this.EmbeddedPageHost_GotFocus;
                        EmbeddedPage.Focus();
                    }

                    // BrowPosToRect turns the stored position into the host's bounds, and the
                    // listener gets the location of that same rect.
                    Rect loc = this.BrowPosToRect((BrowserPos)o.Position);

                    EmbeddedPageHost.SetValue(InkCanvas.LeftProperty, loc.X);
                    EmbeddedPageHost.SetValue(InkCanvas.TopProperty, loc.Y);
                    EmbeddedPageHost.Width = loc.Width;
                    EmbeddedPageHost.Height = loc.Height;

                    if (WebPanelVisibleChangedEvent != null)
                    {
                        WebPanelVisibleChangedEvent(true, o.EmbeddedContentSpecified, loc.Location);
                    }

                    System.Uri url;
                    // Embedded content is written to a temporary HTML file named after the panel
                    // UID, with a suffix when a plugin is missing. If that file already exists it
                    // is reused as it is and not rewritten.
                    if (o.EmbeddedContentSpecified)
                    {
                        string error;
                        bool missingPlugin = DetectMissingPlugin(o.EmbeddedContent, out error);
                        string tempHTMLpath = System.Environment.GetEnvironmentVariable("TEMP") + @"\NordeDor\webpages\";
                        if (!Directory.Exists(tempHTMLpath))
                        {
                            Directory.CreateDirectory(tempHTMLpath);
                        }
                        string path = tempHTMLpath + o.UID + (missingPlugin ? "MISSING" : string.Empty) + ".html";
                        if (!File.Exists(path))
                        {
                            using (System.IO.StreamWriter file = System.IO.File.CreateText(path))
                            {
                                if (missingPlugin && !string.IsNullOrEmpty(error))
                                {
                                    // The error text is written above the content only when a
                                    // plugin is missing and the message is not empty.
                                    file.Write("<div><h5>" + error + "</h5></div>\r\n");
                                }
                                file.Write(o.EmbeddedContent);
                                file.Flush();
                            }
                        }
                        url = new Uri(path);
                    }
                    else
                    {
                        url = new Uri(o.URL, UriKind.RelativeOrAbsolute);
                        // A relative URL, such as a bare host name, gets an http scheme so
                        // Navigate receives an absolute URI.
                        if (!url.IsAbsoluteUri)
                        {
                            url = new Uri("http://" + url.OriginalString);
                        }
                    }

                    EmbeddedPage.AllowNavigation = true;
                    EmbeddedPage.Navigate(url);

                    // With DoNotAllow, navigation stays on for the first load. The Navigated
                    // handler then turns it off, so later link clicks do not move the page.
                    if (BrowserFlag == BrowserFlag.DoNotAllow)
                    {
                        EmbeddedPage.Navigated += new System.Windows.Forms.WebBrowserNavigatedEventHandler(EmbeddedPage_Navigated);
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Sets error on every call, but returns true only for content that matches either of the
        /// first two markers in lower case. It does so when the component cannot be found or
        /// created, when its version cannot be parsed, when the major version is under 8, or when
        /// any step throws.
        /// </summary>
        private bool DetectMissingPlugin(string content, out string error)
        {
            error = "NordeDor cannot display the embedded content.  The necessary plug-in is missing or outdated.";
            if (string.IsNullOrEmpty(content))
            {
                return false;
            }

            string lowerContent = content.ToLower();
            if (lowerContent.Contains("youtube.com") || lowerContent.Contains("type=\"application/x-shockwave-flash\""))
            {
                try
                {
                    // Looks the component up by ProgID first and falls back to a CLSID lookup when
                    // that returns null.
                    Type objtype = Type.GetTypeFromProgID("ShockwaveFlash.ShockwaveFlash");
                    if (objtype == null)
                    {
                        // Likely a 64-bit host on a 32-bit OS has an issue getting this with the ProgID
                        Log.WriteError("Could not load by ProgId, trying CLSID");
                        objtype = Type.GetTypeFromCLSID(new Guid("D27CDB6E-AE6D-11CF-96B8-444553540000"));
                    }
                    if (objtype != null)
                    {
                        object flash = Activator.CreateInstance(objtype);

                        // The version reply is split on commas, and its first part loses a leading
                        // "WIN " prefix. Example: "WIN 7,0,..." gives "7", which is under 8, so
                        // the method returns true.
                        string versionString = (string)objtype.InvokeMember("GetVariable", BindingFlags.InvokeMethod, null, flash, new object[] { "$version", });
                        var versionInfo = versionString.Split(',');
                        string major = versionInfo[0];
                        if (major.StartsWith("WIN "))
                        {
                            major = major.Substring(4, major.Length - 4);
                        }
                        int majorVersion;
                        if (int.TryParse(major, out majorVersion))
                        {
                            if (majorVersion < 8)
                            {
                                return true;
                            }
                        }
                        else
                        {
                            Log.WriteError(string.Format("Could not read flash version: {0} first octet: {1}", versionString, major));
                            return true;
                        }
                    }
                    else
                    {
                        return true;
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                    return true;
                }
            }
            else if (lowerContent.Contains("type=\"application/x-silverlight"))
            {
                // The second marker returns false, the same as content that matches no marker.
                return false;
            }
            return false;
        }

        /// <summary>
        /// The error handler is attached to the window of each completed document.
        /// </summary>
        private void EmbeddedPage_DocumentCompleted(object sender, System.Windows.Forms.WebBrowserDocumentCompletedEventArgs e)
        {
            EmbeddedPage.Document.Window.Error += new System.Windows.Forms.HtmlElementErrorEventHandler(Window_Error);
        }

        private void Window_Error(object sender, System.Windows.Forms.HtmlElementErrorEventArgs e)
        {
            // Ignore the error and suppress the error dialog box. 
            e.Handled = true;
        }

        /// <summary>
        /// The handler removes itself on the first navigation and then turns off navigation, so it
        /// acts only once for each subscription.
        /// </summary>
        private void EmbeddedPage_Navigated(object sender, System.Windows.Forms.WebBrowserNavigatedEventArgs e)
        {
            EmbeddedPage.Navigated -= new System.Windows.Forms.WebBrowserNavigatedEventHandler(EmbeddedPage_Navigated);
            EmbeddedPage.AllowNavigation = false;
        }

        #endregion WebPill

        #region draw methods

        /// <summary>
        /// Passes suppressDraw as true for each item. Only AdvanceAnimation objects use that flag.
        /// </summary>
        public void DrawObject(List<NordeDor.ElviLio.Graphics.GraphicsObject> oList)
        {
            for (int i = 0; i < oList.Count; i++)
            {
                this.DrawObject(oList[i], true);
            }
        }

        /// <summary>
        /// The single-object override draws with suppressDraw set to false.
        /// </summary>
        public override void DrawObject(NordeDor.ElviLio.Graphics.GraphicsObject o)
        {
            this.DrawObject(o, false);
        }

        /// <summary>
        /// Each known type is cast and given to its own Draw routine. Modified also raises
        /// ModifiedEvent after the base draw, and every other type goes only to the base class.
        /// </summary>
        public void DrawObject(NordeDor.ElviLio.Graphics.GraphicsObject o, bool suppressDraw)
        {
            switch (o.MyType)
            {
                case NordeDorType.Circle:
                    {
                        Circle circ = (Circle)o;
                        this.DrawCircle(ref circ);
                        break;
                    }

                case NordeDorType.Line:
                    {
                        Line line = (Line)o;
                        this.DrawLine(ref line);
                        break;
                    }

                case NordeDorType.Rectangle:
                    {
                        Rectangle rect = (Rectangle)o;
                        this.DrawRectangle(ref rect);
                        break;
                    }

                case NordeDorType.Arrow:
                    {
                        Arrow arrow = (Arrow)o;
                        this.DrawArrow(ref arrow);
                        break;
                    }

                case NordeDorType.WebPanel:
                    {
                        WebPanel webpanel = (WebPanel)o;
                        this.DrawWebPanel(ref webpanel);
                        break;
                    }

                case NordeDorType.RichText:
                    {
                        RichText rtb = (RichText)o;
                        this.DrawTextBox(ref rtb);
                        break;
                    }

                case NordeDorType.Link:
                    {
                        Link link = (Link)o;
                        this.DrawHyperText(ref link);
                        break;
                    }

                case NordeDorType.Modified:
                    {
                        base.DrawObject(o);

                        if (this.ModifiedEvent != null)
                        {
                            ModifiedEvent();
                        }
                        break;
                    }

                case NordeDorType.NordeDorEmbeddedPoll:
                    {
                        NordeDorEmbeddedPoll edp = (NordeDorEmbeddedPoll)o;
                        this.DrawEmbeddedPoll(ref edp);
                        break;
                    }

                // While animations are being previewed, AdvanceAnimation objects are skipped.
                case NordeDorType.AdvanceAnimation:
                    if (PreviewAnimations)
                    {
                        break;
                    }

                    this.DrawAdvanceAnimation(o as AdvanceAnimation, suppressDraw);

                    break;

                default:
                    base.DrawObject(o);
                    break;
            }
        }

        protected override bool DrawDelObj(ref NordeDor.ElviLio.Graphics.DelObj o)
        {
            return base.DrawDelObj(ref o);
        }

        #endregion draw methods

        /// <summary>
        /// Appends the animation to the end of the current page's list.
        /// </summary>
        public void AddAnimation(NordeDor.ElviLio.Graphics.Animation ani)
        {
            this.AddAnimationAt(ani, dScroll.CurrentPage.AnimationList.Count);
        }

        /// <summary>
        /// An index that is negative or past the end is clamped to an append. The animation is
        /// added only when a control with a matching UniqueID exists; otherwise nothing changes and
        /// no event fires.
        /// </summary>
        private void AddAnimationAt(NordeDor.ElviLio.Graphics.Animation ani, int index)
        {
            if (index < 0 || index > dScroll.CurrentPage.AnimationList.Count)
            {
                index = dScroll.CurrentPage.AnimationList.Count;
            }
            var o = this.GetControl(ani.ObjectID);
            IAnimatable iabl = o as IAnimatable;
            if (o != null && o.UniqueID == ani.ObjectID)
            {
                iabl.AnimationList.Add(ani);

                // The animation goes into both the element's own list and the page list at the
                // given position. The element's index then points at its newest animation.
                dScroll.CurrentPage.AnimationList.Insert(index, ani);

                iabl.AnimationIndex = iabl.AnimationList.Count - 1;

                // The box's index moves to the last page animation only when not previewing and
                // not in a session.
                if (!b_PreviewAnimations && !dScroll.InSession)
                {
                    this.AnimationIndex = dScroll.CurrentPage.AnimationList.Count - 1;
                }

                if (this.PreviewAnimationEnabledChangedEvent != null)
                {
                    PreviewAnimationEnabledChangedEvent(true);
                }
            }
        }

        /// <summary>
        /// Commits pending work, then records an undo snapshot. The snapshot is a copy made by
        /// ToList, so clearing the page list does not empty it.
        /// </summary>
        public void ClearAllAnimations()
        {
            this.Commit();
            dScroll.addObject(new UndoAnimation() { AnimationList = dScroll.CurrentPage.AnimationList.ToList<Animation>() }, dScroll.activePage);

            // Each animatable child is stripped before the page list is cleared. UnAnimateElement
            // removes entries from both lists itself.
            foreach (var animatable in this.MyCanvas.Children.OfType<IAnimatable>())
            {
                this.UnAnimateElement(animatable);
            }

            dScroll.CurrentPage.AnimationList.Clear();

            if (this.PreviewAnimationEnabledChangedEvent != null)
            {
                PreviewAnimationEnabledChangedEvent(false);
            }
            this.UpdateAnimationList();
            dScroll.redrawbox(dScroll.activePage);
        }

        /// <summary>
        /// Saves an undo snapshot, then removes animations only from the selected elements. The
        /// preview-off event fires only when the page has no animations left.
        /// </summary>
        public void UnAnimateAndUpdateGui()
        {
            dScroll.addObject(new UndoAnimation() { AnimationList = dScroll.CurrentPage.AnimationList.ToList<Animation>() }, dScroll.activePage);
            UnAnimateSelectedElements();
            if (dScroll.CurrentPage.AnimationList.Count == 0 && this.PreviewAnimationEnabledChangedEvent != null)
            {
                PreviewAnimationEnabledChangedEvent(false);
            }
            this.UpdateAnimationList();
        }

        private void UnAnimateSelectedElements()
        {

            foreach (var animatable in this.MyCanvas.GetSelectedElements().OfType<IAnimatable>())
            {
                this.UnAnimateElement(animatable);
            }
        }

        /// <summary>
        /// Does nothing when HasAnimation is false. Otherwise it removes each animation from the
        /// element and from the page, together with every AdvanceAnimation step that refers to it.
        /// </summary>
        public void UnAnimateElement(IAnimatable ia)
        {
            NordeDor.ElviLio.Graphics.RichText richText;

            if (ia.HasAnimation)
            {
                // Walking backwards keeps the remaining indexes valid while items are removed from
                // the list being walked.
                for (int i = ia.AnimationList.Count - 1; i >= 0; i--)
                {
                    NordeDor.ElviLio.Graphics.Animation ani = ia.AnimationList[i];
                    ia.AnimationList.Remove(ani);
                    dScroll.CurrentPage.AnimationList.Remove(ani);

                    var adList = dScroll.CurrentPage.iList
                        .Where(obj => obj is AdvanceAnimation && ((AdvanceAnimation)obj).AnimationGuid == ani.UID)
                        .Select(obj => obj as AdvanceAnimation);

                    // ToList takes the matches first, so iList is not changed while the query is
                    // still running over it.
                    foreach (var obj in adList.ToList())
                    {
                        dScroll.CurrentPage.iList.Remove(obj);
                    }

                    ani = null;
                }

                // The index is reset and the list cleared after the loop, leaving the element in a
                // clean, unanimated state.
                ia.AnimationIndex = 0;
                ia.AnimationList.Clear();

                // Rich text entries in the page list with the same UniqueID get HasAnimation
                // cleared, so the stored page data agrees with the element.
                for (int i = 0; i < dScroll.CurrentPage.iList.Count; i++)
                {
                    NordeDor.ElviLio.Graphics.GraphicsObject o = dScroll.CurrentPage.iList[i];
                    richText = o as NordeDor.ElviLio.Graphics.RichText;
                    if (richText != null)
                    {
                        if (richText.UniqueID.Equals(ia.UniqueID))
                        {
                            richText.HasAnimation = false;
                        }
                    }
                }
            }
        }
    }
}

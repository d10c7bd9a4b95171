/*
 * Renders one Page into a PNG file in the temp folder, as it would appear in a receiver, and
 * reports the saved path. createImageFromPage calls DrawPage, which clears the box and replays the
 * page's objects, edits, deletions and animations onto MyCanvas. Rich text boxes are not placed on
 * the canvas. Instead, their rectangles and XAML are kept in TextRects and TextXamls, which the
 * edit, delete and animation overrides update. createImageFromPage then renders the text into a
 * separate layer, composites it with the canvas, and draws a web panel placeholder, link labels,
 * the page number and owner details on top. It saves the bitmap, clears the box, and raises
 * PageComplete. currPage is set only while DrawPage runs, and the animation and edit overrides
 * read it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Ink;
using System.Windows.Controls;
using System.Windows.Shapes;
using System.Windows.Input;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Globalization;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// This inbox is used to print slides to the printer
    /// in the teacher workspace. It is expected to be the exact same
    /// size as the StaticBox, as slides will be printed out just as
    /// they are seen in the receivers.
    /// </summary>
    public class PrintBox : BaseBox
    {
        #region events
        /// <summary>
        /// PageComplete is raised by createImageFromPage only after the PNG has been saved and only
        /// when the filmstrip id is not Guid.Empty. It passes the saved path, the filmstrip id, the
        /// page's UniqueID and the page number.
        /// </summary>
        public delegate void PageCompleteEventHandler(string imageLocation, Guid filmstripID, Guid pageID, int pageNumber);
        public event PageCompleteEventHandler PageComplete;
        #endregion
        #region Members
        /// <summary>
        /// Pages whose filmstrip id is in this list are skipped by createImageFromPage. It returns
        /// an empty string before drawing anything, so the box is not cleared, the page keeps its
        /// IsDirty state and no event is raised.
        /// </summary>
        public List<Guid> filmstripsToIgnore = new List<Guid>();
        public List<Guid> pagesToIgnore = new List<Guid>();

        public delegate void delDrawPage(ref Page p, int pnum, Guid filmStripID, int pageNumber);
        /// <summary>
        /// Each createImageFromPage call decrements this by one while it is positive, so it counts
        /// down to zero and stays there.
        /// </summary>
        public int pageCount;

        /// <summary>
        /// Holds the page only while DrawPage runs and is reset to null in its finally block.
        /// DrawTextBox, DrawEditObj, DrawAdvanceAnimation and the animation lookup overrides read
        /// it, so they rely on being reached from inside DrawPage.
        /// </summary>
        private Page currPage;

        /// <summary>
        /// Maps each text box id to the XAML that will be rendered for it; an empty string renders
        /// an empty box, which is how a text box still waiting for its animation is hidden.
        /// DrawTextBox adds to this and TextRects together, DrawDelObj removes from both, and
        /// createImageFromPage looks up this dictionary with every TextRects key, so the two must
        /// hold the same ids.
        /// </summary>
        private Dictionary<Guid, string> TextXamls = new Dictionary<Guid, string>();
        /// <summary>
        /// Maps each text box id to its position and size in canvas units. DrawEditObj moves and
        /// resizes these rectangles by transforming them.
        /// </summary>
        private Dictionary<Guid, Rect> TextRects = new Dictionary<Guid, Rect>();

        /// <summary>
        /// A single rich text box reused for two jobs: converting stored RTF into XAML, and
        /// rendering each text box in turn into the text layer.
        /// </summary>
        private NordeDorRichTextBox rtbRenderBox = new NordeDorRichTextBox();
        #endregion

        #region Constructors

        /// <summary>
        /// Lays the canvas out at DEFAULT_WIDTH by DEFAULT_HEIGHT without showing it. A WPF element
        /// that is not in a window has no layout until Measure, Arrange and UpdateLayout are
        /// called, and it cannot be rendered to a bitmap correctly before then.
        /// </summary>
        public PrintBox()
            : base(BaseBox.BoxType.PrintBox)
        {
            TextBoxCache.UnregisterThread();

            // A local copy is needed because `this` cannot be passed by ref in C#.
            PrintBox box = this;
            dScroll = new clsScroll(ref box);

            this.MyCanvas.Measure(new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT));
            this.MyCanvas.Arrange(new Rect(new Point(), new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT)));
            this.MyCanvas.UpdateLayout();

        }

        /// <summary>
        /// inZoom is a percentage that scales the canvas size, so 75 lays out a 1000-wide canvas at
        /// 750. The fractional part of each scaled dimension is dropped by the int cast.
        /// </summary>
        public PrintBox(bool bShowUserNames, int inZoom)
            : base(BaseBox.BoxType.PrintBox, bShowUserNames)
        {
            TextBoxCache.UnregisterThread();

            PrintBox box = this;
            Zoom = inZoom;
            dScroll = new clsScroll(ref box);

            this.MyCanvas.Measure(new Size((int)(DEFAULT_WIDTH * (inZoom / 100.0)), (int)(DEFAULT_HEIGHT * (inZoom / 100.0))));
            this.MyCanvas.Arrange(new Rect(new Point(), new Size((int)(DEFAULT_WIDTH * (inZoom / 100.0)), (int)(DEFAULT_HEIGHT * (inZoom / 100.0)))));
            this.MyCanvas.UpdateLayout();
        }

        #endregion

        #region BaseBox Overrides

        /// <summary>
        /// Clears everything the base box clears and also empties both text dictionaries. It resets
        /// the web panel flag so the next page gets a placeholder only if it has its own uncaptured
        /// web panel.
        /// </summary>
        public override void cls()
        {
            base.cls();

            TextRects.Clear();
            TextRects = new Dictionary<Guid, Rect>();

            TextXamls.Clear();
            TextXamls = new Dictionary<Guid, string>();

            localTool.activeWebPanel = false;
        }

        #endregion
        
        #region Methods

        /// <summary>
        /// The path is the TEMP folder plus NordeDor\img30 plus the page GUID and document GUID
        /// joined with no separator or extension. The same page in the same document always maps to
        /// the same file, so a new render overwrites the old one.
        /// </summary>
        public static string GetImageLocationString(Guid pageGuid, Guid docGuid)
        {
            // Neither this method nor SaveBitmapSource creates the img30 folder, so it must
            // already exist before a page is saved.
            return Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\img30" + "\\" + pageGuid.ToString() + docGuid.ToString();
        }

        /// <summary>
        /// Returns the path of the saved PNG, or an empty string when the filmstrip is ignored or
        /// drawing or saving throws. When drawAllAnimations is true, IgnoreAnimationIndex makes
        /// DrawTextBox and DrawEditObj show animated text in its final state instead of leaving it
        /// blank.
        /// </summary>
        public string createImageFromPage(ref Page p, int pNum, Guid filmStripID, Guid documentID, bool drawAllAnimations)
        {
            IgnoreAnimationIndex = drawAllAnimations;

            if (pageCount > 0)
            {
                pageCount--;
            }

            // No need to create an image if the filmstrip is not visible
            foreach (Guid g in filmstripsToIgnore)
            {
                if (g.Equals(filmStripID))
                {
                    return string.Empty;
                }
            }

            string loc;
            // The path depends only on the page and document ids, so re-rendering the same page
            // replaces its earlier file.
            loc = GetImageLocationString(p.UniqueID, documentID);

            
            try
            {
                //Draw the page onto the PrintBox's canvas
                PageNo = pNum;

                // DrawPage starts by calling cls, so nothing from a previous page survives. It
                // fills MyCanvas and the text dictionaries that the rest of this method reads.
                DrawPage(p, pNum, false);

                // Zoom is a percentage, so a Zoom of 125 gives a factor of 1.25. The output bitmap
                // and every overlay font size and position below are scaled by this factor.
                double dZoom = Zoom / 100.0;

                //Create bitmap that will be saved
                RenderTargetBitmap bmp = new RenderTargetBitmap((int)(DEFAULT_WIDTH * dZoom), (int)(DEFAULT_HEIGHT * dZoom), dpi.X, dpi.Y, PixelFormats.Default);

                #region Text Rectangle Stuff

                // Text boxes are rendered into their own transparent, full-page bitmap at 96 DPI
                // and unzoomed size. That bitmap is then added to MyCanvas as an Image, so it is
                // captured along with the canvas.
                RenderTargetBitmap TextBmp = null;
                System.Windows.Controls.Image TextImg = null;

                if (TextRects.Count > 0)
                {

                    int count = 0;
                    TextBmp = new RenderTargetBitmap(DEFAULT_WIDTH, DEFAULT_HEIGHT, 96d, 96d, PixelFormats.Default);

                    // The temporary canvas borrows this box's Paragraph, List and rich text box
                    // styles, so rendered text is formatted the same way it would be on the
                    // canvas.
                    Canvas TempCanvas = new Canvas();
                    TempCanvas.Width = DEFAULT_WIDTH;
                    TempCanvas.Height = DEFAULT_HEIGHT;
                    TempCanvas.Background = System.Windows.Media.Brushes.Transparent;
                    TempCanvas.Resources.Add(typeof(System.Windows.Documents.Paragraph), this.Resources[typeof(System.Windows.Documents.Paragraph)]);
                    TempCanvas.Resources.Add(typeof(System.Windows.Documents.List), this.Resources[typeof(System.Windows.Documents.List)]);
                    TempCanvas.Resources.Add(typeof(NordeDorRichTextBox), this.Resources[typeof(NordeDorRichTextBox)]);

                    try
                    {
                        try
                        {
                            var rects = TextRects.ToList();
                            // The same rtbRenderBox is moved, filled and rendered once per text
                            // box. RenderTargetBitmap.Render draws over what the bitmap already
                            // holds, so after the loop TextBmp contains every text box.
                            TempCanvas.Children.Add(rtbRenderBox);

                            foreach (var val in rects)
                            {
                                rtbRenderBox.SetValue(Canvas.LeftProperty, val.Value.Left);
                                rtbRenderBox.SetValue(Canvas.TopProperty, val.Value.Top);
                                rtbRenderBox.Width = val.Value.Width;
                                rtbRenderBox.Height = val.Value.Height;

                                // TextRects and TextXamls are kept with the same keys, so this
                                // lookup finds the XAML for each rectangle.
                                string text = TextXamls[val.Key];
                                // An empty XAML string comes from a text box hidden by its
                                // animation, or one with no content. The box is cleared instead of
                                // being given empty XAML.
                                if (string.IsNullOrEmpty(text))
                                {
                                    rtbRenderBox.ClearText();
                                    rtbRenderBox.UndoLimit = 0;
                                }
                                else
                                {
                                    rtbRenderBox.Xaml = text;
                                }
                                // The reused box changes size and content on each pass, so its
                                // layout and the canvas layout are invalidated and redone before
                                // each Render call.
                                rtbRenderBox.InvalidateMeasure();
                                rtbRenderBox.InvalidateArrange();

                                TempCanvas.InvalidateMeasure();
                                TempCanvas.InvalidateArrange();
                                TempCanvas.Measure(new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT));
                                TempCanvas.Arrange(new Rect(0, 0, DEFAULT_WIDTH, DEFAULT_HEIGHT));
                                TempCanvas.UpdateLayout();
                                TextBmp.Render(TempCanvas);
                                count++;
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception stops the remaining text boxes, but whatever was
                            // already rendered into TextBmp is still used below.
                            Log.WriteException(ex);
                        }

                    }
                    finally
                    {
                        // A WPF element can have only one parent, so the shared render box is
                        // detached here. That lets a later call add it to a new temporary canvas.
                        TempCanvas.Children.Remove(rtbRenderBox);
                    }
                    // Freezing makes the bitmap read-only before it becomes an Image source.
                    if (TextBmp.CanFreeze)
                    {
                        TextBmp.Freeze();
                    }
                    TextImg = new System.Windows.Controls.Image();
                    TextImg.Source = TextBmp;

                    MyCanvas.Children.Add(TextImg);

                    // The text box ZIndex places the text layer above the canvas's other children when
                    // MyCanvas is rendered.
                    Canvas.SetZIndex(TextImg, (int)ZOrder.TextBox);

                    TempCanvas.Resources.Clear();
                    TempCanvas = null;
                }

                #endregion

                //Draw the page

                MyCanvas.Measure(new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT));
                // Layout is redone so the newly added text image is positioned before the canvas
                // is captured.
                MyCanvas.Arrange(new Rect(new Point(), new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT)));
                MyCanvas.UpdateLayout();

                // Captures the canvas, including the text layer, into the zoomed output bitmap.
                bmp.Render(MyCanvas);

                if (TextBmp != null)
                {
                    // The text image is taken off the canvas right after capture, so it does not
                    // remain among the children that cls and the next page will see.
                    MyCanvas.Children.Remove(TextImg);

                    TextImg.Source = null;
                    TextImg = null;

                    TextBmp = null;
                }

                /*
                 *  This code draws a placeholder where a webpanel is supposed to go.
                 */

                if (localTool.activeWebPanel)
                {
                    // The placeholder for an uncaptured web panel is drawn straight into the
                    // bitmap after the canvas. It consists of a white, black-outlined rectangle at
                    // the panel's position, a centred placeholder image, and a caption below the
                    // image showing the panel URL or a default label.
                    DrawingVisual drawingVisual = new DrawingVisual();
                    DrawingContext drawingContext = drawingVisual.RenderOpen();

                    //get the default image
                    BitmapImage temp = new BitmapImage();
                    temp.BeginInit();
                    // The placeholder image is loaded from a pack URI resource inside the
                    // WPFInboxes assembly.
                    temp.UriSource = new System.Uri("pack://application:,,,/WPFInboxes;component/resources/placeholder.png",UriKind.Absolute);
                    temp.EndInit();
                    BitmapSource img = temp;

                    string sample = "Embedded Web Content";
                    if (localTool.theWebPanel.URL != string.Empty)
                    {
                        sample = localTool.theWebPanel.URL;
                    }

                    // 36 is in points, and 4/3 converts points to 96-DPI units, so at Zoom 100 the
                    // caption is 48 units high.
                    FormattedText text = new FormattedText(sample, CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), 36.0 * dZoom * 4d / 3d, System.Windows.Media.Brushes.Black);
                    text.SetFontWeight(System.Windows.FontWeights.Bold);

                    Point wpBodyPos = new Point(0.0, 0.0);

                    // The panel's stored position is converted to a rectangle in unzoomed units,
                    // then scaled to match the output bitmap.
                    Rect wpBodyDims = BrowPosToRect((BrowserPos)localTool.theWebPanel.Position);
                    wpBodyDims.Scale(dZoom, dZoom);

                    // The caption's vertical centre sits below the rectangle's centre by half the
                    // drawn image height plus a 40-unit gap. For example, with Y 100, height 400,
                    // image height 250, zoom 1 and text height 50, Y = 100 + 200 + 100 + 40 − 25 =
                    // 415.
                    wpBodyPos.Y = wpBodyDims.Y + wpBodyDims.Height / 2 + (img.Height - 50) * dZoom / 2 + 10.0 * 4.0 * dZoom - text.Height / 2;

                    // A caption that fits is centred horizontally in the panel rectangle.
                    if (text.Width <= wpBodyDims.Width)
                    {
                        wpBodyPos.X = wpBodyDims.X + wpBodyDims.Width / 2 - text.Width / 2;
                    }
                    else // more than we can display, clip it
                    {
                        // A caption that is too wide is left-aligned and cut with a word ellipsis
                        // at the panel width. If less than one line of height remains below it,
                        // the caption is held to one line and cut at a character instead.
                        double defaulttextheight = text.Height;
                        wpBodyPos.X = wpBodyDims.X;
                        text.Trimming = TextTrimming.WordEllipsis;
                        text.MaxTextWidth = wpBodyDims.Width;
                        double heightdif = wpBodyDims.Bottom - wpBodyPos.Y;
                        if (heightdif < defaulttextheight)
                        {
                            text.MaxTextHeight = defaulttextheight;
                            text.Trimming = TextTrimming.CharacterEllipsis;
                        }
                        else
                        {
                            text.MaxTextHeight = wpBodyDims.Bottom - wpBodyPos.Y;
                        }
                    }

                    //draw a white rect on the page which would match a real web panel
                    drawingContext.DrawRectangle(System.Windows.Media.Brushes.White, new System.Windows.Media.Pen(System.Windows.Media.Brushes.Black, 2.0), wpBodyDims);

                    //do the actual drawing
                    drawingContext.DrawImage(img, new Rect((int)wpBodyDims.X + (int)wpBodyDims.Width / 2 - (int)(img.Width / 2 * dZoom), (int)wpBodyDims.Y + (int)wpBodyDims.Height / 2 - (int)(img.Height / 2 * dZoom), (int)(img.Width - 50.0) * dZoom, (int)((img.Height - 50.0) * dZoom)));

                    // The caption is drawn after the rectangle and the image, so it lies on top of
                    // both.
                    drawingContext.DrawText(text, wpBodyPos);
                    drawingContext.Close();
                    // Renders the placeholder on top of the canvas already captured in bmp.
                    bmp.Render(drawingVisual);

                }

                /*
                    * End of code to put in a default image representing a web panel.
                    */


                //Render the link labels and page details over the page

                DrawingVisual ds_visual = new DrawingVisual();
                // This one visual collects the link labels, page number, owner name and submit
                // date. It is rendered into the bitmap once, after the context is closed.
                DrawingContext ds_dc = ds_visual.RenderOpen();

                // Each child whose type is exactly LinkLabel, excluding subclasses, is drawn again
                // as bold, underlined text at its Left and Top scaled by the zoom.
                foreach (UIElement e in MyCanvas.Children)
                {
                    if (e.GetType() == typeof(LinkLabel))
                    {
                        #region LinkLabel Drawing

                        LinkLabel ll = (LinkLabel)e;

                        Brush textColor = new SolidColorBrush(ll.TextColor);
                        Brush bgColor = new SolidColorBrush(System.Windows.Media.Colors.White);
                        bgColor.Opacity = 0.75;

                        FormattedText text = new FormattedText(ll.MyRun.Text, CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), ll.FontSize * dZoom, textColor);
                        text.SetFontStyle(System.Windows.FontStyles.Normal);
                        text.SetFontWeight(System.Windows.FontWeights.Bold);
                        TextDecorationCollection tdc = new TextDecorationCollection();
                        TextDecoration td = new TextDecoration(TextDecorationLocation.Underline, new System.Windows.Media.Pen(textColor, 1.0), 0.0, TextDecorationUnit.Pixel, TextDecorationUnit.Pixel);
                        tdc.Add(td);
                        text.SetTextDecorations(tdc);

                        // The factor stays 1 unless the label was made above 96 DPI, or the label
                        // was made at 96 while this machine's InkSpaceConversion.DPI is above 96.
                        // Both cases scale by 96/DPI, so at DPI 120, zoom 100 and Left 200, the
                        // text is drawn at x 160.
                        double dpiFactor = 1.0;
                        if (ll.ParentDPI > 96.0)
                        {
                            dpiFactor = 96.0 / InkSpaceConversion.DPI;
                        }
                        else if (InkSpaceConversion.DPI > 96.0 && ll.ParentDPI == 96.0)
                        {
                            dpiFactor = 96.0 / InkSpaceConversion.DPI;
                        }

                        ds_dc.DrawText(text, new Point((double)e.GetValue(InkCanvas.LeftProperty) * dZoom * dpiFactor, (double)e.GetValue(InkCanvas.TopProperty) * dZoom * dpiFactor));
                        text = null;
                        td = null;

                        #endregion
                    }
                }

                #region Page Number

                //Only insert the page number if the current thread is not
                //the Canvas Image Thread
                if (System.Threading.Thread.CurrentThread.Name != "NordeDor Image Caching Thread")
                {
                    Brush brush = System.Windows.Media.Brushes.Gray;

                    // 21.33 is 16 points in 96-DPI units.
                    FormattedText PageNumber = new FormattedText(PageNo.ToString(), CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), 21.33 * dZoom, brush);
                    PageNumber.SetFontStyle(System.Windows.FontStyles.Normal);

                    // The page number is drawn just right of the horizontal centre and 30 units
                    // above the bottom. The height term is truncated before it is zoomed, so with
                    // ActualWidth 1000, ActualHeight 750 and zoom 1.5, it is drawn at (753, 1080).
                    ds_dc.DrawText(PageNumber, new Point((int)((MyCanvas.ActualWidth / 2.0 + 2.0) * dZoom), (int)(MyCanvas.ActualHeight - 30.0) * dZoom));

                    PageNumber = null;
                }

                #endregion

                // Owner details go in the bottom-left corner and the submit date in the
                // bottom-right. Both are drawn only when user names are shown.
                if (b_ShowUsernames)
                {
                    string username = string.Empty;

                    // b_UseName selects OwnerName and OwnerNameList; otherwise Owner and OwnerList
                    // are used. For a group-owned page, ": " and the reordered member list are
                    // appended, so the label starts with ": " when the owner is empty.
                    if (b_UseName)
                    {
                        if (!string.IsNullOrEmpty(p.OwnerName))
                        {
                            username = p.OwnerName;
                        }
                        if (p.GroupOwned)
                        {
                            username += ": " + WPFInbox.ReorderNameList(p.OwnerNameList, b_UseName);
                        }

                        if (!string.IsNullOrEmpty(username))
                        {

                            FormattedText OwnerName = new FormattedText(username, CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), 21.33 * dZoom, System.Windows.Media.Brushes.Gray);
                            OwnerName.SetFontStyle(System.Windows.FontStyles.Normal);
                            // Limiting the width to half the canvas minus 20 makes a long name
                            // wrap onto more lines instead of running into the page number.
                            // Subtracting the text's Height keeps the last line just above the
                            // bottom edge.
                            OwnerName.MaxTextWidth = MyCanvas.ActualWidth / 2.0 - 20.0;

                            ds_dc.DrawText(OwnerName, new Point(8.0, (int)(MyCanvas.ActualHeight - OwnerName.Height - 5.0) * dZoom));

                            OwnerName = null;
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(p.Owner))
                        {
                            username = p.Owner;
                        }
                        if (p.GroupOwned)
                        {
                            username += ": " + WPFInbox.ReorderNameList(p.OwnerList, b_UseName);
                        }

                        if (!string.IsNullOrEmpty(username))
                        {

                            FormattedText OwnerName = new FormattedText(username, CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), 21.33 * dZoom, System.Windows.Media.Brushes.Gray);
                            OwnerName.SetFontStyle(System.Windows.FontStyles.Normal);
                            OwnerName.MaxTextWidth = MyCanvas.ActualWidth / 2.0 - 20.0;
                            ds_dc.DrawText(OwnerName, new Point(8.0, (int)(MyCanvas.ActualHeight - OwnerName.Height - 5.0) * dZoom));
                            OwnerName = null;
                        }
                    }

                    // The submit date is right-aligned, ending 8 zoomed units from the right edge,
                    // on the same baseline area as the page number.
                    if (!string.IsNullOrEmpty(p.SubmitDate))
                    {
                        FormattedText SubmitDate = new FormattedText(p.SubmitDate, CultureInfo.GetCultureInfo("en-us"), FlowDirection.LeftToRight, new Typeface("Times New Roman"), 21.33 * dZoom, System.Windows.Media.Brushes.Gray);
                        SubmitDate.SetFontStyle(System.Windows.FontStyles.Normal);

                        ds_dc.DrawText(SubmitDate, new Point(MyCanvas.ActualWidth * dZoom - SubmitDate.Width - 8.0 * dZoom, (int)(MyCanvas.ActualHeight - 30.0) * dZoom));
                        SubmitDate = null;
                    }
                }

                // Drawing context content is not committed to the visual until it is closed, so
                // Close must come before Render.
                ds_dc.Close();

                bmp.Render(ds_visual);

                //Save the bitmap to the specified location
                SaveBitmapSource(bmp, loc);
            }
            catch (Exception ex)
            {
                // Any failure while drawing or saving is logged and reported as an empty path. The
                // finally block still clears the box, but IsDirty is left unchanged and
                // PageComplete is not raised.
                Log.WriteException(ex);
                return string.Empty;
            }
            finally
            {
                // Clearing here resets the canvas, text dictionaries and web panel flag on both
                // the success path and the error path.
                this.cls();
            }

            // The page is marked clean only after its image has been saved.
            p.IsDirty = false;

            if (!filmStripID.Equals(Guid.Empty))
            {
                if (PageComplete != null)
                {
                    if (this.PageComplete != null)
                    {
                        this.PageComplete(loc, filmStripID, p.UniqueID, pNum);
                    }
                }
            }
            return loc;
        }

        /// <summary>
        /// PNG-encodes the bitmap into loc, replacing any existing file. If the first attempt
        /// throws an IOException, up to three more attempts follow, each 250 ms apart, and the
        /// exception from the last attempt is thrown. Exceptions of other types are not caught
        /// here.
        /// </summary>
        public static void SaveBitmapSource(BitmapSource bmp, string loc)
        {
            BitmapEncoder encoder = new PngBitmapEncoder();
                
            encoder.Frames.Add(BitmapFrame.Create(bmp));
            
            try
            {
                using (System.IO.FileStream f = System.IO.File.Create(loc))
                {
                    encoder.Save(f);
                    f.Close();
                }
            }
            catch (System.IO.IOException)
            {
                //the file is sometimes still in use, so retry a few times
                for (int i = 0; i < 3; i++)
                {
                    try
                    {
                        System.Threading.Thread.Sleep(250);
                        using (System.IO.FileStream f = System.IO.File.Create(loc))
                        {
                            encoder.Save(f);
                            f.Close();
                        }
                        break;
                    }
                    catch (System.IO.IOException ioException)
                    {
                        // On the third retry there are no attempts left, so the error is passed
                        // on.
                        if (i >= 2)
                        {
                            throw ioException;
                        }
                    }
                }
            }
        }

        #region Drawing methods

        #region Edit Overrides

        /// <summary>
        /// Handles only edits aimed at the two full-screen text mode boxes, which it identifies by
        /// the first EditDet's object id. When the edit has no XAML, its RTF is loaded and the
        /// resulting XAML is stored back on the EditDet. An edit with an empty EditList throws
        /// inside the try and is logged.
        /// </summary>
        protected override void DrawRemovableEdit(EditObj o)
        {
            try
            {
                EditDet ed = (EditDet)o.EditList[0];

                if (ed.ObjectID_String.Equals(g_TextModeModID.ToString()))
                {
                    if (this.fullScreenTextBoxMod != null)
                    {
                        if (string.IsNullOrEmpty(ed.Xaml))
                        {
                            this.fullScreenTextBoxMod.RTF = ed.Rtf;
                            ed.Xaml = this.fullScreenTextBoxMod.Xaml;
                        }
                        else
                        {
                            fullScreenTextBoxMod.Xaml = ed.Xaml;
                        }
                    }
                }
                else if (ed.ObjectID_String.Equals(g_TextModePartID.ToString()))
                {
                    if (this.fullScreenTextBoxPart != null)
                    {
                        if (string.IsNullOrEmpty(ed.Xaml))
                        {
                            this.fullScreenTextBoxPart.RTF = ed.Rtf;
                            ed.Xaml = this.fullScreenTextBoxPart.Xaml;
                        }
                        else
                        {
                            fullScreenTextBoxPart.Xaml = ed.Xaml;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
        #endregion

        #region Page Drawing Methods

        /*
         * This method simply draws the given Page p onto the PrintBox's
         * UIElements
         * 
         * Called by:
         * createImageFromPage
         */
        public void DrawPage(Page page, int pNum, bool isSessionScroll)
        {
            // Draws the page onto this box's canvas and the text dictionaries. An object or text
            // mode content that throws is logged and left out, and the rest of the page is still
            // drawn. Any other exception is logged and the page stays partly drawn.
            try
            {
                // currPage must be set before any object is drawn, because the text box, edit and
                // animation overrides read it during drawing.
                currPage = page;

                backgroundID = page.Background;
                this.cls();

                // Items are drawn in list order. DrawEditObj and DrawDelObj look up already-drawn
                // strokes, controls and text boxes by id, so an edit only affects objects that
                // appear earlier in the list.
                List<GraphicsObject> objects = page.GetItems();
                for (int i = 0; i < objects.Count; i++)
                {
                    GraphicsObject current = objects[i];
                    // Only objects whose user type is enabled by DispMod, DispPart or DispBack are
                    // drawn; other user types are skipped.
                    if ((current.theUserType == (int)ObjectUserType.Moderator && DispMod)
                       || (current.theUserType == (int)ObjectUserType.Participant && DispPart)
                       || (current.theUserType == (int)ObjectUserType.Background && DispBack))
                    {
                        try
                        {
                            // Each object has its own try, so one failing object is logged and
                            // left out while the rest of the page is still drawn.
                            DrawObject(current);
                        }
                        catch (Exception ex)
                        {
                            Log.WriteException(ex);
                        }
                    }
                }

                PageNo = pNum;
                drawPageNumber(PageNo);
                // Animations are applied after every object exists, so the controls and TextXamls
                // entries they update are already in place.
                UpdateAnimations(page);

                try
                {
                    SetTextModeContents(page.TextModeContentsMod, page.TextModeContentsModXaml, page.TextModeContentsPart, page.TextModeContentsPartXaml);
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }

                //draw the username
                if (b_UseName)
                {
                    drawUsername(page.OwnerName);
                }
                else
                {
                    drawUsername(page.Owner);
                }
                // Draws the page's submit date on the canvas.
                this.DrawTimeStampOnCanvas(page.SubmitDate);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            finally
            {
                currPage = null;
            }
        }

        /// <summary>
        /// Web panels get special handling that either draws a captured image or schedules a
        /// placeholder; every other type is drawn by the base box.
        /// </summary>
        public override void DrawObject(GraphicsObject o)
        {
            if (o.MyType != NordeDorType.WebPanel)
            {
                base.DrawObject(o);
                return;
            }
            WebPanel webPanel = o as WebPanel;
            DrawWebPanel(ref webPanel);
        }

        protected override EmbeddedPoll DrawEmbeddedPoll(ref NordeDorEmbeddedPoll o)
        {
            EmbeddedPoll poll = base.DrawEmbeddedPoll(ref o);
            // The poll's buttons are hidden so they do not appear in the printed image.
            poll.ShowButtons = false;
            return poll;
        }

        /// <summary>
        /// Records the text box's rectangle and XAML instead of creating a control. It returns null
        /// because nothing is placed on the canvas; createImageFromPage renders the text later from
        /// the dictionaries.
        /// </summary>
        protected override NordeDorRichTextBox DrawTextBox(ref RichText tb)
        {
            try
            {
                // The start point and size are stored in ink space units and are converted to
                // device-independent pixels first.
                Point PointScaleConversion = new Point(InkSpaceConversion.InkSpaceToDIP(tb.ptStart.X), InkSpaceConversion.InkSpaceToDIP(tb.ptStart.Y));
                Point WidthHeightScaleConversion = new Point(InkSpaceConversion.InkSpaceToDIP(tb.Width), InkSpaceConversion.InkSpaceToDIP(tb.Height));

                // The factors rescale from the page width the box was made on to 1024, and from
                // its DPI to this box's dpi. For example, pWidth 1280 with DPI 96 on a 96-DPI box
                // gives 0.8, so an X of 500 becomes 400.
                double widthFactor = 1024.0 / tb.pWidth * tb.DPI / dpi.X;
                double heightFactor = 768.0 / tb.pHeight * tb.DPI / dpi.X;

                Rect rect = new Rect(PointScaleConversion.X * widthFactor, PointScaleConversion.Y * heightFactor, WidthHeightScaleConversion.X * widthFactor, WidthHeightScaleConversion.Y * heightFactor);
                // Dictionary.Add throws on a duplicate id. The exception is caught and logged, and
                // the first entry stays unchanged.
                TextRects.Add(tb.UniqueID, rect);

                List<Animation> ani = GetAnimationsForObject(tb.UniqueID, currPage);
                tb.HasAnimation = (ani.Count > 0);
                // An animated text box is stored as empty, and therefore hidden, unless all
                // animations are being shown. UpdateAnimations later fills in the text reached by
                // the current animation step. Otherwise the RTF is converted once and cached on
                // tb.Xaml.
                if (tb.HasAnimation && !IgnoreAnimationIndex)
                {
                    TextXamls.Add(tb.UniqueID, string.Empty);
                }
                else
                {
                    if (string.IsNullOrEmpty(tb.Xaml))
                    {
                        rtbRenderBox.RTF = tb.RTF;
                        tb.Xaml = rtbRenderBox.Xaml;
                    }
                    TextXamls.Add(tb.UniqueID, tb.Xaml);
                }

                // Records the order in which text boxes were first seen; DrawDelObj removes the
                // entry again.
                if (!creationOrderDictionary.ContainsKey(tb.UniqueID))
                {
                    creationOrderDictionary.Add(tb.UniqueID, creationOrderIndex++);
                }

            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            return null;
        }

        /// <summary>
        /// Applies a move or resize edit. Each EditDet id is looked up first among text boxes, then
        /// among canvas strokes, then among controls. The combined old bounds are then mapped onto
        /// the edit's new start and end rectangle with a single matrix. Text box edits also replace
        /// the stored XAML according to the box's animation state.
        /// </summary>
        protected override void DrawEditObj(ref EditObj o)
        {
            try
            {
                StrokeCollection aNewStrokes = new StrokeCollection();
                List<UIElement> aNewUIElements = new List<UIElement>();
                List<Guid> textBoxids = new List<Guid>();

                Point Scale = GetScaleNoDPI(o);
                Point startPt = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptStart.X), InkSpaceConversion.InkSpaceToDIP(o.ptStart.Y));
                Point endPt = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptEnd.X), InkSpaceConversion.InkSpaceToDIP(o.ptEnd.Y));

                // Converts the points from this box's DPI to 96-DPI units. Both axes use dpi.X.
                startPt.X *= 96.0 / dpi.X;
                startPt.Y *= 96.0 / dpi.X;
                endPt.X *= 96.0 / dpi.X;
                endPt.Y *= 96.0 / dpi.X;

                Rect newTextBounds = Rect.Empty;

                foreach (EditDet det in o.EditList)
                {
                    //collect all existing strokes and elements with the specified ids
                    bool foundMatch = false;

                    // A malformed id string throws here, and the whole edit is abandoned and
                    // logged.
                    Guid id = new Guid(det.ObjectID_String);
                    if (this.TextXamls.ContainsKey(id))
                    {
                        bool hasAnimation = GetAnimationsForObject(id, currPage).Count > 0;
                        // There are three cases. If the text box's animations have all played, its
                        // new text is shown, and it is added to IgnoreAnimationList so
                        // UpdateAnimations will not replace that text. If animations are still
                        // pending, the box stays blank. If there are no animations, or all are
                        // being shown, the new text is used directly.
                        if (hasAnimation && !IgnoreAnimationIndex && AnimationsCompletedForObject(id))
                        {
                            IgnoreAnimationList.Add(id);
                            if (string.IsNullOrEmpty(det.Xaml))
                            {
                                rtbRenderBox.RTF = det.Rtf;
                                det.Xaml = rtbRenderBox.Xaml;
                            }
                            TextXamls[id] = det.Xaml;
                        }
                        else if (hasAnimation && !IgnoreAnimationIndex)
                        {
                            TextXamls[id] = string.Empty;
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(det.Xaml))
                            {
                                rtbRenderBox.RTF = det.Rtf;
                                det.Xaml = rtbRenderBox.Xaml;
                            }
                            TextXamls[id] = det.Xaml;
                        }

                        // A union with Rect.Empty yields the other rectangle, so newTextBounds
                        // grows from the first text box to cover all of them.
                        newTextBounds.Union(TextRects[id]);
                        textBoxids.Add(id);

                        foundMatch = true;
                    }

                    if (!foundMatch)
                    {
                        // Several strokes can share a text-type id, so the search continues for
                        // those. For any other stroke type it stops at the first match.
                        foreach (Stroke s in MyCanvas.Strokes)
                        {
                            if ((DoesPropertyExist(s, g_UniqueID)))
                            {
                                if (getUniqueIDFromStroke(s) == det.ObjectID_String)
                                {
                                    aNewStrokes.Add(s);
                                    foundMatch = true;

                                    if (DoesPropertyExist(s, g_OTypeID) && getObjectTypeFromStroke(s) != (int)NordeDorType.Text)
                                    {
                                        break;
                                    }
                                }
                            }
                        }

                        if (!foundMatch)
                        {
                            //There were no matches, so look at the UIElements
                            foreach (UIElement e in MyCanvas.Children)
                            {
                                // The first control with a matching id is collected. An
                                // EmbeddedPoll also receives any poll data, font size and colour
                                // carried by the edit.
                                if (e is INordeDorControl)
                                {
                                    INordeDorControl control = e as INordeDorControl;
                                    if (control.UniqueID.Equals(id))
                                    {
                                        aNewUIElements.Add(e);

                                        if (!(e is EmbeddedPoll))
                                        {
                                            break;
                                        }

                                        EmbeddedPoll poll = e as EmbeddedPoll;
                                        if (det.Poll != null)
                                        {
                                            poll.Poll = det.Poll;
                                        }
                                        if (det.PollFontSizeSpecified)
                                        {
                                            poll.TextFontSize = det.PollFontSize;
                                        }
                                        if (det.kColor != null)
                                        {
                                            poll.Color = ColorConversion.ConvertFromDrawingColor(det.TheColor);
                                        }

                                        break;
                                    }
                                }
                            }
                        }

                    }
                }

                // Old bounds cover every matched stroke and control, and are then widened by the
                // text box rectangles.
                Rect oldbRect = BoundingBoxCalculator.GetBoundingBox(aNewStrokes, aNewUIElements);

                //Union this with the TextRects stuff
                if (!newTextBounds.IsEmpty)
                {
                    oldbRect.Union(newTextBounds);
                }
                Rect newbRect = new Rect(new Point(startPt.X * Scale.X, startPt.Y * Scale.Y), new Point(endPt.X * Scale.X, endPt.Y * Scale.Y));

                //do the actual transforms to resize
                double tX = newbRect.X - oldbRect.X;
                double tY = newbRect.Y - oldbRect.Y;
                // For example, old bounds (100,100,200,100) and new bounds (150,120,400,200) give
                // sX 2, sY 2, tX 50, tY 20. The corner (300,200) scales to (500,300) and then
                // moves to (550,320), the new bottom-right.
                double sX = newbRect.Width / oldbRect.Width;
                double sY = newbRect.Height / oldbRect.Height;

                // Double.Equals treats NaN as equal to NaN. When both old dimensions are NaN, the
                // scale is set to 1, so only the translation is applied.
                if (oldbRect.Height.Equals(Double.NaN))
                {
                    if (oldbRect.Width.Equals(Double.NaN))
                    {
                        sX = 1.0;
                        sY = 1.0;
                    }
                }

                Matrix matr = Matrix.Identity;

                //transform the strokes
                matr.ScaleAt(sX, sY, oldbRect.X, oldbRect.Y);
                matr.Translate(tX, tY);

                TransformStrokes(aNewStrokes, matr);

                //transform the Elements
                TransformElements(aNewUIElements, matr);

                // Text box rectangles are moved with the same matrix, so the text layer stays in
                // line with the strokes and controls.
                foreach (Guid g in textBoxids)
                {
                    Rect r = TextRects[g];
                    r.Transform(matr);
                    TextRects[g] = r;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// The base box removes strokes and controls. Deleted text boxes are dropped from both
        /// dictionaries and from the creation order, and the method reports an update if either
        /// step removed something.
        /// </summary>
        protected override bool DrawDelObj(ref DelObj o)
        {
            bool isUpdated = false;
            isUpdated = base.DrawDelObj(ref o);

            foreach (EditDet ed in o.EditList)
            {
                Guid g = new Guid(ed.ObjectID_String);
                if (TextXamls.ContainsKey(g))
                {
                    TextXamls.Remove(g);
                    TextRects.Remove(g);
                    creationOrderDictionary.Remove(g);
                    isUpdated = true;
                }
            }

            return isUpdated;
        }

        #endregion

        #region Animation Methods

        /// <summary>
        /// Takes the page's animations up to AnimationIndex, or all of them when the index is
        /// ignored, and groups them by object. Count − 1 is the position of that object's last
        /// applied animation. For example, with [A1 on x, B1 on y, A2 on x] and index 1, objects x
        /// and y each get index 0.
        /// </summary>
        protected override void UpdateAnimations(Page currPage)
        {

            var matching = currPage.AnimationList
                .Where(a => IsIgnoringAnimationIndex ? true : currPage.AnimationList.IndexOf(a) <= AnimationIndex)
                .GroupBy(a => a.ObjectID)
                .Select(g => new { ID = g.Key, Count = g.Count(), Animations = g.ToList() });

            foreach (var um in matching)
            {
                // These are text boxes whose final text DrawEditObj has already set, so their
                // animation is not applied again.
                if (IgnoreAnimationList.Contains(um.ID))
                {
                    continue;
                }

                INordeDorControl control = GetControl(um.ID);
                if (control != null)
                {
                    if (control is IAnimatable)
                    {
                        IAnimatable ani = control as IAnimatable;
                        // Only an index inside the control's own animation list is drawn.
                        ani.AnimationIndex = um.Count - 1;

                        if (ani.AnimationList.Count > 0)
                        {
                            if (ani.AnimationIndex < ani.AnimationList.Count)
                            {
                                DrawAnimation(ani.AnimationList[ani.AnimationIndex] as Animation, ani);
                            }
                        }
                    }
                    else
                    {
                        Log.WriteError("control is not animatable");
                    }
                }
                else if (TextXamls.ContainsKey(um.ID))
                {
                    // Text boxes have no control on the canvas, so their animation is applied by
                    // replacing the stored XAML.
                    DrawTextAnimation(um.ID, (um.Count - 1), um.Animations);
                }
                else
                {
                    Log.WriteError("no control with that ID");
                }
            }
        }

        /// <summary>
        /// Replaces the text box's stored XAML with the text that its animation at the given index
        /// produces.
        /// </summary>
        private void DrawTextAnimation(Guid objID, int index, List<Animation> animations)
        {
            string xaml = GetTextFromAnimation(index, animations);

            TextXamls[objID] = xaml;
        }

        /// <summary>
        /// Steps the animation index forward by one. If an animation on the current page has the
        /// advance's target guid, the index jumps to that animation's position instead; for a match
        /// at position 4, the index becomes 4.
        /// </summary>
        protected override void DrawAdvanceAnimation(AdvanceAnimation aa)
        {
            AnimationIndex++;

            for (int i = 0; i < currPage.AnimationCount; i++)
            {
                Animation ani = currPage.AnimationList[i];
                if (ani.UID == aa.AnimationGuid)
                {
                    AnimationIndex = i;
                    break;
                }
            }
        }

        /// <summary>
        /// Binds the lookup to the page currently being drawn, so it gives page-specific answers
        /// only while DrawPage is running.
        /// </summary>
        protected override List<Animation> GetAnimationsForObject(Guid objId)
        {
            return GetAnimationsForObject(objId, currPage);
        }

        protected override bool AnimationsCompletedForObject(Guid ObjID)
        {
            return AnimationsCompletedForObject(ObjID, currPage);
        }
        #endregion

        #region WebPanel Methods

        /*
         * A captured web panel is drawn as its captured image;
         * otherwise the web panel is remembered so that a placeholder
         * is drawn when the page image is created.
         * 
         * Called by:
         * DrawObject - because o is a WebPanel
         */
        private void DrawWebPanel(ref WebPanel o)
        {
            try
            {
                // A captured panel is drawn as its image, and any pending placeholder is
                // cancelled. Otherwise the panel is stored so createImageFromPage draws a
                // placeholder at its position.
                if (o.IsCapture)
                {
                    this.removeEmbeddedPage();
                    localTool.activeWebPanel = false;

                    localTool.theWebPanel = new WebPanel();

                    DrawImage(o.CapturedImage);
                }
                else
                {
                    localTool.activeWebPanel = true;
                    localTool.theWebPanel = o;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// XAML is used when present. RTF is used only when the XAML is null or empty and the RTF
        /// is not an empty string. When neither applies, that text mode box is not assigned.
        /// </summary>
        public void SetTextModeContents(string ModRTF, string ModXaml, string partRTF, string partXaml)
        {
            if (string.IsNullOrEmpty(ModXaml))
            {
                if (ModRTF != string.Empty)
                {
                    this.fullScreenTextBoxMod.RTF = ModRTF;
                }
            }
            else
            {
                this.fullScreenTextBoxMod.Xaml = ModXaml;
            }

            if (string.IsNullOrEmpty(partXaml))
            {
                if (partRTF != string.Empty)
                {
                    this.fullScreenTextBoxPart.RTF = partRTF;
                }
            }
            else
            {
                this.fullScreenTextBoxPart.Xaml = partXaml;
            }
        }


        #endregion

        #endregion

        #endregion
    }
}

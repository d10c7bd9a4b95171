/*
 * Lets users place polls on PowerPoint slides and send the whole presentation to an external
 * NordeDor program. Each poll is first built as a transparent rectangle holding the question and
 * answers as text. That shape is exported to an EMF file under TMP, inserted back as a picture,
 * and then deleted. The picture carries tags with the serialized poll, its GUID, its size,
 * position, font size and colour. Editing, font-size and colour changes, and width-only resizes
 * all rebuild the picture from those tags and delete the old one. Selection events enable the poll
 * controls, track poll pictures in pollImages and start a 400 ms timer; conversion events drive a
 * progress form and, on "done", save the notebook and launch NordeDor.exe.
 */
using Microsoft.Office.Tools.Ribbon;
using Microsoft.Office.Interop.PowerPoint;
using Microsoft.Office.Core;
using NordeDor.Common;
using NordeDor.ElviLio.Controls.PowerPointAddin.Properties;
using NordeDor.PowerPointImport;
using System.Collections.Generic;
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using NordeDor.ElviLio;
using Office = Microsoft.Office.Core;

namespace NordeDor.ElviLio.Controls.PowerPointAddin
{
    using Graphics = System.Drawing.Graphics;

    public partial class NordeDorRibbon : RibbonBase
    {
        public static NordeDorRibbon Instance;

        /// <summary>
        /// TAG_L_ constants serve as tag names and TAG_R_ constants as tag values. A picture counts
        /// as a poll in every handler only when its NordeDorType tag equals NordeDorPoll. The
        /// colour tag name "NordeDorPollFontColor" has no constant and is written as a literal in
        /// several methods, so renaming it means changing each literal.
        /// </summary>
        const string TAG_L_DYKNOWTYPE = "NordeDorType";
        const string TAG_R_DYKNOWTYPE_POLL = "NordeDorPoll";
        const string TAG_R_DYKNOWTYPE_POLLCHILD = "NordeDorPollChild";
        const string TAG_L_DYKNOWGUID = "NordeDorGuid";
        /// <summary>
        /// Holds the XML from DPoll.xmlSerialize. Every edit, restyle and redraw reads the poll
        /// back from this tag rather than from any in-memory copy.
        /// </summary>
        const string TAG_L_DYKNOWDATA = "NordeDorData";
        /// <summary>
        /// Both the width and height tags record the picture size at insertion. The selection
        /// handler and the timer compare the live size against them, and snap the picture back
        /// unless only the width changed.
        /// </summary>
        const string TAG_L_DYKNOWPOLLHEIGHT = "NordeDorPollHeight";
        const string TAG_L_DYKNOWPOLLWIDTH = "NordeDorPollWidth";
        const string TAG_L_DYKNOWPOLLID = "NordeDorPollId";
        const string TAG_L_DYKNOWPOLLTOP = "NordeDorPollTop";
        const string TAG_L_DYKNOWPOLLLEFT = "NordeDorPollLeft";
        const string TAG_L_DYKNOWPOLLFONTSIZE = "NordeDorPollFontSize";
        const string TAG_L_EVNTWNDSELASSN = "EventWindowSelectionChangeAssigned";
        const string TAG_R_EVNTWNDSELASSN_YES = "Yes";

        /// <summary>
        /// SN_POLL_OUTLINE with dPollCount appended names each temporary text shape; for example,
        /// the third drawing in a session is named dPollOutline3.
        /// </summary>
        const string SN_POLL_OUTLINE = "dPollOutline";
        const string SN_POLL_FOOTER = "dPollFooter";
        const string SN_POLL_FOOTER_TEXT = "dPollFooterText";
        const string SN_POLL_GROUP = "dNordeDorPoll";

        const int SLIDEHEIGHT = 540;
        const int SLIDEWIDTH = 760;
        /// <summary>
        /// Starting size in points for a new poll's text shape. AutoSize then fits the height to
        /// the text, and the width may grow to fit the longest answer.
        /// </summary>
        const int POLLWIDTH = 300;
        const int POLLHEIGHT = 300;

        /// <summary>
        /// StartConversion sets this to true. It is cleared on "done" or "cancelled", on importer
        /// initialisation failure, on an exception, after launching NordeDor and on cancel. While
        /// it is set, the add, edit and conversion entry points return at once.
        /// </summary>
        private bool b_convertingPPt = false;
        /// <summary>
        /// Kept across the asynchronous import so that HandleImportEvent, on "done", knows whether
        /// to pass /s when launching NordeDor.
        /// </summary>
        bool b_StartSession;

        /// <summary>
        /// Wraps PowerPoint's main window handle and is passed as the owner of the poll dialogs and
        /// the progress form. It stays null until GetNewWindowHandle first runs with an active
        /// presentation.
        /// </summary>
        private NativeWindow PowerPointAppHandle;

        private int nTimerExceptionCount;
        /// <summary>
        /// A 1x1 bitmap and the graphics made from it, created lazily by GraphicsObj and kept for
        /// measuring answer text.
        /// </summary>
        private Bitmap m_bitmap;
        private Graphics m_graphics;
        /// <summary>
        /// Recreated by each StartConversion before ImportPresentation begins. HandleImportEvent
        /// calls it for progress and status updates.
        /// </summary>
        private frmProgress pg;
        /// <summary>
        /// Held after StartConversion returns, so that SaveNordeDorNotebook and the cancel handler
        /// can still reach the importer of the latest conversion.
        /// </summary>
        private NordeDor.PowerPointImport.PowerPointImport ppApp;
        /// <summary>
        /// Makes the purple colour warning appear only the first time purple is chosen on this
        /// ribbon instance.
        /// </summary>
        private bool HasSeenMessage;

        public NordeDorRibbon()
            : base(Globals.NordeDorAddIn.RibbonFactory)
        {
            // InitializeComponent builds every control through this.Factory, which comes from the
            // base constructor, so it must run after base.
            InitializeComponent();
        }

        private void NordeDorRibbon_Load(object sender, RibbonUIEventArgs e)
        {
            // Hooks application-level events once, when the ribbon loads. The handlers below
            // depend on these subscriptions to keep the buttons and pollImages in step with the
            // selection.
            Microsoft.Office.Interop.PowerPoint.Application app = Globals.NordeDorAddIn.Application;
            app.WindowSelectionChange += Application_WindowSelectionChange;
            app.PresentationOpen += Application_PresentationOpen;
            app.CommandBars.OnUpdate += CommandBars_OnUpdate;
            // Poll controls stay disabled until a single poll picture is selected.
            btnEditNordeDorPoll.Enabled = false;
            FontDropDown.Enabled = false;
            gallery1.Enabled = false;
        }

        /// <summary>
        /// btnAddDyKPoll_Click reads X and Y as the top-left point of a new poll on the slide. The
        /// field starts as a new DPoint.
        /// </summary>
        public DPoint Offset
        {
            get
            {
                return m_offset;
            }
            set
            {
                m_offset = value;
            }
        }

        public bool ConvertingPPt
        {
            get { return b_convertingPPt; }
            set { b_convertingPPt = value; }
        }  
        
        /// <summary>
        /// Subscribed in NordeDorRibbon_Load; it takes no action on an opened presentation.
        /// </summary>
        private void Application_PresentationOpen(Presentation Pres)
        {
        }

        #region special pollhandling

        /// <summary>
        /// Keeps PowerPointAppHandle attached to PowerPoint's current main window handle. The first
        /// call creates and attaches the wrapper. Later calls reattach only when the held handle is
        /// zero or differs from Application.HWND. Nothing happens without an active presentation,
        /// and any exception, such as one from reading ActivePresentation, is logged.
        /// </summary>
        private void GetNewWindowHandle()
        {
            try
            {
                if (Globals.NordeDorAddIn.Application.ActivePresentation != null)
                {
                    if (PowerPointAppHandle == null)
                    {
                        PowerPointAppHandle = new NativeWindow();
                        PowerPointAppHandle.AssignHandle((IntPtr)Globals.NordeDorAddIn.Application.HWND);
                    }
                    else if (PowerPointAppHandle.Handle == IntPtr.Zero || PowerPointAppHandle.Handle != (IntPtr)Globals.NordeDorAddIn.Application.HWND)
                    {
                        try
                        {
                            // The old handle is released before the new one is assigned, so the
                            // wrapper holds one window at a time. A failure in either step is
                            // ignored and leaves the wrapper as it was.
                            PowerPointAppHandle.ReleaseHandle();
                        }
                        catch { }

                        try
                        {
                            PowerPointAppHandle.AssignHandle((IntPtr)Globals.NordeDorAddIn.Application.HWND);
                        }
                        catch { }
                    }

                }
            }
            catch (Exception exception)
            {
                Log.WriteException(exception);
            }
        }

        #endregion

        /// <summary>
        /// Incremented by every drawing, whether new, edited or redrawn, and never reset. The same
        /// number ends up in the text shape's name and in the picture's NordeDorPollId tag;
        /// btnEditNordeDorPoll_Click redraws only when that tag is non-empty.
        /// </summary>
        int dPollCount = 0;
        /// <summary>
        /// Poll pictures that the selection handler checks for resizing. Entries whose shapes have
        /// disappeared show up as COMExceptions and are then dropped.
        /// </summary>
        List<Microsoft.Office.Interop.PowerPoint.Shape> pollImages = new List<Microsoft.Office.Interop.PowerPoint.Shape>();
        /// <summary>
        /// pollColor and pollSize remember the last colour and size picked on the ribbon and are
        /// applied to the next new poll. Their initial values, null and 0, become Black and 18 in
        /// DrawDPollOnSlide.
        /// </summary>
        string pollColor;
        float pollSize;
        private DPoint m_offset = new DPoint();
        private System.Timers.Timer timer;

        /// <summary>
        /// Runs on every command-bar update. When adaptive menus are on, it clears the active
        /// window's selection.
        /// </summary>
        private void CommandBars_OnUpdate()
        {
            if (Globals.NordeDorAddIn.Application.CommandBars.AdaptiveMenus)
            {
                Globals.NordeDorAddIn.Application.ActiveWindow.Selection.Unselect();
            }
        }
               

        /// <summary>
        /// Shows an empty poll dialog; on OK, draws the poll at Offset with the remembered size and
        /// colour, a fresh GUID and answer-width fitting, then tracks the picture. The handler does
        /// nothing while a conversion runs.
        /// </summary>
        private void btnAddDyKPoll_Click(object sender, RibbonControlEventArgs e)
        {
            if (ConvertingPPt)
                return;

            // pollImages is created with its field; this check only recreates it if it is
            // missing.
            if (pollImages == null)
                pollImages = new List<Microsoft.Office.Interop.PowerPoint.Shape>();
            try
            {
                // The slide is captured before the modal dialog opens, so the poll lands on the
                // slide that was active at the click. Any failure here is logged, and no dialog
                // appears.
                Microsoft.Office.Interop.PowerPoint.Slide activeSlide = (Microsoft.Office.Interop.PowerPoint.Slide)Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                frmPowerPointPolling newPolling = new frmPowerPointPolling(null);

                // The dialog is modal and owned by PowerPoint's window, so the handler waits until
                // the user closes it.
                newPolling.ShowDialog(PowerPointAppHandle);
                DialogResult dr = newPolling.DialogResult;

                if (dr == DialogResult.OK)
                {
                    DPoll poll = newPolling.NordeDorPoll;

                    // This GUID is the poll's lasting identity: each later redraw passes the
                    // stored GUID back, so it survives every picture replacement.
                    Guid gNewPoll = Guid.NewGuid();
                    Microsoft.Office.Interop.PowerPoint.Shape pollImage =
                        DrawDPollOnSlide(activeSlide, poll, (float)Offset.X, (float)Offset.Y,
                        POLLWIDTH, POLLHEIGHT, pollSize, pollColor, gNewPoll, true);
                    // DrawDPollOnSlide returns null after a logged failure, so only real pictures
                    // are tracked.
                    if(pollImage != null)
                        pollImages.Add(pollImage);
                }
            }
            catch (Exception exc)
            {
                Log.WriteException(exc);
            }
        }

        private Microsoft.Office.Interop.PowerPoint.Shape DrawDPollOnSlide(
            Slide sl,
            DPoll poll, 
            float X, float Y, 
            int WIDTH, int HEIGHT,
            float fontSize, string fontColor,
            Guid gPollId)
        {
            // This overload is used by the redraw paths: resize, font size and colour. It passes
            // false, so the poll keeps the width it is given instead of being widened to fit the
            // longest answer.
            return DrawDPollOnSlide(sl, poll, X, Y, WIDTH, HEIGHT, fontSize, fontColor, gPollId, false);
        }

        private Microsoft.Office.Interop.PowerPoint.Shape DrawDPollOnSlide(
            Slide sl,
            DPoll poll,
            float X, float Y,
            int WIDTH, int HEIGHT,
            float fontSize, string fontColor,
            Guid gPollId, bool ResizeToLongestTextbox)
        {
            // Builds the text shape and applies TextSizeHelper to it, then swaps it for a tagged
            // picture. Any exception is logged and yields null, and every caller checks for null
            // before tracking the result.
            try
            {
                // Size and colour keep their defaults until the user has chosen on the ribbon.
                if (fontSize <= 0)
                    fontSize = 18;
                // For example, a poll added before any ribbon choice arrives here with size 0 and
                // a null colour, and is drawn at 18 pt in Black.
                if (string.IsNullOrEmpty(fontColor))
                    fontColor = "Black";
                // The counter is raised before the text shape is created, so that shape's name and
                // the picture's id tag carry the same number.
                dPollCount++;
                // Color.FromName returns ARGB 0 for a name it does not know, so an unrecognised
                // colour tag draws black text.
                Microsoft.Office.Interop.PowerPoint.Shape dPollOutline = CreatePollTextBox(sl, poll, X, Y, WIDTH, HEIGHT,
                    fontSize, System.Drawing.Color.FromName(fontColor), ResizeToLongestTextbox);
                // This runs after the text, indents and AutoSize are set and before export, so the
                // exported picture reflects its result.
                TextSizeHelper.ResizeTextShape(dPollOutline);
                // The poll is serialized here, so the picture's data tag always matches the
                // content just drawn.
                return InsertPollImage(sl, gPollId, dPollOutline, DPoll.xmlSerialize(poll), fontColor);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return null;
            }
        }

        /// <summary>
        /// Lazily creates the measuring graphics. It returns null after a logged failure, and
        /// CreatePollTextBox then skips width fitting.
        /// </summary>
        private System.Drawing.Graphics GraphicsObj
        {
            get
            {
                try
                {
                    if (m_graphics == null)
                    {
                        // Create a local version of the graphics object for measuring text.
                        if (m_bitmap == null)
                        {
                            m_bitmap = new Bitmap(1, 1);
                        }
                        m_graphics = Graphics.FromImage(m_bitmap);
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    return null;
                }
                return m_graphics;
            }
        }

        // Create a textbox to publish in the powerpoint slide.
     
        private Microsoft.Office.Interop.PowerPoint.Shape CreatePollTextBox(Slide sl, DPoll poll,
                                float X, float Y, int WIDTH, int HEIGHT,
                                float fontSize, System.Drawing.Color fontColor,
                                bool ResizeToLongestTextbox)
        {
            // The same font is used for the slide text and for GDI+ measurement, so the measured
            // width matches what the shape shows.
            string fontName = "Arial";
    
            // Create the Shape.
            Microsoft.Office.Interop.PowerPoint.Shape TextboxShape =
                sl.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle,
                X, Y, WIDTH, HEIGHT);
            // For example, with dPollCount at 3 this shape is named dPollOutline3. The shape is
            // deleted again in InsertPollImage.
            TextboxShape.Name = SN_POLL_OUTLINE + dPollCount ;
            
    
            // Set the Shape's properties.
            int RGBColor = fontColor.R | (fontColor.G << 8) | (fontColor.B << 16);
            // The integer packs red into the low byte and blue into the high byte, the order
            // PowerPoint's RGB property uses. For example, Navy (0,0,128) gives 128<<16 = 8388608.
            TextboxShape.TextFrame.TextRange.Font.Color.RGB = RGBColor;
    
            // A fully transparent fill and outline leave only the text visible in the exported
            // image.
            TextboxShape.Fill.Transparency = 1.0f;
            TextboxShape.Line.Transparency = 1.0f;

            TextboxShape.TextFrame.WordWrap = Office.MsoTriState.msoTrue;
            TextboxShape.TextFrame.VerticalAnchor =
                Office.MsoVerticalAnchor.msoAnchorTop;
            TextboxShape.TextFrame.TextRange.Font.Name = fontName;

            TextboxShape.TextFrame.TextRange.ParagraphFormat.Alignment =
                PpParagraphAlignment.ppAlignLeft;
            TextboxShape.TextFrame.TextRange.Font.Size = fontSize;
          
            // A zero left margin puts the question flush with the shape's left edge; answers get
            // their own indent below.
            TextboxShape.TextFrame.MarginLeft = 0;

            // Insert the name of Question
            TextboxShape.TextFrame.TextRange.Text = SummarizePollQuestionToText(poll);
            // The question block is set to level 1 before the answers are appended. Counting
            // paragraphs at this point gives the split between question and answers.
            TextboxShape.TextFrame.TextRange.IndentLevel = 1;
            

            // Get number of lines of question paragraph(s).
            int questionCount = TextboxShape.TextFrame.TextRange.Paragraphs(-1,-1).Count;

            // Insert all answers to question.
            TextboxShape.TextFrame.TextRange.Text += poll.GetDisplayAnswerString();
            
            // Add padding to answers.
            int totalCount = TextboxShape.TextFrame.TextRange.Paragraphs(-1, -1).Count;
            // Every paragraph after the question block is an answer. For example, with 2 question
            // paragraphs and 6 in total, paragraphs 3 to 6 move to indent level 2.
            TextRange tr = TextboxShape.TextFrame.TextRange.Paragraphs(questionCount + 1, totalCount);
            tr.IndentLevel = 2;

            // Set indents to minimal fontsize......
            TextboxShape.TextFrame.Ruler.Levels[2].LeftMargin = fontSize;
            // The first-line and left margins are equal, so wrapped answer lines align with their
            // first line. At 18 pt, answers sit 18 points in from the question.
            TextboxShape.TextFrame.Ruler.Levels[2].FirstMargin = fontSize;
           
            // AutoSize makes the height follow the text. Locking the aspect ratio afterwards makes
            // later proportional resizes keep the shape's proportions.
            TextboxShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText;
            TextboxShape.LockAspectRatio = Office.MsoTriState.msoTrue;

            // The longest answer is chosen by character count, not by drawn width. The first
            // answer of the greatest length wins ties, because the comparison is strict. The shape
            // width can only grow here, never shrink.
            if (ResizeToLongestTextbox)
            {
                // Find longest text in slide, to update width of poll..
                string maxAnswer = string.Empty;
                int maxLength = 0;
                foreach(DPollAnswer ans in poll.CustomAnswers)
                {
                    
                    if (ans.LongAnswer.Length > maxLength)
                    {
                        maxLength = ans.LongAnswer.Length;
                        maxAnswer = ans.LongAnswer;
                    }
                }

                //Increase width of shape if longer than longest text....
                if(!string.IsNullOrEmpty(maxAnswer))
                {
                    try
                    {
                        Graphics grafics = GraphicsObj;
                        if (grafics != null)
                        {
                            SizeF size;
                            using (System.Drawing.Font measureFont = new System.Drawing.Font(fontName, fontSize))
                            {
                                size = grafics.MeasureString(maxAnswer, measureFont);
                            }
                            // GDI+ measures in pixels, which are converted to points at 72 per
                            // inch. For example, 240 px at 96 dpi gives 180 points, which exceeds
                            // the 300-point start width only for very long answers.
                            float widthInPoints = size.Width * 72f / grafics.DpiX;
                            if (TextboxShape.Width < widthInPoints)
                            {
                                // AutoSize is switched off and the aspect ratio unlocked before
                                // the width is set. A locked ratio would scale the height along
                                // with the width, and AutoSize could resize the shape again.
                                TextboxShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone;
                                TextboxShape.LockAspectRatio = Office.MsoTriState.msoFalse;
                                TextboxShape.Width = widthInPoints;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                    }
                }
            }
            return TextboxShape;
        }

        /// <summary>
        /// Turns the text shape into the poll picture. It exports the text shape to EMF and, if the
        /// slide has exactly one empty object or picture placeholder, removes it. It then adds the
        /// picture at the text shape's bounds, tags it, deletes the text shape and recreates the
        /// placeholder underneath. It returns the new picture.
        /// </summary>
        private Microsoft.Office.Interop.PowerPoint.Shape InsertPollImage(Slide sl, 
            Guid gPollId, 
            Microsoft.Office.Interop.PowerPoint.Shape dPollQuestion, 
            string xmlPoll,
            string fontColor)
        {
            // A new GUID keeps each exported file unique, so repeated redraws never overwrite each
            // other's image. The NordeDor folder under TMP is expected to exist, because the
            // export writes straight into it.
            string strLoc = System.Environment.GetEnvironmentVariable("TMP") + "\\NordeDor\\" + System.Guid.NewGuid().ToString() + "pollimg.emf";
            // Width and height are truncated to whole points for the export. The EMF is clipped
            // relative to the slide.
            dPollQuestion.Export(strLoc, PpShapeFormat.ppShapeFormatEMF,
                                 (int)dPollQuestion.Width,
                                 (int)dPollQuestion.Height,
                                 PpExportMode.ppClipRelativeToSlide);

            // Optimize what will display when shape is inserted...

            float contentPlaceholderLeft = 0;
            float contentPlaceholderTop = 0;
            float contentPlaceholderHeight = 0;
            float contentPlaceholderWidth = 0;
            // ppPlaceholderVerticalTitle marks "no placeholder removed".
            // CheckForEmptyImageContentPlaceHolder returns only object or picture placeholders, so
            // it can never be confused with a real one.
            PpPlaceholderType contentPlaceholderType = PpPlaceholderType.ppPlaceholderVerticalTitle;
            Microsoft.Office.Interop.PowerPoint.Shape emptyCP = null;
            
            
            emptyCP = CheckForEmptyImageContentPlaceHolder(sl);


            if (emptyCP != null)
            {
                // The type and bounds are read before Delete, because the shape object cannot be
                // read afterwards; they are needed to recreate the placeholder below.
                contentPlaceholderType = emptyCP.PlaceholderFormat.Type;
                contentPlaceholderLeft = emptyCP.Left;
                contentPlaceholderTop = emptyCP.Top;
                contentPlaceholderHeight = emptyCP.Height;
                contentPlaceholderWidth = emptyCP.Width;

                emptyCP.Delete();
            }
            
            // The picture is added both as a link to the temporary EMF and saved with the
            // document. It takes the text shape's left, top, width and height, so it appears
            // exactly where the text was laid out.
            Microsoft.Office.Interop.PowerPoint.Shape i = sl.Shapes.AddPicture(strLoc,
                                                               MsoTriState.msoTrue,
                                                               MsoTriState.msoTrue,
                                                               dPollQuestion.Left,
                                                               dPollQuestion.Top,
                                                               dPollQuestion.Width,
                                                               dPollQuestion.Height);
            // Apart from the colour tag, which uses a literal name, these tags hold all the state
            // needed to redraw the poll later: type, GUID, XML, id, size, position and font size.
            i.Tags.Add(TAG_L_DYKNOWTYPE, TAG_R_DYKNOWTYPE_POLL);
            i.Tags.Add(TAG_L_DYKNOWGUID, gPollId.ToString());
            i.Tags.Add(TAG_L_DYKNOWDATA, xmlPoll);

            i.Tags.Add(TAG_L_DYKNOWPOLLID, dPollCount.ToString());
            // The picture's size as inserted becomes the baseline that the selection handler and
            // the timer compare against to detect resizing.
            i.Tags.Add(TAG_L_DYKNOWPOLLWIDTH, i.Width.ToString());
            i.Tags.Add(TAG_L_DYKNOWPOLLHEIGHT, i.Height.ToString());
            i.Tags.Add(TAG_L_DYKNOWPOLLTOP, i.Top.ToString());
            i.Tags.Add(TAG_L_DYKNOWPOLLLEFT, i.Left.ToString());
            // The font size is read back from the text shape, so the tag holds the size actually
            // applied. It is written with the current culture's formatting, and the readers parse
            // it with culture-sensitive conversions.
            i.Tags.Add(TAG_L_DYKNOWPOLLFONTSIZE, dPollQuestion.TextFrame.TextRange.Font.Size.ToString());
            i.Tags.Add("NordeDorPollFontColor", fontColor);
            i.Line.Transparency = 1.0f;
            i.ZOrder(MsoZOrderCmd.msoBringToFront);

            // The text shape is deleted only after the picture has been built from its export and
            // geometry.
            dPollQuestion.Delete();

            if (contentPlaceholderType != PpPlaceholderType.ppPlaceholderVerticalTitle)
            {
                // The placeholder is recreated with its original type and bounds. It is added on
                // top, so the single BringForward step puts the picture back above it.
                sl.Shapes.AddPlaceholder(contentPlaceholderType,
                    contentPlaceholderLeft,
                    contentPlaceholderTop,
                    contentPlaceholderWidth,
                    contentPlaceholderHeight);
                i.ZOrder(MsoZOrderCmd.msoBringForward);
            }

            return i;
        }

        // Returns the single empty object or picture placeholder on the slide, if there is exactly one.
        private Microsoft.Office.Interop.PowerPoint.Shape CheckForEmptyImageContentPlaceHolder(Slide sl)
        {
            // Counts every empty candidate; a reference is returned only when exactly one is
            // found.
            int placeHolderCount = 0;
            Microsoft.Office.Interop.PowerPoint.Shape empty = null;
            try
            {
                // The COM Placeholders collection is 1-based, so the loop runs from 1 to Count
                // inclusive.
                for (int i = 1; i <= sl.Shapes.Placeholders.Count; i++)
                {
                    if (sl.Shapes.Placeholders[i].PlaceholderFormat.Type == PpPlaceholderType.ppPlaceholderObject
                        || sl.Shapes.Placeholders[i].PlaceholderFormat.Type == PpPlaceholderType.ppPlaceholderPicture)
                    {
                        // A ContainedType of msoAutoShape is taken as "no picture or object
                        // inserted yet".
                        if (sl.Shapes.Placeholders[i].PlaceholderFormat.ContainedType == Office.MsoShapeType.msoAutoShape)
                        {
                            // A placeholder counts as empty if it has a text frame with no text,
                            // or has no text frame at all.
                            if ((sl.Shapes.Placeholders[i].HasTextFrame == Office.MsoTriState.msoTrue && ((sl.Shapes.Placeholders[i].TextFrame.HasText) == Office.MsoTriState.msoFalse))
                                || sl.Shapes.Placeholders[i].HasTextFrame == Office.MsoTriState.msoFalse)
                            {
                                empty = sl.Shapes.Placeholders[i];
                                placeHolderCount++;
                            }
                        }
                    }
                }
                // Two or more empty candidates give null, so nothing is removed when the choice
                // would be ambiguous; zero candidates also give null.
                if (placeHolderCount == 1)
                    return empty;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }

            return null;
        }
 
        // Summary text for questions with answers.
        private string SummarizePollQuestionToText(DPoll poll)
        {
            
            // For example, the question "Best day?" with custom answers gives "Best day?" plus a
            // newline, then the PossibleAnswers resource plus a newline. An empty question gives
            // only the PossibleAnswers line, even without custom answers. Every result ends in a
            // newline, and the answers are appended after it.
            string ret = "";

            if (poll.Question.Length > 0)
            {
                ret = poll.Question + System.Environment.NewLine;
                if (poll.HasCustomAnswers)
                {
                    ret = ret + Resources.PossibleAnswers+ System.Environment.NewLine;
                }
            }
            else
            {
                ret = Resources.PossibleAnswers + System.Environment.NewLine;
            }
            return ret;
        }

        /// <summary>
        /// Finds the first poll picture in the selection and opens the dialog filled from its
        /// stored XML. On OK, it draws the edited poll at the old picture's position and size, with
        /// the stored font size, colour and GUID and with answer-width fitting, then deletes the
        /// old picture. The handler does nothing while a conversion runs.
        /// </summary>
        private void btnEditNordeDorPoll_Click(object sender, RibbonControlEventArgs e)
        {
            if (ConvertingPPt)
                return;

            Selection sel = Globals.NordeDorAddIn.Application.ActiveWindow.Selection;
            if (sel != null && sel.ShapeRange != null)
            {
                Microsoft.Office.Interop.PowerPoint.ShapeRange shapeRange = sel.ShapeRange;

                foreach (Microsoft.Office.Interop.PowerPoint.Shape shape in shapeRange)
                {
                    //try finding edit NordedorPoll Tag.
                    bool breakForEach = false;
                    string strNordeDorType = shape.Tags[TAG_L_DYKNOWTYPE];
                    if (!string.IsNullOrEmpty(strNordeDorType))
                    {
                        switch (strNordeDorType)
                        {
                            case TAG_R_DYKNOWTYPE_POLL:
                                {
                                    try
                                    {
                                        // The flag is set before the dialog, so the outer loop
                                        // stops after this shape whether the user confirms,
                                        // cancels or an exception is logged.
                                        breakForEach = true;
                                        string xmlPoll = shape.Tags[TAG_L_DYKNOWDATA];
                                        DPoll poll = DPoll.xmlDeserialize(xmlPoll);
                                        frmPowerPointPolling pollDialog = new frmPowerPointPolling(poll);
                                        DialogResult dr = pollDialog.ShowDialog(PowerPointAppHandle);
                                        // The slide is read after the dialog closes, so the redraw
                                        // goes to the slide that is active at that point.
                                        Microsoft.Office.Interop.PowerPoint.Slide activeSlide = (Microsoft.Office.Interop.PowerPoint.Slide)Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                                        if (dr == DialogResult.OK)
                                        {

                                            string strPollId = shape.Tags[TAG_L_DYKNOWPOLLID];
                                            if (!string.IsNullOrEmpty(strPollId))
                                            {
                                                DPoll p = pollDialog.NordeDorPoll;
                                                // The stored GUID is reused, so the edited poll
                                                // keeps its identity.
                                                Guid guid = new Guid(shape.Tags[TAG_L_DYKNOWGUID]);
                                                double fontSize = Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLFONTSIZE]);
                                                string fontColor = shape.Tags["NordeDorPollFontColor"];
                                                Microsoft.Office.Interop.PowerPoint.Shape img
                                                    = DrawDPollOnSlide(activeSlide, p, shape.Left, shape.Top,
                                                        Convert.ToInt32(shape.Width), Convert.ToInt32(shape.Height),
                                                        (float)fontSize, fontColor, guid, true);
                                                if (img != null)
                                                    pollImages.Add(img);
                                            }

                                            // The old picture is deleted after the new one is
                                            // drawn from its Left, Top, Width and Height, because
                                            // those values are read from it during the redraw.
                                            shape.Delete();
                                        }  
                                    }
                                    catch (Exception ex)
                                    {
                                        Log.WriteException(ex);
                                    }
                                    break;
                                }
                        }
                    }
                    if (breakForEach)
                    {
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Works in two stages. First, it resets the poll controls. If the selection is a single
        /// poll picture, it enables them, refreshes the position tags, shows the stored size and
        /// colour, tracks the picture and starts the resize timer. Second, it checks every tracked
        /// picture for resizes and prunes the tracking list. Each stage logs its own exceptions, so
        /// a failure in the first still lets the second run.
        /// </summary>
        private void Application_WindowSelectionChange(Selection Sel)
        {

            try
            {

                // The handle is refreshed on every selection change, so later dialogs are owned by
                // PowerPoint's current main window.
                GetNewWindowHandle();

                // Every control is reset first, so the ribbon reflects only the current selection,
                // even when the loop below finds no poll.
                btnEditNordeDorPoll.Enabled = false;       
                FontDropDown.Enabled = false;
                FontDropDown.SelectedItem = null;

                gallery1.Enabled = false;
                gallery1.SelectedItem = null;
                if (Sel != null && Sel.Type == PpSelectionType.ppSelectionShapes && Sel.ShapeRange != null)
                {
                    Microsoft.Office.Interop.PowerPoint.ShapeRange shapeRange = Sel.ShapeRange;


                    foreach (Microsoft.Office.Interop.PowerPoint.Shape shape in shapeRange)
                    {
                        string strNordeDorType = shape.Tags[TAG_L_DYKNOWTYPE];
                        if (!string.IsNullOrEmpty(strNordeDorType))
                        {
                            switch (strNordeDorType)
                            {
                                case TAG_R_DYKNOWTYPE_POLL:
                                    {
                                        // With several shapes selected, the controls stay disabled
                                        // and the timer stops, because the size and colour
                                        // controls act on one poll at a time.
                                        if (Sel.ShapeRange.Count == 1)
                                        {
                                            btnEditNordeDorPoll.Enabled = true;

                                            //update positions on select if moved....
                                            
                                            shape.Tags.Add(TAG_L_DYKNOWPOLLLEFT, shape.Left.ToString());
                                            // Adding a tag with an existing name replaces its
                                            // value, so moving the picture updates the stored Left
                                            // and Top each time it is selected.
                                            shape.Tags.Add(TAG_L_DYKNOWPOLLTOP, shape.Top.ToString());

                                            FontDropDown.Enabled = true;
                                            gallery1.Enabled = true;

                                            string fontSizeString = shape.Tags[TAG_L_DYKNOWPOLLFONTSIZE];
                                            int fontSize = Convert.ToInt32(fontSizeString);
                                            string fontColor = shape.Tags["NordeDorPollFontColor"];
                                            // Selects the drop-down item and gallery item whose
                                            // labels match the stored size and colour, so the
                                            // ribbon shows the poll's current style.
                                            setCurrentFontDisplay(fontSizeString, fontColor);
                                            if (!pollImages.Contains(shape))
                                                pollImages.Add(shape);

                                            // The timer repeats every 400 ms while this poll stays
                                            // selected, watching for resizes made during the
                                            // current selection.
                                            tmrSelectionChanged.Start();
                                        }
                                        else
                                            tmrSelectionChanged.Stop();
                                    }
                                    break;
                                default:
                                    {
                                        // Any NordeDor type other than a poll stops the resize
                                        // timer.
                                        tmrSelectionChanged.Stop();
                                        break;
                                    }
                            }
                        }
                    }
                }
                else
                {
                    // A selection that is not shapes, or is null, stops the timer.
                    tmrSelectionChanged.Stop();
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }

            try
            {
                //check for updates to pollImages
                Microsoft.Office.Interop.PowerPoint.Slide activeSlide = null;
                try
                {
                    // If the slide cannot be read, the resize checks are skipped, but the tracking
                    // list is still pruned below.
                    activeSlide = (Microsoft.Office.Interop.PowerPoint.Slide)Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                }
                catch (Exception exc)
                {
                    Log.WriteException(exc);
                    activeSlide = null;
                }

                // Changes are collected in failed and success and applied after the loop, because
                // a List cannot change while it is being enumerated.
                List<Microsoft.Office.Interop.PowerPoint.Shape> failed = new List<Microsoft.Office.Interop.PowerPoint.Shape>();
                List<Microsoft.Office.Interop.PowerPoint.Shape> success = new List<Microsoft.Office.Interop.PowerPoint.Shape>();
                
                if (activeSlide != null)
                {

                    foreach (Microsoft.Office.Interop.PowerPoint.Shape img in pollImages)
                    {
                        try
                        {

                            double origWidth = Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLWIDTH]);
                            double origHeight = Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLHEIGHT]);
                            // Only a width change with the same rounded height counts as a redraw
                            // request. For example, if the tags say 300x180 and the picture is now
                            // 350x180, it is redrawn 350 wide. At 350x210 it is snapped back to
                            // 300x180 instead.
                            if (Math.Round((double)img.Width) != Math.Round(origWidth) && Math.Round((double)img.Height) == Math.Round(origHeight) )
                            {
                                Guid guid = new Guid(img.Tags[TAG_L_DYKNOWGUID]);
                                double fontSize = Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLFONTSIZE]);
                                string fontColor = img.Tags["NordeDorPollFontColor"];
                                string xmlPoll = img.Tags[TAG_L_DYKNOWDATA];

                                DPoll poll = DPoll.xmlDeserialize(xmlPoll);
                                // The redraw keeps the new width and does no answer-width fitting,
                                // so the text rewraps into the width the user dragged to.
                                Microsoft.Office.Interop.PowerPoint.Shape redrawn = DrawDPollOnSlide(activeSlide, poll, img.Left, img.Top,
                                        Convert.ToInt32(img.Width), Convert.ToInt32(img.Height),
                                        (float)fontSize, fontColor, guid);
                                if(redrawn != null)
                                    success.Add(redrawn);

                                img.Delete();

                            }
                            else
                            {
                                // Any other width change is undone, restoring the tagged width.
                                if (img.Width != (float)Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLWIDTH]))
                                    img.Width = (float)Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLWIDTH]);
                            }

                            // The height is restored to the tagged value whenever it differs, so
                            // poll pictures cannot be stretched vertically.
                            if (img.Height != (float)Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLHEIGHT]))
                                img.Height = (float)Convert.ToDouble(img.Tags[TAG_L_DYKNOWPOLLHEIGHT]);


                        }
                        catch (System.Runtime.InteropServices.COMException COMexc)
                        {
                            //
                            // Catch all dead shapes (were added earlier)from COM exceptions for all dead shapes on this slide
                            //

                            if (COMexc.Message == "Shape (unknown member) : Object does not exist.")
                            {
                                Log.WriteError("Removing shape:" + COMexc.Message);
                            }
                            else
                            {
                                Log.WriteError("COMException in Application_WindowSelectionChange (Follows)");
                                Log.WriteException(COMexc);
                            }
                            // Every COMException, whatever its message, removes the picture from
                            // tracking. Other exceptions are logged and leave it tracked.
                            failed.Add(img);
                        }
                        catch (Exception exc)
                        {
                            Log.WriteException(exc);
                        }

                    }

                }

                // Without a shape selection, the whole tracking list is cleared. Otherwise dead
                // pictures are removed and redrawn ones added, after the loop has finished
                // enumerating the list.
                if (pollImages.Count > 0)
                {
                    //
                    // Here either selection is null, or its not a ShapeSelection....
                    if (Sel == null || Sel.Type != PpSelectionType.ppSelectionShapes
                        || Sel.ShapeRange == null || Sel.ShapeRange.Count == 0)
                    {
                        //we have no shapes in selection so remove them all if they exists
                        pollImages.Clear();
                    }
                    else
                    {
                        // 
                        //  Remove all failed polls before adding the new ones
                        //

                        foreach (Microsoft.Office.Interop.PowerPoint.Shape shape in failed)
                        {
                            pollImages.Remove(shape);
                        }

                        foreach (Microsoft.Office.Interop.PowerPoint.Shape redrawn in success)
                        {
                            pollImages.Add(redrawn);
                        }

                    }

                }

            }

            catch (Exception exc)
            {
                Log.WriteException(exc);
            }
        }

        /// <summary>
        /// Chooses items by exact string match. A size tag selects only the drop-down item whose
        /// label equals it, so "18.5" would match no item and leave none selected. A colour selects
        /// the gallery item whose label, with spaces removed, equals the colour name; for example,
        /// "Sea Green" matches "SeaGreen".
        /// </summary>
        private void setCurrentFontDisplay(string fontSize, string fontColor)
        {
            FontDropDown.SelectedItem = null;
            if (!string.IsNullOrEmpty(fontSize))
            {
                foreach (RibbonDropDownItem item in FontDropDown.Items)
                {
                    // The loop does not break, so if several labels are equal, the last one stays
                    // selected.
                    if (fontSize.Equals(item.Label))
                    {
                        FontDropDown.SelectedItem = item;
                    }
                }
            }

            gallery1.SelectedItem = null;
            if (!string.IsNullOrEmpty(fontColor))
            {
                foreach (RibbonDropDownItem item in gallery1.Items)
                {
                    string label = item.Label;
                    // For Purple, any label containing "Private" is selected, and the loop goes
                    // on, so the last such label wins. Every other colour stops at its first
                    // match.
                    if (fontColor == "Purple" && label.Contains("Private"))
                    {
                        gallery1.SelectedItem = item;
                    }
                    else if (fontColor == item.Label.Replace(" ", ""))
                    {
                        gallery1.SelectedItem = item;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Redraws each poll picture in the selection at the size now chosen in the drop-down,
        /// keeping its stored colour, GUID and current bounds. The size is also remembered for new
        /// polls. Each picture is handled in its own try, so one failure does not stop the others.
        /// </summary>
        private void pollTextFontSize_Changed(object sender, RibbonControlEventArgs e)
        {
            Selection sel = Globals.NordeDorAddIn.Application.ActiveWindow.Selection;
            if (sel != null && sel.ShapeRange != null)
            {
                Microsoft.Office.Interop.PowerPoint.ShapeRange shapeRange = sel.ShapeRange;

                foreach (Microsoft.Office.Interop.PowerPoint.Shape item in shapeRange)
                {
                    // Try finding edit NordedorPoll Tag.
                    string strNordeDorType = item.Tags[TAG_L_DYKNOWTYPE];
                    if (!string.IsNullOrEmpty(strNordeDorType))
                    {
                        switch (strNordeDorType)
                        {
                            case TAG_R_DYKNOWTYPE_POLL:
                                {
                                    try
                                    {
                                        Microsoft.Office.Interop.PowerPoint.Slide activeSlide =
                                            (Microsoft.Office.Interop.PowerPoint.Slide)
                                            Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                                        Guid guid = new Guid(item.Tags[TAG_L_DYKNOWGUID]);
                                        // The label is parsed as a whole number; for example, "24"
                                        // becomes 24f. A label that does not parse, or a null
                                        // SelectedItem, throws and is logged for that picture.
                                        float fontSize = (float)Convert.ToInt32(FontDropDown.SelectedItem.Label.ToString());
                                        pollSize = fontSize;
                                        string fontColor =item.Tags["NordeDorPollFontColor"];
                                        string xmlPoll = item.Tags[TAG_L_DYKNOWDATA];
                                        DPoll poll = DPoll.xmlDeserialize(xmlPoll);
                                        // The picture is redrawn at its current width without
                                        // answer-width fitting, and only the font size changes.
                                        Microsoft.Office.Interop.PowerPoint.Shape img
                                          = DrawDPollOnSlide(activeSlide, poll, item.Left, item.Top,
                                                        Convert.ToInt32(item.Width), Convert.ToInt32(item.Height),
                                                        fontSize, fontColor, guid);
                                        if (img != null)
                                            pollImages.Add(img);

                                        item.Delete();

                                    }
                                    catch (Exception exc)
                                    {
                                        Log.WriteException(exc);
                                    }
                                }
                                break;

                        }
                    }
                }
            }

        }
        /// <summary>
        /// Handles importer events. The first element of the List&lt;object&gt; in Args carries
        /// each value: a progress-bar maximum or tick count, or a status string. Every status is
        /// shown on the progress form. A status starting with "done" saves the notebook and
        /// launches NordeDor. The exact status "cancelled" only ends the conversion state. Both
        /// comparisons ignore case.
        /// </summary>
        private void HandleImportEvent(object sender, NordeDorPowerPointEventArgs e)
        {
            switch (e.EventType)
            {
                case NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_MAX:
                    {
                        this.pg.ProgressBarMax((int)((List<object>)e.Args)[0]);
                    }
                    break;
                case NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_TICK:
                    {
                        this.pg.ProgressBarTick((int)((List<object>)e.Args)[0]);
                    }
                    break;
                case NordeDorPowerPointEventArgs.EventID.STATUSUPDATE:
                    {
                        string status = ((List<object>)e.Args)[0].ToString();
                        this.pg.StatusMessageUpdate(status);
                        // A prefix match, so "Done." also triggers saving, whereas "cancelled"
                        // below must match the whole status.
                        if (status.StartsWith("done", StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                try
                                {
                                    // The notebook is saved first, because its returned location
                                    // is the file passed to NordeDor.
                                    string dkNotebookLocation = SaveNordeDorNotebook();
                                    OpenInNordeDor(dkNotebookLocation, b_StartSession); 
                                }
                                catch (Exception exception)
                                {
                                    Log.WriteException(exception);
                                }
                            }
                            finally
                            {
                                // The finally block clears both flags even when saving throws
                                // before OpenInNordeDor runs, so new conversions and poll buttons
                                // are usable again.
                                ConvertingPPt = false;
                                b_StartSession = false;
                            }
                                           
                        }
                        else if (string.Compare(status, "cancelled", StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            ConvertingPPt = false;                            
                        }
                    }
                    break;

            }
        }

        // Saves the converted notebook and returns its location.
        private string SaveNordeDorNotebook()
        {
            // Returns the saved file's location, which becomes OpenInNordeDor's argument.
            return ppApp.SaveNotebook();
        }

        // Opens the converted presentation in NordeDor.
        private void OpenInNordeDor(string fileLocation, bool startSession)
        {


            try
            {
                // Launches NordeDor.exe from its install directory. The file location is quoted so
                // that paths with spaces survive, /p is always passed, and /s is added for a
                // started session. For example, the arguments become "\"<location>\" /p /s".
                string nordeDorPath = ApplicationInfo.getNordeDorInstallDirectory() + "\\NordeDor.exe";
                if (startSession)
                {
                    Log.WriteFormatted("Import Event: ", "Launching to NordeDor with parameters: /p /s.");
                    // Disposing the Process only releases this handle; the launched program keeps
                    // running.
                    using (System.Diagnostics.Process p = Process.Start(nordeDorPath, "\"" + fileLocation + "\" /p /s")) { }
                }
                else
                {
                    Log.WriteFormatted("Import Event: ", "Launching to NordeDor with parameters: /p.");
                    using (System.Diagnostics.Process p = Process.Start(nordeDorPath, "\"" + fileLocation + "\" /p")) { }
                }

            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                // A launch failure is logged and also reported to the user, and the finally block
                // still clears the conversion flags.
                System.Windows.Forms.MessageBox.Show(Resources.OpenError, Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                ConvertingPPt = false;
                b_StartSession = false;
            }
        }

        // Converts the active presentation on the importer's thread; HandleImportEvent saves and opens it when done.
        private void StartConversion(bool startSession)
        {
            // A second click during a conversion returns at once. Without an active presentation
            // nothing starts.
            if (ConvertingPPt)
                return;
            try
            {
                Presentation pres = Globals.NordeDorAddIn.Application.ActivePresentation;
                if (pres == null)
                    return;
                // The flags are set before the importer exists, so the poll buttons are blocked
                // from the start. Each early exit below resets both flags.
                ConvertingPPt = true;
                b_StartSession = startSession;
                GetNewWindowHandle();
                // The importer reads the saved file at pres.FullName, with its other options
                // passed as fixed values.
                ppApp = new NordeDor.PowerPointImport.PowerPointImport(pres.FullName, Guid.Empty, 1, PowerPointImportParentType.PowerPoint,
                    PowerPointImportType.Advanced, true, true, PowerPointSlideHorizontalJustify.Center, PowerPointSlideVerticalJustify.Center);
                // The handler is subscribed before InitializeImporter and ImportPresentation, so
                // it is in place for any event either one raises.
                ppApp.ppImportEvent += HandleImportEvent;
                int rc = ppApp.InitializeImporter();
                // Any code other than DK_ERR_NONE aborts: both flags are cleared, and the user
                // sees the message Errors provides for that code.
                if (rc != Errors.DK_ERR_NONE)
                {
                    ConvertingPPt = false;
                    b_StartSession = false;
                    MessageBox.Show(Errors.getMessage(rc), Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                // A new modeless progress form is made for each conversion, owned by PowerPoint's
                // window, and shown before the import starts so it can receive the first events.
                pg = new frmProgress();
                pg.CancelConversionEvent += pg_CancelConversionEvent;
                pg.Show(PowerPointAppHandle);
                ppApp.ImportPresentation();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                ConvertingPPt = false;
                b_StartSession = false;
            }
        }

        private void btnStartSession_Click(object sender, RibbonControlEventArgs e)
        {
            StartConversion(true);
        }

        private void btnOpenInNordeDor_Click(object sender, RibbonControlEventArgs e)
        {
            StartConversion(false);            
        }

        /// <summary>
        /// Called from the progress form. When no conversion is running, it only makes sure
        /// CancelConversion is off. During a conversion it sets CancelConversion on the importer.
        /// ConvertingPPt is cleared in both cases, so the ribbon's guards no longer block.
        /// </summary>
        void pg_CancelConversionEvent()
        {
            if (this.ppApp != null)
            {
                if (ConvertingPPt != true) // Cancelled after conversion, normal cancel.
                {
                    this.ConvertingPPt = false;
                    this.ppApp.CancelConversion = false;
                }
                else // Cancelled while converting.
                {
                    this.ppApp.CancelConversion = true;
                    this.ConvertingPPt = false;
                }
            }
        }

        /// <summary>
        /// Redraws each poll picture in the selection in the colour chosen in the gallery, keeping
        /// its stored font size, GUID and current bounds, and remembers the colour for new polls.
        /// Each picture is handled in its own try.
        /// </summary>
        private void gallery1_Click(object sender, RibbonControlEventArgs e)
        {
            Selection sel = Globals.NordeDorAddIn.Application.ActiveWindow.Selection;
            if (sel != null && sel.ShapeRange != null)
            {
                Microsoft.Office.Interop.PowerPoint.ShapeRange shapeRange = sel.ShapeRange;

                foreach (Microsoft.Office.Interop.PowerPoint.Shape item in shapeRange)
                {
                    //try finding edit NordedorPoll Tag.
                    string strNordeDorType = item.Tags[TAG_L_DYKNOWTYPE];
                    if (!string.IsNullOrEmpty(strNordeDorType))
                    {
                        switch (strNordeDorType)
                        {
                            case TAG_R_DYKNOWTYPE_POLL:
                                {
                                    try
                                    {
                                        Microsoft.Office.Interop.PowerPoint.Slide activeSlide = (Microsoft.Office.Interop.PowerPoint.Slide)Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                                        Guid guid = new Guid(item.Tags[TAG_L_DYKNOWGUID]);
                                        float fontSize = float.Parse(item.Tags[TAG_L_DYKNOWPOLLFONTSIZE]);
                                        // The localized gallery label is mapped to a
                                        // System.Drawing colour name, which DrawDPollOnSlide later
                                        // turns back into RGB with Color.FromName.
                                        string fontColor = GetColorStringFromLabel(gallery1.SelectedItem.Label);
                                        pollColor = fontColor;

                                        string xmlPoll = item.Tags[TAG_L_DYKNOWDATA];
                                        DPoll poll = DPoll.xmlDeserialize(xmlPoll);
                                        Microsoft.Office.Interop.PowerPoint.Shape img
                                          = DrawDPollOnSlide(activeSlide, poll, item.Left, item.Top,
                                                        Convert.ToInt32(item.Width), Convert.ToInt32(item.Height),
                                                        fontSize, fontColor, guid);
                                        if (img != null)
                                            pollImages.Add(img);

                                        item.Delete();

                                    }
                                    catch (Exception exc)
                                    {
                                        Log.WriteException(exc);
                                    }
                                }
                                break;
                        }
                    }
                }
            }
        }

        // Method to convert from string input / label to color values.
        private string GetColorStringFromLabel(string label)
        {
            // Labels are compared case-insensitively against the localized resource strings, and a
            // System.Drawing known-colour name is returned. For example, the label equal to
            // Resources.Navy gives "Navy", which becomes (0,0,128) on the slide. The Brown label
            // maps to SaddleBrown.
            if (string.Compare(label, Resources.Black, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Black.Name;

            if (string.Compare(label, Resources.Navy, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Navy.Name;

            if (string.Compare(label, Resources.Green, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Green.Name;

            if (string.Compare(label, Resources.SeaGreen, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.SeaGreen.Name;

            if (string.Compare(label, Resources.Maroon, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Maroon.Name;

            if (string.Compare(label, Resources.Gray, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Gray.Name;

            if (string.Compare(label, Resources.Blue, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Blue.Name;

            if (string.Compare(label, Resources.Lime, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Lime.Name;

            if (string.Compare(label, Resources.Brown, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.SaddleBrown.Name;

            if (string.Compare(label, Resources.Red, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Red.Name;

            if (string.Compare(label, Resources.Silver, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Silver.Name;

            if (string.Compare(label, Resources.Teal, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Teal.Name;

            if (string.Compare(label, Resources.Olive, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Olive.Name;

            if (string.Compare(label, Resources.Orange, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Orange.Name;

            if (string.Compare(label, Resources.Fuchsia, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Fuchsia.Name;

            if (string.Compare(label, Resources.White, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.White.Name;

            if (string.Compare(label, Resources.Aqua, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Aqua.Name;

            if (string.Compare(label, Resources.Yellow, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Yellow.Name;

            if (string.Compare(label, Resources.Gold, StringComparison.OrdinalIgnoreCase) == 0)
                return System.Drawing.Color.Gold.Name;

            if (string.Compare(label, Resources.Purple, StringComparison.OrdinalIgnoreCase) == 0)
            {


                // The purple warning appears only on the first purple pick for this ribbon
                // instance; later picks return Purple silently.
                if (!HasSeenMessage)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.PurpleWarn, Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    this.HasSeenMessage = true;
                }

                return System.Drawing.Color.Purple.Name;

            }
            // A label matching no resource string falls back to black.
            return "Black";
        }

        // Timer to check for changes in the size of a selected poll.
        private void tmrSelectionChanged_Tick(object sender, EventArgs e)
        {
            // Runs every 400 ms while a single poll is selected. A width-only change redraws the
            // poll at the new width, stops tracking the old picture, deletes it and selects the
            // new one. Any other size change is undone from the tags. With several shapes
            // selected, nothing happens. An empty or non-shape selection, or an outer exception,
            // stops the timer.
            try
            {
                Selection sel = Globals.NordeDorAddIn.Application.ActiveWindow.Selection;
                if (sel != null && sel.Type == PpSelectionType.ppSelectionShapes && sel.ShapeRange != null && sel.ShapeRange.Count > 0)
                {
                    Microsoft.Office.Interop.PowerPoint.Slide activeSlide =
                       (Microsoft.Office.Interop.PowerPoint.Slide)
                       Globals.NordeDorAddIn.Application.ActivePresentation.Application.ActiveWindow.View.Slide;
                    foreach (Microsoft.Office.Interop.PowerPoint.Shape shape in sel.ShapeRange)
                    {
                        try
                        {
                            string isPollShape = shape.Tags[TAG_L_DYKNOWTYPE];
                            if (!string.IsNullOrEmpty(isPollShape))
                            {
                                switch (isPollShape)
                                {
                                    case TAG_R_DYKNOWTYPE_POLL:

                                        // Only a lone selected poll is checked, matching the
                                        // condition under which the selection handler started the
                                        // timer.
                                        if (sel.ShapeRange.Count == 1)
                                        {
                                            double origWidth = Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLWIDTH]);
                                            double origHeight = Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLHEIGHT]);
                                            // The rule is the same as in the selection handler:
                                            // the rounded width changed while the rounded height
                                            // did not. For example, with 300x180 tagged, a drag to
                                            // 320x180 triggers a redraw at width 320.
                                            if (Math.Round((double)shape.Width) != Math.Round(origWidth) && Math.Round((double)shape.Height) == Math.Round(origHeight))
                                            {
                                                Guid guid = new Guid(shape.Tags[TAG_L_DYKNOWGUID]);
                                                double fontSize = Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLFONTSIZE]);
                                                string fontColor = shape.Tags["NordeDorPollFontColor"];
                                                string xmlPoll = shape.Tags[TAG_L_DYKNOWDATA];
                                                DPoll poll = DPoll.xmlDeserialize(xmlPoll);
                                                Microsoft.Office.Interop.PowerPoint.Shape img
                                                  = DrawDPollOnSlide(activeSlide, poll, shape.Left, shape.Top,
                                                                Convert.ToInt32(shape.Width), Convert.ToInt32(shape.Height),
                                                                (float)fontSize, fontColor, guid);
                                                // The old picture is removed from tracking before it
                                                // is deleted, so later passes do not reach a deleted
                                                // shape through pollImages.
                                                if(pollImages.Contains(shape))
                                                    pollImages.Remove(shape);

                                                shape.Delete();

                                                // Selecting the new picture keeps it the current
                                                // selection, so the user can keep working on the
                                                // same poll after it is replaced.
                                                img.Select(MsoTriState.msoTrue);
                                            }
                                            else
                                            {
                                                // Proportional or height-only resizes are reverted
                                                // to the tagged width and height, so the picture
                                                // returns to its recorded size within one tick.
                                                if (shape.Width != (float)Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLWIDTH]))
                                                {
                                                    shape.Width = (float)Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLWIDTH]);
                                                }

                                                if (shape.Height != (float)Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLHEIGHT]))
                                                {
                                                    shape.Height = (float)Convert.ToDouble(shape.Tags[TAG_L_DYKNOWPOLLHEIGHT]);
                                                }
                                            }

                                        }
                                        break;

                                }
                            }

                        }
                        catch (Exception exc)
                        {
                            Log.WriteException(exc);
                        }
                    }
                }
                else
                {
                    //somehow timer was ticking when it shouldnt be
                    tmrSelectionChanged.Stop();
                    Log.WriteError("Selection empty but timer still ticking: stopping timer");
                }
            }
            catch (Exception exc)
            {
                // The timer is stopped after an outer failure, so the same error is logged once
                // rather than on every 400 ms tick. Stopping is itself guarded and logged.
                Log.WriteException(exc);
                Log.WriteError("Exception in timer tick event: Stopping timer");
                if (this.tmrSelectionChanged != null)
                {
                    try
                    {
                        this.tmrSelectionChanged.Stop();
                    }
                    catch (Exception exc2)
                    {
                        Log.WriteError("Unable to stop timer");
                        Log.WriteException(exc2);
                    }
                }
                else
                    Log.WriteError("tmrSelectionChanged was null");
            }

        }
    }    
}

/*
 * Renders received drawing objects onto an ink canvas and keeps the bookkeeping to edit, delete,
 * animate and clear them. DrawObject dispatches each object to a Draw method that scales it from
 * the sender's page size and DPI to the 1024 by 768 layout and registers its ID in
 * creationOrderDictionary. Deletes, edits and cls find content by those IDs and undo registration,
 * selection and text box counts. AnimationIndex and IgnoreAnimationList track the current page's
 * animation steps. The overlay adorner exists only after the canvas loads, so earlier name and
 * timestamp text is held until then.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using NordeDor.ElviLio.Client;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.Common;
using Canvas = System.Windows.Controls.Canvas;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Interaction logic for BaseBox.xaml
    /// </summary>
    public partial class BaseBox : UserControl
    {
        /// <summary>
        /// Kind of box this control is used as. PrintBox keeps honouring AnimationIndex outside a
        /// session, ProjectorMode redraws the page number on load, SearchBox skips the background
        /// in cls, and the value is copied into each text box's OwnerType.
        /// </summary>
        public enum BoxType
        {
            Document,
            PrivateNotes,
            ProjectorMode,
            PrintBox,
            SearchBox
        }

        /// <summary>
        /// Canvas Z-index per layer; a higher value draws on top. From bottom to top: background
        /// image 0, images 10, answer boxes 20, the student full-panel text box 30, the instructor
        /// full-panel text box 40, ordinary text boxes 50 and embedded polls 60. The numbers, not
        /// the declaration order, set the stacking.
        /// </summary>
        protected enum ZOrder
        {
            Background = 0,
            EmbeddedPoll = 60,
            Image = 10,
            AnswerBox = 20,
            TextModePart = 30,
            TextModeMod = 40,
            TextBox = 50
        }

        /// <summary>
        /// Signature for the image request raised from DrawObject; the handler receives the image
        /// object that has no cached file yet.
        /// </summary>
        public delegate void RequestImageFromServerEventHandler(NordeDor.ElviLio.Graphics.Image img);

        /// <summary>
        /// Raised before an uncached image is drawn; with no subscriber the image is drawn from
        /// whatever FilePath it already holds.
        /// </summary>
        public event RequestImageFromServerEventHandler RequestImageFromServer;

        public delegate void AnimationListChangedEventHandler();
        /// <summary>
        /// Raised by UpdateAnimationList; nothing happens when no handler is attached.
        /// </summary>
        public event AnimationListChangedEventHandler AnimationListChanged;

        /// <summary>
        /// Current tool state for this box. Its drawingColor gives the full-panel text colour and
        /// removeEmbeddedPage resets its web panel.
        /// </summary>
        public clsDrawingTool localTool = new clsDrawingTool();
        /// <summary>
        /// Scratch text box used by GetTextFromAnimation to build a partial paragraph view; its
        /// Xaml is overwritten on each call.
        /// </summary>
        protected NordeDorRichTextBox AnimationTextBox = new NordeDorRichTextBox();
        public enum LineType { Solid, Dashed };
        public static NordeDor.Common.UserInfo m_User;
        /// <summary>
        /// Layout basis: objects are scaled to a 1024 by 768 page at 96 DPI, the WPF
        /// device-independent unit.
        /// </summary>
        public const int DEFAULT_DPI = 96;
        public const int DEFAULT_WIDTH = 1024;
        public const int DEFAULT_HEIGHT = 768;
        /// <summary>
        /// Pixel width used by movePointer to shift the pointer position when the page is scaled.
        /// </summary>
        public const int CURSOR_WIDTH = 32;
        /// <summary>
        /// Cap on registered text boxes checked by DrawTextBox; also reused as the side length of
        /// the probe bitmap in the dpi property.
        /// </summary>
        protected const int MAX_NUM_TEXTBOXES = 100;

        /// <summary>
        /// Public alias of MyCanvas, set in InitAndAddHandlers.
        /// </summary>
        public InkCanvas InboxCanvas;
        private System.Windows.Controls.Label pageNumLabel;
        private System.Windows.Controls.Label userNameLabel;
        private System.Windows.Controls.Label timeStampLabel;
        public Commands.Pointer ActivePointerCMD;
        public clsScroll dScroll;
        /// <summary>
        /// Both adorner fields stay null until MyCanvas_Loaded runs and are cleared again by
        /// CleanUpForDisposal; every drawing helper except InitGPCircle checks for null first.
        /// </summary>
        protected AdornerLayer m_CanvasAdornerLayer;
        protected InkCanvasAdorner m_CanvasAdorner;
        /// <summary>
        /// Next creation sequence number; incremented on each registration and reset to 0 by cls.
        /// </summary>
        protected int creationOrderIndex;
        private int _iPageNo;
        private bool _bIgnoreAnimationIndex;
        /// <summary>
        /// WinForms browser hosted on the canvas; removeEmbeddedPage disposes it and nulls both
        /// fields, which isBrowserShown and webBrowserLocation rely on.
        /// </summary>
        protected System.Windows.Forms.Integration.WindowsFormsHost EmbeddedPageHost;
        protected System.Windows.Forms.WebBrowser EmbeddedPage;
        /// <summary>
        /// Count of registered rich text boxes: raised by addElementToList, lowered (not below
        /// zero) by removeElementFromList, reset by cls, and compared with MAX_NUM_TEXTBOXES in
        /// DrawTextBox.
        /// </summary>
        protected int numberOfTextBoxes;
        public int PageToChangeTo;
        public LineType straightLineType;
        protected bool b_PreviewAnimations;
        /// <summary>
        /// Holds the deserialized pen strokes only while DrawStroke runs; set back to null after
        /// they are added to the canvas.
        /// </summary>
        private StrokeCollection tempStrokes;
        /// <summary>
        /// Background image ID that cls redraws after clearing; Guid.Empty means no background.
        /// </summary>
        protected Guid backgroundID;
        protected bool b_DontSelect;
        protected bool b_SelectionChanged;
        /// <summary>
        /// The two page-sized text boxes, one for instructor text and one for student text. They
        /// are created at construction, marked non-removable, and only emptied by cls.
        /// </summary>
        internal NordeDorRichTextBox fullScreenTextBoxMod;
        internal NordeDorRichTextBox fullScreenTextBoxPart;

        private Size _szSessionSize = new Size(DEFAULT_WIDTH, DEFAULT_HEIGHT);
        /// <summary>
        /// Zoom in percent; 100 means no scaling.
        /// </summary>
        private double _Zoom = 100;
        protected static bool b_UseName = false;
        /// <summary>
        /// Username and formatted timestamp received before the adorner existed; MyCanvas_Loaded
        /// draws them once both are set and then empties them.
        /// </summary>
        private string m_userNameLocal = "";
        private string m_timeStampLocal = "";
        /// <summary>
        /// Static, so the missing-background warning is shown at most once per process across every
        /// box, whether the folder or the file is missing.
        /// </summary>
        private static bool _bHasSeenWarning = false;

        /// <summary>
        /// Maps each drawn object ID to its creation sequence number. It doubles as the duplicate
        /// guard: addElementToList and addStrokeToList skip any ID already present.
        /// </summary>
        protected Dictionary<Guid, int> creationOrderDictionary = new Dictionary<Guid, int>();
        /// <summary>
        /// Object IDs whose animation steps no longer drive their display: deleted objects and
        /// animated text boxes edited after their last step.
        /// </summary>
        protected List<Guid> IgnoreAnimationList = new List<Guid>();
        private List<DependencyObject> hitResultsList = new System.Collections.Generic.List<DependencyObject>();
        /// <summary>
        /// Table ID string to every grid line stroke of that table, so a delete can remove the
        /// whole table at once.
        /// </summary>
        protected Dictionary<string, StrokeCollection> customStrokes = new Dictionary<string, StrokeCollection>();
        /// <summary>
        /// A value of (0,0) means the screen DPI has not been measured yet; the dpi property fills
        /// it on first use.
        /// </summary>
        private System.Windows.Point _dpi = new System.Windows.Point(0, 0);

        /// <summary>
        /// Keys for the extended properties stored on each stroke: the owning object ID string, the
        /// ObjectType as an int, and the user type.
        /// </summary>
        protected Guid g_UniqueID = new Guid("{CF49B962-80AA-42a7-A592-6F59855DBA54}");
        protected Guid g_OTypeID = new Guid("{8BB11F9F-6829-46cb-81CA-55B2D3FD813C}");
        protected Guid g_UTypeID = new Guid("{CE04D62C-C18D-4c45-81EE-75058F199650}");
        /// <summary>
        /// Fixed UniqueIDs given to the instructor and student full-panel text boxes, used by edits
        /// and deletes to recognise them.
        /// </summary>
        protected Guid g_TextModeModID = new Guid("{051C879E-A926-43e5-94EE-40EBF561A093}");
        protected Guid g_TextModePartID = new Guid("{60E73A5C-C086-4d4d-BC0A-D6E93EA8FC25}");
        protected Guid g_ControlID = new Guid("{E214214D-6DE3-41b9-9711-F38D61EBD2D5}");

        protected UTF8Encoding utf8 = new UTF8Encoding();

        protected ObjectUserType m_UserType = ObjectUserType.Instructor;
        protected bool b_ShowUsernames = true;
        protected bool b_ShowPageNumber = true;
        public bool DispMod = true;
        public bool DispPart = true;
        public bool DispBack = true;

        /// <summary>
        /// Values stored as ints under g_OTypeID on strokes; DrawStroke writes InkStroke and table
        /// lines write Table.
        /// </summary>
        public enum ObjectType { InkStroke, Control, Table, WebPanel, AnswerBox, HIDDEN_OBJECT, WINDOW, GROUP };

        /// <summary>
        /// MyBoxType is assigned before InitAndAddHandlers because the full-panel text boxes
        /// created there copy it into OwnerType.
        /// </summary>
        public BaseBox(BoxType theType)
        {
            this.MyBoxType = theType;
            InitializeComponent();
            InitAndAddHandlers();
        }

        /// <summary>
        /// The username flag is set before handlers are attached so MyCanvas_Loaded sees it when it
        /// decides whether to draw pending name text.
        /// </summary>
        public BaseBox(BoxType theType, bool bShowUserIDs)
        {
            this.MyBoxType = theType;
            InitializeComponent();
            b_ShowUsernames = bShowUserIDs;
            InitAndAddHandlers();
        }

        /// <summary>
        /// Fits an oversize page into the default layout. When either side reaches the default, the
        /// side that exceeds it by more sets the factor, then resizeSuggestion multiplies it;
        /// otherwise the factor is 1 and the suggestion is ignored. Example: 2048 by 768 gives
        /// width ratio 2 against height ratio 1, so scaleF is 1024/2048 = 0.5, and with a
        /// suggestion of 0.9 it becomes 0.45; 800 by 600 gives 1. sz is read only.
        /// </summary>
        protected static void findScaleFactorHelper(ref Size sz, ref double scaleF, double resizeSuggestion)
        {
            if (sz.Width >= DEFAULT_WIDTH || sz.Height >= DEFAULT_HEIGHT)
            {
                if (sz.Width / DEFAULT_WIDTH > sz.Height / DEFAULT_HEIGHT)
                {
                    scaleF = DEFAULT_WIDTH / sz.Width;
                }
                else
                {
                    scaleF = DEFAULT_HEIGHT / sz.Height;
                }
                scaleF = scaleF * resizeSuggestion;
                return;
            }
            scaleF = 1;
        }

        /// <summary>
        /// The new value is stored before the refresh, so it is kept even when the refresh throws;
        /// the exception is only logged.
        /// </summary>
        public bool ShowUserIDs
        {
            get { return b_ShowUsernames; }
            set
            {
                try
                {
                    b_ShowUsernames = value;
                    dScroll.refresh();
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
            }
        }

        public int ActivePage
        {
            get { return dScroll.activePage; }
        }

        public int PageNo
        {
            get { return _iPageNo; }
            set { _iPageNo = value; }
        }

        public Size sessionSize
        {
            get { return _szSessionSize; }
            set { _szSessionSize = value; }
        }

        /// <summary>
        /// True when any element or stroke is selected on the canvas.
        /// </summary>
        public bool hasSelection
        {
            get
            {
                if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0)
                {
                    return true;
                }
                return false;
            }
        }

        public BoxType MyBoxType { get; set; }

        public virtual ObjectUserType userType
        {
            get { return m_UserType; }
            set { m_UserType = value; }
        }

        /// <summary>
        /// The getter returns the stored percentage, while getZoom reads the value back from the
        /// canvas transform.
        /// </summary>
        public double Zoom
        {
            get { return _Zoom; }
            set
            {
                _Zoom = value;
                setZoom(value);
            }
        }

        public NordeDorInkCanvas MyInkCanvas
        {
            get { return MyCanvas; }
        }

        /// <summary>
        /// Position in the current page's AnimationList reached so far; cls sets -1 so the first
        /// advance moves it to 0.
        /// </summary>
        public int AnimationIndex { get; internal set; }

        public bool IgnoreAnimationIndex
        {
            get { return _bIgnoreAnimationIndex; }
            set { _bIgnoreAnimationIndex = value; }
        }

        /// <summary>
        /// True when set explicitly, or when outside a session, not previewing animations and not a
        /// print box. In that case UpdateAnimations treats every step on the page as reached.
        /// </summary>
        protected virtual bool IsIgnoringAnimationIndex
        {
            get
            {
                return _bIgnoreAnimationIndex || (!dScroll.InSession && !b_PreviewAnimations && MyBoxType != BoxType.PrintBox);
            }
        }

        /// <summary>
        /// Without an adorner the number is neither drawn nor stored; MyCanvas_Loaded draws PageNo
        /// later for projector boxes only.
        /// </summary>
        protected void drawPageNumber(int pageNo)
        {
            try
            {
                if (m_CanvasAdorner != null)
                {
                    m_CanvasAdorner.PageNumber = pageNo;
                    m_CanvasAdorner.InvalidateVisual();
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Does nothing for an empty name or when usernames are hidden. Before the canvas loads,
        /// the name is kept in m_userNameLocal for MyCanvas_Loaded.
        /// </summary>
        protected void drawUsername(string username)
        {
            try
            {
                if (!string.IsNullOrEmpty(username) && b_ShowUsernames)
                {
                    if (m_CanvasAdorner != null)
                    {
                        m_CanvasAdorner.Username = username;
                        m_CanvasAdorner.DrawUsername = true;
                        m_CanvasAdorner.InvalidateVisual();
                    }
                    else
                    {
                        m_userNameLocal = username;
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Parses the text as a date and shows it as short date plus short time in local time. Text
        /// that does not parse throws inside the try and is only logged. Before the adorner exists
        /// the formatted text is stored, and MyCanvas_Loaded passes it back through here, parsing
        /// it again.
        /// </summary>
        protected void DrawTimeStampOnCanvas(string timestamp)
        {
            try
            {
                if (!string.IsNullOrEmpty(timestamp) && b_ShowUsernames)
                {
                    // Converting to universal and back yields a Local-kind value, so the displayed
                    // time is in this machine's time zone.
                    DateTime time = DateTime.Parse(timestamp).ToUniversalTime().ToLocalTime();
                    timestamp = time.ToShortDateString() + " " + time.ToShortTimeString();
                    if (m_CanvasAdorner != null)
                    {
                        m_CanvasAdorner.TimeStamp = timestamp;
                        m_CanvasAdorner.InvalidateVisual();
                    }
                    else
                    {
                        m_timeStampLocal = timestamp;
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Chooses the drawing method from MyType and casts to the matching class; a type with no
        /// case is ignored. The casts rely on MyType agreeing with the object's runtime class.
        /// </summary>
        public virtual void DrawObject(GraphicsObject o)
        {
            switch (o.MyType)
            {
                case NordeDorType.Pen:
                    DrawStroke((NordeDor.ElviLio.Graphics.Pen)o);
                    break;
                case NordeDorType.RichText:
                    RichText richText = (RichText)o;
                    DrawTextBox(ref richText);
                    break;
                case NordeDorType.Image:
                    NordeDor.ElviLio.Graphics.Image image = (NordeDor.ElviLio.Graphics.Image)o;
                    // The request is raised first and DrawImage then runs at once, using whatever
                    // file path the image holds at that moment.
                    if (!image.IsCached && RequestImageFromServer != null)
                    {
                        RequestImageFromServer(image);
                    }
                    DrawImage(image);
                    break;
                case NordeDorType.Table:
                    NordeDor.ElviLio.Graphics.Table table = (NordeDor.ElviLio.Graphics.Table)o;
                    DrawTable(ref table);
                    break;
                case NordeDorType.AnswerBox:
                    NordeDor.ElviLio.Graphics.AnswerBox answerBox = (NordeDor.ElviLio.Graphics.AnswerBox)o;
                    DrawAnswerBox(ref answerBox);
                    break;
                case NordeDorType.Link:
                    Link link = (Link)o;
                    DrawHyperText(ref link);
                    break;
                case NordeDorType.EditObj:
                    EditObj editObj = (EditObj)o;
                    // Removable edits update the two full-panel text boxes through
                    // DrawRemovableEdit; every other edit moves, resizes or rewrites ordinary
                    // objects.
                    if (editObj.isRemovable)
                    {
                        DrawRemovableEdit(editObj);
                        break;
                    }
                    DrawEditObj(ref editObj);
                    break;
                case NordeDorType.DelObj:
                    DelObj delObj = (DelObj)o;
                    DrawDelObj(ref delObj);
                    break;
                case NordeDorType.ClrObj:
                    // A clear object empties the whole page and resets animation and
                    // creation-order state.
                    cls();
                    break;
                case NordeDorType.TimeStamp:
                    TimeStamp timeStamp = (TimeStamp)o;
                    DrawTimeStamp(ref timeStamp);
                    break;
                case NordeDorType.EmbeddedPoll:
                    NordeDorEmbeddedPoll poll = (NordeDorEmbeddedPoll)o;
                    DrawEmbeddedPoll(ref poll);
                    break;
                case NordeDorType.AdvanceAnimation:
                    DrawAdvanceAnimation(o as AdvanceAnimation);
                    break;
            }
        }

        /// <summary>
        /// Advances and draws in one call; the second overload can suppress the drawing.
        /// </summary>
        protected virtual void DrawAdvanceAnimation(AdvanceAnimation aa)
        {
            DrawAdvanceAnimation(aa, false);
        }

        /// <summary>
        /// AnimationIndex first grows by one, then jumps to the list position of the step whose UID
        /// matches, unless that step's object is being ignored. Example: with the index at 2 and
        /// the matching step at position 5 it ends at 5; with no match it ends at 3 and nothing is
        /// drawn.
        /// </summary>
        protected virtual void DrawAdvanceAnimation(AdvanceAnimation aa, bool SuppressDraw)
        {
            Page currPage = dScroll.CurrentPage;
            AnimationIndex += 1;
            for (int i = 0; i < currPage.AnimationCount; i++)
            {
                NordeDor.ElviLio.Graphics.Animation animation = currPage.AnimationList[i];
                if (animation.UID == aa.AnimationGuid && IgnoreAnimationList != null && !IgnoreAnimationList.Contains(animation.ObjectID))
                {
                    AnimationIndex = i;
                    if (!SuppressDraw)
                    {
                        DrawAnimation(animation);
                    }
                    return;
                }
            }
        }

        protected virtual List<NordeDor.ElviLio.Graphics.Animation> GetAnimationsForObject(Guid objId)
        {
            return GetAnimationsForObject(objId, dScroll.CurrentPage);
        }

        /// <summary>
        /// Returns the object's steps in page order; the list is empty when the object has none.
        /// </summary>
        protected List<NordeDor.ElviLio.Graphics.Animation> GetAnimationsForObject(Guid objId, Page currPage)
        {
            List<NordeDor.ElviLio.Graphics.Animation> animations = new List<NordeDor.ElviLio.Graphics.Animation>();
            foreach (NordeDor.ElviLio.Graphics.Animation animation in currPage.AnimationList)
            {
                if (animation.ObjectID == objId)
                {
                    animations.Add(animation);
                }
            }
            return animations;
        }

        /// <summary>
        /// Reads the pen's serialized ink into strokes, tags and registers each one, then scales
        /// them to the local page and adds them to the canvas. Any failure is logged and the
        /// remaining strokes are not added.
        /// </summary>
        protected void DrawStroke(NordeDor.ElviLio.Graphics.Pen pen)
        {
            System.Windows.Point s = GetScaleNoDPI(pen);
            try
            {
                using (MemoryStream ms = new MemoryStream(pen.ByteData))
                {
                    tempStrokes = new StrokeCollection(ms);
                    foreach (System.Windows.Ink.Stroke stroke in tempStrokes)
                    {
                        // Pen width uses the horizontal page factor. Example: a sender page 2048
                        // wide gives s.X 0.5, so a width of 4 becomes 2.
                        stroke.DrawingAttributes.Width = stroke.DrawingAttributes.Width * s.X;
                        // Ellipse tips copy the scaled width into the height so they stay round;
                        // other tips scale their height by the vertical factor.
                        if (stroke.DrawingAttributes.StylusTip == StylusTip.Ellipse)
                        {
                            stroke.DrawingAttributes.Height = stroke.DrawingAttributes.Width;
                        }
                        else
                        {
                            stroke.DrawingAttributes.Height = stroke.DrawingAttributes.Height * s.Y;
                        }
                        // Every stroke in the pen gets the same ID, type and user type, which
                        // deletes and edits later match against; addStrokeToList reads the ID back
                        // as a string to build its key.
                        stroke.AddPropertyData(g_UniqueID, pen.UID);
                        stroke.AddPropertyData(g_OTypeID, (int)ObjectType.InkStroke);
                        stroke.AddPropertyData(g_UTypeID, pen.theUserType);
                        // Only the first stroke of the pen registers a creation order entry, since
                        // later ones find the ID already present.
                        addStrokeToList(stroke);
                    }

                    Matrix scaleMatrix = new Matrix();
                    scaleMatrix.Scale(s.X, s.Y);
                    // The point transform leaves stylus tips alone because the tip sizes were
                    // already scaled above.
                    tempStrokes.Transform(scaleMatrix, false);
                    // The canvas's default highlighter flag is cleared only while these strokes
                    // are added and then restored, so the user's highlighter setting is unchanged
                    // afterwards.
                    if (MyCanvas.DefaultDrawingAttributes.IsHighlighter)
                    {
                        MyCanvas.DefaultDrawingAttributes.IsHighlighter = false;
                        MyCanvas.Strokes.Add(tempStrokes);
                        MyCanvas.DefaultDrawingAttributes.IsHighlighter = true;
                    }
                    else
                    {
                        MyCanvas.Strokes.Add(tempStrokes);
                    }
                    tempStrokes = null;
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Moves one object to a given step: its AnimationIndex becomes the step's position in the
        /// object's own list, rich text boxes get the text for that step, and images become
        /// visible.
        /// </summary>
        protected virtual void DrawAnimation(NordeDor.ElviLio.Graphics.Animation ani, IAnimatable obj)
        {
            if (obj != null && ani != null)
            {
                INordeDorControl control = obj as INordeDorControl;
                try
                {
                    obj.AnimationIndex = obj.AnimationList.IndexOf(ani);
                    if (control is NordeDorRichTextBox)
                    {
                        NordeDorRichTextBox rtb = control as NordeDorRichTextBox;
                        rtb.Xaml = GetTextFromAnimation(rtb.AnimationIndex, rtb.AnimationList);
                    }
                    else if (control is NordeDorImage)
                    {
                        ((UIElement)control).Visibility = Visibility.Visible;
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                finally
                {
                    // The control is selectable only at its last step. Example: with three steps,
                    // index 2 makes it selectable and index 1 does not.
                    control.Selectable = obj.AnimationIndex >= obj.AnimationList.Count - 1;
                }
            }
            else
            {
                Log.WriteError("Object or Animation were null");
            }
        }

        /// <summary>
        /// Builds the text shown at a given step. For paragraph steps it loads the step's Xaml into
        /// the scratch box and removes every animatable paragraph not revealed by steps 0 to index.
        /// Example: at index 1, with steps revealing paragraphs 0 and 2, paragraphs 1 and 3 are
        /// removed. Other step types return their Xaml unchanged.
        /// </summary>
        protected string GetTextFromAnimation(int index, List<NordeDor.ElviLio.Graphics.Animation> AllAnimations)
        {
            // Undo history is switched off on the scratch box before its contents are replaced.
            AnimationTextBox.UndoLimit = 0;
            string xaml = string.Empty;
            NordeDor.ElviLio.Graphics.Animation current = AllAnimations[index];
            if (current.AnimationType == AnimationType.Paragraph)
            {
                try
                {
                    AnimationTextBox.BeginChange();
                    AnimationTextBox.Xaml = current.Xaml;
                    List<int> shownParagraphs = new List<int>();
                    int parIndex = 0;
                    // Collects the paragraph numbers of every step up to and including index,
                    // stopping at the end of the list.
                    for (; parIndex <= index && parIndex < AllAnimations.Count; parIndex++)
                    {
                        shownParagraphs.Add(AllAnimations[parIndex].Paragraph);
                    }
                    parIndex = 0;
                    // Hidden paragraphs are only collected during the walk so the crawler can
                    // still step from each paragraph to the next; they are removed afterwards.
                    List<TextElement> hiddenElements = new List<TextElement>();
                    TextElement par = AnimationHelper.AnimationCrawler_FirstAnimatablePar(AnimationTextBox.Document);
                    while (par != null)
                    {
                        if (!shownParagraphs.Contains(parIndex))
                        {
                            hiddenElements.Add(par);
                        }
                        // Walks paragraphs at the current step's ordered level; parIndex counts
                        // them in document order to compare with the revealed numbers.
                        par = AnimationHelper.AnimationCrawler_NextAnimatablePar(par, current.OrderedLevel);
                        parIndex++;
                    }
                    foreach (TextElement element in hiddenElements)
                    {
                        if (element is Block)
                        {
                            ((Block)element).SiblingBlocks.Remove(element as Block);
                        }
                        else if (element is ListItem)
                        {
                            ListItem item = element as ListItem;
                            System.Windows.Documents.List list = item.List;
                            // When this item is the list's only one, the whole list is removed
                            // from its parent blocks before the item is removed.
                            if (list.ListItems.Count == 1)
                            {
                                list.SiblingBlocks.Remove(list);
                            }
                            list.ListItems.Remove(item);
                        }
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                finally
                {
                    // EndChange runs even after an error so the BeginChange above is always
                    // balanced.
                    AnimationTextBox.EndChange();
                }
                xaml = AnimationTextBox.Xaml;
            }
            else
            {
                xaml = current.Xaml;
            }
            return xaml;
        }

        protected virtual void UpdateAnimations()
        {
            UpdateAnimations(dScroll.CurrentPage);
        }

        /// <summary>
        /// Recomputes every object's step from the page list. Steps up to AnimationIndex (or all
        /// when ignoring the index) are grouped by object, and each object is set to its count
        /// minus one. Example: page list A, B, A, C with AnimationIndex 2 gives A step 1 and B step
        /// 0, while C is untouched.
        /// </summary>
        protected virtual void UpdateAnimations(Page currPage)
        {
            var animationCounts = currPage.AnimationList
                .Where(a => IsIgnoringAnimationIndex || currPage.AnimationList.IndexOf(a) <= AnimationIndex)
                .GroupBy(a => a.ObjectID)
                .Select(g => new { ID = g.Key, Count = g.Count() });
            foreach (var entry in animationCounts)
            {
                // Objects on the ignore list keep their current display.
                if (!IgnoreAnimationList.Contains(entry.ID))
                {
                    INordeDorControl control = GetControl(entry.ID);
                    if (control != null)
                    {
                        if (control is IAnimatable)
                        {
                            IAnimatable animatable = control as IAnimatable;
                            animatable.AnimationIndex = entry.Count - 1;
                            // Drawing happens only when the computed step exists in the object's
                            // own list.
                            if (animatable.AnimationList.Count > 0 && animatable.AnimationIndex < animatable.AnimationList.Count)
                            {
                                DrawAnimation(animatable.AnimationList[animatable.AnimationIndex], animatable);
                            }
                        }
                        else
                        {
                            Log.WriteError("control is not animatable");
                        }
                    }
                    else
                    {
                        Log.WriteError("no control with that ID");
                    }
                }
            }
        }

        /// <summary>
        /// Looks up the object's control on the canvas; a missing or non-animatable control arrives
        /// as null and is logged by the overload.
        /// </summary>
        public virtual void DrawAnimation(NordeDor.ElviLio.Graphics.Animation ani)
        {
            DrawAnimation(ani, GetControl(ani.ObjectID) as IAnimatable);
        }

        /// <summary>
        /// Linear scan of canvas children; returns the first control with the ID, or null.
        /// </summary>
        public INordeDorControl GetControl(Guid id)
        {
            foreach (INordeDorControl control in MyCanvas.Children.OfType<INordeDorControl>())
            {
                if (control.UniqueID == id)
                {
                    return control;
                }
            }
            return null;
        }

        /// <summary>
        /// Clears the page for a new set of content. Children are walked from the end so removals
        /// do not shift entries not yet visited. Non-removable controls, which are the two
        /// full-panel text boxes, stay on the canvas and are only emptied. Other non-NordeDor
        /// children are removed directly.
        /// </summary>
        public virtual void cls()
        {
            // Each step has its own try so one failure does not stop the remaining clean-up.
            try
            {
                try
                {
                    // Walks backwards so removing a child does not shift the indexes still to be
                    // visited.
                    for (int i = MyCanvas.Children.Count - 1; i >= 0; i--)
                    {
                        try
                        {
                            UIElement element = MyCanvas.Children[i];
                            if (element is INordeDorControl)
                            {
                                if (((INordeDorControl)element).Removable)
                                {
                                    removeElementFromList(element);
                                }
                            }
                            else
                            {
                                MyCanvas.Children.Remove(element);
                            }
                        }
                        catch (Exception e)
                        {
                            Log.WriteException(e);
                        }
                    }
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                try
                {
                    MyCanvas.Strokes.Clear();
                    customStrokes.Clear();
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                // A missing full-panel box is created again; an existing one keeps its place and
                // is only emptied.
                if (fullScreenTextBoxMod == null)
                {
                    CreateFullSizeTextBox(true);
                }
                else
                {
                    clearTextBox(fullScreenTextBoxMod);
                }
                if (fullScreenTextBoxPart == null)
                {
                    CreateFullSizeTextBox(false);
                }
                else
                {
                    clearTextBox(fullScreenTextBoxPart);
                }
                try
                {
                    hidePointer();
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                try
                {
                    removeEmbeddedPage();
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                // The background is first reset to white so a page without a background image, or
                // whose image fails to load, does not show the previous one.
                MyCanvas.Background = Brushes.White;
                if (this.GetType() != typeof(SearchBox))
                {
                    DrawBackground(backgroundID);
                }
                if (m_CanvasAdorner != null)
                {
                    m_CanvasAdorner.DrawUsername = false;
                }
                // -1 means no step reached; the next DrawAdvanceAnimation raises it to 0.
                AnimationIndex = -1;
                IgnoreAnimationList.Clear();
                creationOrderIndex = 0;
                creationOrderDictionary.Clear();
                // A fresh dictionary replaces the cleared one; later registrations use the new
                // instance.
                creationOrderDictionary = new Dictionary<Guid, int>();
                numberOfTextBoxes = 0;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
            // Runs outside the try so the control is repainted even when clearing failed.
            this.InvalidateVisual();
        }

        /// <summary>
        /// Clear objects handled here follow the same path as the ClrObj case in DrawObject.
        /// </summary>
        internal virtual void DrawClrObj(ClrObj o)
        {
            cls();
        }

        /// <summary>
        /// Empties a text box and marks it unmodified and saved. Dropping the undo limit to zero
        /// and back to -1 discards the undo history gathered before the clear.
        /// </summary>
        internal virtual void clearTextBox(NordeDorRichTextBox dyTextBox)
        {
            dyTextBox.ResizeIsOn = true;
            dyTextBox.ClearText();
            dyTextBox.isModified = false;
            dyTextBox.HasBeenSaved = true;
            dyTextBox.UndoLimit = 0;
            dyTextBox.UndoLimit = -1;
        }

        private void InitAndAddHandlers()
        {
            // The thread is registered with TextBoxCache before the two full-panel boxes below are
            // taken from it.
            TextBoxCache.RegisterThread();
            CreateFullSizeTextBox(true);
            CreateFullSizeTextBox(false);
            pageNumLabel = new System.Windows.Controls.Label();
            userNameLabel = new System.Windows.Controls.Label();
            timeStampLabel = new System.Windows.Controls.Label();
            // Runs before the canvas has loaded, while the adorner is still null.
            drawPageNumber(1);
            MyCanvas.Loaded += new RoutedEventHandler(MyCanvas_Loaded);
            // Ink smoothing and pressure defaults come from the static WPFInbox settings at
            // construction; later changes to those settings do not reach this canvas here.
            MyCanvas.DefaultDrawingAttributes.FitToCurve = WPFInbox.RealTimeSmoothing;
            MyCanvas.DefaultDrawingAttributes.IgnorePressure = WPFInbox.IgnorePressure;
            this.localTool.currentTool = toolType.PenTool;
            InboxCanvas = MyCanvas;
        }

        /// <summary>
        /// Detaches the adorner and the Loaded handler; afterwards the pointer, name and page
        /// number helpers do nothing because the adorner is null.
        /// </summary>
        public virtual void CleanUpForDisposal()
        {
            if (m_CanvasAdorner != null)
            {
                m_CanvasAdornerLayer.Remove(m_CanvasAdorner);
                m_CanvasAdorner.CleanUpForDisposal();
                m_CanvasAdorner = null;
            }
            MyCanvas.Loaded -= MyCanvas_Loaded;
        }

        /// <summary>
        /// Hook called for each rich text box removed and returned to the cache; empty here.
        /// </summary>
        protected virtual void RemoveHandlers(NordeDorRichTextBox rtb)
        {
        }

        /// <summary>
        /// Builds one full-panel text box: any existing box of that kind is removed first, a box is
        /// taken from the cache, sized to the page, made non-removable and given its fixed ID and
        /// user type. The instructor box sits above the student box.
        /// </summary>
        protected virtual void CreateFullSizeTextBox(bool isMod)
        {
            NordeDorRichTextBox fullScreenTextBox = isMod ? fullScreenTextBoxMod : fullScreenTextBoxPart;
            try
            {
                if (fullScreenTextBox != null && MyCanvas.Children.Contains(fullScreenTextBox))
                {
                    removeElementFromList(fullScreenTextBox);
                }
                fullScreenTextBox = TextBoxCache.GetTextBox();
                fullScreenTextBox.Background = Brushes.Transparent;
                fullScreenTextBox.BorderBrush = null;
                fullScreenTextBox.Height = DEFAULT_HEIGHT;
                fullScreenTextBox.Width = DEFAULT_WIDTH;
                fullScreenTextBox.SetValue(InkCanvas.TopProperty, 0.0);
                fullScreenTextBox.SetValue(InkCanvas.LeftProperty, 0.0);
                
                fullScreenTextBox.Removable = false;
                fullScreenTextBox.Resized = true;
                fullScreenTextBox.IsFullPanel = true;
                fullScreenTextBox.OwnerType = this.MyBoxType;
                MyCanvas.Children.Add(fullScreenTextBox);
                // Size is set again after the box is on the canvas so its margins are subtracted.
                // Example: margins of 5 on each side give 1014 by 758.
                fullScreenTextBox.Height = DEFAULT_HEIGHT - (fullScreenTextBox.Margin.Top + fullScreenTextBox.Margin.Bottom);
                fullScreenTextBox.Width = DEFAULT_WIDTH - (fullScreenTextBox.Margin.Left + fullScreenTextBox.Margin.Right);
                Canvas.SetZIndex(fullScreenTextBox, isMod ? (int)ZOrder.TextModeMod : (int)ZOrder.TextModePart);
                BrushConverter bc = new BrushConverter();
                // Only a named tool colour is applied as the text colour, by converting its name
                // through BrushConverter; other colours leave the default foreground.
                if (localTool.drawingColor.IsNamedColor)
                {
                    fullScreenTextBox.Foreground = (Brush)bc.ConvertFromString(localTool.drawingColor.Name);
                }
                fullScreenTextBox.UniqueID = isMod ? g_TextModeModID : g_TextModePartID;
                fullScreenTextBox.UserType = isMod ? ObjectUserType.Instructor : ObjectUserType.Students;
            }
            catch (Exception e)
            {
                NordeDor.Common.Log.WriteException(e);
                System.Windows.MessageBox.Show("Error creating Full Size Rich Text Box");
            }
            finally
            {
                // The field is assigned in finally, whether or not configuration completed.
                if (isMod)
                {
                    fullScreenTextBoxMod = fullScreenTextBox;
                }
                else
                {
                    fullScreenTextBoxPart = fullScreenTextBox;
                }
            }
        }

        /// <summary>
        /// The adorner layer can only be fetched once the canvas is in the visual tree, so the
        /// overlay adorner is created here rather than in the constructor.
        /// </summary>
        private void MyCanvas_Loaded(object sender, RoutedEventArgs e)
        {
            m_CanvasAdornerLayer = AdornerLayer.GetAdornerLayer(MyCanvas);
            m_CanvasAdorner = new InkCanvasAdorner(MyCanvas);
            m_CanvasAdornerLayer.Add(m_CanvasAdorner);
            MyCanvas.setCanvasAdorner();
            MyCanvas.g_UserType = g_UTypeID;
            MyCanvas.UserType = userType;
            MyCanvas.AllowDrop = true;
            // Pending text is drawn only when both the name and the timestamp were stored; a lone
            // pending name stays stored.
            if (b_ShowUsernames && !string.IsNullOrEmpty(m_userNameLocal) && !string.IsNullOrEmpty(m_timeStampLocal))
            {
                drawUsername(m_userNameLocal);
                DrawTimeStampOnCanvas(m_timeStampLocal);
                m_userNameLocal = string.Empty;
                m_timeStampLocal = string.Empty;
            }
            if (MyBoxType == BoxType.ProjectorMode)
            {
                drawPageNumber(PageNo);
            }
        }

        public NordeDor.ElviLio.Enums.CUserType DClassUserType { get; set; }

        /// <summary>
        /// Inverse of setZoom. Example: at 120 DPI, setZoom(100) sets a scale of 0.8, and getZoom
        /// returns round(0.8 * 100 * 120 / 96) = 100. Without a ScaleTransform it returns 100.
        /// </summary>
        public int getZoom()
        {
            ScaleTransform zoomTransform = MyCanvas.RenderTransform as ScaleTransform;
            return zoomTransform == null ? 100 : (int)Math.Round(zoomTransform.ScaleX * 100 * dpi.X / DEFAULT_DPI);
        }

        /// <summary>
        /// Applies the zoom as a render transform corrected for screen DPI, centred at the top-left
        /// corner so content grows right and down. Example: 150 percent at 96 DPI gives a scale of
        /// 1.5.
        /// </summary>
        public void setZoom(double zoomLevel)
        {
            try
            {
                ScaleTransform zoomTransform = new ScaleTransform(zoomLevel / 100 * DEFAULT_DPI / dpi.X, zoomLevel / 100 * DEFAULT_DPI / dpi.X);
                zoomTransform.CenterX = 0;
                zoomTransform.CenterY = 0;
                MyCanvas.RenderTransform = zoomTransform;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Removes the objects named in the delete. For each ID it adds the object to the ignore
        /// list, takes the first matching stroke (or all lines of a table) and the first matching
        /// control. Removal happens after both scans because changing Strokes or Children inside
        /// their own foreach would throw. It returns false in every case.
        /// </summary>
        protected virtual bool DrawDelObj(ref DelObj o)
        {
            try
            {
                StrokeCollection strokesToRemove = new StrokeCollection();
                List<UIElement> elementsToRemove = new List<UIElement>();
                foreach (EditDet det in o.EditList)
                {
                    IgnoreAnimationList.Add(det.ObjectID);
                    foreach (System.Windows.Ink.Stroke stroke in MyCanvas.Strokes)
                    {
                        if (DoesPropertyExist(stroke, g_UniqueID) && getUniqueIDFromStroke(stroke).Equals(det.ObjectID_String))
                        {
                            // A table's lines are all tagged with its ID, so the whole set is
                            // taken from customStrokes instead of the single stroke found.
                            if (DoesPropertyExist(stroke, g_OTypeID) && getObjectTypeFromStroke(stroke) == (int)ObjectType.Table)
                            {
                                StrokeCollection tableStrokes = customStrokes[getUniqueIDFromStroke(stroke)];
                                strokesToRemove.Add(tableStrokes);
                                break;
                            }
                            strokesToRemove.Add(stroke);
                            break;
                        }
                    }
                    foreach (UIElement element in MyCanvas.Children)
                    {
                        if (element is INordeDorControl)
                        {
                            if (((INordeDorControl)element).UniqueID.ToString().Equals(det.ObjectID_String))
                            {
                                Guid id = ((INordeDorControl)element).UniqueID;
                                // The two full-panel boxes are never removed by a delete; the
                                // break leaves them on the canvas.
                                if (id.Equals(g_TextModeModID) || id.Equals(g_TextModePartID))
                                {
                                    break;
                                }
                                elementsToRemove.Add(element);
                                break;
                            }
                        }
                    }
                }
                removeStrokesFromList(strokesToRemove);
                foreach (UIElement element in elementsToRemove)
                {
                    removeElementFromList(element);
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
            return false;
        }

        /// <summary>
        /// Lets listeners know the animation list changed; nothing happens without a subscriber.
        /// </summary>
        protected void UpdateAnimationList()
        {
            if (AnimationListChanged != null)
            {
                AnimationListChanged();
            }
        }

        /// <summary>
        /// Moves and resizes the edited objects to the edit's rectangle and applies any new text or
        /// poll settings. Old bounds come from everything found, then one matrix scales about the
        /// old top-left and translates to the new one. Example: old box at (100,100) sized 200 by
        /// 100 and new box at (150,120) sized 400 by 200 gives scale 2 about (100,100) plus an
        /// offset of (50,20).
        /// </summary>
        protected virtual void DrawEditObj(ref EditObj o)
        {
            try
            {
                StrokeCollection strokesToEdit = new StrokeCollection();
                List<UIElement> elementsToEdit = new List<UIElement>();
                System.Windows.Point s = GetScaleNoDPI(o);
                // End points are converted from ink space to device-independent pixels and then
                // corrected for this screen's DPI before page scaling.
                Point ptStart = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptStart.X), InkSpaceConversion.InkSpaceToDIP(o.ptStart.Y));
                Point ptEnd = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptEnd.X), InkSpaceConversion.InkSpaceToDIP(o.ptEnd.Y));
                ptStart.X = ptStart.X * (DEFAULT_DPI / dpi.X);
                ptStart.Y = ptStart.Y * (DEFAULT_DPI / dpi.X);
                ptEnd.X = ptEnd.X * (DEFAULT_DPI / dpi.X);
                ptEnd.Y = ptEnd.Y * (DEFAULT_DPI / dpi.X);

                foreach (EditDet det in o.EditList)
                {
                    bool foundStroke = false;
                    foreach (System.Windows.Ink.Stroke stroke in MyCanvas.Strokes)
                    {
                        if (DoesPropertyExist(stroke, g_UniqueID) && getUniqueIDFromStroke(stroke) == det.ObjectID_String)
                        {
                            strokesToEdit.Add(stroke);
                            foundStroke = true;
                            // Only a stroke tagged with a non-table type ends the search; table
                            // lines and untagged strokes let it continue, so every line of a table
                            // is collected.
                            if (DoesPropertyExist(stroke, g_OTypeID) && getObjectTypeFromStroke(stroke) != (int)ObjectType.Table)
                            {
                                break;
                            }
                        }
                    }
                    // Controls are searched only when no stroke carries the ID.
                    if (!foundStroke)
                    {
                        foreach (UIElement element in MyCanvas.Children)
                        {
                            INordeDorControl control = element as INordeDorControl;
                            // An ID string that is not a valid Guid throws and ends the whole edit
                            // in the outer catch.
                            if (control != null && control.UniqueID.Equals(new Guid(det.ObjectID_String)))
                            {
                                elementsToEdit.Add(element);
                                NordeDorRichTextBox rtb = control as NordeDorRichTextBox;
                                if (rtb != null)
                                {
                                    // Text boxes without animation take the new text at once.
                                    // Animated ones take it only after all their steps are
                                    // reached, and are then ignored so later animation updates do
                                    // not overwrite the edit.
                                    if (!rtb.HasAnimation)
                                    {
                                        EditTextBox(det, rtb);
                                    }
                                    else if (AnimationsCompletedForObject(det.ObjectID))
                                    {
                                        IgnoreAnimationList.Add(det.ObjectID);
                                        EditTextBox(det, rtb);
                                    }
                                }
                                else if (control is EmbeddedPoll)
                                {
                                    EmbeddedPoll poll = control as EmbeddedPoll;
                                    // Each poll setting is applied only when the edit carries it.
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
                                }
                                break;
                            }
                        }
                    }
                }

                Rect oldBounds = BoundingBoxCalculator.GetBoundingBox(strokesToEdit, elementsToEdit);
                Rect newBounds = new Rect(new Point(ptStart.X * s.X, ptStart.Y * s.Y), new Point(ptEnd.X * s.X, ptEnd.Y * s.Y));
                double offsetX = newBounds.X - oldBounds.X;
                double offsetY = newBounds.Y - oldBounds.Y;
                double scaleX = newBounds.Width / oldBounds.Width;
                double scaleY = newBounds.Height / oldBounds.Height;
                // When both old extents are NaN the scale is forced to 1, so only the offset is
                // applied.
                if (oldBounds.Height.Equals(double.NaN) && oldBounds.Width.Equals(double.NaN))
                {
                    scaleX = 1;
                    scaleY = 1;
                }
                Matrix editTransform = Matrix.Identity;
                editTransform.ScaleAt(scaleX, scaleY, oldBounds.X, oldBounds.Y);
                editTransform.Translate(offsetX, offsetY);
                TransformStrokes(strokesToEdit, editTransform);
                TransformElements(elementsToEdit, editTransform);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        protected virtual bool AnimationsCompletedForObject(Guid ObjID)
        {
            return AnimationsCompletedForObject(ObjID, dScroll.CurrentPage);
        }

        /// <summary>
        /// True once AnimationIndex reaches the page position of the object's last step. Example:
        /// last step at position 4 gives true at index 4 and false at 3. Also true, with an error
        /// logged, when the object has no steps or its last step is not in the page list. The steps
        /// come from the one-argument GetAnimationsForObject while the position is looked up in
        /// currPage.
        /// </summary>
        protected bool AnimationsCompletedForObject(Guid ObjID, Page currPage)
        {
            List<NordeDor.ElviLio.Graphics.Animation> animations = GetAnimationsForObject(ObjID);
            if (animations.Count > 0)
            {
                NordeDor.ElviLio.Graphics.Animation lastAnimation = animations[animations.Count - 1];
                int lastIndex = currPage.AnimationList.IndexOf(lastAnimation);
                if (lastIndex != -1)
                {
                    return AnimationIndex >= lastIndex;
                }
                Log.WriteError("Animation not found");
            }
            else
            {
                Log.WriteError("no animations found in draweditobj, though rtb.animation is true");
            }
            return true;
        }

        /// <summary>
        /// Prefers the edit's Xaml; without it the RTF is loaded and the Xaml the box produces is
        /// stored back on the edit for later replays.
        /// </summary>
        protected virtual void EditTextBox(EditDet eDet, NordeDorRichTextBox rtb)
        {
            if (string.IsNullOrEmpty(eDet.Xaml))
            {
                rtb.RTF = eDet.Rtf;
                eDet.Xaml = rtb.Xaml;
                return;
            }
            rtb.Xaml = eDet.Xaml;
        }

        /// <summary>
        /// Applies a matrix to strokes while keeping pen tips their original size. Bounds include
        /// pen thickness, so tips are temporarily shrunk by the inverse of the matrix scale before
        /// measuring; the factors found are then applied to points only. A final translation aligns
        /// the top-left corner with the target. Example: a scale of 2 halves the tips during
        /// measurement.
        /// </summary>
        protected void TransformStrokes(StrokeCollection strokesToScale, Matrix Transform)
        {
            // Nothing happens for an identity matrix or a null or empty collection.
            if (Transform.IsIdentity || strokesToScale == null || strokesToScale.Count == 0)
            {
                return;
            }
            Rect oldBounds = strokesToScale.GetBounds();
            Rect newBounds = new Rect(oldBounds.TopLeft, oldBounds.BottomRight);
            newBounds.Transform(Transform);

            Matrix tipTransform = Matrix.Identity;
            tipTransform.ScaleAt(1 / Transform.M11, 1 / Transform.M22, 0, 0);
            foreach (System.Windows.Ink.Stroke stroke in strokesToScale)
            {
                stroke.DrawingAttributes.StylusTipTransform = tipTransform;
            }

            Rect tipBounds = strokesToScale.GetBounds();
            double scaleX = newBounds.Width / tipBounds.Width;
            double scaleY = newBounds.Height / tipBounds.Height;
            Matrix strokeTransform = Matrix.Identity;
            strokeTransform.ScaleAt(scaleX, scaleY, 0, 0);
            foreach (System.Windows.Ink.Stroke stroke in strokesToScale)
            {
                stroke.DrawingAttributes.StylusTipTransform = Matrix.Identity;
            }
            strokesToScale.Transform(strokeTransform, false);

            strokeTransform = Matrix.Identity;
            double offsetX = newBounds.X - strokesToScale.GetBounds().X;
            double offsetY = newBounds.Y - strokesToScale.GetBounds().Y;
            strokeTransform.Translate(offsetX, offsetY);
            strokesToScale.Transform(strokeTransform, false);
        }

        /// <summary>
        /// Moves and resizes each element by transforming its bounding box and writing back left,
        /// top, width and height; an identity matrix changes nothing.
        /// </summary>
        protected void TransformElements(IEnumerable<UIElement> elementsToScale, Matrix Transform)
        {
            if (Transform.IsIdentity)
            {
                return;
            }
            foreach (UIElement element in elementsToScale)
            {
                Rect bounds = BoundingBoxCalculator.GetBoundingBox(element);
                bounds.Transform(Transform);
                element.SetValue(InkCanvas.LeftProperty, bounds.X);
                element.SetValue(InkCanvas.TopProperty, bounds.Y);
                element.SetValue(FrameworkElement.WidthProperty, bounds.Width);
                element.SetValue(FrameworkElement.HeightProperty, bounds.Height);
            }
        }

        /// <summary>
        /// Creates an image control from the object's file, scaled from the sender's page and DPI
        /// to the local layout. Example: a 768-high page at 96 DPI on a 96 DPI screen gives a
        /// factor of 1. Animated images start hidden until DrawAnimation shows them.
        /// </summary>
        protected void DrawImage(NordeDor.ElviLio.Graphics.Image o)
        {
            Point ptStart = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptStart.X), InkSpaceConversion.InkSpaceToDIP(o.ptStart.Y));
            Point size = new Point(InkSpaceConversion.InkSpaceToDIP(o.Width), InkSpaceConversion.InkSpaceToDIP(o.Height));
            NordeDorImage img = new NordeDorImage();
            double tempHeightScale = ((double)DEFAULT_HEIGHT / (double)o.pHeight) * (double)o.DPI / dpi.X;
            double tempWidthScale = ((double)DEFAULT_WIDTH / (double)o.pWidth) * (double)o.DPI / dpi.Y;
            img.Load(o.FilePath);
            img.UniqueID = o.UniqueID;
            img.UserType = (ObjectUserType)o.theUserType;
            img.SetValue(InkCanvas.LeftProperty, ptStart.X * tempHeightScale);
            img.SetValue(InkCanvas.TopProperty, ptStart.Y * tempWidthScale);
            img.Width = size.X * tempHeightScale;
            img.Height = size.Y * tempWidthScale;
            img.InvalidateMeasure();
            img.InvalidateArrange();
            img.AnimationList = GetAnimationsForObject(o.UniqueID);
            if (img.HasAnimation)
            {
                img.Visibility = Visibility.Hidden;
            }
            // An image whose ID is already registered is not added to the canvas again.
            addElementToList(img);
            // A background image is placed on the background layer, under all other content.
            if (o.theUserType == (int)ObjectUserType.Background)
            {
                Canvas.SetZIndex(img, (int)ZOrder.Background);
                return;
            }
            Canvas.SetZIndex(img, (int)ZOrder.Image);
        }

        /// <summary>
        /// Loads the background from the Backgrounds folder beside the application as the ID
        /// followed by .png. Nothing happens when backgrounds are off or the ID is empty.
        /// </summary>
        public void DrawBackground(Guid bgUID)
        {
            if (!DispBack || bgUID.Equals(Guid.Empty))
            {
                return;
            }
            try
            {
                if (Directory.Exists(AppDomain.CurrentDomain.BaseDirectory + "\\Backgrounds\\"))
                {
                    string fileName = AppDomain.CurrentDomain.BaseDirectory + "\\Backgrounds\\" + bgUID.ToString() + ".png";
                    if (File.Exists(fileName))
                    {
                        BitmapImage bitmap = new BitmapImage();
                        bitmap.BeginInit();
                        bitmap.UriSource = new Uri(fileName);
                        // Setting both decode sizes forces the image to exactly 1024 by 768,
                        // ignoring its aspect ratio; it is then drawn unstretched from the
                        // top-left.
                        bitmap.DecodePixelWidth = DEFAULT_WIDTH;
                        bitmap.DecodePixelHeight = DEFAULT_HEIGHT;
                        bitmap.EndInit();
                        ImageBrush brush = new ImageBrush(bitmap);
                        brush.Stretch = Stretch.None;
                        brush.AlignmentX = AlignmentX.Left;
                        brush.AlignmentY = AlignmentY.Top;
                        MyCanvas.Background = brush;
                    }
                    else if (!_bHasSeenWarning)
                    {
                        System.Windows.MessageBox.Show(Properties.Resources.BackgroundFileNotFound, Properties.Resources.Warning);
                        _bHasSeenWarning = true;
                    }
                }
                else if (!_bHasSeenWarning)
                {
                    System.Windows.MessageBox.Show(Properties.Resources.BackgroundDirectoryNotFound, Properties.Resources.Warning);
                    _bHasSeenWarning = true;
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Adds a control only when its ID is new, recording the next creation number and counting
        /// rich text boxes. Returns false for a duplicate or a failure, in which case nothing is
        /// added.
        /// </summary>
        protected bool addElementToList(INordeDorControl e)
        {
            try
            {
                if (!creationOrderDictionary.ContainsKey(e.UniqueID))
                {
                    if (e is NordeDorRichTextBox)
                    {
                        numberOfTextBoxes++;
                    }
                    creationOrderDictionary.Add(e.UniqueID, creationOrderIndex++);
                    MyCanvas.Children.Add((UIElement)e);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Only records creation order; the stroke itself is added to the canvas by the caller.
        /// Example: the second stroke with the same ID returns false.
        /// </summary>
        protected bool addStrokeToList(System.Windows.Ink.Stroke s)
        {
            try
            {
                if (DoesPropertyExist(s, g_UniqueID) && !creationOrderDictionary.ContainsKey(new Guid(s.GetPropertyData(g_UniqueID) as string)))
                {
                    creationOrderDictionary.Add(new Guid(s.GetPropertyData(g_UniqueID) as string), creationOrderIndex++);
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return false;
            }
        }

        /// <summary>
        /// Undoes addElementToList and removes the element from the canvas. Selection is kept for
        /// everything else, rich text boxes are uncounted and returned to the cache, and the
        /// control is cleaned up. Returns whether the ID was registered; an unregistered element,
        /// such as a full-panel box, is still removed but returns false.
        /// </summary>
        protected bool removeElementFromList(UIElement e)
        {
            try
            {
                bool removed = false;
                if (e is INordeDorControl && creationOrderDictionary.ContainsKey(((INordeDorControl)e).UniqueID))
                {
                    creationOrderDictionary.Remove(((INordeDorControl)e).UniqueID);
                    removed = true;
                }
                if (e is NordeDorRichTextBox)
                {
                    ((NordeDorRichTextBox)e).isSelected = false;
                }
                if (MyCanvas.GetSelectedElements().Contains(e))
                {
                    // The remaining selection is rebuilt without this element so selected strokes
                    // and other elements stay selected.
                    IEnumerable<UIElement> remainingElements = MyCanvas.GetSelectedElements().Except(new UIElement[] { e });
                    StrokeCollection selectedStrokes = MyCanvas.GetSelectedStrokes();
                    MyCanvas.Select(selectedStrokes, remainingElements);
                    InvalidateSelection();
                }
                MyCanvas.Children.Remove(e);
                try
                {
                    if (e is NordeDorRichTextBox)
                    {
                        if (numberOfTextBoxes > 0)
                        {
                            numberOfTextBoxes--;
                        }
                        TextBoxCache.ReturnTextBox(e as NordeDorRichTextBox);
                        RemoveHandlers(e as NordeDorRichTextBox);
                    }
                    if (e is INordeDorControl)
                    {
                        ((INordeDorControl)e).CleanUpForDisposal();
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
                return removed;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        protected void removeStrokesFromList(StrokeCollection sc)
        {
            foreach (System.Windows.Ink.Stroke stroke in sc)
            {
                removeStrokeFromList(stroke);
            }
        }

        /// <summary>
        /// Unregisters the stroke's ID, drops it from the selection and removes it from the canvas.
        /// Returns whether the ID was registered.
        /// </summary>
        protected bool removeStrokeFromList(System.Windows.Ink.Stroke s)
        {
            try
            {
                bool removed = false;
                if (DoesPropertyExist(s, g_UniqueID) && creationOrderDictionary.ContainsKey(new Guid(s.GetPropertyData(g_UniqueID) as string)))
                {
                    creationOrderDictionary.Remove(new Guid(s.GetPropertyData(g_UniqueID) as string));
                    removed = true;
                }
                if (MyCanvas.GetSelectedStrokes().Contains(s))
                {
                    StrokeCollection selectedStrokes = MyCanvas.GetSelectedStrokes();
                    System.Collections.ObjectModel.ReadOnlyCollection<UIElement> selectedElements = MyCanvas.GetSelectedElements();
                    selectedStrokes.Remove(s);
                    if (selectedStrokes.Count == 0)
                    {
                        // With no strokes left selected, null is passed to Select instead of an
                        // empty collection.
                        selectedStrokes = null;
                    }
                    MyCanvas.Select(selectedStrokes, selectedElements);
                    InvalidateSelection();
                }
                MyCanvas.Strokes.Remove(s);
                return removed;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return false;
            }
        }

        /// <summary>
        /// Hook called after removals change the selection; empty here.
        /// </summary>
        protected virtual void InvalidateSelection()
        {
        }

        /// <summary>
        /// Maps a browser position to a rectangle on the 1024 by 768 page, using halves of 512 and
        /// 384. Example: Center gives a 512 by 384 box at (256,192); BottomRight gives one at
        /// (512,384). An unmatched position gives an empty rectangle at the origin.
        /// </summary>
        protected Rect BrowPosToRect(BrowserPos pos)
        {
            Point location = new Point(0, 0);
            int width = 0;
            int height = 0;
            switch (pos)
            {
                case BrowserPos.FullScreen:
                    width = DEFAULT_WIDTH;
                    height = DEFAULT_HEIGHT;
                    location = new Point(0, 0);
                    break;
                case BrowserPos.TopHalf:
                    width = DEFAULT_WIDTH;
                    height = 384;
                    location = new Point(0, 0);
                    break;
                case BrowserPos.BottomHalf:
                    width = DEFAULT_WIDTH;
                    height = 384;
                    location = new Point(0, height);
                    break;
                case BrowserPos.LeftHalf:
                    width = 512;
                    height = DEFAULT_HEIGHT;
                    location = new Point(0, 0);
                    break;
                case BrowserPos.RightHalf:
                    width = 512;
                    height = DEFAULT_HEIGHT;
                    location = new Point(width, 0);
                    break;
                case BrowserPos.TopLeft:
                    width = 512;
                    height = 384;
                    location = new Point(0, 0);
                    break;
                case BrowserPos.TopRight:
                    width = 512;
                    height = 384;
                    location = new Point(width, 0);
                    break;
                case BrowserPos.BottomRight:
                    width = 512;
                    height = 384;
                    location = new Point(width, height);
                    break;
                case BrowserPos.BottomLeft:
                    width = 512;
                    height = 384;
                    location = new Point(0, height);
                    break;
                case BrowserPos.Center:
                    width = 512;
                    height = 384;
                    location = new Point(width / 2, height / 2);
                    break;
            }
            return new Rect(location, new Size(width, height));
        }

        /// <summary>
        /// Reads the object ID property; callers check DoesPropertyExist first because a missing
        /// property throws.
        /// </summary>
        protected string getUniqueIDFromStroke(System.Windows.Ink.Stroke s)
        {
            return s.GetPropertyData(g_UniqueID).ToString();
        }

        protected int getObjectTypeFromStroke(System.Windows.Ink.Stroke s)
        {
            return (int)s.GetPropertyData(g_OTypeID);
        }

        /// <summary>
        /// Returns 2 when the property is missing or not an int, after logging.
        /// </summary>
        protected int getUserTypeFromStroke(System.Windows.Ink.Stroke s)
        {
            try
            {
                return (int)s.GetPropertyData(g_UTypeID);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return 2;
            }
        }

        protected bool DoesPropertyExist(System.Windows.Ink.Stroke s, Guid g)
        {
            return s.ContainsPropertyData(g);
        }

        /// <summary>
        /// Static flag, so the choice applies to every box.
        /// </summary>
        public void UseName(bool useFullName)
        {
            b_UseName = useFullName;
        }

        /// <summary>
        /// Goes back only when a browser exists and has history.
        /// </summary>
        public void browseBackSafely()
        {
            if (EmbeddedPage != null && EmbeddedPage.CanGoBack)
            {
                EmbeddedPage.GoBack();
            }
        }

        public bool isBrowserShown
        {
            get
            {
                if (EmbeddedPage != null)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Top-left of the browser host on the canvas, or the origin when no browser is shown.
        /// </summary>
        public Point webBrowserLocation
        {
            get
            {
                if (EmbeddedPageHost == null)
                {
                    return new Point(0, 0);
                }
                return new Point((double)EmbeddedPageHost.GetValue(InkCanvas.LeftProperty), (double)EmbeddedPageHost.GetValue(InkCanvas.TopProperty));
            }
        }

        /// <summary>
        /// Always resets the tool's web panel. An existing browser is first pointed at a blank page
        /// (a failure is only logged), then its host is removed from the canvas and the browser
        /// disposed.
        /// </summary>
        protected virtual void removeEmbeddedPage()
        {
            localTool.theWebPanel = new WebPanel();
            if (EmbeddedPage != null)
            {
                try
                {
                    EmbeddedPage.Url = new Uri("about:blank");
                }
                catch (Exception e)
                {
                    Log.WriteException(e);
                }
                MyCanvas.Children.Remove(EmbeddedPageHost);
                EmbeddedPageHost = null;
                EmbeddedPage.Dispose();
                EmbeddedPage = null;
            }
        }

        /// <summary>
        /// Creates a rich text box from a cached instance, placed and sized from the sender's page
        /// and DPI. Example: a sender page 2048 wide at 96 DPI on a 96 DPI screen halves the width.
        /// Returns null at the text box cap or on any error.
        /// </summary>
        protected virtual NordeDorRichTextBox DrawTextBox(ref NordeDor.ElviLio.Graphics.RichText tb)
        {
            try
            {
                if (numberOfTextBoxes >= MAX_NUM_TEXTBOXES)
                {
                    return null;
                }

                Point ptStart = new Point(InkSpaceConversion.InkSpaceToDIP(tb.ptStart.X), InkSpaceConversion.InkSpaceToDIP(tb.ptStart.Y));
                Point pEnd = new Point(InkSpaceConversion.InkSpaceToDIP(tb.Width), InkSpaceConversion.InkSpaceToDIP(tb.Height));

                double tempHeightScale = ((double)DEFAULT_HEIGHT / (double)tb.pHeight) * (double)tb.DPI / dpi.X;
                double tempWidthScale = ((double)DEFAULT_WIDTH / (double)tb.pWidth) * (double)tb.DPI / dpi.X;

                NordeDorRichTextBox rtb = TextBoxCache.GetTextBox();
                rtb.SetValue(InkCanvas.LeftProperty, (double)ptStart.X * tempWidthScale);
                rtb.SetValue(InkCanvas.TopProperty, (double)ptStart.Y * tempHeightScale);
                rtb.UniqueID = tb.UniqueID;
                rtb.Width = pEnd.X * tempWidthScale;
                rtb.Height = pEnd.Y * tempHeightScale;
                rtb.Resized = true;
                rtb.HasBeenSaved = true;
                rtb.Background = Brushes.Transparent;
                rtb.Removable = true;
                rtb.OwnerType = this.MyBoxType;
                // The object's steps are attached first; animated boxes get no text here because
                // their steps supply it.
                rtb.AnimationList = GetAnimationsForObject(tb.UniqueID);
                // Written back through ref so the caller sees whether the text box is animated.
                tb.HasAnimation = rtb.HasAnimation;
                if (!tb.HasAnimation)
                {
                    // Without Xaml the RTF is loaded and the produced Xaml is cached on the object
                    // for later draws.
                    if (String.IsNullOrEmpty(tb.Xaml))
                    {
                        rtb.RTF = tb.RTF;
                        tb.Xaml = rtb.Xaml;
                    }
                    else
                    {
                        rtb.Xaml = tb.Xaml;
                    }
                }
                // The user type arrives as a numeric string; a value that is not a number throws
                // and the method returns null.
                rtb.UserType = (ObjectUserType)System.Convert.ToInt32(tb.sUserType);
                
                addElementToList(rtb);
                Canvas.SetZIndex(rtb, (int)ZOrder.TextBox);
                return rtb;
            }
            catch (Exception e)
            {
                NordeDor.Common.Log.WriteException(e);
            }
            return null;
        }

        /// <summary>
        /// Draws a translucent grey rectangle marking an answer area. Corners are ordered so any
        /// drag direction gives a positive size. Example: start (300,50) and end (100,200) give
        /// left 100, top 50, width 200, height 150 before page scaling.
        /// </summary>
        protected void DrawAnswerBox(ref NordeDor.ElviLio.Graphics.AnswerBox o)
        {
            try
            {
                System.Windows.Point s = GetScaleNoDPI(o);
                Point[] points = new Point[2];
                points[0] = new Point();
                points[1] = new Point();
                if (o.ptStart.X < o.ptEnd.X)
                {
                    points[0].X = (double)o.ptStart.X;
                    points[1].X = (double)o.ptEnd.X;
                }
                else
                {
                    points[0].X = (double)o.ptEnd.X;
                    points[1].X = (double)o.ptStart.X;
                }
                if (o.ptStart.Y < o.ptEnd.Y)
                {
                    points[0].Y = (double)o.ptStart.Y;
                    points[1].Y = (double)o.ptEnd.Y;
                }
                else
                {
                    points[0].Y = (double)o.ptEnd.Y;
                    points[1].Y = (double)o.ptStart.Y;
                }
                NordeDorAnswerBox ak = new NordeDorAnswerBox();
                ak.SetValue(InkCanvas.LeftProperty, points[0].X * s.X);
                ak.SetValue(InkCanvas.TopProperty, points[0].Y * s.Y);
                ak.Height = (points[1].Y - points[0].Y) * s.Y;
                ak.Width = (points[1].X - points[0].X) * s.X;
                ak.UniqueID = o.UniqueID;
                ak.UserType = (ObjectUserType)System.Convert.ToInt32(o.sUserType);
                ak.Stroke = Brushes.Gray;
                ak.Fill = Brushes.Gray;
                ak.Opacity = 0.5;
                addElementToList(ak);
                Canvas.SetZIndex(ak, (int)ZOrder.AnswerBox);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Draws a table as ink: one closed outline plus evenly spaced inner column and row lines,
        /// all registered under the table's ID. The ID is added to both dictionaries with Add, so a
        /// table can be drawn once until cls clears them.
        /// </summary>
        protected void DrawTable(ref NordeDor.ElviLio.Graphics.Table o)
        {
            Point[] pts = new Point[5];
            Point[] pts2 = new Point[2];
            int i = 0;

            double x1, x2, y1, y2;

            customStrokes.Add(o.UniqueID.ToString(), new StrokeCollection());

            creationOrderDictionary.Add(o.UniqueID, creationOrderIndex++);

            // Corners are corrected for screen DPI and truncated to ints before conversion from
            // ink space.
            int x1_i = (int)(o.ptStart.X * DEFAULT_DPI / dpi.X);
            int y1_i = (int)(o.ptStart.Y * DEFAULT_DPI / dpi.X);
            int x2_i = (int)(o.ptEnd.X * DEFAULT_DPI / dpi.X);
            int y2_i = (int)(o.ptEnd.Y * DEFAULT_DPI / dpi.X);

            pts[0] = new Point(InkSpaceConversion.InkSpaceToDIP(x1_i), InkSpaceConversion.InkSpaceToDIP(y1_i));
            pts[1] = new Point(InkSpaceConversion.InkSpaceToDIP(x1_i), InkSpaceConversion.InkSpaceToDIP(y2_i));
            pts[2] = new Point(InkSpaceConversion.InkSpaceToDIP(x2_i), InkSpaceConversion.InkSpaceToDIP(y2_i));
            pts[3] = new Point(InkSpaceConversion.InkSpaceToDIP(x2_i), InkSpaceConversion.InkSpaceToDIP(y1_i));
            // The fifth point repeats the first to close the outline.
            pts[4] = new Point(InkSpaceConversion.InkSpaceToDIP(x1_i), InkSpaceConversion.InkSpaceToDIP(y1_i));

            DrawTableStrokeFromPoints(pts, o);

            // Spacing uses integer division. Example: x from 0 to 1000 with 3 columns gives a step
            // of 333 and lines at 333 and 666. One column or fewer draws no inner lines.
            for (i = 1; i < o.NumCols; i++)
            {
                x1 = x1_i + ((x2_i - x1_i) / o.NumCols) * (i);
                y1 = y1_i;
                x2 = x1_i + ((x2_i - x1_i) / o.NumCols) * (i);
                y2 = y2_i;
                pts2[0] = new Point(InkSpaceConversion.InkSpaceToDIP((int)x1), InkSpaceConversion.InkSpaceToDIP((int)y1));
                pts2[1] = new Point(InkSpaceConversion.InkSpaceToDIP((int)x2), InkSpaceConversion.InkSpaceToDIP((int)y2));

                DrawTableStrokeFromPoints(pts2, o);
            }

            for (i = 1; i < o.NumRows; i++)
            {
                x1 = x1_i;
                y1 = y1_i + ((y2_i - y1_i) / o.NumRows) * (i);
                x2 = x2_i;
                y2 = y1_i + ((y2_i - y1_i) / o.NumRows) * (i);
                pts2[0] = new Point(InkSpaceConversion.InkSpaceToDIP((int)x1), InkSpaceConversion.InkSpaceToDIP((int)y1));
                pts2[1] = new Point(InkSpaceConversion.InkSpaceToDIP((int)x2), InkSpaceConversion.InkSpaceToDIP((int)y2));
                DrawTableStrokeFromPoints(pts2, o);
            }
        }

        /// <summary>
        /// Builds one table line stroke and adds it both to the canvas and to the table's entry in
        /// customStrokes.
        /// </summary>
        protected void DrawTableStrokeFromPoints(Point[] pts, NordeDor.ElviLio.Graphics.Table o)
        {
            try
            {
                Point stroke_dpi = new Point(InkSpaceConversion.InkSpaceToDIP(o.theThickness), InkSpaceConversion.InkSpaceToDIP(o.theThickness));

                System.Windows.Ink.DrawingAttributes d = new System.Windows.Ink.DrawingAttributes();
                d.FitToCurve = false;
                // Line thickness is converted from ink space and scaled by canvas width over the
                // sender's page width.
                d.Width = (stroke_dpi.X * this.MyCanvas.Width) / o.pWidth;
                d.Height = (stroke_dpi.Y * this.MyCanvas.Width) / o.pWidth;
                // The colour string is parsed by the WPF ColorConverter; an unknown value throws
                // and this line is only logged.
                d.Color = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(o.kColor);
                d.StylusTip = StylusTip.Rectangle;

                double stroke_scale = GetScaleNoDPI(o).X;
                // Points are scaled in place by the horizontal page factor, changing the caller's
                // array.
                for (int i = 0; i < pts.Length; i++)
                {
                    pts[i].X = pts[i].X * stroke_scale;
                    pts[i].Y = pts[i].Y * stroke_scale;
                }


                StylusPointCollection pointCollection = new StylusPointCollection(pts);
                System.Windows.Ink.Stroke newStroke = new System.Windows.Ink.Stroke(pointCollection, d);
                newStroke.AddPropertyData(g_UniqueID, o.UniqueID.ToString());
                newStroke.AddPropertyData(g_OTypeID, (int)ObjectType.Table);
                newStroke.AddPropertyData(g_UTypeID, o.theUserType);

                newStroke.GetGeometry();
                this.MyCanvas.Strokes.Add(newStroke);

                StrokeCollection lines = customStrokes[o.UniqueID.ToString()];
                lines.Add(newStroke);
            }
            catch (Exception e)
            {
                NordeDor.Common.Log.WriteException(e);
            }
        }

        /// <summary>
        /// Creates a link label positioned with DPI-aware scaling. The size is thickness times the
        /// page factor times 4/3, converting points to pixels at 96 DPI. Example: 12 at factor 1
        /// gives 16.
        /// </summary>
        protected virtual LinkLabel DrawHyperText(ref Link o)
        {
            System.Windows.Point s = GetScale(o);
            Point ptStart = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptStart.X), InkSpaceConversion.InkSpaceToDIP(o.ptStart.Y));
            LinkLabel l = new LinkLabel(o.UniqueID, o.Caption, o.Alias, o.theThickness * s.X * 4 / 3.0, (NordeDor.ElviLio.Enums.ObjectUserType)o.theUserType, ColorConversion.ConvertFromDrawingColor(o.TheColor), o.UseTooltip, o.DPI);
            // The link context menu is offered only outside a session.
            l.UseLinkContextMenu = !dScroll.InSession;


            l.SetValue(InkCanvas.LeftProperty, ptStart.X * s.X);
            l.SetValue(InkCanvas.TopProperty, ptStart.Y * s.Y);
            addElementToList(l);
            return l;
        }

        /// <summary>
        /// Creates a timestamp label at the scaled start point; it is registered before being
        /// positioned.
        /// </summary>
        protected WPFTimeStamp DrawTimeStamp(ref TimeStamp o)
        {
            System.Windows.Point s = GetScale(o);
            Point ptStart = new Point(InkSpaceConversion.InkSpaceToDIP(o.ptStart.X), InkSpaceConversion.InkSpaceToDIP(o.ptStart.Y));
            WPFTimeStamp ts = new WPFTimeStamp(o.UniqueID);
            ts.DisplayCaption = o.DisplayCaption;
            ts.UserType = NordeDor.ElviLio.Enums.Convert.toObjectUserType(o.theUserType);
            addElementToList(ts);
            ts.SetValue(InkCanvas.LeftProperty, ptStart.X * s.X);
            ts.SetValue(InkCanvas.TopProperty, ptStart.Y * s.Y);
            return ts;
        }

        /// <summary>
        /// Creates a poll control scaled by the page factor alone, using raw start coordinates.
        /// Answer buttons show for non-instructors; launching needs both session flags and an
        /// instructor user type; editing is off.
        /// </summary>
        protected virtual EmbeddedPoll DrawEmbeddedPoll(ref NordeDorEmbeddedPoll o)
        {
            System.Windows.Point s = GetScaleNoDPI(o);
            Point ptStart = new Point((double)o.ptStart.X, (double)o.ptStart.Y);
            EmbeddedPoll depl = new EmbeddedPoll(o.Poll, o.UniqueID, NordeDor.ElviLio.Enums.Convert.toObjectUserType(o.theUserType), o.TextFontSize, o.Width, ColorConversion.ConvertFromDrawingColor(o.TheColor));
            depl.SetValue(InkCanvas.LeftProperty, ptStart.X * s.X);
            depl.SetValue(InkCanvas.TopProperty, ptStart.Y * s.Y);
            depl.Width *= s.X;
            depl.Height = depl.ActualHeight * s.Y;
            addElementToList(depl);
            depl.ShowButtons = (DClassUserType != CUserType.INSTRUCTOR);
            depl.LaunchAllowed = (dScroll.InSession && SessionClass.InSession && (userType == ObjectUserType.Instructor));
            depl.EditAllowed = false;
            Canvas.SetZIndex(depl, (int)ZOrder.EmbeddedPoll);
            return depl;
        }

        /// <summary>
        /// Applies a full-panel text edit taken from the first edit detail to the matching
        /// instructor or student box. Resizing is paused while the text loads and then restored.
        /// The current page's stored contents are updated, and the edit is removed from the page's
        /// list in every case.
        /// </summary>
        protected virtual void DrawRemovableEdit(EditObj o)
        {
            try
            {
                EditDet d = o.EditList[0];
                if (d.ObjectID_String.Equals(g_TextModeModID.ToString()))
                {
                    if ((fullScreenTextBoxMod != null))
                    {
                        bool wasResizeOn = fullScreenTextBoxMod.ResizeIsOn;
                        fullScreenTextBoxMod.ResizeIsOn = false;
                        if (String.IsNullOrEmpty(d.Xaml))
                        {
                            fullScreenTextBoxMod.RTF = d.Rtf;
                            d.Xaml = fullScreenTextBoxMod.Xaml;
                        }
                        else
                        {
                            fullScreenTextBoxMod.Xaml = d.Xaml;
                        }
                        dScroll.CurrentPage.TextModeContentsMod = d.Rtf;
                        dScroll.CurrentPage.TextModeContentsModXaml = d.Xaml;
                        fullScreenTextBoxMod.HasBeenSaved = true;
                        fullScreenTextBoxMod.ResizeIsOn = wasResizeOn;
                    }
                }
                else if (d.ObjectID_String.Equals(g_TextModePartID.ToString()))
                {
                    if (fullScreenTextBoxPart != null)
                    {
                        bool wasResizeOn = fullScreenTextBoxPart.ResizeIsOn;
                        fullScreenTextBoxPart.ResizeIsOn = false;
                        if (String.IsNullOrEmpty(d.Xaml))
                        {
                            fullScreenTextBoxPart.RTF = d.Rtf;
                            d.Xaml = fullScreenTextBoxPart.Xaml;
                        }
                        else
                        {
                            fullScreenTextBoxPart.Xaml = d.Xaml;
                        }
                        fullScreenTextBoxPart.HasBeenSaved = true;
                        dScroll.CurrentPage.TextModeContentsPart = d.Rtf;
                        dScroll.CurrentPage.TextModeContentsPartXaml = d.Xaml;
                        fullScreenTextBoxPart.ResizeIsOn = wasResizeOn;
                    }
                }
            }
            catch (Exception e)
            {
                NordeDor.Common.Log.WriteException(e);
            }
            finally
            {
                try
                {
                    dScroll.CurrentPage.iList.Remove(o);
                }
                catch (Exception e)
                {
                    NordeDor.Common.Log.WriteException(e);
                }
            }
        }

        /// <summary>
        /// Screen DPI measured once through GDI+ from a small bitmap's drawing surface and then
        /// cached; only (0,0) counts as not yet measured.
        /// </summary>
        protected System.Windows.Point dpi
        {
            get
            {
                if (_dpi.X == 0 && _dpi.Y == 0)
                {
                    using (System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(MAX_NUM_TEXTBOXES, MAX_NUM_TEXTBOXES, System.Drawing.Imaging.PixelFormat.Format32bppRgb))
                    using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bmp))
                    {
                        _dpi.X = (double)g.DpiX;
                        _dpi.Y = (double)g.DpiY;
                    }
                }
                return _dpi;
            }
        }

        /// <summary>
        /// Page factor corrected for DPI: default size over sender size, times sender DPI over
        /// local DPI. Example: a 1024-wide page at 96 DPI on a 120 DPI screen gives 0.8.
        /// </summary>
        protected System.Windows.Point GetScale(int pWidth, int pHeight, int pDpi)
        {
            return new System.Windows.Point((double)DEFAULT_WIDTH / (double)pWidth * (double)pDpi / this.dpi.Y, (double)DEFAULT_HEIGHT / (double)pHeight * (double)pDpi / this.dpi.Y);
        }

        /// <summary>
        /// Plain page factor. Example: a 2048 by 1536 page gives (0.5, 0.5); a zero size gives
        /// infinity through double division.
        /// </summary>
        protected System.Windows.Point GetScaleNoDPI(int pWidth, int pHeight)
        {
            return new System.Windows.Point((double)DEFAULT_WIDTH / (double)pWidth, (double)DEFAULT_HEIGHT / (double)pHeight);
        }

        protected System.Windows.Point GetScale(GraphicsObject o)
        {
            return new System.Windows.Point((double)DEFAULT_WIDTH / (double)o.pWidth * (double)o.DPI / dpi.Y, (double)DEFAULT_HEIGHT / (double)o.pHeight * (double)o.DPI / dpi.Y);
        }

        protected System.Windows.Point GetScaleNoDPI(GraphicsObject o)
        {
            return new System.Windows.Point((double)DEFAULT_WIDTH / (double)o.pWidth, (double)DEFAULT_HEIGHT / (double)o.pHeight);
        }

        /// <summary>
        /// Shows the remote pointer with the adorner. Example: point (500,300) from a 2048-wide
        /// page at 96 DPI gives s.X 0.5, so x = 250 + 16 - 32 = 234 and y = 150.
        /// </summary>
        public void movePointer(Commands.Pointer o)
        {
            if (m_CanvasAdorner != null)
            {
                System.Windows.Point s = GetScale(o.pWidth, o.pHeight, DEFAULT_DPI);
                double x = (double)o.thePoint.X * s.X + (CURSOR_WIDTH * s.X) - CURSOR_WIDTH;
                double y = (double)o.thePoint.Y * s.X;
                m_CanvasAdorner.DrawPointer = true;
                m_CanvasAdorner.PointerPosition = new System.Windows.Point(x, y);
                m_CanvasAdorner.InvalidateVisual();
            }
        }

        /// <summary>
        /// Hides the remote pointer; does nothing before the canvas has loaded.
        /// </summary>
        public void hidePointer()
        {
            if (m_CanvasAdorner != null)
            {
                m_CanvasAdorner.DrawPointer = false;
                m_CanvasAdorner.InvalidateVisual();
            }
        }

        /// <summary>
        /// Shows the circle at the given canvas position without scaling; the adorner must already
        /// exist.
        /// </summary>
        public void InitGPCircle(int x, int y)
        {
            m_CanvasAdorner.CircleLoc = new System.Windows.Point(x, y);
            m_CanvasAdorner.DrawCircle = true;
            m_CanvasAdorner.InvalidateVisual();
        }

        /// <summary>
        /// Same as the other overload but scales x and y from the given page size to the default
        /// layout.
        /// </summary>
        public void InitGPCircle(int x, int y, int height, int width, int dpi)
        {
            Point scale = GetScaleNoDPI(width, height);
            m_CanvasAdorner.CircleLoc = new Point((double)x * scale.X, (double)y * scale.Y);
            m_CanvasAdorner.DrawCircle = true;
            m_CanvasAdorner.InvalidateVisual();
        }
    }
}

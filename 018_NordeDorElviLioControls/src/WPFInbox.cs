using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using NordeDor.ElviLio.Graphics;
using System.Windows.Input;
using System.Windows.Controls;
using NordeDor.ElviLio.Ink;
using System.Windows.Shapes;
using System.Windows.Media.Animation;
using System.Runtime.InteropServices;
using NordeDor.ElviLio.ApplicationManager;
using System.Drawing.Imaging;
using NordeDor.ElviLio.Enums;
using System.Windows.Interop;
using NordeDor.ElviLio.CaptureManager;
using System.Security.AccessControl;
using NordeDor.ElviLio.Util;
using System.Windows.Ink;
using WPFInboxes;
using WPFInboxes.Graphics;
using System.Windows.Threading;
using System.Xml.Linq;
using WPFUtilities;
using NordeDor.ElviLio.Controls.Exceptions;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Variables

        /// <summary>
        /// Public field, so any caller can set it directly, and no event is raised when it changes.
        /// </summary>
        public bool isClosing = false;

        int offsetMulitpler = 0;
        /// <summary>
        /// Both timers belong to the Dispatcher of the thread that constructs the inbox and tick on
        /// that thread, so their handlers may touch UI elements directly. They do nothing until
        /// Start is called, and their Interval begins at zero.
        /// </summary>
        private DispatcherTimer timPointer = new DispatcherTimer();
        private DispatcherTimer textModeUpdateTimer = new DispatcherTimer();

        private bool _bPointerHasMoved = false;

        private Point _ptStart;
        private Point _ptEnd;
        private Point _ptContext;
        private bool _bSelectionChanged = false;
        private Point contextMenuPaste;
        private Point rbMousePoint;

        private bool _bOpenControls;
        private bool _bPaletteMoved;
        private NordeDorImage picPalette;

        private bool _bCursorHidden = false;
        private ObjectUserType _EraserUserType = ObjectUserType.NONE;
        private bool _bCancelMove = false;
        private int _iGroupNumber = 0;
        private bool _bUndoing = false;
        private bool _bSelectingAll = false;
        private bool _bCollectingInk = false;

        private bool wasInverted;
        private bool _bSelected = false;

        private Shape RubberBand;
        private Guid _goldFirstGuid;
        private bool _bMovingImage;
        private bool _bMovingObjects;
        private bool _bIsParent;
        #region Selection Adorners
        private RectangleGeometry dragRect;
        private NordeDorResizeAdorner resizeAdorner;
        private RubberBandAdorner bandAdorner;

        #endregion

        private bool overSelection;
        private bool overTextBox;

        private bool _bDontSelectAnything;
        private ContextMenu cmSelection;
        private ContextMenu cmTextBox;
        private ContextMenu cmFullPanel;
        private ContextMenu cmDefault;
        /// <summary>
        /// Protected so that derived inbox types can reach these items. They are null until they
        /// are built.
        /// </summary>
        protected MenuItem cmItemInsertBack,
                        cmItemOtherBack,
                        cmItemSendToSession,
                        cmDefaultPrivateNotesBackground;
        private bool MouseInLinkLabel;
        private bool b_StylusOverBypass;

        #endregion

        #region Events
        
        #region PanelLinkClick
        /// <summary>
        /// Event handler delegate for PanelLinkClick events
        /// </summary>
        public delegate void PanelLinkClickEventHandler(string link);
        
        /// <summary>
        /// Occurs when a screen's hyperlink is clicked
        /// </summary>
        public event PanelLinkClickEventHandler PanelLinkClick;
        #endregion
        #region PageChanged
        /// <summary>
        /// Event handler delegate from Page Changed event
        /// </summary>
        public delegate void PageChangedEventHandler(int page);

        /// <summary>
        /// Occurs when the current page has been changed
        /// </summary>
        public event PageChangedEventHandler PageChanged;
        #endregion
        #region PageAdded
        /// <summary>
        /// Event handler delegate for the Page Added event
        /// </summary>
        public delegate void PageAddedEventHandler(int page);

        /// <summary>
        /// Occurs when a new page has been added
        /// </summary>
        public event PageAddedEventHandler PageAdded;
        #endregion
        #region PageChanging
        /// <summary>
        /// Event handler delegate for Page Changing event
        /// </summary>
        public delegate void PageChangingEventHandler(int currPage, int newPage, bool fromApp);

        /// <summary>
        /// Occurs just before the current page is going to be changed
        /// </summary>
        public event PageChangingEventHandler PageChanging;
        #endregion
        #region Modified
        /// <summary>
        /// Event handler delegate for Modified events
        /// </summary>
        public delegate void ModifiedEventHandler(int page);

        /// <summary>
        /// Occurs when the current page has been modified
        /// </summary>
        public event ModifiedEventHandler Modified;
        #endregion
        #region ToolChanged
        /// <summary>
        /// Event handler delegate for tool changed events
        /// </summary>
        public delegate void ChangedToolEventHandler(Tool tool);

        /// <summary>
        /// Occurs when the drawing tool has been changed
        /// </summary>
        public event ChangedToolEventHandler ToolChanged;
        #endregion
        #region NewCommand
        /// <summary>
        /// Event handler delegate for New Command events
        /// </summary>
        public delegate void NewCommandEventHandler(NordeDorGraphicsCollection g, int pageNumber);

        /// <summary>
        /// Occurs when a new command has been recorded for the inbox
        /// </summary>
        public event NewCommandEventHandler NewCommand;
        #endregion
        #region NewObject
        /// <summary>
        /// Event handler delegate for New Object events
        /// </summary>
        public delegate void NewObjectEventHandler(GraphicsObject g, int pageNumber);

        /// <summary>
        /// Occurs when a new object has been recorded for the inbox
        /// </summary>
        public event NewObjectEventHandler NewObject;
        #endregion
        #region NewObjects
        /// <summary>
        /// Event handler delegate for New Objects events
        /// </summary>
        public delegate void NewObjectsEventHandler(NordeDorGraphicsCollection objects, int pageNumber);
        /// <summary>
        /// Occurs when new objects have been recorded for the inbox
        /// </summary>
        public event NewObjectsEventHandler NewObjects;
        #endregion
        #region RichTextBox_GotFocus
        /// <summary>
        /// Event handler delegate Got Focus events
        /// </summary>
        public delegate void RichTextBox_GotFocusEventHandler(object o, RoutedEventArgs e);
        /// <summary>
        /// Occurs when a textbox has gotten focus
        /// </summary>
        public event RichTextBox_GotFocusEventHandler RichTextBox_GotFocus;
        #endregion
        #region RichTextFontChanged
        /// <summary>
        /// Event handler delegate for Rich Text Font Changed events
        /// </summary>
        public delegate void RichTextFontChangedEventHandler();
        /// <summary>
        /// Occurs when the selected font has been changed for a textbox highlight
        /// </summary>
        public event RichTextFontChangedEventHandler RichTextFontChanged;
        #endregion
        #region RichTextCursorLocationChanged
        /// <summary>
        /// Event handler deleg for when the cursor in the RichTextBox has moved
        /// </summary>
        public delegate void RichTextCursorLocationEventHandler(int iLocation);
        /// <summary>
        /// Occurs whenever the cursor in the RichTextBox has changed location
        /// </summary>
        public event RichTextCursorLocationEventHandler RichTextCursorLocation;
        #endregion
        #region SelectedChanged
        /// <summary>
        /// Event handler delegate for selected changed events
        /// </summary>
        public delegate void SelectedChangedEventHandler();

        /// <summary>
        /// Occurs when the selected panel or objects have changed
        /// </summary>
        public event SelectedChangedEventHandler SelectedChanged;
        #endregion
        #region PenInvertionChanged
        /// <summary>
        /// Event handler delegate for pen inversion changed events
        /// </summary>
        public delegate void PenInversionChangedHandler(bool bInverted);
        /// <summary>
        /// Occurs when the effect of the pen has changed
        /// </summary>
        public static event PenInversionChangedHandler PenInversionChanged;
        #endregion
        #region cmRefreshClicked
        /// <summary>
        /// Event handler delegate for the refresh clicked events
        /// </summary>
        public delegate void cmRefreshClickedEventHandler();
        /// <summary>
        /// Occurs after the refresh context menu item has been clicked
        /// </summary>
        public event cmRefreshClickedEventHandler cmRefreshClicked;
        #endregion
        #region editLabel
        /// <summary>
        /// Carries no arguments, so a handler must read any label details it needs from the inbox.
        /// </summary>
        public delegate void editLabelEventHandler();
        public event editLabelEventHandler editLabel;
        #endregion
        #region RequestInsertBackground
        /// <summary>
        /// Event handler delegate for request insert background events
        /// </summary>
        public delegate void RequestInsertBackgroundEventHandler();
        /// <summary>
        /// Occurs when the user chooses to insert a new background into the drawing
        /// </summary>
        public event RequestInsertBackgroundEventHandler RequestInsertBackground;
        #endregion
        #region AddPageToSession
        /// <summary>
        /// Carries no arguments, so any page or session detail must come from the inbox itself.
        /// </summary>
        public delegate void AddPageToSessionEventHandler();
        public event AddPageToSessionEventHandler AddPageToSession;
        #endregion
        #region ActiveInboxOwnerChanged
        /// <summary>
        /// Event handler delegate for active inbox owner changed events
        /// </summary>
        public delegate void ActiveInboxOwnerChangedEventHandler(WPFInbox inbox);
        /// <summary>
        /// Occurs when the owner of the first active inbox has changed
        /// </summary>
        public static event ActiveInboxOwnerChangedEventHandler ActiveInboxOwnerChanged;
        #endregion
        #region BrowserFlagChanged
        /// <summary>
        /// Event handler delegate for browser flag changed events
        /// </summary>
        public delegate void BrowserFlagChangedEventHandler();
        /// <summary>
        /// Occurs anytime the flag for the web panel has changed
        /// </summary>
        public static event BrowserFlagChangedEventHandler BrowserFlagChanged;
        #endregion
        #region SetTextBarVisible
        /// <summary>
        /// Event handler delegate for set textbar visible events
        /// </summary>
        public delegate void SetTextBarVisibleEventHandler();
        /// <summary>
        /// Occurs whenever a text drawing object is being edited
        /// </summary>
        public event SetTextBarVisibleEventHandler SetTextBarVisible;
        #endregion
        #region SetEmbeddedPollBarVisible
        /// <summary>
        /// Event handler delegate for set poll bar visible events
        /// </summary>
        public delegate void SetEmbeddedPollBarVisibleEventHandler();
        /// <summary>
        /// Occurs whenever a poll object is added to the collection
        /// </summary>
        public event SetEmbeddedPollBarVisibleEventHandler SetEmbeddedPollBarVisible;
        #endregion
        #region IgnorePressureChanged
        /// <summary>
        /// Event handler delegate for Ignore Pressure Changed events
        /// </summary>
        public delegate void IgnorePressureChangedHandler(bool bIgnorePressure);
        /// <summary>
        /// Static like the other settings events: one subscription list is shared by every inbox. A
        /// handler added from an instance keeps that instance reachable until the handler is
        /// removed.
        /// </summary>
        public static event IgnorePressureChangedHandler IgnorePressureChanged;
        #endregion
        #region RealTimeSmoothingChanged
        /// <summary>
        /// Event handler delegate for Real Time Smoothing changed events
        /// </summary>
        public delegate void RealTimeSmoothingChangedHandler(bool bDoRealTimeSmoothing);
        /// <summary>
        /// Static, so it is raised for the type as a whole rather than for one inbox, and
        /// subscribers must unsubscribe themselves.
        /// </summary>
        public static event RealTimeSmoothingChangedHandler RealTimeSmoothingChanged;
        #endregion
        #region CheckSpellingChanged
        /// <summary>
        /// Event handler delegate for enable spell checking changed events
        /// </summary>
        public delegate void CheckSpellingChangedHandler(bool bCheckSpelling);
        /// <summary>
        /// Static, so subscribers hear this change from every inbox, not just the one they attached
        /// through.
        /// </summary>
        public static event CheckSpellingChangedHandler CheckSpellingChanged;
        #endregion
        #region WebPanelVisibleChanged
        /// <summary>
        /// Event handler delegate for web panel visible events
        /// </summary>
        public delegate void WebPanelVisibleChangedEventHandler(bool bNewWebValue);
        /// <summary>
        /// Occurs anytime the visibility of the web panel changes
        /// </summary>
        public event WebPanelVisibleChangedEventHandler WebPanelVisibleChanged;
        #endregion
        #region LostNode
        /// <summary>
        /// Event handler delegate for Lost Node events
        /// </summary>
        public delegate void LostNodeEventHandler();
        
        /// <summary>
        /// Occurs anytime the connection to the NordeDor server is lost
        /// </summary>
        public event LostNodeEventHandler LostNode;
        #endregion
        #region RequestDefaultPrivateNotesBackgroundPrefernceChange
        /// <summary>
        /// Event handler delegate for default private notes background preference events
        /// </summary>
        public delegate void RequestDefaultPrivateNotesBackgroundPreferenceChangeEventHandler();
        /// <summary>
        /// Occurs when user has selected one of the default private notes background sizes
        /// </summary>
        public event RequestDefaultPrivateNotesBackgroundPreferenceChangeEventHandler RequestDefaultPrivateNotesBackgroundPreferenceChange;
        #endregion
        #region NextAnimationEnbaledChanged
        /// <summary>
        /// Event handler delegate for next animation enabled changed events
        /// </summary>
        public delegate void NextAnimationEnabledChangedEventHandler();
        /// <summary>
        /// Occurs when the state of the next advance animation options has changed
        /// </summary>
        public event NextAnimationEnabledChangedEventHandler NextAnimationEnabledChanged;
        #endregion
        #region PreviwAnimationEnabledChanged
        /// <summary>
        /// Event handler delegate for preview animation enabled changed events
        /// </summary>
        public delegate void PreviewAnimationEnabledChangedEventHandler();
        /// <summary>
        /// Occurs when the state of the preview advance animations option has changed
        /// </summary>
        public event PreviewAnimationEnabledChangedEventHandler PreviewAnimationEnabledChanged;
        #endregion
        #region SelectionContainsAnimatableChanged
        /// <summary>
        /// Event handler delegate for selection contains animatable changed events
        /// </summary>
        public delegate void SelectionContainsAnimatableChangedEventHandler();
        /// <summary>
        /// Occurs when the selection holds animatable objects
        /// </summary>
        public event SelectionContainsAnimatableChangedEventHandler SelectionContainsAnimatableChanged;
        #endregion
        #region EditPollRequested
        /// <summary>
        /// Event handler delegate for edit poll requested events
        /// </summary>
        public delegate void EditPollRequestedHandler(NordeDorGraphicsPoll poll);
        /// <summary>
        /// Occurs when the edit poll context menu item is selected
        /// </summary>
        public event EditPollRequestedHandler EditPollRequested;
        #endregion
        #region NavigationKeyPressed
        /// <summary>
        /// Event handler delegate for navigation key events
        /// </summary>
        public delegate void NavigationKeyPressedEventHandler(KeyEventArgs e);
        /// <summary>
        /// Occurs when the user presses either page down,page up, etc key
        /// </summary>
        public event NavigationKeyPressedEventHandler NavigationKeyPressed;
        #endregion
        #region InboxBackgroundChanged
        /// <summary>
        /// Event handler delegate for Inbox Background Changed events
        /// </summary>
        public delegate void InboxBackgroundChangedEventHandler();
        /// <summary>
        /// Occurs whenever the background of the inbox has changed
        /// </summary>
        public event InboxBackgroundChangedEventHandler InboxBackgroundChanged;
        #endregion
        #region InboxDeletePanel
        /// <summary>
        /// Event handler delegate for Inbox Delete Panel events
        /// </summary>
        public delegate void InboxDeletePanel();
        /// <summary>
        /// Occurs whenever a request was made from the instructor to delete a panel
        /// </summary>
        public event InboxDeletePanel DeletePanel;
        #endregion
        #region RequestExitPreviewAnimation
        /// <summary>
        /// Event handler delegate for Request exit preview animation events
        /// </summary>
        public delegate void RequestExitPreviewAnimationHandler();
        /// <summary>
        /// Occurs whenever user wants to return back to edit mode
        /// </summary>
        public event RequestExitPreviewAnimationHandler RequestExitPreviewAnimation;
        #endregion

        #endregion

        #region Constructors

        public WPFInbox()
        {
            // Only the rubber band adorner is created here. resizeAdorner, dragRect and RubberBand
            // are still null when the constructor returns. The adorner is built for this inbox and
            // is displayed only once it sits in an AdornerLayer.
            bandAdorner = new RubberBandAdorner(this);
        }
        #endregion

        #region Methods


        #region BrowserPos
        /// <summary>
        /// Returns the browser position where the provided point is a section of 
        /// </summary>
        private BrowserPos BrowPointToPos(Point inPoint, double width, double height)
        {
            // Checks run top to bottom and the first match wins, so the order is part of the rule:
            // the full 1024 by 768 size first, then 1024-wide bands, then 768-high columns, then
            // the 512-wide cases, with G as the fallback. Sizes and coordinates are compared
            // exactly as doubles, so a width of 1023.5 or a point with Y of 0.1 matches none of
            // the sized cases.
            if (width == 1024 && height == 768)
                return BrowserPos.F;
            // A 1024-wide region is split only on whether it starts at the top. Width 1024 and
            // height 384 at (0, 0) gives B, and the same size at (0, 384) gives D. Height is not
            // checked because 1024 by 768 was already taken above.
            if (width == 1024 && inPoint.Y == 0)
                return BrowserPos.B;
            if (width == 1024)
                return BrowserPos.D;
            // Reached only when width is not 1024, so a region with height 768 gives C when it
            // starts at the left edge and E otherwise.
            if (height == 768 && inPoint.X == 0)
                return BrowserPos.C;
            if (height == 768)
                return BrowserPos.E;
            if (width == 512 && inPoint.X == 0 && inPoint.Y == 0)
                return BrowserPos.H;
            if (width == 512 && inPoint.Y == 0)
                return BrowserPos.I;
            // This test ignores width and height, so any region that gets this far with its origin
            // at (512, 384) gives J, whatever its size.
            if (inPoint.X == 512 && inPoint.Y == 384)
                return BrowserPos.J;
            // Anything else falls through to G, such as a 512-wide region at (512, 200) or a
            // region of any other size.
            if (width == 512 && inPoint.X == 0)
                return BrowserPos.K;
            else
                return BrowserPos.G;

        }
        #endregion

        #region LaunchPollDelegate
        /// <summary>
        /// Parameterless delegate. The field below stays null until it is assigned, and invoking it
        /// while null throws NullReferenceException.
        /// </summary>
        private delegate void LaunchPollDelegate();
        private LaunchPollDelegate launchPollDelegate;
        #endregion
        #region Predciates
        /// <summary>
        /// Keeps everything except GraphicsLaser objects and images flagged as laser. The is test
        /// runs before the cast and &amp;&amp; stops at the first false, so the cast only ever sees
        /// a NordeDorGraphicsImage. Being static, one instance is shared by every inbox.
        /// </summary>
        static Func<GraphicsObject, bool> IsNotLaser = new Func<GraphicsObject, bool>(
            go => !(go is GraphicsLaser) && !(go is NordeDorGraphicsImage && ((NordeDorGraphicsImage)go).IsLaser)
            );
        /// <summary>
        /// Elements whose ZIndex was never set report 0, so ties are common. OrderBy with this key
        /// is stable and keeps tied elements in their collection order.
        /// </summary>
        static Func<UIElement, int> ChildIndex = new Func<UIElement, int>(
            ui => Canvas.GetZIndex(ui)
            );
        #endregion
        #region Funcs
        /// <summary>
        /// Key for projecting graphics objects to their AdvanceAnimation in LINQ queries. It reads
        /// the property as it stands and creates nothing.
        /// </summary>
        static Func<GraphicsObject, AdvanceAnimation> GetAnimation = new Func<GraphicsObject, AdvanceAnimation>(
            go => go.Animation
            );
        #endregion
        #endregion
    }
}

/*
 * Holds the per-box state of an inbox control: flags, points and timers for pointer work,
 * selection and ink collection, the adorners and rubber band used for selecting, and the context
 * menus and items it can show. The parameterless constructor builds a Document box and then
 * attaches a rubber band adorner sized from the current tool. A private helper maps a region's
 * origin and size to a BrowserPos value by exact comparisons. Two static delegates read a UI
 * element's canvas Z-index and a graphics object's animation.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using NordeDor.ElviLio.Graphics;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Shapes;
using System.Windows.Media.Animation;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using NordeDor.ElviLio.Enums;
using System.Windows.Interop;
using System.Security.AccessControl;
using System.Windows.Ink;
using System.Windows.Threading;
using System.Xml.Linq;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Variables

        public bool isClosing = false;

        int offsetMulitpler = 0;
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
        protected MenuItem cmItemInsertBack,
                        cmItemOtherBack,
                        cmItemSendToSession,
                        cmDefaultPrivateNotesBackground;
        private bool MouseInLinkLabel;
        private bool b_StylusOverBypass;

        #endregion

        #region Events
        // The other events are in WPFInbox.EventsAndRubberBand.cs, WPFInbox.Construction.cs and
        // WPFInbox.ClearAndPaste.cs; the delegates are in WPFInbox.DelegatesAndTextMode.cs.
        #region PageChanged
        /// <summary>
        /// Occurs when the current page has been changed
        /// </summary>
        public event PageChangedEventHandler PageChanged;
        #endregion
        #region PageAdded
        /// <summary>
        /// Occurs when a new page has been added
        /// </summary>
        public event PageAddedEventHandler PageAdded;
        #endregion
        #region PageChanging
        /// <summary>
        /// Occurs just before the current page is going to be changed
        /// </summary>
        public event PageChangingEventHandler PageChanging;
        #endregion
        #region SelectedChanged
        /// <summary>
        /// Occurs when the selected panel or objects have changed
        /// </summary>
        public event SelectedChangedEventHandler SelectedChanged;
        #endregion
        #endregion

        #region Constructors

        /// <summary>
        /// Passes all setup to the constructor that takes a BoxType, fixing the type to Document.
        /// </summary>
        public WPFInbox() : this(BoxType.Document)
        {
            // Runs after the chained constructor finishes, so localTool is read only once that
            // setup is done. The adorner is bound to this box with the tool's DrawingThickness at
            // that moment, and this call does not pick up later thickness changes.
            bandAdorner = new RubberBandAdorner(this, localTool.DrawingThickness);
        }
        #endregion

        #region Methods


        #region BrowserPos
        /// <summary>
        /// Returns the browser position where the provided point is a section of 
        /// </summary>
        private BrowserPos BrowPointToPos(Point inPoint, double width, double height)
        {
            // Tests run in order and the first match wins, all with exact equality on doubles, so
            // a width of 1023.9 matches none of the 1024 cases. For example, width 1024 and height
            // 384 gives B at Y 0 and D elsewhere, while width 512 and height 768 gives C at X 0
            // and E otherwise.
            if (width == 1024 && height == 768)
                return BrowserPos.F;
            if (width == 1024 && inPoint.Y == 0)
                return BrowserPos.B;
            if (width == 1024)
                return BrowserPos.D;
            if (height == 768 && inPoint.X == 0)
                return BrowserPos.C;
            if (height == 768)
                return BrowserPos.E;
            if (width == 512 && inPoint.X == 0 && inPoint.Y == 0)
                return BrowserPos.H;
            if (width == 512 && inPoint.Y == 0)
                return BrowserPos.I;
            // This check ignores width, so any size that gets this far with its point at (512,
            // 384) yields J, and everything left falls to G.
            if (inPoint.X == 512 && inPoint.Y == 384)
                return BrowserPos.J;
            if (width == 512 && inPoint.X == 0)
                return BrowserPos.K;
            else
                return BrowserPos.G;

        }
        #endregion

        #region Predciates
        /// <summary>
        /// Shared by all instances; it returns the element's Canvas.ZIndex, which makes it a ready
        /// key for ordering children by stacking order.
        /// </summary>
        static Func<UIElement, int> ChildIndex = new Func<UIElement, int>(
            ui => Canvas.GetZIndex(ui)
            );
        #endregion
        #region Funcs
        /// <summary>
        /// Shared by all instances; it projects a GraphicsObject to its Animation, for use as a
        /// selector.
        /// </summary>
        static Func<GraphicsObject, AdvanceAnimation> GetAnimation = new Func<GraphicsObject, AdvanceAnimation>(
            go => go.Animation
            );
        #endregion
        #endregion
    }
}

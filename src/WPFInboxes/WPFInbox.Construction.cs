/*
 * Wires a WPFInbox to its collaborators when it is built and unwires it when it is torn down. Both
 * constructors call InitAndAddHandlers, which creates the context menus and the clsScroll, then
 * subscribes to scroll, canvas, drawing-tool, timer and static preference events.
 * CleanUpForDisposal undoes this: it sets isClosing, runs the base cleanup, empties the canvas
 * children, detaches the same handlers, disposes dScroll and drops the timers. The public events
 * only forward add and remove to backing delegate fields. Because the static events hold delegates
 * that target each subscribed inbox, an inbox stays reachable until its handlers are removed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows.Input;
using System.Windows.Interop;
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Enums;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Ink;
using System.Windows.Forms.Integration;


namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {

        public event WebPanelVisibleChangedEventHandler WebPanelVisibleChanged
        {
            add { WebPanelVisibleChangedEvent += value; }
            remove { WebPanelVisibleChangedEvent -= value; }
        }

        /// <summary>
        /// The new modifier hides the base event of the same name, so code holding a WPFInbox
        /// reference attaches to LostNodeEvent, while code holding a BaseBox reference reaches the
        /// base member instead.
        /// </summary>
        new public event LostNodeEventHandler LostNode
        {
            add { LostNodeEvent += value; }
            remove { LostNodeEvent -= value; }
        }

        new public event RequestDefaultPrivateNotesBackgroundPreferenceChangeEventHandler RequestDefaultPrivateNotesBackgroundPreferenceChange
        {
            add { RequestDefaultPrivateNotesBackgroundPreferenceChangeEvent += value; }
            remove { RequestDefaultPrivateNotesBackgroundPreferenceChangeEvent -= value; }
        }

        new public event NextAnimationEnabledChangedEventHandler NextAnimationEnabledChanged
        {
            add { NextAnimationEnabledChangedEvent += value; }
            remove { NextAnimationEnabledChangedEvent -= value; }
        }

        new public event PreviewAnimationEnabledChangedEventHandler PreviewAnimationEnabledChanged
        {
            add { PreviewAnimationEnabledChangedEvent += value; }
            remove { PreviewAnimationEnabledChangedEvent -= value; }
        }

        new public event SelectionContainsAnimatableChangedEventHandler SelectionContainsAnimatableChanged
        {
            add { SelectionContainsAnimatableChangedEvent += value; }
            remove { SelectionContainsAnimatableChangedEvent -= value; }
        }

        new public event EditPollRequestedHandler EditPollRequested
        {
            add { EditPollRequestedEvent += value; }
            remove { EditPollRequestedEvent -= value; }
        }

        new public event NavigationKeyPressedEventHandler NavigationKeyPressed
        {
            add { NavigationKeyPressedEvent += value; }
            remove { NavigationKeyPressedEvent -= value; }
        }

        new public event InboxBackgroundChangedEventHandler InboxBackgroundChanged
        {
            add { InboxBackgroundChangedEvent += value; }
            remove { InboxBackgroundChangedEvent -= value; }
        }

        new public event InboxDeletePanel RequestInboxDeletePanel // this two function are put in so that the main window receives events from the widget slidedeletepanel
        {
            add { RequestInboxDeletePanelEvent += value; }
            remove { RequestInboxDeletePanelEvent -= value; }
        }

        new public event RequestExitPreviewAnimationHandler RequestExitPreviewAnimation
        {
            add { RequestExitPreviewAnimationEvent += value; }
            remove { RequestExitPreviewAnimationEvent -= value; }
        }

        /// <summary>
        /// Last location for tablet pointer;
        /// </summary>
        Point lastLoc = new Point(0, 0);

        /// <summary>
        /// last pointer spot
        /// </summary>
        Point _dptLastPointerSpot = new Point(0, 0);

        /// <summary>
        /// Active flag
        /// </summary>
        bool _bActive = true;

        ArrayList hitResults = new ArrayList();
        private toolType oldTool = toolType.PenTool;                //used for toolChanged eraser event

        List<DependencyObject> hitResultsList = new List<DependencyObject>();  // Selection rectangle to capture mouse coordinates

        // Keeps track of reinserted measure of pastes
        int _iPasteOffset = -1;

        /// <summary>
        /// Starts as a rectangle at the origin sized DEFAULT_WIDTH by DEFAULT_HEIGHT.
        /// </summary>
        protected Rect canvasVisibleArea = new Rect(0, 0, DEFAULT_WIDTH, DEFAULT_HEIGHT);

        int renderingTier = -1;

        Point selectionOffset = new Point(0, 0);

        Point originalSelectionLocation = new Point(0, 0);


        /// <summary>
        /// InitAndAddHandlers subscribes to MyCanvas and localTool without null checks, so both
        /// must already exist once the base constructor and field initializers have run.
        /// </summary>
        public WPFInbox(BaseBox.BoxType myType) : base(myType)
        {

            // Assign all handlers to ALL relevant MyCanvas event handlers.
            InitAndAddHandlers();

        }

        bool b_EnableInput = true;
        /// <summary>
        /// Does the same wiring as the other constructor; only the base call differs, passing
        /// bShowUserIDs through.
        /// </summary>
        public WPFInbox(BaseBox.BoxType myType, bool bShowUserIDs)
            : base(myType, bShowUserIDs) // Boolean is to say whether box should display user ID info or not
        {

            // Assign all handlers to ALL relevant MyCanvas event handlers.
            InitAndAddHandlers();

        }

        /// <summary>
        /// Teardown counterpart of InitAndAddHandlers; every subscription made there is removed
        /// here so that scroll, tool, timer and static events no longer call into this inbox.
        /// </summary>
        public override void CleanUpForDisposal()
        {

            // Boolean checker to see if InkInbox is being closed. Is useful to check against in
            // textbox LostFocus event handler to see if textboxes need to be recreated or not.
            isClosing = true;

            // Base cleanup runs after isClosing is set, so any LostFocus handlers it triggers
            // already see the closing state.
            base.CleanUpForDisposal();

            // THE ORDER OF OPERATIONS IN THIS FUNCTION IS INDEED IMPORTANT!!! DO NOT ALTER IT!!!
            for (int i = MyCanvas.Children.Count - 1; i >= 0; i--)
            {
                UIElement uie = MyCanvas.Children[i];
                if (uie is INordeDorControl)
                {
                    // A rich text box has its handlers detached before its own CleanUpForDisposal,
                    // so events raised during that cleanup do not reach this inbox.
                    if (uie is NordeDorRichTextBox)
                    {
                        RemoveHandlers(uie as NordeDorRichTextBox);
                    }
                    ((INordeDorControl)uie).CleanUpForDisposal();
                }
                // Every child is removed from the canvas, including children that are not
                // INordeDorControl.
                MyCanvas.Children.Remove(uie);
                uie = null;
            }

            // The two full-screen text boxes are handled separately from the canvas children;
            // RemoveHandlers dereferences its argument, so both must be non-null here.
            RemoveHandlers(fullScreenTextBoxMod);
            RemoveHandlers(fullScreenTextBoxPart);
            fullScreenTextBoxMod = null;
            fullScreenTextBoxPart = null;

            if (dScroll != null)
            {
                dScroll.PageChanging -= new clsScroll.PageChangingEventHandler(dScroll_PageChanging);
                dScroll.PageChanged -= new clsScroll.PageChangedEventHandler(dScroll_PageChanged);
                dScroll.PageAdded -= new clsScroll.PageAddedEventHandler(dScroll_PageAdded);
                dScroll.Modified -= new clsScroll.ModifiedEventHandler(dScroll_Modified);
            }

            // Removing a freshly created delegate works because delegate removal matches on target
            // and method, not on the instance, so it cancels the delegate added in
            // InitAndAddHandlers.
            localTool.toolChanged -= new clsDrawingTool.toolChangedEventHandler(localTool_toolChanged);
            localTool.thicknessChanged -= new clsDrawingTool.thicknessChangedEventHandler(localTool_thicknessChanged);
            localTool.highlighterThicknessChanged -= new clsDrawingTool.highlighterThicknessChangedEventHandler(localTool_highlighterThicknessChanged);
            localTool.colorChanged -= new clsDrawingTool.colorChangedEventHandler(localTool_colorChanged);
            timPointer.Tick -= new EventHandler(timPointer_Tick);
            textModeUpdateTimer.Tick -= new EventHandler(OnTextModeUpdateTimer_Tick);
            // These four are static events; unless these removals run, the static delegate lists
            // keep this inbox alive after it closes.
            IgnorePressureChanged -= new IgnorePressureChangedHandler(WPFInbox_IgnorePressureChanged);
            RealTimeSmoothingChanged -= new RealTimeSmoothingChangedHandler(WPFInbox_RealTimeSmoothingChanged);
            BrowserFlagChanged -= new BrowserFlagChangedEventHandler(WPFInbox_BrowserFlagChanged);
            CheckSpellingChanged -= new CheckSpellingChangedHandler(WPFInbox_CheckSpellingChanged);

            // The scroll object is disposed only after its four event handlers have been detached.
            dScroll.Dispose();
            MyCanvas.CleanUpForDisposal();

            if (MyCanvas != null)
            {
                // These eleven removals mirror the canvas subscriptions in InitAndAddHandlers one
                // for one.
                MyCanvas.SelectionChanging -= new InkCanvasSelectionChangingEventHandler(MyCanvas_SelectionChanging);
                MyCanvas.SelectionChanged -= new EventHandler(MyCanvas_SelectionChanged);
                MyCanvas.PreviewStylusInAirMove -= new StylusEventHandler(MyCanvas_PreviewStylusInAirMove);
                MyCanvas.StrokeCollected -= new InkCanvasStrokeCollectedEventHandler(MyCanvas_StrokeCollected);
                MyCanvas.StrokeErasing -= new InkCanvasStrokeErasingEventHandler(MyCanvas_StrokeErasing);
                MyCanvas.SelectionMoving -= new InkCanvasSelectionEditingEventHandler(MyCanvas_SelectionMoving);
                MyCanvas.SelectionResizing -= new InkCanvasSelectionEditingEventHandler(MyCanvas_SelectionResizing);
                MyCanvas.PreviewDragEnter -= new DragEventHandler(MyCanvas_PreviewDragEnter);
                MyCanvas.PreviewDragLeave -= new DragEventHandler(MyCanvas_PreviewDragLeave);
                MyCanvas.DragOver -= new DragEventHandler(MyCanvas_DragOver);
                MyCanvas.Drop -= new DragEventHandler(MyCanvas_Drop);
            
            }

            // The timer references are dropped only after their Tick handlers are removed.
            timPointer = null;
            textModeUpdateTimer = null;

        }


        /// <summary>
        /// Detaches the eight handlers a rich text box raises into this inbox: selection font,
        /// auto-scroll, context menu, text change, text bar visibility, keyboard focus, load and
        /// dynamic renderer blocking.
        /// </summary>
        protected override void RemoveHandlers(NordeDorRichTextBox rtb)
        {
            rtb.RichTextBoxSelectionChanged -= new NordeDorRichTextBox.SelectionFontChangedHandler(RichTextBox_RichTextFontChanged);
            rtb.AutoScrollToCaret -= new NordeDorRichTextBox.AutoScrollToCaretHandler(RichTextBox_AutoScrollToCaret);
            rtb.ContextMenuOpening -= new ContextMenuEventHandler(RichTextBox_ContextMenuOpening);
            rtb.TextChanged -= new TextChangedEventHandler(richTB_TextChanged);
            rtb.ChangeTextBarVisible -= new NordeDorRichTextBox.TextBarVisibilityChangedEventHandler(callSetTextBarVisible);
            rtb.IsKeyboardFocusedChanged -= new DependencyPropertyChangedEventHandler(richTB_IsKeyboardFocusedChanged);
            rtb.Loaded -= new RoutedEventHandler(richTB_Loaded);
            rtb.RequestBlockDynamicRenderer -= new NordeDorRichTextBox.RequestBlockDynamicRendererDelegate(Object_RequestBlockDynamicRenderer);
        }


        /// <summary>
        /// Runs once per instance from either constructor. Adding a second call would double every
        /// subscription, and each event would then fire its handler twice.
        /// </summary>
        private void InitAndAddHandlers()
        {
            this.Loaded += new RoutedEventHandler(WPFInbox_Loaded);

            // Create context menu
            CreateContextMenus();

            // Initialize the scroll class and tell it what Page class the inkInbox is using.
            WPFInbox thisInbox = this;
            // A local copy is needed because, in a class, this cannot be passed by ref.
            dScroll = new clsScroll(ref thisInbox);

            // Add appropriate event handlers referring to thisInkInbox.
            dScroll.PageChanging += new clsScroll.PageChangingEventHandler(dScroll_PageChanging);
            dScroll.PageChanged += new clsScroll.PageChangedEventHandler(dScroll_PageChanged);
            dScroll.PageAdded += new clsScroll.PageAddedEventHandler(dScroll_PageAdded);
            dScroll.Modified += new clsScroll.ModifiedEventHandler(dScroll_Modified);

            // Every handler added from here on must have a matching removal in CleanUpForDisposal.
            MyCanvas.SelectionChanging += new InkCanvasSelectionChangingEventHandler(MyCanvas_SelectionChanging);
            MyCanvas.SelectionChanged += new EventHandler(MyCanvas_SelectionChanged);
            MyCanvas.PreviewStylusInAirMove += new StylusEventHandler(MyCanvas_PreviewStylusInAirMove);
            MyCanvas.StrokeCollected += new InkCanvasStrokeCollectedEventHandler(MyCanvas_StrokeCollected);
            MyCanvas.StrokeErasing += new InkCanvasStrokeErasingEventHandler(MyCanvas_StrokeErasing);
            MyCanvas.SelectionMoving += new InkCanvasSelectionEditingEventHandler(MyCanvas_SelectionMoving);
            MyCanvas.SelectionResizing += new InkCanvasSelectionEditingEventHandler(MyCanvas_SelectionResizing);
            MyCanvas.PreviewDragEnter += new DragEventHandler(MyCanvas_PreviewDragEnter);
            MyCanvas.PreviewDragLeave += new DragEventHandler(MyCanvas_PreviewDragLeave);
            MyCanvas.DragOver += new DragEventHandler(MyCanvas_DragOver);
            MyCanvas.Drop += new DragEventHandler(MyCanvas_Drop);

            localTool.toolChanged += new clsDrawingTool.toolChangedEventHandler(localTool_toolChanged);
            localTool.thicknessChanged += new clsDrawingTool.thicknessChangedEventHandler(localTool_thicknessChanged);
            localTool.highlighterThicknessChanged += new clsDrawingTool.highlighterThicknessChangedEventHandler(localTool_highlighterThicknessChanged);
            localTool.colorChanged += new clsDrawingTool.colorChangedEventHandler(localTool_colorChanged);

            timPointer = new DispatcherTimer();
            // TimeSpan ticks are 100 ns, so 800000 ticks gives an 80 ms interval.
            timPointer.Interval = new TimeSpan(800000);
            timPointer.Tick += new EventHandler(timPointer_Tick);

            textModeUpdateTimer = new DispatcherTimer(); // Used to update the text toolbar if her update resulted in needing another update.
            // 20000000 ticks of 100 ns each gives a 2 second interval.
            textModeUpdateTimer.Interval = new TimeSpan(20000000);
            textModeUpdateTimer.Tick += new EventHandler(OnTextModeUpdateTimer_Tick);

            #region Static handlers

            // Every live inbox subscribes to these static events, so a single preference change
            // reaches all open inboxes at once.
            IgnorePressureChanged += new IgnorePressureChangedHandler(WPFInbox_IgnorePressureChanged);
            RealTimeSmoothingChanged += new RealTimeSmoothingChangedHandler(WPFInbox_RealTimeSmoothingChanged);
            CheckSpellingChanged += new CheckSpellingChangedHandler(WPFInbox_CheckSpellingChanged);
            #endregion Static handes
            #region Static Preference
            BrowserFlagChanged += new BrowserFlagChangedEventHandler(WPFInbox_BrowserFlagChanged);
            #endregion Static Preference

            // This must follow CreateContextMenus, which is the step in this method that precedes
            // assigning cmDefault.
            MyCanvas.ContextMenu = cmDefault;

            // Making the inbox a focus scope gives it its own logical focus, so each inbox
            // remembers its focused element separately from other scopes.
            FocusManager.SetIsFocusScope(this, true);
        }

        /// <summary>
        /// Applies the spelling setting only to the rich text box that is currently active; when
        /// none is active, nothing changes here.
        /// </summary>
        private void WPFInbox_CheckSpellingChanged(bool value)
        {
            if (activeRichTextBox != null)
            {
                activeRichTextBox.SpellCheck.IsEnabled = value;
            }
        }
        
        #region Static Preference

        /// <summary>
        /// Navigation is allowed for any BrowserFlag value except BrowserLocked; when there is no
        /// embedded page, the change is ignored.
        /// </summary>
        private void WPFInbox_BrowserFlagChanged()
        {

            if (EmbeddedPage != null)
                EmbeddedPage.AllowNavigation = BrowserFlag != NordeDor.ElviLio.Enums.BrowserFlag.BrowserLocked;

        }
        #endregion Static Preference 

        /// <summary>
        /// Adapts the canvas event signature to the parameterless overload that does the work.
        /// </summary>
        private void MyCanvas_SelectionChanged(object sender, EventArgs e)
        {
            MyCanvas_SelectionChanged();
        }

        #region IgnorePressure
        //IgnorePressure support for all

        static event IgnorePressureChangedHandler IgnorePressureChanged
        {
            // The backing delegate is static and the event is not public, so only WPFInbox code
            // can subscribe, and every instance shares one invocation list.
            add { IgnorePressureChangedEvent += value; }
            remove { IgnorePressureChangedEvent -= value; }
        }

        #endregion IgnorePressure

        #region RealTimeSmoothing
        // RealTimeSmoothing support for all
        static event RealTimeSmoothingChangedHandler RealTimeSmoothingChanged
        {
            add { RealTimeSmoothingChangedEvent += value; }
            remove { RealTimeSmoothingChangedEvent -= value; }
        }

        #endregion RealTimeSmoothing

        #region CheckSpelling

        /// <summary>
        /// Unlike the two events above, this static event is public, so code outside the class can
        /// also listen for spelling changes.
        /// </summary>
        public static event CheckSpellingChangedHandler CheckSpellingChanged
        {
            add { CheckSpellingChangedEvent += value; }
            remove { CheckSpellingChangedEvent -= value; }
        }
        #endregion CheckSpelling

    }
}

/*
 * Reacts to changes in the canvas selection and exposes the inbox's state through properties. When
 * the selection changes, it reports whether exactly one animatable object is selected and rebuilds
 * the resize adorner around the selected elements and strokes. It then picks the text bar, the
 * poll bar or neither, and clears edit state on elements that left the selection. While the
 * adorner is dragged, the resize callback keeps the rectangle 12 units inside the canvas edges.
 * The page-scroll handlers forward page events to subscribers, several setters switch tools or
 * raise change events, and CreateContextMenus builds the selection, text box, full-panel and
 * default menus.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

using System.Windows.Threading;

using Microsoft.Win32;
using System.Linq;
using NordeDor.Common;
using NordeDor.ElviLio.Enums;

using NordeDor.ElviLio.WPFUtilities;


namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        /// <summary>
        /// Works in a fixed order: snapshot the selection, drop the old resize adorner, scan for
        /// animatables and raise the event, build a new adorner, choose which toolbar to show, then
        /// clear edit state on elements that left the selection. The snapshot has to come first
        /// because the last step compares against it.
        /// </summary>
        private void MyCanvas_SelectionChanged()
        {
            // The handler sets IsSelectionChanging itself around MyCanvas.Select(null, null)
            // further down. If that call re-enters this method, this check returns at once instead
            // of rebuilding adorners and toolbars again.
            if (MyCanvas.IsSelectionChanging)
            {
                return;
            }

            // This is taken before anything changes. At the end, Except over this snapshot finds
            // the elements that were selected on entry but are no longer selected.
            ReadOnlyCollection<UIElement> previousSelection = MyCanvas.GetSelectedElements();

            //reset adorners
            removeResizeAdorner();

            // The try covers only the animatable scan and its event. If either throws, the error
            // is logged and the adorner and toolbar steps below still run.
            try
            {
                //find animatable objs
                bool foundAnim = false;
                // This becomes true as soon as a second animatable is found. The loop then stops
                // and firstIndex goes back to -1, so a multi-selection never reports an animation
                // index.
                bool multiSelected = false;
                bool drawObject = false;
                // This holds the position, in the current page's animation list, of the first
                // animation on the single selected animatable. For example, if that animation is
                // third in the page list, the value is 2. It stays -1 when nothing selected is
                // animated.
                int firstIndex = -1;
                foreach (UIElement el in MyCanvas.GetSelectedElements())
                {
                    if (el is IAnimatable) //animatable = any drawn object
                    {
                        if (foundAnim)
                        {
                            multiSelected = true;
                            firstIndex = -1;
                            break;
                        }
                        foundAnim = true;

                        // Only a rich text box whose contents colour is Transparent sets
                        // drawObject. For any other animatable it stays false, so only that case
                        // blocks the single-animatable flag below.
                        if (el is NordeDorRichTextBox)
                            drawObject = (((NordeDorRichTextBox)el).getContentsColor() == ContentsColor.Transparent);

                        IAnimatable iA = el as IAnimatable;
                        if (iA.AnimationList.Count > 0) // if has an animation
                        {
                            // IndexOf gives -1 when the object's first animation is not in the
                            // current page's list, so firstIndex can stay -1 even for an animated
                            // object.
                            firstIndex = dScroll.CurrentPage.AnimationList.IndexOf(iA.AnimationList[0]);
                        }
                    }
                }

                //here we are setting the value of the animatable true if there is one animatable in the list and false if
                //  there are more than one animatables or if there are none.
                if (SelectionContainsAnimatableChangedEvent != null)
                {
                    // The first argument is true only when one animatable was found, elements plus
                    // strokes add up to exactly 1, and that object is not a transparent text box.
                    // For example, one image plus one selected stroke gives a count of 2, so the
                    // flag is false even though multiSelected is false.
                    SelectionContainsAnimatableChangedEvent(foundAnim
                            && MyCanvas.GetSelectedElements().Count + MyCanvas.GetSelectedStrokes().Count == 1
                            && !drawObject, multiSelected, firstIndex);
                }
            }
            catch (Exception err)
            {
                Log.WriteException(err);
            }

            // add resize adorner
            if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0)
            {
                // The new adorner covers the currently selected elements and strokes and gets a
                // fixed size of 768 by 1024. One is created on every selection change that leaves
                // anything selected.
                resizeAdorner = new NordeDorResizeAdorner(MyCanvas, MyCanvas.GetSelectedElements(), MyCanvas.GetSelectedStrokes());
                resizeAdorner.Width = 768;
                resizeAdorner.Height = 1024;

                // When this check fails, the adorner is still created and its ObjectResizing event
                // still subscribed, but it is not added to the adorner layer; only an error is
                // logged.
                if (m_CanvasAdorner != null)
                {
                    m_CanvasAdornerLayer.Add(resizeAdorner);
                }
                else
                {
                    Log.WriteError(
                        "No Adorner Layer: cannot add adorner to layer");
                }
                // Each new adorner is hooked to resizeAdorner_ObjectResizing, which can move the
                // dragged rectangle before it is applied.
                resizeAdorner.ObjectResizing += new NordeDorResizeAdorner.AdornerObjectResizingEventHandler(resizeAdorner_ObjectResizing);
            }
            //end adorner stuff

            if (MyCanvas.GetSelectedStrokes().Count == 0
                && MyCanvas.GetSelectedElements().Count == 1
                && MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox)
            {
                // This branch runs for a lone rich text box with no strokes selected, and it shows
                // the text bar.
                callSetTextBarVisible(true, false);

                //make all adorners invisible
                AdornerLayer al = AdornerLayer.GetAdornerLayer(MyCanvas.GetSelectedElements()[0]);
                if (al != null)
                {
                    // In the selected element's adorner layer, every adorner except the five
                    // listed types is collapsed. Link labels, bypass, ink canvas, resize and
                    // rubber-band adorners keep their current visibility.
                    foreach (Adorner a in LogicalTreeHelper.GetChildren(al))
                    {
                        if (!(a is LinkLabelAdorner)
                            && !(a is BypassAdorner)
                            && !(a is InkCanvasAdorner)
                            && !(a is NordeDorResizeAdorner)
                            && !(a is RubberBandAdorner))
                            a.Visibility = Visibility.Collapsed;
                    }
                }
            }
            else if (MyCanvas.GetSelectedStrokes().Count == 0
                && MyCanvas.GetSelectedElements().Count == 1
                && MyCanvas.GetSelectedElements()[0] is EmbeddedPoll)
            {
                // A lone poll shows the poll bar, passing the poll's colour converted from a media
                // colour and its own font size.
                EmbeddedPoll p = (EmbeddedPoll)MyCanvas.GetSelectedElements()[0];
                if
                    (SetEmbeddedPollBarVisibleEvent != null)
                {
                    SetEmbeddedPollBarVisibleEvent(true, ColorConversion.ConvertFromMediaColor(p.Color), p.TextFontSize);
                }

                //make all adorners invisible
                AdornerLayer al = AdornerLayer.GetAdornerLayer(MyCanvas.GetSelectedElements()[0]);
                if (al != null)
                {
                    foreach (Adorner a in LogicalTreeHelper.GetChildren(al))
                    {
                        if (!(a is LinkLabelAdorner)
                            && !(a is BypassAdorner)
                            && !(a is InkCanvasAdorner)
                            && !(a is NordeDorResizeAdorner)
                            && !(a is RubberBandAdorner))
                            a.Visibility = Visibility.Collapsed;
                    }
                }
            }
            else
            {
                // When neither a single text box nor a single poll is selected, both bars are
                // hidden. The poll bar receives the tool's drawing colour and a size of 20.
                callSetTextBarVisible(false, false);

                if (SetEmbeddedPollBarVisibleEvent != null)
                {
                    SetEmbeddedPollBarVisibleEvent(false, localTool.drawingColor, 20);
                }

                // The flag is raised around Select so that any selection notification it triggers
                // hits the guard at the top of this method.
                MyCanvas.IsSelectionChanging = true;
                // This clears only the canvas's own selection. The resize adorner built above keeps
                // it, and MyCanvas.GetSelectedStrokes and GetSelectedElements read it from there, so
                // a multi-selection or a stroke selection survives this handler.
                MyCanvas.Select(null, null);
                MyCanvas.IsSelectionChanging = false;
            }

            // This redraws the canvas after the adorner and selection changes above.
            MyCanvas.InvalidateVisual();

            //set the isSelected (and hence editable) properties of the other rtf boxes
            IEnumerable<UIElement> deselectedElements = previousSelection.Except(MyCanvas.GetSelectedElements());
            // Elements in the entry snapshot that are no longer selected lose edit state.
            foreach (NordeDorRichTextBox c in deselectedElements.OfType<NordeDorRichTextBox>())
            {
                // isTextBoxOpen scans canvas boxes for isSelected. Clearing the flag here stops a
                // box that left the selection from still counting as open.
                c.isSelected = false;
            }
            foreach (EmbeddedPoll p in deselectedElements.OfType<EmbeddedPoll>())
            {
                // Polls that left the selection lose both content editing and font changes.
                p.EditAllowed = false;
                p.FontChangeAllowed = false;
            }
            // This runs last, after the selection and edit flags have settled.
            MarkBypassablesAsCovered();
        }

        /// <summary>
        /// The base implementation runs first, then the full selection handler re-runs, so the
        /// adorner and toolbars are rebuilt for the current selection.
        /// </summary>
        protected override void InvalidateSelection()
        {
            base.InvalidateSelection();
            MyCanvas_SelectionChanged();
        }

        /// <summary>
        /// The rectangle is passed by ref, so moving its Location here changes what the adorner
        /// applies; the size is never changed. The checks run right, bottom, top, then left, and a
        /// later one overrides an earlier one. Example: on a 768-wide canvas, a 100-wide rect at
        /// left 700 has right 800 &gt; 756, so left becomes 768 - 100 - 12 = 656. A rect wider than
        /// 744 first gets left &lt; 12 from the right check, then the left check sets it to 12.
        /// </summary>
        private void resizeAdorner_ObjectResizing(ref Rect resizeRect)
        {
            // check to see if the rect bumps any of the edges of the canvas
            try
            {
                if (resizeRect.Right > MyCanvas.Width - 12)
                {
                    resizeRect.Location = new Point(MyCanvas.Width - resizeRect.Width - 12, resizeRect.Top);
                }
                if (resizeRect.Bottom > MyCanvas.Height - 12)
                {
                    resizeRect.Location = new Point(resizeRect.Left, MyCanvas.Height - resizeRect.Height - 12);
                }
                if (resizeRect.Top < 12)
                {
                    resizeRect.Location = new Point(resizeRect.Left, 12);
                }
                if (resizeRect.Left < 12)
                {
                    resizeRect.Location = new Point(12, resizeRect.Top);
                }

                // This is true when the tool's active element is not among the selected elements.
                _bSelectionChanged = !(MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement));

                // Every selected rich text box is flagged as resized, not only the active one.
                foreach (NordeDorRichTextBox r in MyCanvas.GetSelectedElements().OfType<NordeDorRichTextBox>())
                    r.Resized = true;
            }
            catch (Exception err)
            {
                Log.WriteException(err);
            }
        }

        /// <summary>
        /// Text Mode methods
        /// </summary>

        public void SuspendTextMode()
        {
            // This acts only in active text mode, where activeRichTextBox resolves to a
            // full-screen box. It stops the update timer, then saves that box's list state so
            // ResumeTextMode can restore it.
            if (localTool.activeTextMode)
            {
                textModeUpdateTimer.Stop();
                activeRichTextBox.PersistListState();
            }
        }

        /// <summary>
        /// The timer restarts only for the text mode tool with no replay running and input enabled.
        /// The font-detail refresh and list-state restore below happen whenever an active box
        /// exists, whatever the tool.
        /// </summary>
        public void ResumeTextMode()
        {
            if (localTool.currentTool == toolType.TextModeTool
                && !localTool.activeReplay && EnableInput)
            {
                setTextModeVisible();
                textModeUpdateTimer.Start();
            }
            if (activeRichTextBox != null)
            {
                activeRichTextBox.FindSelectionFontDetails();

                //reset list state here
                if (String.IsNullOrEmpty(activeRichTextBox.Text)
                        || activeRichTextBox.Text.Equals("\r\n"))
                {
                    // The saved list state is restored only when the box is empty or holds just
                    // "\r\n", so existing text is never given a restored list state.
                    activeRichTextBox.LoadPersistedListState();
                }

            }
        }

        /// <summary>
        /// Subscribers get the active page and the page count first, then the page number is drawn
        /// for the active page.
        /// </summary>
        private void dScroll_PageChanged()
        {
            if (PageChanged != null)
            {
                // The same values are passed as for PageAdded.
                PageChanged(dScroll.activePage, dScroll.PageCount);
            }
            drawPageNumber(dScroll.activePage);
        }

        private void dScroll_PageAdded()
        {
            if (PageAdded != null)
            {
                PageAdded(dScroll.activePage, dScroll.PageCount);
            }
        }

        private void dScroll_Modified()
        {
            if (ModifiedEvent != null)
            {
                ModifiedEvent();
            }
        }

        /// <summary>
        /// If an animation preview was running, ContinueAnimationPreview is called before the flag
        /// is cleared. The flag is cleared either way, so no preview carries over to the next page.
        /// </summary>
        private void dScroll_PageChanging()
        {
            if (b_PreviewAnimations && ContinueAnimationPreview != null)
                ContinueAnimationPreview();

            b_PreviewAnimations = false;
            if (PageChanging != null)
            {
                // Subscribers receive dScroll.activePage as it is at the time of this call.
                PageChanging(dScroll.activePage);
            }

        }
        /// <summary>
        /// This is true when the stored owner box type equals this inbox's box type.
        /// </summary>
        private bool IsFocusOwner
        {
            get
            {
                return (_bActiveInboxOwner == this.MyBoxType);
            }
        }

        /// <summary>
        /// This returns an empty string rather than null when there is no web panel.
        /// </summary>
        public string BrowseURL
        {
            get
            {
                if (localTool.theWebPanel != null)
                    return localTool.theWebPanel.URL;
                else
                    return string.Empty;
            }
        }


        /// <summary>
        /// This returns an empty string rather than null when there is no web panel.
        /// </summary>
        public string BrowseContent
        {
            get
            {
                if (localTool.theWebPanel != null)
                    return localTool.theWebPanel.EmbeddedContent;
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// Outside text mode, this returns the selected canvas box when isTextBoxOpen holds and
        /// exactly one plain box is the only selection. In active text mode it returns one of the
        /// two full-screen boxes. It returns null in every other case, and on any exception after
        /// logging it.
        /// </summary>
        public NordeDorRichTextBox activeRichTextBox
        {
            get
            {
                try
                {
                    // The exact type check leaves out subclasses of NordeDorRichTextBox, while
                    // isTextBoxOpen only requires one selected element with no strokes and some
                    // selected rich text box on the canvas.
                    if (isTextBoxOpen && !localTool.activeTextMode && MyCanvas.GetSelectedElements().Count == 1
                        && MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements()[0].GetType() == typeof(NordeDorRichTextBox))
                        return (NordeDorRichTextBox)MyCanvas.GetSelectedElements()[0];
                    else if (localTool.activeTextMode)
                    {
                        // A Moderator gets the moderator full-screen box; every other user type
                        // gets the participant box.
                        if (m_UserType == ObjectUserType.Moderator)
                            return fullScreenTextBoxMod;
                        else
                            return fullScreenTextBoxPart;
                    }

                    return null;
                }
                catch (Exception err)
                {
                    Log.WriteException(err);
                    return null;
                }
            }
        }

        /// <summary>
        /// This is true if any selected element is a poll, even inside a multi-selection with other
        /// elements.
        /// </summary>
        public Boolean PollSelected
        {
            get
            {
                foreach (UIElement uie in MyCanvas.GetSelectedElements())
                {
                    if (uie is EmbeddedPoll)
                        return true;
                }
                return false;
            }
        }

        /// <summary>
        /// The setter stores the value, redraws, calls Commit, adjusts the tool and only then sets
        /// canvas visibility. Hidden keeps the canvas's layout space while it is not shown.
        /// </summary>
        public bool Active
        {
            get
            {
                return _bActive;
            }
            set
            {
                _bActive = value;

                this.InvalidateVisual();
                Commit();

                // Deactivating while in text mode switches the tool to the pen and raises
                // ToolChangedEvent with the new tool.
                if (localTool.currentTool == toolType.TextModeTool && !value)
                {
                    localTool.currentTool = toolType.PenTool;
                    if (ToolChangedEvent != null)
                    {
                        ToolChangedEvent(toolType.PenTool, true);
                    }
                }
                else if (localTool.currentTool == toolType.TextModeTool)
                {
                    // Reactivating while the text mode tool is current shows text mode again, but
                    // only when input is enabled.
                    if (value && EnableInput)
                    {
                        setTextModeVisible();
                    }
                }

                if (value)
                    MyCanvas.Visibility = Visibility.Visible;
                else
                {
                    MyCanvas.Visibility = Visibility.Hidden;
                }
            }
        }

        /// <summary>
        /// This is true while the canvas holds mouse or stylus capture, the shared palette is
        /// active, controls are open or a replay runs.
        /// </summary>
        public bool Interacting
        {
            get
            {
                if (MyCanvas.IsMouseCaptured
                    || MyCanvas.IsStylusCaptured
                    || clsDrawingTool.activePalette
                    || _bOpenControls
                    || localTool.activeReplay)
                    return true;
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// The value is stored and SelectedChanged is raised even when the canvas adorner is
        /// missing; only the adorner update is skipped.
        /// </summary>
        public bool Selected
        {
            get
            {
                return _bSelected;
            }
            set
            {
                _bSelected = value;
                if (m_CanvasAdorner != null)
                {
                    m_CanvasAdorner.InboxSelected = value;
                    m_CanvasAdorner.InvalidateVisual();
                }
                else
                {
                    Log.WriteError(
                        "Canvas adorner is null: cannot update based on Selected");
                }

                if (SelectedChanged != null)
                {
                    SelectedChanged(value);
                }
            }
        }

        public bool isTextBoxOpen
        {
            get
            {
                // Active text mode counts as open. Otherwise, the selection must be one element
                // with no strokes, and some box among the canvas children must have isSelected
                // set.
                try
                {
                    if (localTool.activeTextMode)
                        return true;

                    if (MyCanvas.GetSelectedElements().Count == 1 && MyCanvas.GetSelectedStrokes().Count == 0)
                    {
                        foreach (NordeDorRichTextBox rtb in MyCanvas.Children.OfType<NordeDorRichTextBox>())
                            if (rtb.isSelected)
                                return true;
                    }

                    return false;
                }
                catch (Exception err)
                {
                    // Errors are logged and reported as no open box.
                    Log.WriteException(err);
                    return false;
                }
            }
        }

        public BrowserPos BrowserLocation
        {
            get
            {
                // This converts the stored browser location against the host's current width and
                // height on each read.
                return BrowPointToPos(webBrowserLocation, EmbeddedPageHost.Width, EmbeddedPageHost.Height);
            }
        }

        public bool SetWasInverted
        {
            set
            {
                wasInverted = value;
            }
        }

        public toolType OldTool
        {
            get { return oldTool; }
            set { oldTool = value; }
        }

        public ObjectUserType eraserUserType
        {
            get
            {
                return _EraserUserType;
            }
            set
            {
                _EraserUserType = value;
            }
        }

        public override ObjectUserType userType
        {
            get
            {
                return m_UserType;
            }
            set
            {
                m_UserType = value;
                setContextMenus();
                // Changing the user type rebuilds the context menus. Text mode is shown again
                // under the same tool and input conditions used elsewhere.
                if (localTool.currentTool == toolType.TextModeTool && EnableInput)
                    setTextModeVisible();
            }
        }

        public bool undoing
        {
            get
            {
                return _bUndoing;
            }
            set
            {
                _bUndoing = value;
            }
        }

        public bool selectingAll
        {
            get
            {
                return _bSelectingAll;
            }
            set
            {
                _bSelectingAll = value;
            }
        }

        /// <summary>
        /// Navigation is blocked while ink is being collected or a replay runs.
        /// </summary>
        public bool UserCanNavigate
        {
            get
            {
                if (_bCollectingInk || localTool.activeReplay)
                    return false;
                else return true;
            }
        }


        /// <summary>
        /// This is false when the inbox is inactive, or when an embedded page and host exist and
        /// the browser position works out to Full. Any exception also gives false.
        /// </summary>
        public bool canInsert
        {
            get
            {
                try
                {
                    if (!Active ||
                        (EmbeddedPage != null && EmbeddedPageHost != null && BrowPointToPos(webBrowserLocation, EmbeddedPageHost.Width, EmbeddedPageHost.Height) == BrowserPos.Full))
                     {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                catch (Exception err)
                {
                    Log.WriteException(err);
                    return false;
                }
            }

        }

        public int GroupNumber
        {
            get
            {
                return _iGroupNumber;
            }
            set
            {
                _iGroupNumber = value;
            }
        }

        /// <summary>
        /// Only the current page's animation list is checked.
        /// </summary>
        public Boolean HasAnimation
        {
            get
            {
                return dScroll.CurrentPage.AnimationList.Count > 0;
            }
        }

        /// <summary>
        /// Each set raises IgnorePressureChangedEvent with the new value, even when the value is
        /// unchanged. This setting is static and shared by all inboxes.
        /// </summary>
        public static bool IgnorePressure
        {
            get { return _bIgnorePressure; }
            set
            {
                _bIgnorePressure = value;
                if (IgnorePressureChangedEvent != null)
                    IgnorePressureChangedEvent(value);
            }
        }

        /// <summary>
        /// Each set raises RealTimeSmoothingChangedEvent with the new value, even when the value is
        /// unchanged.
        /// </summary>
        public static bool RealTimeSmoothing
        {
            get { return _bRealTimeSmoothing; }
            set
            {
                _bRealTimeSmoothing = value;
                if (RealTimeSmoothingChangedEvent != null)
                    RealTimeSmoothingChangedEvent(value);
            }
        }
        /// <summary>
        /// Each set raises CheckSpellingChangedEvent with the new value, even when the value is
        /// unchanged.
        /// </summary>
        public static bool CheckSpelling
        {
            get { return _bCheckSpelling; }
            set
            {
                _bCheckSpelling = value;
                if (CheckSpellingChangedEvent != null)
                    CheckSpellingChangedEvent(value);
            }
        }
        /// <summary>
        /// The two full-screen text mode IDs are checked before the canvas children, so they
        /// resolve even though those boxes are not searched for on the canvas. Otherwise the first
        /// canvas box with a matching UniqueID is returned, or null if none matches.
        /// </summary>
        private NordeDorRichTextBox findRichTextBox(Guid inGuid)
        {
            //check to see if we are looking for the full screen panel
            if (inGuid == g_TextModeModID)
                return fullScreenTextBoxMod;
            else if (inGuid == g_TextModePartID)
                return fullScreenTextBoxPart;

            //check all of the elements on this canvas for one that matches the guid
            foreach (NordeDorRichTextBox curTB in MyCanvas.Children.OfType<NordeDorRichTextBox>())
            {
                if (curTB.UniqueID.Equals(inGuid))
                {
                    return curTB;
                }
            }

            //guid not found on this canvas
            return null;
        }

        /// <summary>
        /// Builds four menus: selection, text box, full panel and default. Cut, copy and paste
        /// items in every menu share the same three click handlers. Undo, redo and select-all use
        /// WPF application commands with a CommandTarget binding instead of click handlers.
        /// </summary>
        void CreateContextMenus()
        {
            //context menu stuff start
            cmSelection = new ContextMenu();
            cmSelection.Name = "cmSelection";
            MenuItem selCut = new MenuItem();
            selCut.Header = Properties.Resources.Cut;
            selCut.Click += new RoutedEventHandler(cmItemCut_Click);
            MenuItem selCopy = new MenuItem();
            selCopy.Header = Properties.Resources.Copy;
            selCopy.Click += new RoutedEventHandler(cmItemCopy_Click);
            MenuItem selPaste = new MenuItem();
            selPaste.Header = Properties.Resources.Paste;
            selPaste.Click += new RoutedEventHandler(cmItemPaste_Click);
            Separator selSep1 = new Separator();
            selSep1.Name = "sep1";
            selSep1.Visibility = Visibility.Visible;
            MenuItem selDel = new MenuItem();
            selDel.Header = Properties.Resources.Delete;
            selDel.Click += new RoutedEventHandler(cmItemDelete_Click);

            cmSelection.Items.Add(selCut);
            cmSelection.Items.Add(selCopy);
            cmSelection.Items.Add(selPaste);
            cmSelection.Items.Add(selSep1);
            cmSelection.Items.Add(selDel);

            //text mode context menu
            cmTextBox = new ContextMenu();
            cmTextBox.Name = "cmTextBox";
            MenuItem cmTBUndo = new MenuItem();
            cmTBUndo.Name = "cmTBUndo";
            cmTBUndo.Header = Properties.Resources.Undo;
            // Undo is a routed command, so the bound CommandTarget decides which element handles
            // it.
            cmTBUndo.Command = ApplicationCommands.Undo;
            Binding cmTBUndoBinding = new Binding();
            cmTBUndoBinding.ElementName = "this.activeRichTextBox";
            cmTBUndo.SetBinding(MenuItem.CommandTargetProperty, cmTBUndoBinding);

            MenuItem cmTBRedo = new MenuItem();
            cmTBRedo.Name = "cmTBRedo";
            cmTBRedo.Header = Properties.Resources.Redo;
            cmTBRedo.Command = ApplicationCommands.Redo;
            Binding cmTBRedoBinding = new Binding();
            cmTBRedoBinding.ElementName = "this.activeRichTextBox";
            cmTBRedo.SetBinding(MenuItem.CommandTargetProperty, cmTBRedoBinding);

            Separator cmTBSep1 = new Separator();
            cmTBSep1.Name = "cmTBSeparator1";
            cmTBSep1.Visibility = Visibility.Visible;

            MenuItem cmTBCut = new MenuItem();
            cmTBCut.Name = "cmTBCut";
            cmTBCut.Header = Properties.Resources.Cut;
            cmTBCut.Click += new RoutedEventHandler(cmItemCut_Click);

            MenuItem cmTBCopy = new MenuItem();
            cmTBCopy.Name = "cmTBCopy";
            cmTBCopy.Header = Properties.Resources.Copy;
            cmTBCopy.Click += new RoutedEventHandler(cmItemCopy_Click);

            MenuItem cmTBPaste = new MenuItem();
            cmTBPaste.Name = "cmTBPaste";
            cmTBPaste.Header = Properties.Resources.Paste;
            cmTBPaste.Click += new RoutedEventHandler(cmItemPaste_Click);

            Separator cmTBSep2 = new Separator();
            cmTBSep2.Name = "cmTBSeparator2";
            cmTBSep2.Visibility = Visibility.Visible;

            MenuItem cmTBSelectAll = new MenuItem();
            cmTBSelectAll.Name = "cmTBSelectAll";
            cmTBSelectAll.Header = Properties.Resources.SelectAll;
            cmTBSelectAll.Command = ApplicationCommands.SelectAll;
            Binding cmTBSelectAllBinding = new Binding();
            cmTBSelectAllBinding.ElementName = "this.activeRichTextBox";
            cmTBSelectAll.SetBinding(MenuItem.CommandTargetProperty, cmTBSelectAllBinding);

            cmTextBox.Items.Add(cmTBUndo);
            cmTextBox.Items.Add(cmTBRedo);
            cmTextBox.Items.Add(cmTBSep1);
            cmTextBox.Items.Add(cmTBCut);
            cmTextBox.Items.Add(cmTBCopy);
            cmTextBox.Items.Add(cmTBPaste);
            cmTextBox.Items.Add(cmTBSep2);
            cmTextBox.Items.Add(cmTBSelectAll);


            //text mode context menu
            cmFullPanel = new ContextMenu();
            cmFullPanel.Name = "cmFullPanel";
            MenuItem cmFPUndo = new MenuItem();
            cmFPUndo.Name = "cmFPUndo";
            cmFPUndo.Header = Properties.Resources.Undo;
            cmFPUndo.Command = ApplicationCommands.Undo;
            Binding cmFPUndoBinding = new Binding();
            cmFPUndoBinding.ElementName = "this.activeRichTextBox";
            cmFPUndo.SetBinding(MenuItem.CommandTargetProperty, cmFPUndoBinding);

            MenuItem cmFPRedo = new MenuItem();
            cmFPRedo.Name = "cmFPRedo";
            cmFPRedo.Header = Properties.Resources.Redo;
            Binding cmFPRedoBinding = new Binding();
            cmFPRedo.Command = ApplicationCommands.Redo;
            cmFPRedoBinding.ElementName = "this.activeRichTextBox";
            cmFPRedo.SetBinding(MenuItem.CommandTargetProperty, cmFPRedoBinding);

            Separator cmFPSep1 = new Separator();
            cmFPSep1.Name = "cmFPSeparator1";
            cmFPSep1.Visibility = Visibility.Visible;

            MenuItem cmFPCut = new MenuItem();
            cmFPCut.Name = "cmFPCut";
            cmFPCut.Header = Properties.Resources.Cut;
            cmFPCut.Click += new RoutedEventHandler(cmItemCut_Click);

            MenuItem cmFPCopy = new MenuItem();
            cmFPCopy.Name = "cmFPCopy";
            cmFPCopy.Header = Properties.Resources.Copy;
            cmFPCopy.Click += new RoutedEventHandler(cmItemCopy_Click);

            MenuItem cmFPPaste = new MenuItem();
            cmFPPaste.Name = "cmFPPaste";
            cmFPPaste.Header = Properties.Resources.Paste;
            cmFPPaste.Click += new RoutedEventHandler(cmItemPaste_Click);

            Separator cmFPSep2 = new Separator();
            cmFPSep2.Name = "cmFPSeparator2";
            cmFPSep2.Visibility = Visibility.Visible;

            MenuItem cmFPSelectAll = new MenuItem();
            cmFPSelectAll.Name = "cmFPSelectAll";
            cmFPSelectAll.Header = Properties.Resources.SelectAll;
            cmFPSelectAll.Command = ApplicationCommands.SelectAll;
            Binding cmFPSelectAllBinding = new Binding();
            cmFPSelectAllBinding.ElementName = "this.activeRichTextBox";
            cmFPSelectAll.SetBinding(MenuItem.CommandTargetProperty, cmFPSelectAllBinding);

            Separator cmFPSep3 = new Separator();
            cmFPSep3.Name = "cmFPSeparator3";
            cmFPSep3.Visibility = Visibility.Visible;

            // The background items reuse the default menu's lined, graph, blank and other
            // handlers, so both menus change backgrounds the same way.
            MenuItem cmFPItemLined = new MenuItem();
            cmFPItemLined.Name = "cmFPItemLined";
            cmFPItemLined.Header = Properties.Resources.LinedPaper;
            cmFPItemLined.Click += new RoutedEventHandler(cmItemLined_Click);

            MenuItem cmFPItemGraph = new MenuItem();
            cmFPItemGraph.Name = "cmFPItemGraph";
            cmFPItemGraph.Header = Properties.Resources.GraphPaper;
            cmFPItemGraph.Click += new RoutedEventHandler(cmItemGraph_Click);

            MenuItem cmFPItemBlank = new MenuItem();
            cmFPItemBlank.Name = "cmFPItemBlank";
            cmFPItemBlank.Header = Properties.Resources.Blank;
            cmFPItemBlank.Click += new RoutedEventHandler(cmItemBlank_Click);

            MenuItem cmFPItemOther = new MenuItem();
            cmFPItemOther.Name = "cmFPItemOther";
            cmFPItemOther.Header = Properties.Resources.OtherBackgrounds;
            cmFPItemOther.Click += new RoutedEventHandler(cmItemOther_Click);

            cmFullPanel.Items.Add(cmFPUndo);
            cmFullPanel.Items.Add(cmFPRedo);
            cmFullPanel.Items.Add(cmFPSep1);
            cmFullPanel.Items.Add(cmFPCut);
            cmFullPanel.Items.Add(cmFPCopy);
            cmFullPanel.Items.Add(cmFPPaste);
            cmFullPanel.Items.Add(cmFPSep2);
            cmFullPanel.Items.Add(cmFPSelectAll);
            cmFullPanel.Items.Add(cmFPSep3);
            cmFullPanel.Items.Add(cmFPItemLined);
            cmFullPanel.Items.Add(cmFPItemGraph);
            cmFullPanel.Items.Add(cmFPItemBlank);
            cmFullPanel.Items.Add(cmFPItemOther);



            // cmDefault is the only menu here with an Opened handler, cmDefault_Opened.
            cmDefault = new ContextMenu();
            cmDefault.Name = "cmDefault";

            cmDefault.Opened += new RoutedEventHandler(cmDefault_Opened);

            MenuItem itemPaste = new MenuItem();
            itemPaste.Name = "cmItemPasteDefault";
            itemPaste.Header = Properties.Resources.Paste;
            itemPaste.Click += new RoutedEventHandler(cmItemPaste_Click);

            MenuItem itemSelectPanel = new MenuItem();
            itemSelectPanel.Name = "cmItemSelectPanel";
            itemSelectPanel.Header = Properties.Resources.SelectPanel;
            itemSelectPanel.Click += new RoutedEventHandler(cmItemSelectPanel_Click);

            MenuItem itemCopyPanel = new MenuItem();
            itemCopyPanel.Name = "cmItemCopyPanel";
            itemCopyPanel.Header = Properties.Resources.CopyPanel;
            itemCopyPanel.Click += new RoutedEventHandler(cmItemCopyPanel_Click);

            // Unlike most items, this one is stored in a field rather than a local, so other
            // members can reach it after the menu is built.
            cmItemSendToSession = new MenuItem();
            cmItemSendToSession.Name = "cmItemSendToSession";
            cmItemSendToSession.Header = Properties.Resources.SendPanelToSession;
            cmItemSendToSession.Click += new RoutedEventHandler(cmItemSendToSession_Click);

            Separator itemSep1 = new Separator();
            itemSep1.Name = "cmDefaultSeparator1";
            itemSep1.Visibility = Visibility.Visible;

            // This field holds the lined-paper item and uses the lined handler.
            cmItemInsertBack = new MenuItem();
            cmItemInsertBack.Name = "cmItemLined";
            cmItemInsertBack.Header = Properties.Resources.LinedPaper;
            cmItemInsertBack.Click += new RoutedEventHandler(cmItemLined_Click);

            MenuItem itemGraphBack = new MenuItem();
            itemGraphBack.Name = "cmItemGraph";
            itemGraphBack.Header = Properties.Resources.GraphPaper;
            itemGraphBack.Click += new RoutedEventHandler(cmItemGraph_Click);

            MenuItem itemBlank = new MenuItem();
            itemBlank.Name = "cmItemBlank";
            itemBlank.Header = Properties.Resources.Blank;
            itemBlank.Click += new RoutedEventHandler(cmItemBlank_Click);

            cmItemOtherBack = new MenuItem();
            cmItemOtherBack.Name = "cmItemOhterBack";
            cmItemOtherBack.Header = Properties.Resources.OtherBackgrounds;
            cmItemOtherBack.Click += new RoutedEventHandler(cmItemOther_Click);

            Separator itemSep2 = new Separator();
            itemSep2.Name = "cmDefaultSeparator2";
            itemSep2.Visibility = Visibility.Visible;

            MenuItem itemRefresh = new MenuItem();
            itemRefresh.Name = "cmItemRefresh";
            itemRefresh.Header = Properties.Resources.Refresh;
            itemRefresh.Click += new RoutedEventHandler(cmItemRefresh_Click);

            // This submenu sets the default private notes background through its own three
            // handlers. These are separate from the per-panel background items above.
            cmDefaultPrivateNotesBackground = new MenuItem();
            cmDefaultPrivateNotesBackground.Name = "cmDefaultPrivateNotesBackground";
            cmDefaultPrivateNotesBackground.Header = Properties.Resources.DefaultPrivateNotesBackground;
            MenuItem itemDefLined = new MenuItem();
            itemDefLined.Name = "cmItemDefLined";
            itemDefLined.Header = Properties.Resources.LinedPaper;
            itemDefLined.Click += new RoutedEventHandler(cmItemDefLined_Click);
            MenuItem itemDefGraph = new MenuItem();
            itemDefGraph.Name = "cmItemDefGraph";
            itemDefGraph.Header = Properties.Resources.GraphPaper;
            itemDefGraph.Click += new RoutedEventHandler(cmItemDefGraph_Click);
            MenuItem itemDefBlank = new MenuItem();
            itemDefBlank.Name = "cmItemDefBlank";
            itemDefBlank.Header = Properties.Resources.Blank;
            itemDefBlank.Click += new RoutedEventHandler(cmItemDefBlank_Click);
            cmDefaultPrivateNotesBackground.Items.Add(itemDefLined);
            cmDefaultPrivateNotesBackground.Items.Add(itemDefGraph);
            cmDefaultPrivateNotesBackground.Items.Add(itemDefBlank);


            // Items are added in display order: paste and panel actions, a separator, backgrounds,
            // a separator, then refresh and the defaults submenu.
            cmDefault.Items.Add(itemPaste);
            cmDefault.Items.Add(itemSelectPanel);
            cmDefault.Items.Add(itemCopyPanel);
            cmDefault.Items.Add(cmItemSendToSession);
            cmDefault.Items.Add(itemSep1);
            cmDefault.Items.Add(cmItemInsertBack);
            cmDefault.Items.Add(itemGraphBack);
            cmDefault.Items.Add(itemBlank);
            cmDefault.Items.Add(cmItemOtherBack);
            cmDefault.Items.Add(itemSep2);
            cmDefault.Items.Add(itemRefresh);
            cmDefault.Items.Add(cmDefaultPrivateNotesBackground);


            //context menu stuff finish
        }
    }
}

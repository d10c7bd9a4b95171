/*
 * Handles mouse-up and key-down input on the ink canvas and switches the canvas between drawing,
 * erasing, selection and text tools. On mouse-up the handler checks its cases in a fixed order:
 * first the palette, then a finished drag of the selection, then child controls that can claim the
 * click, and last click-selection, rubber-band selection or the finishing of an in-progress
 * object. Key-down passes most keys to a focused rich text box and handles tab indenting,
 * clipboard shortcuts, arrow moves and page navigation for the canvas itself. When the tool
 * changes, localTool_toolChanged clears every tool flag and canvas mode, then calls the one select
 * method that matches localTool.currentTool. The handlers share state through the _b flags,
 * RubberBand, dragRect, hitResults and activeRichTextBox.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Forms;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Windows.Threading;
using System.IO;

using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.Common;

#region ElviLio.Controls namespace

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Public Methods

        /// <summary>
        /// Runs the first matching case from palette, drag-move, image-move or bypassable hit. If a
        /// bypassable child claims the click, the handler returns before any selection logic runs.
        /// The finally block always calls the base handler, releases mouse capture and clears
        /// _bDontSelectAnything, so that flag blocks selection for one mouse-up only.
        /// </summary>
        protected override void OnPreviewMouseLeftButtonUp(System.Windows.Input.MouseButtonEventArgs e)
        {
            try
            {
                // The palette check comes first, so a palette release never moves or selects
                // objects, even while a move flag is set.
                if (localTool.lastUsedTool == toolType.PaletteTool && picPalette != null)
                {
                    PaletteUp();
                }
                else if ((_bMovingImage || _bMovingObjects) && dragRect != null)
                {
                    #region Move Objects

                    // The drag rectangle is the selection's new position and the selection bounds
                    // are its old one. If dragRect.Left is 150 and the bounds start at 100, diffX
                    // is 50 and the selection moves 50 units right.
                    double diffX = dragRect.Rect.Left - MyCanvas.GetSelectionBounds().Left;
                    double diffY = dragRect.Rect.Top - MyCanvas.GetSelectionBounds().Top;

                    MoveSelectedChildren(diffX, diffY);

                    // Clears the drag rectangle both here and on the adorner, then redraws the
                    // adorner so the drag outline disappears.
                    dragRect = null;
                    m_CanvasAdorner.DragRectangle = null;
                    m_CanvasAdorner.InvalidateVisual();

                    // Both move flags are cleared and _bSelectionChanged is raised, because the
                    // selected objects now sit at new coordinates.
                    _bMovingImage = false;
                    _bMovingObjects = false;
                    _bSelectionChanged = true;

                    #endregion
                }
                else if (_bMovingImage)
                {
                    // An image move that has no drag rectangle only ends the move and redraws the
                    // resize adorner. Nothing is repositioned.
                    _bMovingImage = false;

                    resizeAdorner.RedrawSelectionAdorner();
                }
                else
                {
                    // Gives each IBypassable child, in Children order, a chance to take the click
                    // through StealHitTest. The first child that claims it ends the handler.
                    foreach (var child in MyCanvas.Children.OfType<IBypassable>())
                    {
                        // StealHitTest is only asked when the event has a routed event, so
                        // synthetic args without one never reach the children.
                        if (e.RoutedEvent != null && child.StealHitTest(e))
                        {
                            // The event is left unhandled so the child that claimed it still
                            // receives the mouse-up.
                            e.Handled = false;
                            if (child is NordeDorRichTextBox)
                            {
                                /* the rich text box does not get mouse capture, because when it
                                 * did it prevents the drag from working to set the start of 
                                 * caret position.  We need to be able to drag across a richtextbox
                                 * to highlight it, so we need to set the mouse capture after the
                                 * drag is complete on whichever textbox was dragged.... 
                                 * Resetting mouse capture back on the top control was causing
                                 * the rich text box to act unstable after changing pages... */
                                NordeDorRichTextBox temp = child as NordeDorRichTextBox;
                                temp.CaptureMouse();
                            }
                            // Returning from inside the try still runs the finally block, so
                            // capture is released and the base handler is called.
                            return;
                        }
                    }
                }

                // The release point is in canvas coordinates. The hit tests below, and _ptEnd for
                // later reads, use this point.
                System.Windows.Point p = e.GetPosition(MyCanvas);

                _ptEnd = p;

                // Any earlier case that marked the event handled skips every selection,
                // rubber-band and finishing step below.
                if (!e.Handled)
                {

                    // A click only counts as a selection click when the mouse has not moved since
                    // the press and selection is not suppressed for this release.
                    if ((localTool.currentTool == toolType.SelectionTool || (localTool.currentTool == toolType.SelectionBox)) && !hasMouseMoved() && !_bDontSelectAnything)
                    {
                        #region Click on Object

                        // With nothing selected, strokes under the point are tried first. Only
                        // when no stroke is hit are the child elements tried.
                        if (MyCanvas.GetSelectedElements().Count == 0 && MyCanvas.GetSelectedStrokes().Count == 0)
                        {
                            #region Click Empty Space

                            /**************** The whole InkCanvas must be enabled for the following to work ******************/
                            StrokeCollection results = new StrokeCollection();
                            // Every stroke under the point is collected, so overlapping strokes at
                            // the click are all selected together.
                            foreach (Stroke stroke in MyCanvas.Strokes)
                            {
                                if (stroke.HitTest(p))
                                {
                                    results.Add(stroke);
                                }
                            }
                            if (results.Count > 0)
                            {
                                MyCanvas.Select(results);
                            }
                            else
                            {
                                // With the selection box tool the loop starts one child lower.
                                // With 5 children it begins at index 3 and never looks at the last
                                // child.
                                int numToIgnore = 0;
                                if (localTool.currentTool == toolType.SelectionBox)
                                {
                                    numToIgnore = 1;
                                }
                                // The loop walks from the end of Children toward the start, which
                                // is top to bottom in the canvas's draw order. The first element
                                // whose box contains the point is selected.
                                for (int i = MyCanvas.Children.Count - 1 - numToIgnore; i >= 0; i--)
                                {
                                    UIElement currentElement = MyCanvas.Children[i];

                                    // Elements that don't implement INordeDorControl are always
                                    // candidates. Those that do are candidates only when
                                    // Selectable is true.
                                    if (!(currentElement is INordeDorControl) || ((INordeDorControl)currentElement).Selectable)
                                    {
                                        System.Windows.Rect rect = BoundingBoxCalculator.GetBoundingBox(currentElement);

                                        if (rect.Contains(p))
                                        {
                                            // _bCancelMove is raised whenever more than one item
                                            // is currently selected before a single element
                                            // replaces the selection.
                                            if ((MyCanvas.GetSelectedElements().Count + MyCanvas.GetSelectedStrokes().Count) > 1)
                                            {
                                                _bCancelMove = true;
                                            }
                                            MyCanvas.Select(new UIElement[] { currentElement });
                                            break;
                                        }
                                    }
                                }
                            }

                            // The rubber band is removed from the canvas only if it is still a
                            // child, and the reference is always cleared.
                            if ((RubberBand != null) && MyCanvas.Children.Contains(RubberBand))
                            {
                                MyCanvas.Children.Remove(RubberBand);
                            }
                            RubberBand = null;

                            #endregion
                        }
                        else
                        {
                            #region Click On Selection, Multiple Objects OR Single, but multiple results

                            // With a selection present, a click that narrows a multi-item
                            // selection sets _bCancelMove, so the press does not carry on as a
                            // move of the whole group.
                            if ((MyCanvas.GetSelectedElements().Count + MyCanvas.GetSelectedStrokes().Count) > 1)
                            {
                                _bCancelMove = true;
                            }

                            // Selected strokes are hit-tested at the press point _ptStart, not at
                            // the release point. If any are hit, the selection shrinks to just
                            // those strokes.
                            StrokeCollection firstHit = MyCanvas.GetSelectedStrokes().HitTest(_ptStart);
                            if (firstHit.Count > 0)
                            {
                                if ((MyCanvas.GetSelectedElements().Count + MyCanvas.GetSelectedStrokes().Count) > 1)
                                {
                                    _bCancelMove = true;
                                }

                                MyCanvas.Select(new StrokeCollection(firstHit));
                            }
                            else
                            {
                                // Get list of selected elements.
                                List<UIElement> selectedElements = new List<UIElement>();

                                // Iterate through children to get the selected elements in the right order.
                                foreach (UIElement child in MyCanvas.Children)
                                {
                                    // Collecting in Children order and then reversing gives a
                                    // topmost-first list. OrderByDescending is stable, so elements
                                    // with equal ZIndex keep that reversed order.
                                    if (MyCanvas.GetSelectedElements().Contains(child))
                                    {
                                        selectedElements.Add(child);
                                    }
                                }

                                // Reverse order of elements as they are ordered bottom to top in InkCanvas.
                                selectedElements.Reverse();

                                // Put the elements with the highest z-index first.
                                IEnumerable<UIElement> orderedElements = selectedElements.OrderByDescending(currentElement => (int)currentElement.GetValue(Canvas.ZIndexProperty));

                                // Iterate through selected elements until we find a match for a point where the user clicked.
                                foreach (UIElement selectedElement in orderedElements)
                                {
                                    // The first selected element, by highest ZIndex, whose
                                    // bounding box contains the release point becomes the only
                                    // selection.
                                    System.Windows.Rect rect = BoundingBoxCalculator.GetBoundingBox(selectedElement);

                                    if (rect.Contains(p))
                                    {
                                        if ((MyCanvas.GetSelectedElements().Count + MyCanvas.GetSelectedStrokes().Count) > 1)
                                        {
                                            _bCancelMove = true;
                                        }

                                        // If that element is already the one and only selection,
                                        // Select is skipped so the current selection is not
                                        // rebuilt.
                                        if (MyCanvas.GetSelectedElements().Count == 1 && MyCanvas.GetSelectedStrokes().Count == 0)
                                        {
                                            if (MyCanvas.GetSelectedElements()[0] == selectedElement)
                                            {
                                                // Selected element is already selected.
                                                break;
                                            }
                                        }

                                        MyCanvas.Select(new UIElement[] { selectedElement });
                                        break;
                                    }
                                }
                            }

                            #endregion
                        }

                        #endregion
                    }
                    else if (localTool.currentTool == toolType.SelectionBox && RubberBand != null && hasMouseMoved())
                    {
                        #region Did Selection Box and Mouse Moved

                        // This seems to fix the issue. The final SetRubberband call doesn't fall in Preview_MouseMove, so we do it here.
                        this.SetRubberBand(e.GetPosition(this.MyCanvas));
                        // The band is normalized from the press point rbMousePoint and the release
                        // point. Press (100,80) and release (40,200) give x 40, y 80, width 60 and
                        // height 120, whichever way the drag went.
                        double width = Math.Abs(rbMousePoint.X - p.X);
                        double height = Math.Abs(rbMousePoint.Y - p.Y);
                        double x = Math.Min(rbMousePoint.X, p.X);
                        double y = Math.Min(rbMousePoint.Y, p.Y);
                        double right = x + width;
                        double bottom = y + height;
                        // hitResults is emptied and then replaced by the list that
                        // HitTestChildControls returns. Any other holder of the old list sees it
                        // empty.
                        hitResults.Clear();

                        // This call to HitTestChildControls considers children in the z-order. So, for example, if a poll is over an answer box
                        // the selection rectangle will select the poll but not the answer box. The original selection box air code is less
                        // sophisticated and doesn't consider z-order.
                        hitResults = this.HitTestChildControls(new System.Windows.Rect(x, y, right - x, bottom - y)); //  Add Control Results
                        // Strokes are picked when at least 25 percent of their ink lies inside the
                        // band. Controls are picked when their bounding box intersects it at all.
                        MyCanvas.Select(MyCanvas.Strokes.HitTest(new System.Windows.Rect(x, y, right - x, bottom - y), 25), hitResults.OfType<UIElement>()); // Add Stroke Results

                        //Set the status of our custom rubber band (adorner) to not visible
                        MyCanvas.UseCustomCursor = false;
                        // The band is a child of the canvas, so it is removed before the selection
                        // adorner shows. The reference is cleared so the next drag creates a new
                        // band.
                        MyCanvas.Children.Remove(RubberBand);
                        RubberBand = null;

                        // Rich text boxes picked up by the band get isSelected set, which does not
                        // happen for click selection above.
                        foreach (UIElement child in MyCanvas.GetSelectedElements())
                        {
                            NordeDorRichTextBox currentSelection = child as NordeDorRichTextBox;
                            if (currentSelection != null)
                            {
                                currentSelection.isSelected = true;
                            }
                        }

                        #endregion
                    }
                    else if (ActiveInProgressObject)
                    {
                        // An in-progress object is finished only when no selection case above ran,
                        // and it takes priority over an active delete object.
                        FinishInProgressObjects();
                    }
                    else if (localTool.activeDelObj)
                    {
                        FinishActiveDelObj();
                    }

                    // Once the rubber band is gone, its adorner reference is dropped as well.
                    if (RubberBand == null && bandAdorner != null)
                    {
                        bandAdorner = null;
                    }

                    // A plain click inside the focused text box with no text selected moves the
                    // caret to the clicked spot. The true argument snaps to the nearest text
                    // position when the click lands beside text.
                    if (!hasMouseMoved() && activeRichTextBox != null && activeRichTextBox.IsKeyboardFocused && activeRichTextBox.Selection.IsEmpty)
                    {
                        System.Windows.Point loc = e.GetPosition(activeRichTextBox);
                        activeRichTextBox.CaretPosition = activeRichTextBox.GetPositionFromPoint(loc, true);
                    }

                    // The cursor override is cleared only when this control still holds capture at
                    // this point.
                    if (this.IsMouseCaptured)
                    {
                        this.ReleaseMouseCapture();
                        this.Cursor = null;
                    }

                    // Ink collection ends on every unhandled release, whichever branch ran.
                    _bCollectingInk = false;
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and not rethrown, and the finally block still runs.
                Log.WriteException(ex);
            }
            finally
            {
                base.OnPreviewMouseLeftButtonUp(e);
                // Capture is checked again after the base handler, so capture taken by either path
                // is released.
                if (this.IsMouseCaptured)
                {
                    this.ReleaseMouseCapture();
                }

                _bDontSelectAnything = false;
            }
        }

        /// <summary>
        ///  This method uses hit testing to mark child controls
        ///  as "covered" if another control is on top of it.
        /// </summary>
        private void MarkBypassablesAsCovered()
        {
            // For each embedded poll, the launch button area is hit-tested against all children,
            // and the poll is marked Covered when a hit has a higher ZIndex.
            ArrayList controlHits = new ArrayList();

            // The existing controlHits list is replaced for each poll, so only the current poll's
            // hits are examined.
            foreach (EmbeddedPoll poll in MyCanvas.Children.OfType<EmbeddedPoll>())
            {

                /*
                 * From the docs:
                 * http://msdn.microsoft.com/en-us/library/system.windows.media.controlvisual.hittestpoint.aspx
                 * 
                 * If the visual object is on a clipped area of its parent container, HitTest returns null 
                 * even if the user actually had hit the visual object's content within the source container 
                 * window. You should test for a null return. 
                 * 
                 * It doesn't say, but I'm guessing we need to call InvalidateMeasure and InvalidateArrange to
                 * recalculate the clippings. Otherwise, if control 2 gets removed from control 1, we will still
                 * say that we hit control 2.
                 */
                poll.InvalidateMeasure();
                // Invalidating layout before reading the button bounds follows the reasoning in
                // the comment above.
                poll.InvalidateArrange();
                // The button bounds are relative to the poll, so the poll's InkCanvas Left and Top
                // are added. Bounds of (10,5,40,20) on a poll at Left 100, Top 50 test the canvas
                // rectangle (110,55,40,20).
                System.Windows.Rect launchButtonBounds = poll.getLaunchButtonBounds();
                controlHits = HitTestChildControls(new System.Windows.Rect(launchButtonBounds.Left + (double)poll.GetValue(InkCanvas.LeftProperty), launchButtonBounds.Top + (double)poll.GetValue(InkCanvas.TopProperty), launchButtonBounds.Width, launchButtonBounds.Height));

                //Iterate through all "hits" and stop if a control is in front of the NavigateButton
                for (int z = 0; z < controlHits.Count - 2; z++)
                {
                    // The loop stops two entries before the end of the hit list. With 3 hits only
                    // index 0 is checked, and with 2 or fewer hits Covered keeps its previous
                    // value.
                    if (Canvas.GetZIndex(((UIElement)controlHits[z])) > Canvas.GetZIndex(poll))
                    {
                        poll.Covered = true;
                        break;
                    }
                    else
                    {
                        // Covered is reset to false on each hit that is not above the poll, until
                        // one that is above the poll sets true and breaks.
                        poll.Covered = false;
                    }
                }
            }
        }

        /// <summary>
        /// Adds every visual hit to hitResults and returns Continue, so a hit-test pass that uses
        /// this callback gathers all hits rather than stopping at the first.
        /// </summary>
        private HitTestResultBehavior HitTestCallback(HitTestResult result)
        {
            hitResults.Add(result.VisualHit);
            return HitTestResultBehavior.Continue;
        }

        /// <summary>
        ///  This method returns all children that intersect with the supplied rectangle.
        /// </summary>
        /// <param name="r">Rectangle for hit testing</param>
        /// <returns>ArrayList containing all hit children</returns>
        private ArrayList HitTestChildControls(System.Windows.Rect r)
        {
            // Children are scanned from last to first, so the returned list runs from top to
            // bottom in draw order.
            ArrayList hits = new ArrayList();
            for (int i = MyCanvas.Children.Count - 1; i >= 0; i--)
            {
                UIElement currentChild = MyCanvas.Children[i];
                try
                {
                    // The exact types Rectangle and TextBlock are skipped. Because GetType is
                    // compared for equality, subclasses of either are still tested.
                    if (currentChild.GetType() != typeof(System.Windows.Shapes.Rectangle) && currentChild.GetType() != typeof(System.Windows.Controls.TextBlock))
                    {

                        // Intersection counts any overlap, including a shared edge. A child only
                        // partly inside the rectangle is still returned.
                        RectangleGeometry rGeometry = new RectangleGeometry();
                        rGeometry.Rect = BoundingBoxCalculator.GetBoundingBox(currentChild);

                        if (rGeometry.Rect.IntersectsWith(r))
                        {
                            hits.Add(currentChild);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // An exception from one child shows its message and the scan moves on to the
                    // next child, so one failing child does not end the hit test.
                    System.Windows.MessageBox.Show(ex.Message);
                }
            }
            // An empty list is returned when the canvas has no children or nothing intersects.
            return hits;
        }


        /// <summary>
        /// Checks run in a fixed order: preview mode, then the base handler, then a focused text
        /// box, then the per-key handling below. Exceptions are logged and not rethrown.
        /// </summary>
        protected override void OnPreviewKeyDown(System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                // While animations are previewed, any key except Space asks to leave the preview
                // and is consumed, so no other key handling runs.
                if (PreviewAnimations && e.Key != System.Windows.Input.Key.Space)
                {
                    if (RequestExitPreviewAnimationEvent != null)
                    {
                        RequestExitPreviewAnimationEvent.Invoke();
                    }
                    e.Handled = true;
                    return;
                }

                // The base handler runs before the text box check, so it sees every key that gets
                // past preview mode.
                base.OnPreviewKeyDown(e);

                /* we need to pass just about everything to the active textbox, since it will handle most everything itself */
                if (activeRichTextBox != null && activeRichTextBox.IsKeyboardFocused && e.Key != Key.Tab && e.Key != System.Windows.Input.Key.Back)
                {
                    /* this anomalous block has to be placed here because the keydown
                     * message gets "handled" by our switch below and never gets 
                     * to the textbox! */
                    e.Handled = false;
                    // A focused text box gets every key except Tab and Backspace. Delete, Ctrl+X,
                    // C and V and the arrow keys therefore edit text instead of the canvas.
                    return;
                }

                // Tab does nothing and stays unhandled when no text box has keyboard focus.
                if (e.Key == Key.Tab)
                {
                    /* tabs are very messy.  don't allow inbox to use tabs when not in text mode */
                    if (activeRichTextBox != null && activeRichTextBox.IsKeyboardFocused)
                    {
                        /* we have to look for tabs now as opposed to when editing as tabs distort
                         * the RTF */
                        e.Handled = true;

                        // Without Shift, Tab at the start of a line indents the paragraph.
                        // Elsewhere it inserts a tab, unless the box is a full-panel box, where
                        // the key is left unhandled.
                        if (System.Windows.Input.Keyboard.Modifiers != System.Windows.Input.ModifierKeys.Shift)
                        {
                            if (activeRichTextBox.Selection.Start.IsAtLineStartPosition)
                            {
                                activeRichTextBox.Indent();
                            }
                            else
                            {
                                if (!activeRichTextBox.IsFullPanel)
                                {
                                    activeRichTextBox.InsertTab();
                                }
                                else
                                {
                                    /* no tabs if its a full panel wide render box */
                                    e.Handled = false;
                                }

                            }
                        }
                        else if (System.Windows.Input.Keyboard.Modifiers == System.Windows.Input.ModifierKeys.Shift)
                        {
                            // Shift+Tab outdents wherever the caret is, while the key stays
                            // handled.
                            activeRichTextBox.Outdent();
                        }
                    }
                }
                else if (e.Key == System.Windows.Input.Key.Back)
                {
                    /* here, we are dealing with a backspace key when in a textbox, and we want
                     * to be able to know when they are un-indenting */
                    if (activeRichTextBox != null && activeRichTextBox.IsKeyboardFocused)
                    {
                        /* oddly, when GUI window, the key can also be sent as a backspace,
                         * leaving selection empty, while when in Fullscreen Mode the key
                         *  is a delete and selection is empty... */

                        if (activeRichTextBox.CaretPosition.IsAtLineStartPosition /* keydown is sent as backspace key */ && activeRichTextBox.Selection.Text.Equals("") && activeRichTextBox.CaretPosition.Paragraph != null && activeRichTextBox.CaretPosition.Paragraph.TextIndent != 0)
                        {
                            // Backspace becomes an outdent only at the start of a line, with no
                            // selected text, in a paragraph whose TextIndent is not 0. Otherwise
                            // it reaches the text box as a normal backspace.
                            e.Handled = true;
                            activeRichTextBox.Outdent();
                        }
                    }
                }
                else if (e.Key == Key.Delete)
                {
                    // Delete acts on the canvas selection only when no text box has focus. The
                    // event is marked handled only if Delete returns true.
                    if (activeRichTextBox == null || (activeRichTextBox != null && !activeRichTextBox.IsKeyboardFocused))
                    {
                        e.Handled = Delete();
                    }
                }
                else if (e.Key == Key.Escape)
                {

                    // Escape with no modifier is always consumed, and it cancels only when no text
                    // box has focus. Escape with any modifier is ignored.
                    if (System.Windows.Input.Keyboard.Modifiers == ModifierKeys.None)
                    {
                        if (activeRichTextBox == null || (activeRichTextBox != null && !activeRichTextBox.IsKeyboardFocused))
                        {
                            Cancel();
                            e.Handled = true;
                        }
                        // Ctrl with X, C or V runs cut, copy or paste and consumes the key. Paste
                        // is called with false here.
                        e.Handled = true;
                    }
                }
                else if (e.Key == Key.X)
                {
                    if (System.Windows.Input.Keyboard.Modifiers == ModifierKeys.Control)
                    {
                        Cut();
                        e.Handled = true;
                    }
                }
                else if (e.Key == Key.C)
                {
                    if (System.Windows.Input.Keyboard.Modifiers == ModifierKeys.Control)
                    {
                        Copy();
                        e.Handled = true;
                    }
                }
                else if (e.Key == Key.V)
                {
                    if (System.Windows.Input.Keyboard.Modifiers == ModifierKeys.Control)
                    {
                        Paste(false);
                        e.Handled = true;
                    }
                }
                else if (e.Key == Key.Up || e.Key == Key.Down || e.Key == Key.Right || e.Key == Key.Left)
                {
                    // Arrow keys move the selection only when CanMoveSelection is true, and only
                    // then are they consumed.
                    if (CanMoveSelection)
                    {
                        switch (e.Key)
                        {
                            case System.Windows.Input.Key.Up:
                                moveSelection(MoveDirection.Up);
                                break;
                            case System.Windows.Input.Key.Down:
                                moveSelection(MoveDirection.Down);
                                break;
                            case System.Windows.Input.Key.Right:
                                moveSelection(MoveDirection.Right);
                                break;
                            case System.Windows.Input.Key.Left:
                                moveSelection(MoveDirection.Left);
                                break;
                        }
                        e.Handled = true;
                    }
                }
                else if (e.Key == Key.PageUp || e.Key == Key.PageDown || e.Key == Key.Home || e.Key == Key.End)
                {
                    // WPF navigation keys are mapped to Windows Forms key values before the event
                    // is raised, so PageUp becomes Prior and PageDown becomes Next. These keys are
                    // never marked handled.
                    System.Windows.Forms.Keys key;
                    if (e.Key == Key.PageUp)
                    {
                        key = System.Windows.Forms.Keys.Prior;
                    }
                    else if (e.Key == Key.PageDown)
                    {
                        key = System.Windows.Forms.Keys.Next;
                    }
                    else if (e.Key == Key.Home)
                    {
                        key = System.Windows.Forms.Keys.Home;
                    }
                    else
                    {
                        key = System.Windows.Forms.Keys.End;
                    }
                    if (NavigationKeyPressedEvent != null)
                    {
                        NavigationKeyPressedEvent.Invoke(key);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Only defers to the base cursor query and adds no logic of its own.
        /// </summary>
        protected override void OnQueryCursor(QueryCursorEventArgs e)
        {
            base.OnQueryCursor(e);
        }

        /// <summary>
        /// Unsubscribes the font handler around the base clear, so selection changes made while
        /// clearing don't call RichTextBox_RichTextFontChanged. It is subscribed again afterwards.
        /// </summary>
        internal override void clearTextBox(NordeDorRichTextBox dyTextBox)
        {
            dyTextBox.RichTextBoxSelectionChanged -= RichTextBox_RichTextFontChanged;
            base.clearTextBox(dyTextBox);
            dyTextBox.RichTextBoxSelectionChanged += RichTextBox_RichTextFontChanged;
        }

        /// <summary>
        /// Loads both full-screen text boxes from the page, preferring stored Xaml over RTF. The
        /// resize setting comes from dScroll.CurrentPage, not from the page passed in.
        /// </summary>
        public void SetTextModeContents(Page page)
        {
            // When a page has only RTF, the RTF is loaded once and the converted Xaml is stored
            // back on the page, so later calls take the Xaml branch.
            if (String.IsNullOrEmpty(page.TextModeContentsModXaml))
            {
                if (!String.IsNullOrEmpty(page.TextModeContentsMod))
                {
                    fullScreenTextBoxMod.RTF = page.TextModeContentsMod;
                    // The Xaml is read back from the text box right after loading the RTF, so the
                    // cached value is the box's own conversion.
                    page.TextModeContentsModXaml = fullScreenTextBoxMod.Xaml;
                    fullScreenTextBoxMod.HasBeenSaved = true;
                    fullScreenTextBoxMod.ResizeIsOn = dScroll.CurrentPage.canResizeFontMod;
                }
            }
            else
            {
                // If both Xaml and RTF are empty, neither branch assigns contents and the box
                // keeps whatever it last showed.
                fullScreenTextBoxMod.Xaml = page.TextModeContentsModXaml;
                fullScreenTextBoxMod.HasBeenSaved = true;
                fullScreenTextBoxMod.ResizeIsOn = dScroll.CurrentPage.canResizeFontMod;
            }

            // The second box follows the same Xaml-first, RTF-fallback rule, using the page's Part
            // fields.
            if (String.IsNullOrEmpty(page.TextModeContentsPartXaml))
            {
                if (!String.IsNullOrEmpty(page.TextModeContentsPart))
                {
                    fullScreenTextBoxPart.RTF = page.TextModeContentsPart;
                    page.TextModeContentsPartXaml = fullScreenTextBoxPart.Xaml;
                    fullScreenTextBoxPart.HasBeenSaved = true;
                    fullScreenTextBoxPart.ResizeIsOn = dScroll.CurrentPage.canResizeFontPart;
                }
            }
            else
            {
                fullScreenTextBoxPart.Xaml = page.TextModeContentsPartXaml;
                fullScreenTextBoxPart.HasBeenSaved = true;
                fullScreenTextBoxPart.ResizeIsOn = dScroll.CurrentPage.canResizeFontPart;
            }
        }

        /// <summary>
        /// Applies the same read-only state to both full-screen text boxes.
        /// </summary>
        public void SetTextModeReadOnly(Boolean value)
        {
            fullScreenTextBoxMod.IsReadOnly = value;
            fullScreenTextBoxPart.IsReadOnly = value;
        }

        /// <summary>
        /// Does nothing when no embedded page host exists. Otherwise, true disables the host.
        /// </summary>
        public void SetWebBrowserDisabled(Boolean value)
        {
            if (EmbeddedPageHost != null)
            {
                EmbeddedPageHost.IsEnabled = !value;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Receives RequestNavigate events from LinkLabel menus and determines the appropriate action.
        /// </summary>
        /// <param name="sender">Object that sent the event</param>
        /// <param name="e">Event data</param>
        private void LinkClicked(object sender, System.Windows.Navigation.RequestNavigateEventArgs e)
        {
            // Clicks are ignored while the inbox is inactive, and in preview mode they only
            // request leaving the preview.
            if (!Active)
            {
                return;
            }

            if (PreviewAnimations)
            {
                if (RequestExitPreviewAnimationEvent != null)
                {
                    RequestExitPreviewAnimationEvent.Invoke();
                }
                return;
            }

            // Requires the sender to be a LinkLabel. The cast and the ProcessStartInfo are built
            // before the try, so a failure here is not caught below.
            ProcessStartInfo sInfo = new ProcessStartInfo(((LinkLabel)sender).URI);

            try
            {
                // Panel links carry a 9-character prefix that Remove strips. From "Panel => 3" the
                // page number 3 is parsed and raised through PanelLinkClickEvent.
                if (sInfo.FileName.StartsWith("Panel => "))
                {
                    string number = sInfo.FileName;
                    // Int32.Parse throws on text that isn't a number, and the general catch below
                    // logs it.
                    number = number.Remove(0, 9);

                    if (PanelLinkClickEvent != null)
                        PanelLinkClickEvent.Invoke(Int32.Parse(number));
                }
                else
                {
                    // Any other URI is handed to the operating system to open.
                    Process.Start(sInfo);
                }
            }
            catch (Win32Exception w)
            {
                // Native error 1155 shows the no-application message and 2 shows the
                // file-not-found message. Every Win32 error is logged, including codes that show
                // no message.
                if (w.NativeErrorCode == 1155)
                {
                    System.Windows.MessageBox.Show(Properties.Resources.NoAppWithFileOrUrl, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error);
                }
                else if (w.NativeErrorCode == 2)
                {
                    System.Windows.MessageBox.Show(Properties.Resources.FilePointedToNotFound, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error);
                }
                Log.WriteException(w);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Sends double-click events on link boxes to any objects attached to editLabelHandler.
        /// Handled by LinkEditor (used to allow updating of hyperlink data).
        /// </summary>
        /// <param name="sender">Object that sent the event</param>
        /// <param name="e">Event data</param>
        private void LinkEdit_Clicked(object sender, EventArgs e)
        {
            // Preview mode takes priority. A double-click then only requests leaving the preview.
            if (PreviewAnimations)
            {
                if (RequestExitPreviewAnimationEvent != null)
                {
                    RequestExitPreviewAnimationEvent.Invoke();
                }
                return;
            }

            // The link's URI, text, color (converted to a drawing color), tooltip flag and ID are
            // forwarded only when the sender is a LinkLabel and a listener exists.
            LinkLabel instance = sender as LinkLabel;

            if (instance != null && editLabelEvent != null)
            {
                editLabelEvent.Invoke(instance.URI, instance.DisplayText, ColorConversion.ConvertFromMediaColor(instance.TextColor), instance.UseTooltip, instance.UniqueID);
            }
        }

        #region Tool Selecting
        /// <summary>
        /// any time the tool gets changed by a mouse button or a toolbar, we must 
        /// change the state of some variables and set up the canvas.
        /// Note: This should only be changed if there is no ink in progress
        /// </summary>
        void localTool_toolChanged()
        {
            /* end text mode edits if those are in the process */
            Commit();
            // Commit and ExitTextMode run before the try, so an exception from either reaches the
            // caller and skips the reset below.
            ExitTextMode();
            try
            {
                /* reset various tools and reset the inner canvas & cursor */
                localTool.activePointer = false;
                // Every tool flag is cleared first, so only the tool chosen by the switch is left
                // active.
                localTool.activePen = false;
                localTool.activeCircle = false;
                localTool.activeArrow = false;
                localTool.activeLine = false;
                localTool.activeTable = false;
                localTool.activeRectangle = false;
                localTool.activeStraightLine = false;
                localTool.activeReplay = false;
                wasInverted = false;

                // Cursor, lasso and rubber-band settings are reset here. The select methods below
                // turn on only what their tool needs.
                MyCanvas.UseCustomCursor = false;
                MyCanvas.Cursor = null;
                MyCanvas.LassoTool = false;
                MyCanvas.RubberBand = false;

                /* if there is no possibility of drawing, then there is no 
                 * way to stop a current drawing, so we do not do the tool check at the end */
                if (!EnableInput)
                {
                    // With input disabled the method returns after the reset. The tool stays
                    // cleared, ToolChangedEvent is not raised and poll flags are left as they
                    // were.
                    Log.WriteError("Error in toolchanged: Input not enabled so no tools will be enabled.");
                    return;
                }

                /* now set them all back to correct status */
                switch (localTool.currentTool)
                {
                    // Tool types without a case keep the cleared state but still raise
                    // ToolChangedEvent.
                    case toolType.PenTool:
                        selectPenTool();
                        break;
                    case toolType.EraserTool:
                        selectEraserTool();
                        break;
                    case toolType.SelectionTool:
                        selectLassoTool();
                        break;
                    case toolType.SelectionBox:
                        selectSelectionBox();
                        break;
                    // GPCircleTool maps to the pointer tool, not the circle tool.
                    case toolType.GPCircleTool:
                        selectPointerTool();
                        break;
                    case toolType.CircleTool:
                        selectCircleTool();
                        break;
                    case toolType.RectangleTool:
                        selectRectangleTool();
                        break;
                    case toolType.ArrowTool:
                        selectArrowTool();
                        break;
                    case toolType.LineTool:
                        selectLineTool();
                        break;
                    case toolType.TableTool:
                        selectTableTool();
                        break;
                    // StraightLineTool and LineTool share the same setup method.
                    case toolType.StraightLineTool:
                        selectLineTool();
                        break;
                    case toolType.AnswerBoxTool:
                        selectAnswerBoxTool();
                        break;
                    case toolType.RichTextTool:
                        selectRichTextTool();
                        break;
                    case toolType.HighlighterTool:
                        selectHighlighterTool();
                        break;
                    case toolType.PaletteTool:
                        selectPaletteTool();
                        break;
                    case toolType.TextModeTool:
                        // Text mode starts the update timer and shows the text area before setting
                        // up the active box.
                        localTool.activeTextMode = true;
                        textModeUpdateTimer.Start();
                        setTextModeVisible();

                        if (activeRichTextBox != null)
                        {
                            if (activeRichTextBox.IsEmpty)
                            {
                                /* if its the second part, use black when purple is the color */
                                if (localTool.drawingColor == System.Drawing.Color.Purple)
                                {
                                    // An empty box takes the tool color. The exception is purple,
                                    // which becomes black in the box whose ID is g_TextModePartID.
                                    if (activeRichTextBox.UniqueID.Equals(g_TextModePartID))
                                    {
                                        activeRichTextBox.setColor(System.Drawing.Color.Black);
                                    }
                                    else
                                    {
                                        activeRichTextBox.setColor(localTool.drawingColor);
                                    }
                                }
                                else
                                {
                                    activeRichTextBox.setColor(localTool.drawingColor);
                                }

                            }
                            // Font details are read from the selection only while this control
                            // owns focus.
                            if (IsFocusOwner)
                            {
                                activeRichTextBox.FindSelectionFontDetails();
                            }
                        }

                        break;
                }

                // The event is raised with false as its second argument, after the tool's setup
                // has finished.
                if (ToolChangedEvent != null)
                    ToolChangedEvent.Invoke(localTool.currentTool, false);

                // Each tool change clears DoNotBypass on every embedded poll.
                foreach (EmbeddedPoll poll in MyCanvas.Children.OfType<EmbeddedPoll>())
                {
                    poll.DoNotBypass = false;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Shows a cross cursor and sets the palette flag that the mouse-up palette branch relies
        /// on.
        /// </summary>
        private void selectPaletteTool()
        {
            MyCanvas.Cursor = System.Windows.Input.Cursors.Cross;
            MyCanvas.UseCustomCursor = true;
            clsDrawingTool.activePalette = true;
        }

        /// <summary>
        /// The answer box tool only prepares the canvas for rubber-band drawing.
        /// </summary>
        private void selectAnswerBoxTool()
        {
            setupCanvasForRubberBand();
        }

        /// <summary>
        /// Color changes are ignored for the highlighter, which takes its color from
        /// HighlightColor.
        /// </summary>
        void localTool_colorChanged()
        {
            if (localTool.currentTool != toolType.HighlighterTool)
            {

                // The ink color always updates. It then goes to the active text box, or, when no
                // text box is active, to every selected poll.
                System.Windows.Media.Color color = ColorConversion.ConvertFromDrawingColor(localTool.drawingColor);

                MyCanvas.DefaultDrawingAttributes.Color = color;

                if (activeRichTextBox != null)
                {
                    activeRichTextBox.setColor(localTool.drawingColor);
                }
                else if (!MyCanvas.IsSelectionEmpty)
                {
                    // _bSelectionChanged is raised only when at least one selected poll is
                    // recolored.
                    foreach (EmbeddedPoll p in MyCanvas.GetSelectedElements().OfType<EmbeddedPoll>())
                    {
                        p.Color = color;
                        _bSelectionChanged = true;
                    }
                }
            }
        }

        /// <summary>
        /// Switches the canvas to ink mode. The default drawing attributes are read, changed and
        /// assigned back so the canvas uses the updated set.
        /// </summary>
        public void selectPenTool()
        {
            try
            {
                // If either full-screen text box is taking hits, both are disabled so pen input
                // reaches the canvas.
                if (fullScreenTextBoxPart.IsHitTestVisible == true || fullScreenTextBoxMod.IsHitTestVisible == true)
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    DisableFullPanelText(fullScreenTextBoxPart);
                }
                MyCanvas.EditingMode = InkCanvasEditingMode.Ink;

                /* initial drawing attributes */
                DrawingAttributes d = MyCanvas.DefaultDrawingAttributes;
                d.Color = ColorConversion.ConvertFromDrawingColor(localTool.drawingColor);
                d.Height = localTool.DrawingThickness;
                d.Width = localTool.DrawingThickness;
                // Smoothing and pressure follow the inbox settings, and the tip is round.
                d.FitToCurve = RealTimeSmoothing;
                d.IsHighlighter = false;
                d.IgnorePressure = IgnorePressure;
                d.StylusTip = StylusTip.Ellipse;
                MyCanvas.DefaultDrawingAttributes = d;
                localTool.activePen = true;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting pen tool");
            }
        }

        /// <summary>
        /// Same setup as the pen, but with highlighter color and thickness, IsHighlighter true and
        /// a custom cursor.
        /// </summary>
        public void selectHighlighterTool()
        {
            try
            {
                if (fullScreenTextBoxPart.IsHitTestVisible == true || fullScreenTextBoxMod.IsHitTestVisible == true)
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    DisableFullPanelText(fullScreenTextBoxPart);
                }
                MyCanvas.EditingMode = InkCanvasEditingMode.Ink;

                /* initial drawing attributes */
                DrawingAttributes d = MyCanvas.DefaultDrawingAttributes;
                d.Color = ColorConversion.ConvertFromDrawingColor(localTool.HighlightColor);
                d.Height = localTool.HighlighterThickness;
                d.Width = localTool.HighlighterThickness;
                d.FitToCurve = RealTimeSmoothing;
                d.IsHighlighter = true;
                d.IgnorePressure = IgnorePressure;
                d.StylusTip = StylusTip.Ellipse;
                MyCanvas.DefaultDrawingAttributes = d;
                localTool.activePen = true;
                // The cursor is loaded from an embedded pack resource inside a using block, so the
                // stream is closed when the block ends. A missing resource throws, which is logged
                // and reported.
                using (Stream resourceStream = System.Windows.Application.GetResourceStream(new Uri("pack://application:,,,/WPFInboxes;component/resources/curHighlighter.cur", UriKind.Absolute)).Stream)
                {
                    MyCanvas.Cursor = new System.Windows.Input.Cursor(resourceStream);
                    MyCanvas.UseCustomCursor = true;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting Highlighter tool");
            }
        }

        /// <summary>
        /// Both the normal and the inverted editing mode erase whole strokes, so a stylus's
        /// inverted end erases too.
        /// </summary>
        public void selectEraserTool()
        {
            try
            {
                if (fullScreenTextBoxPart.IsHitTestVisible == true || fullScreenTextBoxMod.IsHitTestVisible == true)
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    DisableFullPanelText(fullScreenTextBoxPart);
                }
                MyCanvas.EditingMode = InkCanvasEditingMode.EraseByStroke;
                MyCanvas.EditingModeInverted = InkCanvasEditingMode.EraseByStroke;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting Eraser tool");
            }
        }

        /// <summary>
        /// Lasso selection uses the canvas's Select mode with a cross cursor and turns highlighter
        /// drawing off in the defaults.
        /// </summary>
        public void selectLassoTool()
        {
            try
            {
                if (fullScreenTextBoxPart.IsHitTestVisible == true || fullScreenTextBoxMod.IsHitTestVisible == true)
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    DisableFullPanelText(fullScreenTextBoxPart);
                }
                MyCanvas.EditingMode = InkCanvasEditingMode.Select;
                MyCanvas.LassoTool = true;
                MyCanvas.Cursor = System.Windows.Input.Cursors.Cross;
                MyCanvas.UseCustomCursor = true;
                MyCanvas.DefaultDrawingAttributes.IsHighlighter = false;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting selection tool");
            }
        }

        /// <summary>
        /// The selection box uses no canvas editing mode. The rubber band is drawn by this control,
        /// which the mouse-up rubber-band branch then completes.
        /// </summary>
        public void selectSelectionBox()
        {
            try
            {
                if (fullScreenTextBoxPart.IsHitTestVisible == true || fullScreenTextBoxMod.IsHitTestVisible == true)
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    DisableFullPanelText(fullScreenTextBoxPart);
                }
                MyCanvas.EditingMode = InkCanvasEditingMode.None;
                MyCanvas.Cursor = System.Windows.Input.Cursors.Cross;
                MyCanvas.UseCustomCursor = true;
                MyCanvas.RubberBand = true;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting selection box tool");
            }
        }

        /// <summary>
        /// Circle and rectangle strokes always smooth, ignore pressure and use a rectangular tip,
        /// whatever the inbox settings.
        /// </summary>
        private void selectCircleTool()
        {
            try
            {
                /* initial drawing attributes */
                DrawingAttributes d = MyCanvas.DefaultDrawingAttributes;
                d.Color = ColorConversion.ConvertFromDrawingColor(localTool.drawingColor);
                d.Height = localTool.DrawingThickness;
                d.Width = localTool.DrawingThickness;
                // Unlike the pen and highlighter, this setup does not touch the full-screen text
                // boxes before preparing the rubber band.
                d.FitToCurve = true;
                d.IsHighlighter = false;
                d.IgnorePressure = true;
                d.StylusTip = StylusTip.Rectangle;
                MyCanvas.DefaultDrawingAttributes = d;
                setupCanvasForRubberBand();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting circle tool.");
            }
        }

        /// <summary>
        /// The rich text tool turns canvas editing off and shows an I-beam cursor, so clicks are
        /// left for text placement.
        /// </summary>
        private void selectRichTextTool()
        {
            try
            {
                MyCanvas.EditingMode = InkCanvasEditingMode.None;
                MyCanvas.UseCustomCursor = true;
                MyCanvas.Cursor = System.Windows.Input.Cursors.IBeam;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting rich text tool");
            }
        }

        /// <summary>
        /// Uses the same drawing attributes as the circle tool, then prepares the canvas for
        /// rubber-band drawing.
        /// </summary>
        private void selectRectangleTool()
        {
            try
            {
                /* initial drawing attributes */
                DrawingAttributes d = MyCanvas.DefaultDrawingAttributes;
                d.Color = ColorConversion.ConvertFromDrawingColor(localTool.drawingColor);
                d.Height = localTool.DrawingThickness;
                d.Width = localTool.DrawingThickness;
                d.FitToCurve = true;
                d.IsHighlighter = false;
                d.IgnorePressure = true;
                d.StylusTip = StylusTip.Rectangle;
                MyCanvas.DefaultDrawingAttributes = d;
                setupCanvasForRubberBand();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                System.Windows.MessageBox.Show("Error setting rectangle tool.");
            }
        }
        #endregion

        #endregion
    }
}

#endregion

/*
 * Handles pointer input for the inbox's ink canvas. It trims each proposed selection to this box's
 * user type and records the outgoing selection as an edit object on the command stack. It sends
 * stylus and mouse presses and moves to rubber-band drawing, erasing, text insertion, palette
 * dragging, selection dragging or bypassable child controls. The press handlers set shared points
 * and flags (_ptStart, _ptEnd, selectionOffset, _bMovingImage, _bMovingObjects) that OnMouseMove
 * and the move helpers read later in the same drag. A stylus release is replayed as a left mouse
 * release, so pen and mouse reach the same release code.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows;
using System.Windows.Input;
using NordeDor.Common;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Enums;
using Microsoft.Win32;
using System.Windows.Documents;
using NordeDor.ElviLio.WPFUtilities;
using System.Windows.Annotations;
using System.Text.RegularExpressions;


namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        /// <summary>
        /// Called when the selection changes
        /// </summary>
        private void MyCanvas_SelectionChanging(object sender, InkCanvasSelectionChangingEventArgs e)
        {
            // Everything runs inside one try, so a failure part way through is only logged, and
            // any filtering already written back into e stays in effect.
            try
            {
                // Returning here leaves e's proposed selection exactly as the canvas offered it,
                // with no user-type filtering.
                if (b_DontSelect) return;//Don't select anything this is because there is almost always an extra call to this function when we press a ctrl+,+,+
                //We don't want to select anything 

                if (MyCanvas.IsSelectionChanging) return;

                // Only strokes that carry the user-type property and whose value equals m_UserType
                // are kept. Strokes without the property and strokes of other user types are
                // dropped from the selection.
                StrokeCollection content = new StrokeCollection();
                foreach (Stroke stroke in e.GetSelectedStrokes())
                {
                    if (DoesPropertyExist(stroke, g_UTypeID))
                    {
                        // The property check comes first, so the user type is only read from
                        // strokes that actually carry it.
                        if (getUserTypeFromStroke(stroke) == (int)m_UserType)
                        {
                        
                            content.Add(stroke);
                        }
                    }
                }
                // The filtered set replaces the proposal now, because the table expansion further
                // down reads the strokes back from e.
                e.SetSelectedStrokes(content);

                // OfType drops every element that is not one of the box's own controls before the
                // selectable and user-type test.
                IEnumerable<INordeDorControl> selectedControls = e.GetSelectedElements().OfType<INordeDorControl>();

                ArrayList eArray = new ArrayList();
                foreach (INordeDorControl control in selectedControls)
                {
                    // Controls are kept only when they are selectable and belong to this box's
                    // user type; UI elements that are not INordeDorControl are always dropped.
                    if (control.Selectable && control.UserType == m_UserType)
                        eArray.Add(control);
                }
                // The cast holds because only objects taken from the element collection, and
                // filtered to controls, were added.
                e.SetSelectedElements(eArray.Cast<UIElement>());

                
                // SelectionChanging fires before the canvas swaps selections, so createEditObject
                // records the outgoing selection still on MyCanvas before the new one replaces it.
                if (_bSelectionChanged && !_bCancelMove /** And we have not cancelled the move. */)
                {
                    // Here is where one would probably want to set
                    // 'EditObj' and 'SelectTool' to be somewhere else.
                    createEditObject();
                    _bSelectionChanged = false;
                }

                // The flag is still set here only if the first branch was skipped because the move
                // was cancelled. In that case the edit object is still recorded, unless a rich
                // text box is active.
                if (_bSelectionChanged && !localTool.activeRichText)
                {
                    createEditObject();
                    _bSelectionChanged = false;

                }
                // The flag is cleared whatever happened above, so a pending change is recorded at
                // most once and is discarded when neither branch applied.
                _bSelectionChanged = false;

                // Rich text boxes entering the selection are marked selected. _bOpenControls is
                // set when any of the box's own controls is in the new selection.
                foreach (UIElement elementChanged in e.GetSelectedElements())
                {
                    if (elementChanged is INordeDorControl)
                    {
                        if (elementChanged is NordeDorRichTextBox)
                            ((NordeDorRichTextBox)elementChanged).isSelected = true;

                        _bOpenControls = true;
                    }
                }

                // MyCanvas still holds the old selection at this point, so this set difference
                // yields exactly the text boxes that are leaving the selection.
                foreach (NordeDorRichTextBox control in MyCanvas.GetSelectedElements().Except(e.GetSelectedElements()).OfType<NordeDorRichTextBox>())
                {
                    control.isSelected = false;
                }

                // Selecting any stroke of a table pulls in every stroke stored under that table's
                // unique ID in customStrokes, so a table is selected whole. For example, picking
                // one line of a table stored as 6 strokes selects all 6.
                StrokeCollection adjustedStrokeCollection = e.GetSelectedStrokes();

                foreach (Stroke strokeChanged in e.GetSelectedStrokes())
                {
                    if (getObjectTypeFromStroke(strokeChanged) == (int)ObjectType.Table)
                    {
                        StrokeCollection strokesInHolds = customStrokes[getUniqueIDFromStroke(strokeChanged)];
                        foreach (Stroke strokeInHold in strokesInHolds)
                        {
                            // The Contains test avoids adding a stroke twice when several strokes
                            // of the same table were already selected.
                            if (!adjustedStrokeCollection.Contains(strokeInHold))
                            {
                                adjustedStrokeCollection.Add(strokeInHold);
                            }
                        }
                    }
                }
                // Distinct removes any duplicates left over before the expanded set is handed back
                // to the canvas.
                e.SetSelectedStrokes(new StrokeCollection(adjustedStrokeCollection.Distinct()));


                // Polls entering the selection get edit and font-change rights, and bypass is
                // switched off for them.
                foreach (EmbeddedPoll ep in e.GetSelectedElements().OfType<EmbeddedPoll>())
                {
                    ep.EditAllowed = true;
                    ep.DoNotBypass = false;
                    ep.FontChangeAllowed = true;
                }

                // Polls leaving the selection lose edit and font rights, and SetEmbeddedPollBarVisibleEvent is told once per
                // poll with a fixed value of 20.
                foreach (EmbeddedPoll ep in MyCanvas.GetSelectedElements().Except(e.GetSelectedElements()).OfType<EmbeddedPoll>())
                {
                    ep.EditAllowed = false;
                    ep.DoNotBypass = false;
                    ep.FontChangeAllowed = false;
                    if (SetEmbeddedPollBarVisibleEvent != null)
                        SetEmbeddedPollBarVisibleEvent(false, localTool.drawingColor, 20);
                }
            }
            catch (Exception mcse)
            {
                // Exceptions are logged and swallowed so the selection change itself is never
                // aborted by this handler.
                Log.WriteException(mcse);
            }
        }

        /// <summary>
        /// Builds one EditObj from the canvas's current selection and pushes it through
        /// dScroll.addObject and NewObjectEvent. Its bounds are converted to ink space and scaled
        /// for DPI. It holds an EditDet for each element, carrying text or changed poll data, and
        /// one for each stroke, with a table counted once. The entries are sorted before they are
        /// added. Animated rich text boxes are re-animated at their old index along the way, and
        /// the page's animation list is refreshed once at the end.
        /// </summary>
        private void createEditObject()
        {
            if (ActiveInsertObject)
                return; // We don't want any selections propagating up.  That will confuse the handling of insert.

            try
            {
                // When called from the selection-changing handler, these are the strokes and
                // elements about to be replaced by the new selection.
                StrokeCollection strokes = MyCanvas.GetSelectedStrokes();
                ReadOnlyCollection<UIElement> elements = MyCanvas.GetSelectedElements();

                // Currently, there is no need to add an empty selection to the command stack.
                if (((strokes.Count + elements.Count) == 0))
                {
                    return;
                }

                // Bounds go from device-independent units to ink space and are then multiplied by
                // dpi.X / 96. At a dpi.X of 144, each converted value is scaled by 1.5.
                Rect rectSelection = MyCanvas.GetSelectionBounds();
                Point adjustedSelectionLocation = new Point(InkSpaceConversion.DIPToInkSpace(rectSelection.TopLeft.X), InkSpaceConversion.DIPToInkSpace(rectSelection.TopLeft.Y));
                Point adjustedSelectionDimensions = new Point(InkSpaceConversion.DIPToInkSpace(rectSelection.Width), InkSpaceConversion.DIPToInkSpace(rectSelection.Height));

                //handling when the user adjusts dpi
                //DPI is stored in as points per inch.
                adjustedSelectionLocation.X = adjustedSelectionLocation.X * (dpi.X / 96.0);
                adjustedSelectionLocation.Y = adjustedSelectionLocation.Y * (dpi.X / 96.0);
                adjustedSelectionDimensions.X = adjustedSelectionDimensions.X * (dpi.X / 96.0);
                adjustedSelectionDimensions.Y = adjustedSelectionDimensions.Y * (dpi.X / 96.0);
                // The rectangle's corners are truncated to whole numbers when the EditObj is built
                // from its X, Y, Right and Bottom.
                Rect rSelection = new Rect(adjustedSelectionLocation.X, adjustedSelectionLocation.Y, adjustedSelectionDimensions.X, adjustedSelectionDimensions.Y);

                // Enclose the selection in a new EditObject
                EditObj editObject = new EditObj(Guid.NewGuid(), (int)m_UserType, new DPoint((int)rSelection.X, (int)rSelection.Y), new DPoint((int)rSelection.Right, (int)rSelection.Bottom), DEFAULT_WIDTH, DEFAULT_HEIGHT, 96f);

                // Entries for elements are gathered first and entries for strokes afterwards, and
                // one sort below decides their final order.
                List<EditDet> edittedList = new List<EditDet>();
                if (strokes.Count != 0)
                {
                    // StartIndex is where the first selected stroke sits in the canvas's stroke
                    // collection. A result of -1, meaning not found, is clamped to 0.
                    editObject.StartIndex = MyCanvas.Strokes.IndexOf(strokes[0]);
                    if (editObject.StartIndex == -1) 
                    {
                        editObject.StartIndex = 0;
                    
                    }
                }

                // Set when any rich text box is re-animated, so that UpdateAnimationList runs once
                // after the loop rather than once per box.
                bool animationAddedOrChanged = false;

                // Load the text content ofthis EditObject
                foreach (UIElement element in elements)
                {
                    // Every element gets an entry. Elements that are not the box's own controls
                    // get no ID or creation index from this code.
                    EditDet det = new EditDet();
                    if (element is INordeDorControl)
                    {
                        det.ObjectID_String = ((INordeDorControl)element).UniqueID.ToString();
                        // Every INordeDorControl must have an entry in creationOrderDictionary, or
                        // the lookup throws and no edit object is recorded.
                        det.creationIndex = creationOrderDictionary[((INordeDorControl)element).UniqueID];
                    }

                    if (element is NordeDorRichTextBox)
                    {
                        NordeDorRichTextBox rtb = element as NordeDorRichTextBox;

                        // The box's RTF and XAML are captured as they stand at the moment the
                        // selection is recorded.
                        det.Rtf = rtb.RTF;
                        det.Xaml = rtb.Xaml;

                        // Outside a session, the first animated box found saves a copy of the
                        // page's animation list for undo. Later boxes in the same selection reuse
                        // that saved copy.
                        if (rtb.HasAnimation && !dScroll.InSession)
                        {
                            if (editObject.SavedAnimationListForUndo == null)
                            {
                                editObject.SavedAnimationListForUndo = dScroll.CurrentPage.AnimationList.ToList<Animation>();
                            }

                            // The type and list position are read before UnAnimateElement runs, so
                            // the animation can be restored at its original index. An empty box is
                            // left unanimated.
                            AnimationType animationType = rtb.AnimationList[0].AnimationType;
                            int animationIndex = dScroll.CurrentPage.AnimationList.IndexOf(rtb.AnimationList[0]);

                            UnAnimateElement(rtb);

                            if (!rtb.IsEmpty)
                            {
                                AnimateItemStartingAt(animationType, rtb, animationIndex);
                            }
                            animationAddedOrChanged = true;
                        }
                    }
                    else if (element is EmbeddedPoll)
                    {
                        EmbeddedPoll ep = element as EmbeddedPoll;

                        // Each poll change flag is cleared once its value is copied, so the next
                        // edit object records only changes made after this one.
                        if (ep.TextFontSizeChanged)
                        {
                            det.PollFontSize = ep.TextFontSize;
                            ep.TextFontSizeChanged = false;
                        }

                        if (ep.PollChanged)
                        {
                            det.Poll = ep.Poll;
                            ep.PollChanged = false;
                        }

                        if (ep.ColorChanged)
                        {
                            // The colour is stored by the name produced by the conversion, not as
                            // a colour value.
                            det.kColor = ColorConversion.ConvertFromMediaColor(ep.Color).Name;
                            ep.ColorChanged = false;
                        }
                    }

                    edittedList.Add(det);
                }

                //Load the strokes contained by this EditObject
                {
                    // masterGroupStrokeList makes sure each table ID gets only one entry. A table
                    // made of 4 selected strokes adds a single EditDet, taken from the first of
                    // its strokes seen.
                    List<System.Guid> masterGroupStrokeList = new List<System.Guid>();
                    foreach (Stroke stroke in strokes)
                    {
                        EditDet det = new EditDet();
                        det.ObjectID_String = getUniqueIDFromStroke(stroke);
                        if (getObjectTypeFromStroke(stroke) == (int)ObjectType.Table)
                        {
                            if (!masterGroupStrokeList.Contains(new System.Guid(det.ObjectID_String)))
                            {
                                masterGroupStrokeList.Add(new System.Guid(det.ObjectID_String));
                                det.creationIndex = creationOrderDictionary[new System.Guid(getUniqueIDFromStroke(stroke))];
                                edittedList.Add(det);
                            }
                        }
                        else
                        {

                            // Each non-table stroke gets its own entry, and its creation index is
                            // looked up by the stroke's unique ID.
                            det.creationIndex = creationOrderDictionary[new System.Guid(getUniqueIDFromStroke(stroke))];
                            edittedList.Add(det);
                        }
                    }

                    // The list is ordered by EditDet's own comparison, so element and stroke
                    // entries end up interleaved by that order, not by the order they were
                    // collected.
                    edittedList.Sort();

                    foreach (EditDet editDet in edittedList)
                        editObject.EditList.Add(editDet);


                    // An object goes on the stack only when it has entries. NewObjectEvent gets the same
                    // object and page after it is added.
                    if (editObject.EditList.Count != 0)
                    {
                        //Add the xml to the command stack.

                        dScroll.addObject(editObject, dScroll.activePage);
                        if (NewObjectEvent != null)
                            NewObjectEvent(editObject, dScroll.activePage);
                    }

                    // The animation list is refreshed after all entries are built, even when no
                    // entries were found and nothing was pushed.
                    if (animationAddedOrChanged)
                        UpdateAnimationList();

                    // The flag is cleared here so the caller does not record the same selection a
                    // second time.
                    _bSelectionChanged = false;
                }
            }
            catch (Exception cee)
            {
                // If an exception is thrown before addObject, nothing reaches the command stack
                // for this selection.
                Log.WriteException(cee);
            }
        }


        /// <summary>
        /// Routes a pen press in this order: exit animation preview, let a bypassable child claim
        /// it, block ink outside an existing selection, block ink for non-drawing tools, then pass
        /// the press to the base handler.
        /// </summary>
        protected override void OnPreviewStylusDown(StylusDownEventArgs e)
        {
            // While animations preview, any stylus press is used up and only RequestExitPreviewAnimationEvent is notified.
            if (PreviewAnimations)
            {
                e.Handled = true;
                if (RequestExitPreviewAnimationEvent != null)
                    RequestExitPreviewAnimationEvent();
                return;
            }
            // Reset on every press. OnPreviewStylusUp reads this flag to decide whether to forward
            // the click to the bypassable children.
            b_StylusOverBypass = false;
            // The first child whose StealHitTest claims the press wins. The event is marked
            // handled and the base handler is skipped, so the canvas does not ink there.
            foreach (IBypassable bypass in MyCanvas.Children.OfType<IBypassable>())
            {
                if (bypass.StealHitTest(e))
                {
                    b_StylusOverBypass = true;
                    e.Handled = true;
                    return;
                }
                
            }
            if (!MyCanvas.IsSelectionEmpty)
            {

                // A press outside a non-empty selection captures the stylus and is marked handled
                // so no stroke starts there. The base handler is still called below.
                if (!MyCanvas.GetSelectionBounds().Contains(e.GetPosition(MyCanvas)))
                {
                    this.CaptureStylus();//Capture the stylus to prevent strokes from being written over here.
                    e.Handled = true;
                }
            }

            // For any tool other than pen, eraser, selection, highlighter and text mode, with
            // nothing selected, the press is captured and marked handled so the canvas does not
            // ink.
            if (localTool.currentTool != toolType.PenTool && localTool.currentTool != toolType.EraserTool &&
                localTool.currentTool != toolType.SelectionTool && localTool.currentTool != toolType.HighlighterTool &&
                localTool.currentTool != toolType.TextModeTool && MyCanvas.IsSelectionEmpty && !e.Handled)
            {
                this.CaptureStylus();
                e.Handled = true;
            }

            // Exceptions from the base handler are swallowed silently, without logging.
            try
            {
                base.OnPreviewStylusDown(e);
            }
            catch
            {
            }

        }

        /// <summary>
        ///  Manage the rubber band selection box.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPreviewMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            // With input disabled, the press is consumed before anything else and the base handler
            // is never called.
            if (! EnableInput )
            {
                e.Handled = true;
                return;
            }

            if (PreviewAnimations)
            {
                e.Handled = true;
                if (RequestExitPreviewAnimationEvent != null)
                    RequestExitPreviewAnimationEvent();
                return;
            }

            ////.. The focus should be given to the main window whenever someone clicks on a given control
            //// As it would appear, if the mouse over the inbox the page is drawn into (if the inbox is partially obfuscated
            //// by another program, it will result in the drawing not working. 

            SetActiveInboxOwner();

            try
            {
                // Any left press clears the box's own Selected state.
                if (Selected == true)
                    Selected = false;

                // Seeding both _ptStart and _ptEnd with the press point makes hasMouseMoved report
                // false until a later move changes _ptEnd.
                Point pt = e.GetPosition(MyCanvas);
                _ptStart.X = pt.X;
                _ptStart.Y = pt.Y;
                _ptEnd.X = pt.X;
                _ptEnd.Y = pt.Y;

                //rbMousePoint is used for a correction factor when dragging text boxes so that they don't jump when someone grabs it

                rbMousePoint = pt;
                // selectionOffset is the press point minus the selection's top-left, and the drag
                // code subtracts it so the grabbed spot stays under the pointer. For example, a
                // selection at (50,40) pressed at (70,55) gives an offset of (20,15). A later
                // point of (120,100) then places the drag rectangle at (100,85).
                selectionOffset = new Point(pt.X - MyCanvas.GetSelectionBounds().X, pt.Y - MyCanvas.GetSelectionBounds().Y);
                // Is this a "quick" drag of an image?
                _bMovingImage = false;


                // The branches below run only when no earlier handler has already claimed the
                // press.
                if (!e.Handled)
                {

                    // The group pointer circle is built from the press point, page and group
                    // number, and raised as a command before being drawn here.
                    if (localTool.currentTool == toolType.GPCircleTool)
                    {
                        // The group pointer circle is sent through NewCommandEvent, then drawn here.
                        GroupPointerCircle GPcmd = new GroupPointerCircle((int)_ptStart.X, (int)_ptStart.Y, dScroll.activePage, GroupNumber, DEFAULT_HEIGHT, DEFAULT_WIDTH, 96);
                        if (NewCommandEvent != null)
                            NewCommandEvent(GPcmd);
                        InitGPCircle((int)_ptStart.X, (int)_ptStart.Y);
                    }

                    // With a text box active, it is focused in text mode or when the press falls
                    // inside the selection. A press inside the bounds shrunk by 2.5 on each side,
                    // or with no selection at all, returns so the text box handles it. For
                    // example, 100x40 bounds leave a 95x35 inner area, and a press in the thin
                    // outer band falls through.
                    if (activeRichTextBox != null)
                    {
                        if (localTool.activeTextMode || MyCanvas.GetSelectionBounds().Contains(pt))
                        {
                            activeRichTextBox.Focus();
                            Rect r = MyCanvas.GetSelectionBounds();
                            if (r != Rect.Empty)
                                r.Inflate(-2.5, -2.5);
                            if (r == Rect.Empty || r.Contains(pt))
                            {
                                // Let the text box handle the mouse event.
                                return;
                            }
                        }
                    }

                    // With at most one element and no strokes selected, a bypassable child that
                    // claims the press takes it. A rich text box also captures the mouse. The
                    // finally block still calls the base handler after this return.
                    if (MyCanvas.GetSelectedElements().Count <= 1 && MyCanvas.GetSelectedStrokes().Count == 0)
                    {
                        foreach (IBypassable bypass in MyCanvas.Children.OfType<IBypassable>())
                        {
                            if (bypass.StealHitTest(e))
                            {
                                e.Handled = false;
                                if (bypass is NordeDorRichTextBox)
                                {
                                    NordeDorRichTextBox rtb = bypass as NordeDorRichTextBox;
                                    rtb.CaptureMouse();
                                }
                               
                                return;

                            }
                        }
                    }



                    //If the current selection is empty and the click is of a strict kind (e.g. we're not in pen mode etc.) then this starts 
                    //the rubber band selection process (or the creation of strikeouts.
                    if (MyCanvas.GetSelectedElements().Count == 0 && MyCanvas.GetSelectedStrokes().Count == 0 && !MouseInLinkLabel)
                    {
                        // With nothing selected, the shape, table, answer-box and selection-box
                        // tools start a rubber band while the canvas holds mouse capture. The
                        // eraser instead starts a new DelObj tagged with the eraser user type, the
                        // rich text tool inserts a box, and the palette tool begins a palette
                        // drag.
                        if (localTool.currentTool == toolType.CircleTool || localTool.currentTool == toolType.RectangleTool ||
                        localTool.currentTool == toolType.LineTool || localTool.currentTool == toolType.ArrowTool || localTool.currentTool == toolType.TableTool || localTool.currentTool == toolType.StraightLineTool || localTool.currentTool == toolType.SelectionBox || localTool.currentTool == toolType.AnswerBoxTool)
                        {
                            MyCanvas.CaptureMouse();
                            SetRubberBand(pt);
                        }
                        else if (localTool.currentTool == toolType.EraserTool)
                        {
                            localTool.activeDelObj = true;
                            localTool.theDelObj = new DelObj(Guid.NewGuid(), (int)_EraserUserType);
                        }
                        else if (localTool.currentTool == toolType.RichTextTool)
                        {
                            insertRichTextBox();
                            e.Handled = true;
                        }
                        else if (localTool.currentTool == toolType.PaletteTool)
                        {
                            PaletteDown(clsDrawingTool.PalettePathAndFile);

                        }
                    }
                    //If our selection is nonempty and we are not situated over the selection, we would like to clear out our previous selction
                    //eg: we want to initiate rubber banding.
                    else if (!(MyCanvas.GetSelectionBounds().Contains(pt) || (MyCanvas.HitTestSelection(pt) != InkCanvasSelectionHitResult.None)))
                    {
                        this.CaptureMouse();// Capture the mouse.
                        Commit();// Clear our selection.
                        // Set after Commit has cleared the old selection, for code elsewhere that
                        // checks _bDontSelectAnything.
                        _bDontSelectAnything = true;

                    }
                    // If the pointer is over the selection, move the selection.
                    else
                    {
                        // A selected bypassable element that claims the press gets it unhandled,
                        // and no move is started.
                        foreach (IBypassable bypass in MyCanvas.GetSelectedElements().OfType<IBypassable>())
                        {
                            if (bypass.StealHitTest(e))
                            {
                                e.Handled = false;
                                return;
                            }
                        }
                        // The selection's top-left before the drag is stored in
                        // originalSelectionLocation.
                        originalSelectionLocation = MyCanvas.GetSelectionBounds().TopLeft;
                        // Three move modes are chosen here. With a text box active, only a press
                        // in the band outside the 2.5 inset starts _bMovingObjects. A lone
                        // selected image with no strokes uses _bMovingImage, which can move the
                        // image live. Every other case uses _bMovingObjects, which draws a preview
                        // rectangle.
                        if (activeRichTextBox != null)
                        {
                            Rect r = MyCanvas.GetSelectionBounds();
                            r.Inflate(-2.5, -2.5);
                            if (!r.Contains(pt))
                            {
                                _bMovingObjects = true;
                                e.Handled = true;
                            }
                        }
                        else if (MyCanvas.GetSelectedElements().Count == 1 && MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements()[0] is NordeDorImage)
                        {
                            _bMovingImage = true;
                        }
                        else
                        {
                            _bMovingObjects = true;
                        }

                        // The size-all cursor and mouse capture are set on every path here,
                        // including a press inside an active text box's inner area where neither
                        // move flag gets set.
                        this.Cursor = Cursors.SizeAll;
                        this.CaptureMouse();
                    }
                    
                }
                
            }
            catch (Exception omlbde)
            {
                Log.WriteException(omlbde);
            }
            finally
            {
                // The base handler runs from finally, even after the returns inside the try, and
                // its exceptions are swallowed. The returns for disabled input and animation
                // preview come before the try, so they skip the base handler.
                try
                {
                    base.OnPreviewMouseLeftButtonDown(e);
                }
                catch
                { }


            }

        }



        protected override void OnPreviewMouseRightButtonDown(MouseButtonEventArgs e)
        {
            // Right presses use the same guards for disabled input and animation preview as left
            // presses.
            if ( ! EnableInput )
            {
                e.Handled = true;
                return;
            }
            if (PreviewAnimations)
            {
                e.Handled = true;
                if (RequestExitPreviewAnimationEvent != null)
                    RequestExitPreviewAnimationEvent();
                return;
            }
            //Give this inbox the focus.
            SetActiveInboxOwner();

            // A right press outside the selection commits pending changes and stores _ptContext. A
            // press inside keeps the selection and leaves the previous _ptContext.
            if (!MyCanvas.GetSelectionBounds().Contains(e.GetPosition(MyCanvas)))
            {
                // Commit any pending changes.
                Commit();
                _ptContext = e.GetPosition(MyCanvas);
            }
            // Unlike the other handlers, this base call is not wrapped, so its exceptions
            // propagate.
            base.OnPreviewMouseRightButtonDown(e);
        }

        /// <summary>
        /// Manage various forms of drag
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // Failures are logged, and base.OnMouseMove still runs afterwards, except after the
            // bypass return at the end.
            try
            {

                // Blend the mouse point with the point that was last recieved from the scroll viewer.
                // This causes the pointer to move directly to the final destination on the panel 
                // which is where it should be when it appears
                if ((Math.Abs(_dptLastPointerSpot.X + 32 - e.GetPosition(MyCanvas).X) >= 2 |
                Math.Abs(_dptLastPointerSpot.Y - e.GetPosition(MyCanvas).Y) >= 2) && localTool.activePointer)
                {
                    // In pointer mode, a move of at least 2 units from the stored spot counts as
                    // motion. The stored X is compared after adding 32 back. A stored X of 100 is
                    // compared as 132, so a pointer at 134 qualifies. The previous _ptEnd, shifted
                    // left by 32, becomes the new stored spot.
                    localTool.LastPanelPointered = dScroll.activePage;
                    _dptLastPointerSpot = new Point(_ptEnd.X - 32, _ptEnd.Y);

                    _bPointerHasMoved = true;
                    _ptEnd = new Point(e.GetPosition(MyCanvas).X, e.GetPosition(MyCanvas).Y);
                }



                if (e.LeftButton == MouseButtonState.Pressed)
                {

                    Rect r = Rect.Empty;
                    if (activeRichTextBox != null)
                    {
                        r = MyCanvas.GetSelectionBounds();
                        if (r != Rect.Empty)
                            r.Inflate(-2.5, -2.5);
                    }



                    // While a rubber band exists and the press was not claimed, the drawing and
                    // selection-box tools stretch the band to the current point.
                    if (e.LeftButton == MouseButtonState.Pressed && !e.Handled && RubberBand != null)
                    {
                        if (localTool.currentTool == toolType.SelectionBox || localTool.currentTool == toolType.CircleTool || localTool.currentTool == toolType.RectangleTool ||
                        localTool.currentTool == toolType.LineTool || localTool.currentTool == toolType.ArrowTool || localTool.currentTool == toolType.TableTool
                        || localTool.currentTool == toolType.AnswerBoxTool || localTool.currentTool == toolType.StraightLineTool)
                        {
                            SetRubberBand(e.GetPosition(MyCanvas));//Drag the rubber band.
                        }
                    }
                    //If the eraser is down then we want to update the selection/erase path.
                    else if (e.LeftButton == MouseButtonState.Pressed && !e.Handled)
                    {
                        //If we're dragging the palettte, this is how we move the palette.
                        if (clsDrawingTool.activePalette && picPalette != null)
                        {
                            // Palette dragging is checked first, and the image and object moves
                            // follow independently in the same event.
                            PaletteMove(e.GetPosition(MyCanvas));
                        }
                        //If we are dragging the selection, this is how we move the selection of strokes/control objects.

                        if (_bMovingImage)
                        {
                            // These helpers read _ptEnd before it is updated below, so they work
                            // from the point stored by the previous move event or by the pointer
                            // branch above.
                            moveSelectedImage();
                        }
                        if (_bMovingObjects)
                        {
                            moveSelectedObjects();
                        }
                    }

                    // _ptEnd is refreshed on every move with the left button down, which is what
                    // hasMouseMoved later compares with _ptStart.
                    _ptEnd = new Point(e.GetPosition(MyCanvas).X, e.GetPosition(MyCanvas).Y);

                    // Start dragging the current selection beyond this canvas
                    if (Mouse.LeftButton == MouseButtonState.Pressed && (!canvasVisibleArea.Contains(_ptEnd) || _ptEnd.X < 0 || _ptEnd.X > DEFAULT_WIDTH || _ptEnd.Y < 0 || _ptEnd.Y > DEFAULT_HEIGHT) && !MyCanvas.IsSelectionEmpty)
                    {
                        // Dragging outside the visible area, or beyond 0..DEFAULT_WIDTH or
                        // 0..DEFAULT_HEIGHT, with a selection makes this box the drag source. It
                        // then starts a drag-and-drop and resets both hover flags.
                        _bIsParent = true;
                        createDragDrop();
                        MyCanvas.Cursor = Cursors.Cross;
                        overSelection = false;
                        overTextBox = false;
                    }
                }
                //... The statement here is for the case where the person is mousing over a text box but not beginning or active drag of any sort
                else if (resizeAdorner != null)
                {
                    // With no button down, hovering within the selection bounds grown by 10 on
                    // each side shows the move cursor, or an I-beam when a text box is active. The
                    // overSelection flag makes the cursor change only once on entry.
                    Rect r = MyCanvas.GetSelectionBounds();
                    if (r != Rect.Empty)
                        r.Inflate(10, 10);
                    if (r.Contains(e.GetPosition(MyCanvas)))
                    {
                        if (!overSelection)
                        {
                            // When not typing, show a "Move" cursor.
                            // When typing, show an "I Beam" text cursor.
                            if (activeRichTextBox == null)
                                MyCanvas.Cursor = Cursors.SizeAll;
                            else
                                MyCanvas.Cursor = Cursors.IBeam;
                            overSelection = true;
                            MyCanvas.ForceCursor = true;
                        }
                        else if (activeRichTextBox != null)
                        {
                            // Shrinking by 12 after growing by 10 leaves an area 2 inside the
                            // original bounds. Bounds of (0,0,100,40) give an I-beam area of
                            // (2,2,96,36), and the ring outside it shows the move cursor.
                            r.Inflate(-12, -12);
                            if (r.Contains(e.GetPosition(MyCanvas)))
                            {
                                if (!overTextBox)
                                {
                                    MyCanvas.Cursor = Cursors.IBeam;
                                    overTextBox = true;
                                }
                            }
                            else
                            {
                                MyCanvas.Cursor = Cursors.SizeAll;
                                overTextBox = false;
                            }
                        }
                    }
                    else
                    {
                        // Leaving the hover area restores the cross cursor and stops forcing it
                        // over child elements.
                        overSelection = false;
                        MyCanvas.Cursor = Cursors.Cross;
                        MyCanvas.ForceCursor = false;
                    }
                }
                else if (MyCanvas.IsSelectionEmpty)
                {
                    // With nothing selected and no button down, the first bypassable child that
                    // claims the move gets it. Returning here also skips base.OnMouseMove.
                    foreach (IBypassable bypass in MyCanvas.Children.OfType<IBypassable>())
                    {
                        if (bypass.StealHitTest(e))
                        {
                            e.Handled = false;
                            if (bypass is NordeDorRichTextBox)
                            {
                                NordeDorRichTextBox rtb = bypass as NordeDorRichTextBox;
                                rtb.CaptureMouse();
                            }
                            return;
                        }
                    }
                }
            }

            catch (Exception we)
            {
                Log.WriteException(we);
            }
            
           
            base.OnMouseMove(e);
        }

        private void moveSelectedImage()
        {
            // The rendering tier is read once and cached. It comes from the high 16 bits of
            // RenderCapability.Tier.
            if (renderingTier == -1)
                renderingTier = RenderCapability.Tier >> 16;
            if (renderingTier > 1)
            {
                // On tier 2 the image is moved live by the difference between its target top-left
                // (_ptEnd minus selectionOffset) and its current Left and Top. For example, a Left
                // of 50, an _ptEnd.X of 120 and an offset X of 20 give moveX = 50.
                double moveX = (double)(((NordeDorImage)MyCanvas.GetSelectedElements()[0]).GetValue(InkCanvas.LeftProperty));
                double moveY = (double)(((NordeDorImage)MyCanvas.GetSelectedElements()[0]).GetValue(InkCanvas.TopProperty));
                moveX = _ptEnd.X - moveX - selectionOffset.X;
                moveY = _ptEnd.Y - moveY - selectionOffset.Y;
                MoveSelectedChildren(moveX, moveY);
            }
            else
            {
                // On lower tiers only a preview rectangle of the image's size is drawn by the
                // canvas adorner, and the image itself stays where it is.
                Rect r = new Rect(new Point(_ptEnd.X - selectionOffset.X, _ptEnd.Y - selectionOffset.Y), new Size(((NordeDorImage)MyCanvas.GetSelectedElements()[0]).Width, ((NordeDorImage)MyCanvas.GetSelectedElements()[0]).Height));
                dragRect = new RectangleGeometry(r);
                m_CanvasAdorner.DragRectangle = dragRect;
                m_CanvasAdorner.InvalidateVisual();
            }
        }

        private void moveSelectedObjects()
        {
            // Returns with nothing to draw when the selection is empty. Otherwise a rectangle the
            // size of the selection is drawn by the adorner at _ptEnd minus selectionOffset.
            if (MyCanvas.GetSelectedElements().Count == 0 && MyCanvas.GetSelectedStrokes().Count == 0)
                return;
            try
            {
                    Rect r = new Rect(new Point(_ptEnd.X - selectionOffset.X, _ptEnd.Y - selectionOffset.Y), new Size(MyCanvas.GetSelectionBounds().Width, MyCanvas.GetSelectionBounds().Height));
                    dragRect = new RectangleGeometry(r);
                    m_CanvasAdorner.DragRectangle = dragRect;
                    m_CanvasAdorner.InvalidateVisual();
            }

            catch (Exception se)
            {
                Log.WriteException(se);
            }
        }

        /// <summary>
        /// Detect if the mouse has moved.  Use to detect if we're creating a 0-size rectangle.
        /// </summary>
        private bool hasMouseMoved()
        {
            try
            {

                // Movement counts only when the end point leaves the open square 5 units around
                // the start on either axis. A start of (10,10) and an end of (14,12) give false.
                // An end of (15,10) gives true, because the bound test is strict.
                if (_ptStart.Equals(_ptEnd))
                    return false;
                int thresh = 5;
                if (_ptStart.X - thresh < _ptEnd.X && _ptStart.X + thresh > _ptEnd.X &&
                        _ptStart.Y - thresh < _ptEnd.Y && _ptStart.Y + thresh > _ptEnd.Y)
                    return false;
                return true;
            }

            catch (Exception he)
            {
                // On an exception, the method treats the mouse as moved.
                Log.WriteException(he);
                return true;
            }
        }

        protected override void OnPreviewStylusUp(StylusEventArgs e)
        {



            try
            {
                if (b_StylusOverBypass)
                {


                    // Every bypassable child gets the click, not just the one that claimed the
                    // press. ToList takes a snapshot first, so children added or removed during
                    // the clicks do not disturb the loop.
                    foreach (IBypassable element in MyCanvas.Children.OfType<IBypassable>().ToList())
                    {

                        element.DoPreviewStylusClick(e);
                    }
                }

                try
                {
                    base.OnPreviewStylusUp(e);
                }
                catch
                {
                }

                // The release is replayed as a left mouse-up built from the stylus's timestamp and
                // device. Pen releases therefore run the same release code as the mouse.
                MouseButtonEventArgs mbea = new MouseButtonEventArgs(Mouse.PrimaryDevice, e.Timestamp, MouseButton.Left, e.StylusDevice);

                OnPreviewMouseLeftButtonUp(mbea);
            }
            catch (Exception sue)
            {
                Log.WriteException(sue);
            }
        }

    }
}

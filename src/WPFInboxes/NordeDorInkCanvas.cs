/*
 * Extends InkCanvas with a lasso gesture. In Select mode the lasso gathers strokes through an
 * incremental lasso hit tester, and child elements by testing their box centers against the lasso
 * path, then selects them on release. In Ink mode the same gesture becomes an ink stroke, but only
 * while LassoTool is on and nothing is selected. Stylus down and left mouse down feed
 * handleMouseDown, mouse moves feed handleMouseMove, and left mouse up feeds handleMouseUp, which
 * hands the gathered points to AddStrokeToPresenter. These share the point buffer stylusPoints,
 * the path selectionPath, the two pending selection lists and the flags _bMouseDown and _bHandled.
 * The selection getters, bounds and hit test fall back to a NordeDorResizeAdorner found on the
 * adorner layer.
 */
namespace NordeDor.ElviLio.Controls
{
	using System;
	using System.Collections.Generic;
	using System.Collections.ObjectModel;
	using System.Windows;
	using System.Windows.Automation;
	using System.Windows.Automation.Peers;
	using System.Windows.Controls;
	using System.Windows.Controls.Primitives;
	using System.Windows.Documents;
	using System.Windows.Ink;
	using System.Windows.Input;
	using System.Windows.Input.StylusPlugIns;
	using System.Windows.Markup;
	using System.Windows.Media;
	using System.Windows.Media.Animation;

	using NordeDor.ElviLio;
	using NordeDor.ElviLio.Enums;
    using NordeDor.ElviLio.WPFUtilities;

	/// <summary>
	/// This control extends the InkCanvas control and adds
	/// lasso selection.
	/// </summary>
    public class NordeDorInkCanvas : InkCanvas
	{
        public NordeDorInkCanvas()
            : base()
        {
            // Starts in Ink mode, so the lasso renderer begins with DefaultDrawingAttributes until
            // LassoTool or a mode change switches it to selectDA.
            EditingMode = InkCanvasEditingMode.Ink;

            //custom drawing attributes for the lasso.
            this.selectDA = new DrawingAttributes();
            // selectDA differs from a fresh DrawingAttributes only in its blue color, and it is
            // what the lasso tip uses while selecting.
            this.selectDA.Color = Colors.Blue;

            //attach drawing attributes event handler.
            this.DefaultDrawingAttributes.AttributeChanged += new PropertyDataChangedEventHandler(DrawingAttributesChanged);
            // Both attribute sets share one handler, and that handler always resets the renderer
            // to DefaultDrawingAttributes, whichever set changed.
            this.selectDA.AttributeChanged += new PropertyDataChangedEventHandler(DrawingAttributesChanged);

            //set up lasso renderer
            this.lassoRenderer = new LassoRenderer();
            this.lassoRenderer.DrawingAttributes = this.DefaultDrawingAttributes;
            // Adding the renderer as a stylus plug-in lets it receive stylus input, and attaching
            // its root visual to the InkPresenter with its attributes places its drawing on the
            // canvas.
            this.StylusPlugIns.Add(this.lassoRenderer);
            this.InkPresenter.AttachVisuals(this.lassoRenderer.RootVisual, this.lassoRenderer.DrawingAttributes);

            //disable the dynamic renderer.
            this.DynamicRenderer = null;

        }

        /// <summary>
        /// Undoes the wiring made by the constructor and by lasso gestures. lassoRenderer must
        /// still be non-null on entry, because DetachVisuals reads it without a check. After this
        /// runs, lassoRenderer is null, and isLassoSelecting and OnEditingModeChanged dereference
        /// it without a check, so they expect this method not to have run.
        /// </summary>
        public void CleanUpForDisposal()
        {
            if (this.selectedStrokes != null)
            {
                this.selectedStrokes.Clear();
            }
            if (this.selectedElements != null)
            {
                this.selectedElements.Clear();
            }
            if (selectionTester != null)
            {
                // Removing a handler with a new delegate instance works because delegates compare
                // equal when their target and method match.
                selectionTester.SelectionChanged -= new LassoSelectionChangedEventHandler(selectionTester_SelectionChanged);
                this.selectionTester = null;
            }
            this.InkPresenter.DetachVisuals(this.lassoRenderer.RootVisual);

            try
            {
                // A failure here is logged and swallowed so the rest of the teardown still runs.
                this.DefaultDrawingAttributes.AttributeChanged -= new PropertyDataChangedEventHandler(DrawingAttributesChanged);
            }
            catch (Exception exc)
            {
                NordeDor.Common.Log.WriteError("Error removing this.DefaultDrawingAttributes.AttributeChanged");
                NordeDor.Common.Log.WriteException(exc);
            }
            if (this.selectDA != null)
            {
                this.selectDA.AttributeChanged -= new PropertyDataChangedEventHandler(DrawingAttributesChanged);
            }
            if (selectionTester != null)
            {
                selectionTester.SelectionChanged -= new LassoSelectionChangedEventHandler(selectionTester_SelectionChanged);
            }
            this.lassoRenderer = null;
            this.DynamicRenderer = null;

            if (this.canvasAdorner != null)
            {
                this.canvasAdorner.CleanUpForDisposal();
                this.canvasAdorner = null;
            }
        }

        /// <summary>
        /// Caches the first InkCanvasAdorner found on this canvas's adorner layer and stops at that
        /// match. When there is no layer or no match, canvasAdorner keeps its previous value.
        /// </summary>
        public void setCanvasAdorner()
        {
            AdornerLayer layer = AdornerLayer.GetAdornerLayer(this);
            if (layer != null)
            {
                Adorner[] adorners = layer.GetAdorners(this);
                foreach (Adorner adorner in adorners)
                {
                    if (adorner is InkCanvasAdorner)
                    {
                        this.canvasAdorner = (InkCanvasAdorner)adorner;
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Looks the adorner up again on every call instead of caching it, so the getters, bounds
        /// and hit test follow whichever NordeDorResizeAdorner is on the layer at that moment.
        /// Returns null when there is no layer, no adorners or no match.
        /// </summary>
        private NordeDorResizeAdorner getResizeAdorner()
        {
            AdornerLayer layer = AdornerLayer.GetAdornerLayer(this);
            if (layer != null)
            {
                Adorner[] adorners = layer.GetAdorners(this);
                if (adorners != null)
                {
                    foreach (Adorner adorner in adorners)
                    {
                        if (adorner is NordeDorResizeAdorner)
                        {
                            return (NordeDorResizeAdorner)adorner;
                        }
                    }
                }
            }
            return null;
        }

        #region Methods

        /// <summary>
        /// Supports the member event mouse down when stylus is performed
        /// </summary>
        /// <param name="e"> the stylus down event arguments.</param>
        protected override void OnPreviewStylusDown(StylusDownEventArgs e)
        {
            // Any exception from the base handler is swallowed so lasso tracking can still start.
            try
            {
                base.OnPreviewStylusDown(e);
            }
            catch {}
            // Each new press starts an empty point buffer; handleMouseDown adds the press point to
            // it only when a lasso begins.
            this.stylusPoints = new StylusPointCollection();
            Point point = e.GetPosition(this);
            StylusPointCollection collectedPoints = new StylusPointCollection(new Point[] { point });
            // The stylus is captured only when a lasso actually starts, so presses on the
            // selection or on a link label leave capture alone.
            if (this.handleMouseDown(collectedPoints, point))
            {
                this.CaptureStylus();
            }
        }

        /// <summary>
        /// Supports the member event mouse down.
        /// </summary>
        /// <param name="e">the mouse button event arguments.</param>
        protected override void OnPreviewMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            if (e.StylusDevice != null)
            {
                // skip  if this class is handling StylusDown events.
                return;
            }
            try
            {
                base.OnPreviewMouseLeftButtonDown(e);
            }
            catch { }
            this.stylusPoints = new StylusPointCollection();
            Point point = e.GetPosition(this);
            StylusPointCollection collectedPoints = new StylusPointCollection(new Point[] { point });
            // Same flow as the stylus path, except that the mouse is captured instead.
            if (this.handleMouseDown(collectedPoints, point))
            {
                this.CaptureMouse();
            }
        }

        /// <summary>
        /// Handles the mouse down event
        /// </summary>
        /// <param name="collectedPoints"> the collection points of the stylus.</param>
        /// <param name="pt"> the point of the stylus points</param>
        /// <returns>the boolean value.</returns>
        bool handleMouseDown(StylusPointCollection collectedPoints, Point pt)
        {            
            // Decides whether a press starts a lasso and returns true only in that case, which
            // tells the caller to capture input. Every press marks the button down and clears
            // _bHandled, so a flag from the previous gesture does not carry over.
            this._bMouseDown = true;
            this._bHandled = false;
            // GetSelectionBounds and HitTestSelection are this class's versions, so a selection
            // held by the resize adorner also counts. While RubberBand is set, every press takes
            // this branch.
            if (this.GetSelectionBounds().Contains(pt) || (this.HitTestSelection(pt) != InkCanvasSelectionHitResult.None) || RubberBand)
            {
                this._bHandled = true;
                if (this.lassoRenderer != null)
                {
                    //stop drawing the lasso because we clicked inside the selection.
                    this.lassoRenderer.DrawingAttributes = this.selectDA;
                    this.lassoRenderer.DrawStroke = false;
                }
                // Returning false tells the caller not to capture input, and _bHandled makes
                // OnMouseMove ignore the drag.
                return false;
            }
            
            // Selecting an empty element set replaces the current InkCanvas selection. The
            // isLassoSelecting check further down can then see an empty selection, so the same
            // press may start a new lasso.
            if ((this.GetSelectedElements().Count + this.GetSelectedStrokes().Count) > 0)
            {
                this.Select(new UIElement[0]);
            }
            else if (this.InputHitTest(pt) is LinkLabelAdorner)
            {
                //this is a link label adorner, we don't want to break the external link by trying to
                //inteact with this click, so return false.
                return false;
            }

            //make the lasso renderer tip selectDA if in selection mode.
            if (this.EditingMode != InkCanvasEditingMode.Ink)
            {
                if (this.lassoRenderer != null)
                {
                    this.lassoRenderer.DrawingAttributes = this.selectDA;
                }
            }

            //should we draw the lasso?
            if (!this.isLassoSelecting())
            {
                return false;
            }

            // A lasso path left over from an earlier gesture is dropped before new points arrive.
            if (this.selectionPath != null)
            {
                this.selectionPath.Clear();
            }
            if (collectedPoints != null)
            {
                this.stylusPoints.Add(collectedPoints);
                InitializeHitTester(collectedPoints);
            }
            if (this.lassoRenderer != null)
            {
                this.lassoRenderer.DrawStroke = true;
            }

            return true;
        }

        /// <summary>
        /// Empties the pending lists for a new gesture. Only in Select mode does it create a hit
        /// tester, which reports a stroke once at least 40 percent of its points lie inside the
        /// lasso, and feed it the press point. In other modes selectionTester keeps whatever it
        /// held before.
        /// </summary>
        private void InitializeHitTester(StylusPointCollection collectedPoints)
        {
            this.selectedStrokes.Clear();
            this.selectedElements.Clear();
            if (this.EditingMode == InkCanvasEditingMode.Select)
            {
                this.selectionTester = this.InkPresenter.Strokes.GetIncrementalLassoHitTester(40);
                this.selectionTester.SelectionChanged += new LassoSelectionChangedEventHandler(this.selectionTester_SelectionChanged);
                this.selectionTester.AddPoints(collectedPoints);
            }
        }

        /// <summary>
        /// True when the current press landed on the selection or happened while RubberBand was
        /// set. It makes OnMouseMove skip lasso tracking and makes the release skip adding a
        /// selection.
        /// </summary>
        private bool _bHandled;
        public Guid g_UserType;
        public ObjectUserType UserType;

        /// <summary>
        /// Supports the member event mouse move.
        /// </summary>
        /// <param name="e"> The mouse event args.</param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            try
            {
                base.OnMouseMove(e);
            }
            catch { }
            // A move with the button up clears _bMouseDown, so a release this canvas never saw
            // cannot leave a gesture open.
            if (e.LeftButton == MouseButtonState.Released)
            {
                this._bMouseDown = false;
                return;
            }
            if (this._bHandled)
            {
                return;
            }
            Point point = e.GetPosition(this);
            StylusPointCollection collectedPoints = new StylusPointCollection(new Point[] { point });
            // A move with the button held but no recorded press, such as a drag that entered the
            // canvas already pressed, is treated as the press itself.
            if (!this._bMouseDown)
            {
                this.stylusPoints = new StylusPointCollection();
                if (this.handleMouseDown(collectedPoints, point))
                {
                    System.Windows.Input.Mouse.Capture(this);
                }
            }
            else
            {
                this.handleMouseMove(collectedPoints, point);
            }
        }

        /// <summary>
        /// True from a press until its release, or until a move arrives with the button up.
        /// </summary>
        bool _bMouseDown;
        /// <summary>
        /// Backs LassoTool; isLassoSelecting requires it to be true.
        /// </summary>
        bool _bLassoTool;
        bool _bIsSelectionChanging;
        bool _bRubberBand;
        /// <summary>
        /// Holds the cursor that DoNotRender hides, so it can be restored when DoNotRender is
        /// cleared.
        /// </summary>
        Cursor m_StoredCursor;
        bool b_DoNotRender;

        /// <summary>
        /// Appends each moved point to the buffer and the hit tester while a lasso is active.
        /// isLassoSelecting is checked again on every move, and the buffer is recreated if it is
        /// null.
        /// </summary>
        void handleMouseMove(StylusPointCollection collectedPoints, Point pt)
        {
            if (!this.isLassoSelecting())
            {
                return;
            }

            if (this.stylusPoints == null)
            {
                this.stylusPoints = new StylusPointCollection();
            }
            if (collectedPoints != null)
            {
                this.stylusPoints.Add(collectedPoints);
                AddPointsToHitTester(collectedPoints);
            }
        }

        /// <summary>
        /// Feeds points to the hit tester, extends selectionPath, then tests child elements against
        /// it. Nothing happens outside Select mode or once the tester has ended and IsValid is
        /// false. During a gesture, elements are only ever added, so one whose center was once
        /// inside the lasso stays pending even if the path later grows around it.
        /// </summary>
        private void AddPointsToHitTester(StylusPointCollection collectedPoints)
        {
            if (this.EditingMode == InkCanvasEditingMode.Select && this.selectionTester != null && this.selectionTester.IsValid)
            {
                this.selectionTester.AddPoints(collectedPoints);

                if (this.selectionPath == null)
                {
                    this.selectionPath = new PathGeometry();
                }
                if ((this.stylusPoints.Count > 1) && (this.selectionPath.Figures.Count == 0))
                {
                    // The figure starts once two points exist. For example, press A then moves to
                    // B and C: after B the figure is A to B, and after C a segment to C is
                    // appended. The figure is open, and FillContains tests the area enclosed by
                    // the path with an implied closing line.
                    this.selectionPath.Figures.Add(new PathFigure(this.stylusPoints[0].ToPoint(), new PathSegment[] { new LineSegment(this.stylusPoints[1].ToPoint(), true) }, false));
                }
                else if (this.stylusPoints.Count > 2)
                {
                    // collectedPoints holds the single newest point, so each call adds exactly one
                    // segment.
                    this.selectionPath.Figures[0].Segments.Add(new LineSegment(collectedPoints[0].ToPoint(), true));
                }

                if (this.selectionPath.Figures.Count > 0)
                {
                    foreach (UIElement uie in this.Children)
                    {
                        if (!this.selectedElements.Contains(uie))
                        {
                            RectangleGeometry uieRG = new RectangleGeometry(BoundingBoxCalculator.GetBoundingBox(uie));
                            // A width or height under 1 is raised to 1 before the center is taken.
                            // For example, a box at (10,20) with width 0.4 and height 30 becomes
                            // width 1 and gives the center (10.5,35).
                            if (uieRG.Rect.Width < 1.0)
                            {
                                uieRG.Rect = new Rect(uieRG.Rect.Left, uieRG.Rect.Top, 1.0, uieRG.Rect.Height);
                            }
                            if (uieRG.Rect.Height < 1.0)
                            {
                                uieRG.Rect = new Rect(uieRG.Rect.Left, uieRG.Rect.Top, uieRG.Rect.Width, 1.0);
                            }
                            // Only the box center is tested, so an element counts as inside once
                            // its center is within the lasso fill, however much of it lies
                            // outside.
                            Point p = new Point(uieRG.Rect.Left + (uieRG.Rect.Width / 2), uieRG.Rect.Top + (uieRG.Rect.Height / 2));
                            // Only INordeDorControl elements qualify, and a NordeDorRichTextBox
                            // only when its Selectable is true.
                            if (uie is INordeDorControl && this.selectionPath.FillContains(p))
                            {
                                if (!(uie is NordeDorRichTextBox) || ((NordeDorRichTextBox)uie).Selectable)
                                {                                   
                                    this.selectedElements.Add(uie);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Supports the member event mouse up when stylus is performed.
        /// </summary>
        /// <param name="e">the mouse button event args.</param>
        protected override void OnPreviewMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            if (e.Handled)
            {
                // If the event has been handled already by the base control, we don't need to do anything here.
                return;
            }
            try
            {
                base.OnPreviewMouseLeftButtonUp(e);
            }
            catch { }
            Point point = e.GetPosition(this);

            StylusPointCollection collectedPoints = new StylusPointCollection(new Point[] { point });
            // handleMouseUp runs even when no lasso started, so _bMouseDown is cleared on every
            // release that reaches this point.
            this.handleMouseUp(collectedPoints, point);
            // Mouse capture taken by OnPreviewMouseLeftButtonDown or OnMouseMove is released here.
            if (this.IsMouseCaptured)
            {
                this.ReleaseMouseCapture();
            }
        }

        /// <summary>
        /// Handles the mouse up event
        /// </summary>
        /// <param name="collectedPoints"> the collections points of the stylus.</param>
        /// <param name="pt"> the point of the stylus points</param>
        void handleMouseUp(StylusPointCollection collectedPoints, Point pt)
        {
            // Ends a gesture. When a lasso is active and the press was not handled, it adds the
            // release point, lets AddStrokeToPresenter turn the points into ink or a selection,
            // then resets the buffer and path.
            if (this._bMouseDown)
            {
                this._bMouseDown = false;
            }
            if (this.lassoRenderer != null)
            {
                //disable then re-enable lasso renderer
                this.lassoRenderer.Enabled = false;
                this.lassoRenderer.Enabled = true;
            }

            // isLassoSelecting is checked before _bHandled. After a press on a non-empty selection
            // the method returns here with _bHandled still true, and the next press resets it.
            if (!this.isLassoSelecting())
            {
                return;
            }
            
            //don't add new selected stuff if up was handled from current selection.
            if (this._bHandled)
            {
                this._bHandled = false;
                return;
            }

            //remove lasso highlighting

            if (this.canvasAdorner != null)
            {
                this.canvasAdorner.DrawLasso = false;
                this.canvasAdorner.InvalidateVisual();
            }

            if (collectedPoints != null)
            {
                if (this.stylusPoints == null)
                {
                    this.stylusPoints = new StylusPointCollection();
                }
                this.stylusPoints.Add(collectedPoints);
                AddPointsToHitTester(collectedPoints);
                AddStrokeToPresenter();
            }
            // The buffer and path are reset after each completed lasso so the next press starts
            // with no points and no outline.
            this.stylusPoints = new StylusPointCollection();
            this.selectionPath = null;

            if (this.lassoRenderer != null)
            {
                //enable lasso renderer to keep presenting
                this.lassoRenderer.DrawStroke = true;
            }
        }

        /// <summary>
        /// Turns the gathered points into ink in Ink mode, or into a selection in Select mode; in
        /// other modes the stroke is built and discarded. Stroke requires at least one point, and
        /// handleMouseUp adds the release point before calling this.
        /// </summary>
        private void AddStrokeToPresenter()
        {
            Stroke stroke = new Stroke(stylusPoints);
            if (this.EditingMode == InkCanvasEditingMode.Ink)
            {
                //for some reason, the stroke does not get it's drawing attributes from the inkPresenter's, it's set to null (default drawing attributes.)
                //so we have to set it manually.
                stroke.DrawingAttributes = this.DefaultDrawingAttributes.Clone();
                this.InkPresenter.Strokes.Add(stroke);
            }

            if (this.EditingMode == InkCanvasEditingMode.Select)
            {
                if (this.selectionTester != null)
                {
                    if (selectedStrokes.Count > 0 || selectedElements.Count > 0)
                    {
                        // The cursor and ForceCursor are saved before Select and restored after
                        // it, so the wait cursor shows only while the selection is applied.
                        Cursor OldCursor = this.Cursor;
                        bool OldForceCursor = this.ForceCursor;
                        this.Cursor = Cursors.Wait;
                        //pop in progress cursor
                        Select(selectedStrokes, selectedElements);
                        // The pending lists are emptied after Select so the next gesture starts
                        // with none.
                        this.selectedStrokes.Clear();
                        this.selectedElements.Clear();
                        this.Cursor = OldCursor;
                        this.ForceCursor = OldForceCursor;
                    }
                    // The handler is removed and hit testing ended even when nothing was gathered,
                    // so this gesture's tester stops reporting changes.
                    this.selectionTester.SelectionChanged -= new LassoSelectionChangedEventHandler(this.selectionTester_SelectionChanged);
                    this.selectionTester.EndHitTesting();
                }
            }
        }

        /// <summary>
        /// Also sets lassoRenderer.RenderLasso to match its result, so each call updates whether
        /// the lasso is rendered. The counts come from this class's getters, so a selection held by
        /// the resize adorner also blocks a new lasso.
        /// </summary>
        private bool isLassoSelecting()
        {
            // only draw lasso when arrow is in lasso mode and when no items are currently selected.

            if (this._bLassoTool && (this.GetSelectedElements().Count + this.GetSelectedStrokes().Count) == 0)
            {
                this.lassoRenderer.RenderLasso = true;
                return true;
            }
            else
            {
                this.lassoRenderer.RenderLasso = false;
                return false;
            }
        }

        #endregion
        #region Properties

        /// <summary>
        /// Gets a value indicating whether there is no current selection.
        /// </summary>
        /// <value>This read only property is true if there is no current selection.</value>
        public bool IsSelectionEmpty
        {
            // Uses this class's getters, so a selection held only by the resize adorner makes this
            // false.
            get
            {
                return this.GetSelectedElements().Count == 0 &&
                    this.GetSelectedStrokes().Count == 0;
            }
        }

        /// <summary>
        /// Returns the strokes that are currently selected
        /// </summary>
        /// <returns>StrokeCollection containing the selection strokes</returns>
        public StrokeCollection GetSelectedStrokes()
        {
            // The base selection wins when it is non-empty. Otherwise the resize adorner's strokes
            // are returned, or a new empty collection when there is no adorner.
            if (base.GetSelectedStrokes().Count != 0)
            {
                return base.GetSelectedStrokes();
            }
            if (getResizeAdorner() != null)
            {
                return getResizeAdorner().getSelectedStrokes();
            }
            return new StrokeCollection();
        }

        /// <summary>
        /// Returns the elements that are currently selected.
        /// </summary>
        /// <returns>The selected elements.</returns>
        public ReadOnlyCollection<UIElement> GetSelectedElements()
        {
            // Same order as GetSelectedStrokes: the base selection first, then the resize adorner,
            // then a new empty read-only list.
            if (base.GetSelectedElements().Count != 0)
            {
                return base.GetSelectedElements();
            }
            NordeDorResizeAdorner dra = getResizeAdorner();
            if (dra != null)
            {
                return dra.getSelectedElements();
            }
            return new ReadOnlyCollection<UIElement>(new List<UIElement>());
        }

        /// <summary>
        /// Gets the bounding rectangle of the current selection.
        /// </summary>
        /// <returns>The bounding rectangle of the current selection in canvas coordinates, or Rect.Empty if the selection is empty.</returns>
        public Rect GetSelectionBounds()
        {
            // When the base reports no bounds, the resize adorner supplies them, and Rect.Empty is
            // returned only when there is neither.
            if (base.GetSelectionBounds() != Rect.Empty)
            {
                // A lone NordeDorRichTextBox keeps the base size but takes its location from
                // InkCanvas.Left and Top. For example, base (12,8,200,50) with Left 10 and Top 6
                // gives (10,6,200,50).
                if (this.GetSelectedElements().Count == 1 && this.GetSelectedStrokes().Count == 0 &&
                    this.GetSelectedElements()[0] is NordeDorRichTextBox)
                {
                    Rect r = base.GetSelectionBounds();
                    r.Location = new Point((double)((NordeDorRichTextBox)this.GetSelectedElements()[0]).GetValue(InkCanvas.LeftProperty),
                        (double)((NordeDorRichTextBox)this.GetSelectedElements()[0]).GetValue(InkCanvas.TopProperty));
                    return r;
                }
                return base.GetSelectionBounds();
            }

            NordeDorResizeAdorner dra = getResizeAdorner();
            if (dra != null)
            {
                return dra.getSelectionBounds();
            }
            return Rect.Empty;
        }

        /// <summary>
        /// Returns the ink canvas's current selection hit test result at the specified point.
        /// </summary>
        /// <param name="pt">the point in stroke coordinates that the hit test is performing.</param>
        /// <returns>an enumeration value that indicates whether the specified point hit the selection border or a selection handle.</returns>
        public InkCanvasSelectionHitResult HitTestSelection(Point pt)
        {
            // Unlike the getters, the resize adorner takes precedence whenever it exists, even if
            // the base InkCanvas also holds a selection.
            NordeDorResizeAdorner dra = getResizeAdorner();
            if (dra != null)
            {
                return dra.hitTestSelection(pt);
            }
            else
            {
                return base.HitTestSelection(pt);
            }
        }

        #endregion

        /// <summary>
        /// Set by setCanvasAdorner. handleMouseUp, the ink highlight methods and CleanUpForDisposal
        /// skip their adorner steps while it is null.
        /// </summary>
        private InkCanvasAdorner canvasAdorner;

        public bool IsSelectionChanging
        {
            get
            {
                return this._bIsSelectionChanging;
            }
            set
            {
                this._bIsSelectionChanging = value;
            }
        }

        /// <summary>
        /// While true, every press is treated as handled in handleMouseDown, so no input is
        /// captured for it.
        /// </summary>
        public bool RubberBand
        {
            get
            {
                return this._bRubberBand;
            }
            set
            {
                this._bRubberBand = value;
            }
        }
        /// <summary>
        /// Besides gating isLassoSelecting, switches the lasso renderer between the blue selectDA
        /// and DefaultDrawingAttributes.
        /// </summary>
        public bool LassoTool
        {
            get
            {
                return this._bLassoTool;
            }
            set
            {
                this._bLassoTool = value;
                if (value)
                {
                    //set drawing attributes of lasso renderer for selection.
                    if (this.lassoRenderer != null)
                    {
                        this.lassoRenderer.DrawingAttributes = this.selectDA;
                    }
                }
                else
                {
                    if (this.lassoRenderer != null)
                    {
                        this.lassoRenderer.DrawingAttributes = this.DefaultDrawingAttributes;
                    }
                }
            }
        }
        /// <summary>
        /// Acts only on an actual change. Setting it stops lasso drawing, saves the cursor in
        /// m_StoredCursor and sets Cursor to null. Clearing it restores that cursor and recomputes
        /// DrawStroke from the editing mode.
        /// </summary>
        public bool DoNotRender
        {
            get
            {
                return this.b_DoNotRender;
            }
            set
            {
                if (this.DoNotRender != value)
                {
                    this.b_DoNotRender = value;

                    if (this.lassoRenderer != null)
                    {
                        // If not drawable, don't draw the lasso
                        lassoRenderer.DrawStroke = this.CurrentModeIsDrawn && !this.b_DoNotRender;
                    }

                    if (value)
                    {
                        m_StoredCursor = this.Cursor;
                        this.Cursor = null;
                    }
                    else
                    {
                        this.Cursor = m_StoredCursor;
                        m_StoredCursor = null;
                    }
                }
            }
        }

        #region Data

        /// <summary>
        /// Strokes and elements gathered during the current lasso. They are handed to Select on
        /// release and emptied at the start and end of each gesture.
        /// </summary>
        StrokeCollection selectedStrokes = new StrokeCollection();
        List<UIElement> selectedElements = new List<UIElement>();
        DrawingAttributes selectDA;
        /// <summary>
        /// Created for each gesture in Select mode and ended in AddStrokeToPresenter.
        /// </summary>
        IncrementalLassoHitTester selectionTester;
        /// <summary>
        /// Points of the current gesture from press to release; AddPointsToHitTester reads the
        /// first two of them to start selectionPath.
        /// </summary>
        StylusPointCollection stylusPoints;
        /// <summary>
        /// Lasso outline used for element tests; it is null between gestures and is created when
        /// the first move adds a point.
        /// </summary>
        PathGeometry selectionPath;
        LassoRenderer lassoRenderer;

        #endregion

        #region Event Handlers

        /// <summary>
        /// Keeps selectedStrokes in step with the incremental hit tester: strokes reported as
        /// entering the lasso are added and strokes reported as leaving it are removed.
        /// </summary>
        private void selectionTester_SelectionChanged(object sender, LassoSelectionChangedEventArgs args)
        {
            if (args.SelectedStrokes != null)
            {
                foreach (Stroke s in args.SelectedStrokes)
                {
                    this.selectedStrokes.Add(s);
                }
            }
            if (args.DeselectedStrokes != null)
            {
                foreach (Stroke s in args.DeselectedStrokes)
                {
                    this.selectedStrokes.Remove(s);
                }
            }
        }

        /// <summary>
        /// Runs for changes to either DefaultDrawingAttributes or selectDA, and in both cases sets
        /// the renderer to DefaultDrawingAttributes. The visuals are then detached and attached
        /// again so the presenter receives the renderer's current attributes.
        /// </summary>
        private void DrawingAttributesChanged(object sender, PropertyDataChangedEventArgs e)
        {
            if (this.lassoRenderer != null)
            {
                this.lassoRenderer.DrawingAttributes = this.DefaultDrawingAttributes;
                this.InkPresenter.DetachVisuals(this.lassoRenderer.RootVisual);
                this.InkPresenter.AttachVisuals(this.lassoRenderer.RootVisual, this.lassoRenderer.DrawingAttributes);
            }
        }

        /// <summary>
        /// Leaving Ink mode switches the lasso tip to selectDA, while entering Ink mode leaves the
        /// current attributes in place. DrawStroke is then recomputed, so the erase modes and None
        /// draw no lasso.
        /// </summary>
        protected override void OnEditingModeChanged(RoutedEventArgs e)
        {
            base.OnEditingModeChanged(e);
            if (this.EditingMode != InkCanvasEditingMode.Ink)
            {
                this.lassoRenderer.DrawingAttributes = this.selectDA;
            }

            this.lassoRenderer.DrawStroke = this.CurrentModeIsDrawn && ! this.DoNotRender;
        }

        /// <summary>
        /// True for every editing mode except EraseByStroke, EraseByPoint and None.
        /// </summary>
        private bool CurrentModeIsDrawn
        {
            get
            {
                return (this.EditingMode != InkCanvasEditingMode.EraseByStroke) &&
                    (this.EditingMode != InkCanvasEditingMode.EraseByPoint) &&
                    (this.EditingMode != InkCanvasEditingMode.None);
            }
        }

        /// <summary>
        /// Looks the canvas adorner up on first use; when none is found, the highlight is skipped
        /// without error.
        /// </summary>
        public void AddInkHighlight(RectangleGeometry rg)
        {
            if (this.canvasAdorner == null)
            {
                this.setCanvasAdorner();
            }
            if (this.canvasAdorner != null)
            {
                this.canvasAdorner.InkHighlight = rg;
                this.canvasAdorner.InvalidateVisual();
            }
        }

        /// <summary>
        /// Unlike AddInkHighlight, this does not look the adorner up, so it does nothing until one
        /// has been cached.
        /// </summary>
        public void RemoveInkHighlight()
        {
            if (this.canvasAdorner != null)
            {
                this.canvasAdorner.InkHighlight = null;
                this.canvasAdorner.InvalidateVisual();
            }
        }
        #endregion

        /// <summary>
        /// Returning null gives this canvas no automation peer of its own.
        /// </summary>
        protected override AutomationPeer OnCreateAutomationPeer()
        {
            return null;
        }
    }
}

/*
 * Draws a selection frame over a surface whose children are placed with InkCanvas.Left and Top,
 * covering a set of selected UI elements and ink strokes, and lets the user resize them all at
 * once by dragging eight handles. The constructor measures every element and the strokes and
 * unions them into _selectionBounds. It then builds the outlines, the per-stroke halos and the
 * handles as visual children. ArrangeOverride grows those bounds by 5 into selectionRect and
 * centres each handle on a corner or edge of it. Dragging a handle rebuilds the dashed resizeRect
 * preview from selectionRect. On release, ResizeToSelectionRectangle scales each element's
 * position and size and transforms the strokes, then RedrawSelectionAdorner recomputes the bounds
 * and rebuilds the outlines.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Documents;
using System.Windows.Shapes;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Ink;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Stores the element and stroke collections it is given by reference, so every later bounds
    /// calculation and resize works on whatever those collections hold at that moment; visual
    /// children are drawn in visualChildren order, with later ones on top.
    /// </summary>
    class NordeDorResizeAdorner : Adorner
    {

        //Size of Adorner Thumbs in pixels
        private const int HANDLEMARGIN = 5;

        //Event Handler for showing mimic Rectangle
        public delegate void AdornerObjectResizingEventHandler(ref Rect resizeRect);

        //Selected Elements
        private ReadOnlyCollection<UIElement> _selectedElements;
        /// <summary>
        /// ResizeToSelectionRectangle transforms these Stroke objects in place, so the caller's
        /// strokes themselves change.
        /// </summary>
        private StrokeCollection _selectedStrokes;

        /// <summary>
        /// One rectangle per selected element, in the same order as _selectedElements;
        /// ResizeToSelectionRectangle pairs them by index and refuses to run when the counts
        /// differ.
        /// </summary>
        private List<Rect> _elementsBounds;
        /// <summary>
        /// Union of all selected strokes' bounds, refreshed from the collection by
        /// CalculateSelectedStrokesBounds.
        /// </summary>
        private Rect _strokesBounds;
        /// <summary>
        /// Union of element and stroke bounds with no margin; the visible outline and the handle
        /// frame are this rectangle grown by 5 on every side.
        /// </summary>
        private Rect _selectionBounds;
        /// <summary>
        /// _selectionBounds grown by 5 on each side, set in ArrangeOverride; every drag handler
        /// builds its preview from this value, so it stays Rect.Empty until the first arrange pass.
        /// </summary>
        private Rect selectionRect = Rect.Empty;
        /// <summary>
        /// Size from the last arrange pass, used to arrange the preview path from inside drag
        /// handlers; it holds 1024 by 768 only until ArrangeOverride first runs.
        /// </summary>
        private Size fSize = new Size(1024.0, 768.0);

        /// <summary>
        /// Tiled brush with one diagonal line per 5-by-5 cell, giving the hatched look of the
        /// element outline.
        /// </summary>
        private DrawingBrush hatchBrush;

        //Thumbs for resize
        private NordeDorThumb rgTopLeft;
        private NordeDorThumb rgTopRight;
        private NordeDorThumb rgBottomLeft;
        private NordeDorThumb rgBottomRight;
        private NordeDorThumb rgLeft;
        private NordeDorThumb rgTop;
        private NordeDorThumb rgRight;
        private NordeDorThumb rgBottom;

        /// <summary>
        /// Dashed rectangle drawn 5 outside the selection bounds; it ignores hit testing, so clicks
        /// pass through it.
        /// </summary>
        private Path outline;
        /// <summary>
        /// Dashed preview of the size being dragged to; its Data is non-null only while a drag is
        /// in progress and is cleared, with the path removed from visualChildren, when the resize
        /// is applied.
        /// </summary>
        private Path resizeRect;
        /// <summary>
        /// Hatched union outline of each selected element's own bounds.
        /// </summary>
        private Path elementBoundsPath;
        /// <summary>
        /// Backing store for VisualChildrenCount and GetVisualChild; its order is the drawing
        /// order.
        /// </summary>
        private VisualCollection visualChildren;
        /// <summary>
        /// Two paths per stroke, at index 2i the coloured halo and at 2i+1 the white core; a
        /// skipped stroke leaves both slots null.
        /// </summary>
        private Path[] strokeHalos;


        /// <summary>
        /// Event Raised when Element is resized.  
        /// </summary>
        public event AdornerObjectResizingEventHandler ObjectResizing;

        /// <summary>
        /// Constructor for SelectionAdorner
        /// </summary>
        /// <param name="adornedElement">Adorned Element.  In this case, it is the InkCanvas</param>
        /// <param name="selectedElements">List of Selected Inkcanvas visual children</param>
        /// <param name="selectedStrokes">A collection of ink strokes in the canvas</param>
        public NordeDorResizeAdorner(UIElement adornedElement, ReadOnlyCollection<UIElement>
          selectedElements, StrokeCollection selectedStrokes) : base (adornedElement)
        {
            _adornedElement = adornedElement;

            this._selectedElements = selectedElements;
            this._selectedStrokes = selectedStrokes;
            this._elementsBounds = new List<Rect>();
            this._strokesBounds = new Rect();
            this.visualChildren = new VisualCollection(this);

            // Bounds are computed before any visuals are built, because
            // InitializeSelectionOutlines draws the outline from _selectionBounds and the element
            // outline from _elementsBounds.
            AddElementHandlers();
            CalculateSelectedElementBounds();
            CalculateSelectedStrokesBounds();
            CalculateSelectedBounds();

            // The brush must exist before InitializeSelectionOutlines assigns it to
            // elementBoundsPath.
            InitializeDrawingResources();
            InitializeSelectionRectangleThumbs();
            InitializeSelectionOutlines();

            // The stroke halos were already appended inside InitializeSelectionOutlines, so they
            // sit below these outlines and handles; halos rebuilt later by ResizeSelectionOutlines
            // are appended after them and draw on top.
            visualChildren.Add(this.outline);
            visualChildren.Add(this.resizeRect);
            visualChildren.Add(this.elementBoundsPath);
            visualChildren.Add(this.rgTopLeft);
            visualChildren.Add(this.rgTopRight);
            visualChildren.Add(this.rgBottomLeft);
            visualChildren.Add(this.rgBottomRight);
            visualChildren.Add(this.rgTop);
            visualChildren.Add(this.rgBottom);
            visualChildren.Add(this.rgLeft);
            visualChildren.Add(this.rgRight);
        }

        /// <summary>
        /// Attaches handler for Selected NordeDor Elements to resize selection once the DySize has changed
        /// </summary>
        private void AddElementHandlers()
        {
            // Each subscription keeps the adorner referenced from that control until
            // RemoveEventHandlers detaches it.
            foreach (UIElement el in _selectedElements)
            {
                // Only controls that implement INordeDorControl raise DySizeChanged. Other
                // selected elements are outlined but never trigger a redraw themselves.
                if (el is INordeDorControl)
                    ((INordeDorControl)el).DySizeChanged += new EventHandler(NordeDorResizeAdorner_DySizeChanged);
            }
        }

        /// <summary>
        /// Redraws selection adorner once a selected NordeDor elements DySize has changed
        /// </summary>
        private void NordeDorResizeAdorner_DySizeChanged(object sender, EventArgs e)
        {
            // A size change on one control can move the overall bounds, so everything is
            // recomputed rather than adjusting that element alone.
            RedrawSelectionAdorner();
        }

        /// <summary>
        /// Creates the drawing resources required for SelectionAdorner
        /// </summary>
        private void InitializeDrawingResources()
        {
            // The brush holds a single 0.75-wide black line from (0,0) to (5,5); with an absolute
            // 5-by-5 viewport and Tile mode the line repeats corner to corner, forming continuous
            // diagonal hatching.
            hatchBrush = new DrawingBrush();
            GeometryDrawing penStroke = new GeometryDrawing();
            penStroke.Pen = new System.Windows.Media.Pen(new SolidColorBrush(Colors.Black), 0.75);

            PolyLineSegment strokeFigure = new PolyLineSegment(new Point[] {
            new Point(0, 0), new Point(5,5)}, true);
            PathFigure pathFigure = new PathFigure(new Point(0, 0), new PathSegment[] { strokeFigure }, false);
            PathGeometry pathGeo = new PathGeometry(new PathFigure[] { pathFigure });
            penStroke.Geometry = pathGeo;

            hatchBrush.Viewport = new Rect(0, 0, 5, 5);
            hatchBrush.ViewportUnits = BrushMappingMode.Absolute;
            hatchBrush.TileMode = TileMode.Tile;
            hatchBrush.Stretch = Stretch.None;
            hatchBrush.Drawing = penStroke;
        }

        /// <summary>
        /// Creates the visual resources used to resize the selection
        /// </summary>
        private void InitializeSelectionRectangleThumbs()
        {
            //Calculate "true" nordedor-relative size of states based off zoom scale
            //Scales stay constant unless zoom is less than 100%
            DependencyObject item = this.AdornedElement;
            // Walks the logical tree up to the nearest BaseBox to read its zoom, so the adorned
            // element must have a BaseBox ancestor in its logical tree.
            while (!(item is BaseBox))
            {
                item = System.Windows.LogicalTreeHelper.GetParent(item);
            }

            // Zoom is a percentage; capping the scale at 1 keeps handles at their base size when
            // zoomed in and makes them grow in inverse proportion when zoomed out. At Zoom 50 the
            // scale is 0.5, so corner handles become 16 by 16 and edge handles 10 by 10.
            double scale = ((BaseBox)item).Zoom / 100;
            if (scale > 1) scale = 1;
            //Create new thumbs and default rectange
            rgTopLeft = new NordeDorThumb();
            rgTopRight = new NordeDorThumb();
            rgBottomLeft = new NordeDorThumb();
            rgBottomRight = new NordeDorThumb();

            // Initializing Thumb Cursors
            rgTopLeft.Cursor = Cursors.SizeNWSE;
            // Corner handles are 8 divided by scale on each side.
            rgTopLeft.Height = 8.0 / scale;
            rgTopLeft.Width = 8.0 / scale;
            rgTopLeft.Background = System.Windows.Media.Brushes.LightGray;

            rgTopRight.Cursor = Cursors.SizeNESW;
            rgTopRight.Height = 8.0 / scale;
            rgTopRight.Width = 8.0 / scale;
            rgTopRight.Background = System.Windows.Media.Brushes.LightGray;

            rgBottomLeft.Cursor = Cursors.SizeNESW;
            rgBottomLeft.Height = 8.0 / scale;
            rgBottomLeft.Width = 8.0 / scale;
            rgBottomLeft.Background = System.Windows.Media.Brushes.LightGray;

            rgBottomRight.Cursor = Cursors.SizeNWSE;
            rgBottomRight.Height = 8.0 / scale;
            rgBottomRight.Width = 8.0 / scale;
            rgBottomRight.Background = System.Windows.Media.Brushes.LightGray;

            rgLeft = new NordeDorThumb();
            rgRight = new NordeDorThumb();
            rgTop = new NordeDorThumb();
            rgBottom = new NordeDorThumb();

            rgLeft.Cursor = Cursors.SizeWE;
            // (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0 reduces to HANDLEMARGIN / scale, so edge
            // handles are 5 by 5 at 100% zoom or above.
            rgLeft.Height = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgLeft.Width = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgLeft.Background = System.Windows.Media.Brushes.LightGray;

            rgRight.Cursor = Cursors.SizeWE;
            rgRight.Height = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgRight.Width = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;

            rgTop.Cursor = Cursors.SizeNS;
            rgTop.Height = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgTop.Width = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgTop.Background = System.Windows.Media.Brushes.LightGray;

            rgBottom.Cursor = Cursors.SizeNS;
            rgBottom.Height = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgBottom.Width = (1.0 / scale) * HANDLEMARGIN * 2.0 / 2.0;
            rgBottom.Background = System.Windows.Media.Brushes.LightGray;


            // Every handle follows the same pattern: DragDelta only reshapes the resizeRect
            // preview, and DragCompleted applies it through ResizeToSelectionRectangle.
            rgTopLeft.DragDelta += new DragDeltaEventHandler(rgTopLeft_DragDelta);
            rgTopLeft.DragCompleted += new DragCompletedEventHandler(rgTopLeft_DragCompleted);

            rgTopRight.DragDelta += new DragDeltaEventHandler(rgTopRight_DragDelta);
            rgTopRight.DragCompleted += new DragCompletedEventHandler(rgTopRight_DragCompleted);

            rgBottomLeft.DragDelta += new DragDeltaEventHandler(rgBottomLeft_DragDelta);
            rgBottomLeft.DragCompleted += new DragCompletedEventHandler(rgBottomLeft_DragCompleted);
            
            rgBottomRight.DragDelta += new DragDeltaEventHandler(rgBottomRight_DragDelta);
            rgBottomRight.DragCompleted += new DragCompletedEventHandler(rgBottomRight_DragCompleted);

            rgLeft.DragDelta += new DragDeltaEventHandler(rgLeft_DragDelta);
            rgLeft.DragCompleted += new DragCompletedEventHandler(rgLeft_DragCompleted);

            rgRight.DragDelta += new DragDeltaEventHandler(rgRight_DragDelta);
            rgRight.DragCompleted += new DragCompletedEventHandler(rgRight_DragCompleted);

            rgTop.DragDelta += new DragDeltaEventHandler(rgTop_DragDelta);
            rgTop.DragCompleted += new DragCompletedEventHandler(rgTop_DragCompleted);

            rgBottom.DragDelta += new DragDeltaEventHandler(rgBottom_DragDelta);
            rgBottom.DragCompleted += new DragCompletedEventHandler(rgBottom_DragCompleted);
        }

        /// <summary>
        /// Initializes Selection Outlines for elements and inks
        /// </summary>
        private void InitializeSelectionOutlines()
        {
            try
            {
                // resizeRect starts with no Data, which tells the drag handlers that no drag is in
                // progress yet.
                resizeRect = new Path();

                resizeRect.Stroke = System.Windows.Media.Brushes.Black;
                resizeRect.StrokeThickness = 1;
                resizeRect.StrokeDashArray = DashStyles.Dash.Dashes;

                outline = new Path();

                outline.Stroke = System.Windows.Media.Brushes.Black;
                outline.StrokeThickness = 1;
                // The outline sits 5 outside the bounds, matching the selectionRect that
                // ArrangeOverride uses for the handles.
                outline.Data = new RectangleGeometry(new Rect(
                    new Point(_selectionBounds.Left - 5.0, _selectionBounds.Top - 5.0),
                    new Size(_selectionBounds.Width + 10.0, _selectionBounds.Height + 10.0)));
                outline.IsHitTestVisible = false;
                outline.StrokeDashArray = new DoubleCollection() { 8, 4 };

                elementBoundsPath = new Path();
                elementBoundsPath.IsHitTestVisible = false;
                elementBoundsPath.Stroke = hatchBrush;
                elementBoundsPath.StrokeThickness = 5;
                // Nested unions build one geometry from any number of element rectangles. For
                // three rectangles A, B and C: A goes into Geometry1 and B into Geometry2, then
                // for C a clone of (A union B) becomes Geometry1 and C replaces Geometry2. With no
                // elements the geometry stays empty.
                CombinedGeometry cg = new CombinedGeometry();
                cg.GeometryCombineMode = GeometryCombineMode.Union;

                for (int i = 0; i < _elementsBounds.Count; i++)
                {
                    Rect element = _elementsBounds[i];
                    if (i == 0)
                    {

                        cg.Geometry1 = new RectangleGeometry(element);
                    }
                    else
                    {
                        if (cg.Geometry2 != Geometry.Empty)
                        {

                            // Cloning first keeps the new Geometry1 from referring to cg itself,
                            // which would make the combined geometry contain itself.
                            cg.Geometry1 = cg.Clone();
                        }

                        cg.Geometry2 = new RectangleGeometry(element);
                    }
                }
                elementBoundsPath.Data = cg;

                // Sized for two paths per stroke so slots line up with stroke indices even when
                // some strokes are skipped.
                strokeHalos = new Path[_selectedStrokes.Count * 2];
                for (int i = 0; i < _selectedStrokes.Count; i++)
                {
                    Stroke strk = _selectedStrokes[i];
                    //Skip strokes with fewer than two stylus points.
                    if (strk.StylusPoints.Count < 2)
                        continue;

                    // Each stroke's stylus points become one open polyline, and the same geometry
                    // is shared by the halo and the white core.
                    PathGeometry pg = new PathGeometry();
                    PointCollection pc = new PointCollection();
                    foreach (StylusPoint sp in strk.StylusPoints)
                        pc.Add((Point)sp);

                    PathFigure pf = new PathFigure();
                    pf.StartPoint = pc[0];
                    PolyLineSegment pls = new PolyLineSegment(pc, true);
                    pf.Segments.Add(pls);
                    pg.Figures.Add(pf);

                    Path strokeHalo = new Path();
                    strokeHalo.Data = pg;
                    strokeHalo.Stroke = new SolidColorBrush(strk.DrawingAttributes.Color);
                    // The halo is 1 wider than the stroke and the core 0.5 narrower, so a coloured
                    // rim of 0.75 shows on each side of a white centre line; for a stroke of width
                    // 2 the halo is 3 and the core 1.5.
                    strokeHalo.StrokeThickness = strk.DrawingAttributes.Width + 1;
                    strokeHalo.StrokeLineJoin = PenLineJoin.Round;
                    strokeHalo.StrokeEndLineCap = PenLineCap.Round;
                    strokeHalo.StrokeStartLineCap = PenLineCap.Round;
                    strokeHalo.IsHitTestVisible = false;
                    // Added as soon as it is built, so halos land in visualChildren before
                    // anything the constructor adds afterwards.
                    visualChildren.Add(strokeHalo);
                    strokeHalos[i * 2] = strokeHalo;

                    Path inkObj = new Path();
                    inkObj.Data = pg;
                    inkObj.Stroke = new SolidColorBrush(Colors.White);
                    // A frozen brush can no longer change and needs no change notifications.
                    if (inkObj.Stroke.CanFreeze)
                        inkObj.Stroke.Freeze();
                    // For a width of 0.5 or less the core keeps the Path default thickness instead
                    // of a zero or negative one.
                    if (strk.DrawingAttributes.Width > .5)
                        inkObj.StrokeThickness = strk.DrawingAttributes.Width - .5;
                    inkObj.StrokeLineJoin = PenLineJoin.Round;
                    inkObj.StrokeEndLineCap = PenLineCap.Round;
                    inkObj.StrokeStartLineCap = PenLineCap.Round;
                    inkObj.IsHitTestVisible = false;

                    visualChildren.Add(inkObj);
                    strokeHalos[i * 2 + 1] = inkObj;
                }
            }
            catch (Exception e)
            {
                // Any failure while building outlines is logged and swallowed, so construction
                // continues with the paths built so far.
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Resizes the selection Outline based off dimensions defined by the selection rectangle
        /// </summary>
        private void ResizeSelectionOutlines()
        {
            // Runs on every redraw after the bounds are recomputed; it reuses the existing outline
            // and element paths and only replaces their geometry, while the halos are recreated.
            try
            {
                // Same 5-unit margin as in InitializeSelectionOutlines and ArrangeOverride, so the
                // outline and the handles stay aligned.
                outline.Data = new RectangleGeometry(new Rect(
            new Point(_selectionBounds.Left - 5.0, _selectionBounds.Top - 5.0),
            new Size(_selectionBounds.Width + 10.0, _selectionBounds.Height + 10.0)));

                // A fresh union geometry is built the same way as at construction, from the
                // updated element rectangles.
                CombinedGeometry cg = new CombinedGeometry();
                cg.GeometryCombineMode = GeometryCombineMode.Union;

                for (int i = 0; i < _elementsBounds.Count; i++)
                {
                    Rect element = _elementsBounds[i];
                    if (i == 0)
                    {

                        cg.Geometry1 = new RectangleGeometry(element);
                    }
                    else
                    {
                        if (cg.Geometry2 != Geometry.Empty)
                        {

                            cg.Geometry1 = cg.Clone();
                        }

                        cg.Geometry2 = new RectangleGeometry(element);
                    }
                }
                elementBoundsPath.Data = cg;

                // The old halo paths are taken out before new ones are made, since each stroke may
                // have moved or been scaled.
                foreach (Path path in strokeHalos)
                    visualChildren.Remove(path);

                // New halos are appended to the end of visualChildren, so after a redraw they draw
                // above the handles and outlines.
                strokeHalos = new Path[_selectedStrokes.Count * 2];
                for (int i = 0; i < _selectedStrokes.Count; i++)
                {
                    Stroke strk = _selectedStrokes[i];

                    //Skip strokes with fewer than two stylus points.
                    if (strk.StylusPoints.Count < 2)
                        continue;

                    // Same two-path halo construction as in InitializeSelectionOutlines; a change
                    // to one must be mirrored in the other.
                    PathGeometry pg = new PathGeometry();
                    PointCollection pc = new PointCollection();
                    foreach (StylusPoint sp in strk.StylusPoints)
                        pc.Add((Point)sp);

                    PathFigure pf = new PathFigure();
                    pf.StartPoint = pc[0];
                    PolyLineSegment pls = new PolyLineSegment(pc, true);
                    pf.Segments.Add(pls);
                    pg.Figures.Add(pf);

                    Path strokeHalo = new Path();
                    strokeHalo.Data = pg;
                    strokeHalo.Stroke = new SolidColorBrush(strk.DrawingAttributes.Color);
                    strokeHalo.StrokeThickness = strk.DrawingAttributes.Width + 1;
                    strokeHalo.StrokeLineJoin = PenLineJoin.Round;
                    strokeHalo.StrokeEndLineCap = PenLineCap.Round;
                    strokeHalo.StrokeStartLineCap = PenLineCap.Round;
                    strokeHalo.IsHitTestVisible = false;
                    visualChildren.Add(strokeHalo);
                    strokeHalos[i * 2] = strokeHalo;

                    Path inkObj = new Path();
                    inkObj.Data = pg;
                    inkObj.Stroke = new SolidColorBrush(Colors.White);
                    if (strk.DrawingAttributes.Width > .5)
                        inkObj.StrokeThickness = strk.DrawingAttributes.Width - .5;
                    inkObj.StrokeLineJoin = PenLineJoin.Round;
                    inkObj.StrokeEndLineCap = PenLineCap.Round;
                    inkObj.StrokeStartLineCap = PenLineCap.Round;
                    inkObj.IsHitTestVisible = false;

                    visualChildren.Add(inkObj);
                    strokeHalos[i * 2 + 1] = inkObj;
                }
            }
            catch (Exception e)
            {
                // Failures are logged and swallowed, so a redraw never throws out of this method.
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Updates array Selected element bounds by recalculating bounds of each selected element
        /// </summary>
        private void CalculateSelectedElementBounds()
        {
            //each element bounds, coordinates relative to document coordinates
            _elementsBounds.Clear();
            // Each element is measured against a fixed 1024 by 768 available size before its
            // bounding box is taken, so the box reflects a current measure.
            foreach (UIElement el in _selectedElements)
            {
                el.Measure(new Size(1024.0, 768.0));
                Rect bounds = BoundingBoxCalculator.GetBoundingBox(el);
                // Bounds are added in _selectedElements order, which keeps the two lists paired by
                // index.
                _elementsBounds.Add(bounds);
            }
        }

        /// <summary>
        /// Updates selected ink strokes by recalculating ink bounds
        /// </summary>
        private void CalculateSelectedStrokesBounds()
        {
            // An empty collection yields Rect.Empty, which ResizeToSelectionRectangle checks
            // before transforming strokes.
            _strokesBounds = _selectedStrokes.GetBounds();
        }

        /// <summary>
        /// Calculates overall selection bounds based based off selected inks and elements
        /// </summary>
        private void CalculateSelectedBounds()
        {
            // The extremes start at 0 and are seeded from the first element, so the starting zeros
            // never reach the result when elements exist.
            double top = 0, bottom = 0, left = 0, right = 0;
            //takes max bounds
            for (int i = 0; i < _elementsBounds.Count; i++)
            {
                // Example: elements (10,10,20,20) and (50,0,10,40) give top 0, bottom 40, left 10
                // and right 60.
                if (i == 0)
                {
                    top = _elementsBounds[i].Top;
                    bottom = _elementsBounds[i].Bottom;
                    right = _elementsBounds[i].Right;
                    left = _elementsBounds[i].Left;
                }
                else
                {
                    if (_elementsBounds[i].Top < top)
                        top = _elementsBounds[i].Top;
                    if (_elementsBounds[i].Bottom > bottom)
                        bottom = _elementsBounds[i].Bottom;
                    if (_elementsBounds[i].Left < left)
                        left = _elementsBounds[i].Left;
                    if (_elementsBounds[i].Right > right)
                        right = _elementsBounds[i].Right;
                }
            }

            // With no elements the zeros are first replaced by the stroke bounds; otherwise
            // strokes only widen the element box. With neither elements nor strokes the result is
            // a 0 by 0 rectangle at the origin.
            if (_selectedStrokes != null && _selectedStrokes.Count > 0)
            {
                //if there are no selected elements
                if (_selectedElements.Count == 0)
                {
                    top = _strokesBounds.Top;
                    bottom = _strokesBounds.Bottom;
                    left = _strokesBounds.Left;
                    right = _strokesBounds.Right;
                }

                if (_strokesBounds.Top < top)
                    top = _strokesBounds.Top;
                if (_strokesBounds.Bottom > bottom)
                    bottom = _strokesBounds.Bottom;
                if (_strokesBounds.Right > right)
                    right = _strokesBounds.Right;
                if (_strokesBounds.Left < left)
                    left = _strokesBounds.Left;
            }

            // Width and height come from the extremes; left 10, right 60, top 0 and bottom 40 give
            // (10,0,50,40).
            _selectionBounds = new Rect(left, top, right - left, bottom - top);

        }

        /// <summary>
        /// Resizes Selected object delta moves to another position
        /// </summary>
        private void ResizeToSelectionRectangle()
        {

            // A null preview means no drag delta arrived, as when a handle is pressed and released
            // without moving, so there is nothing to apply.
            if (resizeRect.Data == null)
                return;
            
            // Elements and their bounds are paired by index below; if the lists are out of step
            // the resize is logged and abandoned instead of being applied to the wrong elements.
            if (_elementsBounds.Count != _selectedElements.Count)
            {
                Log.WriteError(string.Format("Error in Resize to Selection Rectangle: " +
                    "elementbounds has {0} while selectedElements has {1}",
                    _elementsBounds.Count, _selectedElements.Count));
                return;
            }

            // Strips the 5-unit margin that selectionRect added, turning the preview back into
            // content bounds comparable with _selectionBounds.
            Rect r = new Rect(new Point(resizeRect.Data.Bounds.Location.X+5, resizeRect.Data.Bounds.Location.Y+5),
                new Size(resizeRect.Data.Bounds.Size.Width-10, resizeRect.Data.Bounds.Size.Height-10));
            // Subscribers receive r by reference and may change it, so everything below uses the
            // rectangle as they left it.
            if (ObjectResizing != null)
                ObjectResizing(ref r);

            // dX and dY are the scale factors, and X and Y the shift of the top-left corner.
            // Example: bounds (100,100,100,50) dragged to r (100,100,150,50) give dX 1.5, dY 1, X
            // 0 and Y 0.
            double dX = r.Width / _selectionBounds.Width;
            double dY = r.Height / _selectionBounds.Height;
            double X = r.Left - _selectionBounds.Left;
            double Y = r.Top - _selectionBounds.Top;
            
            //iterate to find scalar for each ink element
            for (int i = 0; i < _elementsBounds.Count; i++)
            {
                // Each element is first moved by the corner shift, then its offset from r's
                // top-left is scaled. Continuing the example, an element at (120,110) sized 40 by
                // 20 goes to x = (120-100)*1.5+100 = 130 and becomes 60 by 20.
                Rect elementBounds = _elementsBounds[i];
                UIElement element = _selectedElements[i];
                elementBounds.Offset(X, Y);
                //finding scaling factor from x, y to + x, +y
                double rx = elementBounds.Location.X - r.Left;
                rx = rx * dX;
                rx = rx + r.Left;
                double ry = elementBounds.Location.Y - r.Top;
                ry = ry * dY;
                ry = ry + r.Top;
                elementBounds.Location = new Point(rx, ry);
                elementBounds.Width = elementBounds.Width * dX;
                elementBounds.Height = elementBounds.Height * dY;
                // Writing the attached InkCanvas Left and Top plus Width and Height moves and
                // resizes the real element; the outlines follow once RedrawSelectionAdorner
                // measures it again.
                element.SetValue(InkCanvas.LeftProperty, elementBounds.Left);
                element.SetValue(InkCanvas.TopProperty, elementBounds.Top);
                element.SetValue(FrameworkElement.WidthProperty, elementBounds.Width);
                element.SetValue(FrameworkElement.HeightProperty, elementBounds.Height);
            }

            //Scales strokes based on the scaling values
            if (_strokesBounds != Rect.Empty)
            {
                // The stroke box gets the same offset and scaling as the elements; this updated
                // value is replaced by the fresh GetBounds call in RedrawSelectionAdorner.
                _strokesBounds.Offset(X, Y);
                //scaling factor from dx, dy to + x, + y
                double rx = _strokesBounds.Location.X - r.Left;
                rx = rx * dX;
                rx = rx + r.Left;
                double ry = _strokesBounds.Location.Y - r.Top;
                ry = ry * dY;
                ry = ry + r.Top;

                _strokesBounds.Location = new Point(rx, ry);
                //Set height and width
                _strokesBounds.Height = _strokesBounds.Height * dY;
                _strokesBounds.Width = _strokesBounds.Width * dX;

                //Begin Mimic Transformation Code
                Matrix m = Matrix.Identity;
                // Translate followed by ScaleAt about r's top-left is the same mapping applied to
                // the elements above: a point p goes to (p + shift - r.TopLeft) * scale +
                // r.TopLeft.
                m.Translate(X, Y);
                m.ScaleAt(dX, dY, r.Left, r.Top);

                // Transforms the stroke objects themselves; passing false leaves the stylus tip
                // shape untransformed, so ink thickness does not scale with the box.
                _selectedStrokes.Transform(m, false);
            }

            // Clearing Data and removing the preview lets the next drag start fresh from
            // selectionRect.
            resizeRect.Data = null;
            visualChildren.Remove(resizeRect);

            // Recomputes bounds from the moved elements and strokes, rebuilds the outlines and
            // requests a new arrange, so selectionRect and the handles follow.
            RedrawSelectionAdorner();
        }

        #region Public Functions

        /// <summary>
        /// Redraws Selection Adorner based off new bounds
        /// </summary>
        public void RedrawSelectionAdorner()
        {
            // Order matters: element and stroke bounds feed CalculateSelectedBounds, whose result
            // drives ResizeSelectionOutlines.
            CalculateSelectedElementBounds();
            CalculateSelectedStrokesBounds();
            CalculateSelectedBounds();
            ResizeSelectionOutlines();

            // Invalidating arrange makes ArrangeOverride recompute selectionRect and reposition
            // the handles around the new bounds.
            this.InvalidateMeasure();
            this.InvalidateArrange();
            this.InvalidateVisual();
        }

        #endregion Public Functions

        #region Visual Positioning and Drawing

        /// <summary>
        /// Arranges visual elements in SelectionAdorner, inherited from Adorner
        /// </summary>
        /// <param name="finalSize"></param>
        protected override Size ArrangeOverride(Size finalSize)
        {
            // With nothing selected the handles are left unarranged and selectionRect keeps its
            // previous value.
            if (this._selectedElements.Count == 0 && this._selectedStrokes.Count == 0)
                return finalSize;

            // Remembered so the drag handlers can arrange the preview path outside a layout pass.
            this.fSize = new Size(finalSize.Width, finalSize.Height);

            // The 5-unit margin here matches the outline, so the handles sit on the outline's
            // corners and edges.
            this.selectionRect = new Rect(
                _selectionBounds.X - 5,
                _selectionBounds.Y - 5,
                _selectionBounds.Width + 10,
                _selectionBounds.Height + 10);

            // Each handle's slot has selectionRect's size but is shifted by half of it, so the
            // slot's centre falls on a corner or an edge midpoint, and a fixed-size handle centred
            // in that slot sits right there. Example: selectionRect (95,95,110,60) gives the
            // top-left slot (40,65,110,60), centred on (95,95).
            Rect topLeftResize = new Rect(
                selectionRect.X - selectionRect.Width / 2,
                selectionRect.Y - selectionRect.Height / 2,
                selectionRect.Width,
                selectionRect.Height);

            Rect topRightResize = new Rect(
                selectionRect.X + selectionRect.Width / 2,
                selectionRect.Y - selectionRect.Height / 2,
                selectionRect.Width,
                selectionRect.Height);

            Rect bottomLeftResize = new Rect(
               selectionRect.X - selectionRect.Width / 2,
               selectionRect.Y + selectionRect.Height / 2,
               selectionRect.Width,
               selectionRect.Height);

            Rect bottomRightResize = new Rect(
                selectionRect.X + selectionRect.Width / 2,
                selectionRect.Y + selectionRect.Height / 2,
                selectionRect.Width,
                selectionRect.Height);

            // Edge slots shift along one axis only, so the left slot centres on (selectionRect.X,
            // mid-height).
            Rect left = new Rect(
                selectionRect.X - selectionRect.Width / 2,
                selectionRect.Y,
                selectionRect.Width,
                selectionRect.Height);

            Rect right = new Rect(
                selectionRect.X + selectionRect.Width / 2,
               selectionRect.Y,
                selectionRect.Width,
                selectionRect.Height);

            Rect top = new Rect(
                selectionRect.X,
                selectionRect.Y - selectionRect.Height / 2,
                selectionRect.Width,
                selectionRect.Height);

            Rect bottom = new Rect(
                selectionRect.X,
                selectionRect.Y + selectionRect.Height / 2,
                selectionRect.Width,
                selectionRect.Height);

            //arrange adorner to correct position
            rgTopLeft.Arrange(topLeftResize);
            rgTopRight.Arrange(topRightResize);
            rgBottomLeft.Arrange(bottomLeftResize);
            rgBottomRight.Arrange(bottomRightResize);
            rgLeft.Arrange(left);
            rgRight.Arrange(right);
            rgTop.Arrange(top);
            rgBottom.Arrange(bottom);
            // The outline, element outline and halos are arranged over the whole adorner, since
            // their geometries already carry absolute coordinates.
            outline.Arrange(new Rect(finalSize));
            elementBoundsPath.Arrange(new Rect(finalSize));
            // Skipped strokes leave null slots, hence the check.
            foreach (Path strokeHalo in strokeHalos)
            {
                if (strokeHalo != null)
                    strokeHalo.Arrange(new Rect(finalSize));
            }

            this.InvalidateVisual();
            return finalSize;
        }

        #endregion Visual Positioning and Drawing

        #region ResizeThumbs

        /// <summary>
        /// Repositions Selection Adorner to follow cursor when resizing Bottom Right corner
        /// </summary>
        private void rgBottomRight_DragDelta(object sender, DragDeltaEventArgs e)
        {
            // The first delta of a drag seeds the preview from selectionRect and makes sure it is
            // a visual child, since ResizeToSelectionRectangle removes it after every resize.
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                {
                    visualChildren.Add(resizeRect);
                }
            }

            // Each delta is applied to the unchanged selectionRect, not to the previous preview,
            // so the preview reflects the total change the event reports.
            double scaleX = e.HorizontalChange;
            double scaleY = e.VerticalChange;

            //constraint to minimum size for resize
            if (selectionRect.Width + scaleX < 20)
                scaleX = 20 - selectionRect.Width;
            // Keeps each side at 20 or more, margin included. Example: width 110 dragged by -100
            // would give 10, so the change becomes -90 and the width 20. Height - (-scaleY) is
            // simply Height + scaleY.
            if (selectionRect.Height - (-scaleY) < 20)
                scaleY = 20 - selectionRect.Height;

            // Equals compares the whole modifier state, so only Shift on its own, not Shift with
            // Ctrl or Alt, selects proportional resizing.
            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // Height is derived from the horizontal change to keep the aspect ratio, replacing
                // the vertical change and its clamp. Example: 110 by 60 with scaleX 22 gives
                // scaleY 12, so the preview is 132 by 72.
                scaleY = (scaleX)* (selectionRect.Height / selectionRect.Width);
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                    selectionRect.Top, selectionRect.Width + scaleX, selectionRect.Height + scaleY));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                    selectionRect.Top, selectionRect.Width + scaleX, selectionRect.Height + scaleY));
            }

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        /// <summary>
        /// Every DragCompleted handler applies the preview the same way; which handle was dragged
        /// matters only during DragDelta.
        /// </summary>
        private void rgBottomRight_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        /// <summary>
        /// The left edge moves with the cursor, so a positive horizontal change narrows the box
        /// while the right edge stays put.
        /// </summary>
        private void rgBottomLeft_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                {
                    visualChildren.Add(resizeRect);
                }
            }

            double scaleX = e.HorizontalChange;
            double scaleY = e.VerticalChange;

            // Keeps width - scaleX at 20 or more; width 110 with a change of 100 becomes a change
            // of 90, leaving 20.
            if (selectionRect.Width - scaleX < 20)
                scaleX = selectionRect.Width - 20;
            if (selectionRect.Height + scaleY < 20)
                scaleY = 20 - selectionRect.Height;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // Moving left gives a negative scaleX, which widens the box, and the same-signed
                // scaleY subtracted from the height grows it in proportion.
                scaleY = (scaleX) * (selectionRect.Height / selectionRect.Width);
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left+
                    scaleX, selectionRect.Top, selectionRect.Width - scaleX, selectionRect.Height - scaleY));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left+
                    scaleX, selectionRect.Top, selectionRect.Width - scaleX, selectionRect.Height + scaleY));
            }

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgBottomLeft_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        private void rgTopRight_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                {
                    visualChildren.Add(resizeRect);
                }
            }

            double scaleX = e.HorizontalChange;
            double scaleY = e.VerticalChange;

            // Width grows with the horizontal change while the top edge follows the vertical
            // change, so moving down shrinks the height, clamped at 20.
            if (selectionRect.Width + scaleX < 20)
                scaleX = 20 - selectionRect.Width;
            if (selectionRect.Height - scaleY < 20)
                scaleY = selectionRect.Height - 20;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // With Shift the top edge moves up by the proportional height gain, keeping the
                // bottom edge fixed.
                scaleY = (scaleX) * (selectionRect.Height / selectionRect.Width);
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left, selectionRect.Top-scaleY,
                    selectionRect.Width + scaleX, selectionRect.Height + scaleY));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left, selectionRect.Top + scaleY,
                    selectionRect.Width + scaleX, selectionRect.Height - scaleY));
            }

            resizeRect.Arrange(new Rect(fSize));
            
            this.InvalidateVisual();
        }

        private void rgTopRight_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        private void rgBottom_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        /// <summary>
        /// Only the bottom edge moves, and this handle has no proportional mode.
        /// </summary>
        private void rgBottom_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                    visualChildren.Add(resizeRect);
            }

            double scaleY = e.VerticalChange;
            if (selectionRect.Height + scaleY < 20)
                scaleY = 20 - selectionRect.Height;

            resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                    selectionRect.Top, selectionRect.Width, selectionRect.Height + scaleY));

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgTop_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        private void rgTop_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                    visualChildren.Add(resizeRect);
            }

            double scaleY = e.VerticalChange;
            // Moving the top edge down by scaleY shrinks the height, clamped so it stays at least
            // 20.
            if (selectionRect.Height - scaleY < 20)
                scaleY = selectionRect.Height - 20;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // With Shift the width is recomputed from the new height at the original ratio,
                // growing or shrinking to the right of a fixed left edge. Example: 110 by 60 with
                // scaleY -12 gives height 72 and width 132.
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                         selectionRect.Top + scaleY, (selectionRect.Height - scaleY) * selectionRect.Width / selectionRect.Height, selectionRect.Height - scaleY));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                         selectionRect.Top + scaleY, selectionRect.Width, selectionRect.Height - scaleY));
            }

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgRight_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        private void rgRight_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                    visualChildren.Add(resizeRect);
            }

            double scaleX = e.HorizontalChange;
            if (selectionRect.Width + scaleX < 20)
                scaleX = 20 - selectionRect.Width;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // With Shift the height follows the new width at the original ratio, with the top
                // edge fixed. Example: 110 by 60 widened by 22 becomes 132 by 72.
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                    selectionRect.Top, selectionRect.Width + scaleX,
                    (selectionRect.Width + scaleX) * selectionRect.Height / selectionRect.Width));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left,
                    selectionRect.Top, selectionRect.Width + scaleX, selectionRect.Height));
            }

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgLeft_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        private void rgLeft_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                    visualChildren.Add(resizeRect);
            }

            double scaleX = e.HorizontalChange;
            double scaleY = e.VerticalChange;

            // The left edge follows the cursor, and the clamp keeps width - scaleX at 20 or more.
            if (selectionRect.Width - scaleX < 20)
                scaleX = selectionRect.Width - 20;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // Proportional mode derives the height from the new width with the top edge fixed,
                // so the box grows or shrinks downward.
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left + scaleX, selectionRect.Top,
                    selectionRect.Width - scaleX, (selectionRect.Width - scaleX) * selectionRect.Height / selectionRect.Width));
            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left + scaleX,
                    selectionRect.Top, selectionRect.Width - scaleX, selectionRect.Height));
            }

            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgTopLeft_DragDelta(object sender, DragDeltaEventArgs e)
        {
            if (resizeRect.Data == null)
            {
                resizeRect.Data = new RectangleGeometry(selectionRect);
                resizeRect.Arrange(new Rect(fSize));
                if (!visualChildren.Contains(resizeRect))
                {
                    visualChildren.Add(resizeRect);
                }
            }

            double scaleX = e.HorizontalChange;
            double scaleY = e.VerticalChange;

            // Both the top and left edges follow the cursor, each clamped so the matching
            // dimension stays at least 20.
            if (selectionRect.Width - scaleX < 20)
                scaleX = selectionRect.Width - 20;

            if (selectionRect.Height - scaleY < 20)
                scaleY = selectionRect.Height - 20;

            if (System.Windows.Forms.Control.ModifierKeys.Equals(System.Windows.Forms.Keys.Shift))
            {
                // With Shift the vertical change is recomputed from the horizontal one, so the
                // bottom-right corner stays fixed and the ratio is kept.
                scaleY = (scaleX) * (selectionRect.Height / selectionRect.Width);

                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left + scaleX,
                    selectionRect.Top + scaleY, selectionRect.Width - scaleX, selectionRect.Height - scaleY));

            }
            else
            {
                resizeRect.Data = new RectangleGeometry(new Rect(selectionRect.Left + scaleX,
                               selectionRect.Top + scaleY, selectionRect.Width - scaleX, selectionRect.Height - scaleY));
            }
           
            resizeRect.Arrange(new Rect(fSize));
            this.InvalidateVisual();
        }

        private void rgTopLeft_DragCompleted(object sender, DragCompletedEventArgs e)
        {
            ResizeToSelectionRectangle();
        }

        #endregion

        #region Utility Functions
        /// <summary>
        /// Gets total number of selection adorner visual children
        /// </summary>
        protected override int VisualChildrenCount
        {
            get
            {
                // Counts every child, including the halos and the preview path while it is
                // present.
                return visualChildren.Count;
            }
        }

        /// <summary>
        /// Gets visual child at index, inherited from Adorner
        /// </summary>
        protected override Visual GetVisualChild(int index)
        {
            // Indices follow visualChildren order, which is also the drawing order, lower indices
            // underneath.
            return (Visual)visualChildren[index];
        }

        /// <summary>
        /// Gets selected elements
        /// </summary>
        public ReadOnlyCollection<UIElement> getSelectedElements()
        {
            return this._selectedElements;
        }

        /// <summary>
        /// Gets selected Strokes
        /// </summary>
        public StrokeCollection getSelectedStrokes()
        {
            return this._selectedStrokes;
        }

        /// <summary>
        /// Gets Selection Boundsing Box
        /// </summary>
        public Rect getSelectionBounds()
        {
            // Returns the bounds without the 5-unit margin used for the outline and handles.
            return this._selectionBounds;
        }

        private UIElement _adornedElement;

        /// <summary>
        /// Only the 10-unit band around the selection bounds counts as a hit: a point inside the
        /// bounds or outside the band returns None. Example: for bounds (100,100,50,50), (95,120)
        /// returns Selection, while (120,120) and (80,120) return None.
        /// </summary>
        public InkCanvasSelectionHitResult hitTestSelection(Point pt)
        {

            //hit test on entire rectangle
            Rect rect = new Rect(new Point(_selectionBounds.Left - 10, _selectionBounds.Top - 10),
                new Size(_selectionBounds.Width + 20, _selectionBounds.Height + 20));

            //Not in Selection Box
            if (!rect.Contains(pt)) return InkCanvasSelectionHitResult.None;
            //Contains Selection, Not on Boundaries
            if (_selectionBounds.Contains(pt)) return InkCanvasSelectionHitResult.None;
            return InkCanvasSelectionHitResult.Selection;
        }

        /// <summary>
        /// Detaches the handlers added by AddElementHandlers; a new delegate for the same method on
        /// this instance compares equal, so -= removes the original subscription. Until it runs,
        /// selected controls keep raising redraws on this adorner.
        /// </summary>
        public void RemoveEventHandlers() {
            foreach (UIElement el in _selectedElements)
            {
                if (el is INordeDorControl)
                    ((INordeDorControl)el).DySizeChanged -= new EventHandler(NordeDorResizeAdorner_DySizeChanged);
            }
        }

        #endregion
    }
}

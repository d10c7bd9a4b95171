using System;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Input;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Media.Animation;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    ///<summary>
    /// This class draws the drag rectangle (if it exists) and
    /// the username of the student who owns the inbox.
    /// It is used in both the inboxes and the presentation inkcanvas.
    ///</summary>
    public class InkCanvasAdorner : Adorner
    {
        #region members

        /// <summary>
        /// Pages count from 1, and this value is drawn as text unchanged.
        /// </summary>
        private int i_pageNumber = 1;
        private Boolean b_inboxSelected;

        // for drawing the username text and timestamp
        private Boolean b_drawUsername;
        private String s_username;
        private String s_timestamp;

        // for drawing the pointer
        private Boolean b_drawPointer;
        private Point p_pointerPos;
        private BitmapImage pointerPng;

        // For drawing the circle
        private Point circleLoc;
        private Boolean b_drawGPCircle;
        private AnimationClock clock;

        // for drawing lassoing path
        private PathGeometry lassoPath;
        private bool b_DrawLasso;

        // for drawing the ink highlight
        private System.Windows.Media.RectangleGeometry inkHighlighter;

        // for inrective drag rect
        private System.Windows.Media.RectangleGeometry dragRect;
        #endregion

        
        #region contructors
        public InkCanvasAdorner(UIElement adornedElement)
            : base(adornedElement)
        {
            // Subscribe to this event and set handled to true to prevent the adorner from being clicked and
            // the inbox or presentation from being closed.
            this.PreviewMouseLeftButtonDown += new MouseButtonEventHandler(InkCanvasAdorner_PreviewMouseLeftButtonDown);

            try
            {
                // Pointer
                pointerPng = new BitmapImage();
                // BeginInit and EndInit must bracket the UriSource assignment. A bad pack URI or a
                // missing resource throws, and the catch below then leaves pointerPng null.
                pointerPng.BeginInit();
                pointerPng.UriSource = new Uri("pack://application:,,,/WPFInboxes;component/resources/pointer2.png", UriKind.Absolute);
                pointerPng.EndInit();
            }
            catch (Exception e)
            {
                // A missing pointer image is not fatal. drawPointer checks for null and skips
                // drawing, so the rest of the overlay still renders.
                Log.WriteException(e);
                Log.WriteError("Exception when creating pointer.  Pointer will not work.");
                // Pointer will not be drawn then (check for null)
                pointerPng = null;
            }
        }
        #endregion
        
        #region methods

        ///<summary>
        ///Cleans up the stuff allocated in InkCanvasAdorner:
        ///   releases the pointer image and unsubscribes the mouse handler.
        ///</summary>
        public void CleanUpForDisposal()
        {
            if (pointerPng != null)
            {
                pointerPng = null;
            }

            // A newly created delegate compares equal to the one added in the constructor because
            // it has the same target and method, so this removal does detach the handler.
            PreviewMouseLeftButtonDown -= new MouseButtonEventHandler(InkCanvasAdorner_PreviewMouseLeftButtonDown);
        }

        #region properties

        ///<summary>
        /// A way of accessing the drag rectangle drag rect
        /// Input - RectangleGeometry
        /// This property is needed because draw drag rect needs to know how to 
        /// draw the drag rect. The rux lib has to access it because rux handles the 
        /// mouse events in althea (and it needs to have the derag rect sent to folder manager)
        ///</summary>
        public RectangleGeometry DragRectangle
        {
            get { return dragRect; }
            set { dragRect = value; }
        }

        ///<summary>
        /// Whether or not the inbox is selected.  Allowing this to be set during
        /// the presentation.
        ///</summary>
        public Boolean InboxSelected
        {
            get { return b_inboxSelected; }
            set { b_inboxSelected = value; }
        }

        ///<summary>
        /// Boolean variable to see whether or not to draw the circle. 
        ///</summary>
        public Boolean DrawCircle
        {
            get { return b_drawGPCircle; }
            set
            {
                this.b_drawGPCircle = value;
            }
        }

        ///<summary>
        /// Point variable to set location of where to draw the circle.
        ///</summary>
        public Point CircleLoc
        {
            get { return this.circleLoc; }
            set { this.circleLoc = value; }
        }

        ///<summary>
        /// The page number, either for the inbox or the presentation, depending 
        /// on which canvas contains this adorner.
        ///</summary>
        public int PageNumber
        {
            get { return i_pageNumber; }
            set { i_pageNumber = value; }
        }

        ///<summary>
        /// Whether or not to draw the users name at the bottom left of the ink canvas.
        ///</summary>
        public Boolean DrawUsername
        {
            get { return b_drawUsername; }
            set { b_drawUsername = value; }
        }

        ///<summary>
        /// Whether or not to draw the pointer that is controlled by the instructor and inables
        /// the student to see which inbox the instructor is pointing to in the master presentation.
        ///</summary>
        public Boolean DrawPointer
        {
            get { return b_drawPointer; }
            set { b_drawPointer = value; }
        }

        ///<summary>
        /// The position at which the pointer image is drawn.
        ///</summary>
        public Point PointerPosition
        {
            get { return p_pointerPos; }
            set { p_pointerPos = value; }
        }

        ///<summary>
        /// Sets the student username to draw at the bottom of the inbox.
        ///</summary>
        public String Username
        {
            get { return s_username; }
            set { s_username = value; }
        }

        ///<summary>
        /// Sets the time stamp to be drawn in the lower right hand corner of the inbox.
        ///</summary>
        public String TimeStamp
        {
            get { return s_timestamp; }
            set { s_timestamp = value; }
        }

        /// <summary>
        /// Contains the lasso path
        /// </summary>
        public PathGeometry LassoPath
        {
            get { return lassoPath; }
            set { lassoPath = value; }
        }

        /// <summary>
        /// Reflects one of the rectangles highlighted by an instructor as a result
        /// of running the Classroom Assessment Techniques Complication Digest tool
        /// and clicking on "Link" to open the rectangle on instructor side; and reflected
        /// on the student's side (on each student canvas)
        /// </summary>
        public System.Windows.Media.RectangleGeometry InkHighlight
        {
            get { return inkHighlighter; }
            set { inkHighlighter = value; }
        }

        /// <summary>
        /// Determines whether to draw a lasso or not
        /// </summary>
        public bool DrawLasso
        {
            get { return b_DrawLasso; }
            set { b_DrawLasso = value; }
        }
        #endregion
        #region OnRender method and drawing methods

        ///<summary>
        ///Draws the dashed drag rect for the presentation.  The inkcanvas has
        ///the rect stored in the RectangleGeometry drag rect.
        ///Draw the rectangle using the point in DragRect
        ///<param name="drawingContext"> uses this to draw the rectangle
        ///input - DrawingContext
        ///</param>
        ///</summary>
        private void drawDragRect(DrawingContext drawingContext)
        {
            
            if (DragRectangle != null)
            {
                
                SolidColorBrush black = new SolidColorBrush(Colors.Black);
                Pen p = new Pen(black, 1);
                // The dashed 1 px black pen marks the drag box as a transient outline rather than
                // content.
                p.DashStyle = DashStyles.Dash;
                drawingContext.DrawGeometry(null, p, DragRectangle);

                // clean up              
                p = null;
                black = null;
            }
        }

        /// <summary>
        /// Draws the ink highlight rectangle designed to highlight area on the screen
        /// </summary>
        /// <param name="drawingContext"></param>
        /// <param name="ic"></param>
        private void drawInkHighlight(DrawingContext drawingContext, InkCanvas ic)
        {
            if (InkHighlight != null)
            {
                System.Windows.Media.Brush greenYellowBrush = new SolidColorBrush(Colors.GreenYellow);
                // The brush is 50 % opaque, so the ink under the highlighted rectangle stays
                // visible.
                greenYellowBrush.Opacity = 0.5;
                drawingContext.DrawGeometry(greenYellowBrush, null, InkHighlight);

                greenYellowBrush = null;
            }
        }

        ///<summary>
        ///Draws a black border around the outside of the inkCanvas.
        ///Makes the answer box clearer
        ///<param name="drawingContext"> The inbox that we want to draw into.
        ///input - DrawingContext
        ///</param>
        ///</summary>
        private void drawInboxBorder(DrawingContext drawingContext, InkCanvas ic)
        {
            // The rectangle covers the full ActualWidth and ActualHeight, so it is empty until the
            // canvas has been laid out.
            drawingContext.DrawRectangle(null, new Pen(Brushes.Black, 2),
                        new Rect(new Point(0, 0), new Size(ic.ActualWidth, ic.ActualHeight)));
        }

        ///<summary>
        ///  Draws a thick gray border around the outside of the inkCanvas.
        ///  Makes the answer box more visible
        ///<param name="drawingContext"> How we want to draw the inbox with the border.
        ///input - DrawingContext
        ///</param>
        ///</summary>
        private void drawInboxSelectionBorder(DrawingContext drawingContext, InkCanvas ic)
        {
            // The selection frame is drawn before the black border so that the 2 px black line
            // stays on top. The 10 px pen is centred on a rectangle inset by 1, so about 5 px of
            // gray falls inside the edge and the rest is clipped or spills outside.
            drawingContext.DrawRectangle(null, new Pen(Brushes.Gray, 10),
                new Rect(new Point(1, 1), new Size(ic.ActualWidth - 2, ic.ActualHeight - 2)));
        }
        
        ///<summary>
        ///This will draw the page number in the middle of the bottom
        /// between the black border and the timestamp
        ///</summary>
        private void drawPageNumber(DrawingContext drawingContext, InkCanvas ic)
        {
            Brush brush = Brushes.Gray;

            // The culture is fixed, so digits and spacing do not change with the machine's locale.
            System.Windows.Media.FormattedText formattedText = new System.Windows.Media.FormattedText(
                i_pageNumber.ToString(),
                System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                System.Windows.FlowDirection.LeftToRight,
                new Typeface("Times New Roman"),
                21.33,
                 brush
                );
            formattedText.SetFontStyle(FontStyles.Normal);

            // The page number starts 2 px right of the horizontal centre and 30 px above the
            // bottom, which is the same baseline band the time stamp uses.
            drawingContext.DrawText(formattedText, new Point((ic.ActualWidth / 2 + 2), ic.ActualHeight - 30));
        }
        ///<summary>
        ///Draws the username on the black border at the bottom left
        ///<param name="drawingContext"> How we want to draw the inbox with the border.
        ///</param>
        ///</summary>
        private void drawUsername(DrawingContext drawingContext, InkCanvas ic)
        {
            System.Windows.Media.FormattedText formattedText = new System.Windows.Media.FormattedText(
                s_username,
                System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                System.Windows.FlowDirection.LeftToRight,
                new Typeface("Times New Roman"),
                21.33,
                 Brushes.Gray
                );
            formattedText.SetFontStyle(FontStyles.Normal);
            // Capping the width keeps the name in the left half, clear of the page number. For a
            // 400 px wide canvas the cap is 180 px, so text starting at x = 8 ends by x = 188,
            // before the number at x = 202. Longer names wrap, and Height then grows.
            formattedText.MaxTextWidth = (ic.ActualWidth / 2) - 20;
            // The name is placed from its measured height, so wrapped lines grow upward and stay 5
            // px above the bottom edge.
            drawingContext.DrawText(formattedText, new Point(8, ic.ActualHeight - formattedText.Height - 5));
        }
        ///<summary>
        ///Draws the time stamp on the black border at the bottom right
        ///<param name="drawingContext"> How we want to draw the inbox with the border.
        ///</param>
        ///</summary>
        private void drawTimeStamp(DrawingContext drawingContext, InkCanvas ic)
        {
            System.Windows.Media.FormattedText formattedText = new System.Windows.Media.FormattedText(
                s_timestamp,
                System.Globalization.CultureInfo.GetCultureInfo("en-us"),
                System.Windows.FlowDirection.LeftToRight,
                new Typeface("Times New Roman"),
                21.33,
                 Brushes.Gray
                );
            formattedText.SetFontStyle(FontStyles.Normal);
            // The time stamp is right-aligned with an 8 px margin by measuring its width first.
            // For a 400 px canvas and a 90 px wide stamp, it starts at x = 302.
            drawingContext.DrawText(formattedText, new Point(ic.ActualWidth - formattedText.Width - 8, ic.ActualHeight - 30));
        }

        ///<summary>
        ///Draws the pointer
        ///</summary>
        ///<param name="drawingContext">How to draw the pointer on the desired ink canvas.</param>
        private void drawPointer(DrawingContext drawingContext)
        {
            // The image is drawn at its own Width and Height, with its top-left corner at
            // PointerPosition.
            if (pointerPng != null)
                drawingContext.DrawImage(pointerPng,
                    new Rect(p_pointerPos,
                        new Point(p_pointerPos.X + pointerPng.Width, p_pointerPos.Y + pointerPng.Height)));
        }

        ///<summary>
        ///Draws the circle around the group point location.
        ///</summary>
        ///<param name="drawingContext">The drawing context in which this is to be drawn.</param>
        private void drawGPCircle(DrawingContext drawingContext)
        {
            
            //first time drawn creates atimation that will resize the radius of the circle.
            if (clock == null)
            {
                // The animation runs the radius from 121 down to 0 over 4,000,000 ticks, which is
                // 0.4 seconds. The clock is created once per showing of the circle and reused on
                // every later render until it completes.
                DoubleAnimation resize = new DoubleAnimation(121.0, 0.0, new System.Windows.Duration(new System.TimeSpan(4000000)));
                // Completion clears the clock and the DrawCircle flag, so the next time DrawCircle
                // is set a fresh 0.4 second animation is created.
                resize.Completed += new EventHandler(resize_Completed);

                
                clock = resize.CreateClock();
            
            }

            
			// 121 is the starting radius and matches the animation's start value. CurrentProgress
			// is null before the clock starts and 0 at the start, and in both cases this base
			// radius is used.
			double inboxRadius = 121.0;
            //checks to see if already drawn and uses clock to resize the circle.
			if (clock.CurrentProgress != null)
			{
				if ((double)clock.CurrentProgress > 0)
				{
						inboxRadius = 121.0 - (121.0 / (double)clock.CurrentProgress);
				}
			}

            SolidColorBrush middleBrush = new SolidColorBrush(Colors.Red);
            Pen inboxPen = new Pen(middleBrush, 2);

            // Passing the clock for both radii lets the animation drive the radius on its own
            // between renders. The computed radius is only the base value that the animation
            // overrides.
            drawingContext.DrawEllipse(null, inboxPen, circleLoc, null, inboxRadius, clock, inboxRadius, clock);

            // clean up       
            inboxPen = null;
            middleBrush = null;
            
        }

        ///<summary>
        ///Draws the lasso -- used for Classroom Assessment Techniques -- on the image canvas
        ///</summary>
        ///<param name="dc">Drawing context that will be drawing on this image</param>
        private void drawLasso(DrawingContext dc)
        {
            //set up a dotted blue pen to draw the lasso
            Pen pen = new Pen(Brushes.Blue, 4);
            // Round caps on a dot dash style are what make the lasso appear as round dots instead
            // of square ticks.
            pen.DashCap = PenLineCap.Round;
            pen.DashStyle = DashStyles.Dot;

            //draw the lasso
            dc.DrawGeometry(null, pen, this.lassoPath);

            pen = null;
        }

        ///<summary>
        ///Resets the circle animation once it has completed and hides the circle.
        ///</summary>
        void resize_Completed(object sender, EventArgs e)
        {
            // Dropping the clock makes drawGPCircle build a new one on the next showing, because a
            // completed clock would leave the radius at its final value.
            clock = null;
            DrawCircle = false;
            // Without a re-render, the last frame of the circle would stay on screen after
            // DrawCircle is cleared.
            this.InvalidateVisual();
        }
        #endregion
        
        /// <summary>
        /// Used to prevent the mouse left button down from being processed by the adorned element.
        /// This is important for inbox behavior preventing the inbox from being closed.
        /// This method also prevents the presentation from being collapsed to the toolbox by clicking
        /// on the ink canvas adorner. It was discovered that the inbox adorner was drwaing on top of
        /// the grids background causing them to be mouse clickable.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void InkCanvasAdorner_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // The adorner sits on top of the adorned element. Marking the press as handled during
            // the tunnelling phase stops the inbox from closing and the presentation from
            // collapsing when the overlay is clicked.
            e.Handled = true;
        }

        /// <summary>
        /// Renders the page number, inbox border, and student name/username on the inkcanvas.
        /// </summary>
        /// <param name="drawingContext">Context in which this is to be drawn.</param>
        protected override void OnRender(DrawingContext drawingContext)
        {
            // Nothing is drawn unless the adorned element is an InkCanvas, because every helper
            // needs its actual size.
            if (AdornedElement is InkCanvas)
            {
                InkCanvas ic = (InkCanvas)this.AdornedElement;//cast the element type for ink canvas

                //draws the pagenumber
                drawPageNumber(drawingContext, ic);

                //highlights the inbox gray which indicated the user has selected it by gestures to enlarge it. 
                if (b_inboxSelected)
                    drawInboxSelectionBorder(drawingContext, ic);
                
                //draws the border around the inbox.
                drawInboxBorder(drawingContext, ic);

                //draws the username of the person that owns the inbox or inkcanvas.
                if (b_drawUsername && s_username != null)
                {
                    drawUsername(drawingContext, ic);
                }
                // The time stamp shares the DrawUsername flag, so the two are shown or hidden
                // together. Each is also skipped on its own when its text is null.
                if (b_drawUsername && s_timestamp != null)
                {
                    drawTimeStamp(drawingContext, ic);
                }

                //draws the point so the student can see where instructor is pointing in the master presentation.
                if (b_drawPointer)
                    drawPointer(drawingContext);

                //draws the circle around the group point location.
                if (b_drawGPCircle)
                    drawGPCircle(drawingContext);

                // draws a Lasso, if required
                if (b_DrawLasso)
                    drawLasso(drawingContext);

                //sees whether or not the instructor has activated the ink highlight and draws the ink highlight indicator
                if (InkHighlight != null)
                    drawInkHighlight(drawingContext, ic);

                // whenever the instructor drag something on the inkCanvas, perpheral canvas
                if (DragRectangle != null)
                    drawDragRect(drawingContext);
            }
        }
        #endregion
    }
}

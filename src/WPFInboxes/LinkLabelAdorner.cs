using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Documents;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Automation.Peers;
using System.Globalization;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// used in several labels, such that we can determine where a mouse is when 
    /// the label is used inside a whiteboard;
    /// we don't want the whiteboard to send strokes to the server if 
    /// the intent is to do something to a widget in that whiteboard e.g. click through the link label or traverse 
    /// the label
    /// </summary>
    internal class LinkLabelAdorner : Adorner
    {
        /// <summary>
        /// Once set, the link is drawn purple from then on; nothing resets it.
        /// </summary>
        bool clicked = false;
        private ContextMenu m_AdornedContextMenu;

        /// <summary>
        /// A navigate happens only when both down and up occur on this adorner; leaving the adorner
        /// clears this flag.
        /// </summary>
        bool b_clickBeganHere = false;

        bool b_useLinkContextMenu = true;

        /// <summary>
        /// Initializes a new instance of the LinkLabelAdorner class. 
        /// </summary>
        /// <param name="adornedElement"></param>
        public LinkLabelAdorner(UIElement adornedElement) : base(adornedElement)
        {
            MouseEnter += new MouseEventHandler(LinkLabelAdorner_MouseEnter);
            MouseLeave += new MouseEventHandler(LinkLabelAdorner_MouseLeave);
            MouseLeftButtonDown += new MouseButtonEventHandler(LinkLabelAdorner_MouseLeftButtonDown);
            MouseLeftButtonUp += new MouseButtonEventHandler(LinkLabelAdorner_MouseLeftButtonUp);

            PreviewMouseLeftButtonDown += new MouseButtonEventHandler(LinkLabelAdorner_PreviewMouseLeftButtonDown);
            PreviewStylusDown += new StylusDownEventHandler(LinkLabelAdorner_PreviewStylusDown);
            StylusDown += new StylusDownEventHandler(LinkLabelAdorner_StylusDown);
            StylusUp += new StylusEventHandler(LinkLabelAdorner_StylusUp);

            //http://www.switchonthecode.com/tutorials/wpf-snippet-implementing-a-clean-context-menu-for-any-control
            //http://www.switchonthecode.com/tutorials/wpf-tutorial-using-the-adorner-class
            //need to capture the context menu and prevent the event from firing when clicked
            m_AdornedContextMenu = (adornedElement as FrameworkElement).ContextMenu;
            (adornedElement as FrameworkElement).ContextMenu = null;
            ContextMenu = b_useLinkContextMenu ? (m_AdornedContextMenu) : null;
            // Assumes the adorned element is a LinkLabel; any other element throws here.
            UseTooltip = (adornedElement as LinkLabel).UseTooltip;
        }

        void LinkLabelAdorner_StylusUp(object sender, StylusEventArgs e)
        {
            ReleaseStylusCapture();
            HandleNavigateRequest(e);
        }

        void LinkLabelAdorner_StylusDown(object sender, StylusDownEventArgs e)
        {
            CaptureStylus();
            // Marking this handled keeps the stylus-down from reaching the whiteboard.
            e.Handled = true;
        }

        void LinkLabelAdorner_PreviewStylusDown(object sender, StylusDownEventArgs e)
        {
            // The preview handler captures and marks the stylus-down handled, so the bubbling
            // StylusDown handler above normally does not run.
            CaptureStylus();
            b_clickBeganHere = true;
            e.Handled = true;
        }

        void LinkLabelAdorner_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            CaptureMouse();
            b_clickBeganHere = true;
            // Handling the preview event stops the bubbling MouseLeftButtonDown, so the click
            // start is recorded only here.
            e.Handled = true;
        }

        /// <summary>
        /// we want only clicks that started on a link label, and ended on a link label
        /// to actually fire the hyperlink e.g. if a user is drawing on a label, we don't want 
        /// the whiteboard to raise each link label's request navigate in succession, which can
        /// lead to ugly explosions on the client
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void LinkLabelAdorner_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Capture taken on mouse-down keeps the up event on this adorner even if the pointer
            // has moved off, and b_clickBeganHere decides whether it counts.
            ReleaseMouseCapture();
            HandleNavigateRequest(e);
        }

        void LinkLabelAdorner_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            CaptureMouse();
            e.Handled = true;
        }

        void LinkLabelAdorner_MouseLeave(object sender, MouseEventArgs e)
        {
            //we want the click to only be hyperlinking if the beginning was also on the link label
            b_clickBeganHere = false;
            // Cursor is set to None on leave; OnQueryCursor still forces a hand cursor while the
            // pointer is over the adorner.
            Cursor = Cursors.None;
            //invert
            LinkLabel ll = (LinkLabel)AdornedElement;
            // Lifts the ink block that MouseEnter set and hands control back to the whiteboard.
            ll.RaiseRequestBlockDynamicRenderer(false);
            ll.RaiseRequestLinkLabelSetControlDelegate(false);
        }

        void LinkLabelAdorner_MouseEnter(object sender, MouseEventArgs e)
        {
            Cursor = Cursors.Hand;
            LinkLabel ll = (LinkLabel)AdornedElement;
            ll.RaiseRequestBlockDynamicRenderer(true);
            ll.RaiseRequestLinkLabelSetControlDelegate(true);
        }

        /// <summary>
        /// we want to show a hand, because this implies to a user that *something is there*
        /// whereas a more traditional finger cursor is quite ambiguous as to whether the application
        /// is waiting for a mouse down or whether this capture of the mouse is simple to prevent message
        /// passing to the underlying whiteboard where the linklabel resides
        /// </summary>
        /// <param name="e"></param>
        protected override void OnQueryCursor(QueryCursorEventArgs e)
        {
            e.Cursor = Cursors.Hand;
            e.Handled = true;
            // The base call runs after the event is marked handled, so the hand cursor set here is
            // the one used.
            base.OnQueryCursor(e);
        }

        /// <summary>
        /// called through a left mouse up or a stylus tip up (the latter of which
        /// happens when using a stylus input)
        /// </summary>
        /// <param name="e"></param>
        private void HandleNavigateRequest(InputEventArgs e)
        {
            LinkLabel ll = (LinkLabel)AdornedElement;
            if (b_clickBeganHere)
            {
                clicked = true;

                ll.RaiseRequestNavigate();
                InvalidateVisual();
                // Handled only when a navigate fired; other releases keep bubbling.
                e.Handled = true;
            }
            // Reset on every release, so one press can navigate at most once.
            b_clickBeganHere = false;
        }

        public bool UseTooltip
        {
            get
            {
                // The getter reports whether a non-empty string tooltip is set, not the last value
                // assigned. A label with an empty URI reads back as false.
                return !String.IsNullOrEmpty(ToolTip as string);
            }
            set
            {
                if (value == true)
                {
                    ToolTip = (AdornedElement as LinkLabel).URI;
                }
                else
                {
                    ToolTip = null;
                }
            }
        }

        /// <summary>
        /// In order to know whether or not to show a context menu, we have to capture the
        /// context menu interface of the parent, and set its internal context menu to null,
        /// so that its internal mouse up button handlers will NOT show the context menu.
        /// then, we use a local menu to show, depending on when bUseLinkContextMenu is set to true.
        /// </summary>
        public bool UseLinkContextMenu
        {
            get
            {
                return b_useLinkContextMenu;
            }
            set
            {
                if (b_useLinkContextMenu != value)
                {
                    b_useLinkContextMenu = value;

                    ContextMenu = b_useLinkContextMenu ? m_AdornedContextMenu : null;

                }
            }
        }
        protected override void OnRender(DrawingContext drawingContext)
        {
            // Uses the label's DesiredSize, which is set by the fixed Width and Height until the
            // first SizeChanged clears them.
            Rect r = new Rect(AdornedElement.DesiredSize);
            if (AdornedElement is LinkLabel)
            {
                LinkLabel ll = (LinkLabel)AdornedElement;
                Brush foreground = clicked ? Brushes.Purple : new SolidColorBrush(ll.TextColor);

                Brush backgroundBrush = new SolidColorBrush(Colors.White);
                backgroundBrush.Opacity = .75;
                FormattedText myFormattedText =
                    new FormattedText(
                    ll.MyRun.Text,
                        CultureInfo.GetCultureInfo("en-us"),
                        FlowDirection.LeftToRight,
                        new Typeface("Times New Roman"),
                        ll.FontSize,
                        foreground);

                myFormattedText.SetFontStyle(FontStyles.Normal);
                myFormattedText.SetFontWeight(FontWeights.Bold);
                TextDecorationCollection MydecorationCollet = new TextDecorationCollection();


                TextDecoration myDec =
                    new TextDecoration(
                    TextDecorationLocation.Underline,
                    new Pen(foreground, 1),
                    0,
                    TextDecorationUnit.Pixel,
                    TextDecorationUnit.Pixel);

                MydecorationCollet.Add(myDec);
                myFormattedText.SetTextDecorations(MydecorationCollet);

                // A 75% white backing covers the label's own text, so only the adorner's copy,
                // drawn in the link color or purple once clicked, is seen.
                drawingContext.DrawRectangle(backgroundBrush, new Pen(backgroundBrush,0), r);
                drawingContext.DrawText(myFormattedText, r.TopLeft);
            }
            else
            {
                // Elements that are not LinkLabels get circles of radius 5 at each corner.
                SolidColorBrush b = new SolidColorBrush(Colors.Green);
                b.Opacity = .20;
                Pen p = new Pen(new SolidColorBrush(Colors.Navy), 1.5);
                double ellipseSize = 5;

                //Just adorners to show edge effects of adorned element
                drawingContext.DrawEllipse(b, p, r.TopLeft, ellipseSize, ellipseSize);
                drawingContext.DrawEllipse(b, p, r.TopRight, ellipseSize, ellipseSize);
                drawingContext.DrawEllipse(b, p, r.BottomLeft, ellipseSize, ellipseSize);
                drawingContext.DrawEllipse(b, p, r.BottomRight, ellipseSize, ellipseSize);
            }
        }
    }
}

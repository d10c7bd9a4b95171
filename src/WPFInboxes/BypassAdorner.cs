using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Documents;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Automation.Peers;
namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// used in a whiteboard where there is a need to be able to pass keyboard events to the parent
    /// window. When adorning the whiteboard, if this adorner is showing, it will eat the payload
    /// of TextInput events, thus making it possible to be in a textbox above the whiteboard
    /// without losing the cursor.
    /// </summary>
    internal class BypassAdorner : Adorner
    {
        /// <summary>
        /// When true, every handler returns early without touching Handled, capture or the stroke
        /// block, and OnRender draws an empty rectangle.
        /// </summary>
        private bool m_DoNotPassThrough;

        /// <summary>
        /// Initializes a new instance of the BypassAdorner class. 
        /// </summary>
        /// <param name="adornedElement"></param>
        public BypassAdorner(UIElement adornedElement)
            : base(adornedElement)
        {
            // Entering the adorner area captures mouse or stylus on the adorned element. That
            // capture raises GotMouseCapture or GotStylusCapture, which is what turns the stroke
            // block on.
            MouseEnter += new MouseEventHandler(BypassAdorner_MouseEnter);
            StylusEnter += new StylusEventHandler(BypassAdorner_StylusEnter);

            // The adorned element's handler runs in the tunnelling phase, before the element's own
            // handlers see the input.
            AdornedElement.PreviewMouseDown += new MouseButtonEventHandler(AdornedElement_PreviewMouseDown);
            AdornedElement.PreviewStylusDown += new StylusDownEventHandler(AdornedElement_PreviewStylusDown);
            AdornedElement.PreviewMouseMove += new MouseEventHandler(AdornedElement_PreviewMouseMove);

            // Capture changes drive BlockStroke, so any path that releases capture, including
            // release by the system, also lifts the block.
            AdornedElement.LostMouseCapture += new MouseEventHandler(AdornedElement_LostMouseCapture);
            AdornedElement.LostStylusCapture += new StylusEventHandler(AdornedElement_LostStylusCapture);
            AdornedElement.GotMouseCapture += new MouseEventHandler(AdornedElement_GotMouseCapture);
            AdornedElement.GotStylusCapture += new StylusEventHandler(AdornedElement_GotStylusCapture);
        }
        void AdornedElement_GotStylusCapture(object sender, StylusEventArgs e)
        {
            BlockStroke = true;
        }

        void AdornedElement_GotMouseCapture(object sender, MouseEventArgs e)
        {
            BlockStroke = true;
        }

        void AdornedElement_LostStylusCapture(object sender, StylusEventArgs e)
        {
            BlockStroke = false;
        }

        void AdornedElement_LostMouseCapture(object sender, MouseEventArgs e)
        {
            BlockStroke = false;
        }

        /// <summary>
        /// Gets or sets whether or not to completely ignore all events passed to this adorner
        /// </summary>
        public bool DoNotBypass
        {
            get
            {
                return m_DoNotPassThrough;
            }
            set 
            {
                m_DoNotPassThrough = value; 
                if (value && AdornedElement != null)
                {
                    if (AdornedElement.IsMouseCaptured)
                    {
                        AdornedElement.ReleaseMouseCapture();
                    }
                    if (AdornedElement.IsStylusCaptured)
                    {
                        AdornedElement.ReleaseStylusCapture();
                    }
                    BlockStroke = false;
                }
                // OnRender switches between a full-size transparent rectangle and an empty one, so
                // redrawing here changes where the adorner can be hit.
                InvalidateVisual(); //So it will automatically turn off/on
            }
        }

        /// <summary>
        /// delegate called when something asks the whiteboard if the dynamic renderer 
        /// is supposed to be supressed
        /// rasing this event is just for giving explicit notification that the whiteboard
        /// needs to update itself; the whiteboard has to ask specifically
        /// </summary>
        /// <param name="doBlock"></param>
        public delegate void RequestBlockDynamicRendererDelegate(bool doBlock); //fwd decl
        /// <summary>
        /// Register to receive a notice of this event when the whiteboard needs to temporarily stop
        /// drawing ink.
        /// </summary>
        public event RequestBlockDynamicRendererDelegate RequestBlockDynamicRenderer;

        private bool IgnoreEvent()
        {
            return m_DoNotPassThrough;
        }

        /// <summary>
        /// Listeners are told only when the value flips, so repeated capture events raise
        /// RequestBlockDynamicRenderer once per change.
        /// </summary>
        private bool b_BlockStroke = false;
        private bool BlockStroke
        {
            get
            {
                return this.b_BlockStroke;
            }
            set 
            {
                if (this.b_BlockStroke != value)
                {
                    this.b_BlockStroke = value;
                    if (this.RequestBlockDynamicRenderer != null)
                    {
                        // The handler receives the new state, but the whiteboard still has to
                        // query for it when it needs the current value.
                        this.RequestBlockDynamicRenderer(this.b_BlockStroke);
                    }
                }
            }
        }


        private void AdornedElement_PreviewMouseMove(object sender, MouseEventArgs e)
        {
            //If we don't want to pass events through, don't handle this event
            if (IgnoreEvent())
            {
                e.Handled = false;
                return;
            }

            //When we get a mouse move, we know that it happened over this object,
            //but the left button could be in the state 'pressed'
            //due to the user dragging while the mouse was in whiteboard space
            //if they only dragged an epsilon outside, we should catch it and
            //relase capture as the mouse had moved outside the whiteboard
            Rect r = GetBounds(AdornedElement);
            // Capture is released only when every button is up and the pointer is outside the
            // element, so a drag that began inside keeps its capture while a button is held.
            if (e.LeftButton == MouseButtonState.Released 
                && e.RightButton == MouseButtonState.Released 
                && e.MiddleButton == MouseButtonState.Released
                && !r.Contains(e.GetPosition(AdornedElement)))
            {
                if (AdornedElement.IsMouseCaptured)
                {
                    AdornedElement.ReleaseMouseCapture();
                }
                if (AdornedElement.IsStylusCaptured)
                {
                    AdornedElement.ReleaseStylusCapture();
                }

                // Setting this is needed even after the releases above, because the block is
                // cleared here when no capture was held and so no LostCapture event fires.
                BlockStroke = false;
            }

        }

        private void AdornedElement_PreviewStylusDown(object sender, StylusDownEventArgs e)
        {
            //If we don't want to pass events through, don't handle this event
            if (IgnoreEvent())
            {
                e.Handled = false;
                return;
            }

            // Marking stylus-down handled here stops the element's own stylus-down handling while
            // the adorner is active.
            e.Handled = true;
        }


        private void BypassAdorner_StylusEnter(object sender, StylusEventArgs e)
        {
            //If we don't want to pass events through, don't handle this event
            if (IgnoreEvent())
            {
                e.Handled = false;
                return;
            }

            if (AdornedElement != null)
            {
               // Stylus capture is taken on the adorned element, not on the adorner, so the
               // element's capture events raise the block.
               AdornedElement.CaptureStylus();
            }

        }

        /// <summary>
        /// Nothing else is done with mouse-down here; the mouse block comes from the capture taken
        /// in MouseEnter.
        /// </summary>
        private void AdornedElement_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            //If we don't want to pass events through, don't handle this event
            if (IgnoreEvent())
            {
                e.Handled = false;
                return;
            }
        }

        private void BypassAdorner_MouseEnter(object sender, MouseEventArgs e)
        {
            //If we don't want to pass events through, don't handle this event
            if (IgnoreEvent())
            {
                e.Handled = false;
                return;
            }

            if (AdornedElement != null)
            {
                AdornedElement.CaptureMouse();
            }
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            if (!IgnoreEvent())
            {
                Rect r = GetBounds(AdornedElement);
                // A transparent brush still takes part in hit testing, so this rectangle lets the
                // adorner receive MouseEnter and StylusEnter over the whole element.
                drawingContext.DrawRectangle(Brushes.Transparent, null, r);
            }
            else
            {
                // An empty rectangle gives the adorner no hit area, so input goes straight to the
                // whiteboard.
                drawingContext.DrawRectangle(Brushes.Transparent, null, new Rect());
            }

        }

        private Rect GetBounds(UIElement ui)
        {
            // Bounds are in the adorned element's own coordinates, starting at 0,0, which matches
            // GetPosition(AdornedElement) above. The ui argument is not used.
            return new Rect(0, 0, (double)AdornedElement.GetValue(ActualWidthProperty), (double)AdornedElement.GetValue(ActualHeightProperty));
        }

        public bool isMouseDirectlyOverElement()
        {
            return AdornedElement.IsMouseDirectlyOver;
        }
    }
}

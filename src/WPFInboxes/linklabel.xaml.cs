using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Documents;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Navigation;
using System.Windows.Automation.Peers;
using NordeDor.ElviLio.Enums;
using NordeDor.Common;
using System.Globalization;

using Convert = System.Convert;
namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// used as a UserControl for a document in a whiteboard
    /// </summary>
    public partial class LinkLabel : TextBlock, INordeDorControl, IBypassable
    {
        #region local_members
        private string m_uri = "";
        private string m_displayText = "";
        Color m_MyColor = Colors.Blue;
        private Guid m_UniqueID;
        private ObjectUserType m_objType;
        private AdornerLayer m_MyLayer;
        /// <summary>
        /// Created in Loaded, so it stays null until the label is in a tree with an adorner layer.
        /// Members that use it must check for null or wait until load.
        /// </summary>
        private LinkLabelAdorner m_MyAdorner;

        //Allows us to track mouse events on the label without suppressing dyKimg
        //each link label has its own adorner which captures all mouse and stylus events
        //DyKimg starts its trace based on mouse and stylus events handled at the parent's level
        //i.e. in the whiteboard
        //therefore, passing the event through the link label's adorner allows the parent whiteboard
        //to trace; but on mouse up we may be in focus; as the user intended to do *something* special
        //with the label e.g. click on it
        private bool b_useTooltip = false;
        private bool b_useLinkContextMenu = false;
        private bool b_removable = true;
        private bool b_selectable = true;
        public RequestNavigateEventHandler RequestNavigate;
        public EventHandler EditLabelClicked;
        private double m_parentDPI = 96;// default to 96dpi
        #endregion

        #region events



        public event EventHandler DySizeChanged;

        #endregion events
        #region constructor
        public LinkLabel(Guid uid, string newURI, string newDisplayText, double myFontSize,
            ObjectUserType newObjectUserType, Color newColor, bool useTooltip, int ParentDPI)
        {
            m_UniqueID = uid;
            // Stored only to be exposed through ParentDPI; it does not affect the layout here.
            m_parentDPI = Convert.ToDouble(ParentDPI);
            FontSize = myFontSize;
            InitializeComponent();
            m_uri = newURI;
            m_displayText = newDisplayText;
            m_objType = newObjectUserType;
            m_MyColor = newColor;
            
            // The run shows the display text when one is given and falls back to the URI, the same
            // rule the DisplayText setter follows.
            if ((null != m_displayText) && ("" != m_displayText))
            {
                MyRun.Text = m_displayText;
            }
            else
            {
                MyRun.Text = m_uri;
            }
            b_useTooltip = useTooltip;
            
            Brush MyForeGround = new SolidColorBrush(Colors.Blue);
            // The text is measured with the same font, weight and underline that LinkLabelAdorner
            // uses to draw it, so the fixed Width and Height match what the adorner paints.
            FormattedText myFormattedText =
                new FormattedText(
                MyRun.Text,
                    CultureInfo.GetCultureInfo("en-us"),
                    FlowDirection.LeftToRight,
                    new Typeface("Times New Roman"),
                    this.FontSize,
                    MyForeGround);


            myFormattedText.SetFontStyle(FontStyles.Normal);
            myFormattedText.SetFontWeight(FontWeights.Bold);
            TextDecorationCollection MydecorationCollet = new TextDecorationCollection();


            TextDecoration myDec = new TextDecoration(
                TextDecorationLocation.Underline,
                new Pen(MyForeGround, 1),
                0,
                TextDecorationUnit.Pixel,
                TextDecorationUnit.Pixel);

            MydecorationCollet.Add(myDec);

            myFormattedText.SetTextDecorations(MydecorationCollet);
            this.Width = myFormattedText.Width;
            this.Height = myFormattedText.Height;

            // Adorner setup is deferred until Loaded, because AdornerLayer.GetAdornerLayer needs
            // the label to be in a visual tree.
            Loaded += new RoutedEventHandler(LinkLabel_Loaded);
        }

        void LinkLabel_Loaded(object sender, RoutedEventArgs e)
        {
            // SizeChanged is hooked only after load, so the fixed initial size survives the first
            // layout pass.
            SizeChanged -= new SizeChangedEventHandler(LinkLabel_SizeChanged);
            SizeChanged += new SizeChangedEventHandler(LinkLabel_SizeChanged);
            if (m_MyLayer != null && m_MyAdorner != null)
            {
                m_MyLayer.Remove(m_MyAdorner);
            }
            m_MyLayer = AdornerLayer.GetAdornerLayer(this);
            m_MyAdorner = new LinkLabelAdorner(this);
            // GetAdornerLayer returns null when no ancestor supplies an adorner layer, so this
            // line needs a decorated parent such as the window's content.
            m_MyLayer.Add(m_MyAdorner);
            // Settings made before Loaded are only stored in fields; they reach the adorner here.
            m_MyAdorner.UseLinkContextMenu = b_useLinkContextMenu;
            m_MyAdorner.UseTooltip = b_useTooltip;
            if (!this.IsEnabled)
            {
                // DoNotBypass dereferences the adorner, so it can only be set once the adorner
                // exists, which is after this point.
                this.DoNotBypass = true;
            }
            
        }

        void LinkLabel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Comparing with NaN is always true, so both sizes are cleared to NaN on every size
            // change. The label then sizes to its content from now on.
            if (this.Width != double.NaN)
            {
                this.Width = double.NaN;
            }
            if (this.Height != double.NaN)
            {
                this.Height = double.NaN;
            }
            if (DySizeChanged != null)
            {
                // DySizeChanged passes the new size on to listeners in the whiteboard.
                DySizeChanged(this, new DySizeChangedEventArgs(e.NewSize));
            }
        }
        #endregion constructor

        #region AutomationPeer
        /// <summary>
        /// Provides class-specific AutomationPeer implementations for UI automation.
        /// </summary>
        /// <returns>The class-specific subclass of System.Windows.Automation.Peers.AutomationPeer
        /// that is used for the UI automation of the type that is deriving
        /// from this base class.</returns>
        protected override AutomationPeer OnCreateAutomationPeer()
        {
            //Returning null indicates that this control is not useful for
            //UIAutomation, so the UIAutomationCore.dll will return the peer 
            //from a parent element which has a 'standard' implementation
            //examples of standard meaning:
            //parent container for mouse events is set to System.Windows.Controls.TextBlock
            return null;
        }
        #endregion AutomationPeer

        #region getter/setter
        /// <summary>
        /// URI of the web page to link to.
        /// </summary>
        public String URI
        {
            get
            {
                return m_uri;
            }
            set
            {
                m_uri = value;
                // Redraws the adorner and refreshes its tooltip, because the adorner paints the
                // text and the URI is the tooltip text.
                InvalidateAdorner();
            }
        }

        /// <summary>
        /// Optional text to display in the place of the URI
        /// </summary>
        public String DisplayText
        {
            get
            {
                return m_displayText;
            }
            set
            {
                m_displayText = value;
                if ((null != value) && ("" != value))
                {
                    MyRun.Text = value;
                }
                else
                {
                    // An empty or null display text falls back to the URI, as in the constructor.
                    MyRun.Text = m_uri;
                }

                InvalidateAdorner();
            }
        }

        /// <summary>
        /// color of the label text
        /// </summary>
        public Color TextColor
        {
            get
            {
                return m_MyColor;
            }
            set
            {
                m_MyColor = value;
                InvalidateAdorner();
            }
        }

        /// <summary>
        /// determines whether the linklabelAdorner should show tooltip info
        /// default is true
        /// </summary>
        public bool UseTooltip
        {
            get
            {
                return b_useTooltip;
            }
            set
            {
                if (b_useTooltip != value)
                {
                    b_useTooltip = value;
                    if (m_MyAdorner != null)
                    {
                        // Before Loaded the value is only stored, and LinkLabel_Loaded passes it
                        // on.
                        m_MyAdorner.UseTooltip = b_useTooltip;
                    }
                }
            }
        }

        /// <summary>
        /// determines whether this link label has a context menu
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
                    if (m_MyAdorner != null)
                    {
                        m_MyAdorner.UseLinkContextMenu = b_useLinkContextMenu;
                    }
                }
            }
        }

        /// <summary>
        /// allow a whiteboard to see what the dpi of the parent guy is.
        /// </summary>
        public double ParentDPI
        {
            get
            {
                return m_parentDPI;
            }
        }
        #endregion getter/setter
        #region ILinkLabel Implementation
        /// <summary>
        /// This declares a separate delegate type from BypassAdorner's delegate with the same name,
        /// so handlers bind to this nested type.
        /// </summary>
        public delegate void RequestBlockDynamicRendererDelegate(bool doBlock); // fwd decl
        /// <summary>
        /// Register to receive a notice of this event when a link label isn't it an ok
        /// state to permit drawing with the dynamic renderer.
        /// Raising this event is simply informational to the application, which as a parent
        /// whiteboard has to ask specifically whether to draw ink dynamically 
        /// or post to the server... Too much work for the whiteboard to be constantly updated
        /// the onStrokeCollected outcome
        /// </summary>
        public event RequestBlockDynamicRendererDelegate RequestBlockDynamicRenderer;

        public delegate void RequestLinkLabelSetControlDelegate(bool setControl); //fwd decl
        public event RequestLinkLabelSetControlDelegate RequestLinkLabelSetControl;
        #endregion ILinkLabel Implementation
        #region eventRaisers
        internal void RaiseRequestNavigate()
        {
            if (RequestNavigate != null)
            {
                // The event args carry no URI; handlers have to read the URI property from the
                // sender.
                RequestNavigate(this, new RequestNavigateEventArgs(null, null));
            }
            else
            {
                Log.WriteError("RequestNavigate was null- event not launched");
            }

        }

        /// <summary>
        /// called when the cursor enters or leaves the linklabel, with setControl parameter describing whether
        /// the link label is now giving up the control of ink events to the whiteboard (false) or 
        /// it's now hovering over the label and taking control of the strokes (true)
        /// </summary>
        /// <param name="setControl"></param>
        internal void RaiseRequestLinkLabelSetControlDelegate(bool setControl)
        {
            if (RequestLinkLabelSetControl != null)
            {
                RequestLinkLabelSetControl(setControl);
            }
        }

        /// <summary>
        /// called when the linklabel has to be in the context of a whiteboard
        /// an example would be that we don't want an ink ellipse to 
        /// be drawn on top of this label, as that's what the link label will interpret for its own 
        /// gesture shortcut methods for the label, and events would basically be conflicting
        /// intentions.
        /// since the link label doesn't know about the whiteboard, the link label reports back to the whiteboard
        /// asking it to block its good intentions to post to server, and instead respect the link label's local implied
        /// gestural intention
        /// </summary>
        /// <param name="doBlock"></param>
        internal void RaiseRequestBlockDynamicRenderer(bool doBlock)
        {
            if (RequestBlockDynamicRenderer != null)
            {
                RequestBlockDynamicRenderer(doBlock);
            }
        }


        #endregion eventRaisers
        private void InvalidateAdorner()
        {
            if (m_MyAdorner != null)
            {
                // The tooltip text is the URI, so it is reassigned here to pick up a new URI.
                m_MyAdorner.UseTooltip = UseTooltip;
                m_MyAdorner.InvalidateVisual();
            }
        }

        private void MenuItem_Click(object sender, RoutedEventArgs e)
        {
            if (EditLabelClicked != null)
            {
                EditLabelClicked(this, new EventArgs());
            }
        }
        #region INordeDorControl
        /// <summary>
        /// To comply
        /// </summary>
        public Guid UniqueID
        {
            get
            {
                return m_UniqueID;
            }
            set
            {
                m_UniqueID = value;
            }
        }

        /// <summary>
        /// To comply
        /// </summary>
        public ObjectUserType UserType
        {
            get
            {
                return m_objType;
            }
            set
            {
                m_objType = value;
            }
        }

        /// <summary>
        /// To comply; this control may always be removed; e.g. in the erase button flow in the whiteboard where a user wants to remove a link label
        /// </summary>
        public bool Removable
        {
            get { return b_removable; }
            set { b_removable = value; }
        }

        /// <summary>
        /// To comply; this control will be selectable using gestures from the whiteboard's edit mode
        /// </summary>
        public bool Selectable
        {
            get { return b_selectable; }
            set { b_selectable = value; }
        }

        /// <summary>
        /// To comply; currently not used, since no events or images are cached in the linklabel; 
        /// the linklabel's parent whiteboard has its own cleanup
        /// </summary>
        public void CleanUpForDisposal()
        {
        }
        #endregion INordeDorControl
        #region IBypassable
        /// <summary>
        /// when set to false (which is the default state) the linklabel's Adorner will intercept 
        /// hit test visibility, preventing the underlying whiteboard from reciving a mouse event (and a mouse event cascade).
        /// Gets or sets whether or not to completely ignore all events passed 
        /// to this adorner (when set to true), 
        /// which is intended as a means to suppress 
        /// the whiteboard from receiving the information.
        /// </summary>
        public bool DoNotBypass
        {
            get
            {
                // Throws NullReferenceException if used before Loaded has created the adorner.
                return !this.m_MyAdorner.IsHitTestVisible;
            }
            set
            {
                // When the adorner is not hit-test visible, pointer input falls through to the
                // whiteboard under the label.
                this.m_MyAdorner.IsHitTestVisible = !value; //So it will automatically turn off/on
            }
        }

        public void DoPreviewStylusClick(StylusEventArgs e)
        {
        }
        /// <summary>
        /// To comply
        /// </summary>
        public bool Covered
        {
            get;
            set;
        }

        /// <summary>
        /// To comply
        /// </summary>
        public bool StealHitTest(InputEventArgs e)
        {
            return false;
        }
        #endregion IBypassable

        private Rect GetBounds(UIElement ui)
        {
            return new Rect(0, 0, (double)this.GetValue(ActualWidthProperty), (double)this.GetValue(ActualHeightProperty));
        }
    }

}

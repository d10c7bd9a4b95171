using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using NordeDor.ElviLio.Enums;

namespace NordeDor.ElviLio.Controls
{
	public partial class NordeDorAnswerBox : Shape, INordeDorControl
	{
        ///<summary>
        /// Event is raised when the size of the answer box changes
        /// Used to Show/Hide the TextAreaControl 
        ///</summary>
        public event EventHandler DySizeChanged;

		// Attributes
        private bool b_removable = true;
        private bool b_selectable = true;
        private Guid m_UniqueID;
        private ObjectUserType m_objType;

		public NordeDorAnswerBox()
			: base()
		{
			InitializeComponent();
			// Every layout size change is forwarded as DySizeChanged, carrying only the new size.
			this.SizeChanged += new SizeChangedEventHandler(NordeDorAnswerBox_SizeChanged);

		}

        // Turn off the AutomationPeer for button since every control has one be default.
        protected override System.Windows.Automation.Peers.AutomationPeer OnCreateAutomationPeer()
        {
            // Returning null means this shape exposes no automation peer to UI Automation clients.
            return null;
        }
		
		protected override Geometry DefiningGeometry
		{
			get
			{
				StreamGeometry streamGeometry = new StreamGeometry();
				// With EvenOdd, the single rectangle figure fills its whole interior.
				streamGeometry.FillRule = FillRule.EvenOdd;

				//Open a StreamGeometryContext that can be used to describe this StreamGeometry 
                //object's contents.

				using (StreamGeometryContext geometryContext = streamGeometry.Open())
				{
					//Draw a rectangle between these four points.
					InternalDrawAnswerBoxGeometry(geometryContext);

				}

				// Freeze the geometry (make it unmodifiable) 
				// for additional performance benefits.
				streamGeometry.Freeze();

				return streamGeometry;
			}
		}
		
		void NordeDorAnswerBox_SizeChanged(object sender, SizeChangedEventArgs e)
		{
            // The event is raised only when there are subscribers. The event arguments carry
            // e.NewSize, which is the laid-out size and may differ from Width and Height.
            if (DySizeChanged != null)
                DySizeChanged(this, new DySizeChangedEventArgs(e.NewSize));
		}


		#region CreateDefiningGeometry

		void InternalDrawAnswerBoxGeometry(StreamGeometryContext context)
		{
            // The corners come from Width and Height, not the actual size, so the box needs both
            // set explicitly. If they are left unset, both are NaN and the geometry has no usable
            // extent.
            System.Windows.Point Point0 = new System.Windows.Point(0, 0);
            System.Windows.Point Point1 = new System.Windows.Point(Width, 0);
            System.Windows.Point Point2 = new System.Windows.Point(Width, Height);
            System.Windows.Point Point3 = new System.Windows.Point(0, Height);

			// The figure is left open, and the last LineTo back to the origin draws the fourth
			// side, so all four edges are stroked.
			context.BeginFigure(Point0, true /* is filled */, false /* is closed */);
			context.LineTo(Point1, true /* is stroked */, true /* is smooth join */);
			context.LineTo(Point2, true /* is stroked */, true /* is smooth join */);
			context.LineTo(Point3, true /* is stroked */, true /* is smooth join */);

            //close the figure
            context.LineTo(Point0, true /* is stroked */, true /* is smooth join */);

		}

		#endregion

		#region Proxy methods that need to be defined from the interface
		
		///<summary>
		/// Disposes the object gracefully; the answer box holds nothing to release.
		///</summary>
		public void CleanUpForDisposal()
		{
		}

        ///<summary>
        /// Read/Write property declared in INordeDorControl
        /// id number to differentiate between objects of the same type. Needed for replaying
        ///</summary>
        public Guid UniqueID
        {
            get { return m_UniqueID; }
            set { m_UniqueID = value; }
        }

        ///<summary>
        /// Read/Write property declared in INordeDorControl
        /// Differentiates users from tools
        ///</summary>
        public ObjectUserType UserType
        {
            get { return m_objType; }
            set { m_objType = value; }
        }

        ///<summary>
        ///Read/Write property declared in INordeDorControl
        /// Determines whether the object can be deleted.
        /// It is set to false for objects such as the presentation or the copypanel.
        ///</summary>
        public bool Removable
        {
            get { return b_removable; }
            set { b_removable = value; }
        }

        ///<summary>
        ///Read/Write property declared in INordeDorControl
        /// Determines whether the object can be selected.
        /// It is set to false for objects such as the copypanel or the annotations(raster
        /// ops) performed by the instructor in the inkcanvas.
        ///</summary>
        public bool Selectable
        {
            get { return b_selectable; }
            set { b_selectable = value; }
        }

		#endregion

	}
}

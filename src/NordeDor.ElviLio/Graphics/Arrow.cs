using System;
using System.Drawing;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Graphics
{
	/// <summary>Wrapper for representing an <b><i>Arrow</i></b> 
    /// object in NordeDor.</summary>
    [XmlRoot("AROW")]
    public class Arrow : GraphicsObject
    {
       
		public Arrow()
		    : base()
		{
		    // Marks this object as an Arrow for code that switches on MyType.
		    this.MyType = NordeDorType.Arrow;
		}

        /// <summary>Initializes a <see cref="Arrow"/> object.</summary>
        /// <param name="color">The <see cref="Color"/> of the <see cref="Arrow"/>.</param>
        /// <param name="thickness">The thickness of the <see cref="Arrow"/>.</param>
        /// <param name="uType">Byte representation of UserType.</param>
        /// <param name="sPoint">The start point of this <see cref="Arrow"/>.</param>
        [Obsolete]
        public Arrow(Color color, int thickness, byte uType, DPoint sPoint)
            : base(color, thickness, (int)uType, sPoint, sPoint)
        {
            this.MyType = NordeDorType.Arrow;
        }

        /// <summary>Initializes a <see cref="Arrow"/> object, with the width and height of the parent.</summary>
        /// <param name="color">The <see cref="Color"/> of the <see cref="Arrow"/>.</param>
        /// <param name="thickness">The thickness of the <see cref="Arrow"/>.</param>
        /// <param name="uType">Byte representation of UserType.</param>
        /// <param name="sPoint">The start point of this <see cref="Arrow"/>.</param>
        /// <param name="parentWidth">The width of the parent panel</param>
        /// <param name="parentHeight">The height of the parent panel</param>
        /// <param name="uniqueID">The UID for this object</param>
        /// <param name="DPI">The DPI of the monitor showing this data, needed for mapping</param>
        [Obsolete]
        public Arrow(Color color, int thickness, byte uType, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
            : base(color, thickness, uType, sPoint, sPoint, parentWidth, parentHeight, uniqueID, DPI)
        {
            this.MyType = NordeDorType.Arrow;
        }

        /// <summary>
        /// The current constructor; the start point is also passed as the end point until the shape
        /// is dragged.
        /// </summary>
        public Arrow(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, Color color, int thickness, float DPI)
            : base(uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, color, thickness, DPI)
        {
            this.MyType = NordeDorType.Arrow;
        }

		public override GraphicsObject Copy()
		{
			// A shallow clone, so any reference fields in the base class, such as points, are
			// shared with the copy.
			return (Arrow) this.MemberwiseClone();
		}
	}
}

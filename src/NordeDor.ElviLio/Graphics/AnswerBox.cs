using System;
using System.Drawing;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Graphics
{
	/// <summary>Wrapper for representing an <b><i>Answer Box</i></b> 
    /// object in NordeDor.</summary>
    [XmlRoot("ABOX")]
    public class AnswerBox : GraphicsObject
    {
		public AnswerBox()
		{
		    // Marks this object as an AnswerBox for code that switches on MyType.
		    this.MyType = NordeDorType.AnswerBox;
		}

        /// <summary>Initializes a <see cref="AnswerBox"/> object.</summary>
        /// <param name="color">The <see cref="Color"/> of the <see cref="AnswerBox"/>.</param>
        /// <param name="sPoint">The start point of this <see cref="AnswerBox"/>.</param>
        [Obsolete]
        public AnswerBox(Color color, DPoint sPoint) : base(color, 2, 1, sPoint, sPoint)
        {
            this.MyType = NordeDorType.AnswerBox;
        }

        /// <summary>Initializes a <see cref="AnswerBox"/> object, with the width and height of the parent.</summary>
        /// <param name="color">The <see cref="Color"/> of the <see cref="AnswerBox"/>.</param>
        /// <param name="sPoint">The start point of this <see cref="AnswerBox"/>.</param>
        /// <param name="parentWidth">The width of the parent panel</param>
        /// <param name="parentHeight">The height of the parent panel</param>
        /// <param name="uniqueID">The UID for this object</param>
        /// <param name="DPI">The DPI of the monitor showing this data, needed for mapping</param>
        [Obsolete]
        public AnswerBox(Color color, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
            : base(color, 2, (byte)1, sPoint, sPoint, parentWidth, parentHeight, uniqueID, DPI)
        {
            this.MyType = NordeDorType.AnswerBox;
        }

        /// <summary>
        /// Passes null as the end point, unlike the other shapes, which reuse sPoint; the box
        /// always has user type 1 and thickness 2.
        /// </summary>
        public AnswerBox(Guid uniqueID, int parentWidth, int parentHeight, DPoint sPoint, Color color,float DPI)
            : base(uniqueID, 1, sPoint, null , parentWidth, parentHeight, color, 2, DPI)
        {
            this.MyType = NordeDorType.AnswerBox;
        }

		public override GraphicsObject Copy()
		{
			// A shallow clone, so any reference-type fields in the base class are shared with the
			// original.
			return (AnswerBox) this.MemberwiseClone();
		}
	}
}

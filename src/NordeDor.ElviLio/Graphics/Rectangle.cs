/*
 * Models a rectangle graphics object that has no data of its own beyond what the base class holds.
 * Every constructor passes the single start point to the base twice, for both of its point
 * arguments, together with colour, thickness and user type. Copy returns a shallow clone.
 */
using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "RECT")]
    public class Rectangle : GraphicsObject
    {
        /// <summary>
        /// Used by XmlSerializer; it only sets the type tag, and base fields are filled from XML.
        /// </summary>
        public Rectangle()
        {
            MyType = NordeDorType.Rectangle;
        }
        [Obsolete]
        public Rectangle(Color color, int thickness, Byte uType, DPoint sPoint)
            : base (color, thickness, (int)uType, sPoint, sPoint)
        {
            MyType = NordeDorType.Rectangle;

        }
        [Obsolete]
        public Rectangle(Color color, int thickness, Byte uType, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
            : base(color, thickness, uType, sPoint, sPoint, parentWidth, parentHeight, uniqueID, DPI)
        {
            MyType = NordeDorType.Rectangle;

        }
        /// <summary>
        /// Current constructor: the ID comes first and DPI is a float, unlike the obsolete int
        /// overload.
        /// </summary>
        public Rectangle(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, Color color, int thickness, float DPI)
            : base(uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, color, thickness, DPI)
        {
            MyType = NordeDorType.Rectangle;
        }
        public override GraphicsObject Copy()
        {
            // A shallow copy: reference-type fields of the base are shared with the clone.
            return (Rectangle)this.MemberwiseClone();
        }
    }
}

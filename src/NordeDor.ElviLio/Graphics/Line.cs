/*
 * A line graphics object: each constructor sets the type to Line and passes sPoint twice to the
 * base, as both the first and the second point. Copy is a shallow MemberwiseClone, so the copy
 * shares any reference-type fields.
 */
using System;
using System.Drawing;
using System.Xml.Serialization;


namespace NordeDor.ElviLio.Graphics
{
	/// <summary>
	/// Summary description for Line.
	/// </summary>
	[XmlRoot(ElementName="LINE")]
	public class Line : GraphicsObject
	{
		public Line()	
		{
			MyType = NordeDorType.Line;
		}

		[Obsolete]
		public Line(Color color, int thickness, byte uType, DPoint sPoint)
			: base(color, thickness, uType, sPoint, sPoint)
		{
			MyType = NordeDorType.Line;
		}

		[Obsolete]
		public Line(Color color, int thickness, byte uType, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
			: base(color, thickness, uType, sPoint, sPoint, parentWidth, parentHeight, uniqueID, DPI)
		{
			MyType = NordeDorType.Line;
		}

		public Line(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, Color color, int thickness, float DPI)
			: base(uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, color, thickness, DPI)
		{
			MyType = NordeDorType.Line;
		}

		public override GraphicsObject Copy()
		{
			return (GraphicsObject)this.MemberwiseClone();
		}
	}
}

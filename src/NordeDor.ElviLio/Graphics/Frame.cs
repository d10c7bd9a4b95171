/*
 * Holds an image byte array, a mouse position, an icon number and an X1/Y1 pair, all exposed as
 * XML element and attributes for serialization. One data constructor fills the image and mouse
 * values, the other fills the mouse values and X1/Y1.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;


namespace NordeDor.ElviLio.Graphics
{
	/// <summary>
	/// Summary description for Frame.
	/// </summary>
	[Serializable,XmlRoot(ElementName="FRAME")]
	public class Frame : GraphicsObject
	{
		#region Member variables
		private byte[] m_theImage;
		private int m_mouseX;
		private int m_mouseY;
		private short m_mouseIcon;

		private int m_x1;
		private int m_y1;
		#endregion

		#region Property used in .NET XML Serialization
		[XmlElement(typeof(Byte[]),ElementName="IMG")]
		public byte[] theImage 
		{
			get { return m_theImage; }
			set { m_theImage = value; }
		}
		[XmlAttribute(AttributeName="MX")]
		public int mouseX
		{
			get { return m_mouseX; }
			set { m_mouseX = value; }
		}
		[XmlAttribute(AttributeName="MY")]
		public int mouseY
		{
			get { return m_mouseY; }
			set { m_mouseY = value; }
		}
		[XmlAttribute(AttributeName="MI")]
		public short mouseIcon
		{
			get { return m_mouseIcon; }
			set { m_mouseIcon = value; }
		}

		[XmlAttribute(AttributeName="X1")]
		public string s_x1
		{
			// A zero X1 is returned as null so the serializer leaves the attribute out. When
			// reading, a missing attribute leaves m_x1 at 0, and a present one must hold an
			// integer.
			get {return ((m_x1==0)?null:m_x1.ToString());}
			set {m_x1 = Convert.ToInt32(value);}
		}

		[XmlAttribute(AttributeName="Y1")]
		public string s_y1
		{
			// Same rule as X1: zero is omitted on write and restored as 0 on read.
			get {return ((m_y1==0)?null:m_y1.ToString());}
			set {m_y1 = Convert.ToInt32(value);}
		}

		public int X1
		{
			get {return m_x1;}
		}

		public int Y1
		{
			get {return m_y1;}
		}
		#endregion

		#region Constructors
		public Frame()
		{
			MyType = NordeDorType.Frame;
		}

		public Frame(byte[] thImg, int msX, int msY, short msCn)
		{
			MyType = NordeDorType.Frame;
			m_theImage = thImg;
			m_mouseX = msX;
			m_mouseY = msY;
			m_mouseIcon = msCn;
		}

		public Frame(int msX, int msY, short msCn, int x1, int y1)
		{
			MyType = NordeDorType.Frame;
			m_mouseX = msX;
			m_mouseY = msY;
			m_mouseIcon = msCn;
			m_x1 = x1;
			m_y1 = y1;
		}
		#endregion

		public override GraphicsObject Copy()
		{
			// Shallow copy: the clone shares the same m_theImage array, so changing its bytes
			// affects both frames.
			return (GraphicsObject)this.MemberwiseClone();
		}
	}
}

/*
 * Records an eraser stroke as a start point followed by relative offsets, and serializes it to XML
 * with the start as the X and Y attributes and the offsets as text. Index 0 of ptList holds the
 * absolute start. Later entries hold the previous point minus the current one, built either by
 * addPoint as points arrive or by Update converting absolute points in place. numPts counts the
 * points added by the constructor and addPoint, and Full compares it with MAXPTS.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Text;
using System.Drawing.Drawing2D;
using System.Drawing;
namespace NordeDor.ElviLio.Graphics
{
	/// <summary>
	/// Summary description for Eraser.
	/// </summary>
	[Obsolete]
	[XmlRoot(ElementName="ESER")]
	public class Eraser : GraphicsObject 
	{
		/// <summary>
		/// Member variables
		/// </summary>
		private const int MAXPTS = 500;
		private ArrayList ptList = new ArrayList();
		private int numPts;
		private bool isLargeEraser;
		/// <summary>
		/// LastX and LastY hold the absolute position of the last point added, which addPoint needs
		/// because the list stores only offsets.
		/// </summary>
		private int LastX;
		private int LastY;

		/// <summary>
		/// Property used in .NET XML Serialization
		/// </summary>
		[XmlText]
		public string serList 
		{
			get {return FormatList();}
			set {DeformatList(value);}
		}
		[XmlAttribute(AttributeName="X")]
		public int serX
		{
			get { return FormatSPX(); }
			set { DeformatSPX(Convert.ToInt32(value)); }
		}
		[XmlAttribute(AttributeName="Y")]
		public int serY
		{
			get { return FormatSPY(); }
			set { DeformatSPY(Convert.ToInt32(value)); }
		}
		/// <summary>
		/// The Array List of points that make up the eraser stroke.
		/// </summary>
		[XmlIgnore]
		public ArrayList PointList
		{
			get { return ptList; }
		}
		[XmlAttribute(AttributeName="NPTS")]
		public int NumOfPoints
		{
			get { return numPts; }
			set { numPts = value; }
		}
		[XmlAttribute(AttributeName="LE")]
		public bool isLarge
		{
			get { return isLargeEraser; }
			set { isLargeEraser = value; }
		}

		/// <summary>
		/// Constructors
		/// </summary>
		public Eraser()
		{
			MyType = NordeDorType.Eraser;
			m_IsColor = false;
			m_IsThick = false;
			numPts = 0;
		}

		public Eraser(DPoint sPoint, byte uType, bool isLarge) : base(uType)
		{
			MyType = NordeDorType.Eraser;
			m_IsColor = false;
			m_IsThick = false;
			isLargeEraser = isLarge;

			numPts = 0;
			ptList.Add(sPoint);
			numPts++;
			LastX = sPoint.X;
			LastY = sPoint.Y;
		}

		/// <summary>
		/// Methods used in .NET XML Serialization
		/// </summary>
		/// <returns></returns>
		private string FormatList()
		{
			StringBuilder s = new StringBuilder();
			// Starts at index 1 because the start point goes out through serX and serY; for
			// example, offsets (-3,3) and (-2,0) give "-3,3:-2,0".
			for (int i = 1; i < ptList.Count; i++)
			{
				if (i!=1)
					s.Append(':');
				s.Append(((DPoint)ptList[i]).X);
				s.Append(',');
				s.Append(((DPoint)ptList[i]).Y);
			}

			return s.ToString();
		}
		private void DeformatList(string data)
		{
			string[] temp = data.Split(':');

			// Keeps index 0 for the start point if the text is read before X and Y; serX and serY
			// then overwrite this (0,0) placeholder.
			if (ptList.Count == 0)
				ptList.Add(new DPoint(0,0));

			for (int i=0; i<temp.Length; i++)
			{
				string[] argh = temp[i].Split(',');
				// Each segment must hold two comma-separated integers, or Convert.ToInt32 or the
				// index throws.
				ptList.Add(new DPoint(Convert.ToInt32(argh[0]),Convert.ToInt32(argh[1])));
			}
		}
		private int FormatSPX()
		{
			return ((DPoint)ptList[0]).X;
		}
		private void DeformatSPX(int x)
		{
			// Creates the start point if this is the first value read, with the other coordinate
			// at 0 until its own setter runs.
			if (ptList.Count == 0)
				ptList.Add(new DPoint(x,0));
			else
				((DPoint)ptList[0]).X = x;
		}
		private int FormatSPY()
		{
			return ((DPoint)ptList[0]).Y;
		}
		private void DeformatSPY(int y)
		{
			if (ptList.Count == 0)
				ptList.Add(new DPoint(0,y));
			else
				((DPoint)ptList[0]).Y = y;
		}

		/// <summary>
		/// Public Methods
		/// </summary>
		public void addPoint(DPoint pt)
		{
			// Stores previous minus new: with the last point at (10,10), adding (13,7) stores
			// (-3,3).
			DPoint relativePt = new DPoint(LastX - pt.X, LastY - pt.Y);
			LastX = pt.X;
			LastY = pt.Y;
			ptList.Add(relativePt);
			numPts++;
		}

		public bool Full()
		{
			// Only exact equality with MAXPTS counts as full.
			if (numPts == MAXPTS)
				return true;
			return false;
		}

		public void Update()
		{

			if(ptList.Count != 0)
			{
				//First convert erasers to relative point from absolute where necessary
				int x1 = ((DPoint)ptList[0]).X;
				int y1 = ((DPoint)ptList[0]).Y;
				for(int c = 1; c < ptList.Count; c++)
				{
					int x2 = ((DPoint)ptList[c]).X;
					int y2 = ((DPoint)ptList[c]).Y;
					((DPoint)ptList[c]).X = x1 - x2;
					((DPoint)ptList[c]).Y = y1 - y2;
					x1 = x2;
					y1 = y2;
				}
			}
		}

		public override GraphicsObject Copy()
		{
			// MemberwiseClone would share ptList and its DPoint objects, so the clone gets a new
			// list of copied points.
			Eraser o = (Eraser)this.MemberwiseClone();
			o.ptList = new ArrayList();
			for (int x=0; x<this.ptList.Count; x++)
			{
				o.ptList.Add(((DPoint)ptList[x]).Copy());
			}
			return (GraphicsObject)o;
		}
	}
}

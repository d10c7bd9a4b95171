using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace NordeDor.ElviLio
{
	/// <summary>A serializable value type representation of the
	/// <see cref="System.Drawing.Point"/> structure.</summary>
	[Serializable,XmlRoot("DPNT")]
	public class DPoint : ISerializable
	{
		private int m_X;
		private int m_Y;

        [XmlIgnore]
        public int X
        {
            get { return m_X; }
            set { m_X = value; }
        }

        [XmlIgnore]
        public int Y
        {
            get { return m_Y; }
            set { m_Y = value; }
        }

        [XmlAttribute(AttributeName = "L")]
        public String XY
        {
            // Written as "x:y", for example X=12 and Y=-5 give "12:-5"; the setter below parses
            // this same form.
            get { return m_X + ":" + m_Y; }
            set
            {
                // A value without a colon makes values[1] throw, and a non-numeric part makes
                // Convert.ToInt32 throw; neither is caught here.
                var values = value.Split(':');
                m_X = Convert.ToInt32(values[0]);
                m_Y = Convert.ToInt32(values[1]);
            }
        }
        
        public DPoint()
        {
        }

		/// <summary>Constructs a <see cref="DPoint"/> object.</summary>
		/// <param name="x">An <see cref="int"/> representing the x-coordinate
		/// of the new <see cref="DPoint"/>.</param>
		/// <param name="y">An <see cref="int"/> representing the y-coordinate
		/// of the new <see cref="DPoint"/>.</param>
		public DPoint(int x, int y) 
		{
			m_X = x;  m_Y = y;
		}

		/// <summary>Constructs a <see cref="DPoint"/> from a 
		/// <see cref="SerializationInfo"/>.</summary>
		/// <param name="info">a <see cref="SerializationInfo"/>
		/// containing the data required to reconstruct the 
		/// <see cref="DPoint"/>.</param>
		/// <param name="context">A <see cref="StreamingContext"/>.</param>
		protected DPoint(SerializationInfo info, StreamingContext context) 
		{
			// Entries are matched by name, so unknown names are ignored and a missing X or Y stays
			// 0.
			SerializationInfoEnumerator infoEnumerator = info.GetEnumerator();
			while (infoEnumerator.MoveNext())
			{
				SerializationEntry entry = infoEnumerator.Current;
				switch (entry.Name) 
				{
					case "X":
						m_X = Convert.ToInt32(entry.Value);
						break;
					case "Y":
						m_Y = Convert.ToInt32(entry.Value);
						break;
				}
			}
		}

		/// <summary>Provides populated <see cref="SerializationInfo"/>.</summary>
		/// <param name="info">A populated <see cref="SerializationInfo"/>.</param>
		/// <param name="context">A <see cref="StreamingContext"/>.</param>
		public void GetObjectData(SerializationInfo info, StreamingContext context) 
		{
			// These names must match the cases read by the deserialization constructor.
			info.AddValue("X", m_X);
			info.AddValue("Y", m_Y);
		}

		/// <summary>Gets a copy of the current <see cref="DPoint"/>.</summary>
		/// <returns> A copy of the current <see cref="DPoint"/>.</returns>
		public DPoint Copy()
		{
			// Both fields are ints, so the shallow clone is fully independent of the source.
			return (DPoint) this.MemberwiseClone();
		}

		/// <summary>Assigns the cooridinates of another <see cref="DPoint"/> to this one.</summary>
		/// <param name="p">The <see cref="DPoint"/> to clone the cooridinates from.</param>
		public void Assign(DPoint p)
		{
			// Copies the values only; later changes to p are not seen here.
			m_X = p.X;  m_Y = p.Y;
		}
	}
}

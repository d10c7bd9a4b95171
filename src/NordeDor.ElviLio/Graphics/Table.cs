/*
 * Represents a table graphic that stores only its row and column counts, written as XML
 * attributes. Each constructor sets the counts after the base has been given colour, thickness,
 * user type and the start point, passed twice. Copy returns a shallow clone.
 */
using System;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "TBLE")]
    public class Table : GraphicsObject
    {
        // Member Variables
        private Int32 Rows;
        /// <summary>
        /// The counts are not validated here; any int value, including zero or a negative value, is
        /// stored as given.
        /// </summary>
        private Int32 Cols;

        [XmlAttribute(AttributeName = "NROW")]
        public Int32 NumRows
        {
            get { return Rows; }
            set { Rows = value; }
        }
        [XmlAttribute(AttributeName = "NCOL")]
        public Int32 NumCols
        {
            get { return Cols; }
            set { Cols = value; }
        }

        /// <summary>
        /// Starts at 1 by 1. When XmlSerializer builds the object this way, NROW and NCOL overwrite
        /// the defaults only if those attributes are present.
        /// </summary>
        public Table() : base()
        {
            MyType = NordeDorType.Table;
            NumRows = 1;
            NumCols = 1;
        }
        /// <summary>
        /// This constructor is depricated.  Just to support backwards compatibility.
        /// </summary>
        [Obsolete]
        public Table(Color color, int thickness, Byte uType, DPoint sPoint, Byte nRows, Byte nCols)
            : base(color, thickness, (int)uType, sPoint, sPoint)
        {
            MyType = NordeDorType.Table;
            NumRows = nRows;
            NumCols = nCols;
        }
        [Obsolete]
        public Table(Color color, int thickness, Byte uType, DPoint sPoint, Byte nRows, Byte nCols, int parentWidth, int parentHeight, Guid uniqueID, bool isPriv, int DPI)
            : base(color, thickness, uType, sPoint, sPoint, parentWidth, parentHeight, uniqueID, isPriv, DPI)
        {
            MyType = NordeDorType.Table;
            NumRows = nRows;
            NumCols = nCols;
        }
        /// <summary>
        /// Current constructor: the counts are ints, and the privacy flag and a float DPI go to the
        /// base.
        /// </summary>
        public Table(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, Color color, int thickness, int nRows, int nCols, bool isPriv, float DPI)
            : base (uniqueID, uType, sPoint, sPoint, parentWidth, parentHeight, color, thickness, isPriv, DPI)
        {
            MyType = NordeDorType.Table;
            NumRows = nRows;
            NumCols = nCols;
        }
        public override GraphicsObject Copy()
        {
            // The clone holds its own copy of the counts, since they are value fields.
            return (Table)this.MemberwiseClone();
        }
    }
}

/*
 * Base for drawn items marked Serializable and exchanged as XML. It holds color, thickness, user
 * type, start and end points, parent size, a Guid, a privacy flag, DPI and an audio position. Most
 * values have a typed property marked XmlIgnore for code and a string property bound to a short
 * attribute. The string getters return null for unset or default values, so XmlSerializer omits
 * the attribute, and the setters parse the text back when a document is loaded. Constructors only
 * assign fields, and Copy gives a shallow clone that derived types such as AdvanceAnimation
 * override.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
using NordeDor.Common;
using System.Drawing;


namespace NordeDor.ElviLio.Graphics
{
    /// <summary>
    /// Serializable lets formatters that honor it write every field except those marked
    /// NonSerialized, such as the backing field of Animation.
    /// </summary>
    [Serializable()]
    public abstract class GraphicsObject : NordeDorObject
    {
        #region Protected Variables
            /// <summary>
            /// An unassigned Color is Color.Empty, which kColor treats as unset and does not write.
            /// </summary>
            protected Color m_color;
            protected int m_UserType;
            protected DPoint m_StartPoint;
            protected DPoint m_EndPoint;
            protected int m_thickness;
            protected bool m_isPrivate;
            protected int m_ParentWidth;
            protected int m_ParentHeight;
            protected Guid m_UniqueID;
            /// <summary>
            /// These four flags start true and decide whether color, user type, thickness and
            /// parent size are written; being protected, a derived class can clear them to drop
            /// those attributes.
            /// </summary>
            protected Boolean m_IsColor = true;
            protected Boolean m_IsUType = true;
            protected Boolean m_IsThick = true;
            protected Boolean m_IsPWH = true;
            /// <summary>
            /// -1 stands for no audio position; sAudioPosition writes only values of 0 or more.
            /// </summary>
            protected double m_theTime = -1;
            /// <summary>
            /// 96 is the default DPI: theDPI leaves it out of the XML, and DPI reports it in place
            /// of a stored 0.
            /// </summary>
            protected int m_DPI = 96;
        #endregion

        /// <summary>
        /// The advance-animation step that shows this object, if it has one. Held only in memory.
        /// </summary>
        [XmlIgnore]
        [field: NonSerialized]
        public AdvanceAnimation Animation { get; set; }

        #region Serialized Properties
            /// <summary>
            /// Read-only here; the color is set by a constructor or by kColor while loading.
            /// </summary>
            [XmlIgnore]
            public Color TheColor
            {
                get { return m_color; }
            }
            [XmlAttribute(AttributeName = "CR")]
            public string kColor 
            {
                // Writes the KnownColor name, so Color.Red gives "Red"; an empty color or a
                // cleared m_IsColor yields null and no CR attribute.
                get 
                {
                    //if not using default white
                    if (m_IsColor && !m_color.IsEmpty)
                        return m_color.ToKnownColor().ToString();
                    else
                        return null;
                }
                set 
                {
                    // Color.FromName maps a name such as "Red" back to its known color, so a
                    // written CR value round-trips.
                    m_color = Color.FromName(value);
                }
            }

            [XmlIgnore]
            public int theUserType
            {
                get { return m_UserType; }
            }
            [XmlAttribute(AttributeName = "UT")]
            public string sUserType
            {
                // Unlike color and thickness, the user type is written even when it is 0, as long
                // as m_IsUType is true.
                get 
                {
                    //if not using default incremented usertype
                    if (m_IsUType)
                        return m_UserType.ToString();
                    
                    return null; 
                }
                set 
                { 
                    // Int32.Parse throws FormatException on non-numeric text and
                    // ArgumentNullException on null.
                    m_UserType = Int32.Parse(value); 
                }
            }

            [XmlIgnore]
            public int theThickness
            {
                get { return m_thickness; }
            }
            [XmlAttribute(AttributeName = "TN")]
            public string sThickNess
            {
                // A thickness of 0 counts as unset and is not written, so it reads back as the
                // field default of 0.
                get 
                {
                    //if not using default thickness and it != 0
                    if (m_IsThick && m_thickness != 0)
                        return m_thickness.ToString();
                    
                    return null;
                }
                set 
                {
                    m_thickness = Convert.ToInt32(value);
                }
            }

            [XmlIgnore]
            public DPoint ptStart
            {
                get { return m_StartPoint; }
                set { m_StartPoint = value; }
            }
            [XmlAttribute(AttributeName = "SP")]
            public string spString
            {
                // Points are written as "X:Y", so a start point of (10, 20) gives "10:20"; a null
                // point writes nothing.
                get 
                {
                    //if not null return string
                    if (m_StartPoint != null)
                        return m_StartPoint.X.ToString() + ":" + m_StartPoint.Y.ToString();
                   
                   return null;
                }
                set 
                { 
                    //split value
                    string[] parts = value.Split(':');
                    
                    // An existing point has its X and Y updated, and otherwise a new DPoint is
                    // made; text without a colon, such as "10", throws IndexOutOfRangeException
                    // when parts[1] is read.
                    if (m_StartPoint == null)
                        m_StartPoint = new DPoint(Convert.ToInt32(parts[0]), Convert.ToInt32(parts[1]));
                    else
                    {
                        m_StartPoint.X = Convert.ToInt32(parts[0]);
                        m_StartPoint.Y = Convert.ToInt32(parts[1]);

                    }
                }
            }

            [XmlIgnore]
            public DPoint ptEnd
            {
                get { return m_EndPoint; }
                set { m_EndPoint = value; }
            }
            [XmlAttribute(AttributeName = "EP")]
            public string epString
            {
                get 
                {
                    //if value != null return string
                    if (m_EndPoint != null)
                        return m_EndPoint.X.ToString() + ":" + m_EndPoint.Y.ToString();
                    
                    return null;
                }
                set 
                {
                    //split value
                    string[] parts = value.Split(':');

                    // Parsed the same way as spString: "5:7" sets X to 5 and Y to 7, and any part
                    // after a second colon is ignored.
                    if (m_EndPoint == null)
                        m_EndPoint = new DPoint(Convert.ToInt32(parts[0]), Convert.ToInt32(parts[1]));
                    else
                    {
                        m_EndPoint.X = Convert.ToInt32(parts[0]);
                        m_EndPoint.Y = Convert.ToInt32(parts[1]);

                    }
                }
             
            }

            [XmlAttribute(AttributeName = "PW")]
            public string ParentWidth
            {
                // Width and height are written together whenever m_IsPWH is true, even when they
                // are 0.
                get 
                {
                    //if using defaults return string
                    if (m_IsPWH)
                        return m_ParentWidth.ToString();
                    
                    return null;
                }
                // Convert.ToInt32 turns null into 0 and throws FormatException on non-numeric
                // text; the same holds for ParentHeight.
                set { m_ParentWidth = Convert.ToInt32(value); }
            }
            [XmlIgnore]
            public int pWidth
            {
                get { return m_ParentWidth; }
            }
            [XmlAttribute(AttributeName = "PH")]
            public string ParentHeight
            {
                get 
                {
                    //if using defaults return string
                    if (m_IsPWH)
                        return m_ParentHeight.ToString();

                    return null;
                }
                set { m_ParentHeight = Convert.ToInt32(value); }
            }
            [XmlIgnore]
            public int pHeight
            {
                get { return m_ParentHeight; }
            }
            /// <summary>
            /// Code works with this Guid, while XML carries it only as the UID string.
            /// </summary>
            [XmlIgnore]
            public Guid UniqueID
            {
                get { return m_UniqueID; }
                set { m_UniqueID = value; }
            }

            [XmlAttribute(AttributeName = "UID")]
            public string UID
            {
                // Returns null when the id equals the literal compared here, so XmlSerializer
                // omits UID; any other id is written in hyphenated form.
                get 
                {
                    //if not empty return string
                    if (m_UniqueID != new Guid("{00000000-0000-0000-0000-000000000000}"))
                        return m_UniqueID.ToString();
                    
                    return null; 
                }
                // new Guid throws FormatException on malformed text, which stops loading of this
                // element.
                set { m_UniqueID = new Guid(value); }
            }

            [XmlAttribute(AttributeName = "ISPRI")]
            public string SerIsPrivate
            {
                // Only true is written, as "True"; a missing ISPRI attribute leaves the field
                // false, so the value still round-trips.
                get 
                {
                    //if set to true return string
                    if (m_isPrivate)
                        return m_isPrivate.ToString();
                    
                    return null;
                }
                // Boolean.Parse ignores case and surrounding whitespace, and it throws
                // FormatException for anything other than true or false.
                set { m_isPrivate = Boolean.Parse(value); }
            }

            [XmlIgnore]
            public Boolean isPrivate
            {
                get { return m_isPrivate; }
                set { m_isPrivate = value; }
            }

            [XmlAttribute(AttributeName = "DPI")]
            public string theDPI
            {
                // A DPI of 120 is written as "120", while 96 and 0 are left out.
                get 
                {
                    //if != default and != 0 return string
                    if ((m_DPI != 96) && (m_DPI != 0))
                        return m_DPI.ToString();

                    return null;
                }
                set 
                {
                    // A "0" attribute is ignored, so the field keeps what it held, which is 96 for
                    // a new object.
                    if (Int32.Parse(value) != 0)
                        m_DPI = Int32.Parse(value);
                }
            }

            [XmlIgnore]
            public int DPI
            {
                // A stored 0 can come from a constructor argument or the DPI setter; reading
                // replaces it with 96 and saves that.
                get 
                {
                    //if(dpi==0), then dpi=96(default) and return 96
                    if (m_DPI == 0)
                    {
                        m_DPI = 96;
                        return 96;
                    }
                    else
                       return m_DPI; 
                }
                set { m_DPI = value; }
            }

            /// <summary>
            /// Negative values, including the default of -1, are kept in memory but not written to
            /// XML.
            /// </summary>
            [XmlIgnore]
            public double syncAudioPosition
            {
                get { return m_theTime; }
                set { m_theTime = value; }
            }

            [XmlAttribute(AttributeName = "ATI")]
            public string sAudioPosition
            {
                get 
                {
                    // CompareTo(0) is at least 0 for zero and positive values and -1 for NaN, so
                    // negatives and NaN are left out; 12.5 is written as "12.5" under any current
                    // culture.
                    if (m_theTime.CompareTo(0) >= 0)
                        return m_theTime.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat); 
                    else
                        return null;
                }
                // A comma separator is changed to a period before parsing with the invariant
                // format, so "12,5" is read as 12.5.
                set 
                { 
                    //convert every double delimiter to period, this is hardware specific
                    if (value.Contains(","))
                        value = value.Replace(',', '.');

                    m_theTime = Convert.ToSingle(value, System.Globalization.CultureInfo.InvariantCulture.NumberFormat);
                }
            }

            #endregion

        #region Constructors
        /// <summary>
        /// These Obsolete constructors still run but give callers a warning; like every constructor
        /// here, they only assign fields and leave the rest at their defaults, such as DPI 96,
        /// audio position -1 and all four flags true.
        /// </summary>
        [Obsolete]
        public GraphicsObject(Color color, int thickness, int uType, DPoint sPoint, DPoint ePoint)
            {
                m_color = color;
                m_thickness = thickness;
                m_UserType = uType;
                m_StartPoint = sPoint;
                m_EndPoint = ePoint;
            }

        [Obsolete]
        public GraphicsObject(int uType)
        {
            m_UserType = uType;
        }

        [Obsolete]
        public GraphicsObject(int uType, DPoint sPoint)
        {
            m_UserType = uType;
            m_StartPoint = sPoint;
        }

        [Obsolete]
        public GraphicsObject(int thickness, int uType, DPoint sPoint, Color color)
        {
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_color = color;
        }

        [Obsolete]
        public GraphicsObject(Color color, int thickness, int uType)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
        }

        [Obsolete]
        public GraphicsObject(Color color, int thickness, int uType, DPoint sPoint)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
        }

        /// <summary>
        /// uType arrives as a byte and is widened to int when stored, so values above 255 cannot be
        /// passed through this overload.
        /// </summary>
        [Obsolete]
        public GraphicsObject(Color color, int thickness, byte uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Guid uniqueID, Boolean isPriv, int DPI)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_isPrivate = isPriv;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(Color color, int thickness, byte uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(byte uType, int parentWidth, int parentHeight, Guid uniqueID, Boolean isPriv, int DPI)
        {
            m_UserType = uType;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_isPrivate = isPriv;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(byte uType, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
        {
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(Color color, int thickness, byte uType, DPoint sPoint, int parentWidth, int parentHeight, Guid uniqueID, Boolean isPriv, int DPI)
        {
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_color = color;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_isPrivate = isPriv;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(byte uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
        {
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            UniqueID = uniqueID;
            m_ParentWidth = parentWidth;
            m_ParentHeight = parentHeight;
            m_DPI = DPI;
        }

        [Obsolete]
        public GraphicsObject(byte uType, Guid uniqueID)
        {
            m_UserType = uType;
            UniqueID = uniqueID;
        }

        /// <summary>
        /// Derived classes chain to this parameterless constructor, which they need so that
        /// XmlSerializer can create them; every field keeps its initializer or default.
        /// </summary>
        public GraphicsObject()
        {
        }

        public GraphicsObject(Guid uniqueID)
        {
            UniqueID = uniqueID;
        }

        public GraphicsObject(Guid uniqueID, int uType)
        {
            m_UserType = uType;
            UniqueID = uniqueID;
        }

        /// <summary>
        /// DPI arrives as a float, and Convert.ToInt32 rounds it to the nearest integer with halves
        /// going to the even value: 96.4f gives 96 and 144.5f gives 144.
        /// </summary>
        public GraphicsObject(Guid uniqueID, int uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Color color, int thickness, float DPI)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_DPI = Convert.ToInt32(DPI);
        }

        /// <summary>
        /// Same assignments as the previous overload, plus the privacy flag, which is otherwise
        /// left false.
        /// </summary>
        public GraphicsObject(Guid uniqueID, int uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Color color, int thickness, bool isPriv, float DPI)
        {
            m_color = color;
            m_thickness = thickness;
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_isPrivate = isPriv;
            m_DPI = Convert.ToInt32(DPI);
        }

        /// <summary>
        /// Leaves both points null, so SP and EP are not written until they are set.
        /// </summary>
        public GraphicsObject(Guid uniqueID, int uType, int parentWidth, int parentHeight, bool isPriv, float DPI)
        {
            m_UserType = uType;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_isPrivate = isPriv;
            m_DPI = Convert.ToInt32(DPI);
        }

        public GraphicsObject(Guid uniqueID, int uType, DPoint sPoint, int parentWidth, int parentHeight, float DPI)
        {
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_ParentHeight = parentHeight;
            m_ParentWidth = parentWidth;
            UniqueID = uniqueID;
            m_DPI = Convert.ToInt32(DPI);
        }

        public GraphicsObject(Guid uniqueID, int uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, float DPI)
        {
            m_UserType = uType;
            m_StartPoint = sPoint;
            m_EndPoint = ePoint;
            UniqueID = uniqueID;
            m_ParentWidth = parentWidth;
            m_ParentHeight = parentHeight;
            m_DPI = Convert.ToInt32(DPI);
        }
        #endregion

        /// <summary>
        /// copy Info:    It is necessary to define this function because the XMLSerializer does not recognized the 
        /// variotype object.
        /// </summary>
        /// <returns></returns>
        public virtual GraphicsObject Copy()
        {
            // MemberwiseClone makes a shallow copy: value fields are duplicated, while reference
            // fields, including Animation, point at the same objects as the original.
            return (GraphicsObject)this.MemberwiseClone();
        }

    }
}

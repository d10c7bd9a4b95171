/*
 * Defines the serializable link object for a board: a path string, an optional alias and a tooltip
 * flag, each written to XML under its own short element name. The constructors tag the object as a
 * Link and pass position, size and colour to the base graphics object in different ways. Copy
 * returns a shallow clone.
 */
using System;
using System.IO;
using System.Drawing;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "LINK")]
    public class Link : GraphicsObject
    {
        /// <summary>
        /// Backs the Caption property, which is written to XML as the PATH element, so Caption and
        /// this field always hold the same string.
        /// </summary>
        private String Path;
        private String sAlias;
        /// <summary>
        /// Starts as true, so a Link made by the parameterless constructor, as XmlSerializer does,
        /// shows a tooltip unless a USETT element sets it to false.
        /// </summary>
        private bool bUseTooltip = true;
        [XmlElement(ElementName = "PATH")]
        public String Caption
        {
            get { return Path; }
            set { Path = value; }
        }
        [XmlElement(ElementName = "ALIAS")]
        public String Alias
        {
            get { return sAlias; }
            set { sAlias = value; }
        }
        [XmlElement(ElementName = "USETT")]
        public bool UseTooltip
        {
            get { return bUseTooltip; }
            set { bUseTooltip = value; }
        }
        public Link()
        {
            MyType = NordeDorType.Link;
            // Blue is the default only for this constructor; every other overload takes its colour
            // from the caller.
            m_color = Color.Blue;
        }
        /// <summary>
        /// This constructor is depricated.  Just to support backwards compatibility.
        /// </summary>
        [Obsolete]
        public Link(ref Byte FSize, ref Byte UType, ref DPoint ptLoc, ref String LinkCap, ref String alias, ref Color color, ref bool usetooltip) : base(FSize, UType, ptLoc, color)
        {
            MyType = NordeDorType.Link;
            sAlias = alias;
            Path = LinkCap;
            bUseTooltip = usetooltip;
        }
        [Obsolete]
        public Link(int parentWidth, int parentHeight, Guid uniqueID, ref Byte FSize, ref Byte UType, ref DPoint ptLoc, ref String LinkCap, ref String alias, ref Color color, ref bool usetooltip, bool isPriv, int DPI)
            : base(color, FSize, UType, ptLoc, parentWidth, parentHeight, uniqueID, isPriv, DPI)
        {
            MyType = NordeDorType.Link;
            sAlias = alias;
            Path = LinkCap;
            bUseTooltip = usetooltip;
        }
        public Link(Guid uniqueID, int UType, int parentWidth, int parentHeight, int FSize, DPoint ptLoc, String LinkCap, String alias, Color color, bool usetooltip, bool isPriv, float DPI)
            : base(uniqueID, UType, ptLoc, parentWidth, parentHeight, DPI)
        {
            MyType = NordeDorType.Link;
            // This overload does not pass size or colour to the base, so it stores FSize as the
            // thickness and sets m_IsColor so the given colour is used.
            m_thickness = FSize;
            m_IsColor = true;
            m_color = color;
            sAlias = alias;
            Path = LinkCap;
            bUseTooltip = usetooltip;
        }
        public override GraphicsObject Copy()
        {
            // The clone shares every reference-type field with this Link; strings are immutable,
            // so that is enough for an independent copy here.
            return (Link)this.MemberwiseClone();
        }
    }
}

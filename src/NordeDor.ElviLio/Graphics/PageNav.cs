/*
 * Holds a navigation marker that names a target page by GUID and a navigation kind, both
 * serialized as XML elements.
 */
using System;
using NordeDor.ElviLio;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "PGNAV")]
    public class PageNav : GraphicsObject
    {
        [XmlElement(ElementName = "PGGUID")]
        public Guid pageGUID;
        [XmlElement(ElementName = "TYPE")]
        public Int16 navType;
        /// <summary>
        /// Read-only, so XmlSerializer does not write it; only PGGUID and TYPE carry the target.
        /// </summary>
        public String PageID { get { return pageGUID.ToString(); } }
        public PageNav()
        {
            MyType = NordeDorType.PageNav;
        }
        /// <summary>
        /// The base receives only the unique ID; the target GUID and kind are stored here.
        /// </summary>
        public PageNav(Guid uniqueID, Guid numToNavigate, Int16 typeOfNav)
            : base (uniqueID)
        {
            pageGUID = numToNavigate;
            this.navType = typeOfNav;
            MyType = NordeDorType.PageNav;
        }
        public override GraphicsObject Copy()
        {
            return (PageNav)this.MemberwiseClone();
        }
    }
}

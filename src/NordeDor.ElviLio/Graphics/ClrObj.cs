/*
 * Graphics record serialized under the XML root CEOB that holds a list of EditDet entries. Every
 * constructor turns off the inherited thickness, color and PWH flags and sets the type tag. A list
 * of animations can be kept in memory for undo, but it is left out of the XML.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Graphics
{
   
    [XmlRoot("CEOB")]
    public class ClrObj : GraphicsObject
    {
        private List<EditDet> _DelList = new List<EditDet>();

        [XmlArray(ElementName = "CDELI")]
        [XmlArrayItem(typeof(EditDet), ElementName = "EDDE")]
        public List<EditDet> EditList
        {
            get { return _DelList; }
            set { _DelList = value; }
        }

        public ClrObj()
            : base()
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.ClrObj;
        }

        [Obsolete]
        public ClrObj(byte uType, Guid uniqueID) : base(uType, uniqueID)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.ClrObj;
        }
        public ClrObj(Guid uniqueID, int uType) : base(uniqueID, uType)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.ClrObj;
        }
        /// <summary>
        /// MemberwiseClone makes a shallow copy, so the clone shares the EditList and saved
        /// animation list instances with the original, and changing either list's contents shows in
        /// both.
        /// </summary>
        public override GraphicsObject Copy()
        {
            return (ClrObj)MemberwiseClone();
        }

        private List<Animation> m_savedAnimationListForUndo;
        /// <summary>
        /// XmlIgnore keeps this list out of serialized output, so after deserialization it is null
        /// until code assigns it.
        /// </summary>
        [XmlIgnore]
        public List<Animation> SavedAnimationListForUndo
        {
            get { return m_savedAnimationListForUndo; }
            set { m_savedAnimationListForUndo = value; }
        }
    }
}

/*
 * Graphics record serialized under the XML root DEOB that carries a list of EditDet entries and a
 * flag written as the IG attribute. Each constructor turns off the inherited thickness, color and
 * PWH flags and sets the type tag. An animation list for undo lives only in memory.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Graphics
{
    

    [XmlRoot("DEOB")]
    public class DelObj : GraphicsObject
    {
        /// <summary>
        /// The list starts out empty rather than null, so a newly built object can take entries at
        /// once; the setter accepts any list, including null.
        /// </summary>
        private List<EditDet> _DelList = new List<EditDet>();

        [XmlArray(ElementName = "DELI")]
        [XmlArrayItem(typeof(EditDet), ElementName = "EDDE")]
        public List<EditDet> EditList
        {
            get { return _DelList; }
            set { _DelList = value; }
        }

        bool m_ignoreStartIndex;
        [XmlAttribute(AttributeName = "IG")]
        public bool ignoreStartIndex
        {
            get { return m_ignoreStartIndex; }
            set { m_ignoreStartIndex = value; }
        }

        public DelObj() : base()
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.DelObj;
        }

        [Obsolete]
        public DelObj(byte uType, Guid uniqueID) : base(uType, uniqueID)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.DelObj;
        }
        public DelObj(Guid uniqueID, int uType) : base(uniqueID, uType)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.DelObj;
        }

        /// <summary>
        /// Shallow copy: the clone shares EditList and SavedAnimationListForUndo with the original,
        /// so changes to either list's contents show in both.
        /// </summary>
        public override GraphicsObject Copy()
        {
            return (DelObj)MemberwiseClone();
        }

        private List<Animation> m_savedAnimationListForUndo;
        /// <summary>
        /// Not serialized, so after deserialization this is null until code assigns it.
        /// </summary>
        [XmlIgnore]
        public List<Animation> SavedAnimationListForUndo
        {
            get { return m_savedAnimationListForUndo; }
            set { m_savedAnimationListForUndo = value; }
        }
    }

    
}

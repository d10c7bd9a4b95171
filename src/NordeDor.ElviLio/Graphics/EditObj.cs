/*
 * Graphics record serialized under the XML root EDOB that holds a list of EditDet entries, a
 * removable flag and a start index, plus an animation list kept in memory for undo. Every
 * constructor clears the inherited thickness and color flags and sets the type tag. The
 * constructors that take a removable flag also clear the PWH flag, while the point-based ones
 * leave it as the base constructor set it.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot("EDOB")]
    public class EditObj : GraphicsObject
    {
        private List<EditDet> _EditList = new List<EditDet>();

        [XmlArray(ElementName = "EDLI")]
        [XmlArrayItem(typeof(EditDet), ElementName = "EDDE")]
        public List<EditDet> EditList
        {
            get { return _EditList; }
            set { _EditList = value; }
        }

        bool m_IsRemovable;
        [XmlAttribute(AttributeName = "ISREM")]
        public bool isRemovable
        {
            get { return m_IsRemovable; }
            set { m_IsRemovable = value; }
        }

        int m_startIndex;
        [XmlAttribute(AttributeName = "STI")]
        public String StrIndex
        {
            // An index of zero writes no STI attribute. On read, System.Convert maps a null value
            // to 0, and text that is not an integer is caught, which keeps the previous index.
            get { if (m_startIndex == 0) return null; return m_startIndex.ToString(); }
            set
            {
                try
                {
                    m_startIndex = Convert.ToInt32(value);
                }
                catch (Exception e)
                {
                    String message = e.Message;
                }
            }
        }

        [XmlIgnore]
        public int StartIndex
        {
            get { return m_startIndex; }
            set { m_startIndex = value; }
        }

        public EditObj()
            : base()
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.MyType = NordeDorType.EditObj;
        }

        [Obsolete]
        public EditObj(byte uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, Guid uniqueID, int DPI)
            : base(uType, sPoint, ePoint, parentWidth, parentHeight, uniqueID, DPI)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.MyType = NordeDorType.EditObj;
        }

        [Obsolete]
        public EditObj(byte uType, Guid uniqueID, bool removable)
            : base(uType, uniqueID)
        {
            m_IsRemovable = removable;
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.EditObj;
        }
        public EditObj(Guid uniqueID, int uType, DPoint sPoint, DPoint ePoint, int parentWidth, int parentHeight, float DPI)
            : base(uniqueID,uType, sPoint, ePoint, parentWidth, parentHeight, DPI)
        {
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.MyType = NordeDorType.EditObj;
        }

        public EditObj(Guid uniqueID, int uType, bool removable)
            : base(uniqueID)
        {
            // The base constructor here takes only the ID, so the user type is written straight
            // into the inherited field afterwards.
            base.m_UserType = uType;
            m_IsRemovable = removable;
            this.m_IsThick = false;
            this.m_IsColor = false;
            this.m_IsPWH = false;
            this.MyType = NordeDorType.EditObj;
        }

        public override GraphicsObject Copy()
        {
            // Shallow copy: the clone shares EditList and the saved animation list with the
            // original.
            return (EditObj)MemberwiseClone();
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

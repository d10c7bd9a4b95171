/*
 * Holds a placeholder object marked with an undo type and an in-memory list of animations. The
 * constructor clears the colour, user-type, thickness and PWH flags, so none of those values apply
 * to it.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "UNDOANI")]
    public class UndoAnimation : GraphicsObject
    {
        /// <summary>
        /// Not serialized, and left null by the constructor until a caller assigns a list.
        /// </summary>
        [XmlIgnore]
        public List<Animation> AnimationList { get; set; }
        public UndoAnimation()
        {
            m_IsColor = false;
            m_IsUType = false;
            m_IsThick = false;
            m_IsPWH = false;
            MyType = NordeDorType.UndoPlaceHolder_Animation;
        }
    }
}

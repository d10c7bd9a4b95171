/*
 * Marks an animation step on a page as an ADVANI element with a PAGE number and an ANI identifier
 * string. The identifier starts as an empty string rather than null, so ANI is written even before
 * it is set. Copy returns a shallow clone typed as this class.
 */
using System;
using NordeDor.Common;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Drawing;

namespace NordeDor.ElviLio.Graphics
{
    [XmlRoot(ElementName = "ADVANI")]
    public class AdvanceAnimation : GraphicsObject
    {
        private Int32 _pageNum;
        private String _AnimGuid = "";

        public AdvanceAnimation()
        {
            MyType = NordeDorType.AdvanceAnimation;
        }

        public override GraphicsObject Copy()
        {
            return (AdvanceAnimation )this.MemberwiseClone();
        }

        [XmlAttribute(AttributeName = "PAGE")]
        public Int32 PageNumber
        {
            get { return _pageNum; }
            set { _pageNum = value; }
        }

        [XmlAttribute(AttributeName="ANI")]
        public String AnimationGuid
        {
            get { return _AnimGuid; }
            set { _AnimGuid = value; }
        }
    }
}

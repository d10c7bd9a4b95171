/*
 * Carries one page number in an XML command with root INPB; both constructors set MyType to
 * NordeDorType.InsertNewPanelBefore.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "INPB")]
    public class InsertNewPageBefore : CommandsObject
    {
        /// <summary>
        /// Public field serialized as attribute PNUM; it is 0 after the parameterless constructor
        /// until set.
        /// </summary>
        [XmlAttribute(AttributeName = "PNUM")]
        public int PageNo;

        public InsertNewPageBefore()
        {
            MyType = NordeDorType.InsertNewPanelBefore;
        }

        public InsertNewPageBefore(int pageNum)
        {
            PageNo = pageNum;
            MyType = NordeDorType.InsertNewPanelBefore;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

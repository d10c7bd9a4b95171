/*
 * Sends one boolean setting as an XML command with root PBRWS. The private field Setting reaches
 * XmlSerializer as attribute SET through theSetting and defaults to false.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "PBRWS")]
    public class PartBrowse : CommandsObject
    {
        private bool Setting = false;

        [XmlAttribute(AttributeName = "SET")]
        public bool  theSetting 
        {
            get
            {
                return this.Setting;
            }
            set
            {
                this.Setting = value;
            }
        }

        public PartBrowse()
        {
            MyType = NordeDorType.PartBrowse;
        }

        public PartBrowse(bool theSetting)
        {
            MyType = NordeDorType.PartBrowse;
            this.Setting = theSetting;
        }

        /// <summary>
        /// The only state is a bool, so the shallow copy is independent of the original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

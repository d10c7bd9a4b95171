/*
 * Sends one Running flag under XML root MEDCLS. The public field has no attribute mapping, so
 * XmlSerializer writes it as a child element.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "MEDCLS")]
    public class MediaClosed : CommandsObject
    {
        public bool Running = false;

        public MediaClosed()
        {
            MyType = NordeDorType.MediaClosed;
        }

        public MediaClosed(bool doEnable)
        {
            MyType = NordeDorType.MediaClosed;
            Running = doEnable;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

/*
 * Carries no data of its own: its XML root MEDLTST and its MyType are the whole message.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "MEDLTST")]
    public class MediaLateStart : CommandsObject
    {
        public MediaLateStart()
        {
            MyType = NordeDorType.MediaLateStart;
        }

        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

/*
 * A parameterless command that serializes as a bare SHOWMC element; setting its type tag is all it
 * does, and Copy clones it memberwise.
 */
using System.Security;
using System.Runtime;
using System.Xml.Serialization;
using NordeDor.ElviLio.Controls;


namespace NordeDor.ElviLio.Commands
{
    [XmlRoot(ElementName = "SHOWMC")]
	public class ShowMC : CommandsObject
	{
        public ShowMC()
        {
            MyType = NordeDorType.ShowMC;
        }

        public override CommandsObject Copy()
        {
            return (ShowMC)MemberwiseClone();
        }
        
	}
}

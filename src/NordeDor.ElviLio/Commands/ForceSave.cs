using NordeDor.Common;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// A command with no payload. Only the element name and MyType tell the receiver to save.
    /// </summary>
    [XmlRoot(ElementName = "FSAVE")]
    public class ForceSave : CommandsObject
    {
        /// <summary>
        /// 
        /// Gives Us:
        ///     ( MyType = NordeDorType.ForceSave; )
        /// 
        /// </summary>
        public ForceSave()
        {
            MyType = NordeDorType.ForceSave;
        }

        /// <summary>
        /// 
        /// Function required due to how the Serializer works.
        /// Serializer does not know about inherited types, so create a new item and
        /// send it back. 
        /// 
        /// </summary>
        /// <returns></returns>
        public override CommandsObject Copy()
        {
            // There are no own fields, so only the base state is copied.
            return (ForceSave)this.MemberwiseClone();
        }
    }
}

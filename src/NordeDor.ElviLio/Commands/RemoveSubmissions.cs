/*
 * Carries a list of submission Guids as an XML command with root RMVSUB, in array IDS with UID
 * items.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "RMVSUB")]
    public class RemoveSubmissions : CommandsObject
    {
        [XmlArray("IDS"), XmlArrayItem(typeof(System.Guid), ElementName = "UID")]
        public List<Guid> IDs;

        /// <summary>
        /// Leaves IDs null; only the list constructor creates the list, copying the given ids into
        /// it.
        /// </summary>
        public RemoveSubmissions()
        {
            MyType = NordeDorType.RemoveSubmissions;
        }

        public RemoveSubmissions(List<Guid> IDs)
        {
            MyType = NordeDorType.RemoveSubmissions;
            this.IDs = new List<Guid>();
            this.IDs.AddRange(IDs);
        }

        /// <summary>
        /// Shallow copy: the clone shares the IDs list with the original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

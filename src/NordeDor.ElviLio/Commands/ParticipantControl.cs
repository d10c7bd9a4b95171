/*
 * Carries a list of user id strings as an XML command with root CNTL, in array ULST with UID
 * items.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "CNTL")]
    public class ParticipantControl : CommandsObject
    {
        private List<string> uList = new List<string>();

        [XmlArray("ULST"), XmlArrayItem(typeof(string), ElementName = "UID")]
        public List<string> userList
        {
            get
            {
                return this.uList;
            }
            set
            {
                this.uList = value;
            }
        }

        public ParticipantControl()
        {
            MyType = NordeDorType.ParticipantControl;
        }

        /// <summary>
        /// Copies the ids into the command's own list; a null list makes AddRange throw.
        /// </summary>
        public ParticipantControl(List<string> u)
        {
            MyType = NordeDorType.ParticipantControl;
            uList.AddRange(u);
        }

        /// <summary>
        /// Returns the same list instance as userList, not a copy, so changes made through it alter
        /// the command.
        /// </summary>
        public List<string> GetUCList()
        {
            return uList;
        }

        /// <summary>
        /// The shallow clone shares uList with the original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

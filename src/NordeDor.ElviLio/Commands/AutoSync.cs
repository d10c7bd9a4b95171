/*
 * Carries two flags, auto-sync and lock, as an XML command with root ASNC and attributes AS and
 * LK; both are false by default.
 */
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    [System.Xml.Serialization.XmlRoot(ElementName = "ASNC")]
    public class AutoSync : CommandsObject
    {
        private bool m_ASync = false;

        private bool m_Lock = false;

        [XmlAttribute(AttributeName = "AS")]
        public bool ASync
        {
            get
            {
                return this.m_ASync;
            }
            set
            {
                this.m_ASync = value;
            }
        }

        [XmlAttribute(AttributeName = "LK")]
        public bool Lock
        {
            get
            {
                return this.m_Lock;
            }
            set
            {
                this.m_Lock = value;
            }
        }

        public AutoSync()
        {
            MyType = NordeDorType.AutoSync;
        }

        public AutoSync(bool isSync)
        {
            MyType = NordeDorType.AutoSync;
            m_ASync = isSync;
        }

        /// <summary>
        /// Chains to the one-flag constructor, so MyType and ASync are set there before Lock is
        /// assigned.
        /// </summary>
        public AutoSync(bool isSync, bool isLock) :
            this(isSync)
        {
            m_Lock = isLock;
        }

        /// <summary>
        /// Both fields are bools, so the shallow MemberwiseClone copy shares no state with the
        /// original.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

using System;
using System.Collections.Generic;
using NordeDor.Common;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// Command that works only when the Instructor is teaching, and not sharing someone elses pools.
    /// Puts Participants in a group will comminicate only with eachother.
    /// </summary>
    [XmlRoot(ElementName = "JGP")]
    public class GroupMode : CommandsObject
    {

        /// <summary>
        /// Three parallel lists of GroupList items, written as GLST/GRP, UIDS/UID and UNMS/UNM.
        /// </summary>
        private List<GroupList> m_al;
        private List<GroupList> m_userIds;
        private List<GroupList> m_fullNames;
        private Boolean m_partCanView;

        public GroupMode()
        {
            MyType = NordeDorType.GroupMode;
            m_al = new List<GroupList>();
            m_userIds = new List<GroupList>();
            m_fullNames = new List<GroupList>();
        }

        /// <summary>
        /// Only GroupListAL is set here. UserIDs and FullNames stay null and are left out when
        /// serialized.
        /// </summary>
        public GroupMode(List<GroupList> u)
        {
            MyType = NordeDorType.GroupMode;
            GroupListAL = u;
        }

        /// <summary>
        /// gets or sets the arrayList
        /// </summary>
        [XmlArrayItem(typeof(GroupList), ElementName = "GRP")]
        [XmlArray(ElementName = "GLST")]
        public List<GroupList> GroupListAL
        {
            get { return m_al; }
            set { m_al = value; }
        }

        [XmlArray(ElementName="UIDS")]
        [XmlArrayItem(typeof(GroupList), ElementName="UID")]
        public List<GroupList> UserIDs
        {
            get { return m_userIds; }
            set { m_userIds = value; }
        }

        [XmlArrayItem(typeof(GroupList), ElementName="UNM")]
        [XmlArray(ElementName="UNMS")]
        public List<GroupList> FullNames
        {
            get { return m_fullNames; }
            set { m_fullNames = value; }
        }

        /// <summary>
        /// gets or sets the boolean indicating if the participants can view the list of other members, default: false
        /// </summary>
        [XmlAttribute(AttributeName = "CV")]
        public Boolean ParticipantsCanViewList
        {
            get { return m_partCanView; }
            set { m_partCanView = value; }
        }

        /// <summary>
        /// function required due to how the Serializer works,
        /// Serializer doesn't know about inherited types, so create a new item and send it back
        /// </summary>
        /// <returns></returns>
        public override CommandsObject Copy()
        {
            // A shallow clone, so the copy shares the same list objects and changes to one show in
            // both.
            return (GroupMode)this.MemberwiseClone();
        }
    }
}

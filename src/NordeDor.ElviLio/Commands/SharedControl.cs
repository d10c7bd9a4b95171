using System;
using NordeDor.Common;
using System.Xml.Serialization;


namespace NordeDor.ElviLio.Commands
{
    [XmlRoot(ElementName = "SC")]
    public class SharedControl : CommandsObject
    {
        private int m_groupType;
        /// <summary>
        /// Starts empty, so with no user the UID attribute is left out.
        /// </summary>
        private string m_uid = string.Empty;

        /// <summary>
        /// 
        /// Constructor Gives Us Nothing.
        /// 
        /// </summary>
        public SharedControl()
        {
            MyType = NordeDorType.SharedControl;
        }

        /// <summary>
        /// 
        /// Constructor Gives:
        /// 
        ///     - UserID
        ///     
        /// </summary>
        /// <param name="userid"></param>
        public SharedControl(string userid)
        {
            m_uid = userid;
            // 0 is the group type used when no group is given.
            m_groupType = 0;
            MyType = NordeDorType.SharedControl;
        }

        /// <summary>
        /// 
        /// Constructor Gives:
        /// 
        ///     - UserID
        ///     - groupid
        /// 
        /// </summary>
        /// <param name="userid"></param>
        /// <param name="groupid"></param>
        public SharedControl(string userid, int groupid)
        {
            m_uid = userid;
            m_groupType = groupid;
            MyType = NordeDorType.SharedControl;
        }

        /// <summary>
        /// 
        /// Gives us:       (Setting)
        ///         UserID Value.
        ///         
        /// ex-    UID in e-mail form, but can also be ALL for all the teachers.
        ///         <SC UID = "ALL" />
        ///         
        /// </summary>
        [XmlAttribute(AttributeName = "UID")]
        public string userID
        {
            get 
            {
                // A blank or whitespace-only ID is left out of the XML. A null m_uid, from the
                // setter or a constructor, throws NullReferenceException at Trim.
                if (m_uid.Trim() == string.Empty)
                    return null;
                else
                    return m_uid; 
            }
            set { m_uid = value; }
        }

        /// <summary>
        /// 
        /// Gives us: ( Setting ) 
        ///         GroupType Value
        /// 
        /// </summary>
        [XmlAttribute(AttributeName = "GT")]
        public int GroupType
        {
            get { return m_groupType; }
            set { m_groupType = value; }
        }

        public override CommandsObject Copy()
        {
            return (SharedControl)this.MemberwiseClone();
        }
    }
}

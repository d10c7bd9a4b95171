/*
 * Carries answer-management data as one XML-serializable command. It is either a request naming
 * users and page numbers, or one user's received pages, plus moderator, destination, anonymity,
 * group and submission date. Every constructor sets MyType to NordeDorType.AnswerManagement. The
 * parameterless one lets XmlSerializer fill the properties from short names such as SUID, ULST and
 * REQS. The three lists start empty, and the constructors copy the passed lists into them, so
 * later changes to a caller's list do not reach the command.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Generic;
using NordeDor.ElviLio.Controls;

namespace NordeDor.ElviLio.Commands
{
    [Serializable()]
    [System.Xml.Serialization.XmlRoot(ElementName = "AMAN")]
    public class AManagement : CommandsObject
    {
        private List<string> _uList = new List<string>();

        private List<int> _pList = new List<int>();

        private List<Page> _pDataList = new List<Page>();

        private string _userID;

        private string _userName;

        /// <summary>
        /// Stays Guid.Empty unless it is set, or unless the constructor that takes both pages and
        /// page numbers gives it a fresh Guid.
        /// </summary>
        private Guid m_SubmissionID = Guid.Empty;

        private string m_ModeratorID;

        private string _destNbName;

        private bool m_IsAnonymous;

        private int m_GroupNum;

        private string m_SubmitDate;

        [XmlAttribute(AttributeName = "Type")]
        public AnsType AnswerType;

        [XmlAttribute(AttributeName = "DNBN")]
        public string DestinationNbName
        {
            get
            {
                return this._destNbName;
            }
            set
            {
                this._destNbName = value;
            }
        }

        [XmlAttribute(AttributeName = "SUID")]
        public Guid SubmissionID
        {
            get
            {
                return this.m_SubmissionID;
            }
            set
            {
                this.m_SubmissionID = value;
            }
        }

        /// <summary>
        /// The getter returns the live list, so callers that add to it change this command; the
        /// setter replaces the list instance.
        /// </summary>
        [XmlArray("ULST"), XmlArrayItem(typeof(string), ElementName = "USER")]
        public List<string> UserList
        {
            get
            {
                return this._uList;
            }
            set
            {
                this._uList = value;
            }
        }

        [XmlArray("REQS"), XmlArrayItem(typeof(System.Int32), ElementName = "PNUM")]
        public List<int> RequestedPages
        {
            get
            {
                return this._pList;
            }
            set
            {
                this._pList = value;
            }
        }

        [XmlArray("RECP"), XmlArrayItem(typeof(Page), ElementName = "PAGE")]
        public List<Page> ReceivedPages
        {
            get
            {
                return this._pDataList;
            }
            set
            {
                this._pDataList = value;
            }
        }

        [XmlAttribute(AttributeName = "USER")]
        public string User
        {
            get
            {
                return this._userID;
            }
            set
            {
                this._userID = value;
            }
        }

        [XmlAttribute(AttributeName = "UNME")]
        public string UserName
        {
            get
            {
                return this._userName;
            }
            set
            {
                this._userName = value;
            }
        }

        [XmlAttribute(AttributeName = "MOID")]
        public string ModeratorID
        {
            get
            {
                return this.m_ModeratorID;
            }
            set
            {
                this.m_ModeratorID = value;
            }
        }

        [XmlAttribute(AttributeName = "ANMS")]
        public bool IsAnonymous
        {
            get
            {
                return this.m_IsAnonymous;
            }
            set
            {
                this.m_IsAnonymous = value;
            }
        }

        [XmlAttribute(AttributeName = "GRP")]
        public int GroupNum
        {
            get
            {
                return this.m_GroupNum;
            }
            set
            {
                this.m_GroupNum = value;
            }
        }

        /// <summary>
        /// Derived only from GroupNum and not serialized. GroupNum 3 gives true, while 0 or any
        /// negative value gives false.
        /// </summary>
        [XmlIgnore()]
        public bool IsGroupAnswer
        {
            get
            {
                return m_GroupNum > 0;
            }
        }

        /// <summary>
        /// Goes through the same string field as XMLSubmitDate. Setting stores DateTime.ToString()
        /// in the current culture, and getting parses it back with DateTime.Parse, which throws
        /// while the field is still null.
        /// </summary>
        [XmlIgnore()]
        public DateTime SubmitDate
        {
            get
            {
                return DateTime.Parse(this.m_SubmitDate);
            }
            set
            {
                this.m_SubmitDate = value.ToString();
            }
        }

        /// <summary>
        /// Exposes the stored text to XML as SDATE without parsing, so the date is read back
        /// exactly as written.
        /// </summary>
        [XmlAttribute(AttributeName = "SDATE")]
        public string XMLSubmitDate
        {
            get
            {
                return this.m_SubmitDate;
            }
            set
            {
                this.m_SubmitDate = value;
            }
        }

        public AManagement()
        {
            this.MyType = NordeDorType.AnswerManagement;
        }

        /// <summary>
        /// Builds the request form with user ids and requested page numbers; AddRange throws if
        /// either list is null.
        /// </summary>
        public AManagement(AnsType theType, List<string> uList, List<int> pList, string mNodeID, string destNbName, bool isAnnonymous)
        {
            this.MyType = NordeDorType.AnswerManagement;
            this.AnswerType = theType;
            this._uList.AddRange(uList);
            this._pList.AddRange(pList);
            this.m_ModeratorID = mNodeID;
            this._destNbName = destNbName;
            this.m_IsAnonymous = isAnnonymous;
        }

        /// <summary>
        /// Builds the reply form for one user with that user's pages; SubmissionID stays Guid.Empty
        /// here.
        /// </summary>
        public AManagement(AnsType theType, string uID, string uName, List<Page> pList, string mNodeID, string destNbName, bool isAnnonymous)
        {
            this.MyType = NordeDorType.AnswerManagement;
            this.AnswerType = theType;
            this._userID = uID;
            this._userName = uName;
            this._pDataList.AddRange(pList);
            this.m_ModeratorID = mNodeID;
            this._destNbName = destNbName;
            this.m_IsAnonymous = isAnnonymous;
        }

        /// <summary>
        /// Leaves moderator, destination and anonymity at their defaults and stamps a new
        /// SubmissionID, so each command built here gets its own identity.
        /// </summary>
        public AManagement(AnsType theType, string uID, string uName, List<Page> pList, List<int> pageNumList)
        {
            this.MyType = NordeDorType.AnswerManagement;
            this.AnswerType = theType;
            this._userID = uID;
            this._userName = uName;
            this._pDataList.AddRange(pList);
            this._pList.AddRange(pageNumList);
            this.m_SubmissionID = Guid.NewGuid();
        }

        /// <summary>
        /// MemberwiseClone makes a shallow copy: the clone shares the three list instances, so
        /// adding to UserList on one is seen by the other.
        /// </summary>
        public override CommandsObject Copy()
        {
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}

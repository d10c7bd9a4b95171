/*
 * A single message type that carries several kinds of status change, told apart by UpType. Each
 * constructor fills only the fields its kind needs and leaves the rest at their defaults. A user
 * update carries a StatusObject. Joining and leaving carry the user's identity, and joining also
 * carries an on-task status. AvailableStatuses carries the list of statuses, and OnTask carries an
 * OnTaskStatusObject. Identity is written as the FN, LN, NID and UID attributes. The payloads
 * become the STAT, ASTAT and OTSTAT child elements.
 */
using System;
using System.Security;
using System.Xml;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
	[XmlRoot(ElementName="STATUP")]
	public class StatusUpdate : CommandsObject
	{
        #region Private Members
        /// <summary>
        /// The identity fields start as empty values rather than null, so the kinds that never set
        /// identity still produce defined attribute values.
        /// </summary>
        private Guid gNodeID = Guid.Empty;
        private string sUserID = string.Empty;
        private string sFirstName = string.Empty;
        private string sLastName=string.Empty;
        private StatusObject soStatus;
        private OnTaskStatusObject onTaskStatus;
        private UpdateType upType;
        private AvailableStatuses aStat;
        #endregion
        public StatusUpdate()
		{
            MyType = NordeDorType.StatusUpdate;
        }
        /// <summary>
        /// The last name comes before the first name in this parameter list.
        /// </summary>
        public StatusUpdate(string UserID, Guid NodeID, StatusObject status, string lname, string fname)
		{
			sUserID=UserID;
			gNodeID=NodeID;
			soStatus=status;
			upType=UpdateType.UserUpdate;
			sFirstName=fname;
			sLastName=lname;
            MyType = NordeDorType.StatusUpdate;
        }
        public StatusUpdate(string UserID, Guid NodeID, bool LeavingClass,string lname, string fname, bool onTask)
        {
            sUserID = UserID;
            gNodeID = NodeID;
            sFirstName = fname;
            sLastName = lname;
            // Leaving sets no on-task status. Joining creates one and passes the same onTask value
            // for both of its flag arguments.
            if (LeavingClass)
            {
                upType = UpdateType.LeavingClass;
            }
            else
            {
                upType = UpdateType.JoiningClass;
                OnTaskStatus = new OnTaskStatusObject(UserID, onTask, onTask);
            }

            MyType = NordeDorType.StatusUpdate;
        }
        /// <summary>
        /// Only the status list and its kind are set; the identity fields stay empty.
        /// </summary>
        public StatusUpdate(AvailableStatuses statuses)
        {
            aStat = statuses;
            upType = UpdateType.AvailableStatuses;
            MyType = NordeDorType.StatusUpdate;
        }
        /// <summary>
        /// Only the kind is set; every payload stays null, and XmlSerializer omits null child
        /// elements.
        /// </summary>
        public StatusUpdate(UpdateType uType)
        {
            upType = uType;
            MyType = NordeDorType.StatusUpdate;
        }
        public StatusUpdate(string UserID, Guid NodeID, OnTaskStatusObject otStatus, string lname, string fname)
        {
            sUserID = UserID;
            gNodeID = NodeID;
            onTaskStatus = otStatus;
            // This goes through the UpType property, which writes the same upType field the other
            // constructors set directly.
            UpType = UpdateType.OnTask;
            sFirstName = fname;
            sLastName = lname;
            MyType = NordeDorType.StatusUpdate;
        }

		#region public properties
        [XmlAttribute(AttributeName="FN")]
        public string FirstName
        {
            get {return sFirstName;}
            set {sFirstName=value;}
        }
        [XmlAttribute(AttributeName="LN")]
        public string LastName
        {
            get {return sLastName;}
            set {sLastName=value;}
        }
        [XmlAttribute(AttributeName="NID")]
        public Guid UserNodeID
        {
            get{return gNodeID;}
            set{gNodeID=value;}
        }
        [XmlAttribute(AttributeName="UID")]
        public string UserID
        {
            get
            {
                return sUserID;
            }
            set
            {
                sUserID=value;
            }
        }
        [XmlElement(typeof(StatusObject), ElementName="STAT")]
        public StatusObject Status
        {
            get {return soStatus;}
            set {soStatus=value;}
        }		
		[XmlAttribute(AttributeName="UPTYPE")]
		public UpdateType UpType
		{
			get {return upType;}
			set {upType=value;}
		}
        [XmlElement(typeof(AvailableStatuses), ElementName = "ASTAT")]
        public AvailableStatuses AvailStat
        {
            get {return aStat;}
            set {aStat=value;}
        }
        [XmlElement(typeof(OnTaskStatusObject), ElementName = "OTSTAT")]
        public OnTaskStatusObject OnTaskStatus
        {
            get { return onTaskStatus; }
            set { onTaskStatus = value; }
        }
		#endregion
	}

}

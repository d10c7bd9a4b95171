/*
 * Holds a serializable snapshot of a monitor's state: identity, communication settings,
 * restriction flags, current rules and the last errors seen. Each class is marked as a data
 * contract and exposes its data as DataMember properties, so a data contract serializer carries
 * them as one object graph rooted at MonitorStateSnapshot. Every DateTime property keeps a backing
 * field that starts at MonitorStateSnapshot.MinDate, and its setter swaps DateTime.MinValue for
 * that value, so assignments through these properties never store MinValue. MinDate is computed
 * once in the static constructor, which runs before any field initializer or nested class reads
 * it.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace NordeDor.ElviLio
{
    /// <summary>
    /// Only members tagged DataMember are serialized; the static MinDate is not part of the
    /// contract.
    /// </summary>
    [DataContract]
    public class MonitorStateSnapshot
    {
        /// <summary>
        /// Creates the three nested objects callers can fill straight away; LastCommError and the
        /// three locking-failure properties stay null until assigned.
        /// </summary>
        public MonitorStateSnapshot()
        {
            LastError = new MonitorStateLastError();
            CommunicationSettings = new MonitorStateCommSettings();
            CurrentState = new MonitorStateCurrentState();
        }

        #region Initialization
        [DataMember]
        public MonitorStateCommSettings CommunicationSettings { get; set; }
        [DataMember]
        public MonitorStateCommunicationError LastCommError { get; set; }
        [DataMember]
        public string Version { get; set; }
        [DataMember]
        public string CommunicationString { get; set; }
        [DataMember]
        public string UserID { get; set; }
        [DataMember]
        public string FullName { get; set; }
        [DataMember]
        public Guid McrID { get; set; }
        [DataMember]
        public string McrClassName { get; set; }
        [DataMember]
        public string McrModerator { get; set; }

        /// <summary>
        /// Starts at MinDate rather than default(DateTime), so the getter returns MinDate even if
        /// the setter is never called.
        /// </summary>
        private DateTime m_McrJoined = MinDate;
        [DataMember]
        public DateTime McrJoined
        {
            get { return m_McrJoined; }
            set
            {
                // Only an exact DateTime.MinValue is replaced: assigning MinValue stores MinDate,
                // while MinValue plus one tick, though still earlier than MinDate, is stored
                // unchanged.
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_McrJoined = value;
            }
        }

        private DateTime m_McrLastThumb = MinDate;
        [DataMember]
        public DateTime McrLastThumb
        {
            get { return m_McrLastThumb; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_McrLastThumb = value;
            }
        }

        private DateTime m_McrLastCommunication = MinDate;
        [DataMember]
        public DateTime McrLastCommunication
        {
            get { return m_McrLastCommunication; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_McrLastCommunication = value;
            }
        }

        [DataMember]
        public string IPAddress { get; set; }
        [DataMember]
        public int MonitorType { get; set; }
        [DataMember]
        public string WorkstationName { get; set; }
        [DataMember]
        public bool Duplicate1to1 { get; set; }
        [DataMember]
        public bool IPRestriction { get; set; }
        [DataMember]
        public string IPRestMsg { get; set; }
        [DataMember]
        public string LastBlockedIP { get; set; }
        [DataMember]
        public bool VisionRestriction { get; set; }
        [DataMember]
        public int NoJoinReason { get; set; }
        [DataMember]
        public MonitorStateLastError LastError { get; set; }
        [DataMember]
        public bool IsMonitored { get; set; }
        [DataMember]
        public MonitorStateCurrentState CurrentState { get; set; }
        [DataMember]
        public bool ConnectedToServer { get; set; }
        [DataMember]
        public string ServerVersion { get; set; }
        [DataMember]
        public MonitorStateLockingFailure InteractionFailure { get; set; }
        [DataMember]
        public MonitorStateLockingFailure InteractiveFailure { get; set; }
        [DataMember]
        public MonitorStateLockingFailure WinProcessFailure { get; set; }

        /// <summary>
        /// ServiceStart, FindSetWksCalled and both LastMcr dates below follow the same rule as
        /// McrJoined.
        /// </summary>
        private DateTime m_ServiceStart = MinDate;
        [DataMember]
        public DateTime ServiceStart
        {
            get { return m_ServiceStart; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_ServiceStart = value;
            }
        }

        private DateTime m_FindSetWksCalled = MinDate;
        [DataMember]
        public DateTime FindSetWksCalled
        {
            get { return m_FindSetWksCalled; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_FindSetWksCalled = value;
            }
        }

        [DataMember]
        public string LastMcrUserID { get; set; }
        [DataMember]
        public string LastMcrClassName { get; set; }
        [DataMember]
        public string LastMcrModerator { get; set; }

        private DateTime m_LastMcrJoined = MinDate;
        [DataMember]
        public DateTime LastMcrJoined
        {
            get { return m_LastMcrJoined; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_LastMcrJoined = value;
            }
        }

        private DateTime m_LastMcrLeave = MinDate;
        [DataMember]
        public DateTime LastMcrLeave
        {
            get { return m_LastMcrLeave; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MinDate;
                }
                m_LastMcrLeave = value;
            }
        }

        [DataMember]
        public string CommunicationProxy { get; set; }
        [DataMember]
        public string GlobalUrlAppWhitelist { get; set; }
        [DataMember]
        public string GlobalUrlWhitelist { get; set; }

        /// <summary>
        /// Public and static, so one value is shared by every instance and by the nested classes'
        /// DateTime fields.
        /// </summary>
        public static DateTime MinDate;
        /// <summary>
        /// A static constructor guarantees MinDate is set before the first instance is built or
        /// MinDate is read from another class, so initializers such as m_McrJoined never see an
        /// unset value.
        /// </summary>
        static MonitorStateSnapshot()
        {
            var dt = DateTime.MinValue;
            // AddYears returns a new value, so dt itself stays MinValue; the result is exactly one
            // year past MinValue and compares greater than it, which lets the setters' equality
            // test tell the two apart.
            MinDate = dt.AddYears(1);
        }
        #endregion Initialization
    }

    #region Nested Classes / Enums
    /// <summary>
    /// Holds a return code, message and time; Timestamp follows the same MinValue rule through the
    /// shared MinDate.
    /// </summary>
    [DataContract]
    public class MonitorStateLastError
    {
        [DataMember]
        public int RetCode { get; set; }
        [DataMember]
        public string Message { get; set; }
        /// <summary>
        /// Reading MonitorStateSnapshot.MinDate here runs that class's static constructor first if
        /// it has not run yet.
        /// </summary>
        private DateTime m_Timestamp = MonitorStateSnapshot.MinDate;
        [DataMember]
        public DateTime Timestamp
        {
            get { return m_Timestamp; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MonitorStateSnapshot.MinDate;
                }
                m_Timestamp = value;
            }
        }
    }

    /// <summary>
    /// Has no defaults: strings start null, Port at 0 and Proxy false until set.
    /// </summary>
    [DataContract]
    public class MonitorStateCommSettings
    {
        [DataMember]
        public string Server { get; set; }
        [DataMember]
        public string ShortName { get; set; }
        [DataMember]
        public int Port { get; set; }
        [DataMember]
        public bool Proxy { get; set; }
        [DataMember]
        public string ProxyAddress { get; set; }
    }

    [DataContract]
    public class MonitorStateCurrentState
    {
        /// <summary>
        /// Starts AppsList, GlobalAppsList and UrlList empty so callers can add to them at once;
        /// GlobalUrlList is not assigned here and stays null until set.
        /// </summary>
        public MonitorStateCurrentState()
        {
            AppsList = new List<MonitorStateProgramListing>();
            GlobalAppsList = new List<MonitorStateProgramListing>();

            UrlList = new List<string>();
        }

        [DataMember]
        public string WksName { get; set; }
        [DataMember]
        public string FName { get; set; }
        [DataMember]
        public string Description { get; set; }
        [DataMember]
        public int AttnFlags { get; set; }
        [DataMember]
        public string AttnMsg { get; set; }
        [DataMember]
        public string UrlBName { get; set; }
        [DataMember]
        public int UrlBFlag { get; set; }
        [DataMember]
        public int AppsRule { get; set; }
        [DataMember]
        public string AppsName { get; set; }
        [DataMember]
        public List<MonitorStateProgramListing> AppsList { get; set; }
        [DataMember]
        public List<MonitorStateProgramListing> GlobalAppsList { get; set; }
        [DataMember]
        public List<string> UrlList { get; set; }
        [DataMember]
        public List<string> GlobalUrlList { get; set; }
        [DataMember]
        public bool AdvancedGameDet { get; set; }
        [DataMember]
        public bool ModernAppsBlocking { get; set; }

        /// <summary>
        /// LastUpdate keeps the same MinValue-to-MinDate rule as the snapshot's own dates.
        /// </summary>
        private DateTime m_LastUpdate = MonitorStateSnapshot.MinDate;
        [DataMember]
        public DateTime LastUpdate
        {
            get { return m_LastUpdate; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MonitorStateSnapshot.MinDate;
                }
                m_LastUpdate = value;
            }
        }
    }

    /// <summary>
    /// Title and InternalName both start null; nothing here checks them.
    /// </summary>
    [DataContract]
    public class MonitorStateProgramListing
    {
        [DataMember]
        public string Title { get; set; }
        [DataMember]
        public string InternalName { get; set; }
    }

    /// <summary>
    /// Kept apart from MonitorStateLastError: the snapshot stores it in LastCommError, and its text
    /// and time are named ErrorMsg and ErrorTimeStamp.
    /// </summary>
    [DataContract]
    public class MonitorStateCommunicationError
    {
        [DataMember]
        public int RetCode { get; set; }
        [DataMember]
        public string ErrorMsg { get; set; }
        private DateTime m_ErrorTimeStamp = MonitorStateSnapshot.MinDate;
        [DataMember]
        public DateTime ErrorTimeStamp
        {
            get { return m_ErrorTimeStamp; }
            set
            {
                if (value == DateTime.MinValue)
                {
                    value = MonitorStateSnapshot.MinDate;
                }
                m_ErrorTimeStamp = value;
            }
        }
    }

    [DataContract]
    public class MonitorStateLockingFailure
    {
        /// <summary>
        /// The only constructor takes both arguments, so code building one must supply the error
        /// text and its type together.
        /// </summary>
        public MonitorStateLockingFailure(string err, MonitorStateLockingFailureType typeIn)
        {
            Error = err;
            type = typeIn;
        }

        [DataMember]
        public MonitorStateLockingFailureType type { get; set; }
        [DataMember]
        public string Error { get; set; }
    }

    #endregion Nested Classes / Enums
}

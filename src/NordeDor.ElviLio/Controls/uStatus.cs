using NordeDor.ElviLio.Commands;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Structure that stores a status for a client. Used in category
    /// views of user status.
    /// </summary>
    public struct uStatus
    {
        /// <summary>
        /// gets or sets the user id of the user of the computer.
        /// </summary>
        public string userID;
        /// <summary>
        /// gets or sets the nodeID (computer id)
        /// </summary>
        public string nodeID;
        /// <summary>
        /// gets or sets the user's status (standard, help, hand raise)
        /// </summary>
        public StatusObject status;
        /// <summary>
        /// gets or sets whether the user has control.
        /// </summary>
        public bool control;
        /// <summary>
        /// gets or sets whether the user is viewing a panel.
        /// </summary>
        public bool panels;

        /// <summary>
        /// gets or sets the number of panels the user is currently viewing.
        /// </summary>
        public int countPanels;
        /// <summary>
        /// gets or sets the first name of the user.
        /// </summary>
        public string fname;
        /// <summary>
        /// gets or sets the last name of the user.
        /// </summary>
        public string lname;
        /// <summary>
        /// gets or sets the group number of the user (not used by iSr)
        /// </summary>
        public int groupNum;
        /// <summary>
        /// gets or sets the OnTaskStatusObject of the user.
        /// </summary>
        public OnTaskStatusObject onTaskStatus;
        /// <summary>
        /// Returns a field-by-field copy of this status. Because uStatus is a struct, plain
        /// assignment already copies every field, so this gives the same result as assignment. The
        /// two strings are shared, which is harmless because strings are immutable.
        /// </summary>
        public uStatus Copy()
        {
            // Every field must be listed in this initializer. A field added to the struct but left
            // out here comes back as its default value in the copy: null, 0 or false.
            return new uStatus
            {
                userID = userID,
                nodeID = nodeID,
                status = status,
                control = control,
                panels = panels,
                countPanels = countPanels,
                fname = fname,
                lname = lname,
                groupNum = groupNum,
                onTaskStatus = onTaskStatus
            };
        }
    }
}

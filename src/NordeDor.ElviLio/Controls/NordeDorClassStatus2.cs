/*
 * Keeps a live roster of session participants and shows it as a ListView, with a coloured status
 * label and an icon row embedded in each row, plus a colour key and a pie chart of how many users
 * hold each status. Update methods such as ProcessNewUpdate, AddPanelSender and UpdateUserGroupNum
 * change allUsers and usually only set needRefresh. The 5-second timForceRefresh tick then sorts,
 * rebuilds the rows and restores the saved selection. RefreshList builds row i from allUsers[i],
 * so every handler that maps a selected index back to a user depends on that order. Display
 * options live in static fields that setOptions pushes to the instance registered on Load, and
 * user actions leave the control only through its events.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Management;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using NordeDor.Interop;

namespace NordeDor.ElviLio.Controls
{
    public partial class NordeDorClassStatus2 : UserControl
    {
        #region delegates
        /// <summary>
        /// Raised with a map from nodeID to the display text the current name preference gives, and
        /// whether control is being given (true) or taken away (false).
        /// </summary>
        public delegate void ControlChange2Handler(Dictionary<string, string> selectedUsers, bool inControl);
        [Obsolete]
        public delegate void ControlChangeHandler(string userNodeID, string userID);
        /// <summary>
        /// ChangeControl raises this for the selected users, and ProcessNewUpdate raises it with
        /// false when a controlling user leaves.
        /// </summary>
        public event ControlChange2Handler ControlChange2;

        public delegate void RetrievePanels2Handler(List<string> users);
        /// <summary>
        /// Raised with the userIDs whose panels should be fetched: the selected users with panels,
        /// or a single user whose icon was double-clicked.
        /// </summary>
        public event RetrievePanels2Handler GetPanel2;

        public delegate void SendClearHandler();
        /// <summary>
        /// Raised by RequestClear after it has counted how many cleared statuses to expect.
        /// </summary>
        public event SendClearHandler SendClear;

        public delegate void DirectChatHandler(string userID);
        /// <summary>
        /// Raised with the userID of the single row a user double-clicked.
        /// </summary>
        public event DirectChatHandler DirectChat;

        public delegate void TipUpdateHandler(string newTip);
        /// <summary>
        /// Raised with the multi-line "status: percent" text built while the pie chart is drawn.
        /// </summary>
        public event TipUpdateHandler TipUpdate;

        public delegate void ParticipantSynch(List<uStatus> users);
        /// <summary>
        /// Raised with the whole allUsers list by the participant timer, and by RefreshList when a
        /// rebuild fails.
        /// </summary>
        public event ParticipantSynch SynchParticipants;

        public delegate void UserNamePrefChangeHandler(bool UseName);
        /// <summary>
        /// Raised with true when the name view was chosen and false when the ID view was chosen.
        /// </summary>
        public event UserNamePrefChangeHandler UserNamePrefChanged;

        public delegate void GroupControlHandler(string userID);
        /// <summary>
        /// Raised with the userID of the first selected row when "put in group" is chosen.
        /// </summary>
        public event GroupControlHandler GroupChange;

        public delegate void RequestOptionsDialogHandler();
        public event RequestOptionsDialogHandler RequestOptionsDialog;

        public delegate void VisionListNotificationHandler(string msg);
        /// <summary>
        /// Raised with the compiled join/leave message text when alerts are on.
        /// </summary>
        public event VisionListNotificationHandler NewNotification;

        public delegate void SelectedUsersStateChangedHandler(bool ReadyToGiveState);
        /// <summary>
        /// Raised with true when the selected users can be given control and false when at least
        /// one already has it.
        /// </summary>
        public event SelectedUsersStateChangedHandler SelectedUsersStateChanged;

        public delegate void NewUserGroupHandler(string userid);
        /// <summary>
        /// Raised with a joining user's ID while groups are active, so that user can be given a
        /// group.
        /// </summary>
        public event NewUserGroupHandler NewUserGroupStatus;

        #endregion


        #region VARIABLES

		#region control state variables
        /// <summary>
        /// Set in the Load handler and cleared in Dispose; setOptions reaches the visible control
        /// only through this field.
        /// </summary>
        private static NordeDorClassStatus2 m_Instance = null;
        /// <summary>
        /// The display options below are static, so every instance shares them, and
        /// getOptions/setOptions read and write them without an instance.
        /// </summary>
        private static bool m_showNames = false;
        private static bool m_showStatus = true;
        private static bool m_showPanels = true;
        private static bool m_showControl = true;
        private static bool m_showIDColumn = true;
        private static bool m_useLetters = false;
        private static bool m_alertUser = false;
        /// <summary>
        /// Number of join/leave messages kept for a notification; set_alertCountLimit only accepts
        /// 1 to 10.
        /// </summary>
        private static int m_alertCountLimit = 10;
        /// <summary>
        /// Set when orientation or size changes while layout is suppressed, so the
        /// SupressLayoutChanges setter can apply the change once when suppression ends.
        /// </summary>
        private bool _layoutHasChanged = false;
        private bool _supressLayoutChanges = false;

        #endregion


        /// <summary>
        /// Master list in display order; doSort reorders it in place and RefreshList builds one row
        /// per entry at the same index.
        /// </summary>
        private List<uStatus> allUsers = new List<uStatus>();
        private SessionListView userList = null;
        /// <summary>
        /// Column indices follow the columns currently shown: status 0, ID 1, icons 2 when all are
        /// visible; a hidden status or ID column is marked -2 and the later indices shift down by
        /// one.
        /// </summary>
        private int statusColumn;
        /// <summary>
        /// UserIDs of the selected rows, taken from each row's Tag by SaveSelection and matched
        /// again by RestoreSelection after the rows are rebuilt.
        /// </summary>
        private List<string> SavedSelectionList = new List<string>();
        /// <summary>
        /// -1 means no column has been clicked yet, and doSort then leaves the order alone.
        /// </summary>
        private int sortColumn = -1;
        /// <summary>
        /// Sort directions are flipped before each sort, so the first click on a column uses the
        /// opposite of these starting values.
        /// </summary>
        private int iconSortDir = 1;
        private int IDSortDir = -1;
        private int statusSortDir = 1;
        private int iconColumn = 2;
        private int IDColumn = 1;
        /// <summary>
        /// Number of cleared statuses still expected after RequestClear; ProcessNewUpdate counts it
        /// down so that only the last one marks the list for refresh.
        /// </summary>
        private int countClears;
        /// <summary>
        /// Hold a removed column's header, so the same header and width can be put back when that
        /// column is shown again.
        /// </summary>
        private ColumnHeader statusColumnStorage = new ColumnHeader();
        private ColumnHeader iconColumnStorage = new ColumnHeader();
        private ColumnHeader IDColumnStorage = new ColumnHeader();
        /// <summary>
        /// Join/leave messages with the newest at index 0, trimmed to m_alertCountLimit when a
        /// notification is built.
        /// </summary>
        private List<string> messageQueue = new List<string>();
        /// <summary>
        /// True while any user has panels waiting, set by AddPanelSender and recomputed by
        /// RemovePanelSender.
        /// </summary>
        private bool _panelsToSubmit = false;
        private bool m_isVertical = true;
        /// <summary>
        /// Dirty flag that the refresh timer checks; update methods set it instead of rebuilding
        /// the list themselves.
        /// </summary>
        private bool needRefresh = false;
        /// <summary>
        /// Set by RefreshList so the next selection change turns painting back on instead of
        /// suppressing it.
        /// </summary>
        private bool isBusy = false;
        /// <summary>
        /// Number of failed rebuilds; after the third, RefreshList stops resending the roster and
        /// shows an error.
        /// </summary>
        private int numFails = 0;
        /// <summary>
        /// True while any user belongs to a work group; control menu items are then disabled and
        /// ChangeControl refuses to run.
        /// </summary>
        public bool inGroups;
        /// <summary>
        /// Number of node IDs in the last control list passed to ProcessControlList.
        /// </summary>
        public int inPartControl = 0;
        /// <summary>
        /// Row index taken from the Tag of the embedded control that was last right-clicked.
        /// </summary>
        private int contextOn = -1;
        /// <summary>
        /// Statuses shown in the key and the pie; a ClassStatus update replaces them and appends a
        /// "no status" entry.
        /// </summary>
        private NordeDor.ElviLio.Commands.AvailableStatuses myStatuses = new NordeDor.ElviLio.Commands.AvailableStatuses();
        private bool myAllowUpdates = true;
        /// <summary>
        /// Direction that ChangeControl passes on: true gives control, false takes it away.
        /// </summary>
        private bool _giveControl = true;
        /// <summary>
        /// First and last visible row indices saved by SaveSelection, so RestoreSelection can
        /// scroll back to the same place.
        /// </summary>
        private int heldTopIndex = -1;
        private int heldBottomIndex = -1;
		/// <summary>
		/// Whether the icon column is currently in the ListView; it keeps the two icon toggles from
		/// removing or inserting that column twice.
		/// </summary>
		private bool bActivityIsVis = true;

        //dpi handling
        private float m_CurrentDPI = 0;

        public NordeDorClassStatus2()
        {
            // Double buffering is set before the child controls are created so that repaints of
            // the embedded labels and icons are buffered.
            this.DoubleBuffered = true;
            InitializeComponent();

            // The list is built here instead of in the designer; it sits below the select-all
            // button and leaves an 8-pixel margin on each side.
            userList = new SessionListView();
            userList.Location = new Point(8, btnSelectAll.Bottom + 6);
            userList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            userList.View = View.Details;
            userList.FullRowSelect = true;
            userList.HideSelection = false;
            userList.SelectedIndexChanged += new EventHandler(this.userList_SelectedIndexChanged);
            userList.ColumnClick += new ColumnClickEventHandler(this.userList_ColumnClick);
            userList.MouseUp += new MouseEventHandler(this.userList_MouseUp);
            userList.DoubleClick += new EventHandler(this.userList_DoubleClick);
            userList.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            // The size leaves 16 pixels across for the side margins and 47 pixels down for the
            // count label, the button and the bottom margin.
            userList.Size = new Size(Width - 16, Height - 47);
            userList.MultiSelect = true;

            // Columns are added in the order status, ID, details, which matches the starting
            // indices statusColumn 0, IDColumn 1 and iconColumn 2.
            ColumnHeader statusHeader = new ColumnHeader();
            ColumnHeader idHeader = new ColumnHeader();
            ColumnHeader detailsHeader = new ColumnHeader();
            statusHeader.Text = NordeDor.ElviLio.Properties.Resources.Status;
            // A width of -2 sizes the column to its header text.
            statusHeader.Width = -2;
            statusHeader.TextAlign = HorizontalAlignment.Left;
            idHeader.Text = NordeDor.ElviLio.Properties.Resources.UserID;
            idHeader.Width = 120;
            idHeader.TextAlign = HorizontalAlignment.Left;
            detailsHeader.Text = NordeDor.ElviLio.Properties.Resources.Details;
            detailsHeader.Width = -2;
            detailsHeader.TextAlign = HorizontalAlignment.Left;
            userList.Columns.Add(statusHeader);
            userList.Columns.Add(idHeader);
            userList.Columns.Add(detailsHeader);
            this.Controls.Add(userList);

            this.VisibleChanged += new EventHandler(this.NordeDorClassStatus2_VisibleChanged);
            this.MinimumSize = new Size(100, 100);
            // Shows the anonymous-mode label at once if every display option is already off.
            checkAnonymousMode();
            AllUsersLastSort = "ClassStatus";
            timForceRefresh.Enabled = true;
            // Starts the 5-second refresh loop that applies queued updates.
            timForceRefresh.Start();
        }

        /// <summary>
        /// The control registered by its Load handler, or null before Load and after Dispose.
        /// </summary>
        public static NordeDorClassStatus2 Instance
        {
            get
            {
                return m_Instance;
            }
        }

        public List<uStatus> AllUsers
        {
            get
            {
                return allUsers;
            }
        }

        /// <summary>
        /// Sort tag that doSort sets to "ClassStatus" after each pass.
        /// </summary>
        public string AllUsersLastSort { get; set; }

        /// <summary>
        /// While true, changes to orientation and size are only recorded; setting it back to false
        /// applies them once.
        /// </summary>
        public bool SupressLayoutChanges
        {
            get
            {
                return _supressLayoutChanges;
            }
            set
            {
                _supressLayoutChanges = value;
                // Reapplies orientation, control widths and the key layout only if something
                // changed while layout was suppressed, then clears the flag.
                if (!_supressLayoutChanges && _layoutHasChanged)
                {
                    IsVertical = m_isVertical;
                    ResizeControls();
                    PopulateKey(myStatuses);
                    _layoutHasChanged = false;
                }
            }
        }

        /// <summary>
        /// Setting this moves the count label, button and list to the top, then puts the key and
        /// pie below the list (vertical) or at the top right (horizontal).
        /// </summary>
        public bool IsVertical
        {
            get
            {
                return m_isVertical;
            }
            set
            {
                m_isVertical = value;
                // While suppressed, only the value and a pending-change flag are stored; the
                // setter is run again when suppression ends.
                if (_supressLayoutChanges)
                {
                    _layoutHasChanged = true;
                    return;
                }

                lblUserCount.Location = new Point(6, 3);
                btnSelectAll.Location = new Point(lblUserCount.Right + 5, 3);
                userList.Location = new Point(8, btnSelectAll.Bottom + 6);
                // Same margins as the constructor: 16 pixels across and 47 down.
                userList.Size = new Size(Width - 16, Height - 47);
                if (value)
                {
                    grpKey.Location = new Point(lblUserCount.Left, 217);
                    picPie.Location = new Point(112, 222);
                }
                else
                {
                    // Horizontal layout: the key sits top-right with an 8-pixel margin and the pie
                    // sits directly under it.
                    grpKey.Location = new Point(Width - grpKey.Width - 8, 3);
                    picPie.Location = new Point(Width - picPie.Width - 8, 11 + grpKey.Height);
                }
            }
        }

        /// <summary>
        /// Sorts allUsers in place by the clicked column; with sortColumn -1, or a column that is
        /// not status, ID or icons, the order is left as it is.
        /// </summary>
        private void doSort()
        {
            if (sortColumn != -1)
            {
                int sortJ;
                uStatus temp = new uStatus();
                // Status sort is a two-way bubble sort on StatusWeight. statusSortDir below 0
                // gives heaviest first, above 0 lightest first. Users with no status have weight
                // -1.
                if (sortColumn == statusColumn)
                {
					int top = 0;
					int bottom = allUsers.Count - 1;
					bool swapped = true;
					while (swapped) {
						swapped = false;
						uStatus dummy;

                        // Forward pass: moves the heaviest (descending) or lightest (ascending)
                        // entry towards the end; bottom then shrinks by one because the last slot
                        // is settled.
                        for (int sortI = top; sortI < bottom; sortI++)
                        {
                            if (statusSortDir < 0)
                            {
                                if (allUsers[sortI].status.StatusWeight < allUsers[sortI + 1].status.StatusWeight)
                                {
									dummy = allUsers[sortI + 1];
									allUsers[sortI + 1] = allUsers[sortI];
									allUsers[sortI] = dummy;
									swapped = true;
                                }
                            }
                            else
                            {
                                if (allUsers[sortI].status.StatusWeight > allUsers[sortI + 1].status.StatusWeight)
                                {
									dummy = allUsers[sortI + 1];
									allUsers[sortI + 1] = allUsers[sortI];
									allUsers[sortI] = dummy;
									swapped = true;
                                }
                            }
                        }
						--bottom;
						// Backward pass moves entries the other way, which speeds up lists that
						// are nearly sorted; the loop ends after a pass pair with no swap.
						for (int sortI = bottom; sortI > top; --sortI) {
							if (statusSortDir < 0)
							{
								if (allUsers[sortI].status.StatusWeight > allUsers[sortI - 1].status.StatusWeight)
								{
									dummy = allUsers[sortI - 1];
									allUsers[sortI - 1] = allUsers[sortI];
									allUsers[sortI] = dummy;
									swapped = true;
								}
							}
							else 
							{
								if (allUsers[sortI].status.StatusWeight < allUsers[sortI - 1].status.StatusWeight)
								{
									dummy = allUsers[sortI - 1];
									allUsers[sortI - 1] = allUsers[sortI];
									allUsers[sortI] = dummy;
									swapped = true;
								}
							}
						}
					}
                }
                else if (sortColumn == IDColumn)
                {
                    // Insertion sort on the ID column: each shifted step copies the previous entry
                    // into slot sortJ, and temp is written into the slot where the shifting stops.
                    for (int sortI = 1; sortI < allUsers.Count; sortI++)
                    {
                        temp = allUsers[sortI];
                        sortJ = sortI;
                        // With names shown, users are ordered by "last, first". IDSortDir below 0
                        // gives ascending order: Adams moves ahead of Brown. Above 0 gives
                        // descending order.
                        if (m_showNames)
                        {
                            while (sortJ > 0 && ((allUsers[sortJ - 1].lname + ", " + allUsers[sortJ - 1].fname).CompareTo(temp.lname + ", " + temp.fname) > 0 && IDSortDir < 0
                                || (allUsers[sortJ - 1].lname + ", " + allUsers[sortJ - 1].fname).CompareTo(temp.lname + ", " + temp.fname) < 0 && IDSortDir > 0))
                            {
                                allUsers.RemoveAt(sortJ);
                                allUsers.Insert(sortJ, allUsers[sortJ - 1]);
                                sortJ--;
                            }
                        }
                        else
                        {
                            // Compares userID strings with CompareTo, so the order is by string,
                            // not by number: "10" comes before "9".
                            while (sortJ > 0 && ((allUsers[sortJ - 1].userID.CompareTo(temp.userID) > 0 && IDSortDir < 0)
                                || (allUsers[sortJ - 1].userID.CompareTo(temp.userID) < 0 && IDSortDir > 0)))
                            {
                                allUsers.RemoveAt(sortJ);
                                allUsers.Insert(sortJ, allUsers[sortJ - 1]);
                                sortJ--;
                            }
                        }
                        allUsers.RemoveAt(sortJ);
                        allUsers.Insert(sortJ, temp);
                    }
                }
                else if (sortColumn == iconColumn)
                {

                    // With groups active the icon column sorts by group number, otherwise by the
                    // control/panel weight from weighIcons.
                    if (inGroups)
                    {

                        for (int sortI = 1; sortI < allUsers.Count; sortI++)
                        {
                            temp = allUsers[sortI];
                            sortJ = sortI;
                            while (sortJ > 0 && ((allUsers[sortJ - 1].groupNum > temp.groupNum && iconSortDir < 0)
                                || (allUsers[sortJ - 1].groupNum < temp.groupNum && iconSortDir > 0)))
                            {
                                allUsers.RemoveAt(sortJ);
                                allUsers.Insert(sortJ, allUsers[sortJ - 1]);
                                sortJ--;
                            }
                            allUsers.RemoveAt(sortJ);
                            allUsers.Insert(sortJ, temp);
                        }
                    }
                    else
                    {
                        for (int sortI = 1; sortI < allUsers.Count; sortI++)
                        {
                            temp = allUsers[sortI];
                            sortJ = sortI;
                            while (sortJ > 0 && ((weighIcons(allUsers[sortJ - 1]) > weighIcons(temp) && iconSortDir < 0)
                                || (weighIcons(allUsers[sortJ - 1]) < weighIcons(temp) && iconSortDir > 0)))
                            {
                                allUsers.RemoveAt(sortJ);
                                allUsers.Insert(sortJ, allUsers[sortJ - 1]);
                                sortJ--;
                            }
                            allUsers.RemoveAt(sortJ);
                            allUsers.Insert(sortJ, temp);
                        }
                    }
                }
            }

            AllUsersLastSort = "ClassStatus";
        }

        /// <summary>
        /// Scores a user's visible icons: control counts 2 and panels 1, each only while that icon
        /// is displayed, so control plus panels gives 3 and panels alone gives 1.
        /// </summary>
        private int weighIcons(uStatus inStatus)
        {
            int weight = 0;
            if (inStatus.control && m_showControl)
            {
                weight += 2;
            }
            if (inStatus.panels && m_showPanels)
            {
                weight += 1;
            }
            return weight;
        }

        /// <summary>
        /// Applies one incoming status update to allUsers. Joins and leaves change the roster and
        /// notify the on-task view. Status changes mark the list for the timer to refresh. Any
        /// exception is logged, never rethrown.
        /// </summary>
        public void ProcessNewUpdate(NordeDor.ElviLio.Commands.StatusUpdate su)
        {

            try
            {

                if (su.UpType == NordeDor.ElviLio.Commands.UpdateType.JoiningClass)
                {
                    // Drops any existing entry with the same userID first, so a user who joins
                    // twice appears once.
                    for (int i = 0; i < allUsers.Count; i++)
                    {
                        if (allUsers[i].userID == su.UserID.ToString())
                        {
                            allUsers.RemoveAt(i);
                            break;
                        }
                    }
                    // A joining user starts with no control, no panels and group 0. A missing
                    // status becomes the "no status" entry, with weight -1 and letter "N".
                    uStatus temp = new uStatus();
                    if (su.Status != null)
                        temp.status = su.Status;
                    else
                        temp.status = new NordeDor.ElviLio.Commands.StatusObject(Color.White, NordeDor.ElviLio.Properties.Resources.NoStatus, -1, "N");
                    temp.userID = su.UserID.ToString();
                    temp.nodeID = su.UserNodeID.ToString();
                    temp.control = false;
                    temp.panels = false;
                    temp.fname = su.FirstName;
                    temp.lname = su.LastName;
                    temp.groupNum = 0;
                    if (su.OnTaskStatus != null)
                        temp.onTaskStatus = (NordeDor.ElviLio.Commands.OnTaskStatusObject)su.OnTaskStatus.Copy();
                    else
                        temp.onTaskStatus = new NordeDor.ElviLio.Commands.OnTaskStatusObject();

                    allUsers.Add(temp);
                    // While groups are active, the host is asked to assign the newcomer a group.
                    if (inGroups && NewUserGroupStatus != null)
                        NewUserGroupStatus(temp.userID);
                    alertUser("joined", su);
                    needRefresh = true;
                    if (NordeDorOnTaskStatus.Instance != null)
                        NordeDorOnTaskStatus.Instance.ProcessUpdate(uStatusUpdateType.Add, temp);
                }
                else if (su.UpType == NordeDor.ElviLio.Commands.UpdateType.LeavingClass)
                {
                    uStatus deletedStudent = new uStatus();
                    // Leaves are matched on nodeID, while joins are matched on userID.
                    for (int i = 0; i < allUsers.Count; i++)
                    {
                        if (allUsers[i].nodeID == su.UserNodeID.ToString())
                        {
                            // The copy is taken before RemoveAt so the on-task view still gets the
                            // leaving user's data.
                            deletedStudent = allUsers[i].Copy();

                            // A leaving user who held control is reported through ControlChange2
                            // with false, keyed by nodeID, with the display text the name
                            // preference gives.
                            if (allUsers[i].control)
                            {
                                Dictionary<string, string> tempUserListDictionary = new Dictionary<string, string>();
                                string userIDToPass = string.Empty;
                                //make sure we use the control pref
                                if (m_showNames && allUsers[i].fname == string.Empty)
                                {
                                    userIDToPass = allUsers[i].lname;
                                }
                                else if (m_showNames)
                                {
                                    userIDToPass = allUsers[i].lname + ", " + allUsers[i].fname;
                                }
                                else
                                {
                                    userIDToPass = allUsers[i].userID;
                                }
                                tempUserListDictionary.Add(allUsers[i].nodeID.ToString(), userIDToPass);
                                if (ControlChange2 != null)
                                    ControlChange2(tempUserListDictionary, false);

                            }
                            allUsers.RemoveAt(i);
                            needRefresh = true;
                            alertUser("left", su);

                            //alert NordeDor On Task UI resource if we have one
                            if (NordeDorOnTaskStatus.Instance != null)
                                NordeDorOnTaskStatus.Instance.ProcessUpdate(uStatusUpdateType.Delete, deletedStudent);
                            // Stops at the first match, so at most one entry is removed per leave.
                            break;
                        }
                    }
         
                }
                else if (su.UpType == NordeDor.ElviLio.Commands.UpdateType.ClassStatus)
                {
                    // Replaces the status set in place and appends the "no status" entry, so users
                    // without a status still get a key entry and a pie share.
                    myStatuses.Statuses.Clear();
                    myStatuses.Statuses.InsertRange(0, su.AvailStat.Statuses);
                    myStatuses.Statuses.Add(new NordeDor.ElviLio.Commands.StatusObject(Color.White, NordeDor.ElviLio.Properties.Resources.NoStatus, -1, "N"));
                    PopulateKey(myStatuses);
                    needRefresh = true;
                }
                else if (su.UpType == NordeDor.ElviLio.Commands.UpdateType.OnTask)
                {
                    //update onTaskStatus object for corresponding user
                    uStatus u = allUsers.Find(delegate(uStatus l) { return (l.userID == su.UserID); });
                    // On-task flags are copied into the existing object when there is one;
                    // otherwise the incoming object is cloned.
                    if (u.onTaskStatus != null)
                    {
                        u.onTaskStatus.OnTask = su.OnTaskStatus.OnTask;
                        u.onTaskStatus.Listening = su.OnTaskStatus.Listening;
                    }
                    else
                    {
                        u.onTaskStatus = (NordeDor.ElviLio.Commands.OnTaskStatusObject)su.OnTaskStatus.Copy();
                    }

                    //alert NordeDor On Task UI resource if we have one
                    if (NordeDorOnTaskStatus.Instance != null)
                        NordeDorOnTaskStatus.Instance.ProcessUpdate(uStatusUpdateType.Update, u);
                }
                else
                {
                    // Any other update type is a status change for the user with this nodeID.
                    for (int i = 0; i < allUsers.Count; i++)
                    {
                        if (allUsers[i].nodeID == su.UserNodeID.ToString())
                        {
                            uStatus temp = new uStatus();
                            temp = allUsers[i];
                            if (su.Status != null)
                            {
                                temp.status = su.Status;
                            }
                            else
                            {
                                temp.status = new NordeDor.ElviLio.Commands.StatusObject(Color.White, NordeDor.ElviLio.Properties.Resources.NoStatus, -1, "N");
                                // After RequestClear, countClears holds the number of users who
                                // had a status. With 3, the first two cleared updates count it
                                // down to 2 and then 1 and return without marking a refresh; the
                                // third sees 1, resets it to 0 and lets the refresh through.
                                if (countClears > 1)
                                {
                                    countClears--;
                                    allUsers.RemoveAt(i);
                                    allUsers.Insert(i, temp);
                                    return;
                                }
                                else
                                    countClears = 0;
                            }
                            // The entry is reassigned through RemoveAt/Insert so the changed value
                            // is stored in the list slot.
                            allUsers.RemoveAt(i);
                            allUsers.Insert(i, temp);
                            needRefresh = true;
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        
        /// <summary>
        /// Marks as in control exactly the users whose nodeID is in the list and clears the flag on
        /// all others. The list is then rebuilt at once instead of waiting for the timer.
        /// </summary>
        public void ProcessControlList(List<string> inControlList)
        {
            try
            {

                inPartControl = inControlList.Count;
                for (int i = 0; i < allUsers.Count; i++)
                {
                    if (inControlList.Contains(allUsers[i].nodeID))
                    {
                        uStatus temp = new uStatus();
                        temp = allUsers[i];
                        temp.control = true;
                        allUsers.RemoveAt(i);
                        allUsers.Insert(i, temp);
                    }
                    else
                    {
                        uStatus temp = new uStatus();
                        temp = allUsers[i];
                        temp.control = false;
                        allUsers.RemoveAt(i);
                        allUsers.Insert(i, temp);
                    }
                }
                // The timer is stopped while the rows are rebuilt so a tick cannot rebuild them at
                // the same moment; the finally block starts it again even after an error.
                timForceRefresh.Stop();
                SaveSelection();
                RefreshList();
                RestoreSelection();
                needRefresh = false;

            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Counts one more panel submission for the first user with this ID and flags that panels
        /// are waiting; the refresh happens on the next timer tick.
        /// </summary>
        public void AddPanelSender(string inUID)
        {
            try
            {
                for (int i = 0; i < allUsers.Count; i++)
                {
                    if (allUsers[i].userID.ToString() == inUID)
                    {
                        uStatus temp = new uStatus();
                        temp = allUsers[i];
                        temp.panels = true;
                        // countPanels counts repeats; RefreshList shows the number only when it is
                        // above 1.
                        temp.countPanels = temp.countPanels + 1;
                        allUsers.RemoveAt(i);
                        allUsers.Insert(i, temp);
                        _panelsToSubmit = true;
                        break;
                    }
                }
                needRefresh = true;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Counts one submission fewer for this user, turns their panel flag off at zero, and
        /// rechecks every user to decide whether any panels are still waiting.
        /// </summary>
        public void RemovePanelSender(string inUID)
        {
            try
            {
                bool allOff = true;
                for (int i = 0; i < allUsers.Count; i++)
                {
                    uStatus temp = new uStatus();
                    temp = allUsers[i];
                    if (allUsers[i].userID.ToString() == inUID)
                    {
                        temp.countPanels = temp.countPanels - 1;
                        // The flag is turned off only when the count reaches exactly 0.
                        if (temp.countPanels == 0)
                        {
                            temp.panels = false;
                        }
                        allUsers.RemoveAt(i);
                        allUsers.Insert(i, temp);
                    }
                    // Checked for every user, so with counts 1 and 2, removing the first leaves
                    // the second at 2 and _panelsToSubmit stays true.
                    if (temp.countPanels > 0)
                        allOff = false;
                }
                needRefresh = true;
                if (!allOff)
                    _panelsToSubmit = true;
                else
                    _panelsToSubmit = false;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        public void checkPanelSynch(bool noPanels)
        {
            try
            {
                // Runs only when the caller reports no panels while this control still has panels
                // waiting.
                if (noPanels && _panelsToSubmit)
                {
                    SaveSelection();
                    for (int i = 0; i < allUsers.Count; i++)
                    {
                        uStatus temp = allUsers[i];
                    }
                    RestoreSelection();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Redraws the pie and raises TipUpdate, logging any exception.
        /// </summary>
        public void RefreshChartData()
        {
            try
            {
                RedrawPieChart();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Resizes and repositions Pie, Key, and Participant controls
        /// </summary>
        /// <param name="newKeyHeight">The new height of the key group box</param>
        private void ResizeAndRepositionPieKeyAndUserList(int newKeyHeight)
        {
            // Vertical layout: the key spans the bottom-left and the pie sits at the bottom-right;
            // the list fills the space above them.
            if (IsVertical)
            {
                // Resizing the Key sets the Pie chart proptioned to the key
                if (newKeyHeight <= picPie.Height)
                {
                    // The key is never shorter than the pie. If the pie is 100 pixels high and the
                    // key needs 80, the key is stretched to 100 and both share the same bottom
                    // edge.
                    newKeyHeight = picPie.Height;
                    picPie.Location = new Point(
                        Width - 8 - picPie.Width,
                        Height - 8 - picPie.Height);
                }
                else
                {
                    // A taller key centres the pie beside it: with a 100-pixel pie and a 140-pixel
                    // key, the pie is raised by (140-100)/2 = 20 pixels.
                    picPie.Location = new Point(
                        Width - 8 - picPie.Width,
                        Height - 8 - picPie.Height - (newKeyHeight - picPie.Height) / 2);
                }


                grpKey.Height = newKeyHeight;
                grpKey.Location = new Point(8, Height - 8 - grpKey.Height);

                // Leaves 16 pixels between the list and the key, counting the bottom margin.
                userList.Size = new Size(userList.Width,
                    Height - userList.Top - 16 - grpKey.Height);
            }
            else
            {
                // Horizontal layout: the key is anchored to the bottom-right corner.
                grpKey.Height = newKeyHeight;
                grpKey.Top = this.Height - 8 - newKeyHeight;
                grpKey.Left = this.Width - grpKey.Width - 8;

                //position the chart togehter with key
                if (newKeyHeight + picPie.Height + 24 > this.Height)
                {
                    // If key, pie and margins (24 pixels) are taller than the control, the pie
                    // goes left of the key, aligned to its bottom edge; otherwise it is stacked 8
                    // pixels above the key.
                    picPie.Left = grpKey.Left - picPie.Width - 8;
                    picPie.Top = grpKey.Bottom - picPie.Height;
                }
                else
                {
                    picPie.Left = grpKey.Left;
                    picPie.Top = grpKey.Top - picPie.Height - 8;
                }

                userList.Left = 8;
                // The list stops 8 pixels left of the pie, so its width depends on where the pie
                // was placed above.
                userList.Width = picPie.Left - 8 - userList.Left;
                userList.Top = btnSelectAll.Bottom + 6;
                userList.Height = Height - userList.Top - 8;
            }
        }

        /// <summary>
        /// Popultes the Key
        /// </summary>
        /// <param name="stat">Defined AvailableStatus</param>
        private void PopulateKey(NordeDor.ElviLio.Commands.AvailableStatuses stat)
        {
            // Rebuilds the key with a colour square and a name label for each status, in two
            // columns, then resizes the key and lays out the pie and list around it.
            try
            {
                List<Control> oldKey = new List<Control>();
                List<Font> oldFonts = new List<Font>();
                // Fonts that differ from the group box's own were created for earlier squares and
                // are disposed with them.
                foreach (Control c in grpKey.Controls)
                {
                    oldKey.Add(c);
                    if (c.Font != grpKey.Font)
                        oldFonts.Add(c.Font);
                }
                grpKey.Controls.Clear();
                foreach (Control c in oldKey)
                    c.Dispose();
                foreach (Font f in oldFonts)
                    f.Dispose();
                int row = 0;
                int x = 8;
                for (int i = 0; i < stat.Statuses.Count; i++)
                {
                    Label lblColor = new Label();
                    lblColor.Size = new System.Drawing.Size(14, 14);
                    lblColor.BorderStyle = BorderStyle.FixedSingle;
                    lblColor.TextAlign = ContentAlignment.TopCenter;
                    // Each square gets its own small font, which the next rebuild collects and
                    // disposes.
                    lblColor.Font = new Font(FontFamily.GenericSansSerif, 6.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
                    if (m_useLetters)
                        lblColor.Text = stat.Statuses[i].StatusLetter;
                    // StatusColor is a colour name, so a name that is not a known colour does not
                    // give the intended background.
                    lblColor.BackColor = System.Drawing.Color.FromName(stat.Statuses[i].StatusColor);
                    lblColor.ForeColor = getForeColor(lblColor.BackColor);
                    // The labels stay hidden until they are placed, so they never appear at a
                    // wrong position.
                    lblColor.Visible = false;

                    Label lblName = new Label();
                    lblName.AutoSize = true;
                    lblName.Text = stat.Statuses[i].StatusName;
                    lblName.Visible = false;

                    grpKey.Controls.Add(lblColor);
                    grpKey.Controls.Add(lblName);

                    // Rows are 18 pixels apart (square height 14 plus 4) and start 16 pixels below
                    // the top of the group box, below its caption.
                    lblColor.Location = new Point(x, row * (lblColor.Height + 4) + 16);
                    lblName.Location = new Point(lblColor.Right + 8, row * (lblColor.Height + 4) + 16);

                    // If the name label ends left of the middle (with 6 pixels to spare), the next
                    // entry goes to the right half of the same row; otherwise the next entry
                    // starts a new row at the left.
                    if (grpKey.Width / 2 > lblName.Right + 6)
                    {
                        x = grpKey.Width / 2;
                    }
                    else
                    {
                        x = 8;
                        row++;
                    }
                    lblName.Visible = true;
                    lblColor.Visible = true;
                }
                // Height is rows times 14 plus the 4-pixel gaps plus 28 for the caption and
                // padding. Four statuses two per row end with row 2, so the height is 3*14 + 2*4 +
                // 28 = 78.
                int newKeyHeight = (row + 1) * 14 + row * 4 + 2 * 14;
                ResizeAndRepositionPieKeyAndUserList(newKeyHeight);


            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }

        }

        public void UpdateUserGroupNum(string userId, int groupNum)
        {
            //not necessary to do any of this if groups aren't currently active
            if (inGroups)
            {
                // Sets the group number of the first user with this ID and marks the list for
                // refresh; nothing happens while groups are inactive.
                try
                {

                    for (int i = 0; i < allUsers.Count; i++)
                    {
                        if (allUsers[i].userID == userId)
                        {
                            uStatus temp = allUsers[i];
                            temp.groupNum = groupNum;
                            allUsers[i] = temp;
                            needRefresh = true;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }
        }

        /// <summary>
        /// Recomputes every user's group from a list of member-ID lists: a user in the first list
        /// gets group 1, in the second group 2, and a user in no list gets 0.
        /// </summary>
        public void updateGroupNum(List<List<string>> theList)
        {

            try
            {
                // inGroups is reset and becomes true only if some user is found in some group.
                inGroups = false;
                for (int i = 0; i < allUsers.Count; i++)
                {
                    uStatus temp = allUsers[i];
                    int icon = 0;
                    string searchID = allUsers[i].userID;
                    for (int gnum = 0; gnum < theList.Count; gnum++)
                    {
                        List<string> groupList = theList[gnum];
                        if (groupList.Contains(searchID))
                        {
                            // The loop keeps going after a match, so a user listed in several
                            // groups gets the number of the last one.
                            icon = gnum + 1;
                            inGroups = true;
                            // Any group membership disables the give and take control menu items.
                            setPartAndGroupControl(3);
                        }
                    }
                    temp.groupNum = icon;
                    allUsers[i] = temp;
                }

                // The list is rebuilt at once, with the timer stopped and selection kept, and
                // without re-sorting.
                timForceRefresh.Stop();
                SaveSelection();
                RefreshList();
                RestoreSelection();
                needRefresh = false;

            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        #endregion

        #region events

        /// <summary>
        /// Applies queued updates every 5 seconds, only while updates are allowed and the control
        /// is visible. When hidden, it only redraws the pie so the tooltip text stays current.
        /// </summary>
        private void timForceRefresh_Tick(object sender, EventArgs e)
        {

            try
            {
                // Stopping first keeps a slow rebuild from overlapping the next tick; the finally
                // block restarts the timer.
                timForceRefresh.Stop();

                if (needRefresh && myAllowUpdates && this.Visible)
                {
                    // Selection is saved before sorting because afterwards row indices no longer
                    // point to the same users.
                    SaveSelection();
                    doSort();
                    RefreshList();
                    needRefresh = false;
                    RestoreSelection();
                }
                else if (needRefresh && myAllowUpdates && !this.Visible)
                {
                    timForceRefresh.Stop();
                    ForceTipUpdate();
                    timForceRefresh.Start();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);

            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Clicking a column sorts by it and flips its direction, so clicking the same header again
        /// reverses the order.
        /// </summary>
        private void userList_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            SaveSelection();
            sortColumn = e.Column;
            if (sortColumn == iconColumn)
            {
                iconSortDir = -iconSortDir;
            }
            else if (sortColumn == IDColumn)
            {
                IDSortDir = -IDSortDir;
            }
            else if (sortColumn == statusColumn)
            {
                statusSortDir = -statusSortDir;
            }
            // Sorts and rebuilds at once instead of waiting for the next tick.
            timForceRefresh.Stop();
            doSort();
            RefreshList();
            timForceRefresh.Start();
            RestoreSelection();
        }

        /// <summary>
        /// Opens a direct chat only when exactly one row is selected; the row index is used
        /// directly as an index into allUsers.
        /// </summary>
        void userList_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // The length check covers a selected row that has no matching entry in allUsers.
                if (userList.SelectedIndices.Count == 1 && allUsers.Count > userList.SelectedIndices[0])
                    DirectChat(allUsers[userList.SelectedIndices[0]].userID.ToString());
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        #region contextMenu handling
        /// <summary>
        /// Shows or hides the ID/name column.
        /// </summary>
        private void mnuToggleNameDisplay_Click(object sender, EventArgs e)
        {
            set_showIDColumn(!m_showIDColumn);
        }

        /// <summary>
        /// Counts users who currently have a real status, stores that as the number of cleared
        /// updates to expect, then asks the host to send the clear.
        /// </summary>
        public void RequestClear()
        {
            int count = 0;
            for (int i = 0; i < allUsers.Count; i++)
            {
                if (allUsers[i].status.StatusName == NordeDor.ElviLio.Properties.Resources.NoStatus)
                    count++;
            }
            // With 5 users of whom 2 already show "no status", 3 cleared updates are expected.
            countClears = allUsers.Count - count;
            SendClear();
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            RequestClear();
        }

        #endregion handling

        /// <summary>
        /// Gets the Horizontal resolution of the CurrentGraphics.
        /// Will only check for the DPI once.
        /// </summary>
        public float CurrentDPIX
        {
            // Measures the horizontal DPI once with a temporary Graphics and caches it in
            // m_CurrentDPI.
            get
            {
                if (m_CurrentDPI == 0)
                {
                    // Get CurrentGraphics to determine DPI
                    System.Drawing.Graphics newGraphics = this.CreateGraphics();
                    m_CurrentDPI = newGraphics.DpiX;
                    newGraphics.Dispose();
                }

                return m_CurrentDPI;
            }
        }

        /// <summary>
        /// Ratio to the standard 96 DPI: at 144 DPI this gives 1.5.
        /// </summary>
        public float ScaleFactor
        {
            get
            {
                return CurrentDPIX / 96.0f;
            }
        }

        /// <summary>
        /// Sets widths for the current orientation; the positions are set by PopulateKey through
        /// ResizeAndRepositionPieKeyAndUserList.
        /// </summary>
        private void ResizeControls()
        {
            try
            {
                if (IsVertical)
                {
                    userList.Width = (Width - 16);
                    // In vertical layout the key takes the full width minus the pie and 24 pixels
                    // of margins.
                    grpKey.Width = this.Width - 24 - picPie.Width;
                }
                else
                {
                    // In horizontal layout the key is a fixed 160 pixels scaled by DPI, for
                    // example 240 pixels at 144 DPI.
                    grpKey.Width = (int)(160 * ScaleFactor);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Redoes widths and the key after a resize, or only records the change while layout is
        /// suppressed.
        /// </summary>
        private void NordeDorClassStatus2_SizeChanged(object sender, EventArgs e)
        {
            if (!_supressLayoutChanges)
            {
                ResizeControls();
                PopulateKey(myStatuses);
            }
            else
            {
                _layoutHasChanged = true;
            }
        }

        #region contextMenu things
        private void setupContextMenuForSelectedItems(ContextMenu cxMnu)
        {
            //note: due to difference in onTask managment, even if some indices are beyond bounds, results are valid
            bool isControlled = false;
            // Any selected user in control enables "remove control" and disables "give control";
            // selected rows with no allUsers entry are skipped.
            bool hasPanels = false;
            //check to see if any, or all of the selected users are in control
            foreach (int index in userList.SelectedIndices)
            {
                if (index < allUsers.Count) //session bounds
                {
                    isControlled |= allUsers[index].control;
                    hasPanels |= allUsers[index].panels;
                }
            }

            //enable "Get Submissions" only if some one panels to submit
            cxMnu.MenuItems[(int)EmpcxmMembers.retrieve].Enabled = hasPanels;
            // Both control items stay disabled while groups are active.
            mnuRemoveControl.Enabled = isControlled && !inGroups;
            mnuGiveControl.Enabled = !isControlled && !inGroups;
            // Stores the direction the next control change will use.
            _giveControl = !isControlled;

            mnuPutInGroup.Text = NordeDor.ElviLio.Properties.Resources.ManageWorkGroups;
        }

        private void userList_MouseUp(object sender, MouseEventArgs e)
        {
            // A count mismatch is only logged; the menu still opens.
            if (userList.Items.Count != allUsers.Count)
            {
                NordeDor.Common.Log.WriteError("Error in NordeDorClassStatus2.userList_MouseUp: userList and allUsers contain a different number of items");
            }
            // The user menu opens only on right-click and only when at least one row is selected.
            if (e.Button == MouseButtons.Right)
            {
                if (userList.SelectedIndices.Count <= 0)
                {
                    return;
                }
                setupContextMenuForSelectedItems(cxmUser);
                cxmUser.Show(userList, new Point(e.X, e.Y));
            }
        }

        /// <summary>
        /// Turns the status letters on or off in the rows and the key.
        /// </summary>
        private void mnuToggleLetters_Click(object sender, EventArgs e)
        {
            set_useLetters(!m_useLetters);
        }

        /// <summary>
        /// Right-click handler for the embedded labels and icon rows, whose Tag holds their row
        /// index.
        /// </summary>
        private void Rl_MouseUp(object sender, MouseEventArgs e)
        {
            if (userList.Items.Count != allUsers.Count)
            {
                NordeDor.Common.Log.WriteError("Error in NordeDorClassStatus2.userList_MouseUp: userList and allUsers contain a different number of items");
            }
            if (e.Button == MouseButtons.Right)
            {
                contextOn = (int)(sender as Control).Tag;
                if (allUsers.Count > contextOn)
                {
                    // The clicked row is added to the existing selection, not swapped in for it,
                    // so the menu acts on all selected users.
                    if (!userList.SelectedIndices.Contains(contextOn))
                        userList.SelectedIndices.Add(contextOn);
                    setupContextMenuForSelectedItems(cxmUser);
                    cxmUser.Show(sender as Control, new Point(e.X, e.Y));
                }
            }
        }

        /// <summary>
        /// Requests panels for the selected users, stopping early if nothing is selected or the
        /// first selected row has no allUsers entry.
        /// </summary>
        private void mnuRetrieve_Click(object sender, EventArgs e)
        {
            if (userList.SelectedIndices.Count <= 0)
                return;

            if (userList.SelectedIndices[0] >= allUsers.Count)
                return;

            if (userList.SelectedIndices.Count > 0)
            {
                RequestGetPanels();
            }
        }

        /// <summary>
        /// Menu choices set the direction first, because ChangeControl reads it from _giveControl.
        /// </summary>
        private void mnuGiveControl_Click(object sender, EventArgs e)
        {
            _giveControl = true;
            ChangeControl();
        }

        private void mnuRemoveControl_Click(object sender, EventArgs e)
        {
            _giveControl = false;
            ChangeControl();
        }
        #endregion context Menu things

        /// <summary>
        /// Double-clicking an icon in a row: the control icon of a user not in control, or any
        /// panels icon, requests that one user's panels; any other icon acts like double-clicking
        /// the row.
        /// </summary>
        void R_IconDoubleClicked(object sender, int iconIndex)
        {
            try
            {
                if (userList.SelectedIndices.Count <= 0)
                    return;
                if (userList.SelectedIndices[0] >= allUsers.Count)
                {
                    // A selected row with no allUsers entry is logged and the selection cleared.
                    NordeDor.Common.Log.WriteException(new ArgumentOutOfRangeException("value: " + userList.SelectedIndices[0] + " >= count: " + allUsers.Count));
                    userList.SelectedItems.Clear();
                    return;
                }
                // The user comes from the sender's Tag, the row the icon belongs to, not from the
                // selection.
                if ((iconIndex == (int)Icon.Control && !allUsers[(int)(sender as NordeDorIconRow).Tag].control) ||
                    iconIndex == (int)Icon.Panels)
                {
                    List<string> temp = new List<string>();
                    temp.Add(allUsers[(int)(sender as NordeDorIconRow).Tag].userID);
                    if (GetPanel2 != null)
                        GetPanel2(temp);
                }
                else
                {
                    userList_DoubleClick(sender, new EventArgs());
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        /// <summary>
        /// Sends a give or take control request, taking the direction from _giveControl, for every
        /// selected user who has an allUsers entry.
        /// </summary>
        public void ChangeControl()
        {
            //do nothing if no users are retrieved, or selected
            if (this.userList.SelectedIndices.Count <= 0)
                return;
            // The check uses the first selected index only; the loop below checks each index
            // again.
            if (this.userList.SelectedIndices[0] >= allUsers.Count)
            {
                NordeDor.Common.Log.WriteException((new ArgumentOutOfRangeException("value: " + this.userList.SelectedIndices[0] + " >= count: " + allUsers.Count)));
                this.userList.SelectedItems.Clear();
                return;
            }

            // Control cannot be shared while groups are active; the user is told so and nothing is
            // sent.
            if (inGroups)
            {
                MessageBox.Show(NordeDor.ElviLio.Properties.Resources.GroupShareControl, NordeDor.ElviLio.Properties.Resources.ShareControl, MessageBoxButtons.OK);
                return;
            }

            // This local dictionary hides the userList field, so the ListView is reached through
            // this.userList below.
            Dictionary<string, string> userList = new Dictionary<string, string>();
            string userIDToPass;
            try
            {
                foreach (int index in this.userList.SelectedIndices)
                {
                    if (index >= 0 && index < allUsers.Count)
                    {
                        userIDToPass = string.Empty;

                        //make sure the user adheres to control pref
                        if (m_showNames && allUsers[index].fname == string.Empty)
                        {
                            userIDToPass = allUsers[index].lname;
                        }
                        else if (m_showNames)
                        {
                            userIDToPass = allUsers[index].lname + ", " + allUsers[index].fname;
                        }
                        else
                        {
                            userIDToPass = allUsers[index].userID;
                        }
                        // Keyed by nodeID, so two selected rows with the same nodeID make Add
                        // throw; the catch logs it and ControlChange2 is not raised.
                        userList.Add(allUsers[index].nodeID, userIDToPass);
                    }
                    else
                    {
                        NordeDor.Common.Log.WriteException((new ArgumentOutOfRangeException(index + "must be between 0 and " + allUsers.Count)));
                    }
                }
                //invoke ControlChangeHandler
                if (ControlChange2 != null)
                    ControlChange2(userList, _giveControl);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                // Raised in finally, so the host hears the direction even when building the
                // request failed.
                if (SelectedUsersStateChanged != null)
                    SelectedUsersStateChanged(_giveControl);
            }
        }

        /// <summary>
        /// Requests panels only for selected users whose panels flag is set; the event is still
        /// raised when that list is empty.
        /// </summary>
        public void RequestGetPanels()
        {
            List<string> temp = new List<string>();
            try
            {
                foreach (int index in this.userList.SelectedIndices)
                {
                    if (index >= 0 && index < allUsers.Count &&
                    allUsers[index].panels)
                        temp.Add(allUsers[index].userID);
                }
                if (GetPanel2 != null)
                    GetPanel2(temp);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        #region buttonClicks

        /// <summary>
        /// Toggles control for the selection in whatever direction _giveControl currently holds.
        /// </summary>
        private void btnToggleControl_Click(object sender, EventArgs e)
        {
            ChangeControl();
        }

        private void btnGetPanels_Click(object sender, EventArgs e)
        {
            RequestGetPanels();
        }
        #endregion

        /// <summary>
        /// Tells the host whether the selection can be given control and paints the selection
        /// changes that RefreshList and RestoreSelection cause.
        /// </summary>
        private void userList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (userList.SelectedIndices.Count >= 1)
                {
                    bool control = false;
                    bool panels = false;
                    foreach (int index in userList.SelectedIndices)
                    {
                        if (index < allUsers.Count)
                        {
                            control |= allUsers[index].control;
                            panels |= allUsers[index].panels;
                        }
                    }
                    // One selected user in control is enough to report that the selection cannot
                    // be given control.
                    if (control)
                    {
                        if (SelectedUsersStateChanged != null)
                            SelectedUsersStateChanged(false);
                    }
                    else
                    {
                        if (SelectedUsersStateChanged != null)
                            SelectedUsersStateChanged(true);
                    }
                    _giveControl = !control;
                    // The first selection change after a rebuild turns painting back on; other
                    // changes turn it off until RestoreSelection enables it again.
                    if (isBusy)
                    {
                        this.userList.SuppressPaint = false;
                        isBusy = false;
                    }
                    else
                    {
                        this.userList.SuppressPaint = true;
                    }
                }
                else
                {
                    // With nothing selected the stored direction becomes false, while the host is
                    // still told true.
                    _giveControl = false;
                    if (SelectedUsersStateChanged != null)
                    {
                        SelectedUsersStateChanged(true);
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
                _giveControl = false;
                if (SelectedUsersStateChanged != null)
                {
                    SelectedUsersStateChanged(true);
                }
            }
        }

        #region toggle things

        /// <summary>
        /// Switches the list to names and tells the host the new preference.
        /// </summary>
        private void mnuNameView_Click(object sender, EventArgs e)
        {
            try
            {
                SetUpView(true);
                UserNamePrefChanged(mnuNameView.Checked);

            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuIDView_Click(object sender, EventArgs e)
        {
            try
            {
                // Skipped in the designer, where the event handlers are not attached.
                if (!DesignMode)
                {
                    SetUpView(false);
                    UserNamePrefChanged(mnuNameView.Checked);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Shows or hides the status column.
        /// </summary>
        private void mnuToggleStatus_Click(object sender, EventArgs e)
        {
            set_showStatus(!m_showStatus);
        }

        private void mnuTogglePanels_Click(object sender, EventArgs e)
        {
            set_showPanels(!m_showPanels);
        }

        private void mnuToggleControlDisplay_Click(object sender, EventArgs e)
        {
            set_showControl(!m_showControl);
        }

        #endregion

        #endregion events

        #region methods

        /// <summary>
        /// Draws the pie from the current status shares into a new bitmap, swaps it into picPie,
        /// disposes the old image and raises TipUpdate with one "status: percent" line per status.
        /// With no users it shows a blank bitmap.
        /// </summary>
        private void RedrawPieChart()
        {
            try
            {
                if (allUsers.Count > 0)
                {
                    Bitmap bm = new Bitmap(picPie.Width, picPie.Height);
                    System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bm);
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    g.SmoothingMode = SmoothingMode.AntiAlias;
                    float[] percentages = GetPercentages();
                    float runningCount = 0;
                    float extra = 0;
                    string about = "";
                    for (int i = 0; i <= percentages.GetUpperBound(0); i++)
                    {
                        // A share of 0.25 becomes a 90-degree slice.
                        float current = percentages[i] * 360;
                        if (current == 0)
                        {
                            // Empty statuses are listed in the text but not drawn.
                            about += myStatuses.Statuses[i].StatusName + ": " + System.Convert.ToString(percentages[i] * 100) + " %" + Environment.NewLine;
                        }
                        else
                        {
                            if (current < 360)
                            {
                                // Each slice is drawn from its start angle all the way round to
                                // 360, and the next slice paints over the rest. With shares of 240
                                // and 120 degrees, the first fill covers 0–360 and the second
                                // covers 240–360.
                                extra = 360 - runningCount - current;
                                using (SolidBrush brush = new SolidBrush(System.Drawing.Color.FromName(myStatuses.Statuses[i].StatusColor)))
                                using (Pen pen = new Pen(Color.Black, 1))
                                {
                                    g.FillPie(brush, 3, 3, picPie.Width - 8, picPie.Height - 8, runningCount, current + extra);
                                    g.DrawPie(pen, 3, 3, picPie.Width - 8, picPie.Height - 8, runningCount, current + extra);
                                }
                            }
                            else
                            {
                                // A single status held by everyone fills the whole circle as an
                                // ellipse.
                                using (SolidBrush brush = new SolidBrush(System.Drawing.Color.FromName(myStatuses.Statuses[i].StatusColor)))
                                using (Pen pen = new Pen(Color.Black, 1))
                                {
                                    g.FillEllipse(brush, 3, 3, picPie.Width - 8, picPie.Height - 8);
                                    g.DrawEllipse(pen, 3, 3, picPie.Width - 8, picPie.Height - 8);
                                }
                            }

                            runningCount = runningCount + current;
                            // Drawn slices are rounded to whole percents in the text: 2 of 3 users
                            // gives 67 %.
                            about += myStatuses.Statuses[i].StatusName + ": " + System.Convert.ToString(System.Convert.ToInt32(percentages[i] * 100)) + " %" + Environment.NewLine;
                        }
                    }
                    g.Dispose();
                    Image oldImage = picPie.Image;
                    picPie.Image = bm;
                    if (oldImage != null)
                        oldImage.Dispose();
                    TipUpdate(about);
                }
                else
                {
                    Image oldImage = picPie.Image;
                    picPie.Image = new Bitmap(picPie.Width, picPie.Height);
                    if (oldImage != null)
                        oldImage.Dispose();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }

        }

        /// <summary>
        /// Redraws the pie, which also raises TipUpdate with the current share text.
        /// </summary>
        public void ForceTipUpdate()
        {
            RedrawPieChart();
        }

        /// <summary>
        /// Returns the share of all users holding each status, in myStatuses order. Users are
        /// matched by StatusName to the first status with that name; users whose name matches none
        /// are not counted, so the shares can add up to less than 1.
        /// </summary>
        public float[] GetPercentages()
        {
            float[] percenList = new float[0];
            try
            {
                percenList = new float[myStatuses.Statuses.Count];
                for (int i = 0; i < allUsers.Count; i++)
                {
                    for (int j = 0; j < myStatuses.Statuses.Count; j++)
                    {
                        if (allUsers[i].status.StatusName == myStatuses.Statuses[j].StatusName)
                        {
                            percenList[j] = percenList[j] + 1;
                            break;
                        }
                    }
                }
                for (int i = 0; i < myStatuses.Statuses.Count; i++)
                {
                    // With no users this divides 0 by 0 in float arithmetic, which gives NaN
                    // rather than an exception.
                    percenList[i] = percenList[i] / allUsers.Count;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return percenList;
        }

        /// <summary>
        /// Allows Updates (i.e., Student joins class, status changes, etc.)
        /// when true.
        /// </summary>
        public bool AllowUpdates
        {
            // While false, RefreshList returns at once and the timer skips rebuilds, so updates
            // pile up in allUsers.
            get
            {
                return myAllowUpdates;
            }
            set
            {
                myAllowUpdates = value;
            }
        }

        /// <summary>
        /// Clears the control data
        /// </summary>
        public void ClearControl()
        {
            // Removes the embedded controls as well as the rows and the data.
            allUsers.Clear();
            userList.ClearEmbeddedControls();
            userList.Items.Clear();
        }

        /// <summary>
        /// Copies the shared static display options into the caller's variables.
        /// </summary>
        public static void getOptions(ref bool Letters, ref bool Names, ref bool StatusColumn, ref bool IDColumn, ref bool ShowSubmissions, ref bool ShowControl, ref bool AlertUser, ref int AlertUserCountLimit)
        {
            Letters = m_useLetters;
            Names = m_showNames;
            StatusColumn = m_showStatus;
            ShowSubmissions = m_showPanels;
            ShowControl = m_showControl;
            IDColumn = m_showIDColumn;
            AlertUser = m_alertUser;
            AlertUserCountLimit = m_alertCountLimit;
        }

        /// <summary>
        /// Stores new shared options and, when a control has registered itself on Load, applies
        /// them to it at once.
        /// </summary>
        public static void setOptions(bool Letters, bool Names, bool StatusColumn, bool IDColumn, bool ShowSubmissions, bool ShowControl, bool alertUser, int alertCountLimit)
        {
            m_useLetters = Letters;
            m_showNames = Names;
            m_showStatus = StatusColumn;
            m_showPanels = ShowSubmissions;
            m_showControl = ShowControl;
            m_showIDColumn = IDColumn;
            m_alertUser = alertUser;
            m_alertCountLimit = alertCountLimit;
            if (Instance != null)
                Instance.applyOptions();
        }

        /// <summary>
        /// Brings the menu check marks and columns in line with the static options. Each setter
        /// runs only when its check mark disagrees, since the column setters insert or remove a
        /// column every time they run.
        /// </summary>
        public void applyOptions()
        {
            if (m_useLetters != mnuToggleLetters.Checked)
                set_useLetters(m_useLetters);
            // The name or ID view is always applied again, which also re-sorts and rebuilds the
            // list.
            if (m_showNames)
                mnuNameView.PerformClick();
            else
                mnuIDView.PerformClick();

            if (m_showStatus != mnuToggleStatus.Checked)
                set_showStatus(m_showStatus);

            if (m_alertUser != mnuToggleAlert.Checked)
                set_alertUser(m_alertUser);

            if (m_showPanels != mnuTogglePanels.Checked)
                set_showPanels(m_showPanels);

            if (m_showControl != mnuToggleControlDisplay.Checked)
                set_showControl(m_showControl);

            if (m_showIDColumn != mnuToggleNameDisplay.Checked)
                set_showIDColumn(m_showIDColumn);
        }
        /// <summary>
        /// Inserts or removes the ID column and shifts the icon and sort indices to match.
        /// </summary>
        private void set_showIDColumn(bool value)
        {
            try
            {
                SaveSelection();
                m_showIDColumn = value;
                mnuToggleNameDisplay.Checked = m_showIDColumn;
                if (m_showIDColumn)//user pref is show ID column
                {
                    // The ID column goes just before the icon column. With status shown and icons
                    // at 1, the icons move to 2 and the ID column goes in at 1.
                    iconColumn++;
                    IDColumn = iconColumn - 1;
                    if (sortColumn == IDColumn)
                        sortColumn++;
                    // The header text follows the current view.
                    if (mnuIDView.Checked)
                        IDColumnStorage.Text = NordeDor.ElviLio.Properties.Resources.UserID;
                    else if (mnuNameView.Checked)
                        IDColumnStorage.Text = NordeDor.ElviLio.Properties.Resources.Name;
                    userList.Columns.Insert(IDColumn, IDColumnStorage);
                }
                else
                {
                    // A clone of the header and its current width are kept so showing the column
                    // again restores how it looked.
                    IDColumnStorage = (ColumnHeader)(this.userList.Columns[IDColumn].Clone());
                    IDColumnStorage.Width = this.userList.Columns[IDColumn].Width;
                    userList.Columns.RemoveAt(IDColumn);

                    iconColumn--;
                    // Sort indices past the removed column shift down by one so they still point
                    // at the same column.
                    if (sortColumn > IDColumn)
                        sortColumn--;
                    IDColumn = -2;
                }
                timForceRefresh.Stop();
                RefreshList();
                RestoreSelection();
                checkAnonymousMode();

            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Turns the control icon on or off; the icon column is removed only when the panel icon is
        /// also off, and comes back when either is on.
        /// </summary>
        private void set_showControl(bool value)
        {
            try
            {
                SaveSelection();
                m_showControl = value;
                mnuToggleControlDisplay.Checked = m_showControl;
                if (!m_showPanels && !m_showControl)
                {
                    if (bActivityIsVis)
                    {
                        // This keeps the header object itself, not a clone.
                        iconColumnStorage = this.userList.Columns[iconColumn];
                        userList.Columns.RemoveAt(iconColumn);
                        bActivityIsVis = false;
                    }
                }
                else if (m_showControl && !m_showPanels)
                {
                    if (!bActivityIsVis)
                    {
                        userList.Columns.Insert(iconColumn, iconColumnStorage);
                        bActivityIsVis = true;
                    }
                }
                else if (m_showControl && m_showPanels && !bActivityIsVis)
                {
                    userList.Columns.Insert(iconColumn, iconColumnStorage);
                    bActivityIsVis = true;
                }
                timForceRefresh.Stop();
                RefreshList();
                RestoreSelection();
                checkAnonymousMode();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Same column rules as set_showControl, driven by the panels flag.
        /// </summary>
        private void set_showPanels(bool value)
        {
            try
            {
                SaveSelection();
                m_showPanels = value;
                mnuTogglePanels.Checked = m_showPanels;
                if (!m_showPanels && !m_showControl)
                {
                    if (bActivityIsVis)
                    {
                        iconColumnStorage = this.userList.Columns[iconColumn];
                        userList.Columns.RemoveAt(iconColumn);
                        bActivityIsVis = false;
                    }
                }
                else if (m_showPanels && !m_showControl)
                {
                    if (!bActivityIsVis)
                    {
                        userList.Columns.Insert(iconColumn, iconColumnStorage);
                        bActivityIsVis = true;
                    }
                }
                else if (m_showPanels && m_showControl && !bActivityIsVis)
                {
                    userList.Columns.Insert(iconColumn, iconColumnStorage);
                    bActivityIsVis = true;
                }
                timForceRefresh.Stop();
                RefreshList();
                RestoreSelection();
                checkAnonymousMode();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Turning alerts on or off does not change messages already queued.
        /// </summary>
        public void set_alertUser(bool value)
        {
            m_alertUser = value;
            mnuToggleAlert.Checked = m_alertUser;
        }

        /// <summary>
        /// Accepts only 1 to 10 and turns alerts on when needed; any other value is ignored.
        /// </summary>
        public void set_alertCountLimit(int value)
        {
            if (value <= 10 && value > 0)
            {
                if (!m_alertUser)
                    set_alertUser(true);
                m_alertCountLimit = value;
            }
        }

        public int getAlertCountLimit()
        {
            return m_alertCountLimit;
        }

        public bool getAlertUser()
        {
            return m_alertUser;
        }

        /// <summary>
        /// Shows or hides the status column, which is always at position 0 when shown, and shifts
        /// the ID, icon and sort indices by one.
        /// </summary>
        private void set_showStatus(bool value)
        {
            try
            {
                SaveSelection();
                m_showStatus = value;
                mnuToggleStatus.Checked = m_showStatus;
                if (m_showStatus)
                {
                    statusColumn = 0;
                    IDColumn++;
                    iconColumn++;
                    // The sort index moves with the columns unless no column has been sorted yet
                    // (-1).
                    if (sortColumn != -1)
                        sortColumn++;
                    userList.Columns.Insert(statusColumn, statusColumnStorage);
                }
                else
                {
                    // The cloned header and its width are kept for putting the column back.
                    statusColumnStorage = (ColumnHeader)(this.userList.Columns[statusColumn].Clone());
                    statusColumnStorage.Width = this.userList.Columns[statusColumn].Width;
                    this.userList.Columns.RemoveAt(statusColumn);

                    statusColumn = -2;
                    IDColumn--;
                    iconColumn--;
                    if (sortColumn != -1)
                        sortColumn--;
                }
                timForceRefresh.Stop();
                RefreshList();
                RestoreSelection();
                checkAnonymousMode();

            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Rebuilds both the rows and the key, since each has its own letter labels.
        /// </summary>
        private void set_useLetters(bool value)
        {
            try
            {
                SaveSelection();
                m_useLetters = value;
                mnuToggleLetters.Checked = m_useLetters;
                timForceRefresh.Stop();
                RefreshList();
                PopulateKey(myStatuses);
                RestoreSelection();
                checkAnonymousMode();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            finally
            {
                timForceRefresh.Start();
            }
        }

        /// <summary>
        /// Checks to see if we're in Anonymous Mode, then, shows message
        /// </summary>
        private void checkAnonymousMode()
        {
            // The anonymous-mode label appears only when all six display options are off, leaving
            // rows without any text or icons.
            if (m_showControl || m_showIDColumn ||
                m_showNames || m_showPanels ||
                m_showStatus || m_useLetters)
            {
                //we are NOT in anonymous mode
                m_AnonymousMode.Visible = false;
            }
            else
            {
                //WE ARE in anonymous mode
                m_AnonymousMode.BackColor = Color.White;//cleans up bottom boarder
                // A white background is set just before the label is shown.
                m_AnonymousMode.Visible = true;
            }
        }

        /// <summary>
        /// In cases of Yellow, White, and Lime, swap color for readability.
        /// </summary>
        /// <param name="bColor">The status color.</param>
        /// <returns>Color, a readable color</returns>
        private Color getForeColor(Color bColor)
        {
            // Yellow, White and Lime get black text; every other colour gets white text.
            if (bColor == Color.Yellow ||
                bColor == Color.White ||
                bColor == Color.Lime)
                return Color.Black;
            else return Color.White;
        }

        /// <summary>
        /// Saves the class list selection to be restored when refreshing the list.
        /// </summary>
        private void SaveSelection()
        {

            // Selection is stored as userIDs from each row's Tag, so it survives re-sorting and
            // rebuilding.
            SavedSelectionList.Clear();
            foreach (int index in userList.SelectedIndices)
            {
                SavedSelectionList.Add(userList.Items[index].Tag.ToString());
            }
            if (userList.TopItem != null && userList.TopItem.Index >= 0)
                heldTopIndex = userList.TopItem.Index;
            if (userList.BottomItem != null && userList.BottomItem.Index >= 0)
                heldBottomIndex = userList.BottomItem.Index;

        }

        /// <summary>
        /// Scrolls back to the saved range and reselects the saved users by looking up their
        /// current positions in allUsers. If nothing ends up selected, the host is told the
        /// selection can be given control, and painting is turned back on.
        /// </summary>
        private void RestoreSelection()
        {
            userList.SelectedItems.Clear();
            if (heldTopIndex > -1)
            {
                if (userList.Items.Count > heldBottomIndex)
                {
                    // The bottom row is scrolled into view first and the top row second, so the
                    // old top row ends up visible.
                    userList.EnsureVisible(heldBottomIndex);
                }
                if (userList.Items.Count > heldTopIndex)
                {
                    userList.EnsureVisible(heldTopIndex);
                }
            }
            foreach (string id in SavedSelectionList)
            {
                for (int j = 0; j < allUsers.Count; j++)
                {
                    if (allUsers[j].userID == id)
                    {
                        // Row j is selected because RefreshList builds row j from allUsers[j].
                        userList.Items[j].Selected = true;
                        break;
                    }
                }
                // Stops early once every saved user is selected again.
                if (userList.SelectedIndices.Count == SavedSelectionList.Count)
                    break;
            }

            //no list selection .
            if (userList.SelectedItems.Count == 0)
            {
                if (SelectedUsersStateChanged != null)
                    SelectedUsersStateChanged(true);
            }
            this.userList.SuppressPaint = false;
        }
        /// <summary>
        /// Enables the control and group menu items by code: 1 all three, 2 control only, 3 groups
        /// only. Any other code disables all three and throws, which the catch logs.
        /// </summary>
        public void setPartAndGroupControl(int theCode)
        {
            try
            {
                switch (theCode)
                {
                    case 1:
                        this.mnuGiveControl.Enabled = true;
                        this.mnuRemoveControl.Enabled = true;
                        this.mnuPutInGroup.Enabled = true;
                        break;
                    case 2:
                        this.mnuGiveControl.Enabled = true;
                        this.mnuRemoveControl.Enabled = true;
                        this.mnuPutInGroup.Enabled = false;
                        break;
                    case 3:
                        this.mnuGiveControl.Enabled = false;
                        this.mnuRemoveControl.Enabled = false;
                        this.mnuPutInGroup.Enabled = true;
                        break;
                    default:
                        this.mnuGiveControl.Enabled = false;
                        this.mnuRemoveControl.Enabled = false;
                        this.mnuPutInGroup.Enabled = false;
                        throw new ArgumentException("Unexpected input: " + theCode.ToString());
                }
                // When giving control is possible and rows are selected, the host is told the
                // selection is ready.
                if (mnuGiveControl.Enabled && userList.SelectedIndices != null && userList.SelectedIndices.Count > 0)
                {
                    if (SelectedUsersStateChanged != null)
                        SelectedUsersStateChanged(true);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        private void mnuPutInGroup_Click(object sender, EventArgs e)
        {
            try
            {
                //do not let the user give control to people in groups
                setPartAndGroupControl(3);
                // Only the first selected user is passed on.
                GroupChange(allUsers[userList.SelectedIndices[0]].userID);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }
        /// <summary>
        /// Rebuilds every row and embedded control from allUsers in its current order, then sets
        /// minimum column widths, redraws the pie and updates the participant count. Does nothing
        /// while updates are disallowed.
        /// </summary>
        private void RefreshList()
        {
            try
            {
                if (!myAllowUpdates)
                    return;
                this.SuspendLayout();
                // Marks the rebuild so the next selection change turns painting back on.
                isBusy = true;
                userList.ClearEmbeddedControls();
                userList.Items.Clear();
                int width = 16;
                for (int i = 0; i < allUsers.Count; i++)
                {
                    string userIDToOutput = string.Empty;
                    //Apply class properties set by teacher
                    if (m_showNames && allUsers[i].fname == string.Empty)
                    {
                        userIDToOutput = allUsers[i].lname;
                    }
                    else if (m_showNames)
                    {
                        // The resource format string combines last and first name.
                        userIDToOutput = string.Format(NordeDor.ElviLio.Properties.Resources.NameConcat, allUsers[i].lname, allUsers[i].fname);
                    }
                    else
                    {
                        userIDToOutput = allUsers[i].userID;
                    }

                    ListViewItem li;
                    // Cell texts follow the visible columns; status and icon cells stay empty
                    // because embedded controls fill them. With status, ID and icons shown, a row
                    // is {"", name, ""}.
                    if (m_showIDColumn)
                    {
                        if (m_showStatus && (m_showControl || m_showPanels))
                            li = new ListViewItem(new string[] { string.Empty, userIDToOutput, string.Empty });
                        else if (m_showStatus)
                            li = new ListViewItem(new string[] { string.Empty, userIDToOutput });
                        else if ((m_showControl || m_showPanels))
                            li = new ListViewItem(new string[] { userIDToOutput, string.Empty });
                        else
                            li = new ListViewItem(userIDToOutput);
                    }
                    else
                    {
                        if (m_showStatus && (m_showControl || m_showPanels))
                            li = new ListViewItem(new string[] { string.Empty, string.Empty });
                        else if (m_showStatus)
                            li = new ListViewItem(string.Empty);
                        else if (m_showControl || m_showPanels)
                            li = new ListViewItem(string.Empty);
                        else //if we got here, we're in anon mode - which, we can't really test for since there's no text display
                            li = new ListViewItem();

                    }

                    // The Tag holds the userID, which SaveSelection reads back.
                    li.Tag = allUsers[i].userID;
                    userList.Items.Add(li);
                    if (m_showStatus && allUsers[i].status != null)
                    {
                        Label ll = new Label();
                        ll.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                        ll.BorderStyle = BorderStyle.FixedSingle;

                        ll.Size = new System.Drawing.Size(16, 16);
                        ll.TextAlign = ContentAlignment.TopCenter;
                        if (m_useLetters)
                            ll.Text = allUsers[i].status.StatusLetter;
                        ll.BackColor = Color.FromName(allUsers[i].status.StatusColor);
                        ll.ForeColor = getForeColor(ll.BackColor);
                        // The row index is stored in the label's Tag so Rl_MouseUp can find the
                        // row.
                        ll.Tag = i;
                        ll.MouseUp += new MouseEventHandler(this.Rl_MouseUp);
                        ll.DoubleClick += new EventHandler(this.userList_DoubleClick);

                        userList.AddEmbeddedControl(ll, statusColumn, i, DockStyle.None);
                    }
                    if (m_showControl || m_showPanels)
                    {
                        // The icon row shows the group number, the control icon and the panel icon
                        // with a count, each only when it applies and its display option is on.
                        NordeDorIconRow R = new NordeDorIconRow(new Size(16, 16));
                        R.Tag = i;
                        R.IconDoubleClicked += new NordeDorIconRow.IconDoubleClickedDelegate(this.R_IconDoubleClicked);
                        R.IconMouseUp += new MouseEventHandler(this.Rl_MouseUp);
                        R.MouseUp += new MouseEventHandler(this.Rl_MouseUp);

                        try
                        {
                            if (allUsers[i].groupNum != 0)
                            {
                                R.AddGroupNum(allUsers[i].groupNum);
                            }
                        }
                        catch (Exception ex)
                        {
                            NordeDor.Common.Log.WriteException(ex);
                        }

                        if (allUsers[i].control && m_showControl)
                        {
                            R.AddIcon(Icons.Images[(int)Icon.Control]);
                        }
                        if (allUsers[i].panels && m_showPanels)
                        {
                            R.AddIcon(Icons.Images[(int)Icon.Panels]);
                            if (allUsers[i].countPanels > 1)
                                R.AddCount(allUsers[i].countPanels);
                        }

                        // Records the widest icon row, at least 16 pixels, to use as the icon
                        // column's minimum width.
                        if (R.Width > width)
                        {
                            width = R.Width;
                        }
                        userList.AddEmbeddedControl(R, iconColumn, i, DockStyle.Left);
                    }
                }
                // The minimum width is applied to every column index, including the -2 that marks
                // a hidden column.
                userList.SetMinimumWidth(IDColumn, 16);
                userList.SetMinimumWidth(statusColumn, 16);
                if (bActivityIsVis == true)
                {
                    if (m_showControl || m_showPanels)
                    {
                        userList.SetMinimumWidth(iconColumn, width);
                    }
                }
                RedrawPieChart();
                lblUserCount.Text = string.Format(NordeDor.ElviLio.Properties.Resources.ParticipantsInSession, System.Convert.ToString(allUsers.Count));
                // The button follows the count label, whose width changes with the text.
                btnSelectAll.Left = lblUserCount.Right + 5;

                this.ResumeLayout();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
                // On each of the first three failures, the host is sent the roster before it is
                // cleared; the third failure also shows an error box.
                if (numFails < 3)
                {
                    SynchParticipants(allUsers);
                    allUsers.Clear();
                    numFails++;
                    if (numFails == 3)
                    {
                        MessageBox.Show(this, NordeDor.ElviLio.Properties.Resources.SessionListError);
                    }
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Clears the static instance so setOptions no longer reaches this control, and stops
            // both timers before disposing them.
            if (disposing)
            {
                m_Instance = null;
                if (timForceRefresh != null)
                {
                    timForceRefresh.Stop();
                    timForceRefresh.Dispose();
                }
                if (timParticipantSynch != null)
                {
                    timParticipantSynch.Stop();
                    timParticipantSynch.Dispose();
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion methods
        /// <summary>
        /// Every 60 seconds while visible, sends the full roster so the host can reconcile it;
        /// nothing is sent when the list is empty.
        /// </summary>
        void timParticipantSynch_Tick(object sender, EventArgs e)
        {

            if (allUsers.Count > 0)
            {
                SynchParticipants(allUsers);
            }
        }

        /// <summary>
        /// Changes the Participant Update timer.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance
        /// containing the event data.</param>
        private void NordeDorClassStatus2_VisibleChanged(object sender, EventArgs e)
        {
            // The synchronisation timer runs only while the control is visible.
            if (this.Visible)
            {
                timParticipantSynch.Start();
            }
            else
            {
                timParticipantSynch.Stop();
            }
        }

        /// <summary>
        /// Applies a name/ID preference from outside, setting the check marks and rebuilding the
        /// view, without raising UserNamePrefChanged.
        /// </summary>
        public void Preference_StatusUseName_Changed(bool useName)
        {
            if (useName)
            {
                this.mnuNameView.Checked = true;
                this.mnuIDView.Checked = false;
            }
            else
            {
                this.mnuNameView.Checked = false;
                this.mnuIDView.Checked = true;
            }
            SetUpView(useName);
        }

        /// <summary>
        /// Switches between names and IDs, renames the ID column header when that column is shown,
        /// then re-sorts and rebuilds, since the ID sort key depends on this choice.
        /// </summary>
        private void SetUpView(bool useName)
        {
            SaveSelection();
            this.mnuNameView.Checked = useName;
            this.mnuIDView.Checked = !useName;
            m_showNames = useName;
            string s = "";
            if (useName)
            {
                s = NordeDor.ElviLio.Properties.Resources.Name;
            }
            else
                s = NordeDor.ElviLio.Properties.Resources.UserID;
            if (m_showIDColumn)
                userList.Columns[IDColumn].Text = s;
            timForceRefresh.Stop();
            doSort();
            RefreshList();
            timForceRefresh.Start();
            RestoreSelection();
        }

        #region form stuff

        /// <summary>
        /// Registers this control as the static instance before applying options, so later
        /// setOptions calls reach it; then makes sure the refresh timer is running.
        /// </summary>
        private void NordeDorClassStatus2_Load(object sender, EventArgs e)
        {
            m_Instance = this;
            applyOptions();
            if (!timForceRefresh.Enabled)
                timForceRefresh.Enabled = true;
            timForceRefresh.Start();
        }



        #endregion

        /// <summary>
        /// Clears queued join/leave messages so the next notification starts fresh.
        /// </summary>
        public void ResetNotificationsQueue()
        {
            messageQueue.Clear();
        }

        /// <summary>
        /// Drops the oldest messages past the limit, then joins the rest with the oldest first and
        /// the newest last. A queue of C, B, A (C newest) gives "A", "B", "C" on separate lines.
        /// </summary>
        private string alertUserCompileMessage()
        {
            string toReturn = "";
            while (messageQueue.Count > m_alertCountLimit)
            {
                //remove excess items
                messageQueue.RemoveAt(messageQueue.Count - 1);
            }
            string s = null;
            foreach (string count in messageQueue)
            {
                if (s != null)
                    s = count + Environment.NewLine + toReturn;
                else
                    s = count;
                toReturn = s;
            }
            return toReturn;
        }

        /// <summary>
        /// Allows user notifications
        /// </summary>
        /// <param name="type">The message</param>
        private void alertUser(string type, NordeDor.ElviLio.Commands.StatusUpdate su)
        {
            // Adds a join/leave message and sends the compiled message text; does nothing while
            // alerts are off.
            if (m_alertUser)
            {
                // A name counts as missing when it is null, empty or "NONE" in any letter case.
                bool nullFirstName = su.FirstName == null || string.Compare(su.FirstName, "NONE", true) == 0 || su.FirstName.Length == 0;
                bool nullLastName = su.LastName == null || string.Compare(su.LastName, "NONE", true) == 0 || su.LastName.Length == 0;
                if (!nullFirstName && !nullLastName)
                {
                    messageQueue.Insert(0, string.Format("{0} {1} ({2}) has {3} the Session.", su.FirstName, su.LastName, su.UserID, type));
                }
                else if (!nullFirstName && nullLastName)
                {
                    messageQueue.Insert(0, string.Format("{0} ({1}) has {2} the Session.", su.FirstName, su.UserID, type));
                }
                else
                    messageQueue.Insert(0, string.Format("{0} has {1} the Session.", su.UserID, type));

                if (NewNotification != null)
                    NewNotification(alertUserCompileMessage());
            }
        }

        private void mnuToggleAlert_Click(object sender, EventArgs e)
        {
            set_alertUser(!m_alertUser);
        }

        /// <summary>
        /// Asks the host to show the options dialog.
        /// </summary>
        private void mnuOptionsDialog_Click(object sender, EventArgs e)
        {
            RequestOptionsDialog();
        }

        /// <summary>
        /// Number of rows currently selected in the list.
        /// </summary>
        public int SelectedItemsCount { get { return userList.SelectedItems.Count; } }
        
        /// <summary>
        /// The direction the next ChangeControl call would use.
        /// </summary>
        public bool GiveControlState { get { return _giveControl; } }

        #region button press events

        /// <summary>
        /// Selects every row and moves focus to the list so the selection is shown as active.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            if (userList != null)
            {
                foreach (ListViewItem li in userList.Items)
                {
                    li.Selected = true;
                }
            }
            if (userList != null)
                ActiveControl = userList;
        }

        #endregion
    }
}

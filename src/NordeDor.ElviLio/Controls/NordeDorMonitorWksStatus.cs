/*
 * Shows monitored workstations in an owner-drawn, two-group list with a colour-coded connection
 * history beside it, and raises command events for whichever connected workstations are selected.
 * Data arrives through ProcessWks (one state report), LoadWksList (a full DataTable snapshot) and
 * LoadExpectedWksList (an expected roster). These update the in-memory lists _ConnWks, DisWks,
 * LabList and ClassList, append connect and disconnect entries to lbStatusLog, and set
 * NeedRefresh. tmrRefresh_Tick later rebuilds every row from those lists, keeping the selection
 * and the scroll position. The nested WksStatus class models one workstation and reads display
 * preferences through the static Instance. The nested list view, comparer and subitem classes do
 * the drawing, sorting and icon layout.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using Microsoft.Win32;
using System.Data;
using System.Text;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// One control holds both the data lists and the widgets built from them. The load methods only
    /// edit the lists and set flags. tmrRefresh_Tick is the single place that turns the lists into
    /// list view rows, so list edits and row rebuilds never interleave within one call.
    /// </summary>
    public class NordeDorMonitorWksStatus : System.Windows.Forms.UserControl
    {
        #region Class Variables and Delegates/Events

        /// <summary>
        /// Index of the column that holds each row's display text from WksStatus.ToString. The
        /// UseName setter relabels this column's header, and the list view draws it with ellipsis
        /// truncation.
        /// </summary>
        private const int nPrimaryCol = 1;
        private const int LVM_FIRST = 0x1000;
        /// <summary>
        /// LVM_SCROLL is the list-view scroll message, LVM_FIRST plus 20. tmrRefresh_Tick sends it
        /// after a rebuild, because Items.Clear leaves the list scrolled back to the top.
        /// </summary>
        private const int LVM_SCROLL = (LVM_FIRST + 20);

        /// <summary>
        /// Set by the constructor and cleared in Dispose, so it refers to the most recently
        /// constructed control. WksStatus reads UseName and ShowWorkstationName through it and
        /// falls back to names-on, workstation-names-off when it is null.
        /// </summary>
        private static NordeDorMonitorWksStatus m_Instance;

        /// <summary>
        /// True only while tmrRefresh_Tick is between clearing and refilling the rows.
        /// </summary>
        private bool bBusy;
        private bool bLastVisible;
        private bool bAlllowUpdate;
        private bool bIsVertical;
        private bool bSupressLayoutChanges;
        private bool bLayoutHasChange;
        private bool bUseName;
        private bool bShowWorkstationName;
        private bool bAllWksCleared;
        /// <summary>
        /// Starts true so the first timer tick builds the list, header row included, before any
        /// workstation data arrives.
        /// </summary>
        private bool bNeedsRefresh = true;
        private bool bConnectionHistoryVisible = true;

        /// <summary>
        /// Text of the sentinel row that tmrRefresh_Tick adds first to the connected group.
        /// Selection handling, the comparers and the drawing code recognise that row only by this
        /// exact text. The list view and each comparer repeat the same literal, so every copy must
        /// stay identical.
        /// </summary>
        private string sListHeader = "MCRHEADEROBJECT";

        /// <summary>
        /// Currently connected workstations, one WksStatus each. CheckIfOnline replaces an entry in
        /// place when a newer report differs, and disconnects move entries from here to DisWks.
        /// </summary>
        private List<WksStatus> _ConnWks = new List<WksStatus>();
        /// <summary>
        /// Not-connected workstations, shown in the second group. It is filled by disconnect
        /// detection and by LoadExpectedWksList, and pruned by CleanUpDuplicates whenever a
        /// matching workstation is connected.
        /// </summary>
        public List<WksStatus> DisWks = new List<WksStatus>();
        /// <summary>
        /// LabList and ClassList record every workstation seen or expected, split by type, and are
        /// cleared only by Reset. CleanUpDuplicates uses them to log a disconnect for any recorded
        /// workstation that is in neither live list.
        /// </summary>
        private List<WksStatus> LabList = new List<WksStatus>();
        private List<WksStatus> ClassList = new List<WksStatus>();
        /// <summary>
        /// UniqueIDs written by SaveSelection just before the rows are cleared, and read by
        /// RestoreSelection after they are rebuilt.
        /// </summary>
        private List<Guid> SelectedList = new List<Guid>();

        /// <summary>
        /// -1 means no vertical position has been captured yet. After a successful capture the
        /// value stays until the next successful capture, so a failed capture reuses the older
        /// position.
        /// </summary>
        private int tmpVScroll = -1;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListBox lbStatusLog;
        private System.Windows.Forms.GroupBox gbStatusLog;
        internal System.Windows.Forms.Label lblConnectedWks;
        private System.Windows.Forms.ImageList imgButtonIcons;
        private System.Windows.Forms.ImageList imgListIcons;
        private NordeDorListView dlvWks;
        private NordeDorColumnHeader dchWks;
        private NordeDorColumnHeader dchSts;
        private System.Windows.Forms.Timer tmrScroll;
        private System.Windows.Forms.GroupBox gbLegend;
        private System.Windows.Forms.PictureBox pbLab;
        private System.Windows.Forms.PictureBox pbAdhoc;
        private System.Windows.Forms.PictureBox pb1to1;
        private System.Windows.Forms.Label lblAdHoc;
        private System.Windows.Forms.Label lbl1to1;
        private System.Windows.Forms.Label lblLab;
        private System.Windows.Forms.ContextMenu ctxMnuItem;
        private System.Windows.Forms.MenuItem mnuDetail;
        private System.Windows.Forms.MenuItem mnuItem1;
        private System.Windows.Forms.MenuItem mnuAttention;
        private System.Windows.Forms.MenuItem mnuBlock;
        private System.Windows.Forms.MenuItem mnuURLFilter;
        private System.Windows.Forms.MenuItem mnuRefresh;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem mnuOpenURL;
        private System.Windows.Forms.MenuItem mnuOpenApps;
        private System.Windows.Forms.MenuItem mnuCloseApps;
        private System.Windows.Forms.MenuItem mnuShutdown;
        private System.Windows.Forms.ContextMenu ctxStatMenu;
        private System.Windows.Forms.MenuItem mnuSendFiles;
        private System.Windows.Forms.MenuItem mnuRequestFiles;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem mnuCopy2Clip;
        private System.Windows.Forms.ColumnHeader dchType;
        private System.Windows.Forms.Button btnHide;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.ListView lvHeader;
        private System.Windows.Forms.Timer tmrRefresh;

        /*
         * Events
         */

        public delegate void OpenURL(ArrayList arr);

        /// <summary>
        /// The host handles these command events. The ArrayList versions receive the UniqueIDs
        /// collected by RetrieveSelectedWorkstations, which is an empty list when nothing in dlvWks
        /// is selected, the state that Select_All leaves.
        /// </summary>
        public event OpenURL OpenURL_Click;

        /// <summary>
        /// Appends to arr rather than replacing it, so each menu handler passes a fresh list. A
        /// null arr is ignored. An exception is logged and leaves arr with whatever was added
        /// before it.
        /// </summary>
        private void RetrieveSelectedWorkstations(ref ArrayList arr)
        {
            try
            {
                if (arr != null)
                {
                    foreach (NordeDorListViewItem _DlvItem in dlvWks.SelectedItems)
                    {
                        // Groups[0] is the connected group. Disconnected rows cannot be targets of
                        // a command, and the header row is dropped by the Tag test below because
                        // it has no Tag.
                        if (_DlvItem.Group == dlvWks.Groups[0])
                        {
                            if (_DlvItem.Tag != null)
                            {
                                if (_DlvItem.Tag.GetType() == typeof(WksStatus))
                                {
                                    arr.Add(((WksStatus)_DlvItem.Tag).UniqueID);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        public delegate void SelectionChanged(System.Collections.ArrayList arr);

        /// <summary>
        /// Unlike the command events, this one carries WksStatus objects from
        /// dlvWks_SelectedIndexChanged, or an empty list when Select_All runs.
        /// </summary>
        public event SelectionChanged Selection_Changed;

        public delegate void RefreshList();

        /// <summary>
        /// Refresh, SendFiles and RequestFiles carry no arguments. getSelectedUsers and the other
        /// public getters expose the current selection.
        /// </summary>
        public event RefreshList Refresh_Click;

        public delegate void DetailScreenshot(ArrayList arr);

        public event DetailScreenshot DetailScreenshot_Click;

        public delegate void AttentionScreen(ArrayList arr);

        public event AttentionScreen Attention_Click;

        public delegate void AppBlock(ArrayList arr);

        public event AppBlock AppBlock_Click;

        public delegate void TransferFile(ArrayList arr);

        public event UrlFiltering UrlFiltering_Click;

        public delegate void UrlFiltering(ArrayList arr);

        public delegate void OpenApps(ArrayList arr);

        public event OpenApps OpenApplications_Click;

        public delegate void CloseApps(ArrayList arr);

        public event CloseApps CloseApplications_Click;

        public delegate void ShutdownWks(ArrayList arr);

        public event ShutdownWks ShutDownWks_Click;

        public delegate void SendFiles();

        public event SendFiles SendFiles_Click;

        public delegate void RequestFiles();

        public event RequestFiles RequestFiles_Click;

        public delegate void UserNamePrefChangeHandler(bool UseNamePref);

        public void UseName_Changed(bool useName) //This is named oddly for historical reasons
        {
            UseName = useName;
        }

        /// <summary>
        /// Matches UserNamePrefChangeHandler's signature and behaves exactly like UseName_Changed.
        /// Both go through the UseName setter, which relabels the primary column and flags a
        /// rebuild.
        /// </summary>
        public void UserNamePreferenceChanged(bool useNamePref)
        {
            UseName = useNamePref;
        }

        /// <summary>
        /// The type decides the row icon (LAB 0, ONE_TO_ONE 1, ADHOC 2 in imgListIcons), the
        /// ToString text and the duplicate ranking in CleanUpDuplicates. The icon mapping is
        /// written out in switches, so reordering these members does not change the icons.
        /// </summary>
        public enum WORKSTATIONTYPE
        {
            ADHOC,
            LAB,
            ONE_TO_ONE
        }

        /// <summary>
        /// Flag values are 2, 4 and 8, leaving bit 0 unused. CalcAppliedState combines them; for
        /// example, attention plus URL filtering gives 10. HasChange compares the combined value,
        /// so any flag flip counts as a change.
        /// </summary>
        public enum APPLIEDSTATE
        {
            NONE            = 0,
            ATTENTION       = 1 << 1,
            APPLICATION     = 1 << 2,
            URLFILTERING    = 1 << 3
        }

        /// <summary>
        /// Snapshot of one workstation's reported state. A new instance is built for every report,
        /// and CheckIfOnline either keeps the stored instance or swaps in the new one. Equals is
        /// not overridden in this class, so Remove and Contains on these lists match by reference.
        /// </summary>
        public class WksStatus
        {
            #region Public Interface
            public WksStatus() { }

            /// <summary>
            /// A plan name counts as applied when it is non-empty and does not end with the
            /// AllowAll resource text, compared case-insensitively. Attention is set by a non-empty
            /// message or any non-zero flag value. isConnected is set last, so LastConnectionState
            /// ends up false.
            /// </summary>
            public WksStatus(Guid gID, Monitor.MonitorEventWksState state)
            {
                whoid = gID;
                sUserID = state.sDuserId;
                status = state;
                
                if (state.sAppsName != string.Empty && !state.sAppsName.EndsWith(Properties.Resources.AllowAll, StringComparison.OrdinalIgnoreCase))
                {
                    this.Application = true;
                }

                if (state.sUrlBName != string.Empty && !state.sUrlBName.EndsWith(Properties.Resources.AllowAll, StringComparison.OrdinalIgnoreCase))
                {
                    this.UrlFiltering = true;
                }

                this.AppPlanName = state.sAppsName;
                this.UrlPlanName = state.sUrlBName;

                this.AttentionFlag = state.nAttnFlags;

                if (state.sAttnMsg != string.Empty || state.nAttnFlags != 0)
                {
                    this.Attention = true;
                }

                // '1 to 1' is tested before 'Ad-hoc', so a description containing both becomes
                // ONE_TO_ONE. A description containing neither keeps the LAB default. Contains is
                // case-sensitive here.
                if (state.sDescription.Contains("1 to 1"))
                {
                    WksType = WORKSTATIONTYPE.ONE_TO_ONE;
                }
                else if (state.sDescription.Contains("Ad-hoc"))
                {
                    WksType = WORKSTATIONTYPE.ADHOC;
                }

                this.WksVersionString = state.strVersion;

                // Runs after all three booleans are set, because it derives State from them.
                CalcAppliedState();

                this.isConnected = true;
            }

            /// <summary>
            /// Builds a status from roster or snapshot values by chaining through the state
            /// constructor and then filling in the full name and user ID afterwards. URL filtering
            /// is decided here from UrlName: it is set unless the name is empty or equals '*'
            /// followed by AllowAll exactly. That is a whole-string comparison, unlike the suffix
            /// test the state constructor uses.
            /// </summary>
            public WksStatus(Guid gID, string FullName, string UserID, string WksName, string WksDesc, string AppName, string UrlName, int AttnFlag)
                : this(gID, new Monitor.MonitorEventWksState(WksName, WksDesc, AppName, AttnFlag))
            {
                this.sUserID = UserID;
                this.status.sFName = FullName;
                this.status.sDuserId = UserID;
                
                if (UrlName != string.Empty & UrlName != string.Format("*{0}", Properties.Resources.AllowAll))
                {
                    this.UrlFiltering = true;
                }

                this.UrlPlanName = UrlName;

                // Called again because UrlFiltering may have changed after the chained constructor
                // computed State.
                CalcAppliedState();
            }

            public bool  Attention
            {
                get { return bAttention; }
                set { bAttention = value;}
            }

            public int AttentionFlag
            {
                get { return bAttentionFlag; }
                set { bAttentionFlag = value; }
            }

            public bool Application
            {
                get { return bApplication; }
                set { bApplication = value; }
            }

            public string AppPlanName
            {
                get { return sAppPlanName; }
                set { sAppPlanName = value; }
            }

            public bool UrlFiltering
            {
                get { return bURLFiltering; }
                set { bURLFiltering = value; }
            }

            public string UrlPlanName
            {
                get { return sUrlPlanName; }
                set { sUrlPlanName = value; }
            }

            public bool isConnected
            {
                get { return bConnected; }
                set 
                {
                    // Records the value being replaced, so LastConnectionState always holds the
                    // state from before the most recent assignment.
                    this.bLastConnectionState = this.bConnected;
                    bConnected = value;
                }
            }

            public bool LastConnectionState
            {
                get { return bLastConnectionState; }
                set { bLastConnectionState = value; }
            }


            public Guid UniqueID
            {
                get { return whoid; }
                set { whoid = value; }
            }

            public bool UseName
            {
                // With no live control, names are shown.
                get { return Instance == null || Instance.UseName; }
            }

            public bool ShowWorkstationName
            {
                get { return Instance != null && Instance.ShowWorkstationName; }
            }

            public string WksName
            {
                get { return status.sWksName; }
            }

            public string WksUserID
            {
                get { return sUserID; }
            }

            /// <summary>
            /// Each assignment to this property or to RecentlyDisconnected, whether true or false,
            /// adds one to DiscCount.
            /// </summary>
            public bool NewOrReplaced
            {
                get
                {
                    return bNewOrReplaced;
                }

                set
                {
                    nDiscCount++;
                    bNewOrReplaced = value;
                }
            }

            public bool RecentlyDisconnected
            {
                get
                {
                    return bRecentDisconnect;
                }

                set
                {
                    nDiscCount++;
                    bRecentDisconnect = value;
                }
            }

            public int DiscCount
            {
                get { return nDiscCount; }
            }

            public string WksVersionString
            {
                get
                {
                    return sVersion;
                }
                set
                {
                    sVersion = value;
                }
            }

            public int WksVersionNumber
            {
                get
                {
                    int iNumVersion = 0;
                    if (!string.IsNullOrEmpty(this.WksVersionString))
                    {
                        try
                        {
                            string[] strVersion = this.WksVersionString.Split(new char[] { '.' });
                            for (int i = 0; i < 4; i++)
                            {
                                iNumVersion *= 100;
                                // Fewer than four parts throw IndexOutOfRangeException, and a
                                // non-numeric part throws FormatException. Both are logged and
                                // give 0. Parts after the fourth are ignored.
                                iNumVersion += Convert.ToInt32(strVersion[i]);
                            }
                        }
                        catch (Exception ex)
                        {
                            NordeDor.Common.Log.WriteException(ex);
                            iNumVersion = 0;
                        }
                    }
                    return iNumVersion;
                }
            }

            /// <summary>
            /// Text for both the primary column and the history log. With names on, a LAB
            /// workstation shows its description when ShowWorkstationName is set; every other case
            /// shows the full name, or '&lt;No Name&gt;' when it is empty. With names off, every
            /// type shows the user ID.
            /// </summary>
            public override string ToString()
            {
                string sReturned = string.Empty;
                if (UseName)
                {
                    //only show workstation name in lab mode
                    if (WksType == WORKSTATIONTYPE.LAB && ShowWorkstationName)
                    {
                        sReturned = status.sDescription;
                    }
                    else
                    {
                        if (status.sFName == string.Empty)
                        {
                            sReturned = "<No Name>";
                        }
                        else
                        {
                            sReturned = status.sFName;
                        }
                    }
                }
                else
                {
                    switch (WksType)
                    {
                        case WORKSTATIONTYPE.LAB:
                            sReturned = status.sDuserId;
                            break;

                        case WORKSTATIONTYPE.ADHOC:
                            sReturned = status.sDuserId;
                            break;

                        case WORKSTATIONTYPE.ONE_TO_ONE:
                            sReturned = status.sDuserId;
                            break;
                        default:
                            break;
                    }
                }
                return sReturned;
            }

            /// <summary>
            /// True when stat is null or differs in applied state, app plan, attention flags, URL
            /// plan or user ID. CheckIfOnline uses it to decide whether to replace the stored entry
            /// and flag a rebuild.
            /// </summary>
            public bool HasChange(WksStatus stat)
            {
                return (stat == null ||
                        stat.State != this.State ||
                        stat.AppPlanName != this.AppPlanName ||
                        stat.AttentionFlag != this.AttentionFlag ||
                        stat.sUrlPlanName != this.sUrlPlanName ||
                        stat.WksUserID != this.WksUserID ||
                        stat.sUserID != this.sUserID);
            }

            /// <summary>
            /// Returns the reference-based hash, consistent with the inherited reference equality.
            /// </summary>
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            /// <summary>
            /// Public and mutable. The roster constructor writes sFName and sDuserId into it after
            /// construction, and ToString and the log export read it directly.
            /// </summary>
            public Monitor.MonitorEventWksState status = new Monitor.MonitorEventWksState();
            /// <summary>
            /// Stays LAB unless the state constructor finds a one-to-one or ad-hoc marker in the
            /// description.
            /// </summary>
            public WORKSTATIONTYPE WksType = WORKSTATIONTYPE.LAB;
            public APPLIEDSTATE State;
            #endregion Public Interface

            #region Class Variables

            private bool bNewOrReplaced = true;
            private bool bLastConnectionState = false;
            private bool bRecentDisconnect = false;
            private bool bAttention = false;
            private int bAttentionFlag = 0;
            private bool bApplication = false;
            private bool bURLFiltering = false;
            private bool bConnected = false;
            private int nDiscCount = 0;

            private string sUserID = string.Empty;
            private string sAppPlanName = string.Empty;
            private string sUrlPlanName = string.Empty;

            private Guid whoid = Guid.Empty;

            private string sVersion = string.Empty;
            #endregion Class Variables

            #region Internal Functions
            /// <summary>
            /// Rebuilds State from NONE each time, so a flag cleared before the call also drops out
            /// of State. The return value is 0 in every path.
            /// </summary>
            private int CalcAppliedState()
            {
                int hr = 0;

                this.State = APPLIEDSTATE.NONE;

                if(this.Attention)
                {
                    this.State |= APPLIEDSTATE.ATTENTION;
                }

                if(this.Application)
                {
                    this.State |= APPLIEDSTATE.APPLICATION;
                }

                if(this.UrlFiltering)
                {
                    this.State |= APPLIEDSTATE.URLFILTERING;
                }

                return hr;
            }
        #endregion Internal Functions
        }        
        
        /*
         * Log Message Impl
         */
        private enum LogMessageType
        {
            /// <summary>
            /// Plain values, not flags. LogObject uses them to pick the short message code, and
            /// lbStatusLog_DrawItem uses them to pick the text colour.
            /// </summary>
            Connect = 0x0001,
            Disconnect = 0x0002,
            Message = 0x0003
        }

        /// <summary>
        /// One history entry. It keeps a reference to the workstation, not a copy of its name, and
        /// its display text comes from the workstation's ToString at draw time. Because of that,
        /// changing UseName or ShowWorkstationName relabels entries already in the log, which is
        /// why the UseName setter refreshes lbStatusLog.
        /// </summary>
        private class LogObject
        {
            public LogObject(LogMessageType MsgType, WksStatus theworkstation, String MessageContent)
            {
                this.MessageType = MsgType;
                // With empty content, Connect gives 'CON' and every other type, Message included,
                // gives 'DIS'. A null content is not equal to string.Empty, so it is stored as
                // null.
                if(MessageContent == string.Empty)
                {
                    if(MsgType == LogMessageType.Connect)
                    {
                        sMessageContent = "CON";
                    }
                    else
                    {
                        sMessageContent = "DIS";
                    }
                }
                else
                {
                    sMessageContent = MessageContent;
                }
                wsTheWks = theworkstation;
            }

            public LogObject(LogMessageType MsgType, WksStatus Theworkstation) : this(MsgType, Theworkstation, string.Empty) {}

            public LogMessageType MessageType = LogMessageType.Connect;

            public string Name { get { return sName; } }
            public string MsgContent { get { return sMessageContent; } }
            public DateTime EventDT { get { return dtCreated; } }

            private string sName = string.Empty;
            private string sMessageContent = string.Empty;
            /// <summary>
            /// Local time captured when the entry is constructed. It is both the time column in
            /// lbStatusLog and the first field of the exported line.
            /// </summary>
            private DateTime dtCreated = DateTime.Now;
            private WksStatus wsTheWks;

            public override string ToString()
            {
                return wsTheWks.ToString();
            }

            /// <summary>
            /// Produces one export line: timestamp, message code and display name, then a bracketed
            /// block with type name, UniqueID, user ID, full name, workstation name, description
            /// and version. Any exception gives an empty string, so ExportConnectionHistory still
            /// writes a blank line for that entry.
            /// </summary>
            public string ToStringFormatted()
            {
                String ret = string.Empty;
                try
                {
                    string dateTimeFmt = "yyyy-MM-dd HH:mm:ss";
                    string outFmt = "{0}    {1}    {2}   [TYPE: {3}  WHOID: {4}  DUSERID: {5}  FULLNAME: {6}  WKSNAME: {7}  WKSDESC: {8} WKSVER: {9}]";
                    ret = string.Format(outFmt, this.EventDT.ToString(dateTimeFmt), this.MsgContent.ToString(), ToString(), Enum.GetName(this.wsTheWks.WksType.GetType(), this.wsTheWks.WksType), this.wsTheWks.UniqueID.ToString(), this.wsTheWks.status.sDuserId, this.wsTheWks.status.sFName, this.wsTheWks.WksName, this.wsTheWks.status.sDescription, this.wsTheWks.WksVersionString);
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                    ret = string.Empty;
                }
                return ret;
            }

        }


        #endregion

        #region Properties

        /// <summary>
        /// Set by every data or display change and cleared only at the end of tmrRefresh_Tick, so
        /// any number of changes between two ticks costs a single rebuild.
        /// </summary>
        private bool NeedRefresh
        {
            get { return bNeedsRefresh; }
            set { bNeedsRefresh = value; }
        }

        private bool Busy
        {
            get { return bBusy; }
            set { bBusy = value; }
        }

        private bool AllWksCleared
        {
            get { return bAllWksCleared; }
            set { bAllWksCleared = value; }
        }

        private bool LastVisible
        {
            get { return bLastVisible; }
            set { bLastVisible = value; }
        }

        public bool AllowUpdates
        {
            get { return bAlllowUpdate; }
            set { bAlllowUpdate = value; }
        }

        /// <summary>
        /// Collapsing the history box swaps the arrow image and reruns the IsVertical layout, which
        /// gives the list the freed height.
        /// </summary>
        public bool ConnectionVisible
        {
            get { return bConnectionHistoryVisible; }
            set
            {
                bConnectionHistoryVisible = value;
                if (value)
                {
                    btnHide.Image = Properties.Resources.arrowdown;
                }
                else
                {
                    btnHide.Image = Properties.Resources.arrowup;
                }
                // Reassigning IsVertical is how the layout is recomputed for the new history-box
                // size.
                IsVertical = IsVertical;
            }
        }

        public bool ShowWorkstationName
        {
            get { return bShowWorkstationName; }
            set
            {
                bShowWorkstationName = value;
                // Reassigning UseName reapplies the column header and flags a rebuild, so rows
                // pick up the new ToString text.
                UseName = UseName;
            }
        }

        /// <summary>
        /// Lays out the children in one of two arrangements. Vertical stacks list, legend and
        /// history from the top, with the history anchored to the bottom. Horizontal puts legend
        /// and history in a left column and the list to their right. Any exception is logged and
        /// leaves the layout partly applied.
        /// </summary>
        public bool IsVertical
        {
            get { return bIsVertical; }
            set
            {
                bIsVertical = value;
                try
                {
                    int listHeight = this.Height - 55;
                    if (value)
                    {
                        lblConnectedWks.Location = new Point(6, 2);
                        dlvWks.Location = new Point(5, 26);
                        if (ConnectionVisible)
                        {
                            // Example: a 400×600 control with the history visible gives a list of
                            // 375×400 and a history box of 375×122 at y 478. Collapsed, the list
                            // grows to 375×500 and the box shrinks to 20 pixels high.
                            dlvWks.Size = new Size(this.Width - 25, this.Height - 200);
                            gbStatusLog.Size = new Size(this.Width - 25, 122);
                        }
                        else
                        {
                            dlvWks.Size = new Size(this.Width - 25, this.Height - 100);
                            gbStatusLog.Size = new Size(this.Width - 25, 20);
                        }
                        gbLegend.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
                        // Sits directly above the history box: y = Height − history height −
                        // legend height. With Height 600, a history box of 122 and a legend of 52,
                        // that is y 426.
                        gbLegend.Location = new Point(4, this.Height - gbStatusLog.Height - gbLegend.Height);
                        gbStatusLog.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                        gbStatusLog.Location = new Point(6, this.Height - gbStatusLog.Height);
                    }
                    else
                    {
                        lblConnectedWks.Location = new Point(280, 3);
                        gbLegend.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                        gbLegend.Location = new Point(20, 3);
                        gbLegend.Size = new Size(240, 52);
                        dlvWks.Location = new Point(280, 26);
                        // The list takes what is left beside the 240-pixel legend, minus 100. A
                        // 1000-pixel-wide control gives a 660-pixel list that is Height − 55 tall.
                        dlvWks.Size = new Size(this.Width - gbLegend.Width - 100, listHeight);
                        if (ConnectionVisible)
                        {
                            gbStatusLog.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
                            gbStatusLog.Location = new Point(20, gbLegend.Height + 5);
                            // Fills the left column below the legend. With Height 500 and a legend
                            // of 52, the box is 413 pixels high.
                            int logHeight = this.Height - (gbLegend.Height + 35);
                            gbStatusLog.Size = new Size(gbLegend.Width, logHeight);
                        }
                        else
                        {
                            gbStatusLog.Size = new Size(gbLegend.Width, 20);
                            gbStatusLog.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
                            gbStatusLog.Location = new Point(20, this.Height - gbLegend.Height);
                        }
                    }
                    // Called last because the button's position depends on bIsVertical and the
                    // label's width.
                    positionSelectAll();
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }
        }

        /// <summary>
        /// While true, SizeChanged only records LayoutHasChange. Clearing it runs one layout pass
        /// if a resize happened meanwhile, so a batch of resizes costs one layout.
        /// </summary>
        public bool SupressLayoutChanges
        {
            get { return bSupressLayoutChanges; }
            set
            {
                bSupressLayoutChanges = value;
                if (!value && LayoutHasChange)
                {
                    IsVertical = IsVertical;
                    LayoutHasChange = false;
                }
            }
        }

        public bool LayoutHasChange
        {
            get { return bLayoutHasChange; }
            set { bLayoutHasChange = value; }
        }

        /// <summary>
        /// Switches the primary column header between the Name and UserID resources. The row texts
        /// change only on the next tmrRefresh_Tick, which NeedRefresh schedules.
        /// </summary>
        public bool UseName
        {
            get { return bUseName; }
            set
            {
                bUseName = value;
                if (value)
                {
                    dlvWks.Columns[nPrimaryCol].Text = Properties.Resources.Name;
                }
                else
                {
                    dlvWks.Columns[nPrimaryCol].Text = Properties.Resources.UserID;
                }
                NeedRefresh = true;
                // Repaints history entries immediately, since their names come from
                // WksStatus.ToString at draw time.
                lbStatusLog.Refresh();
            }
        }

        public static NordeDorMonitorWksStatus Instance
        {
            get { return m_Instance; }
        }

        /// <summary>
        /// Count is the connected total and OfflineCount the not-connected total; the label shows
        /// both when any are offline.
        /// </summary>
        public int Count
        {
            get { return _ConnWks.Count; }
        }

        public int OfflineCount
        {
            get { return DisWks.Count; }
        }

        #endregion

        #region Constructor and Control Events

        /// <summary>
        /// Runs InitializeComponent first, because everything after it touches the designer-built
        /// controls.
        /// </summary>
        public NordeDorMonitorWksStatus()
        {
            InitializeComponent();
            try
            {
                // Makes this control the one WksStatus consults for display preferences.
                m_Instance = this;
                this.VisibleChanged += new EventHandler(NordeDorMonitorWksStatus_VisibleChanged);
                dlvWks.ContextMenu = ctxMnuItem;
                // Starts in the 'all workstations' state, with the overlay header item selected
                // and nothing in dlvWks selected.
                lvHeader.Items[0].Selected = true;
                // forces creation of the window handle
                this.Handle.ToString();
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Keeps the button just right of the status label. The label sits at x 6 when vertical and
        /// x 280 otherwise, so the offsets of 15 and 285 leave gaps of 9 and 5 pixels.
        /// </summary>
        private void positionSelectAll()
        {
            if (bIsVertical)
            {
                btnSelectAll.Location = new Point(lblConnectedWks.Size.Width + 15, 2);
                return;
            }
            btnSelectAll.Location = new Point(lblConnectedWks.Size.Width + 285, 2);
        }

        /// <summary>
        /// Widens lvHeader by the DPI ratio above 96. For example, 144 DPI gives a scale of 1.5, so
        /// a 100-pixel-wide overlay becomes 150, and the Select All button gets 3 extra pixels of
        /// height.
        /// </summary>
        private void NordeDorMonitorWksStatus_Load(object sender, EventArgs e)
        {
            int dpi = 96;
            float scale = 1f;
            try
            {
                System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(this.Handle);
                dpi = (int)g.DpiX;
                g.Dispose();
                if (dpi > 96)
                {
                    scale = dpi / 96f;
                    btnSelectAll.Size = new Size(btnSelectAll.Size.Width, btnSelectAll.Size.Height + 3);
                    lvHeader.Size = new Size((int)(lvHeader.Size.Width * scale), lvHeader.Size.Height);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Sets which commands are available. With exactly one row selected, every command is
        /// enabled for a connected row and disabled for a not-connected one. With several rows, or
        /// none, Detail is disabled and the rest are enabled, whichever groups the rows are in.
        /// </summary>
        private void ctxMnuItem_Popup(object sender, EventArgs e)
        {
            if (dlvWks.SelectedItems.Count == 1)
            {
                if (dlvWks.SelectedItems[0].Group == dlvWks.Groups[0])
                {
                    mnuDetail.Enabled = true;
                    mnuAttention.Enabled = true;
                    mnuBlock.Enabled = true;
                    mnuURLFilter.Enabled = true;
                    mnuRefresh.Enabled = true;
                    mnuOpenApps.Enabled = true;
                    mnuCloseApps.Enabled = true;
                    mnuShutdown.Enabled = true;
                    mnuRequestFiles.Enabled = true;
                    mnuSendFiles.Enabled = true;
                }
                else
                {
                    mnuDetail.Enabled = false;
                    mnuAttention.Enabled = false;
                    mnuBlock.Enabled = false;
                    mnuURLFilter.Enabled = false;
                    mnuRefresh.Enabled = false;
                    mnuOpenApps.Enabled = false;
                    mnuCloseApps.Enabled = false;
                    mnuShutdown.Enabled = false;
                    mnuRequestFiles.Enabled = false;
                    mnuSendFiles.Enabled = false;
                }
            }
            else if (dlvWks.SelectedItems.Count > 1)
            {
                // Counts selected rows in the connected group. Both outcomes of the comparison
                // below set the same enabled states.
                int nConnected = 0;
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group == dlvWks.Groups[0])
                    {
                        nConnected++;
                    }
                }

                if (nConnected != dlvWks.SelectedItems.Count)
                {
                    mnuDetail.Enabled = false;
                    mnuAttention.Enabled = true;
                    mnuBlock.Enabled = true;
                    mnuURLFilter.Enabled = true;
                    mnuRefresh.Enabled = true;
                    mnuOpenApps.Enabled = true;
                    mnuCloseApps.Enabled = true;
                    mnuShutdown.Enabled = true;
                    mnuRequestFiles.Enabled = true;
                    mnuSendFiles.Enabled = true;
                }
                else
                {
                    mnuDetail.Enabled = false;
                    mnuAttention.Enabled = true;
                    mnuBlock.Enabled = true;
                    mnuURLFilter.Enabled = true;
                    mnuRefresh.Enabled = true;
                    mnuOpenApps.Enabled = true;
                    mnuCloseApps.Enabled = true;
                    mnuShutdown.Enabled = true;
                    mnuRequestFiles.Enabled = true;
                    mnuSendFiles.Enabled = true;
                }
            }
            else
            {
                mnuDetail.Enabled = false;
                mnuAttention.Enabled = true;
                mnuBlock.Enabled = true;
                mnuRefresh.Enabled = true;
                mnuURLFilter.Enabled = true;
                mnuOpenApps.Enabled = true;
                mnuCloseApps.Enabled = true;
                mnuShutdown.Enabled = true;
                mnuRequestFiles.Enabled = true;
                mnuSendFiles.Enabled = true;
            }
        }

        /// <summary>
        /// Sends only the first qualifying selected workstation, then stops, so the Detail event
        /// receives at most one ID.
        /// </summary>
        private void mnuDetail_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                foreach (NordeDorListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group == dlvWks.Groups[0] && item.Tag != null && item.Tag.GetType() == typeof(WksStatus))
                    {
                        arr.Add(((WksStatus)item.Tag).UniqueID);
                        DetailScreenshot_Click(arr);
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuAttention_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                Attention_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuBlock_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                AppBlock_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuURLFilter_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                UrlFiltering_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuRefresh_Click(object sender, EventArgs e)
        {
            Refresh_Click();
        }

        private void mnuOpenURL_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                OpenURL_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuOpenApps_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                OpenApplications_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuCloseApps_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                CloseApplications_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuShutdown_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arr = new ArrayList();
                RetrieveSelectedWorkstations(ref arr);
                ShutDownWks_Click(arr);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void mnuRequestFiles_Click(object sender, EventArgs e)
        {
            RequestFiles_Click();
        }

        private void mnuSendFiles_Click(object sender, EventArgs e)
        {
            SendFiles_Click();
        }

        /// <summary>
        /// Clearing the selection raises SelectedIndexChanged, which then falls back to Select_All.
        /// </summary>
        private void NordeDorMonitorWksStatus_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                dlvWks.SelectedItems.Clear();
            }
        }

        /// <summary>
        /// Enables Copy only when the history has entries.
        /// </summary>
        private void ctxStatMenu_Popup(object sender, EventArgs e)
        {
            try
            {
                if (lbStatusLog.Items.Count > 0)
                {
                    mnuCopy2Clip.Enabled = true;
                }
                else
                {
                    mnuCopy2Clip.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Clipboard.SetText rejects an empty string. The popup enables this item only when the log
        /// has entries, and each entry appends at least a line break.
        /// </summary>
        private void mnuCopy2Clip_Click(object sender, EventArgs e)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                ExportConnectionHistory(sb);
                Clipboard.SetText(sb.ToString(), TextDataFormat.Text);
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// One-shot: selecting the last entry scrolls lbStatusLog to it, and the timer then stops
        /// until ProcessWks or LoadWksList starts it again after adding log entries.
        /// </summary>
        private void tmrScroll_Tick(object sender, EventArgs e)
        {
            try
            {
                if (lbStatusLog.Items.Count > 0)
                {
                    lbStatusLog.SelectedIndex = lbStatusLog.Items.Count - 1;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            tmrScroll.Stop();
        }

        /// <summary>
        /// Draws each history entry as three runs on one line: time in black, the message code in
        /// blue for Connect, red for Disconnect and black otherwise, and the workstation's current
        /// display name in black.
        /// </summary>
        private void lbStatusLog_DrawItem(object sender, DrawItemEventArgs e)
        {
            try
            {
                // The index guard skips draw calls for index −1 or an index past the end, which
                // can occur while the list is empty or changing.
                if (lbStatusLog.Items.Count > 0 && e.Index >= 0 && e.Index < lbStatusLog.Items.Count)
                {
                    StringFormat format = StringFormat.GenericTypographic;
                    LogObject logObj = (LogObject)lbStatusLog.Items[e.Index];
                    Brush msgBrush = Brushes.Black;

                    // The background is painted only for unselected entries.
                    if ((e.State & DrawItemState.Selected) == 0)
                    {
                        e.DrawBackground();
                    }

                    switch (logObj.MessageType)
                    {
                        case LogMessageType.Connect:
                            msgBrush = Brushes.Blue;
                            break;
                        case LogMessageType.Disconnect:
                            msgBrush = Brushes.Red;
                            break;
                        default:
                            msgBrush = Brushes.Black;
                            break;
                    }

                    string sTime = string.Format(Properties.Resources.MeasureStringWithSpacing, logObj.EventDT.ToString("HH:mm:ss"));
                    string sMsg = string.Format(Properties.Resources.MeasureStringWithSpacing, logObj.MsgContent.ToString());

                    int xTime = e.Bounds.X + 2;
                    int y = e.Bounds.Y;
                    // Each run starts where the measured width of the previous formatted string
                    // ends. The same strings are measured and drawn, so the runs do not overlap.
                    int xMsg = Convert.ToInt32(e.Graphics.MeasureString(sTime, e.Font).Width) + xTime;
                    int xName = Convert.ToInt32(e.Graphics.MeasureString(sMsg, e.Font).Width) + xMsg;

                    e.Graphics.DrawString(sTime, lbStatusLog.Font, Brushes.Black, new PointF((float)xTime, (float)y), format);
                    e.Graphics.DrawString(sMsg, lbStatusLog.Font, msgBrush, new PointF((float)xMsg, (float)y), format);
                    e.Graphics.DrawString(logObj.ToString(), lbStatusLog.Font, Brushes.Black, new PointF((float)xName, (float)y), format);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Writes one line per history entry in list order, which is insertion order because
        /// entries are only appended. An exception stops the export and keeps the lines already
        /// written to sb.
        /// </summary>
        public void ExportConnectionHistory(StringBuilder sb)
        {
            try
            {
                foreach (LogObject logObj in lbStatusLog.Items)
                {
                    sb.AppendLine(logObj.ToStringFormatted());
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void btnHide_Click(object sender, EventArgs e)
        {
            try
            {
                ConnectionVisible = !ConnectionVisible;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Records the IDs of selected connected rows, since Items.Clear in tmrRefresh_Tick drops
        /// all selection. The return value is 0 in every path.
        /// </summary>
        private int SaveSelection()
        {
            int hr = 0;
            try
            {
                SelectedList.Clear();
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group == dlvWks.Groups[0] && item.Tag != null && item.Tag.GetType() == typeof(WksStatus))
                    {
                        SelectedList.Add(((WksStatus)item.Tag).UniqueID);
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return hr;
        }

        /// <summary>
        /// Reselects rebuilt connected rows whose IDs were saved. Ad-hoc entries moved to DisWks
        /// have had their UniqueID cleared, but only the connected group is matched here.
        /// </summary>
        private int RestoreSelection()
        {
            int hr = 0;
            try
            {
                int nRestored = 0;
                foreach (ListViewItem item in dlvWks.Items)
                {
                    if (item.Tag != null && item.Tag.GetType() == typeof(WksStatus) && item.Group == dlvWks.Groups[0] && SelectedList.Contains(((WksStatus)item.Tag).UniqueID))
                    {
                        item.Selected = true;
                        nRestored++;
                    }
                }
                // When nothing could be restored, for example because every selected workstation
                // disconnected, the control falls back to the 'all' state, and Select_All raises
                // Selection_Changed with an empty list.
                if (nRestored == 0)
                {
                    Select_All();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return hr;
        }

        /// <summary>
        /// The only place rows are built. When NeedRefresh is set, it captures scroll and
        /// selection, clears dlvWks, adds the header row, then the connected and disconnected rows,
        /// sorts, restores selection and count text, and scrolls back. Visibility controls whether
        /// this timer runs, so changes that arrive while hidden are applied when the control is
        /// shown.
        /// </summary>
        private void tmrRefresh_Tick(object sender, EventArgs e)
        {
            try
            {
                if (NeedRefresh)
                {
                    try
                    {
                        // Captured before Items.Clear, which resets the scroll position.
                        tmpVScroll = NordeDor.Interop.Win32.GetVerticalScrollPosition(dlvWks.Handle);
                    }
                    catch (Exception ex)
                    {
                        NordeDor.Common.Log.WriteException(ex);
                    }

                    Busy = true;
                    this.SuspendLayout();
                    dlvWks.BeginUpdate();
                    SaveSelection();
                    dlvWks.Items.Clear();

                    // The sentinel row comes first in the connected group. Its two empty subitems
                    // give it all three columns, so drawing and comparers can index columns 1 and
                    // 2 on it.
                    NordeDorListViewItem headerItem = new NordeDorListViewItem(sListHeader);
                    headerItem.Group = dlvWks.Groups[0];
                    headerItem.SubItems.Add(new NordeDorListViewSubItem(""));
                    headerItem.SubItems.Add(new NordeDorListViewSubItem(""));
                    dlvWks.Items.Add(headerItem);

                    foreach (WksStatus wks in _ConnWks)
                    {
                        NordeDorListViewItem item = new NordeDorListViewItem(wks.ToString());
                        item.Group = dlvWks.Groups[0];
                        item.Tag = wks;

                        // Type icon indexes are 0, 1 and 2 for LAB, ONE_TO_ONE and ADHOC. The same
                        // number becomes the column-0 sort value, so sorting by type groups rows
                        // in that order.
                        int nTypeImage = 0;
                        switch (wks.WksType)
                        {
                            case WORKSTATIONTYPE.LAB:
                                nTypeImage = 0;
                                break;
                            case WORKSTATIONTYPE.ONE_TO_ONE:
                                nTypeImage = 1;
                                break;
                            case WORKSTATIONTYPE.ADHOC:
                                nTypeImage = 2;
                                break;
                        }
                        // Column 0 is replaced with an image subitem, and the display text goes
                        // into column 1, the primary column.
                        item.SubItems[0] = new NordeDorImageListViewSubItem(imgListIcons.Images[nTypeImage], nTypeImage.ToString());
                        item.SubItems.Add(new NordeDorListViewSubItem(wks.ToString()));

                        // Status icons are images 3, 4 and 5 for attention, application and URL
                        // filtering, drawn in that order. nStatusValue is the column-2 sort key:
                        // none 0, attention 1, attention with one other 2, all three 3,
                        // application 4, application with URL 5, URL only 6. For example,
                        // attention plus application gives 1, then 2.
                        ArrayList images = new ArrayList();
                        int nStatusValue = 0;
                        if (wks.Attention)
                        {
                            nStatusValue = 1;
                            images.Add(imgListIcons.Images[3]);
                        }
                        if (wks.Application)
                        {
                            if (images.Count == 0)
                            {
                                nStatusValue = 4;
                            }
                            else
                            {
                                nStatusValue++;
                            }
                            images.Add(imgListIcons.Images[4]);
                        }
                        if (wks.UrlFiltering)
                        {
                            if (images.Count == 0)
                            {
                                nStatusValue = 6;
                            }
                            else
                            {
                                nStatusValue++;
                            }
                            images.Add(imgListIcons.Images[5]);
                        }
                        item.SubItems.Add(new NordeDorMultiImagesListViewSubItem(images, nStatusValue.ToString()));
                        dlvWks.Items.Add(item);
                    }

                    // Disconnected rows go into Groups[1] with the type icon and name but no
                    // status icons and a sort value of 0. The list view draws this group grey and
                    // italic.
                    foreach (WksStatus wks in DisWks)
                    {
                        NordeDorListViewItem item = new NordeDorListViewItem(wks.ToString());
                        item.Group = dlvWks.Groups[1];
                        item.Tag = wks;

                        int nTypeImage = 0;
                        switch (wks.WksType)
                        {
                            case WORKSTATIONTYPE.LAB:
                                nTypeImage = 0;
                                break;
                            case WORKSTATIONTYPE.ONE_TO_ONE:
                                nTypeImage = 1;
                                break;
                            case WORKSTATIONTYPE.ADHOC:
                                nTypeImage = 2;
                                break;
                        }
                        item.SubItems[0] = new NordeDorImageListViewSubItem(imgListIcons.Images[nTypeImage], nTypeImage.ToString());
                        item.SubItems.Add(new NordeDorListViewSubItem(wks.ToString()));

                        ArrayList images = new ArrayList();
                        int nStatusValue = 0;
                        item.SubItems.Add(new NordeDorMultiImagesListViewSubItem(images, nStatusValue.ToString()));
                        dlvWks.Items.Add(item);
                    }

                    // PerformSort reapplies the current sort column, and every comparer returns
                    // the header row first.
                    dlvWks.PerformSort();
                    RestoreSelection();

                    if (OfflineCount > 0)
                    {
                        // Example: 5 connected and 3 offline gives the 'N of N' text with 5 and 8.
                        // With none offline, only the connected count is shown.
                        lblConnectedWks.Text = string.Format(Properties.Resources.MonitoredWorkstationsNOfN, _ConnWks.Count, Count + OfflineCount);
                    }
                    else
                    {
                        lblConnectedWks.Text = string.Format(Properties.Resources.MonitoredWorkstationsN, _ConnWks.Count);
                    }
                    positionSelectAll();

                    dlvWks.EndUpdate();
                    this.ResumeLayout();
                    Busy = false;
                    NeedRefresh = false;

                    // Scrolls by the captured amount from the top the rebuild left. It is skipped
                    // only while no capture has ever succeeded.
                    if (tmpVScroll > -1)
                    {
                        try
                        {
                            NordeDor.Interop.Win32.SendMessage(dlvWks.Handle, LVM_SCROLL, (IntPtr)0, (IntPtr)tmpVScroll);
                        }
                        catch (Exception ex)
                        {
                            NordeDor.Common.Log.WriteException(ex);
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
        /// Runs the rebuild timer only while visible. In the designer the timer is left in whatever
        /// state InitializeComponent set. Any exception is swallowed.
        /// </summary>
        private void NordeDorMonitorWksStatus_VisibleChanged(object sender, EventArgs e)
        {
            try
            {
                if (!this.DesignMode)
                {
                    if (this.Visible)
                    {
                        tmrRefresh.Start();
                    }
                    else
                    {
                        tmrRefresh.Stop();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// A resize either relayouts now or, while SupressLayoutChanges is set, is deferred until
        /// that flag is cleared.
        /// </summary>
        private void NordeDorMonitorWksStatus_SizeChanged(object sender, EventArgs e)
        {
            if (!SupressLayoutChanges)
            {
                ResizeControls();
            }
            else
            {
                LayoutHasChange = true;
            }
        }

        private void NordeDorMonitorWksStatus_HandleDestroyed(object sender, EventArgs e)
        {
            NordeDor.Common.Log.WriteFormatted("NordeDorMonitorWksStatus", "Window Handle Destroyed");
        }

        private void NordeDorMonitorWksStatus_HandleCreated(object sender, EventArgs e)
        {
            NordeDor.Common.Log.WriteFormatted("NordeDorMonitorWksStatus", "Window Handle Created");
        }

        /// <summary>
        /// Reassigning IsVertical recomputes the layout for the new size.
        /// </summary>
        private void ResizeControls()
        {
            try
            {
                IsVertical = IsVertical;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        #endregion

        #region Workstation List Management

        /// <summary>
        /// Applies a single workstation report. It adds or updates the connected entry, prunes and
        /// extends the disconnected list, and schedules a rebuild and a log scroll when anything
        /// changed. It returns 0 in every path.
        /// </summary>
        public int ProcessWks(Guid gWho, Monitor.MonitorEventWksState wksState)
        {
            int hr = 0;
            bool bHasChange = false;
            bool bNewLogObject = false;
            AllWksCleared = false;

            // A report with no ID is dropped before any list is touched.
            if (gWho == Guid.Empty)
            {
                return hr;
            }

            WksStatus wks = new WksStatus(gWho, wksState);
            CheckIfOnline(wks, ref bHasChange, ref bNewLogObject);
            // Must run after CheckIfOnline, because pruning compares DisWks against the updated
            // _ConnWks.
            CleanUpDuplicates(ref bHasChange, ref bNewLogObject);

            if (bHasChange)
            {
                NeedRefresh = true;
            }
            if (bNewLogObject)
            {
                // New history entries arrived, so the one-shot timer scrolls the log to the newest
                // one.
                tmrScroll.Start();
            }
            return hr;
        }

        /// <summary>
        /// Treats the table as the complete set of connected workstations. Rows are applied through
        /// CheckIfOnline, and any connected workstation missing from the table is logged as
        /// disconnected and moved to DisWks. It returns 0 in every path.
        /// </summary>
        public int LoadWksList(DataTable dt)
        {
            int hr = 0;
            bool bHasChange = false;
            bool bNewLogObject = false;
            AllWksCleared = false;
            List<Guid> currentIds = new List<Guid>();

            if (dt.Rows.Count > 0)
            {
                foreach (DataRow row in dt.Rows)
                {
                    // Rows need WHOID (a Guid string), FULLNAME, DUSERID, WKSNAME, WKSDESCRIPTION,
                    // APPSNAME, URLB_NAME and an integer ATTNFLAG. An unparsable WHOID or ATTNFLAG
                    // throws out of the method, leaving earlier rows applied.
                    currentIds.Add(new Guid(row["WHOID"].ToString()));
                    WksStatus wks = new WksStatus(new Guid(row["WHOID"].ToString()), row["FULLNAME"].ToString(), row["DUSERID"].ToString(), row["WKSNAME"].ToString(), row["WKSDESCRIPTION"].ToString(), row["APPSNAME"].ToString(), row["URLB_NAME"].ToString(), Convert.ToInt32(row["ATTNFLAG"].ToString()));
                    try
                    {
                        // VERSION is optional. A table without it leaves the version empty, which
                        // WksVersionNumber reads as 0.
                        if (row.Table.Columns.Contains("VERSION"))
                        {
                            wks.WksVersionString = row["VERSION"].ToString();
                        }
                    }
                    catch
                    {
                    }
                    CheckIfOnline(wks, ref bHasChange, ref bNewLogObject);
                }

                List<WksStatus> removed = new List<WksStatus>();
                foreach (WksStatus wks in _ConnWks)
                {
                    // Matching is by UniqueID against the snapshot. Departed entries are collected
                    // into removed and taken out after the loop, because removing from _ConnWks
                    // during the foreach would throw.
                    if (!currentIds.Contains(wks.UniqueID))
                    {
                        bNewLogObject = true;
                        LogObject logObj = new LogObject(LogMessageType.Disconnect, wks);
                        lbStatusLog.Items.Add(logObj);
                        AddToDisconnectedList(wks);
                        removed.Add(wks);
                        bHasChange = true;
                        NordeDor.Common.Log.WriteFormatted("MONITOR LIST EVENT", logObj.ToStringFormatted());
                    }
                }
                foreach (WksStatus wks in removed)
                {
                    _ConnWks.Remove(wks);
                }
            }
            else if (_ConnWks.Count > 0)
            {
                // An empty table means nothing is connected, so every connected workstation is
                // logged as disconnected and moved to DisWks. ClearWks relies on this.
                foreach (WksStatus wks in _ConnWks)
                {
                    bNewLogObject = true;
                    LogObject logObj = new LogObject(LogMessageType.Disconnect, wks);
                    lbStatusLog.Items.Add(logObj);
                    AddToDisconnectedList(wks);
                    NordeDor.Common.Log.WriteFormatted("MONITOR LIST EVENT", logObj.ToStringFormatted());
                }
                _ConnWks.Clear();
                currentIds.Clear();
                bHasChange = true;
            }

            // Runs even when the table and _ConnWks are both empty, so recorded lab and class
            // workstations still get their disconnects logged.
            CleanUpDuplicates(ref bHasChange, ref bNewLogObject);

            if (bHasChange)
            {
                NeedRefresh = true;
            }
            if (bNewLogObject)
            {
                tmrScroll.Start();
            }
            return hr;
        }

        /// <summary>
        /// Updates _ConnWks for one report and records the workstation in LabList or ClassList. A
        /// new workstation gets a Connect log entry. A known one is replaced only when HasChange
        /// finds a difference; otherwise the stored instance stays. Both flags are only ever set to
        /// true here, never reset.
        /// </summary>
        private void CheckIfOnline(WksStatus theWks, ref bool bHasChange, ref bool bNewLogObject)
        {
            int index = WksListExtensions.Find(_ConnWks, theWks);
            if (index != -1)
            {
                if (_ConnWks[index].HasChange(theWks))
                {
                    _ConnWks[index] = theWks;
                    bHasChange = true;
                }
            }
            else
            {
                LogObject logObj = new LogObject(LogMessageType.Connect, theWks);
                lbStatusLog.Items.Add(logObj);
                _ConnWks.Add(theWks);
                bHasChange = true;
                bNewLogObject = true;
                NordeDor.Common.Log.WriteFormatted("MONITOR LIST EVENT", logObj.ToStringFormatted());
            }

            // LAB workstations are recorded by Find, others by FindByIdOrName, so non-lab
            // duplicates are also caught by name. Each list keeps the first instance recorded for
            // a workstation.
            if (theWks.WksType == WORKSTATIONTYPE.LAB)
            {
                if (WksListExtensions.Find(LabList, theWks) == -1)
                {
                    LabList.Add(theWks);
                }
            }
            else if (WksListExtensions.FindByIdOrName(ClassList, theWks) == -1)
            {
                ClassList.Add(theWks);
            }
        }

        /// <summary>
        /// Keeps DisWks consistent with _ConnWks. With no recorded lab or class workstations, it
        /// only removes disconnected entries that match a connected one. Otherwise it removes
        /// reconnected entries, collapses duplicate disconnected entries, and logs a disconnect for
        /// recorded workstations missing from both lists.
        /// </summary>
        private void CleanUpDuplicates(ref bool bHasChange, ref bool bNewLogObject)
        {
            if (LabList.Count == 0 && ClassList.Count == 0)
            {
                foreach (WksStatus connected in _ConnWks)
                {
                    int index;
                    // Loops until no match is left, because DisWks can hold several entries for
                    // the same connected workstation.
                    while ((index = WksListExtensions.FindByIdOrWksName_And_AdhocsByName(DisWks, connected)) != -1)
                    {
                        DisWks.RemoveAt(index);
                        bHasChange = true;
                    }
                }
            }
            else
            {
                // First pass: disconnected entries whose workstation is connected again leave
                // DisWks. Removal is deferred until after the loop.
                List<WksStatus> toRemove = new List<WksStatus>();
                foreach (WksStatus disconnected in DisWks)
                {
                    if (WksListExtensions.FindByIdOrName(_ConnWks, disconnected) != -1)
                    {
                        toRemove.Add(disconnected);
                    }
                }
                foreach (WksStatus wks in toRemove)
                {
                    DisWks.Remove(wks);
                }

                toRemove = new List<WksStatus>();
                // Second pass: compares every pair in DisWks. The same non-empty UniqueID keeps
                // the earlier entry. For the same user ID, an ADHOC entry loses to any other type,
                // and ONE_TO_ONE loses to LAB, whichever comes first. For example, (ADHOC, LAB)
                // drops the first entry and (LAB, ONE_TO_ONE) drops the second. Two LAB entries
                // with different IDs are both kept.
                for (int i = 0; i < DisWks.Count; i++)
                {
                    WksStatus first = DisWks[i];
                    for (int j = i + 1; j < DisWks.Count; j++)
                    {
                        WksStatus second = DisWks[j];
                        if (first.UniqueID != Guid.Empty && first.UniqueID == second.UniqueID)
                        {
                            toRemove.Add(second);
                        }
                        else if (!string.IsNullOrEmpty(first.WksUserID) && first.WksUserID == second.WksUserID)
                        {
                            if (first.WksType == WORKSTATIONTYPE.ADHOC && second.WksType == WORKSTATIONTYPE.ADHOC)
                            {
                                toRemove.Add(second);
                            }
                            else if (first.WksType == WORKSTATIONTYPE.ADHOC && second.WksType != WORKSTATIONTYPE.ADHOC)
                            {
                                toRemove.Add(first);
                            }
                            else if (first.WksType != WORKSTATIONTYPE.ADHOC && second.WksType == WORKSTATIONTYPE.ADHOC)
                            {
                                toRemove.Add(second);
                            }
                            else if (first.WksType == WORKSTATIONTYPE.ONE_TO_ONE && second.WksType == WORKSTATIONTYPE.ONE_TO_ONE)
                            {
                                toRemove.Add(second);
                            }
                            else if (first.WksType == WORKSTATIONTYPE.ONE_TO_ONE && second.WksType == WORKSTATIONTYPE.LAB)
                            {
                                toRemove.Add(first);
                            }
                            else if (first.WksType == WORKSTATIONTYPE.LAB && second.WksType == WORKSTATIONTYPE.ONE_TO_ONE)
                            {
                                toRemove.Add(second);
                            }
                        }
                    }
                }
                foreach (WksStatus wks in toRemove)
                {
                    DisWks.Remove(wks);
                }

                // Third pass: a recorded workstation found in neither list gets a Disconnect entry
                // and is added to DisWks, so a workstation that vanishes from reports still
                // appears as not connected.
                foreach (WksStatus wks in LabList)
                {
                    if (WksListExtensions.Find(_ConnWks, wks) == -1 && WksListExtensions.Find(DisWks, wks) == -1)
                    {
                        bNewLogObject = true;
                        LogObject logObj = new LogObject(LogMessageType.Disconnect, wks);
                        lbStatusLog.Items.Add(logObj);
                        AddToDisconnectedList(wks);
                        NordeDor.Common.Log.WriteFormatted("MONITOR LIST EVENT", logObj.ToStringFormatted());
                        bHasChange = true;
                    }
                }

                foreach (WksStatus wks in ClassList)
                {
                    if (WksListExtensions.FindByIdOrName(_ConnWks, wks) == -1 && WksListExtensions.FindByIdOrName(DisWks, wks) == -1)
                    {
                        bNewLogObject = true;
                        LogObject logObj = new LogObject(LogMessageType.Disconnect, wks);
                        lbStatusLog.Items.Add(logObj);
                        AddToDisconnectedList(wks);
                        NordeDor.Common.Log.WriteFormatted("MONITOR LIST EVENT", logObj.ToStringFormatted());
                        bHasChange = true;
                    }
                }
            }
        }

        /// <summary>
        /// Adds to DisWks and, for ADHOC, clears UniqueID afterwards. From then on only user-ID
        /// matching can pair that entry in CleanUpDuplicates, because the ID test there skips
        /// Guid.Empty. The same object may also sit in LabList or ClassList, so that copy changes
        /// too.
        /// </summary>
        private void AddToDisconnectedList(WksStatus tbdwks)
        {
            DisWks.Add(tbdwks);
            if (tbdwks.WksType == WORKSTATIONTYPE.ADHOC)
            {
                tbdwks.UniqueID = Guid.Empty;
            }
        }

        /// <summary>
        /// Adds one expected workstation per row to DisWks, with no plans and no attention flags.
        /// Every row of the table also goes into the one record list chosen from the first row's
        /// type. Rows need WHOID, FULLNAME, DUSERID, WKSNAME and WKSDESCRIPTION.
        /// </summary>
        private void loadTableToDisWks(DataTable dt)
        {
            List<WksStatus> targetList = null;
            if (dt.Rows.Count > 0)
            {
                foreach (DataRow row in dt.Rows)
                {
                    WksStatus wks = new WksStatus(new Guid(row["WHOID"].ToString()), row["FULLNAME"].ToString(), row["DUSERID"].ToString(), row["WKSNAME"].ToString(), row["WKSDESCRIPTION"].ToString(), string.Empty, string.Empty, 0);
                    DisWks.Add(wks);
                    if (targetList == null)
                    {
                        targetList = wks.WksType == WORKSTATIONTYPE.LAB ? LabList : ClassList;
                    }
                    targetList.Add(wks);
                }
            }
        }

        /// <summary>
        /// Replaces both live lists with the expected roster, so every roster entry starts as not
        /// connected until a report or snapshot connects it. LabList and ClassList keep their
        /// earlier entries; Reset clears them. The rows change on the next tick.
        /// </summary>
        public void LoadExpectedWksList(DataSet ds)
        {
            _ConnWks.Clear();
            DisWks.Clear();
            dlvWks.Groups[1].Header = Properties.Resources.NotConnected;
            foreach (DataTable dt in ds.Tables)
            {
                loadTableToDisWks(dt);
            }
            NeedRefresh = true;
        }

        public int ClearWks()
        {
            // An empty table takes the 'nothing connected' path in LoadWksList, so every connected
            // workstation is logged as disconnected.
            return LoadWksList(new DataTable());
        }

        /// <summary>
        /// Writes the full connection history to the log before clearing it, then empties all
        /// lists, rows and history and restores the default display. It returns 0 in every path.
        /// </summary>
        public int Reset()
        {
            int hr = 0;
            try
            {
                StringBuilder sb = new StringBuilder();
                ExportConnectionHistory(sb);
                NordeDor.Common.Log.WriteFormatted("MONITOR CONNECTION HISTORY\n", sb.ToString());
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }

            try
            {
                // Reassigning IsVertical reruns the layout for the current orientation.
                IsVertical = bIsVertical;
                _ConnWks.Clear();
                DisWks.Clear();
                dlvWks.Items.Clear();
                lbStatusLog.SelectedIndex = -1;
                lbStatusLog.Items.Clear();
                ClassList.Clear();
                LabList.Clear();
                AllWksCleared = false;
                NeedRefresh = true;
                // Setting this to false goes through UseName, which also flags a rebuild.
                ShowWorkstationName = false;
                lvHeader.Items[0].Selected = true;
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return hr;
        }

        #endregion

        #region Selection

        private void dlvWks_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Detached during the body because deselecting rows and Select_All raise
            // SelectedIndexChanged again. It is reattached at the end even when an exception was
            // logged.
            dlvWks.SelectedIndexChanged -= new EventHandler(dlvWks_SelectedIndexChanged);
            try
            {
                // Not-connected rows and the header row cannot stay selected.
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group != dlvWks.Groups[0])
                    {
                        item.Selected = false;
                    }
                    if (item.Text == sListHeader)
                    {
                        item.Selected = false;
                    }
                }

                // Any remaining selection turns off the 'all' overlay. An empty selection turns it
                // back on, and Select_All raises Selection_Changed with an empty list.
                if (dlvWks.SelectedItems.Count != 0)
                {
                    Select_All(false);
                }
                else
                {
                    Select_All();
                }

                // Then reports the WksStatus objects still selected, so listeners get objects,
                // unlike the ID lists the command events carry.
                ArrayList selection = new ArrayList();
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Tag != null && item.Tag.GetType() == typeof(WksStatus))
                    {
                        selection.Add(item.Tag);
                    }
                }
                if (Selection_Changed != null)
                {
                    Selection_Changed(selection);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            dlvWks.SelectedIndexChanged += new EventHandler(dlvWks_SelectedIndexChanged);
        }

        /// <summary>
        /// Paints the overlay header item with the system highlight and white text while it is
        /// selected, and black text otherwise.
        /// </summary>
        private void lvHeader_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            try
            {
                e.DrawBackground();
                Color textColor = Color.Black;
                if (lvHeader.SelectedItems.Contains(e.Item))
                {
                    textColor = Color.White;
                    e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds);
                }
                using (SolidBrush textBrush = new SolidBrush(textColor))
                {
                    e.Graphics.DrawString(e.Item.Text, e.Item.Font, textBrush, new Point(e.Bounds.X, e.Bounds.Y));
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Selecting the overlay item, by click or by Select_All, clears dlvWks's selection.
        /// Deselection does nothing here.
        /// </summary>
        private void lvHeader_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (e.IsSelected)
            {
                Select_All(true);
            }
        }

        /// <summary>
        /// IDs of selected connected rows. Nothing selected, the 'all' state, gives an empty list.
        /// </summary>
        public List<Guid> getSelectedUsers()
        {
            List<Guid> list = new List<Guid>();
            try
            {
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group == dlvWks.Groups[0] && item.Tag != null && item.Tag.GetType() == typeof(WksStatus))
                    {
                        list.Add(((WksStatus)item.Tag).UniqueID);
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return list;
        }

        /// <summary>
        /// Scans every connected row, not only selected ones. A null arrWho returns every connected
        /// workstation; otherwise only those whose UniqueID is in arrWho. The header row is skipped
        /// because its Tag is null.
        /// </summary>
        public List<WksStatus> getUserDetailArr(ArrayList arrWho)
        {
            List<WksStatus> list = new List<WksStatus>();
            try
            {
                foreach (ListViewItem item in dlvWks.Items)
                {
                    if (item.Group == dlvWks.Groups[0])
                    {
                        WksStatus wks = item.Tag as WksStatus;
                        if (wks != null)
                        {
                            if (arrWho == null || arrWho.Contains(wks.UniqueID))
                            {
                                list.Add(wks);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return list;
        }

        /// <summary>
        /// Returns an empty list when the selection count equals the connected count, unless
        /// exactly one workstation is connected. For example, 3 connected with all 3 selected gives
        /// an empty list, while 1 connected and selected gives its ID.
        /// </summary>
        public ArrayList getSelectedUsersArr()
        {
            ArrayList arr = new ArrayList();
            try
            {
                if (_ConnWks.Count != 1 && dlvWks.SelectedItems.Count == _ConnWks.Count)
                {
                    return arr;
                }
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (item.Group == dlvWks.Groups[0] && item.Tag != null && item.Tag.GetType() == typeof(WksStatus))
                    {
                        arr.Add(((WksStatus)item.Tag).UniqueID);
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return arr;
        }

        /// <summary>
        /// Selected WksStatus objects from either group, for callers that need full details.
        /// </summary>
        public ArrayList getSelections()
        {
            ArrayList arr = new ArrayList();
            try
            {
                foreach (ListViewItem item in dlvWks.SelectedItems)
                {
                    if (!(item.Tag == null) && item.Tag.GetType() == typeof(WksStatus))
                    {
                        arr.Add(item.Tag);
                    }
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return arr;
        }

        /// <summary>
        /// Selects rows by ID without raising Selection_Changed, because the handler is detached. A
        /// non-empty list turns the 'all' overlay off even if no row matched. An empty list turns
        /// it on. A null list throws inside the try, is logged, and the handler is still
        /// reattached. It returns 0 in every path.
        /// </summary>
        public int setSelectedUsers(List<Guid> arr)
        {
            int hr = 0;
            dlvWks.SelectedIndexChanged -= new EventHandler(dlvWks_SelectedIndexChanged);
            try
            {
                dlvWks.SelectedItems.Clear();
                if (arr.Count > 0)
                {
                    foreach (ListViewItem item in dlvWks.Items)
                    {
                        // Unlike the other selection methods, this does not check the group, so
                        // not-connected rows with a matching ID are selected too.
                        if (item.Tag != null && item.Tag.GetType() == typeof(WksStatus) && arr.Contains(((WksStatus)item.Tag).UniqueID))
                        {
                            item.Selected = true;
                        }
                    }
                    Select_All(false);
                }
                else
                {
                    Select_All();
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            dlvWks.SelectedIndexChanged += new EventHandler(dlvWks_SelectedIndexChanged);
            return hr;
        }

        /// <summary>
        /// Returns a new list that holds the same WksStatus instances as _ConnWks, so adding or
        /// removing items does not touch the control's list.
        /// </summary>
        public List<WksStatus> getConnectedWorkstations()
        {
            List<WksStatus> list = new List<WksStatus>();
            try
            {
                foreach (WksStatus wks in _ConnWks)
                {
                    list.Add(wks);
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return list;
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            Select_All();
        }

        private void Select_All()
        {
            Select_All(true);
        }

        /// <summary>
        /// True selects the overlay 'all' item, clears dlvWks's selection and raises
        /// Selection_Changed with an empty list. False only deselects the overlay.
        /// </summary>
        private void Select_All(bool isSelected)
        {
            try
            {
                if (isSelected)
                {
                    lvHeader.Items[0].Selected = true;
                    dlvWks.SelectedItems.Clear();
                    if (Selection_Changed != null)
                    {
                        Selection_Changed(new ArrayList());
                    }
                }
                else
                {
                    lvHeader.Items[0].Selected = false;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void dlvWks_MouseMove(object sender, MouseEventArgs e)
        {
        }

        /// <summary>
        /// Minimum widths are 60, 60 and 75 for the type, name and status columns. Setting Width
        /// raises this event again, which then passes the check and stops.
        /// </summary>
        private void dlvWks_ColumnWidthChanged(object sender, ColumnWidthChangedEventArgs e)
        {
            try
            {
                switch (e.ColumnIndex)
                {
                    case 0:
                        if (dlvWks.Columns[e.ColumnIndex].Width < 60)
                        {
                            dlvWks.Columns[e.ColumnIndex].Width = 60;
                        }
                        break;
                    case 1:
                        if (dlvWks.Columns[e.ColumnIndex].Width < 60)
                        {
                            dlvWks.Columns[e.ColumnIndex].Width = 60;
                        }
                        break;
                    case 2:
                        if (dlvWks.Columns[e.ColumnIndex].Width < 75)
                        {
                            dlvWks.Columns[e.ColumnIndex].Width = 75;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
        }

        private void dlvWks_DrawColumnHeader(object sender, DrawListViewColumnHeaderEventArgs e)
        {
            e.DrawDefault = true;
        }

        /// <summary>
        /// Keeps the overlay lvHeader over the header row as the list scrolls. When the row's top
        /// reaches y 20 or less, it is under the column headers and the overlay is hidden.
        /// </summary>
        private void dlvWks_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            foreach (ListViewItem item in dlvWks.Items)
            {
                if (item.Text == sListHeader)
                {
                    Rectangle bounds = item.Bounds;
                    if (bounds.Y > 20)
                    {
                        lvHeader.Location = new Point(lvHeader.Location.X, bounds.Y - 3);
                        lvHeader.Visible = true;
                    }
                    else
                    {
                        lvHeader.Visible = false;
                    }
                    break;
                }
            }
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Clears Instance first so WksStatus stops reading this control's settings, then stops
        /// both timers so no tick reaches disposed children. Exceptions from the timers are
        /// swallowed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                m_Instance = null;
                try
                {
                    if (tmrRefresh != null)
                    {
                        tmrRefresh.Stop();
                        tmrRefresh.Dispose();
                    }
                    if (tmrScroll != null)
                    {
                        tmrScroll.Stop();
                        tmrScroll.Dispose();
                    }
                }
                catch
                {
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the children and wires their events. Both timers start enabled, and imgListIcons
        /// holds the six images indexed 0 to 5 in tmrRefresh_Tick. dlvWks gets two groups from
        /// resources, used as connected (0) and not connected (1). lvHeader becomes a child of
        /// dlvWks so it can be positioned over the header row.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorMonitorWksStatus));
            this.lbStatusLog = new System.Windows.Forms.ListBox();
            this.ctxStatMenu = new System.Windows.Forms.ContextMenu();
            this.mnuCopy2Clip = new System.Windows.Forms.MenuItem();
            this.gbStatusLog = new System.Windows.Forms.GroupBox();
            this.btnHide = new System.Windows.Forms.Button();
            this.lblConnectedWks = new System.Windows.Forms.Label();
            this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
            this.dchWks = new NordeDorColumnHeader();
            this.dchSts = new NordeDorColumnHeader();
            this.imgButtonIcons = new System.Windows.Forms.ImageList(this.components);
            this.tmrRefresh = new System.Windows.Forms.Timer(this.components);
            this.dlvWks = new NordeDorListView();
            this.dchType = new System.Windows.Forms.ColumnHeader();
            this.lvHeader = new System.Windows.Forms.ListView();
            this.tmrScroll = new System.Windows.Forms.Timer(this.components);
            this.gbLegend = new System.Windows.Forms.GroupBox();
            this.lblAdHoc = new System.Windows.Forms.Label();
            this.lbl1to1 = new System.Windows.Forms.Label();
            this.lblLab = new System.Windows.Forms.Label();
            this.pbAdhoc = new System.Windows.Forms.PictureBox();
            this.pb1to1 = new System.Windows.Forms.PictureBox();
            this.pbLab = new System.Windows.Forms.PictureBox();
            this.ctxMnuItem = new System.Windows.Forms.ContextMenu();
            this.mnuDetail = new System.Windows.Forms.MenuItem();
            this.mnuItem1 = new System.Windows.Forms.MenuItem();
            this.mnuAttention = new System.Windows.Forms.MenuItem();
            this.mnuBlock = new System.Windows.Forms.MenuItem();
            this.mnuURLFilter = new System.Windows.Forms.MenuItem();
            this.mnuRefresh = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.mnuOpenURL = new System.Windows.Forms.MenuItem();
            this.mnuOpenApps = new System.Windows.Forms.MenuItem();
            this.mnuCloseApps = new System.Windows.Forms.MenuItem();
            this.mnuShutdown = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.mnuRequestFiles = new System.Windows.Forms.MenuItem();
            this.mnuSendFiles = new System.Windows.Forms.MenuItem();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.gbStatusLog.SuspendLayout();
            this.dlvWks.SuspendLayout();
            this.gbLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbAdhoc)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pb1to1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbLab)).BeginInit();
            this.SuspendLayout();
            // 
            // lbStatusLog
            // 
            resources.ApplyResources(this.lbStatusLog, "lbStatusLog");
            this.lbStatusLog.ContextMenu = this.ctxStatMenu;
            this.lbStatusLog.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this.lbStatusLog.FormattingEnabled = true;
            this.lbStatusLog.Name = "lbStatusLog";
            this.lbStatusLog.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.lbStatusLog_DrawItem);
            // 
            // ctxStatMenu
            // 
            this.ctxStatMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuCopy2Clip});
            resources.ApplyResources(this.ctxStatMenu, "ctxStatMenu");
            this.ctxStatMenu.Popup += new System.EventHandler(this.ctxStatMenu_Popup);
            // 
            // mnuCopy2Clip
            // 
            resources.ApplyResources(this.mnuCopy2Clip, "mnuCopy2Clip");
            this.mnuCopy2Clip.Index = 0;
            this.mnuCopy2Clip.Click += new System.EventHandler(this.mnuCopy2Clip_Click);
            // 
            // gbStatusLog
            // 
            resources.ApplyResources(this.gbStatusLog, "gbStatusLog");
            this.gbStatusLog.Controls.Add(this.btnHide);
            this.gbStatusLog.Controls.Add(this.lbStatusLog);
            this.gbStatusLog.Name = "gbStatusLog";
            this.gbStatusLog.TabStop = false;
            // 
            // btnHide
            // 
            resources.ApplyResources(this.btnHide, "btnHide");
            this.btnHide.FlatAppearance.BorderSize = 0;
            this.btnHide.Image = Properties.Resources.arrowdown;
            this.btnHide.Name = "btnHide";
            this.btnHide.UseVisualStyleBackColor = true;
            this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
            // 
            // lblConnectedWks
            // 
            resources.ApplyResources(this.lblConnectedWks, "lblConnectedWks");
            this.lblConnectedWks.Name = "lblConnectedWks";
            // 
            // imgListIcons
            // 
            this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
            this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imgListIcons.Images.SetKeyName(0, "");
            this.imgListIcons.Images.SetKeyName(1, "");
            this.imgListIcons.Images.SetKeyName(2, "");
            this.imgListIcons.Images.SetKeyName(3, "");
            this.imgListIcons.Images.SetKeyName(4, "");
            this.imgListIcons.Images.SetKeyName(5, "");
            // 
            // dchWks
            // 
            resources.ApplyResources(this.dchWks, "dchWks");
            // 
            // dchSts
            // 
            resources.ApplyResources(this.dchSts, "dchSts");
            // 
            // imgButtonIcons
            // 
            this.imgButtonIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgButtonIcons.ImageStream")));
            this.imgButtonIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imgButtonIcons.Images.SetKeyName(0, "attention.ico");
            this.imgButtonIcons.Images.SetKeyName(1, "appblock.ico");
            this.imgButtonIcons.Images.SetKeyName(2, "wwwblock.ico");
            this.imgButtonIcons.Images.SetKeyName(3, "File_Transfer.ico");
            this.imgButtonIcons.Images.SetKeyName(4, "save.ico");
            // 
            // tmrRefresh
            // 
            this.tmrRefresh.Enabled = true;
            this.tmrRefresh.Tick += new System.EventHandler(this.tmrRefresh_Tick);
            // 
            // dlvWks
            // 
            resources.ApplyResources(this.dlvWks, "dlvWks");
            this.dlvWks.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            this.dlvWks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.dchType,
            this.dchWks,
            this.dchSts});
            this.dlvWks.ControlPadding = 4;
            this.dlvWks.Controls.Add(this.lvHeader);
            this.dlvWks.FullRowSelect = true;
            this.dlvWks.Groups.AddRange(new System.Windows.Forms.ListViewGroup[] {
            ((System.Windows.Forms.ListViewGroup)(resources.GetObject("dlvWks.Groups"))),
            ((System.Windows.Forms.ListViewGroup)(resources.GetObject("dlvWks.Groups1")))});
            this.dlvWks.HideSelection = false;
            this.dlvWks.Name = "dlvWks";
            this.dlvWks.OwnerDraw = true;
            this.dlvWks.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.dlvWks.UseCompatibleStateImageBehavior = false;
            this.dlvWks.View = System.Windows.Forms.View.Details;
            this.dlvWks.ColumnWidthChanged += new System.Windows.Forms.ColumnWidthChangedEventHandler(this.dlvWks_ColumnWidthChanged);
            this.dlvWks.DrawItem += new System.Windows.Forms.DrawListViewItemEventHandler(this.dlvWks_DrawItem);
            this.dlvWks.SelectedIndexChanged += new System.EventHandler(this.dlvWks_SelectedIndexChanged);
            this.dlvWks.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dlvWks_MouseMove);
            // 
            // dchType
            // 
            resources.ApplyResources(this.dchType, "dchType");
            // 
            // lvHeader
            // 
            resources.ApplyResources(this.lvHeader, "lvHeader");
            this.lvHeader.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lvHeader.FullRowSelect = true;
            this.lvHeader.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lvHeader.HideSelection = false;
            this.lvHeader.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            ((System.Windows.Forms.ListViewItem)(resources.GetObject("lvHeader.Items")))});
            this.lvHeader.Name = "lvHeader";
            this.lvHeader.OwnerDraw = true;
            this.lvHeader.Scrollable = false;
            this.lvHeader.ShowGroups = false;
            this.lvHeader.UseCompatibleStateImageBehavior = false;
            this.lvHeader.View = System.Windows.Forms.View.List;
            this.lvHeader.DrawItem += new System.Windows.Forms.DrawListViewItemEventHandler(this.lvHeader_DrawItem);
            this.lvHeader.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.lvHeader_ItemSelectionChanged);
            // 
            // tmrScroll
            // 
            this.tmrScroll.Enabled = true;
            this.tmrScroll.Tick += new System.EventHandler(this.tmrScroll_Tick);
            // 
            // gbLegend
            // 
            resources.ApplyResources(this.gbLegend, "gbLegend");
            this.gbLegend.Controls.Add(this.lblAdHoc);
            this.gbLegend.Controls.Add(this.lbl1to1);
            this.gbLegend.Controls.Add(this.lblLab);
            this.gbLegend.Controls.Add(this.pbAdhoc);
            this.gbLegend.Controls.Add(this.pb1to1);
            this.gbLegend.Controls.Add(this.pbLab);
            this.gbLegend.Name = "gbLegend";
            this.gbLegend.TabStop = false;
            // 
            // lblAdHoc
            // 
            resources.ApplyResources(this.lblAdHoc, "lblAdHoc");
            this.lblAdHoc.Name = "lblAdHoc";
            // 
            // lbl1to1
            // 
            resources.ApplyResources(this.lbl1to1, "lbl1to1");
            this.lbl1to1.Name = "lbl1to1";
            // 
            // lblLab
            // 
            resources.ApplyResources(this.lblLab, "lblLab");
            this.lblLab.Name = "lblLab";
            // 
            // pbAdhoc
            // 
            resources.ApplyResources(this.pbAdhoc, "pbAdhoc");
            this.pbAdhoc.Name = "pbAdhoc";
            this.pbAdhoc.TabStop = false;
            // 
            // pb1to1
            // 
            resources.ApplyResources(this.pb1to1, "pb1to1");
            this.pb1to1.Name = "pb1to1";
            this.pb1to1.TabStop = false;
            // 
            // pbLab
            // 
            resources.ApplyResources(this.pbLab, "pbLab");
            this.pbLab.Name = "pbLab";
            this.pbLab.TabStop = false;
            // 
            // ctxMnuItem
            // 
            this.ctxMnuItem.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuDetail,
            this.mnuItem1,
            this.mnuAttention,
            this.mnuBlock,
            this.mnuURLFilter,
            this.mnuRefresh,
            this.menuItem1,
            this.mnuOpenURL,
            this.mnuOpenApps,
            this.mnuCloseApps,
            this.mnuShutdown,
            this.menuItem3,
            this.mnuRequestFiles,
            this.mnuSendFiles});
            resources.ApplyResources(this.ctxMnuItem, "ctxMnuItem");
            this.ctxMnuItem.Popup += new System.EventHandler(this.ctxMnuItem_Popup);
            // 
            // mnuDetail
            // 
            resources.ApplyResources(this.mnuDetail, "mnuDetail");
            this.mnuDetail.Index = 0;
            this.mnuDetail.Click += new System.EventHandler(this.mnuDetail_Click);
            // 
            // mnuItem1
            // 
            resources.ApplyResources(this.mnuItem1, "mnuItem1");
            this.mnuItem1.Index = 1;
            // 
            // mnuAttention
            // 
            resources.ApplyResources(this.mnuAttention, "mnuAttention");
            this.mnuAttention.Index = 2;
            this.mnuAttention.Click += new System.EventHandler(this.mnuAttention_Click);
            // 
            // mnuBlock
            // 
            resources.ApplyResources(this.mnuBlock, "mnuBlock");
            this.mnuBlock.Index = 3;
            this.mnuBlock.Click += new System.EventHandler(this.mnuBlock_Click);
            // 
            // mnuURLFilter
            // 
            resources.ApplyResources(this.mnuURLFilter, "mnuURLFilter");
            this.mnuURLFilter.Index = 4;
            this.mnuURLFilter.Click += new System.EventHandler(this.mnuURLFilter_Click);
            // 
            // mnuRefresh
            // 
            resources.ApplyResources(this.mnuRefresh, "mnuRefresh");
            this.mnuRefresh.Index = 5;
            this.mnuRefresh.Click += new System.EventHandler(this.mnuRefresh_Click);
            // 
            // menuItem1
            // 
            resources.ApplyResources(this.menuItem1, "menuItem1");
            this.menuItem1.Index = 6;
            // 
            // mnuOpenURL
            // 
            resources.ApplyResources(this.mnuOpenURL, "mnuOpenURL");
            this.mnuOpenURL.Index = 7;
            this.mnuOpenURL.Click += new System.EventHandler(this.mnuOpenURL_Click);
            // 
            // mnuOpenApps
            // 
            resources.ApplyResources(this.mnuOpenApps, "mnuOpenApps");
            this.mnuOpenApps.Index = 8;
            this.mnuOpenApps.Click += new System.EventHandler(this.mnuOpenApps_Click);
            // 
            // mnuCloseApps
            // 
            resources.ApplyResources(this.mnuCloseApps, "mnuCloseApps");
            this.mnuCloseApps.Index = 9;
            this.mnuCloseApps.Click += new System.EventHandler(this.mnuCloseApps_Click);
            // 
            // mnuShutdown
            // 
            resources.ApplyResources(this.mnuShutdown, "mnuShutdown");
            this.mnuShutdown.Index = 10;
            this.mnuShutdown.Click += new System.EventHandler(this.mnuShutdown_Click);
            // 
            // menuItem3
            // 
            resources.ApplyResources(this.menuItem3, "menuItem3");
            this.menuItem3.Index = 11;
            // 
            // mnuRequestFiles
            // 
            resources.ApplyResources(this.mnuRequestFiles, "mnuRequestFiles");
            this.mnuRequestFiles.Index = 12;
            this.mnuRequestFiles.Click += new System.EventHandler(this.mnuRequestFiles_Click);
            // 
            // mnuSendFiles
            // 
            resources.ApplyResources(this.mnuSendFiles, "mnuSendFiles");
            this.mnuSendFiles.Index = 13;
            this.mnuSendFiles.Click += new System.EventHandler(this.mnuSendFiles_Click);
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // NordeDorMonitorWksStatus
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnSelectAll);
            this.Controls.Add(this.gbLegend);
            this.Controls.Add(this.dlvWks);
            this.Controls.Add(this.lblConnectedWks);
            this.Controls.Add(this.gbStatusLog);
            this.DoubleBuffered = true;
            this.Name = "NordeDorMonitorWksStatus";
            this.Load += new System.EventHandler(this.NordeDorMonitorWksStatus_Load);
            this.SizeChanged += new System.EventHandler(this.NordeDorMonitorWksStatus_SizeChanged);
            this.HandleCreated += new System.EventHandler(this.NordeDorMonitorWksStatus_HandleCreated);
            this.HandleDestroyed += new System.EventHandler(this.NordeDorMonitorWksStatus_HandleDestroyed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.NordeDorMonitorWksStatus_KeyDown);
            this.gbStatusLog.ResumeLayout(false);
            this.dlvWks.ResumeLayout(false);
            this.gbLegend.ResumeLayout(false);
            this.gbLegend.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbAdhoc)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pb1to1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbLab)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        #region NordeDor NordeDorListView Control

        /// <summary>
        /// ListView subclass with owner drawing for the header row, not-connected rows and icon
        /// subitems, column sorting through four comparers, and child controls pinned to subitems.
        /// </summary>
        public class NordeDorListView : System.Windows.Forms.ListView
        {
            #region Windows Message Constants

            private const UInt32 LVM_FIRST = 0x1000;
            private const UInt32 LVM_SCROLL = (LVM_FIRST + 20);

            private const int WM_HSCROLL = 0x0114;
            private const int WM_VSCROLL = 0x0115;
            private const int WM_MOUSEWHEEL = 0x020A;
            private const int WM_PAINT = 0x000F;
            private const int WM_LBUTTONDOWN = 0x0201;
            private const int WM_LBUTTONUP = 0x0202;

            #endregion

            #region Private Data

            /// <summary>
            /// Must equal the outer control's sListHeader, since rows are recognised by this text.
            /// </summary>
            private string sListHeader = "MCRHEADEROBJECT";

            private ListViewItem.ListViewSubItem _clickedsubitem;
            private ListViewItem _clickeditem;
            private int _col;
            private int _sortcol;
            private System.Drawing.Brush _sortcolbrush;
            private System.Drawing.Brush _highlightbrush;
            private int _cpadding;
            private int _primarycol;
            private int _typecol;
            private int _statuscol;
            private ArrayList _controls;
            private Font _italicfont;
            private Font _italicbase;
            #endregion

            #region Constructors

            public NordeDorListView():base()
            {
                _cpadding = 4;
                _controls = new ArrayList();
                _sortcol = -1;
                _sortcolbrush = SystemBrushes.ControlLight;
                _highlightbrush = SystemBrushes.Highlight;
                _typecol = 0;
                _primarycol = 1;
                _statuscol = 2;

                this.OwnerDraw = true;
                this.DoubleBuffered = true;
                this.FullRowSelect = true;
                this.View = System.Windows.Forms.View.Details;
                this.MouseDown += new MouseEventHandler(this_MouseDown);
                this.MouseDoubleClick += new MouseEventHandler(this_MouseDoubleClick);
                this.DrawColumnHeader += new DrawListViewColumnHeaderEventHandler(this_DrawColumnHeader);
                this.DrawSubItem += new DrawListViewSubItemEventHandler(this_DrawSubItem);
                this.MouseMove += new MouseEventHandler(this_MouseMove);
                this.ColumnClick += new ColumnClickEventHandler(this_ColumnClick);
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing && _italicfont != null)
                {
                    _italicfont.Dispose();
                    _italicfont = null;
                }
                base.Dispose(disposing);
            }

            #endregion

            #region Embedded Controls Methods

            /// <summary>
            /// Win32 SendMessage from user32, used by ScrollMe to send LVM_SCROLL.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("user32.dll")]
            static extern bool SendMessage(IntPtr hWnd, uint m, int wParam, int lParam);

            /// <summary>
            /// On each paint, moves every embedded control into its subitem's bounds and hides
            /// those scrolled out of the client area. Scroll and wheel messages take focus before
            /// default handling. Exceptions are logged, and base.WndProc is then skipped for that
            /// message.
            /// </summary>
            protected override void WndProc(ref System.Windows.Forms.Message m)
            {
                try
                {
                    switch (m.Msg)
                    {
                        case WM_PAINT:
                            {
                                foreach (EmbeddedControl ec in _controls)
                                {
                                    Rectangle rec = ec.MySubItem.Bounds;
                                    if (rec.Y > 0 && rec.Y < this.ClientRectangle.Height)
                                    {
                                        ec.MyControl.Visible = true;
                                        // Insets the control by the padding on every side. With
                                        // padding 4 and subitem bounds (100, 40, 80, 20), the
                                        // control gets (104, 44, 72, 12).
                                        ec.MyControl.Bounds = new Rectangle(rec.X + _cpadding, rec.Y + _cpadding, rec.Width - (2 * _cpadding), (rec.Height - (2 * _cpadding)));
                                    }
                                    else
                                    {
                                        ec.MyControl.Visible = false;
                                    }
                                }
                                break;
                            }
                        case WM_HSCROLL:
                        case WM_VSCROLL:
                        case WM_MOUSEWHEEL:
                            {
                                this.Focus();
                                break;
                            }
                    }
                    base.WndProc(ref m);
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }

            /// <summary>
            /// Sends LVM_SCROLL with x as the horizontal amount and y as the vertical amount.
            /// </summary>
            private void ScrollMe(int x, int y)
            {
                SendMessage(this.Handle, LVM_SCROLL, x, y);
            }

            /// <summary>
            /// Adds the control as a child and records the pairing. WndProc then keeps the control
            /// over the subitem.
            /// </summary>
            public void AddControlToSubItem(Control control, NordeDorControlListViewSubItem subitem)
            {
                this.Controls.Add(control);
                subitem.MyControl = control;
                EmbeddedControl ec;
                ec.MyControl = control;
                ec.MySubItem = subitem;
                this._controls.Add(ec);
            }

            /// <summary>
            /// Removes the pairing for subitem and disposes its control, so callers must not reuse
            /// that control afterwards.
            /// </summary>
            public void RemoveControlFromSubItem(NordeDorControlListViewSubItem subitem)
            {
                Control control = subitem.MyControl;
                for (int i = 0; i < _controls.Count; i++)
                {
                    if (((EmbeddedControl)_controls[i]).MySubItem == subitem)
                    {
                        _controls.RemoveAt(i);
                        subitem.MyControl = null;
                        this.SuspendLayout();
                        this.Controls.Remove(control);
                        control.Dispose();
                        this.ResumeLayout();
                        break;
                    }
                }
            }

            #endregion

            #region public properties

            public int ControlPadding
            {
                get
                {
                    return this._cpadding;
                }
                set
                {
                    this._cpadding = value;
                }
            }

            public int PrimaryColumn
            {
                get { return this._primarycol; }
            }

            public int TypeColumn
            {
                get { return this._typecol; }
            }

            public int StatusColumn
            {
                get { return this._statuscol; }
            }

            /// <summary>
            /// The brush shown behind the column that is sorted
            /// </summary>
            public Brush MySortBrush
            {
                get { return this._sortcolbrush; }
                set { this._sortcolbrush = value; }
            }

            /// <summary>
            /// The brush shown behind selected rows
            /// </summary>
            public Brush MyHighlightBrush
            {
                get { return this._highlightbrush; }
                set { this._highlightbrush = value; }
            }

            #endregion

            #region Event handlers
            private void c_Leave(object sender, System.EventArgs e)
            {
                Control control = (Control)sender;
                this._clickedsubitem.Text = control.Text;
                control.Visible = false;
                this._clickeditem.Tag = null;
            }

            /// <summary>
            /// If the clicked subitem starts left of the visible area, scrolls horizontally by its
            /// left edge. For example, Left = −30 sends ScrollMe(−30, 0).
            /// </summary>
            private void this_MouseDown(object sender, MouseEventArgs e)
            {
                ListViewHitTestInfo info = this.HitTest(e.X, e.Y);
                ListViewItem.ListViewSubItem sub = info.SubItem;
                if (sub == null)
                {
                    return;
                }
                int x = sub.Bounds.Left;
                if (x < 0)
                {
                    this.ScrollMe(x, 0);
                }
            }

            /// <summary>
            /// Finds the clicked column by adding up column widths from the row's left edge. With
            /// widths 60, 150 and 75, a row at x 0 and a click at x 100: 60 is not past the click,
            /// 210 is, so column 1 is chosen.
            /// </summary>
            private void this_MouseDoubleClick(object sender, MouseEventArgs e)
            {
                try
                {
                    NordeDorListViewItem item = this.GetItemAt(e.X, e.Y) as NordeDorListViewItem;
                    if (item != null)
                    {
                        this._clickeditem = item;
                        int left = item.Bounds.Left;
                        int i = 0;
                        while (i < this.Columns.Count)
                        {
                            left += this.Columns[i].Width;
                            if (left > e.X)
                            {
                                left -= this.Columns[i].Width;
                                this._clickedsubitem = item.SubItems[i];
                                this._col = i;
                                break;
                            }
                            i++;
                        }
                    }
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }

            /// <summary>
            /// Repaints rows without a Tag, such as the header row, when the pointer moves over
            /// them.
            /// </summary>
            private void this_MouseMove(object sender, MouseEventArgs e)
            {
                try
                {
                    ListViewItem item = GetItemAt(e.X, e.Y);
                    if (item != null)
                    {
                        if (item.Tag == null)
                        {
                            Invalidate(item.Bounds);
                        }
                    }
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }

            private void this_DrawColumnHeader(object sender, DrawListViewColumnHeaderEventArgs e)
            {
                e.DrawDefault = true;
            }

            /// <summary>
            /// The header row draws only its background. Other rows draw grey italic when not
            /// connected and white on the highlight brush when selected. The primary column is
            /// drawn as text with truncation. Other columns draw via DoDraw, or with default
            /// drawing when the subitem is not one of the custom subitem types.
            /// </summary>
            private void this_DrawSubItem(object sender, DrawListViewSubItemEventArgs e)
            {
                try
                {

                    String textValue;
                    Font valueFont;
                    int x;
                    int width;
                
                    if (e.Item.SubItems[0].Text == sListHeader)
                    {
                        e.DrawBackground();

                        if (e.ColumnIndex == this._typecol)
                        {
                            textValue = Properties.Resources.MonitorSessionCaps;
                            valueFont = new Font(e.SubItem.Font, FontStyle.Bold);
                            width = Convert.ToInt32(e.Graphics.MeasureString(textValue, valueFont).Width);
                            x = e.Bounds.X + width + 12;
                            e.Graphics.DrawString("", valueFont, Brushes.Black, (float)(e.Bounds.X + 11), (float)e.Bounds.Y);
                            valueFont.Dispose();
                        }
                        return;
                    }

                    e.DrawBackground();

                    Color colValue = e.SubItem.ForeColor;
                    Font fontValue = e.SubItem.Font;
                    
                    // Not-connected rows use grey text and a cached italic version of the subitem
                    // font.
                    if (e.Item.Group != this.Groups[0])
                    {
                        colValue = Color.Gray;
                        // The italic font is rebuilt only when the base font changes, and the
                        // previous one is disposed.
                        if (_italicfont == null || !e.SubItem.Font.Equals(_italicbase))
                        {
                            if (_italicfont != null)
                            {
                                _italicfont.Dispose();
                            }
                            _italicbase = e.SubItem.Font;
                            _italicfont = new Font(e.SubItem.Font, FontStyle.Italic);
                        }
                        fontValue = _italicfont;
                    }

                    if (this.SelectedItems.Contains(e.Item))
                    {
                        e.Graphics.FillRectangle(this._highlightbrush, e.Bounds);
                        colValue = Color.White;
                    }

                    // Centres text vertically. With bounds Y 40, height 20 and a font height of
                    // 13, y is 40 + 10 − 6 = 44.
                    int y = (e.Bounds.Y + e.Bounds.Height / 2 - e.SubItem.Font.Height / 2);

                    x = e.Bounds.X + 2;
                    if (e.ColumnIndex == this._primarycol)
                    {
                        NordeDorListViewItem item = (NordeDorListViewItem)e.Item;
                        width = Convert.ToInt32(e.Graphics.MeasureString(e.SubItem.Text, e.SubItem.Font).Width);

                        // A width of 0 is raised to 1 so the ratio below never divides by zero.
                        if (width == 0)
                        {
                            width = 1;
                        }

                        SolidBrush textBrush = new SolidBrush(colValue);
                        // Shortens text in proportion to the overflow and replaces three more
                        // characters with '...'. Example: 20 characters measuring 200 pixels in a
                        // 100-pixel column gives a ratio of 0.5 and fitLength 10, so 7 characters
                        // are drawn followed by '...'. A fitLength below 3 draws only '...'.
                        if (width > this.Columns[this._primarycol].Width)
                        {
                            double ratio = (double)this.Columns[this._primarycol].Width / (double)width;
                            int fitLength = (int)((double)e.SubItem.Text.Length * ratio);
                            int cutLength = 3;
                            if (fitLength < 3)
                            {
                                cutLength = fitLength;
                            }
                            e.Graphics.DrawString(e.SubItem.Text.Substring(0, fitLength - cutLength) + "...", fontValue, textBrush, (float)x, (float)y);
                        }
                        else
                        {
                            e.Graphics.DrawString(e.SubItem.Text, fontValue, textBrush, (float)x, (float)y);
                        }
                        textBrush.Dispose();
                        return;
                    }

                    NordeDorListViewSubItemAB subItem = e.SubItem as NordeDorListViewSubItemAB;
                    if (subItem == null)
                    {
                        e.DrawDefault = true;
                        return;
                    }

                    // DoDraw draws any icons starting at x and returns where the text should
                    // start. The cast gives null for plain columns such as the type column.
                    x = subItem.DoDraw(e, x, this.Columns[e.ColumnIndex] as NordeDorColumnHeader);
                    using (SolidBrush foreBrush = new SolidBrush(e.SubItem.ForeColor))
                        e.Graphics.DrawString(e.SubItem.Text, e.SubItem.Font, foreBrush, (float)x, (float)y);
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }

            /// <summary>
            /// Reapplies the current sort after a rebuild. The first call defaults to the primary
            /// column ascending with the 'up' indicator. Later calls keep the sort column's
            /// indicator and clear the others. An empty list returns early.
            /// </summary>
            public void PerformSort()
            {
                try
                {
                    if (this.Items.Count == 0)
                    {
                        return;
                    }
                    string key = string.Empty;                    

                    if (this._sortcol != -1)
                    {
                        key = this.Columns[this._sortcol].ImageKey;
                    }                    

                    for (int i = 0; i < this.Columns.Count; i++)
                    {
                        this.Columns[i].ImageKey = null;

                    }

                    if (this._sortcol == -1)
                    {
                        this._sortcol = this._primarycol;
                        this.Sorting = SortOrder.Ascending;
                        this.Columns[this._sortcol].ImageKey = "up";
                    }
                    else
                    {
                        this.Columns[this._sortcol].ImageKey = key;
                    }

                    // The comparer is chosen from the runtime type of Items[0] or of its subitem
                    // in the sort column.
                    if (this._sortcol == this._primarycol)
                    {
                        if (this.Items[0].GetType() == typeof(NordeDorListViewItem))
                        {
                            this.ListViewItemSorter = new ListViewItemComparerText(this._sortcol, this.Sorting);
                            
                        }
                        else
                        {
                            this.ListViewItemSorter = new ListViewItemComparerValue(this._sortcol, this.Sorting);
                        }
                    }
                    else if (this.Items[0].SubItems[this._sortcol].GetType() == typeof(NordeDorListViewSubItemAB))
                    {
                        this.ListViewItemSorter = new ListViewSubItemComparerText(this._sortcol, this.Sorting);
                    }
                    else
                    {
                        this.ListViewItemSorter = new ListViewSubItemComparerValue(this._sortcol, this.Sorting);
                    }
                    this.Sort();
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }

            /// <summary>
            /// Clicking a new column sorts it ascending. Clicking the current column toggles
            /// between ascending and descending and updates the 'up' or 'down' indicator.
            /// </summary>
            private void this_ColumnClick(object sender, ColumnClickEventArgs e)
            {
                try
                {
                    if (this.Items.Count == 0)
                    {
                        return;
                    }
                                
                    for (int i = 0; i < this.Columns.Count; i++)
                    {
                        this.Columns[i].ImageKey = null;
                    }

                    if (e.Column != this._sortcol)
                    {
                        this._sortcol = e.Column;
                        this.Sorting = SortOrder.Ascending;
                        this.Columns[e.Column].ImageKey = "up";
                    }
                    else if (this.Sorting == SortOrder.Ascending)
                    {
                        this.Sorting = SortOrder.Descending;
                        this.Columns[e.Column].ImageKey = "down";
                    }
                    else
                    {
                        this.Sorting = SortOrder.Ascending;
                        this.Columns[e.Column].ImageKey = "up";
                    }

                    // In WinForms, assigning ListViewItemSorter sorts the items, so no separate
                    // Sort call is needed here.
                    if (this._sortcol == this._primarycol)
                    {
                        if (this.Items[0].GetType() == typeof(NordeDorListViewItem))
                        {
                            this.ListViewItemSorter = new ListViewItemComparerText(e.Column, this.Sorting);
                        }
                        else
                        {
                            this.ListViewItemSorter = new ListViewItemComparerValue(e.Column, this.Sorting);
                        }
                    }
                    else if (this.Items[0].SubItems[this._sortcol].GetType() == typeof(NordeDorListViewSubItemAB))
                    {
                        this.ListViewItemSorter = new ListViewSubItemComparerText(e.Column, this.Sorting);
                    }
                    else
                    {
                        this.ListViewItemSorter = new ListViewSubItemComparerValue(e.Column, this.Sorting);
                    }
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
            }
            #endregion

            #region Embedded Classes

            /// <summary>
            /// Compares the Text of the subitem at _col. The four comparers share the same scheme
            /// and differ only in which string they read.
            /// </summary>
            private class ListViewSubItemComparerText : IComparer
            {

                private int _col;
                private SortOrder _order;
                private string sListHeader = "MCRHEADEROBJECT";

                public ListViewSubItemComparerText()
                {
                    this._col = 0;
                    this._order = SortOrder.Ascending;
                }

                public ListViewSubItemComparerText(int col, SortOrder order)
                {
                    this._col = col;
                    this._order = order;
                }

                public int Compare(object x, object y)
                {
                    int returnVal = -1;

                    // The header row is returned as smaller before the descending flip is applied,
                    // so it stays first in both orders.
                    if (((ListViewItem)x).Text == sListHeader)
                    {
                        return -1;
                    }
                    if (((ListViewItem)y).Text == sListHeader)
                    {
                        return 1;
                    }

                    string item1 = ((ListViewItem)x).SubItems[_col].Text;
                    string item2 = ((ListViewItem)y).SubItems[_col].Text;

                    decimal num1;
                    decimal num2;

                    // If both strings parse as decimals, they compare as numbers, so '9' sorts
                    // before '10'. Otherwise, if both parse as dates, they compare as dates.
                    // Otherwise a culture-sensitive string comparison is used.
                    if (Decimal.TryParse(item1, out num1) && Decimal.TryParse(item2, out num2))
                    {
                        returnVal = Decimal.Compare(num1, num2);
                    }
                    else
                    {
                        DateTime dt1;
                        DateTime dt2;

                        if (DateTime.TryParse(item1, out dt1) && DateTime.TryParse(item2, out dt2))
                        {
                            returnVal = DateTime.Compare(dt1, dt2);
                        }
                        else
                        {
                            returnVal = String.Compare(item1, item2);
                        }
                    }
                    
                    // Descending order negates the result of the comparison.
                    if (_order == SortOrder.Descending)
                    {
                        returnVal *= -1;
                    }
                    return returnVal;
                }
            }

            private class ListViewSubItemComparerValue : IComparer
            {

                private int _col;
                private SortOrder _order;
                private string sListHeader = "MCRHEADEROBJECT";

                public ListViewSubItemComparerValue()
                {
                    this._col = 0;
                    this._order = SortOrder.Ascending;
                }

                public ListViewSubItemComparerValue(int col, SortOrder order)
                {
                    this._col = col;
                    this._order = order;
                }

                public int Compare(object x, object y)
                {
                    int returnVal = -1;

                    if (((ListViewItem)x).Text == sListHeader)
                    {
                        return -1;
                    }
                    if (((ListViewItem)y).Text == sListHeader)
                    {
                        return 1;
                    }

                    // Reads MyValue, the sort key stored apart from the displayed text. For
                    // example, the status column holds values from 0 to 6, so rows sort by that
                    // numeric key.
                    string item1 = ((NordeDorListViewSubItemAB)((ListViewItem)x).SubItems[_col]).MyValue;
                    string item2 = ((NordeDorListViewSubItemAB)((ListViewItem)y).SubItems[_col]).MyValue;

                    decimal num1;
                    decimal num2;

                    if (Decimal.TryParse(item1, out num1) && Decimal.TryParse(item2, out num2))
                    {
                        returnVal = Decimal.Compare(num1, num2);
                    }
                    else
                    {
                        DateTime dt1;
                        DateTime dt2;

                        if (DateTime.TryParse(item1, out dt1) && DateTime.TryParse(item2, out dt2))
                        {
                            returnVal = DateTime.Compare(dt1, dt2);
                        }
                        else
                        {
                            returnVal = String.Compare(item1, item2);
                        }
                    }
                    if (_order == SortOrder.Descending)
                    {
                        returnVal *= -1;
                    }
                    return returnVal;
                }
            }

            private class ListViewItemComparerText : IComparer
            {

                private int _col;
                private SortOrder _order;
                private string sListHeader = "MCRHEADEROBJECT";

                public ListViewItemComparerText()
                {
                    this._col = 0;
                    this._order = SortOrder.Ascending;
                }

                public ListViewItemComparerText(int col, SortOrder order)
                {
                    this._col = col;
                    this._order = order;
                }

                public int Compare(object x, object y)
                {

                    int returnVal = -1;

                    if (((ListViewItem)x).Text == sListHeader)
                    {
                        return -1;
                    }
                    if (((ListViewItem)y).Text == sListHeader)
                    {
                        return 1;
                    }

                    string item1 = ((ListViewItem)x).SubItems[_col].Text;
                    string item2 = ((ListViewItem)y).SubItems[_col].Text;

                    decimal num1;
                    decimal num2;

                    if (Decimal.TryParse(item1, out num1) && Decimal.TryParse(item2, out num2))
                    {
                        returnVal = Decimal.Compare(num1, num2);
                    }
                    else
                    {
                        DateTime dt1;
                        DateTime dt2;

                        if (DateTime.TryParse(item1, out dt1) && DateTime.TryParse(item2, out dt2))
                        {
                            returnVal = DateTime.Compare(dt1, dt2);
                        }
                        else
                        {
                            returnVal = String.Compare(item1, item2);
                        }
                    }
                    if (_order == SortOrder.Descending)
                    {
                        returnVal *= -1;
                    }
                    return returnVal;

                }
            }

            private class ListViewItemComparerValue : IComparer
            {

                private int _col;
                private SortOrder _order;
                private string sListHeader = "MCRHEADEROBJECT";

                public ListViewItemComparerValue()
                {
                    this._col = 0;
                    this._order = SortOrder.Ascending;
                }

                public ListViewItemComparerValue(int col, SortOrder order)
                {
                    this._col = col;
                    this._order = order;
                }

                public int Compare(object x, object y)
                {

                    int returnVal = -1;

                    if (((ListViewItem)x).Text == sListHeader)
                    {
                        return -1;
                    }
                    if (((ListViewItem)y).Text == sListHeader)
                    {
                        return 1;
                    }

                    // Reads the row-level MyValue. A null value fails both parses and falls
                    // through to String.Compare, which orders null before any string.
                    string item1 = ((NordeDorListViewItem)x).MyValue;
                    string item2 = ((NordeDorListViewItem)y).MyValue;

                    decimal num1;
                    decimal num2;

                    if (Decimal.TryParse(item1, out num1) && Decimal.TryParse(item2, out num2))
                    {
                        returnVal = Decimal.Compare(num1, num2);
                    }
                    else
                    {
                        DateTime dt1;
                        DateTime dt2;

                        if (DateTime.TryParse(item1, out dt1) && DateTime.TryParse(item2, out dt2))
                        {
                            returnVal = DateTime.Compare(dt1, dt2);
                        }
                        else
                        {
                            returnVal = String.Compare(item1, item2);
                        }
                    }
                    if (_order == SortOrder.Descending)
                    {
                        returnVal *= -1;
                    }
                    return returnVal;

                }
            }

            /// <summary>
            /// Pairs a control with its subitem. It is a struct, so each ArrayList entry is a boxed
            /// copy; both fields are references, so the copies still point at the same control and
            /// subitem.
            /// </summary>
            private struct EmbeddedControl
            {
                public Control MyControl;
                public NordeDorControlListViewSubItem MySubItem;
            }
            #endregion
        }

        #endregion

        #region NordeDor NordeDorColumnHeader Control

        /// <summary>
        /// Exists so DoDraw receives a typed column. dchType is a plain ColumnHeader, so DoDraw
        /// gets null for column 0.
        /// </summary>
        public class NordeDorColumnHeader : System.Windows.Forms.ColumnHeader
        {
            #region Constructors

            public NordeDorColumnHeader() : base() { }
            public NordeDorColumnHeader(string text) : base() { this.Text = text; }
            public NordeDorColumnHeader(string text, int width) : base() { this.Text = text; this.Width = width; }

            #endregion
        }

        #endregion

        #region NordeDor NordeDorListViewSubItem Controls

        /// <summary>
        /// Base for every subitem this list view draws. DoDraw draws any icons and returns the x
        /// where text goes, and MyValue is the sort key used by the value comparers.
        /// </summary>
        public abstract class NordeDorListViewSubItemAB : System.Windows.Forms.ListViewItem.ListViewSubItem
        {
            #region Abstract Methods
            public abstract int DoDraw(DrawListViewSubItemEventArgs e, int x, NordeDorColumnHeader ch);
            #endregion

            #region Constructors
            public NordeDorListViewSubItemAB() : base() { }
            public NordeDorListViewSubItemAB(string text) : base() { this.Text = text; }
            #endregion

            #region public properties
            public string MyValue
            {
                get { return this._value; }
                set { this._value = value; }
            }
            #endregion

            #region private data
            private string _value = "";

            #endregion
        }

        public class NordeDorListViewSubItem : NordeDorListViewSubItemAB
        {
            #region Constructors
            public NordeDorListViewSubItem() : base() { }
            public NordeDorListViewSubItem(string text) : base() { this.Text = text; }
            #endregion

            #region Paint method

            /// <summary>
            /// No icons, so text starts at the x passed in.
            /// </summary>
            public override int DoDraw(DrawListViewSubItemEventArgs e, int x, NordeDorColumnHeader ch)
            {
                return x;
            }

            #endregion
        }

        /// <summary>
        /// Placeholder subitem for an embedded control. It draws nothing itself, because WndProc
        /// positions the control over it.
        /// </summary>
        public class NordeDorControlListViewSubItem : NordeDorListViewSubItemAB
        {
            #region Constructors

            public NordeDorControlListViewSubItem() : base() { }

            #endregion

            #region public properties

            public System.Windows.Forms.Control MyControl
            {
                get { return this._control; }
                set { this._control = value; }
            }
            #endregion

            #region Paint method

            public override int DoDraw(DrawListViewSubItemEventArgs e, int x, NordeDorColumnHeader ch)
            {
                return x;
            }

            #endregion

            #region private data
            private Control _control;
            #endregion
        }

        /// <summary>
        /// Draws one image before the text. For the type column, tmrRefresh_Tick builds it with the
        /// type icon and the type index as MyValue.
        /// </summary>
        public class NordeDorImageListViewSubItem : NordeDorListViewSubItemAB
        {
            #region Constructors

            public NordeDorImageListViewSubItem() : base() { }
            public NordeDorImageListViewSubItem(string text) : base() { this.Text = text; }
            public NordeDorImageListViewSubItem(Image image) : base() { this._image = image; }
            public NordeDorImageListViewSubItem(Image image, string value) : base() { this._image = image; this.MyValue = value; }
            public NordeDorImageListViewSubItem(string text, Image image, string value) : base() { this.Text = text; this._image = image; this.MyValue = value; }

            #endregion

            #region public properties

            public Image MyImage
            {
                get { return this._image; }
                set { this._image = value; }
            }
            #endregion

            #region Paint method

            public override int DoDraw(DrawListViewSubItemEventArgs e, int x, NordeDorColumnHeader ch)
            {
                try
                {
                    if (this.MyImage != null)
                    {
                        int pad = 0;
                        Image img = this.MyImage;
                        // Example: with bounds 100 wide and a 16-pixel image, fullWidth is 50 and
                        // imgSize is 42, so the image is drawn 42 pixels in. The returned x does
                        // not include this padding.
                        if (e.ColumnIndex == 1)
                        {
                            // Align the centre of the image in the sub item;
                            int fullWidth = 0;
                            int imgSize = 0;
                            if (img.Width < e.Bounds.Width)
                            {
                                fullWidth = e.Bounds.Width / 2;
                                imgSize = fullWidth - (img.Width / 2);
                                if (imgSize > 0)
                                {
                                    pad = imgSize;
                                }
                            }
                        }
                        int y = (e.Bounds.Y + e.Bounds.Height / 2 - img.Height / 2);
                        e.Graphics.DrawImage(img, x + pad, y, img.Width, img.Height);
                        // Text starts 2 pixels after the image. Without an image, x is returned
                        // unchanged.
                        x = x + img.Width + 2;
                    }
                }
                catch (Exception ex)
                {
                    NordeDor.Common.Log.WriteException(ex);
                }
                return x;
            }

            #endregion

            #region private data
            private Image _image;            
            #endregion

        }   

        /// <summary>
        /// Draws images side by side with 2-pixel gaps. Three 16-pixel icons from x 2 are drawn at
        /// 2, 20 and 38, and the method returns 56 for the text.
        /// </summary>
        public class NordeDorMultiImagesListViewSubItem : NordeDorListViewSubItemAB
        {
            #region Constructors
            
            public NordeDorMultiImagesListViewSubItem() : base() { }
            public NordeDorMultiImagesListViewSubItem(string text) : base() { this.Text = text; }
            public NordeDorMultiImagesListViewSubItem(System.Collections.ArrayList images) : base() { this._images = images; }
            public NordeDorMultiImagesListViewSubItem(System.Collections.ArrayList images, string value) : base() { this._images = images; this.MyValue = value; }
            public NordeDorMultiImagesListViewSubItem(string text, System.Collections.ArrayList images, string value) : base() { this.Text = text; this._images = images; this.MyValue = value; }

            #endregion

            #region public properties
            public ArrayList MyImages
            {
                get { return this._images; }
                set { this._images = value; }
            }
            #endregion

            #region Paint method

            public override int DoDraw(DrawListViewSubItemEventArgs e, int x, NordeDorColumnHeader ch)
            {
                if (this.MyImages != null && this.MyImages.Count > 0)
                {
                    for (int i = 0; i < this.MyImages.Count; i++)
                    {
                        Image img = (Image)this.MyImages[i];
                        int y = (e.Bounds.Y + e.Bounds.Height / 2 - img.Height / 2);
                        e.Graphics.DrawImage(img, x, y, img.Width, img.Height);
                        x = x + img.Width + 2;
                    }
                }
                return x;
            }

            #endregion

            #region private data
            private ArrayList _images;
            #endregion

        }

        #endregion

        #region NordeDor NordeDorListViewItem Controls

        /// <summary>
        /// Row type for this list view. MyValue is the row-level sort key read by
        /// ListViewItemComparerValue.
        /// </summary>
        public class NordeDorListViewItem : System.Windows.Forms.ListViewItem
        {
            #region Constructors
            public NordeDorListViewItem() : base() { }
            public NordeDorListViewItem(string text) : base() { this.Text = text; }
            /// <summary>
            /// Uses the object's ToString as text, so a null obj throws.
            /// </summary>
            public NordeDorListViewItem(object obj) : base() { this.Text = obj.ToString(); }
            #endregion

            #region public properties
            public string MyValue
            {
                get { return this._value; }
                set { this._value = value; }
            }

            #endregion

            #region Private Data
            private string _value;
            #endregion
        }

        /// <summary>
        /// Row variant carrying one image in MyImage alongside the base row's MyValue.
        /// </summary>
        public class NordeDorImageListViewItem : NordeDorListViewItem
        {
            #region Constructors

            public NordeDorImageListViewItem() : base() { }
            public NordeDorImageListViewItem(string text) : base() { this.Text = text; }
            public NordeDorImageListViewItem(Image image) : base() { this._image = image; }
            public NordeDorImageListViewItem(string text, Image image) : base() { this._image = image; this.Text = text; }
            public NordeDorImageListViewItem(string text, Image image, string value) : base() { this.Text = text; this._image = image; this.MyValue = value; }

            #endregion

            #region public properties
            
            public Image MyImage
            {
                get { return this._image; }
                set { this._image = value; }
            }

            #endregion

            #region private data
            private Image _image;
            #endregion

        }

        /// <summary>
        /// Row variant carrying an ArrayList of images in MyImages.
        /// </summary>
        public class NordeDorMultipleImagesListViewItem : NordeDorListViewItem
        {
            #region Constructors

            public NordeDorMultipleImagesListViewItem() : base() { }
            public NordeDorMultipleImagesListViewItem(string text) : base() { this.Text = text; }
            public NordeDorMultipleImagesListViewItem(ArrayList images) : base() { this._images = images; }
            public NordeDorMultipleImagesListViewItem(string text, ArrayList images) : base() { this.Text = text; this._images = images; }
            public NordeDorMultipleImagesListViewItem(string text, ArrayList images, string value) : base() { this.Text = text; this._images = images; this.MyValue = value; }            

            #endregion

            #region public properties

            public ArrayList MyImages
            {
                get { return this._images; }
                set { this._images = value; }
            }

            #endregion

            #region private data
            private ArrayList _images;
            #endregion

        }

        #endregion
    }   
}

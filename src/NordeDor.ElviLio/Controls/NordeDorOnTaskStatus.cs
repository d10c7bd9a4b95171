/*
 * Shows how many participants are on task as a two-colour bar, a count-and-percentage label and a
 * list with one row per listening user plus an icon for their state. ProcessUpdate routes add,
 * delete and update messages to UserAdd, UserDelete or UserUpdate, then refreshes the not-sending
 * label and calls RedrawChart. RedrawChart recounts from NordeDorClassStatus2.Instance, not from
 * the list rows. Users who are not listening are kept only as IDs in usersNotSendingDataList and
 * shown as a count. Layout switches between vertical and horizontal arrangements, and layout work
 * can be held back and replayed later.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using NordeDor.Common;
using NordeDor.Interop;

namespace NordeDor.ElviLio.Controls {
    /// <summary>
    /// The list rows are found by the user ID kept in each row's Tag, while the on-task icon sits
    /// in a NordeDorIconRow embedded in column 1 of that row.
    /// </summary>
    public class NordeDorOnTaskStatus : UserControl {
        private enum DockState {
            vertical,
            horizontal,
        }
        /// <summary>
        /// Raised from RedrawChart with the chart label text wrapped in the ActiveFormat resource,
        /// after every redraw including the empty one.
        /// </summary>
        public delegate void TipUpdateHandler(string newTip);
        public event TipUpdateHandler TipUpdate;
        /// <summary>
        /// While false, ProcessUpdate drops incoming updates without queuing them; HandleLateJoin
        /// sets it back to true after replaying every user.
        /// </summary>
        private bool myAllowUpdates = true;
        private OnTaskListView userList;

        /// <summary>
        /// Set only in the Load handler, so it is null until the first instance has loaded, and
        /// later loads replace it.
        /// </summary>
        public static NordeDorOnTaskStatus Instance {
            get {
                return m_Instance;
            }
        }

        public bool AllowUpdates {
            get {
                return myAllowUpdates;
            }
            set {
                myAllowUpdates = value;
            }
        }

        /// <summary>
        /// Records that a resize or orientation change arrived while layout was suppressed, so it
        /// can be applied once suppression ends.
        /// </summary>
        private bool _layoutHasChanged;
        private bool _supressLayoutChanges;

        /// <summary>
        /// Set true once HandleLateJoin has replayed all users, and reset to false by ClearControl.
        /// </summary>
        public bool LateJoinHandled { get; set; }

        /// <summary>
        /// Turning suppression off with a change pending reassigns IsVertical to its own value,
        /// which runs the full SetLayout, RedrawChart and list refresh once.
        /// </summary>
        public bool SupressLayoutChanges {
            get {
                return _supressLayoutChanges;
            }
            set {
                _supressLayoutChanges = value;
                if (!_supressLayoutChanges && _layoutHasChanged) {
                    IsVertical = m_isVertical;
                    _layoutHasChanged = false;
                }
            }
        }
        private bool m_isVertical = true;
        /// <summary>
        /// Setting the value, even to the same one, relayouts, redraws the chart and refreshes the
        /// list unless suppression is on, in which case the work is deferred.
        /// </summary>
        public bool IsVertical {
            get {
                return m_isVertical;
            }
            set {
                m_isVertical = value;
                if (!_supressLayoutChanges) {
                    SetLayout();
                    RedrawChart();
                    userList.Refresh();
                } else {
                    _layoutHasChanged = true;
                }
            }
        }

        /// <summary>
        /// Positions the chart, labels and list for the current orientation using fixed pixel
        /// offsets. In vertical mode the list sits under lblOnTask and loses 24 pixels at the
        /// bottom when the not-sending label has text, or 8 when it is empty. In horizontal mode
        /// the list starts at x = 202 to the right of the chart and the label moves 36 pixels up
        /// from the bottom. Exceptions are logged instead of thrown.
        /// </summary>
        private void SetLayout() {
            try {
                if (IsVertical) {
                    otamPicBox.Location = new Point(8, 8);
                    lblOffTaskPerc.Location = new Point(167, 13);
                    lblNumNotIn.Location = new Point(8, Height - 20);
                    if (userList != null) {
                        userList.Location = new Point(8, lblOnTask.Bottom + 8);
                        userList.Size = new Size(Width - 16, Height - 84);
                        if (string.IsNullOrEmpty(lblNumNotIn.Text)) {
                            userList.Height = Height - userList.Top - 8;
                        } else {
                            userList.Height = Height - userList.Top - 24;
                        }
                    }
                } else {
                    otamPicBox.Location = new Point(8, 8);
                    lblOffTaskPerc.Location = new Point(8, lblOnTask.Bottom + 8);
                    if (userList != null) {
                        userList.Location = new Point(202, 8);
                        userList.Size = new Size(Width - 194 - 16, Height - 9);
                    }
                    lblNumNotIn.Location = new Point(8, Height - 36);
                }
            } catch (Exception ex) {
                Log.WriteException(ex);
            }
        }

        //Embedded Control Variables
        private static bool m_showNames;
        /// <summary>
        /// IDs of users whose status is not listening; its count drives the "unable to send
        /// activity" label.
        /// </summary>
        private List<string> usersNotSendingDataList = new List<string>();
        /// <summary>
        /// Row index to scroll back to after a row is added or removed; -1 turns this off.
        /// </summary>
        private int heldTopIndex = -1;
        /// <summary>
        /// Index of the column whose header SetupView retitles; it keeps its default of 0, the user
        /// ID column.
        /// </summary>
        private int IDColumn;
        List<string> SavedSelectionList = new List<string>();

        /// <summary>
        /// Format strings for the not-sending label; for example, 2 users give "2 Participant(s)
        /// unable to send activity". The horizontal one breaks the line to fit the narrower label.
        /// </summary>
        private string strVertNoInfo = "{0} Participant(s) unable to send activity";
        private string strHorNoInfo = "{0} Participant(s) unable " + Environment.NewLine + "to send activity";

        /// <summary>
        /// Builds the list in code after the designer controls. The list is anchored on all sides
        /// and given the column sorter, and its bounds are set again by SetLayout once the control
        /// loads or resizes.
        /// </summary>
        public NordeDorOnTaskStatus() {
            this.DoubleBuffered = true;
            InitializeComponent();

            userList = new OnTaskListView();
            userList.Location = new Point(8, 60);
            userList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            userList.View = View.Details;
            userList.FullRowSelect = true;
            userList.HideSelection = false;
            userList.Font = new Font("Microsoft Sans Serif", 9.75F,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            userList.Size = new Size(Width - 16, Height - 47);
            userList.MultiSelect = true;
            lvwColumnSorter = new OtamListViewColumnSorter(userList.EmbeddedControls);
            userList.ListViewItemSorter = lvwColumnSorter;

            lblNumNotIn.Location = new Point(8, lblNumNotIn.Top);
            lblNumNotIn.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            //Set up Columns
            var userIDColumn = new ColumnHeader();
            var iconHeader = new ColumnHeader();

            userIDColumn.Text = Properties.Resources.UserID;
            userIDColumn.Name = "c1";
            userIDColumn.Width = 120;
            userIDColumn.TextAlign = HorizontalAlignment.Left;

            iconHeader.Text = Properties.Resources.NordeDorActive;
            iconHeader.Name = "iconColumn";
            // -2 asks WinForms to size this last column automatically; the Load handler then
            // narrows it by the vertical scrollbar width.
            iconHeader.Width = -2;
            iconHeader.TextAlign = HorizontalAlignment.Left;

            userList.Columns.Add(userIDColumn);
            userList.Columns.Add(iconHeader);

            userList.ColumnClick += new ColumnClickEventHandler(userList_ColumnClick);

            Controls.Add(userList);

            VisibleChanged += NordeDorOnTaskStatus_VisibleChanged;
            MinimumSize = new System.Drawing.Size(100, 150);
        }

        /// <summary>
        /// Does nothing until an instance has loaded, because Instance is still null before that.
        /// </summary>
        public static void setOptions(bool name) {
            if (Instance != null) {
                Instance.ApplyOptions(name);
            }
        }

        #region UI Events

        private void OnTaskStatus_Load(object sender, EventArgs e) {
            m_Instance = this;
            try {
                // Any failure while narrowing the column is ignored, and the control is then reset
                // to empty.
                userList.Columns["iconColumn"].Width -= SystemInformation.VerticalScrollBarWidth;
            } catch {}
            ClearControl();
        }

        /// <summary>
        /// Resizes that arrive while layout is suppressed are only flagged and replayed when
        /// SupressLayoutChanges goes back to false.
        /// </summary>
        private void OnTaskStatus_SizeChanged(object sender, EventArgs e) {
            if (!_supressLayoutChanges) {
                SetLayout();
            } else {
                _layoutHasChanged = true;
            }
        }

        public void Preference_StatusUseName_Changed(bool useName) {
            SetupView(useName);
        }

        public void ApplyOptions(bool name) {
            SetupView(name);
        }

        private static NordeDorOnTaskStatus m_Instance;

        private void NordeDorOnTaskStatus_VisibleChanged(object sender, EventArgs e) {

        }

        #endregion

        #region DataHandling

        /// <summary>
        /// Listening users get a new row unless one already exists, in which case the call becomes
        /// an update. Non-listening users are only recorded once in the not-sending list. The
        /// sorter is detached while rows change so inserts do not trigger re-sorting, and
        /// reattached at the end.
        /// </summary>
        private void UserAdd(uStatus status) {
            SuspendLayout();
            userList.ListViewItemSorter = null;
            if (status.onTaskStatus != null && status.onTaskStatus.Listening) {
                // Rows are found through the user ID in Tag, whatever text they show.
                ListViewItem lvi = FindUserRow(status.userID);

                if (lvi != null) {
                    UserUpdate(status);
                    ResumeLayout();
                    return;
                }

                // A user who starts listening leaves the not-sending list as their row is created.
                usersNotSendingDataList.Remove(status.userID);
                lvi = new ListViewItem(new[]
                {
                    DisplayName(status)
                });
                lvi.Tag = status.userID;
                userList.Items.Add(lvi);

                // Icon image 1 is ontask.png and 0 is offtask.png, from the keys set in
                // InitializeComponent; the Tag mirrors the state as text.
                var row = new NordeDorIconRow(new Size(16, 16));
                if (status.onTaskStatus.OnTask) {
                    row.AddIcon(Icons.Images[1]);
                    row.Tag = "true";
                } else {
                    row.AddIcon(Icons.Images[0]);
                    row.Tag = "false";
                }

                userList.AddEmbeddedControl(row, 1, userList.Items.IndexOf(lvi), DockStyle.Left);
                if (heldTopIndex != -1 && userList.TopItem != null && userList.TopItem.Index >= 0 && userList.Items.Count > heldTopIndex && userList.TopItem.Index != heldTopIndex) {
                    userList.EnsureVisible(heldTopIndex);
                }
                Log.WriteFormatted("NordeDorOnTaskStatus", "Adding user: " + lvi.Tag);
                userList.UpdateControlRows();
            } else if (!usersNotSendingDataList.Contains(status.userID)) {
                usersNotSendingDataList.Add(status.userID);
            }
            userList.ListViewItemSorter = lvwColumnSorter;
            ResumeLayout();
        }

        /// <summary>
        /// Removes the user's embedded icon row and list row if present; otherwise drops them from
        /// the not-sending list. Ends with a full re-sort.
        /// </summary>
        private void UserDelete(uStatus status) {
            userList.ListViewItemSorter = null;
            ListViewItem lvi = FindUserRow(status.userID);

            if (lvi != null) {
                var embedded = (NordeDorIconRow) userList.GetEmbeddedControl(lvi);
                userList.RemoveEmbeddedControl(embedded);
                lvi.Remove();
                if (userList.Items.IndexOf(lvi) != -1) {
                    userList.Items.Remove(lvi);
                }
                userList.UpdateControlRows();
                if (heldTopIndex != -1 && userList.TopItem != null && userList.TopItem.Index >= 0 && userList.Items.Count > heldTopIndex && userList.TopItem.Index != heldTopIndex) {
                    userList.EnsureVisible(heldTopIndex);
                }
            } else if (usersNotSendingDataList.Contains(status.userID)) {
                usersNotSendingDataList.Remove(status.userID);
            }
            userList.ListViewItemSorter = lvwColumnSorter;
            userList.Sort();
        }

        /// <summary>
        /// A listening user with a row gets a fresh icon. A user with a row who stopped listening
        /// loses the row and is moved to the not-sending list. A user without a row is added only
        /// if they were in the not-sending list and now listen; otherwise nothing changes.
        /// </summary>
        private void UserUpdate(uStatus status) {
            userList.ListViewItemSorter = null;
            if (status.userID != null) {
                ListViewItem lvi = FindUserRow(status.userID);

                if (lvi != null) {
                    if (status.onTaskStatus != null && status.onTaskStatus.Listening) {
                        var embedded = (NordeDorIconRow) userList.GetEmbeddedControl(lvi);
                        if (embedded != null) {
                            embedded.RemoveIcons();
                            if (status.onTaskStatus.OnTask) {
                                embedded.AddIcon(Icons.Images[1]);
                                embedded.Tag = "true";
                            } else {
                                embedded.AddIcon(Icons.Images[0]);
                                embedded.Tag = "false";
                            }
                        }
                    } else {
                        UserDelete(status);
                        usersNotSendingDataList.Add(status.userID);
                    }
                } else {
                    if (status.onTaskStatus != null && status.onTaskStatus.Listening &&
                        usersNotSendingDataList.Contains(status.userID)) {
                        usersNotSendingDataList.Remove(status.userID);
                        UserAdd(status);
                    }
                }
            }
            userList.UpdateControlRows();

            // When sorting by the icon column, the list is first ordered by name in ascending
            // order by assigning the sorter on column 0, which sorts the list. Only then are the
            // saved icon-column order restored and the list sorted again.
            if (lvwColumnSorter.SortColumn == 1) {
                SortOrder order = lvwColumnSorter.Order;
                lvwColumnSorter.SortColumn = 0;
                lvwColumnSorter.Order = SortOrder.Ascending;
                userList.ListViewItemSorter = lvwColumnSorter;
                lvwColumnSorter.SortColumn = 1;
                lvwColumnSorter.Order = order;
                userList.Sort();
            } else {
                userList.ListViewItemSorter = lvwColumnSorter;
            }
        }

        /// <summary>
        /// Handles one status change, then rebuilds the not-sending label and list height and
        /// redraws the chart. For example, with 3 IDs waiting in vertical mode the label reads "3
        /// Participant(s) unable to send activity" and the list ends 24 pixels above the bottom.
        /// </summary>
        public void ProcessUpdate(uStatusUpdateType toDo, uStatus status) {

            if (AllowUpdates) {
                SuspendLayout();

                switch (toDo) {
                case uStatusUpdateType.Add:
                    UserAdd(status);
                    break;

                case uStatusUpdateType.Delete:
                    UserDelete(status);
                    break;
                case uStatusUpdateType.Update:
                    UserUpdate(status);
                    break;
                }

                if (usersNotSendingDataList.Count > 0) {
                    lblNumNotIn.Text = string.Format(IsVertical ? strVertNoInfo : strHorNoInfo, usersNotSendingDataList.Count);
                } else {
                    lblNumNotIn.Text = string.Empty;
                }

                if (IsVertical) {
                    if (string.IsNullOrEmpty(lblNumNotIn.Text)) {
                        userList.Height = Height - userList.Top - 8;
                    } else {
                        userList.Height = Height - userList.Top - 24;
                    }
                } else {
                    userList.Height = Height - 9;
                }
                RedrawChart();
                ResumeLayout();
            }
        }

        #region Late Join
        /// <summary>
        /// Replays every user known to NordeDorClassStatus2 through UserAdd. Existing rows are
        /// updated rather than duplicated. It then re-enables updates and sorts by the first column
        /// in ascending order.
        /// </summary>
        public void HandleLateJoin() {
            SuspendLayout();
            var allUsers = NordeDorClassStatus2.Instance.AllUsers;
            foreach (uStatus user in allUsers) {
                LateJoinStatusProcessing(user);
            }
            LateJoinHandled = true;
            AllowUpdates = true;
            lvwColumnSorter.SortColumn = 0;
            lvwColumnSorter.Order = SortOrder.Ascending;
            userList.Sort();
            ResumeLayout();
        }

        private void LateJoinStatusProcessing(uStatus status) {
            UserAdd(status);
        }
        #endregion
        #endregion

        #region Display Helpers
        /// <summary>
        /// With names on and an empty first name only the last name is shown; otherwise "last,
        /// first"; with names off the user ID.
        /// </summary>
        public string DisplayName(uStatus status) {
            var sb = new StringBuilder();
            if (m_showNames && status.fname == string.Empty) {/// if we are using names but not all users send fnames than just use the lname
                sb.Append(status.lname);
            } else if (m_showNames) {
                sb.Append(status.lname);
                sb.Append(", ");
                sb.Append(status.fname);
            } else {//just use the uid
                sb.Append(status.userID);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Linear scan over the rows; a row whose Tag is not a string never matches.
        /// </summary>
        private ListViewItem FindUserRow(string userID) {
            foreach (ListViewItem item in userList.Items) {
                if (userID == item.Tag as string) {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Swaps in the new bitmap and disposes the one it replaced, unless both are the same
        /// object.
        /// </summary>
        private void SetChartImage(Bitmap chart) {
            Image old = otamPicBox.Image;
            otamPicBox.Image = chart;
            if (old != null && old != chart) {
                old.Dispose();
            }
        }

        /// <summary>
        /// Returns the on-task and off-task shares of listening users only; for example, 3 on and 1
        /// off give [0.75, 0.25]. Exceptions are logged and whatever was computed is returned.
        /// </summary>
        public float[] GetPercentages(List<uStatus> allUsers) {
            var ret = new float[2];

            try {
                int cListening = 0;
                for (int i = 0; i < allUsers.Count; i++) {  //loop throught and count all that are ontask
                    if (allUsers[i].onTaskStatus != null && allUsers[i].onTaskStatus.Listening) {
                        cListening++;
                        if (allUsers[i].onTaskStatus.OnTask) {
                            ret[0]++;
                        } else {
                            ret[1]++;
                        }
                    }
                }

                for (int i = 0; i < 2; i++) {//do the math
                    ret[i] = ret[i]/cListening;
                }
            } catch (Exception e) {
                Log.WriteException(e);
            }
            return ret;
        }

        /// <summary>
        /// Empties the list, embedded icons and not-sending list and shows a zero label. The redraw
        /// still counts from NordeDorClassStatus2, so bars reappear if it holds listening users.
        /// </summary>
        public void ClearControl() {

            userList.ClearEmbeddedControls();
            userList.Items.Clear();
            usersNotSendingDataList.Clear();
            LateJoinHandled = false;
            lblNumNotIn.Text = string.Empty;

            SetLayout();
            lblOffTaskPerc.Text = string.Format(Properties.Resources.PALUsersActiveFormat, 0, 0, 0);
            RedrawChart();
        }

        /// <summary>
        /// Sizes the chart from the layout, counts listening users, and draws either an empty
        /// outline or green and red bars. In vertical mode the width is 8 + (167 - 8) = 167. With 3
        /// of 4 users on task, the green bar is (167 - 16) * 0.75 = 113 pixels starting at x = 2,
        /// and the red bar starts at 115 and is 37 pixels wide.
        /// </summary>
        private void RedrawChart() {
            try {
                if (IsVertical) {
                    otamPicBox.Width = otamPicBox.Location.X + (lblOffTaskPerc.Location.X - 8);
                } else {
                    otamPicBox.Width = otamPicBox.Location.X + (userList.Location.X - 16);
                }
                var chart = new Bitmap(otamPicBox.Width, otamPicBox.Height);
                using (var g = System.Drawing.Graphics.FromImage(chart)) {

                    g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

                    int count = 0;
                    var users = new float[2];
                    if (NordeDorClassStatus2.Instance != null) {
                        var allusers = NordeDorClassStatus2.Instance.AllUsers;
                        for (int i = 0; i < allusers.Count; i++) {  //loop throught and count all that are ontask
                            if (allusers[i].onTaskStatus != null && allusers[i].onTaskStatus.Listening) {
                                count++;
                                if (allusers[i].onTaskStatus.OnTask) {
                                    users[0]++;
                                } else {
                                    users[1]++;
                                }
                            }
                        }
                    }

                    // With no listening users only an outline is drawn, the label shows zeros, and
                    // the method returns early.
                    if (count <= 0) {
                        var outerRect = new Rectangle(2, 0, otamPicBox.Width - 16, otamPicBox.Height - 2);
                        using (var outline = new Pen(Brushes.Black, 1)) {
                            g.DrawRectangle(outline, outerRect);
                        }
                        SetChartImage(chart);
                        lblOffTaskPerc.Text = string.Format(Properties.Resources.PALUsersActiveFormat, 0, 0, 0);
                        if (TipUpdate != null) {
                            TipUpdate(string.Format(Properties.Resources.ActiveFormat, lblOffTaskPerc.Text));
                        }
                        return;
                    }


                    // Reached only when count > 0, which needs NordeDorClassStatus2.Instance to be
                    // non-null.
                    var percentages = GetPercentages(NordeDorClassStatus2.Instance.AllUsers);

                    var onRect = new Rectangle(2, 0, (int) ((otamPicBox.Width - 16)*percentages[0]), otamPicBox.Height);
                    // The half-height rectangles are painted over the bars with a mostly
                    // transparent white brush to lighten their upper half.
                    var onRectHighlight = new Rectangle(2, 0, (int) ((otamPicBox.Width - 16)*percentages[0]),
                        otamPicBox.Height/2);
                    var offRect = new Rectangle(onRect.Right, 0, (int) ((otamPicBox.Width - 16)*percentages[1]),
                        otamPicBox.Height);
                    var offRectHilight = new Rectangle(onRect.Right, 0, (int) ((otamPicBox.Width - 16)*percentages[1]),
                        otamPicBox.Height/2);


                    using (var onBrush = new SolidBrush(Color.FromArgb(255, 77, 157, 35)))
                    using (var offBrush = new SolidBrush(Color.FromArgb(255, 174, 0, 0)))
                    using (var highlightBrush = new SolidBrush(Color.FromArgb(30, 255, 255, 255))) {
                        g.FillRectangle(onBrush, onRect);
                        g.FillRectangle(highlightBrush, onRectHighlight);

                        g.FillRectangle(offBrush, offRect);
                        g.FillRectangle(highlightBrush, offRectHilight);
                    }

                    lblOffTaskPerc.Text = string.Format(Properties.Resources.PALUsersActiveFormat,
                        users[0].ToString(),
                        count.ToString(),
                        percentages[0] > 0 ? (percentages[0]*100).ToString("##") : "0");

                    if (TipUpdate != null) {
                        TipUpdate(string.Format(Properties.Resources.ActiveFormat, lblOffTaskPerc.Text));
                    }

                    SetChartImage(chart);
                }
            } catch (Exception e) {
                Log.WriteException(e);
            }
        }
        #endregion

        #region UI Events
        OtamListViewColumnSorter lvwColumnSorter;
        /// <summary>
        /// Clicking the sorted column flips its order; clicking another column sorts it ascending.
        /// For the icon column the rows are sorted by column 0 first, and the embedded icon rows
        /// are repositioned after sorting.
        /// </summary>
        private void userList_ColumnClick(object sender, ColumnClickEventArgs e) {
            SuspendLayout();
            // Determine if clicked column is already the column that is being sorted.
            if (e.Column == lvwColumnSorter.SortColumn) {
                // Reverse the current sort direction for this column.
                if (lvwColumnSorter.Order == SortOrder.Descending) {
                    lvwColumnSorter.Order = SortOrder.Ascending;
                } else {
                    lvwColumnSorter.Order = SortOrder.Descending;
                }
            } else {
                // Set the column number that is to be sorted; default to ascending.
                lvwColumnSorter.SortColumn = e.Column;
                lvwColumnSorter.Order = SortOrder.Ascending;
                if (lvwColumnSorter.SortColumn == 1) {
                    lvwColumnSorter.SortColumn = 0;
                    userList.Sort();
                    lvwColumnSorter.SortColumn = 1;
                }
            }

            // Perform the sort with these new sort options.
            userList.Sort();
            userList.UpdateControlRows();
            ResumeLayout();
        }
        #endregion

        /// <summary>
        /// Relabels the ID column and rewrites each row's first cell as a name or ID. This expects
        /// NordeDorClassStatus2.Instance to be set and every row's Tag to match a user in AllUsers.
        /// Name text here uses the NameConcat resource format rather than DisplayName.
        /// </summary>
        private void SetupView(bool useName) {
            SuspendLayout();
            m_showNames = useName;

            var s = "";
            if (useName) {
                s = Properties.Resources.Name;
            } else {
                s = Properties.Resources.UserID;
            }

            userList.Columns[IDColumn].Text = s;

            var allUsers = NordeDorClassStatus2.Instance.AllUsers;
            userList.ListViewItemSorter = null;
            for (int i = 0; i < userList.Items.Count; i++) {
                ListViewItem lvi = userList.Items[i];
                uStatus status = allUsers.Find(u => u.userID == lvi.Tag.ToString());
                if (useName) {
                    lvi.SubItems[0].Text = string.Format(Properties.Resources.NameConcat, status.lname, status.fname);
                } else {
                    lvi.SubItems[0].Text = status.userID;
                }
                userList.Items[i] = lvi;
            }

            userList.ListViewItemSorter = lvwColumnSorter;
            ResumeLayout();
        }

        /// <summary>
        /// Disposes the designer component container, which owns the image list and tooltip, before
        /// the base disposal.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components;

        private PictureBox otamPicBox;
        private Label lblOnTask;
        private Label lblOffTaskPerc;
        private ImageList Icons;
        private ToolTip toolTip1;
        private Label lblNumNotIn;

        /// <summary>
        /// Creates the chart box, labels, icon list and tooltip from resources and hooks the Load
        /// and SizeChanged handlers. The icon list keys index 0 as offtask.png and 1 as ontask.png.
        /// </summary>
        private void InitializeComponent() {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorOnTaskStatus));
            otamPicBox = new PictureBox();
            lblOnTask = new Label();
            lblOffTaskPerc = new Label();
            Icons = new ImageList(components);
            toolTip1 = new ToolTip(components);
            lblNumNotIn = new Label();
            ((System.ComponentModel.ISupportInitialize)(otamPicBox)).BeginInit();
            SuspendLayout();
            // 
            // otamPicBox
            // 
            resources.ApplyResources(otamPicBox, "otamPicBox");
            otamPicBox.Name = "otamPicBox";
            otamPicBox.TabStop = false;
            toolTip1.SetToolTip(otamPicBox, resources.GetString("otamPicBox.ToolTip"));
            // 
            // lblOnTask
            // 
            resources.ApplyResources(lblOnTask, "lblOnTask");
            lblOnTask.Name = "lblOnTask";
            toolTip1.SetToolTip(lblOnTask, resources.GetString("lblOnTask.ToolTip"));
            // 
            // lblOffTaskPerc
            // 
            resources.ApplyResources(lblOffTaskPerc, "lblOffTaskPerc");
            lblOffTaskPerc.Name = "lblOffTaskPerc";
            toolTip1.SetToolTip(lblOffTaskPerc, resources.GetString("lblOffTaskPerc.ToolTip"));
            // 
            // Icons
            // 
            Icons.ImageStream = ((ImageListStreamer)(resources.GetObject("Icons.ImageStream")));
            Icons.TransparentColor = System.Drawing.Color.Transparent;
            Icons.Images.SetKeyName(0, "offtask.png");
            Icons.Images.SetKeyName(1, "ontask.png");
            // 
            // lblNumNotIn
            // 
            resources.ApplyResources(lblNumNotIn, "lblNumNotIn");
            lblNumNotIn.Name = "lblNumNotIn";
            toolTip1.SetToolTip(lblNumNotIn, resources.GetString("lblNumNotIn.ToolTip"));
            // 
            // NordeDorOnTaskStatus
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleDimensions = new SizeF(5F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.Color.Transparent;
            Controls.Add(lblNumNotIn);
            Controls.Add(lblOffTaskPerc);
            Controls.Add(lblOnTask);
            Controls.Add(otamPicBox);
            Name = "NordeDorOnTaskStatus";
            toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            Load += OnTaskStatus_Load;
            SizeChanged += OnTaskStatus_SizeChanged;
            ((System.ComponentModel.ISupportInitialize)(otamPicBox)).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}

namespace NordeDor.ElviLio.Controls
{
    partial class NordeDorClassStatus2
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

           #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorClassStatus2));
            this.Icons = new System.Windows.Forms.ImageList(this.components);
            this.cxmUser = new System.Windows.Forms.ContextMenu();
            this.mnuRetrieve = new System.Windows.Forms.MenuItem();
            this.mnuGiveControl = new System.Windows.Forms.MenuItem();
            this.mnuRemoveControl = new System.Windows.Forms.MenuItem();
            this.mnuPutInGroup = new System.Windows.Forms.MenuItem();
            this.imgButtonFaces = new System.Windows.Forms.ImageList(this.components);
            this.grpKey = new System.Windows.Forms.GroupBox();
            this.cxmOptions = new System.Windows.Forms.ContextMenu();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.mnuIDView = new System.Windows.Forms.MenuItem();
            this.mnuNameView = new System.Windows.Forms.MenuItem();
            this.mnuToggleStatus = new System.Windows.Forms.MenuItem();
            this.mnuToggleNameDisplay = new System.Windows.Forms.MenuItem();
            this.mnuTogglePanels = new System.Windows.Forms.MenuItem();
            this.mnuToggleControlDisplay = new System.Windows.Forms.MenuItem();
            this.mnuToggleLetters = new System.Windows.Forms.MenuItem();
            this.mnuToggleAlert = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.mnuOptionsDialog = new System.Windows.Forms.MenuItem();
            this.timForceRefresh = new System.Windows.Forms.Timer(this.components);
            this.picPie = new System.Windows.Forms.PictureBox();
            this.timParticipantSynch = new System.Windows.Forms.Timer(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.lblUserCount = new System.Windows.Forms.Label();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.m_AnonymousMode = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.picPie)).BeginInit();
            this.SuspendLayout();
            // 
            // Icons
            // 
            this.Icons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("Icons.ImageStream")));
            this.Icons.TransparentColor = System.Drawing.Color.Transparent;
            this.Icons.Images.SetKeyName(0, "");
            this.Icons.Images.SetKeyName(1, "");
            // 
            // cxmUser
            // 
            this.cxmUser.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuRetrieve,
            this.mnuGiveControl,
            this.mnuRemoveControl,
            this.mnuPutInGroup});
            resources.ApplyResources(this.cxmUser, "cxmUser");
            // 
            // mnuRetrieve
            // 
            resources.ApplyResources(this.mnuRetrieve, "mnuRetrieve");
            this.mnuRetrieve.Index = 0;
            this.mnuRetrieve.Click += new System.EventHandler(this.mnuRetrieve_Click);
            // 
            // mnuGiveControl
            // 
            resources.ApplyResources(this.mnuGiveControl, "mnuGiveControl");
            this.mnuGiveControl.Index = 1;
            this.mnuGiveControl.Click += new System.EventHandler(this.mnuGiveControl_Click);
            // 
            // mnuRemoveControl
            // 
            resources.ApplyResources(this.mnuRemoveControl, "mnuRemoveControl");
            this.mnuRemoveControl.Index = 2;
            this.mnuRemoveControl.Click += new System.EventHandler(this.mnuRemoveControl_Click);
            // 
            // mnuPutInGroup
            // 
            resources.ApplyResources(this.mnuPutInGroup, "mnuPutInGroup");
            this.mnuPutInGroup.Index = 3;
            this.mnuPutInGroup.Click += new System.EventHandler(this.mnuPutInGroup_Click);
            // 
            // imgButtonFaces
            // 
            this.imgButtonFaces.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgButtonFaces.ImageStream")));
            this.imgButtonFaces.TransparentColor = System.Drawing.Color.Transparent;
            this.imgButtonFaces.Images.SetKeyName(0, "");
            this.imgButtonFaces.Images.SetKeyName(1, "");
            this.imgButtonFaces.Images.SetKeyName(2, "");
            this.imgButtonFaces.Images.SetKeyName(3, "");
            this.imgButtonFaces.Images.SetKeyName(4, "");
            // 
            // grpKey
            // 
            resources.ApplyResources(this.grpKey, "grpKey");
            this.grpKey.Name = "grpKey";
            this.grpKey.TabStop = false;
            this.toolTip1.SetToolTip(this.grpKey, resources.GetString("grpKey.ToolTip"));
            // 
            // cxmOptions
            // 
            this.cxmOptions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem3,
            this.mnuToggleStatus,
            this.mnuToggleNameDisplay,
            this.mnuTogglePanels,
            this.mnuToggleControlDisplay,
            this.mnuToggleLetters,
            this.mnuToggleAlert,
            this.menuItem1,
            this.mnuOptionsDialog});
            resources.ApplyResources(this.cxmOptions, "cxmOptions");
            // 
            // menuItem3
            // 
            resources.ApplyResources(this.menuItem3, "menuItem3");
            this.menuItem3.Index = 0;
            this.menuItem3.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuIDView,
            this.mnuNameView});
            // 
            // mnuIDView
            // 
            this.mnuIDView.Checked = true;
            resources.ApplyResources(this.mnuIDView, "mnuIDView");
            this.mnuIDView.Index = 0;
            this.mnuIDView.Click += new System.EventHandler(this.mnuIDView_Click);
            // 
            // mnuNameView
            // 
            resources.ApplyResources(this.mnuNameView, "mnuNameView");
            this.mnuNameView.Index = 1;
            this.mnuNameView.Click += new System.EventHandler(this.mnuNameView_Click);
            // 
            // mnuToggleStatus
            // 
            this.mnuToggleStatus.Checked = true;
            resources.ApplyResources(this.mnuToggleStatus, "mnuToggleStatus");
            this.mnuToggleStatus.Index = 1;
            this.mnuToggleStatus.Click += new System.EventHandler(this.mnuToggleStatus_Click);
            // 
            // mnuToggleNameDisplay
            // 
            this.mnuToggleNameDisplay.Checked = true;
            resources.ApplyResources(this.mnuToggleNameDisplay, "mnuToggleNameDisplay");
            this.mnuToggleNameDisplay.Index = 2;
            this.mnuToggleNameDisplay.Click += new System.EventHandler(this.mnuToggleNameDisplay_Click);
            // 
            // mnuTogglePanels
            // 
            this.mnuTogglePanels.Checked = true;
            resources.ApplyResources(this.mnuTogglePanels, "mnuTogglePanels");
            this.mnuTogglePanels.Index = 3;
            this.mnuTogglePanels.Click += new System.EventHandler(this.mnuTogglePanels_Click);
            // 
            // mnuToggleControlDisplay
            // 
            this.mnuToggleControlDisplay.Checked = true;
            resources.ApplyResources(this.mnuToggleControlDisplay, "mnuToggleControlDisplay");
            this.mnuToggleControlDisplay.Index = 4;
            this.mnuToggleControlDisplay.Click += new System.EventHandler(this.mnuToggleControlDisplay_Click);
            // 
            // mnuToggleLetters
            // 
            resources.ApplyResources(this.mnuToggleLetters, "mnuToggleLetters");
            this.mnuToggleLetters.Index = 5;
            this.mnuToggleLetters.Click += new System.EventHandler(this.mnuToggleLetters_Click);
            // 
            // mnuToggleAlert
            // 
            resources.ApplyResources(this.mnuToggleAlert, "mnuToggleAlert");
            this.mnuToggleAlert.Index = 6;
            this.mnuToggleAlert.Click += new System.EventHandler(this.mnuToggleAlert_Click);
            // 
            // menuItem1
            // 
            resources.ApplyResources(this.menuItem1, "menuItem1");
            this.menuItem1.Index = 7;
            // 
            // mnuOptionsDialog
            // 
            resources.ApplyResources(this.mnuOptionsDialog, "mnuOptionsDialog");
            this.mnuOptionsDialog.Index = 8;
            this.mnuOptionsDialog.Click += new System.EventHandler(this.mnuOptionsDialog_Click);
            // 
            // timForceRefresh
            // 
            this.timForceRefresh.Interval = 5000;
            this.timForceRefresh.Tick += new System.EventHandler(this.timForceRefresh_Tick);
            // 
            // picPie
            // 
            resources.ApplyResources(this.picPie, "picPie");
            this.picPie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.picPie.Name = "picPie";
            this.picPie.TabStop = false;
            this.toolTip1.SetToolTip(this.picPie, resources.GetString("picPie.ToolTip"));
            // 
            // timParticipantSynch
            // 
            this.timParticipantSynch.Interval = 60000;
            this.timParticipantSynch.Tick += new System.EventHandler(this.timParticipantSynch_Tick);
            // 
            // lblUserCount
            // 
            resources.ApplyResources(this.lblUserCount, "lblUserCount");
            this.lblUserCount.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblUserCount.Name = "lblUserCount";
            this.toolTip1.SetToolTip(this.lblUserCount, resources.GetString("lblUserCount.ToolTip"));
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.toolTip1.SetToolTip(this.btnSelectAll, resources.GetString("btnSelectAll.ToolTip"));
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // m_AnonymousMode
            // 
            resources.ApplyResources(this.m_AnonymousMode, "m_AnonymousMode");
            this.m_AnonymousMode.BackColor = System.Drawing.Color.Transparent;
            this.m_AnonymousMode.Name = "m_AnonymousMode";
            this.toolTip1.SetToolTip(this.m_AnonymousMode, resources.GetString("m_AnonymousMode.ToolTip"));
            // 
            // NordeDorClassStatus2
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.m_AnonymousMode);
            this.Controls.Add(this.btnSelectAll);
            this.Controls.Add(this.picPie);
            this.Controls.Add(this.grpKey);
            this.Controls.Add(this.lblUserCount);
            this.Name = "NordeDorClassStatus2";
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.NordeDorClassStatus2_Load);
            this.SizeChanged += new System.EventHandler(this.NordeDorClassStatus2_SizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.picPie)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
        
        private System.Windows.Forms.ImageList Icons;
        private System.Windows.Forms.GroupBox grpKey;
        private System.Windows.Forms.ContextMenu cxmUser;
        private System.Windows.Forms.ContextMenu cxmOptions;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem mnuIDView;
        private System.Windows.Forms.MenuItem mnuNameView;
        private System.Windows.Forms.MenuItem mnuToggleStatus;
        private System.Windows.Forms.MenuItem mnuTogglePanels;
        private System.Windows.Forms.MenuItem mnuToggleControlDisplay;
        private System.Windows.Forms.MenuItem mnuRetrieve;
        private System.Windows.Forms.MenuItem mnuGiveControl;
        private System.Windows.Forms.MenuItem mnuToggleLetters;
        private System.Windows.Forms.ImageList imgButtonFaces;
        private System.Windows.Forms.MenuItem mnuToggleNameDisplay;
        private System.Windows.Forms.Timer timForceRefresh;
        private System.Windows.Forms.PictureBox picPie;
        private System.Windows.Forms.Timer timParticipantSynch;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Label lblUserCount;
        private System.Windows.Forms.MenuItem mnuToggleAlert;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem mnuOptionsDialog;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.MenuItem mnuRemoveControl;
        private System.Windows.Forms.Label m_AnonymousMode;
        private System.Windows.Forms.MenuItem mnuPutInGroup;
    }
}

namespace NordeDor.Monitor
{
    partial class frmFileTransferParticipant
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFileTransferParticipant));
            this.lblMessage = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.lblSizeLimit = new System.Windows.Forms.Label();
            this.btnRemove = new System.Windows.Forms.Button();
            this.lvOutbox = new System.Windows.Forms.ListView();
            this.chFileName = new System.Windows.Forms.ColumnHeader();
            this.chFileSize = new System.Windows.Forms.ColumnHeader();
            this.chStatus = new System.Windows.Forms.ColumnHeader();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.stripStatus = new System.Windows.Forms.StatusStrip();
            this.pbProgress = new System.Windows.Forms.ToolStripProgressBar();
            this.lbProgress = new System.Windows.Forms.ToolStripStatusLabel();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.stripStatus.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.lblSizeLimit);
            this.groupBox2.Controls.Add(this.btnRemove);
            this.groupBox2.Controls.Add(this.lvOutbox);
            this.groupBox2.Controls.Add(this.btnAdd);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // lblSizeLimit
            // 
            resources.ApplyResources(this.lblSizeLimit, "lblSizeLimit");
            this.lblSizeLimit.Name = "lblSizeLimit";
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // lvOutbox
            // 
            resources.ApplyResources(this.lvOutbox, "lvOutbox");
            this.lvOutbox.AllowDrop = true;
            this.lvOutbox.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chFileName,
            this.chFileSize,
            this.chStatus});
            this.lvOutbox.FullRowSelect = true;
            this.lvOutbox.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvOutbox.HideSelection = false;
            this.lvOutbox.Name = "lvOutbox";
            this.lvOutbox.ShowGroups = false;
            this.lvOutbox.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.lvOutbox.UseCompatibleStateImageBehavior = false;
            this.lvOutbox.View = System.Windows.Forms.View.Details;
            this.lvOutbox.SelectedIndexChanged += new System.EventHandler(this.lvOutbox_SelectedIndexChanged);
            this.lvOutbox.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvOutbox_DragDrop);
            this.lvOutbox.DragEnter += new System.Windows.Forms.DragEventHandler(this.lvOutbox_DragEnter);
            // 
            // chFileName
            // 
            resources.ApplyResources(this.chFileName, "chFileName");
            // 
            // chFileSize
            // 
            resources.ApplyResources(this.chFileSize, "chFileSize");
            // 
            // chStatus
            // 
            resources.ApplyResources(this.chStatus, "chStatus");
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnSubmit
            // 
            resources.ApplyResources(this.btnSubmit, "btnSubmit");
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // groupBox3
            // 
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Controls.Add(this.lblMessage);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // stripStatus
            // 
            resources.ApplyResources(this.stripStatus, "stripStatus");
            this.stripStatus.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.pbProgress,
            this.lbProgress});
            this.stripStatus.Name = "stripStatus";
            this.stripStatus.SizingGrip = false;
            // 
            // pbProgress
            // 
            resources.ApplyResources(this.pbProgress, "pbProgress");
            this.pbProgress.Name = "pbProgress";
            // 
            // lbProgress
            // 
            resources.ApplyResources(this.lbProgress, "lbProgress");
            this.lbProgress.Name = "lbProgress";
            // 
            // frmFileTransferParticipant
            // 
            this.AcceptButton = this.btnAdd;
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.stripStatus);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.btnSubmit);
            this.Controls.Add(this.groupBox2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmFileTransferParticipant";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmFileTransferParticipant_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmFileTransferParticipant_FormClosed);
            this.Load += new System.EventHandler(this.frmFileTransferParticipant_Load);
            this.Shown += new System.EventHandler(this.frmFileTransferParticipant_Shown);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.stripStatus.ResumeLayout(false);
            this.stripStatus.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnSubmit;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.ListView lvOutbox;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ColumnHeader chFileName;
        private System.Windows.Forms.ColumnHeader chStatus;
        private System.Windows.Forms.StatusStrip stripStatus;
        private System.Windows.Forms.ToolStripProgressBar pbProgress;
        private System.Windows.Forms.ToolStripStatusLabel lbProgress;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Label lblSizeLimit;
        private System.Windows.Forms.ColumnHeader chFileSize;
    }
}

namespace NordeDor.Monitor.Controls
{
    partial class MonitorChatWindow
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorChatWindow));
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.cboParts = new System.Windows.Forms.ComboBox();
            this.chkReplyAll = new System.Windows.Forms.CheckBox();
            this.cboChatType = new System.Windows.Forms.ComboBox();
            this.pnlOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtMessage
            // 
            this.txtMessage.AcceptsReturn = true;
            resources.ApplyResources(this.txtMessage, "txtMessage");
            this.txtMessage.Name = "txtMessage";
            // 
            // btnSend
            // 
            resources.ApplyResources(this.btnSend, "btnSend");
            this.btnSend.Name = "btnSend";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // pnlOptions
            // 
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Controls.Add(this.cboParts);
            this.pnlOptions.Controls.Add(this.chkReplyAll);
            this.pnlOptions.Controls.Add(this.cboChatType);
            this.pnlOptions.Name = "pnlOptions";
            // 
            // cboParts
            // 
            resources.ApplyResources(this.cboParts, "cboParts");
            this.cboParts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboParts.DropDownWidth = 120;
            this.cboParts.Name = "cboParts";
            // 
            // chkReplyAll
            // 
            resources.ApplyResources(this.chkReplyAll, "chkReplyAll");
            this.chkReplyAll.BackColor = System.Drawing.Color.Transparent;
            this.chkReplyAll.Checked = true;
            this.chkReplyAll.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkReplyAll.Name = "chkReplyAll";
            this.chkReplyAll.UseVisualStyleBackColor = false;
            // 
            // cboChatType
            // 
            resources.ApplyResources(this.cboChatType, "cboChatType");
            this.cboChatType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboChatType.DropDownWidth = 160;
            this.cboChatType.Items.AddRange(new object[] {
            resources.GetString("cboChatType.Items"),
            resources.GetString("cboChatType.Items1"),
            resources.GetString("cboChatType.Items2")});
            this.cboChatType.Name = "cboChatType";
            this.cboChatType.SelectedIndexChanged += new System.EventHandler(this.cboChatType_SelectedIndexChanged);
            // 
            // MonitorChatWindow
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlOptions);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.txtMessage);
            this.Name = "MonitorChatWindow";
            this.Load += new System.EventHandler(this.MonitorChatWindow_Load);
            this.pnlOptions.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox txtMessage;
        private System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.Panel pnlOptions;
        private System.Windows.Forms.ComboBox cboChatType;
        private System.Windows.Forms.CheckBox chkReplyAll;
        private System.Windows.Forms.ComboBox cboParts;
    }
}

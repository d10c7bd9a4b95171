namespace NordeDor.ElviLio.Controls
{
    partial class PollCreator
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PollCreator));
            this.gbPollType = new System.Windows.Forms.Panel();
            this.btnSendLastPoll = new System.Windows.Forms.Button();
            this.lblAnswerType = new System.Windows.Forms.Label();
            this.cbxAnonymous = new System.Windows.Forms.CheckBox();
            this.cmbMultAnswers = new System.Windows.Forms.ComboBox();
            this.cbxDontKnow = new System.Windows.Forms.CheckBox();
            this.cbxYesNo = new System.Windows.Forms.CheckBox();
            this.cbxTrueFalse = new System.Windows.Forms.CheckBox();
            this.cbxMultChoice = new System.Windows.Forms.CheckBox();
            this.lblStepInfo = new System.Windows.Forms.Label();
            this.gbCustomPoll = new System.Windows.Forms.Panel();
            this.txt_Question = new System.Windows.Forms.TextBox();
            this.labelX2 = new DevComponents.DotNetBar.LabelX();
            this.labelX1 = new DevComponents.DotNetBar.LabelX();
            this.pnlCustomAnswers = new System.Windows.Forms.Panel();
            this.lblCorrectAnswer = new System.Windows.Forms.Label();
            this.cbCorrectAnswer = new System.Windows.Forms.ComboBox();
            this.txt_A = new System.Windows.Forms.TextBox();
            this.lbl_A = new System.Windows.Forms.Label();
            this.txt_B = new System.Windows.Forms.TextBox();
            this.lbl_B = new System.Windows.Forms.Label();
            this.txt_C = new System.Windows.Forms.TextBox();
            this.lbl_C = new System.Windows.Forms.Label();
            this.txt_D = new System.Windows.Forms.TextBox();
            this.lbl_D = new System.Windows.Forms.Label();
            this.txt_E = new System.Windows.Forms.TextBox();
            this.lbl_E = new System.Windows.Forms.Label();
            this.txt_F = new System.Windows.Forms.TextBox();
            this.lbl_F = new System.Windows.Forms.Label();
            this.txt_T = new System.Windows.Forms.TextBox();
            this.lbl_T = new System.Windows.Forms.Label();
            this.txt_F2 = new System.Windows.Forms.TextBox();
            this.lbl_F2 = new System.Windows.Forms.Label();
            this.txt_Y = new System.Windows.Forms.TextBox();
            this.lbl_Y = new System.Windows.Forms.Label();
            this.txt_N = new System.Windows.Forms.TextBox();
            this.lbl_N = new System.Windows.Forms.Label();
            this.txt_Z = new System.Windows.Forms.TextBox();
            this.lbl_Z = new System.Windows.Forms.Label();
            this.gbPollType.SuspendLayout();
            this.gbCustomPoll.SuspendLayout();
            this.pnlCustomAnswers.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbPollType
            // 
            resources.ApplyResources(this.gbPollType, "gbPollType");
            this.gbPollType.BackColor = System.Drawing.SystemColors.Control;
            this.gbPollType.Controls.Add(this.btnSendLastPoll);
            this.gbPollType.Controls.Add(this.lblAnswerType);
            this.gbPollType.Controls.Add(this.cbxAnonymous);
            this.gbPollType.Controls.Add(this.cmbMultAnswers);
            this.gbPollType.Controls.Add(this.cbxDontKnow);
            this.gbPollType.Controls.Add(this.cbxYesNo);
            this.gbPollType.Controls.Add(this.cbxTrueFalse);
            this.gbPollType.Controls.Add(this.cbxMultChoice);
            this.gbPollType.Name = "gbPollType";
            // 
            // btnSendLastPoll
            // 
            resources.ApplyResources(this.btnSendLastPoll, "btnSendLastPoll");
            this.btnSendLastPoll.Name = "btnSendLastPoll";
            this.btnSendLastPoll.UseVisualStyleBackColor = true;
            this.btnSendLastPoll.Click += new System.EventHandler(this.btnSendLastPoll_Click);
            // 
            // lblAnswerType
            // 
            resources.ApplyResources(this.lblAnswerType, "lblAnswerType");
            this.lblAnswerType.Name = "lblAnswerType";
            // 
            // cbxAnonymous
            // 
            resources.ApplyResources(this.cbxAnonymous, "cbxAnonymous");
            this.cbxAnonymous.Name = "cbxAnonymous";
            this.cbxAnonymous.UseVisualStyleBackColor = true;
            // 
            // cmbMultAnswers
            // 
            resources.ApplyResources(this.cmbMultAnswers, "cmbMultAnswers");
            this.cmbMultAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbMultAnswers.FormattingEnabled = true;
            this.cmbMultAnswers.Items.AddRange(new object[] {
            resources.GetString("cmbMultAnswers.Items"),
            resources.GetString("cmbMultAnswers.Items1"),
            resources.GetString("cmbMultAnswers.Items2"),
            resources.GetString("cmbMultAnswers.Items3"),
            resources.GetString("cmbMultAnswers.Items4")});
            this.cmbMultAnswers.Name = "cmbMultAnswers";
            this.cmbMultAnswers.SelectedIndexChanged += new System.EventHandler(this.cmbMultAnswers_SelectedIndexChanged);
            // 
            // cbxDontKnow
            // 
            resources.ApplyResources(this.cbxDontKnow, "cbxDontKnow");
            this.cbxDontKnow.Name = "cbxDontKnow";
            this.cbxDontKnow.UseVisualStyleBackColor = true;
            this.cbxDontKnow.CheckedChanged += new System.EventHandler(this.cbxDontKnow_CheckedChanged);
            // 
            // cbxYesNo
            // 
            resources.ApplyResources(this.cbxYesNo, "cbxYesNo");
            this.cbxYesNo.Name = "cbxYesNo";
            this.cbxYesNo.UseVisualStyleBackColor = true;
            this.cbxYesNo.CheckedChanged += new System.EventHandler(this.cbxYesNo_CheckedChanged);
            // 
            // cbxTrueFalse
            // 
            resources.ApplyResources(this.cbxTrueFalse, "cbxTrueFalse");
            this.cbxTrueFalse.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cbxTrueFalse.Name = "cbxTrueFalse";
            this.cbxTrueFalse.UseVisualStyleBackColor = true;
            this.cbxTrueFalse.CheckedChanged += new System.EventHandler(this.cbxTrueFalse_CheckedChanged);
            // 
            // cbxMultChoice
            // 
            resources.ApplyResources(this.cbxMultChoice, "cbxMultChoice");
            this.cbxMultChoice.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cbxMultChoice.Name = "cbxMultChoice";
            this.cbxMultChoice.UseVisualStyleBackColor = true;
            this.cbxMultChoice.CheckedChanged += new System.EventHandler(this.cbxMultChoice_CheckedChanged);
            // 
            // lblStepInfo
            // 
            resources.ApplyResources(this.lblStepInfo, "lblStepInfo");
            this.lblStepInfo.Name = "lblStepInfo";
            // 
            // gbCustomPoll
            // 
            resources.ApplyResources(this.gbCustomPoll, "gbCustomPoll");
            this.gbCustomPoll.Controls.Add(this.txt_Question);
            this.gbCustomPoll.Controls.Add(this.labelX2);
            this.gbCustomPoll.Controls.Add(this.labelX1);
            this.gbCustomPoll.Controls.Add(this.pnlCustomAnswers);
            this.gbCustomPoll.Name = "gbCustomPoll";
            // 
            // txt_Question
            // 
            resources.ApplyResources(this.txt_Question, "txt_Question");
            this.txt_Question.Name = "txt_Question";
            // 
            // labelX2
            // 
            resources.ApplyResources(this.labelX2, "labelX2");
            this.labelX2.BackgroundStyle.Class = "";
            this.labelX2.ForeColor = System.Drawing.Color.Black;
            this.labelX2.Name = "labelX2";
            // 
            // labelX1
            // 
            resources.ApplyResources(this.labelX1, "labelX1");
            this.labelX1.BackgroundStyle.Class = "";
            this.labelX1.ForeColor = System.Drawing.Color.Black;
            this.labelX1.Name = "labelX1";
            // 
            // pnlCustomAnswers
            // 
            resources.ApplyResources(this.pnlCustomAnswers, "pnlCustomAnswers");
            this.pnlCustomAnswers.Controls.Add(this.lblCorrectAnswer);
            this.pnlCustomAnswers.Controls.Add(this.cbCorrectAnswer);
            this.pnlCustomAnswers.Controls.Add(this.txt_A);
            this.pnlCustomAnswers.Controls.Add(this.lbl_A);
            this.pnlCustomAnswers.Controls.Add(this.txt_B);
            this.pnlCustomAnswers.Controls.Add(this.lbl_B);
            this.pnlCustomAnswers.Controls.Add(this.txt_C);
            this.pnlCustomAnswers.Controls.Add(this.lbl_C);
            this.pnlCustomAnswers.Controls.Add(this.txt_D);
            this.pnlCustomAnswers.Controls.Add(this.lbl_D);
            this.pnlCustomAnswers.Controls.Add(this.txt_E);
            this.pnlCustomAnswers.Controls.Add(this.lbl_E);
            this.pnlCustomAnswers.Controls.Add(this.txt_F);
            this.pnlCustomAnswers.Controls.Add(this.lbl_F);
            this.pnlCustomAnswers.Controls.Add(this.txt_T);
            this.pnlCustomAnswers.Controls.Add(this.lbl_T);
            this.pnlCustomAnswers.Controls.Add(this.txt_F2);
            this.pnlCustomAnswers.Controls.Add(this.lbl_F2);
            this.pnlCustomAnswers.Controls.Add(this.txt_Y);
            this.pnlCustomAnswers.Controls.Add(this.lbl_Y);
            this.pnlCustomAnswers.Controls.Add(this.txt_N);
            this.pnlCustomAnswers.Controls.Add(this.lbl_N);
            this.pnlCustomAnswers.Controls.Add(this.txt_Z);
            this.pnlCustomAnswers.Controls.Add(this.lbl_Z);
            this.pnlCustomAnswers.Name = "pnlCustomAnswers";
            // 
            // lblCorrectAnswer
            // 
            resources.ApplyResources(this.lblCorrectAnswer, "lblCorrectAnswer");
            this.lblCorrectAnswer.Name = "lblCorrectAnswer";
            // 
            // cbCorrectAnswer
            // 
            resources.ApplyResources(this.cbCorrectAnswer, "cbCorrectAnswer");
            this.cbCorrectAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCorrectAnswer.FormattingEnabled = true;
            this.cbCorrectAnswer.Items.AddRange(new object[] {
            resources.GetString("cbCorrectAnswer.Items")});
            this.cbCorrectAnswer.Name = "cbCorrectAnswer";
            // 
            // txt_A
            // 
            resources.ApplyResources(this.txt_A, "txt_A");
            this.txt_A.Name = "txt_A";
            // 
            // lbl_A
            // 
            resources.ApplyResources(this.lbl_A, "lbl_A");
            this.lbl_A.Name = "lbl_A";
            // 
            // txt_B
            // 
            resources.ApplyResources(this.txt_B, "txt_B");
            this.txt_B.Name = "txt_B";
            // 
            // lbl_B
            // 
            resources.ApplyResources(this.lbl_B, "lbl_B");
            this.lbl_B.Name = "lbl_B";
            // 
            // txt_C
            // 
            resources.ApplyResources(this.txt_C, "txt_C");
            this.txt_C.Name = "txt_C";
            // 
            // lbl_C
            // 
            resources.ApplyResources(this.lbl_C, "lbl_C");
            this.lbl_C.Name = "lbl_C";
            // 
            // txt_D
            // 
            resources.ApplyResources(this.txt_D, "txt_D");
            this.txt_D.Name = "txt_D";
            // 
            // lbl_D
            // 
            resources.ApplyResources(this.lbl_D, "lbl_D");
            this.lbl_D.Name = "lbl_D";
            // 
            // txt_E
            // 
            resources.ApplyResources(this.txt_E, "txt_E");
            this.txt_E.Name = "txt_E";
            // 
            // lbl_E
            // 
            resources.ApplyResources(this.lbl_E, "lbl_E");
            this.lbl_E.Name = "lbl_E";
            // 
            // txt_F
            // 
            resources.ApplyResources(this.txt_F, "txt_F");
            this.txt_F.Name = "txt_F";
            // 
            // lbl_F
            // 
            resources.ApplyResources(this.lbl_F, "lbl_F");
            this.lbl_F.Name = "lbl_F";
            // 
            // txt_T
            // 
            resources.ApplyResources(this.txt_T, "txt_T");
            this.txt_T.Name = "txt_T";
            // 
            // lbl_T
            // 
            resources.ApplyResources(this.lbl_T, "lbl_T");
            this.lbl_T.Name = "lbl_T";
            // 
            // txt_F2
            // 
            resources.ApplyResources(this.txt_F2, "txt_F2");
            this.txt_F2.Name = "txt_F2";
            // 
            // lbl_F2
            // 
            resources.ApplyResources(this.lbl_F2, "lbl_F2");
            this.lbl_F2.Name = "lbl_F2";
            // 
            // txt_Y
            // 
            resources.ApplyResources(this.txt_Y, "txt_Y");
            this.txt_Y.Name = "txt_Y";
            // 
            // lbl_Y
            // 
            resources.ApplyResources(this.lbl_Y, "lbl_Y");
            this.lbl_Y.Name = "lbl_Y";
            // 
            // txt_N
            // 
            resources.ApplyResources(this.txt_N, "txt_N");
            this.txt_N.Name = "txt_N";
            // 
            // lbl_N
            // 
            resources.ApplyResources(this.lbl_N, "lbl_N");
            this.lbl_N.Name = "lbl_N";
            // 
            // txt_Z
            // 
            resources.ApplyResources(this.txt_Z, "txt_Z");
            this.txt_Z.Name = "txt_Z";
            // 
            // lbl_Z
            // 
            resources.ApplyResources(this.lbl_Z, "lbl_Z");
            this.lbl_Z.Name = "lbl_Z";
            // 
            // PollCreator
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblStepInfo);
            this.Controls.Add(this.gbCustomPoll);
            this.Controls.Add(this.gbPollType);
            this.Name = "PollCreator";
            this.gbPollType.ResumeLayout(false);
            this.gbPollType.PerformLayout();
            this.gbCustomPoll.ResumeLayout(false);
            this.gbCustomPoll.PerformLayout();
            this.pnlCustomAnswers.ResumeLayout(false);
            this.pnlCustomAnswers.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        internal System.Windows.Forms.Panel gbPollType;
        public System.Windows.Forms.Button btnSendLastPoll;
        internal System.Windows.Forms.Label lblAnswerType;
        internal System.Windows.Forms.CheckBox cbxAnonymous;
        internal System.Windows.Forms.ComboBox cmbMultAnswers;
        internal System.Windows.Forms.CheckBox cbxDontKnow;
        internal System.Windows.Forms.CheckBox cbxYesNo;
        internal System.Windows.Forms.CheckBox cbxTrueFalse;
        internal System.Windows.Forms.CheckBox cbxMultChoice;
        private System.Windows.Forms.Label lblStepInfo;
        internal System.Windows.Forms.Panel gbCustomPoll;
        internal System.Windows.Forms.Panel pnlCustomAnswers;
        internal System.Windows.Forms.TextBox txt_A;
        internal System.Windows.Forms.Label lbl_A;
        internal System.Windows.Forms.TextBox txt_B;
        internal System.Windows.Forms.Label lbl_B;
        internal System.Windows.Forms.TextBox txt_C;
        internal System.Windows.Forms.Label lbl_C;
        internal System.Windows.Forms.TextBox txt_D;
        internal System.Windows.Forms.Label lbl_D;
        internal System.Windows.Forms.TextBox txt_E;
        internal System.Windows.Forms.Label lbl_E;
        internal System.Windows.Forms.TextBox txt_F;
        internal System.Windows.Forms.Label lbl_F;
        internal System.Windows.Forms.TextBox txt_T;
        internal System.Windows.Forms.Label lbl_T;
        internal System.Windows.Forms.TextBox txt_F2;
        internal System.Windows.Forms.Label lbl_F2;
        internal System.Windows.Forms.TextBox txt_Y;
        internal System.Windows.Forms.Label lbl_Y;
        internal System.Windows.Forms.TextBox txt_N;
        internal System.Windows.Forms.Label lbl_N;
        internal System.Windows.Forms.TextBox txt_Z;
        internal System.Windows.Forms.Label lbl_Z;
        internal System.Windows.Forms.TextBox txt_Question;
        private DevComponents.DotNetBar.LabelX labelX2;
        private DevComponents.DotNetBar.LabelX labelX1;
        internal System.Windows.Forms.Label lblCorrectAnswer;
        internal System.Windows.Forms.ComboBox cbCorrectAnswer;
    }
}

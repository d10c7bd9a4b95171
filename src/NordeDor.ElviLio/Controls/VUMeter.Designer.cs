namespace NordeDor.ElviLio.Controls
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using NordeDor.Interop;
    using NordeDor.Common;
    partial class VUMeter
    {
        private Label pb8;
        private Label pb7;
        private Label pb6;
        private Label pb5;
        private Label pb4;
        private Label pb3;
        private Label pb2;
        private Label pb1;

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
            this.pb1 = new System.Windows.Forms.Label();
            this.pb2 = new System.Windows.Forms.Label();
            this.pb3 = new System.Windows.Forms.Label();
            this.pb4 = new System.Windows.Forms.Label();
            this.pb5 = new System.Windows.Forms.Label();
            this.pb6 = new System.Windows.Forms.Label();
            this.pb7 = new System.Windows.Forms.Label();
            this.pb8 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            //pb1
            //
            this.pb1.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb1.BackColor = System.Drawing.Color.Green;
            this.pb1.Location = new System.Drawing.Point(6, 3);
            this.pb1.Name = "pb1";
            this.pb1.Size = new System.Drawing.Size(4, 18);
            this.pb1.TabIndex = 7;
            //
            //pb2
            //
            this.pb2.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb2.BackColor = System.Drawing.Color.Green;
            this.pb2.Location = new System.Drawing.Point(16, 3);
            this.pb2.Name = "pb2";
            this.pb2.Size = new System.Drawing.Size(4, 18);
            this.pb2.TabIndex = 8;
            //
            //pb3
            //
            this.pb3.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb3.BackColor = System.Drawing.Color.Green;
            this.pb3.Location = new System.Drawing.Point(26, 3);
            this.pb3.Name = "pb3";
            this.pb3.Size = new System.Drawing.Size(4, 18);
            this.pb3.TabIndex = 9;
            //
            //pb4
            //
            this.pb4.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb4.BackColor = System.Drawing.Color.Green;
            this.pb4.Location = new System.Drawing.Point(36, 3);
            this.pb4.Name = "pb4";
            this.pb4.Size = new System.Drawing.Size(4, 18);
            this.pb4.TabIndex = 10;
            //
            //pb5
            //
            this.pb5.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb5.BackColor = System.Drawing.Color.Green;
            this.pb5.Location = new System.Drawing.Point(46, 3);
            this.pb5.Name = "pb5";
            this.pb5.Size = new System.Drawing.Size(4, 18);
            this.pb5.TabIndex = 11;
            //
            //pb6
            //
            this.pb6.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb6.BackColor = System.Drawing.Color.Green;
            this.pb6.Location = new System.Drawing.Point(56, 3);
            this.pb6.Name = "pb6";
            this.pb6.Size = new System.Drawing.Size(4, 18);
            this.pb6.TabIndex = 12;
            //
            //pb7
            //
            this.pb7.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb7.BackColor = System.Drawing.Color.Green;
            this.pb7.Location = new System.Drawing.Point(66, 3);
            this.pb7.Name = "pb7";
            this.pb7.Size = new System.Drawing.Size(4, 18);
            this.pb7.TabIndex = 13;
            //
            //pb8
            //
            this.pb8.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left |
               System.Windows.Forms.AnchorStyles.Bottom |
               System.Windows.Forms.AnchorStyles.Top));
            this.pb8.BackColor = System.Drawing.Color.Green;
            this.pb8.Location = new System.Drawing.Point(76, 3);
            this.pb8.Name = "pb8";
            this.pb8.Size = new System.Drawing.Size(4, 18);
            this.pb8.TabIndex = 14;
            //
            //VUMeter
            this.BackColor = System.Drawing.Color.Transparent;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScaleDimensions = new System.Drawing.SizeF(5F, 13F);
            this.Controls.Add(this.pb8);
            this.Controls.Add(this.pb7);
            this.Controls.Add(this.pb6);
            this.Controls.Add(this.pb5);
            this.Controls.Add(this.pb4);
            this.Controls.Add(this.pb3);
            this.Controls.Add(this.pb2);
            this.Controls.Add(this.pb1);
            this.DoubleBuffered = true;
            this.Name = "VUMeter";
            this.Size = new System.Drawing.Size(87, 25);
            this.ResumeLayout(false);
        }
        #endregion

    }
}

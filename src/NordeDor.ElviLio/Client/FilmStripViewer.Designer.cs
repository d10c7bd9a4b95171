#pragma warning disable 1591

namespace NordeDor.ElviLio.Client {
    public partial class FilmStripViewer {
        private System.ComponentModel.Container components = null;
        public event FilmStripViewerEventHandler raise_dClick;
        public event FilmStripViewerEventHandler raise_sClick;
        public event FilmStripViewerEventHandler raise_PNInsertPanel;
        public event FilmStripViewerEventHandler raise_CutPanelAt;
        public event FilmStripViewerEventHandler raise_Copy;
        public event FilmStripViewerEventHandler raise_Paste;
        public event FilmStripViewerEventHandler raise_InsertPanelBefore;
        public event FilmStripViewerEventHandler raise_InsertPanelAfter;
        public event FilmStripViewerEventHandler raise_ClearPanel;
        public event FilmStripViewerEventHandler raise_Delete;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.BackColor = System.Drawing.Color.White;
            this.Name = "FilmStripViewer";
            this.ResumeLayout(false);

        }

        private int _nImgHeight = 90;
        private int _nImgWidth = 115;
        private string _sLastImg = string.Empty;
        private System.IntPtr _filmStripOwner = new System.IntPtr(0);
        private System.Windows.Forms.ToolTip nextIn = new System.Windows.Forms.ToolTip();
        private FilmStripViewerItem _activePanel = new FilmStripViewerItem();
        #endregion
    }
}
#pragma warning restore 1591

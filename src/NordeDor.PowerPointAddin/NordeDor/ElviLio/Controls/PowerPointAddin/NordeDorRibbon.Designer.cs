namespace NordeDor.ElviLio.Controls.PowerPointAddin
{
    partial class NordeDorRibbon
    {
        private System.ComponentModel.IContainer components;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorRibbon));
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem1 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem2 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem3 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem4 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem5 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem6 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem7 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem8 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem9 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem10 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem11 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem12 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem fontSizeItem13 = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorBlack = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorNavy = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorGreen = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorSeaGreen = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorMaroon = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorGray = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorBlue = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorLime = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorBrown = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorRed = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorSilver = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorTeal = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorOlive = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorOrange = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorFuchsia = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorWhite = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorAqua = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorYellow = this.Factory.CreateRibbonDropDownItem();
            Microsoft.Office.Tools.Ribbon.RibbonDropDownItem colorGold = this.Factory.CreateRibbonDropDownItem();
            this.NordeDorTab = this.Factory.CreateRibbonTab();
            this.grpImport = this.Factory.CreateRibbonGroup();
            this.btnStartSession = this.Factory.CreateRibbonButton();
            this.btnOpenInNordeDor = this.Factory.CreateRibbonButton();
            this.grpNordeDorObj = this.Factory.CreateRibbonGroup();
            this.btnAddDyKPoll = this.Factory.CreateRibbonButton();
            this.btnEditNordeDorPoll = this.Factory.CreateRibbonButton();
            this.separator2 = this.Factory.CreateRibbonSeparator();
            this.FontDropDown = this.Factory.CreateRibbonDropDown();
            this.gallery1 = this.Factory.CreateRibbonGallery();
            this.tmrSelectionChanged = new System.Windows.Forms.Timer(this.components);
            this.NordeDorTab.SuspendLayout();
            this.grpImport.SuspendLayout();
            this.grpNordeDorObj.SuspendLayout();
            this.SuspendLayout();
            // 
            // NordeDorTab
            // 
            this.NordeDorTab.Groups.Add(this.grpImport);
            this.NordeDorTab.Groups.Add(this.grpNordeDorObj);
            resources.ApplyResources(this.NordeDorTab, "NordeDorTab");
            this.NordeDorTab.Name = "NordeDorTab";
            // 
            // grpImport
            // 
            this.grpImport.Items.Add(this.btnStartSession);
            this.grpImport.Items.Add(this.btnOpenInNordeDor);
            resources.ApplyResources(this.grpImport, "grpImport");
            this.grpImport.Name = "grpImport";
            // 
            // btnStartSession
            // 
            this.btnStartSession.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            resources.ApplyResources(this.btnStartSession, "btnStartSession");
            this.btnStartSession.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.startsessionusingactive32;
            this.btnStartSession.Name = "btnStartSession";
            this.btnStartSession.ShowImage = true;
            this.btnStartSession.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnStartSession_Click);
            // 
            // btnOpenInNordeDor
            // 
            this.btnOpenInNordeDor.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            resources.ApplyResources(this.btnOpenInNordeDor, "btnOpenInNordeDor");
            this.btnOpenInNordeDor.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.open32;
            this.btnOpenInNordeDor.Name = "btnOpenInNordeDor";
            this.btnOpenInNordeDor.ShowImage = true;
            this.btnOpenInNordeDor.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenInNordeDor_Click);
            // 
            // grpNordeDorObj
            // 
            this.grpNordeDorObj.Items.Add(this.btnAddDyKPoll);
            this.grpNordeDorObj.Items.Add(this.btnEditNordeDorPoll);
            this.grpNordeDorObj.Items.Add(this.separator2);
            this.grpNordeDorObj.Items.Add(this.FontDropDown);
            this.grpNordeDorObj.Items.Add(this.gallery1);
            resources.ApplyResources(this.grpNordeDorObj, "grpNordeDorObj");
            this.grpNordeDorObj.Name = "grpNordeDorObj";
            // 
            // btnAddDyKPoll
            // 
            this.btnAddDyKPoll.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnAddDyKPoll.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.multiplechoice32;
            resources.ApplyResources(this.btnAddDyKPoll, "btnAddDyKPoll");
            this.btnAddDyKPoll.Name = "btnAddDyKPoll";
            this.btnAddDyKPoll.ShowImage = true;
            this.btnAddDyKPoll.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnAddDyKPoll_Click);
            // 
            // btnEditNordeDorPoll
            // 
            this.btnEditNordeDorPoll.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            resources.ApplyResources(this.btnEditNordeDorPoll, "btnEditNordeDorPoll");
            this.btnEditNordeDorPoll.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.multiplechoice32;
            this.btnEditNordeDorPoll.Name = "btnEditNordeDorPoll";
            this.btnEditNordeDorPoll.ShowImage = true;
            this.btnEditNordeDorPoll.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnEditNordeDorPoll_Click);
            // 
            // separator2
            // 
            this.separator2.Name = "separator2";
            // 
            // FontDropDown
            // 
            resources.ApplyResources(this.FontDropDown, "FontDropDown");
            resources.ApplyResources(fontSizeItem1, "ribbonDropDownItem1");
            resources.ApplyResources(fontSizeItem2, "ribbonDropDownItem2");
            resources.ApplyResources(fontSizeItem3, "ribbonDropDownItem3");
            resources.ApplyResources(fontSizeItem4, "ribbonDropDownItem4");
            resources.ApplyResources(fontSizeItem5, "ribbonDropDownItem5");
            resources.ApplyResources(fontSizeItem6, "ribbonDropDownItem6");
            resources.ApplyResources(fontSizeItem7, "ribbonDropDownItem7");
            resources.ApplyResources(fontSizeItem8, "ribbonDropDownItem8");
            resources.ApplyResources(fontSizeItem9, "ribbonDropDownItem9");
            resources.ApplyResources(fontSizeItem10, "ribbonDropDownItem10");
            resources.ApplyResources(fontSizeItem11, "ribbonDropDownItem11");
            resources.ApplyResources(fontSizeItem12, "ribbonDropDownItem12");
            resources.ApplyResources(fontSizeItem13, "ribbonDropDownItem13");
            this.FontDropDown.Items.Add(fontSizeItem1);
            this.FontDropDown.Items.Add(fontSizeItem2);
            this.FontDropDown.Items.Add(fontSizeItem3);
            this.FontDropDown.Items.Add(fontSizeItem4);
            this.FontDropDown.Items.Add(fontSizeItem5);
            this.FontDropDown.Items.Add(fontSizeItem6);
            this.FontDropDown.Items.Add(fontSizeItem7);
            this.FontDropDown.Items.Add(fontSizeItem8);
            this.FontDropDown.Items.Add(fontSizeItem9);
            this.FontDropDown.Items.Add(fontSizeItem10);
            this.FontDropDown.Items.Add(fontSizeItem11);
            this.FontDropDown.Items.Add(fontSizeItem12);
            this.FontDropDown.Items.Add(fontSizeItem13);
            this.FontDropDown.Name = "FontDropDown";
            this.FontDropDown.ShowItemImage = false;
            this.FontDropDown.SelectionChanged += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.pollTextFontSize_Changed);
            // 
            // gallery1
            // 
            this.gallery1.ColumnCount = 7;
            resources.ApplyResources(this.gallery1, "gallery1");
            this.gallery1.ItemImageSize = new System.Drawing.Size(32, 32);
            colorBlack.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.black32;
            resources.ApplyResources(colorBlack, "ribbonDropDownItem14");
            colorNavy.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.navy32;
            resources.ApplyResources(colorNavy, "ribbonDropDownItem15");
            colorGreen.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.green32;
            resources.ApplyResources(colorGreen, "ribbonDropDownItem16");
            colorSeaGreen.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.seagreen32;
            resources.ApplyResources(colorSeaGreen, "ribbonDropDownItem17");
            colorMaroon.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.maroon32;
            resources.ApplyResources(colorMaroon, "ribbonDropDownItem18");
            colorGray.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.gray32;
            resources.ApplyResources(colorGray, "ribbonDropDownItem19");
            colorBlue.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.blue32;
            resources.ApplyResources(colorBlue, "ribbonDropDownItem20");
            colorLime.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.lime32;
            resources.ApplyResources(colorLime, "ribbonDropDownItem21");
            colorBrown.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.brown32;
            resources.ApplyResources(colorBrown, "ribbonDropDownItem22");
            colorRed.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.red32;
            resources.ApplyResources(colorRed, "ribbonDropDownItem23");
            colorSilver.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.silver32;
            resources.ApplyResources(colorSilver, "ribbonDropDownItem24");
            colorTeal.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.teal32;
            resources.ApplyResources(colorTeal, "ribbonDropDownItem25");
            colorOlive.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.olive32;
            resources.ApplyResources(colorOlive, "ribbonDropDownItem26");
            colorOrange.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.orange32;
            resources.ApplyResources(colorOrange, "ribbonDropDownItem27");
            colorFuchsia.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.fuchsia32;
            resources.ApplyResources(colorFuchsia, "ribbonDropDownItem28");
            colorWhite.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.white32;
            resources.ApplyResources(colorWhite, "ribbonDropDownItem29");
            colorAqua.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.aqua32;
            resources.ApplyResources(colorAqua, "ribbonDropDownItem30");
            colorYellow.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.yellow32;
            resources.ApplyResources(colorYellow, "ribbonDropDownItem31");
            colorGold.Image = global::NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources.gold32;
            resources.ApplyResources(colorGold, "ribbonDropDownItem32");
            this.gallery1.Items.Add(colorBlack);
            this.gallery1.Items.Add(colorNavy);
            this.gallery1.Items.Add(colorGreen);
            this.gallery1.Items.Add(colorSeaGreen);
            this.gallery1.Items.Add(colorMaroon);
            this.gallery1.Items.Add(colorGray);
            this.gallery1.Items.Add(colorBlue);
            this.gallery1.Items.Add(colorLime);
            this.gallery1.Items.Add(colorBrown);
            this.gallery1.Items.Add(colorRed);
            this.gallery1.Items.Add(colorSilver);
            this.gallery1.Items.Add(colorTeal);
            this.gallery1.Items.Add(colorOlive);
            this.gallery1.Items.Add(colorOrange);
            this.gallery1.Items.Add(colorFuchsia);
            this.gallery1.Items.Add(colorWhite);
            this.gallery1.Items.Add(colorAqua);
            this.gallery1.Items.Add(colorYellow);
            this.gallery1.Items.Add(colorGold);
            this.gallery1.Name = "gallery1";
            this.gallery1.RowCount = 3;
            this.gallery1.ShowItemSelection = true;
            this.gallery1.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.gallery1_Click);
            // 
            // tmrSelectionChanged
            // 
            this.tmrSelectionChanged.Interval = 400;
            this.tmrSelectionChanged.Tick += new System.EventHandler(this.tmrSelectionChanged_Tick);
            // 
            // NordeDorRibbon
            // 
            this.Name = "NordeDorRibbon";
            this.RibbonType = "Microsoft.PowerPoint.Presentation";
            this.Tabs.Add(this.NordeDorTab);
            this.Load += new Microsoft.Office.Tools.Ribbon.RibbonUIEventHandler(this.NordeDorRibbon_Load);
            this.NordeDorTab.ResumeLayout(false);
            this.NordeDorTab.PerformLayout();
            this.grpImport.ResumeLayout(false);
            this.grpImport.PerformLayout();
            this.grpNordeDorObj.ResumeLayout(false);
            this.grpNordeDorObj.PerformLayout();
            this.ResumeLayout(false);
        }

        internal Microsoft.Office.Tools.Ribbon.RibbonTab NordeDorTab;
        internal Microsoft.Office.Tools.Ribbon.RibbonGroup grpNordeDorObj;
        internal Microsoft.Office.Tools.Ribbon.RibbonButton btnAddDyKPoll;
        internal Microsoft.Office.Tools.Ribbon.RibbonButton btnEditNordeDorPoll;
        internal Microsoft.Office.Tools.Ribbon.RibbonSeparator separator2;
        internal Microsoft.Office.Tools.Ribbon.RibbonDropDown FontDropDown;
        internal Microsoft.Office.Tools.Ribbon.RibbonGroup grpImport;
        internal Microsoft.Office.Tools.Ribbon.RibbonButton btnStartSession;
        internal Microsoft.Office.Tools.Ribbon.RibbonButton btnOpenInNordeDor;
        internal Microsoft.Office.Tools.Ribbon.RibbonGallery gallery1;
        private System.Windows.Forms.Timer tmrSelectionChanged;
    }
}

Partial Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiNORDEDOR))
        '
        'RibbonControl1
        '
        Me.RibbonControl1.Controls.Add(Me.rpBrowser)
        Me.RibbonControl1.Controls.Add(Me.rpRTDS)
        Me.RibbonControl1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.rtabHome, Me.rtabAuthoring1, Me.x, Me.rTabAnimation, Me.rtabVision1, Me.rtabVision2, Me.rtabMonitor, Me.rtabView, Me.rtabTextEditing, Me.rtabEmbeddedPollEditing, Me.rtabBrowser, Me.rtabRTDS, Me.mnuContents})
        Me.RibbonControl1.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.RibbonControl1.MdiSystemItemVisible = False
        Me.RibbonControl1.Name = "RibbonControl1"
        Me.RibbonControl1.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Office2007StartButton1, Me.bUndo, Me.QatCustomizeItem1})
        Me.RibbonControl1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonControl1.SystemText.MaximizeRibbonText = resources.GetString("RibbonControl1.SystemText.MaximizeRibbonText")
        Me.RibbonControl1.SystemText.MinimizeRibbonText = resources.GetString("RibbonControl1.SystemText.MinimizeRibbonText")
        Me.RibbonControl1.SystemText.QatAddItemText = resources.GetString("RibbonControl1.SystemText.QatAddItemText")
        Me.RibbonControl1.SystemText.QatCustomizeMenuLabel = resources.GetString("RibbonControl1.SystemText.QatCustomizeMenuLabel")
        Me.RibbonControl1.SystemText.QatCustomizeText = resources.GetString("RibbonControl1.SystemText.QatCustomizeText")
        Me.RibbonControl1.SystemText.QatDialogAddButton = resources.GetString("RibbonControl1.SystemText.QatDialogAddButton")
        Me.RibbonControl1.SystemText.QatDialogCancelButton = resources.GetString("RibbonControl1.SystemText.QatDialogCancelButton")
        Me.RibbonControl1.SystemText.QatDialogCaption = resources.GetString("RibbonControl1.SystemText.QatDialogCaption")
        Me.RibbonControl1.SystemText.QatDialogCategoriesLabel = resources.GetString("RibbonControl1.SystemText.QatDialogCategoriesLabel")
        Me.RibbonControl1.SystemText.QatDialogOkButton = resources.GetString("RibbonControl1.SystemText.QatDialogOkButton")
        Me.RibbonControl1.SystemText.QatDialogPlacementCheckbox = resources.GetString("RibbonControl1.SystemText.QatDialogPlacementCheckbox")
        Me.RibbonControl1.SystemText.QatDialogRemoveButton = resources.GetString("RibbonControl1.SystemText.QatDialogRemoveButton")
        Me.RibbonControl1.SystemText.QatPlaceAboveRibbonText = resources.GetString("RibbonControl1.SystemText.QatPlaceAboveRibbonText")
        Me.RibbonControl1.SystemText.QatPlaceBelowRibbonText = resources.GetString("RibbonControl1.SystemText.QatPlaceBelowRibbonText")
        Me.RibbonControl1.SystemText.QatRemoveItemText = resources.GetString("RibbonControl1.SystemText.QatRemoveItemText")
        Me.RibbonControl1.TabGroupHeight = 14
        Me.RibbonControl1.TabGroups.AddRange(New DevComponents.DotNetBar.RibbonTabItemGroup() {Me.rtabGroupTextEditing, Me.rtabGroupBrowser, Me.rtabGroupRTS, Me.RibbonTabItemGroup2, Me.rtabGroupEmbeddedPoll})
        Me.RibbonControl1.TabGroupsVisible = True
        Me.RibbonControl1.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.RibbonControl1.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.ToolTip1.SetToolTip(Me.RibbonControl1, resources.GetString("RibbonControl1.ToolTip"))
        '
        'rpHome
        '
        resources.ApplyResources(Me.rpHome, "rpHome")
        Me.rpHome.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rpHome.Controls.Add(Me.rbMonitorHome)
        Me.rpHome.Controls.Add(Me.rbStudent)
        Me.rpHome.Controls.Add(Me.rbInteraction)
        Me.rpHome.Controls.Add(Me.rbClipboard)
        Me.rpHome.Controls.Add(Me.rbShapesHome)
        Me.rpHome.Controls.Add(Me.rbInputBoxesHome)
        Me.rpHome.Controls.Add(Me.rbBasicEditing)
        Me.rpHome.Controls.Add(Me.rbLastColorsUsed)
        Me.rpHome.Name = "rpHome"
        Me.rpHome.Style.Class = ""
        Me.rpHome.StyleMouseDown.Class = ""
        Me.rpHome.StyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rpHome, resources.GetString("rpHome.ToolTip"))
        '
        'rbMonitorHome
        '
        resources.ApplyResources(Me.rbMonitorHome, "rbMonitorHome")
        Me.rbMonitorHome.AutoOverflowEnabled = False
        Me.rbMonitorHome.BackgroundMouseOverStyle.Class = ""
        Me.rbMonitorHome.BackgroundStyle.Class = ""
        Me.rbMonitorHome.CanCustomize = False
        Me.rbMonitorHome.ContainerControlProcessDialogKey = True
        Me.rbMonitorHome.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartMCRHome, Me.btnGoToMonitorHome, Me.bAttentionHome, Me.bAppBlockingHome, Me.bUrlWhitelistHome, Me.btnViewScreenHome, Me.btnPollMonitorHome})
        Me.rbMonitorHome.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbMonitorHome.Name = "rbMonitorHome"
        Me.rbMonitorHome.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbMonitorHome.TitleStyle.Class = ""
        Me.rbMonitorHome.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbMonitorHome.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbMonitorHome.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbMonitorHome, resources.GetString("rbMonitorHome.ToolTip"))
        '
        'bStartMCRHome
        '
        resources.ApplyResources(Me.bStartMCRHome, "bStartMCRHome")
        Me.bStartMCRHome.BeginGroup = True
        Me.bStartMCRHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStartMCRHome.GlobalName = "bStartMCR"
        Me.bStartMCRHome.Image = My.Resources.Resources.startmonitor32
        Me.bStartMCRHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStartMCRHome.ImageSmall = My.Resources.Resources.startmonitor16
        Me.bStartMCRHome.KeyTips = "SM"
        Me.bStartMCRHome.Name = "bStartMCRHome"
        '
        'btnGoToMonitorHome
        '
        resources.ApplyResources(Me.btnGoToMonitorHome, "btnGoToMonitorHome")
        Me.btnGoToMonitorHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnGoToMonitorHome.GlobalName = "btnGoToMonitorHome"
        Me.btnGoToMonitorHome.Image = CType(resources.GetObject("btnGoToMonitorHome.Image"), System.Drawing.Image)
        Me.btnGoToMonitorHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnGoToMonitorHome.ImageSmall = CType(resources.GetObject("btnGoToMonitorHome.ImageSmall"), System.Drawing.Image)
        Me.btnGoToMonitorHome.Name = "btnGoToMonitorHome"
        Me.btnGoToMonitorHome.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F8)
        Me.btnGoToMonitorHome.SubItemsExpandWidth = 14
        Me.btnGoToMonitorHome.Visible = False
        '
        'bAttentionHome
        '
        resources.ApplyResources(Me.bAttentionHome, "bAttentionHome")
        Me.bAttentionHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAttentionHome.Enabled = False
        Me.bAttentionHome.GlobalName = "bAttention"
        Me.bAttentionHome.Image = CType(resources.GetObject("bAttentionHome.Image"), System.Drawing.Image)
        Me.bAttentionHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAttentionHome.ImageSmall = CType(resources.GetObject("bAttentionHome.ImageSmall"), System.Drawing.Image)
        Me.bAttentionHome.KeyTips = "AT"
        Me.bAttentionHome.Name = "bAttentionHome"
        Me.bAttentionHome.SplitButton = True
        Me.bAttentionHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icAttentionHomeContainer})
        '
        'icAttentionHomeContainer
        '
        Me.icAttentionHomeContainer.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icAttentionHomeContainer, "icAttentionHomeContainer")
        Me.icAttentionHomeContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icAttentionHomeContainer.MinimumSize = New System.Drawing.Size(200, 0)
        Me.icAttentionHomeContainer.Name = "icAttentionHomeContainer"
        Me.icAttentionHomeContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblAttentionHomeDefault, Me.bApplyAttentionHome, Me.lblAttentionHomeSetup, Me.bFreeAttentionHome, Me.bMoreAttentionHome})
        '
        'lblAttentionHomeDefault
        '
        Me.lblAttentionHomeDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAttentionHomeDefault.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAttentionHomeDefault.CanCustomize = False
        resources.ApplyResources(Me.lblAttentionHomeDefault, "lblAttentionHomeDefault")
        Me.lblAttentionHomeDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAttentionHomeDefault.Name = "lblAttentionHomeDefault"
        Me.lblAttentionHomeDefault.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'bApplyAttentionHome
        '
        resources.ApplyResources(Me.bApplyAttentionHome, "bApplyAttentionHome")
        Me.bApplyAttentionHome.CanCustomize = False
        Me.bApplyAttentionHome.GlobalName = "bApplyAttention"
        Me.bApplyAttentionHome.KeyTips = "A"
        Me.bApplyAttentionHome.Name = "bApplyAttentionHome"
        '
        'lblAttentionHomeSetup
        '
        Me.lblAttentionHomeSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAttentionHomeSetup.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblAttentionHomeSetup.CanCustomize = False
        resources.ApplyResources(Me.lblAttentionHomeSetup, "lblAttentionHomeSetup")
        Me.lblAttentionHomeSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblAttentionHomeSetup.Name = "lblAttentionHomeSetup"
        Me.lblAttentionHomeSetup.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'bFreeAttentionHome
        '
        resources.ApplyResources(Me.bFreeAttentionHome, "bFreeAttentionHome")
        Me.bFreeAttentionHome.CanCustomize = False
        Me.bFreeAttentionHome.GlobalName = "bFreeAttention"
        Me.bFreeAttentionHome.KeyTips = "F"
        Me.bFreeAttentionHome.Name = "bFreeAttentionHome"
        '
        'bMoreAttentionHome
        '
        resources.ApplyResources(Me.bMoreAttentionHome, "bMoreAttentionHome")
        Me.bMoreAttentionHome.CanCustomize = False
        Me.bMoreAttentionHome.GlobalName = "bMoreAttention"
        Me.bMoreAttentionHome.KeyTips = "M"
        Me.bMoreAttentionHome.Name = "bMoreAttentionHome"
        '
        'bAppBlockingHome
        '
        resources.ApplyResources(Me.bAppBlockingHome, "bAppBlockingHome")
        Me.bAppBlockingHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAppBlockingHome.Enabled = False
        Me.bAppBlockingHome.GlobalName = "bAppBlocking"
        Me.bAppBlockingHome.Image = CType(resources.GetObject("bAppBlockingHome.Image"), System.Drawing.Image)
        Me.bAppBlockingHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAppBlockingHome.ImageSmall = CType(resources.GetObject("bAppBlockingHome.ImageSmall"), System.Drawing.Image)
        Me.bAppBlockingHome.KeyTips = "AB"
        Me.bAppBlockingHome.Name = "bAppBlockingHome"
        Me.bAppBlockingHome.SplitButton = True
        Me.bAppBlockingHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer6})
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer6, "ItemContainer6")
        Me.ItemContainer6.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer6.MinimumSize = New System.Drawing.Size(200, 0)
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblDefaultAppPlanHome, Me.btnAppBlockDefaultHome, Me.lblConfigureAppPlansHome, Me.LabelItem6})
        '
        'lblDefaultAppPlanHome
        '
        Me.lblDefaultAppPlanHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblDefaultAppPlanHome.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblDefaultAppPlanHome.CanCustomize = False
        resources.ApplyResources(Me.lblDefaultAppPlanHome, "lblDefaultAppPlanHome")
        Me.lblDefaultAppPlanHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblDefaultAppPlanHome.Name = "lblDefaultAppPlanHome"
        Me.lblDefaultAppPlanHome.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnAppBlockDefaultHome
        '
        resources.ApplyResources(Me.btnAppBlockDefaultHome, "btnAppBlockDefaultHome")
        Me.btnAppBlockDefaultHome.CanCustomize = False
        Me.btnAppBlockDefaultHome.GlobalName = "btnAppBlockDefault"
        Me.btnAppBlockDefaultHome.Name = "btnAppBlockDefaultHome"
        '
        'lblConfigureAppPlansHome
        '
        Me.lblConfigureAppPlansHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblConfigureAppPlansHome.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblConfigureAppPlansHome.CanCustomize = False
        resources.ApplyResources(Me.lblConfigureAppPlansHome, "lblConfigureAppPlansHome")
        Me.lblConfigureAppPlansHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblConfigureAppPlansHome.Name = "lblConfigureAppPlansHome"
        Me.lblConfigureAppPlansHome.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'LabelItem6
        '
        Me.LabelItem6.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.LabelItem6.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem6.CanCustomize = False
        resources.ApplyResources(Me.LabelItem6, "LabelItem6")
        Me.LabelItem6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.LabelItem6.Name = "LabelItem6"
        Me.LabelItem6.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'bUrlWhitelistHome
        '
        resources.ApplyResources(Me.bUrlWhitelistHome, "bUrlWhitelistHome")
        Me.bUrlWhitelistHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bUrlWhitelistHome.Enabled = False
        Me.bUrlWhitelistHome.GlobalName = "bUrlWhitelist"
        Me.bUrlWhitelistHome.Image = CType(resources.GetObject("bUrlWhitelistHome.Image"), System.Drawing.Image)
        Me.bUrlWhitelistHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bUrlWhitelistHome.ImageSmall = CType(resources.GetObject("bUrlWhitelistHome.ImageSmall"), System.Drawing.Image)
        Me.bUrlWhitelistHome.KeyTips = "U"
        Me.bUrlWhitelistHome.Name = "bUrlWhitelistHome"
        Me.bUrlWhitelistHome.SplitButton = True
        Me.bUrlWhitelistHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer17})
        '
        'ItemContainer17
        '
        Me.ItemContainer17.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.ItemContainer17, "ItemContainer17")
        Me.ItemContainer17.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer17.MinimumSize = New System.Drawing.Size(200, 0)
        Me.ItemContainer17.Name = "ItemContainer17"
        Me.ItemContainer17.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblDefaultURLPlanHome, Me.btnURLWhitelistDefaultHome, Me.lblConfigureURLPlansHome, Me.lblRecentURLPlansHome})
        '
        'lblDefaultURLPlanHome
        '
        Me.lblDefaultURLPlanHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblDefaultURLPlanHome.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblDefaultURLPlanHome.CanCustomize = False
        resources.ApplyResources(Me.lblDefaultURLPlanHome, "lblDefaultURLPlanHome")
        Me.lblDefaultURLPlanHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblDefaultURLPlanHome.Name = "lblDefaultURLPlanHome"
        Me.lblDefaultURLPlanHome.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnURLWhitelistDefaultHome
        '
        resources.ApplyResources(Me.btnURLWhitelistDefaultHome, "btnURLWhitelistDefaultHome")
        Me.btnURLWhitelistDefaultHome.CanCustomize = False
        Me.btnURLWhitelistDefaultHome.GlobalName = "btnURLWhitelistDefault"
        Me.btnURLWhitelistDefaultHome.Name = "btnURLWhitelistDefaultHome"
        '
        'lblConfigureURLPlansHome
        '
        Me.lblConfigureURLPlansHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblConfigureURLPlansHome.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblConfigureURLPlansHome.CanCustomize = False
        resources.ApplyResources(Me.lblConfigureURLPlansHome, "lblConfigureURLPlansHome")
        Me.lblConfigureURLPlansHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblConfigureURLPlansHome.Name = "lblConfigureURLPlansHome"
        Me.lblConfigureURLPlansHome.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'lblRecentURLPlansHome
        '
        Me.lblRecentURLPlansHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblRecentURLPlansHome.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblRecentURLPlansHome.CanCustomize = False
        resources.ApplyResources(Me.lblRecentURLPlansHome, "lblRecentURLPlansHome")
        Me.lblRecentURLPlansHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblRecentURLPlansHome.Name = "lblRecentURLPlansHome"
        Me.lblRecentURLPlansHome.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'btnViewScreenHome
        '
        resources.ApplyResources(Me.btnViewScreenHome, "btnViewScreenHome")
        Me.btnViewScreenHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnViewScreenHome.Enabled = False
        Me.btnViewScreenHome.GlobalName = "bRS"
        Me.btnViewScreenHome.Image = CType(resources.GetObject("btnViewScreenHome.Image"), System.Drawing.Image)
        Me.btnViewScreenHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnViewScreenHome.ImageSmall = CType(resources.GetObject("btnViewScreenHome.ImageSmall"), System.Drawing.Image)
        Me.btnViewScreenHome.KeyTips = "SC"
        Me.btnViewScreenHome.Name = "btnViewScreenHome"
        '
        'btnPollMonitorHome
        '
        resources.ApplyResources(Me.btnPollMonitorHome, "btnPollMonitorHome")
        Me.btnPollMonitorHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPollMonitorHome.Enabled = False
        Me.btnPollMonitorHome.GlobalName = "btnPollMonitor"
        Me.btnPollMonitorHome.Image = CType(resources.GetObject("btnPollMonitorHome.Image"), System.Drawing.Image)
        Me.btnPollMonitorHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPollMonitorHome.ImageSmall = CType(resources.GetObject("btnPollMonitorHome.ImageSmall"), System.Drawing.Image)
        Me.btnPollMonitorHome.KeyTips = "PP"
        Me.btnPollMonitorHome.Name = "btnPollMonitorHome"
        Me.btnPollMonitorHome.SubItemsExpandWidth = 14
        Me.btnPollMonitorHome.Visible = False
        '
        'rbStudent
        '
        resources.ApplyResources(Me.rbStudent, "rbStudent")
        Me.rbStudent.AutoOverflowEnabled = False
        Me.rbStudent.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbStudent.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbStudent.BackgroundMouseOverStyle.Class = ""
        Me.rbStudent.BackgroundStyle.Class = ""
        Me.rbStudent.CanCustomize = False
        Me.rbStudent.ContainerControlProcessDialogKey = True
        Me.rbStudent.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSubmitPanel, Me.btnReplayHome, Me.btnFindHome})
        Me.rbStudent.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbStudent.Name = "rbStudent"
        Me.rbStudent.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbStudent.TitleStyle.Class = ""
        Me.rbStudent.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbStudent, resources.GetString("rbStudent.ToolTip"))
        '
        'bSubmitPanel
        '
        resources.ApplyResources(Me.bSubmitPanel, "bSubmitPanel")
        Me.bSubmitPanel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bSubmitPanel.Enabled = False
        Me.bSubmitPanel.GlobalName = "bSubmitPanel"
        Me.bSubmitPanel.Image = My.Resources.Resources.panelmanagement32
        Me.bSubmitPanel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bSubmitPanel.KeyTips = "SP"
        Me.bSubmitPanel.Name = "bSubmitPanel"
        Me.bSubmitPanel.SubItemsExpandWidth = 14
        '
        'btnReplayHome
        '
        resources.ApplyResources(Me.btnReplayHome, "btnReplayHome")
        Me.btnReplayHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnReplayHome.Enabled = False
        Me.btnReplayHome.GlobalName = "mnuReplay"
        Me.btnReplayHome.Image = CType(resources.GetObject("btnReplayHome.Image"), System.Drawing.Image)
        Me.btnReplayHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnReplayHome.ImageSmall = CType(resources.GetObject("btnReplayHome.ImageSmall"), System.Drawing.Image)
        Me.btnReplayHome.KeyTips = "R"
        Me.btnReplayHome.Name = "btnReplayHome"
        Me.btnReplayHome.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        '
        'btnFindHome
        '
        resources.ApplyResources(Me.btnFindHome, "btnFindHome")
        Me.btnFindHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnFindHome.Enabled = False
        Me.btnFindHome.GlobalName = "btnFindHome"
        Me.btnFindHome.Image = CType(resources.GetObject("btnFindHome.Image"), System.Drawing.Image)
        Me.btnFindHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnFindHome.ImageSmall = CType(resources.GetObject("btnFindHome.ImageSmall"), System.Drawing.Image)
        Me.btnFindHome.KeyTips = "FD"
        Me.btnFindHome.Name = "btnFindHome"
        Me.btnFindHome.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF)
        '
        'rbInteraction
        '
        resources.ApplyResources(Me.rbInteraction, "rbInteraction")
        Me.rbInteraction.AutoOverflowEnabled = False
        Me.rbInteraction.BackgroundMouseOverStyle.Class = ""
        Me.rbInteraction.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInteraction.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInteraction.BackgroundStyle.Class = ""
        Me.rbInteraction.CanCustomize = False
        Me.rbInteraction.ContainerControlProcessDialogKey = True
        Me.rbInteraction.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartSessionHome, Me.btnGoToSessionHome, Me.bMCAnswers, Me.bAnswerManagement, Me.bPartControlHome, Me.btnRequestStatusHome})
        Me.rbInteraction.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInteraction.Name = "rbInteraction"
        Me.rbInteraction.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInteraction.TitleStyle.Class = ""
        Me.rbInteraction.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInteraction, resources.GetString("rbInteraction.ToolTip"))
        '
        'bStartSessionHome
        '
        resources.ApplyResources(Me.bStartSessionHome, "bStartSessionHome")
        Me.bStartSessionHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStartSessionHome.GlobalName = "bStartSession"
        Me.bStartSessionHome.Image = My.Resources.Resources.startsession32
        Me.bStartSessionHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStartSessionHome.ImageSmall = My.Resources.Resources.startsession16
        Me.bStartSessionHome.KeyTips = "SV"
        Me.bStartSessionHome.Name = "bStartSessionHome"
        Me.bStartSessionHome.SplitButton = True
        Me.bStartSessionHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bStartSessionHomeSub, Me.mnuStartSessionUsingActiveHome})
        '
        'bStartSessionHomeSub
        '
        resources.ApplyResources(Me.bStartSessionHomeSub, "bStartSessionHomeSub")
        Me.bStartSessionHomeSub.CanCustomize = False
        Me.bStartSessionHomeSub.Image = CType(resources.GetObject("bStartSessionHomeSub.Image"), System.Drawing.Image)
        Me.bStartSessionHomeSub.ImageSmall = CType(resources.GetObject("bStartSessionHomeSub.ImageSmall"), System.Drawing.Image)
        Me.bStartSessionHomeSub.KeyTips = "S"
        Me.bStartSessionHomeSub.Name = "bStartSessionHomeSub"
        '
        'mnuStartSessionUsingActiveHome
        '
        resources.ApplyResources(Me.mnuStartSessionUsingActiveHome, "mnuStartSessionUsingActiveHome")
        Me.mnuStartSessionUsingActiveHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.mnuStartSessionUsingActiveHome.Enabled = False
        Me.mnuStartSessionUsingActiveHome.GlobalName = "mnuStartSessionUsingActive"
        Me.mnuStartSessionUsingActiveHome.Image = CType(resources.GetObject("mnuStartSessionUsingActiveHome.Image"), System.Drawing.Image)
        Me.mnuStartSessionUsingActiveHome.ImageSmall = CType(resources.GetObject("mnuStartSessionUsingActiveHome.ImageSmall"), System.Drawing.Image)
        Me.mnuStartSessionUsingActiveHome.KeyTips = "A"
        Me.mnuStartSessionUsingActiveHome.Name = "mnuStartSessionUsingActiveHome"
        '
        'btnGoToSessionHome
        '
        resources.ApplyResources(Me.btnGoToSessionHome, "btnGoToSessionHome")
        Me.btnGoToSessionHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnGoToSessionHome.GlobalName = "btnGoToSessionHome"
        Me.btnGoToSessionHome.Image = CType(resources.GetObject("btnGoToSessionHome.Image"), System.Drawing.Image)
        Me.btnGoToSessionHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnGoToSessionHome.ImageSmall = CType(resources.GetObject("btnGoToSessionHome.ImageSmall"), System.Drawing.Image)
        Me.btnGoToSessionHome.Name = "btnGoToSessionHome"
        Me.btnGoToSessionHome.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
        Me.btnGoToSessionHome.SubItemsExpandWidth = 14
        Me.btnGoToSessionHome.Visible = False
        '
        'bMCAnswers
        '
        resources.ApplyResources(Me.bMCAnswers, "bMCAnswers")
        Me.bMCAnswers.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bMCAnswers.Enabled = False
        Me.bMCAnswers.GlobalName = "bMCAnswers"
        Me.bMCAnswers.Image = CType(resources.GetObject("bMCAnswers.Image"), System.Drawing.Image)
        Me.bMCAnswers.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bMCAnswers.ImageSmall = CType(resources.GetObject("bMCAnswers.ImageSmall"), System.Drawing.Image)
        Me.bMCAnswers.KeyTips = "MC"
        Me.bMCAnswers.Name = "bMCAnswers"
        '
        'bAnswerManagement
        '
        resources.ApplyResources(Me.bAnswerManagement, "bAnswerManagement")
        Me.bAnswerManagement.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bAnswerManagement.Enabled = False
        Me.bAnswerManagement.GlobalName = "bAnswerManagement"
        Me.bAnswerManagement.Image = My.Resources.Resources.panelmanagement32
        Me.bAnswerManagement.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAnswerManagement.ImageSmall = My.Resources.Resources.panelmanagement16
        Me.bAnswerManagement.KeyTips = "PM"
        Me.bAnswerManagement.Name = "bAnswerManagement"
        '
        'bPartControlHome
        '
        resources.ApplyResources(Me.bPartControlHome, "bPartControlHome")
        Me.bPartControlHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPartControlHome.Enabled = False
        Me.bPartControlHome.GlobalName = "bPartControl"
        Me.bPartControlHome.Image = CType(resources.GetObject("bPartControlHome.Image"), System.Drawing.Image)
        Me.bPartControlHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPartControlHome.ImageSmall = CType(resources.GetObject("bPartControlHome.ImageSmall"), System.Drawing.Image)
        Me.bPartControlHome.KeyTips = "PC"
        Me.bPartControlHome.Name = "bPartControlHome"
        '
        'btnRequestStatusHome
        '
        resources.ApplyResources(Me.btnRequestStatusHome, "btnRequestStatusHome")
        Me.btnRequestStatusHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRequestStatusHome.Enabled = False
        Me.btnRequestStatusHome.GlobalName = "btnRequestStatus"
        Me.btnRequestStatusHome.Image = CType(resources.GetObject("btnRequestStatusHome.Image"), System.Drawing.Image)
        Me.btnRequestStatusHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRequestStatusHome.ImageSmall = CType(resources.GetObject("btnRequestStatusHome.ImageSmall"), System.Drawing.Image)
        Me.btnRequestStatusHome.KeyTips = "Q"
        Me.btnRequestStatusHome.Name = "btnRequestStatusHome"
        Me.btnRequestStatusHome.SubItemsExpandWidth = 14
        '
        'rbClipboard
        '
        resources.ApplyResources(Me.rbClipboard, "rbClipboard")
        Me.rbClipboard.AutoOverflowEnabled = False
        Me.rbClipboard.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbClipboard.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbClipboard.BackgroundMouseOverStyle.Class = ""
        Me.rbClipboard.BackgroundStyle.Class = ""
        Me.rbClipboard.CanCustomize = False
        Me.rbClipboard.ContainerControlProcessDialogKey = True
        Me.rbClipboard.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPaste, Me.icClipboardItems})
        Me.rbClipboard.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbClipboard.Name = "rbClipboard"
        Me.rbClipboard.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbClipboard.TitleStyle.Class = ""
        Me.rbClipboard.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbClipboard, resources.GetString("rbClipboard.ToolTip"))
        '
        'bPaste
        '
        resources.ApplyResources(Me.bPaste, "bPaste")
        Me.bPaste.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPaste.Enabled = False
        Me.bPaste.GlobalName = "bPaste"
        Me.bPaste.Image = CType(resources.GetObject("bPaste.Image"), System.Drawing.Image)
        Me.bPaste.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPaste.ImageSmall = CType(resources.GetObject("bPaste.ImageSmall"), System.Drawing.Image)
        Me.bPaste.KeyTips = "V"
        Me.bPaste.Name = "bPaste"
        Me.bPaste.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        '
        'icClipboardItems
        '
        Me.icClipboardItems.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icClipboardItems, "icClipboardItems")
        Me.icClipboardItems.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icClipboardItems.Name = "icClipboardItems"
        Me.icClipboardItems.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bCut, Me.bCopy, Me.bDelete})
        '
        'bCut
        '
        resources.ApplyResources(Me.bCut, "bCut")
        Me.bCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bCut.Enabled = False
        Me.bCut.GlobalName = "bCut"
        Me.bCut.Image = CType(resources.GetObject("bCut.Image"), System.Drawing.Image)
        Me.bCut.KeyTips = "X"
        Me.bCut.Name = "bCut"
        Me.bCut.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        '
        'bCopy
        '
        resources.ApplyResources(Me.bCopy, "bCopy")
        Me.bCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bCopy.Enabled = False
        Me.bCopy.GlobalName = "bCopy"
        Me.bCopy.Image = CType(resources.GetObject("bCopy.Image"), System.Drawing.Image)
        Me.bCopy.ImageSmall = CType(resources.GetObject("bCopy.ImageSmall"), System.Drawing.Image)
        Me.bCopy.KeyTips = "C"
        Me.bCopy.Name = "bCopy"
        Me.bCopy.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        '
        'bDelete
        '
        resources.ApplyResources(Me.bDelete, "bDelete")
        Me.bDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bDelete.Enabled = False
        Me.bDelete.GlobalName = "bDelete"
        Me.bDelete.Image = CType(resources.GetObject("bDelete.Image"), System.Drawing.Image)
        Me.bDelete.KeyTips = "D"
        Me.bDelete.Name = "bDelete"
        '
        'rbShapesHome
        '
        resources.ApplyResources(Me.rbShapesHome, "rbShapesHome")
        Me.rbShapesHome.AutoOverflowEnabled = False
        Me.rbShapesHome.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbShapesHome.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbShapesHome.BackgroundMouseOverStyle.Class = ""
        Me.rbShapesHome.BackgroundStyle.Class = ""
        Me.rbShapesHome.CanCustomize = False
        Me.rbShapesHome.ContainerControlProcessDialogKey = True
        Me.rbShapesHome.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bLineHome, Me.bRectangleHome, Me.bStraightLineHome, Me.bTableHome, Me.bArrowHome, Me.bCircleHome})
        Me.rbShapesHome.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbShapesHome.Name = "rbShapesHome"
        Me.rbShapesHome.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbShapesHome.TitleStyle.Class = ""
        Me.rbShapesHome.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbShapesHome, resources.GetString("rbShapesHome.ToolTip"))
        '
        'bLineHome
        '
        resources.ApplyResources(Me.bLineHome, "bLineHome")
        Me.bLineHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bLineHome.Enabled = False
        Me.bLineHome.GlobalName = "bLine"
        Me.bLineHome.Image = CType(resources.GetObject("bLineHome.Image"), System.Drawing.Image)
        Me.bLineHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bLineHome.ImageSmall = CType(resources.GetObject("bLineHome.ImageSmall"), System.Drawing.Image)
        Me.bLineHome.KeyTips = "LN"
        Me.bLineHome.Name = "bLineHome"
        '
        'bRectangleHome
        '
        resources.ApplyResources(Me.bRectangleHome, "bRectangleHome")
        Me.bRectangleHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bRectangleHome.Enabled = False
        Me.bRectangleHome.GlobalName = "bRectangle"
        Me.bRectangleHome.Image = CType(resources.GetObject("bRectangleHome.Image"), System.Drawing.Image)
        Me.bRectangleHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRectangleHome.ImageSmall = CType(resources.GetObject("bRectangleHome.ImageSmall"), System.Drawing.Image)
        Me.bRectangleHome.KeyTips = "R"
        Me.bRectangleHome.Name = "bRectangleHome"
        '
        'bStraightLineHome
        '
        resources.ApplyResources(Me.bStraightLineHome, "bStraightLineHome")
        Me.bStraightLineHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bStraightLineHome.Enabled = False
        Me.bStraightLineHome.GlobalName = "bStraightLine"
        Me.bStraightLineHome.Image = CType(resources.GetObject("bStraightLineHome.Image"), System.Drawing.Image)
        Me.bStraightLineHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bStraightLineHome.ImageSmall = CType(resources.GetObject("bStraightLineHome.ImageSmall"), System.Drawing.Image)
        Me.bStraightLineHome.KeyTips = "LS"
        Me.bStraightLineHome.Name = "bStraightLineHome"
        Me.bStraightLineHome.SplitButton = True
        Me.bStraightLineHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bSolidHome, Me.bDashedHome})
        '
        'bSolidHome
        '
        resources.ApplyResources(Me.bSolidHome, "bSolidHome")
        Me.bSolidHome.CanCustomize = False
        Me.bSolidHome.Checked = True
        Me.bSolidHome.GlobalName = "bSolid"
        Me.bSolidHome.Name = "bSolidHome"
        '
        'bDashedHome
        '
        resources.ApplyResources(Me.bDashedHome, "bDashedHome")
        Me.bDashedHome.CanCustomize = False
        Me.bDashedHome.GlobalName = "bDashed"
        Me.bDashedHome.Name = "bDashedHome"
        '
        'bTableHome
        '
        resources.ApplyResources(Me.bTableHome, "bTableHome")
        Me.bTableHome.AutoExpandOnClick = True
        Me.bTableHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bTableHome.Enabled = False
        Me.bTableHome.GlobalName = "bTable"
        Me.bTableHome.Image = CType(resources.GetObject("bTableHome.Image"), System.Drawing.Image)
        Me.bTableHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bTableHome.ImageSmall = CType(resources.GetObject("bTableHome.ImageSmall"), System.Drawing.Image)
        Me.bTableHome.KeyTips = "LT"
        Me.bTableHome.Name = "bTableHome"
        Me.bTableHome.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnTableDimensionsHome, Me.btnSetupTableHome})
        '
        'btnTableDimensionsHome
        '
        resources.ApplyResources(Me.btnTableDimensionsHome, "btnTableDimensionsHome")
        Me.btnTableDimensionsHome.CanCustomize = False
        Me.btnTableDimensionsHome.GlobalName = "btnTableDimensions"
        Me.btnTableDimensionsHome.KeyTips = "T"
        Me.btnTableDimensionsHome.Name = "btnTableDimensionsHome"
        '
        'btnSetupTableHome
        '
        resources.ApplyResources(Me.btnSetupTableHome, "btnSetupTableHome")
        Me.btnSetupTableHome.BeginGroup = True
        Me.btnSetupTableHome.CanCustomize = False
        Me.btnSetupTableHome.GlobalName = "btnSetupTable"
        Me.btnSetupTableHome.KeyTips = "S"
        Me.btnSetupTableHome.Name = "btnSetupTableHome"
        '
        'bArrowHome
        '
        resources.ApplyResources(Me.bArrowHome, "bArrowHome")
        Me.bArrowHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bArrowHome.Enabled = False
        Me.bArrowHome.GlobalName = "bArrow"
        Me.bArrowHome.Image = CType(resources.GetObject("bArrowHome.Image"), System.Drawing.Image)
        Me.bArrowHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bArrowHome.ImageSmall = CType(resources.GetObject("bArrowHome.ImageSmall"), System.Drawing.Image)
        Me.bArrowHome.KeyTips = "AR"
        Me.bArrowHome.Name = "bArrowHome"
        '
        'bCircleHome
        '
        resources.ApplyResources(Me.bCircleHome, "bCircleHome")
        Me.bCircleHome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bCircleHome.Enabled = False
        Me.bCircleHome.GlobalName = "bCircle"
        Me.bCircleHome.Image = CType(resources.GetObject("bCircleHome.Image"), System.Drawing.Image)
        Me.bCircleHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bCircleHome.ImageSmall = CType(resources.GetObject("bCircleHome.ImageSmall"), System.Drawing.Image)
        Me.bCircleHome.KeyTips = "C"
        Me.bCircleHome.Name = "bCircleHome"
        '
        'rbInputBoxesHome
        '
        resources.ApplyResources(Me.rbInputBoxesHome, "rbInputBoxesHome")
        Me.rbInputBoxesHome.AutoOverflowEnabled = False
        Me.rbInputBoxesHome.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbInputBoxesHome.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbInputBoxesHome.BackgroundMouseOverStyle.Class = ""
        Me.rbInputBoxesHome.BackgroundStyle.Class = ""
        Me.rbInputBoxesHome.CanCustomize = False
        Me.rbInputBoxesHome.ContainerControlProcessDialogKey = True
        Me.rbInputBoxesHome.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bAnswerBoxHome, Me.bRichTextHome})
        Me.rbInputBoxesHome.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbInputBoxesHome.Name = "rbInputBoxesHome"
        Me.rbInputBoxesHome.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbInputBoxesHome.TitleStyle.Class = ""
        Me.rbInputBoxesHome.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbInputBoxesHome, resources.GetString("rbInputBoxesHome.ToolTip"))
        '
        'bAnswerBoxHome
        '
        resources.ApplyResources(Me.bAnswerBoxHome, "bAnswerBoxHome")
        Me.bAnswerBoxHome.Enabled = False
        Me.bAnswerBoxHome.GlobalName = "bAnswerBox"
        Me.bAnswerBoxHome.Image = CType(resources.GetObject("bAnswerBoxHome.Image"), System.Drawing.Image)
        Me.bAnswerBoxHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bAnswerBoxHome.KeyTips = "AB"
        Me.bAnswerBoxHome.Name = "bAnswerBoxHome"
        '
        'bRichTextHome
        '
        resources.ApplyResources(Me.bRichTextHome, "bRichTextHome")
        Me.bRichTextHome.Enabled = False
        Me.bRichTextHome.GlobalName = "bRichText"
        Me.bRichTextHome.Image = CType(resources.GetObject("bRichTextHome.Image"), System.Drawing.Image)
        Me.bRichTextHome.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bRichTextHome.KeyTips = "TB"
        Me.bRichTextHome.Name = "bRichTextHome"
        '
        'rbBasicEditing
        '
        resources.ApplyResources(Me.rbBasicEditing, "rbBasicEditing")
        Me.rbBasicEditing.AutoOverflowEnabled = False
        Me.rbBasicEditing.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.rbBasicEditing.AutoScaleDimensions = New System.Drawing.Size(5, 13)
        Me.rbBasicEditing.BackgroundMouseOverStyle.Class = ""
        Me.rbBasicEditing.BackgroundStyle.Class = ""
        Me.rbBasicEditing.CanCustomize = False
        Me.rbBasicEditing.ContainerControlProcessDialogKey = True
        Me.rbBasicEditing.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bPen, Me.bEraser, Me.bColor, Me.bHighlighter, Me.bTextMode, Me.bSelection})
        Me.rbBasicEditing.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbBasicEditing.Name = "rbBasicEditing"
        Me.rbBasicEditing.ResizeOrderIndex = 1
        Me.rbBasicEditing.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rbBasicEditing.TitleStyle.Class = ""
        Me.rbBasicEditing.TitleStyleMouseOver.Class = ""
        Me.ToolTip1.SetToolTip(Me.rbBasicEditing, resources.GetString("rbBasicEditing.ToolTip"))
        Me.rbBasicEditing.UseSpecKeyTipsPositioning = True
        '
        'bPen
        '
        resources.ApplyResources(Me.bPen, "bPen")
        Me.bPen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bPen.Enabled = False
        Me.bPen.GlobalName = "bPen"
        Me.bPen.Image = CType(resources.GetObject("bPen.Image"), System.Drawing.Image)
        Me.bPen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bPen.ImageSmall = CType(resources.GetObject("bPen.ImageSmall"), System.Drawing.Image)
        Me.bPen.KeyTips = "P"
        Me.bPen.Name = "bPen"
        Me.bPen.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftQ)
        '
        'bEraser
        '
        resources.ApplyResources(Me.bEraser, "bEraser")
        Me.bEraser.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bEraser.Enabled = False
        Me.bEraser.GlobalName = "bEraser"
        Me.bEraser.Image = CType(resources.GetObject("bEraser.Image"), System.Drawing.Image)
        Me.bEraser.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bEraser.ImageSmall = CType(resources.GetObject("bEraser.ImageSmall"), System.Drawing.Image)
        Me.bEraser.KeyTips = "E"
        Me.bEraser.Name = "bEraser"
        Me.bEraser.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftE)
        Me.bEraser.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bModeratorEraser, Me.bParticipantEraser})
        Me.bEraser.SubItemsExpandWidth = 16
        '
        'bModeratorEraser
        '
        resources.ApplyResources(Me.bModeratorEraser, "bModeratorEraser")
        Me.bModeratorEraser.CanCustomize = False
        Me.bModeratorEraser.GlobalName = "bModeratorEraser"
        Me.bModeratorEraser.Name = "bModeratorEraser"
        '
        'bParticipantEraser
        '
        resources.ApplyResources(Me.bParticipantEraser, "bParticipantEraser")
        Me.bParticipantEraser.CanCustomize = False
        Me.bParticipantEraser.GlobalName = "bParticipantEraser"
        Me.bParticipantEraser.Name = "bParticipantEraser"
        '
        'bColor
        '
        resources.ApplyResources(Me.bColor, "bColor")
        Me.bColor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bColor.Enabled = False
        Me.bColor.GlobalName = "bColor"
        Me.bColor.Image = CType(resources.GetObject("bColor.Image"), System.Drawing.Image)
        Me.bColor.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.bColor.KeyTips = "FC"
        Me.bColor.Name = "bColor"
        Me.bColor.SplitButton = True
        Me.bColor.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.icColorsItems, Me.lblDrawingThickness, Me.sliderThickness, Me.LblUsertype, Me.mnuUsertype})
        '
        'icColorsItems
        '
        Me.icColorsItems.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColorsItems, "icColorsItems")
        Me.icColorsItems.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.icColorsItems.Name = "icColorsItems"
        Me.icColorsItems.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LblColors, Me.icColorHorizontalContainers})
        '
        'LblColors
        '
        Me.LblColors.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.LblColors.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LblColors.CanCustomize = False
        resources.ApplyResources(Me.LblColors, "LblColors")
        Me.LblColors.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(21, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.LblColors.Name = "LblColors"
        Me.LblColors.PaddingBottom = 1
        Me.LblColors.PaddingLeft = 10
        Me.LblColors.PaddingTop = 1
        Me.LblColors.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'icColorHorizontalContainers
        '
        Me.icColorHorizontalContainers.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.icColorHorizontalContainers, "icColorHorizontalContainers")
    End Sub
End Class
